using System;
using System.Linq;
using System.Text;

namespace IxlaLix.Extension
{
    /// <summary>
    /// Byte order of a hex string. Big/Little and BigEndian/LittleEndian are the same two orders.
    /// </summary>
    public enum Endianness
    {
        Big,
        Little,
        BigEndian = Big,
        LittleEndian = Little,
    }

    public static class MyExtensions
    {
        /// <summary>
        /// A decimal number as a binary string of exactly length bits, zero-padded on the left.
        /// </summary>
        /// <exception cref="OverflowException">The number is negative or needs more than length bits.</exception>
        public static string NumericToBinaryString(this string number, int length)
        {
            string bits = Convert.ToString(checked((long)ulong.Parse(number)), 2).PadLeft(length, '0');
            if (bits.Length > length) throw new OverflowException($"{number} does not fit in {length} bits.");
            return bits;
        }

        /// <summary>
        /// The value as two bytes, big-endian: four hex digits.
        /// </summary>
        public static string ToHexString(this int value)
        {
            return value.ToHexString(Endianness.Big, 2);
        }

        /// <summary>
        /// The low bytes of value in the given order, two upper-case hex digits a byte.
        /// </summary>
        public static string ToHexString(this int value, Endianness endianness, int bytes)
        {
            var sb = new StringBuilder();
            for (int i = 0; i < bytes; i++)
            {
                int shift = 8 * (endianness == Endianness.Big ? bytes - 1 - i : i);
                sb.Append(((value >> shift) & 0xFF).ToString("X2"));
            }
            return sb.ToString();
        }

        /// <summary>
        /// Reads hex digits, whole bytes in the given order.
        /// </summary>
        public static long FromHexString(this string hex, Endianness endianness = Endianness.Big)
        {
            if (endianness == Endianness.Little)
            {
                var sb = new StringBuilder();
                for (int i = hex.Length - 2; i >= 0; i -= 2) sb.Append(hex, i, 2);
                hex = sb.ToString();
            }
            return Convert.ToInt64(hex, 16);
        }

        /// <summary>
        /// The characters' codes, two hex digits each, zero-padded on the left to width digits.
        /// </summary>
        public static string ToHex(this string text, int width)
        {
            return string.Concat(text.Select(c => ((int)c).ToString("X2"))).PadLeft(width, '0');
        }

        /// <summary>
        /// Hex digit pairs as text, keeping the printable ASCII characters only.
        /// </summary>
        public static string HexToPrintableAscii(this string hex)
        {
            var sb = new StringBuilder();
            for (int i = 0; i + 1 < hex.Length; i += 2)
            {
                char c = (char)Convert.ToByte(hex.Substring(i, 2), 16);
                if (c >= ' ' && c <= '~') sb.Append(c);
            }
            return sb.ToString();
        }

        /// <summary>
        /// A stored prox code (octal digits) as bits, three a digit.
        /// </summary>
        public static string Base64toBinaryString(this string code)
        {
            return string.Concat(code.Select(c => Convert.ToString(Convert.ToInt32(c.ToString(), 8), 2).PadLeft(3, '0')));
        }

        /// <summary>
        /// Bits as a stored prox code: zero-padded on the left to bitCount bits, then octal digits.
        /// </summary>
        public static string BinaryStringToBase64(this string bits, int bitCount)
        {
            bits = bits.PadLeft(bitCount, '0');
            bits = bits.PadLeft(bits.Length + (3 - bits.Length % 3) % 3, '0');
            var sb = new StringBuilder();
            for (int i = 0; i < bits.Length; i += 3) sb.Append(Convert.ToInt32(bits.Substring(i, 3), 2));
            return sb.ToString();
        }

        /// <summary>
        /// What follows the first separator; empty when there is none.
        /// </summary>
        public static string GetAfter(this string text, char separator)
        {
            int at = text.IndexOf(separator);
            return at < 0 ? "" : text.Substring(at + 1);
        }
    }
}
