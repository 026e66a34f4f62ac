using System.Collections.Generic;
using System.Text;
using IxlaLix.Prox;
using IxlaLix.Prox.Formats;

namespace IxlaLix.Helper
{
    public static class ProxHelper
    {
        /// <summary>
        /// Every prox card format there is.
        /// </summary>
        public static List<ProxItem> ProxList { get; } = new List<ProxItem>
        {
            new Hid26Prox(),
            new Hid33Prox(),
            new Hid33BProx(),
            new Hid34Prox(),
            new Hid35Prox(),
            new Hid35BProx(),
            new Hid36SGProx(),
            new Hid36GProx(),
            new Hid37Prox(),
            new Hid37FCProx(),
            new Hid42Prox(),
            new Hid48Prox(),
            new Hid36HProx(),
            new Hid34WProx(),
            new Hid35HProx(),
            new Hid36MProx(),
            new Kaiser96Prox(),
            new Kaiser96BProx(),
            new Mifare32Prox(),
        };

        /// <summary>
        /// Sets the parity bit of each mask in turn, so a later mask may cover an earlier one's bit.
        /// </summary>
        public static void ApplyAllMasks(ref string bits, List<ProxParityMask> masks)
        {
            var sb = new StringBuilder(bits);
            foreach (var mask in masks)
            {
                int ones = 0;
                int parityAt = -1;
                for (int i = 0; i < mask.Template.Length; i++)
                {
                    if (mask.Template[i] == '*') parityAt = i;
                    else if (mask.Template[i] == '1' && sb[i] == '1') ones++;
                }
                bool odd = ones % 2 == 1;
                sb[parityAt] = odd == mask.IsEven ? '1' : '0';
            }
            bits = sb.ToString();
        }
    }
}
