/*
 * Defines cmdType, the command kinds the command classes switch on, and static helpers they share.
 * GetParams pulls the text after a command name, SplitParams breaks that text into comma fields,
 * and GetRandomPort picks a port. picConverter turns text with backslash escapes into a hex
 * string.
 */
using System;
using System.Text;

namespace EvveRex
{
    // Enumeration of Variables Commands

    public enum cmdType : int
    {
        opermode = 0,
        band = 1,
        init = 2,
        antenna = 3,
        scan = 4,
        psk = 5,
        wepkey = 6,
        join = 7,
        ipconf = 8,
        trans_mode_params = 9,
        eap = 10,
        cert1 = 11,
        cert2 = 12,
        cert3 = 13,
        cert4 = 14,
        cert5 = 15,
        cert6 = 16,
        cert7 = 17,
        tcp = 18,
        mac_q = 19,
        nwparams_q = 20
    }

    // Module to convert picoified string into ready to send string

    internal static class modRPCmdParser
    {
        public static string picConverter(string inText)
        {
            // Only uppercase two-digit escapes match, because the pattern uses X2: "\x0D" becomes
            // a carriage return, while "\x0d" is left as text. Because this pass runs first, a
            // decoded backslash can combine with the next character into one of the escapes
            // handled below.
            for (int i = 0; i <= 0xFF; i++)
            {
                inText = inText.Replace($"\\x{i:X2}", ((char)i).ToString());
            }

            int testNum = 0;
            // Each \C is replaced one at a time, left to right, with a fixed prefix plus a
            // character whose code counts up from 0. The first occurrence gets code 0, the second
            // code 1.
            while (inText.IndexOf("\\C", StringComparison.Ordinal) >= 0)
            {
                inText = Microsoft.VisualBasic.Strings.Replace(inText, "\\C", "ÿû" + (char)testNum, 1, 1, Microsoft.VisualBasic.CompareMethod.Binary);
                testNum++;
            }
            inText = inText.Replace("\\K", "ÿóO\u00A0");
            inText = inText.Replace("\\k", "ÿóK\b");
            inText = inText.Replace("\\r", "\r");
            inText = inText.Replace("\\n", "\n");
            inText = inText.Replace("\\Z", "ÿð\b");
            inText = inText.Replace("\\B", "ÿü");
            inText = inText.Replace("\\D", "ÿú");
            inText = inText.Replace("\\u", "ÿòU\b");
            inText = inText.Replace("\\M", "ÿò1\b");
            inText = inText.Replace("\\o", "ÿñO\b");
            inText = inText.Replace("\\O", "ÿñO\u00A0");
            inText = inText.Replace("\\T", "ÿòEþÿñ\0\u000f");

            // Every character becomes at least two uppercase hex digits, so text AT\r\n ends as
            // "41540D0A".
            StringBuilder outText = new StringBuilder();
            for (int i = 0; i <= inText.Length - 1; i++)
            {
                outText.AppendFormat("{0:X2}", (int)inText[i]);
            }
            return outText.ToString();
        }

        public static string GetParams(string inCmd, string cmdName)
        {
            string returnedValue = "";
            // For "at+rsi_band=6\r\n" with the name "at+rsi_band=", the value starts after the
            // first '=' at or after the name (index 12) and ends before the first CR or LF, giving
            // "6". A missing name or an empty value returns "".
            int nameFirst = inCmd.IndexOf(cmdName);
            if (nameFirst >= 0)
            {
                nameFirst = inCmd.IndexOf("=", nameFirst) + 1;
                int nameLast = inCmd.IndexOfAny(new[] { '\r', '\n' }, nameFirst);
                if (nameLast < 0) nameLast = inCmd.Length;
                if (nameLast > nameFirst)
                {
                    returnedValue = inCmd.Substring(nameFirst, nameLast - nameFirst);
                }
            }
            return returnedValue;
        }


        /// <summary>
        /// Returns the field count, for example 3 for "a,b,c". On an empty value, params is left
        /// untouched and 0 is returned; on an exception, params becomes a one-element array and 0
        /// is returned.
        /// </summary>
        public static int SplitParams(string inCmd, string cmdName, ref string[] @params)
        {
            int returnedValue = 0;
            try
            {
                string values = GetParams(inCmd, cmdName);
                if (values != "")
                {
                    @params = values.Split(',');
                    returnedValue = @params.GetUpperBound(0) + 1;
                }
            }
            catch (Exception)
            {
                @params = new string[1];
            }
            return returnedValue;
        }

        public static string GetRandomPort()
        {
            Random rnd = new Random();
            // The upper bound of Random.Next is exclusive, so the port falls in 49152..65534.
            return rnd.Next(49152, 65535).ToString();
        }

    }
}
