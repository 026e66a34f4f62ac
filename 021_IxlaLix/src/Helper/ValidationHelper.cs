/*
 * Checks whether a string is a plain email address.
 */
using System;
using System.Net.Mail;

namespace IxlaLix.Helper
{
    public static class ValidationHelper
    {
        /// <summary>
        /// Rejects trailing dots, then requires MailAddress to parse the text and give back exactly
        /// the trimmed form, so display-name forms fail. Null input throws.
        /// </summary>
        public static bool IsValidEmail(string email)
        {
            string trimmedEmail = email.Trim();

            if (trimmedEmail.EndsWith("."))
            {
                return false;
            }
            try
            {
                var addr = new System.Net.Mail.MailAddress(email);
                return addr.Address == trimmedEmail;
            }
            catch
            {
                return false;
            }
        }
    }
}
