/*
 * Holds the firmware code keys as string constants that the lock classes place in their FwCode
 * lists. Because they are const, their values are compiled into each class that uses them, so
 * changing one needs those classes rebuilt.
 */
namespace IxlaLix.Product
{
    public class FwCodeKey
    {
        public const string Amef = "AMEF";
        public const string AmefM = "AMEFm";
        public const string Cab1 = "CAB1";
        public const string Cab1M = "CAB1m";
        public const string e150 = "E150";
        public const string Leme = "LEME";
        public const string Lemm = "LEMM";
        public const string Lemr = "LEMR";
        /// <summary>
        /// New150Series and OEM150Series also return o150 as NameLockEdit, so changing its value
        /// changes that text too.
        /// </summary>
        public const string o150 = "o150";
        public const string o156 = "o156";
        public const string Oem1 = "OEM1";
        public const string Oem6 = "OEM6";
        public const string Snx5 = "SNX5";
        public const string SrvFm = "SRVFm";
        public const string Uel3 = "UEL3";
    }
}
