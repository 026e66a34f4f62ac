/*
 * Holds the two-letter access type codes used as keys in ProductHelper's access-type tables.
 */
namespace IxlaLix.Helper
{
    public class AccessTypeCode
    {
        public const string Ab = "AB";
        public const string Ac = "AC";
        public const string Ba = "BA";
        public const string Ea = "EA";
        public const string Eb = "EB";
        public const string Fc = "FC";
        public const string Fd = "FD";
    }
}
