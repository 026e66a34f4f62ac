using System.Collections.Generic;

namespace IxlaLix.Product
{
    /// <summary>
    /// A lock product: what LockView, LockServ and lvupdate read about each model.
    /// </summary>
    public interface ILock
    {
        string Ssn { get; }
        LockType Type { get; }
        string LockTypeChar { get; }
        string Name { get; }
        string NameLabel { get; }
        string NameLockEdit { get; }
        string NameLatchType { get; }
        List<string> FwCode { get; }
        string FwFilenamePrefix { get; }
        int MaxUsers { get; }
        int MaxUsersEfi { get; }
        int MaxLatches { get; }
        bool CanDeleteUser { get; }
        int GetMemoryChip { get; }
        bool HasResistor { get; }
        bool HasSplitter { get; }
        bool HasNetwork { get; }
        bool HasDisplay { get; }
        bool IsDylan { get; }
        bool IsFlexLion { get; }
        bool IsHub { get; }
        bool IsMetro { get; }
        bool IsNarcId { get; }
        string MA { get; }
        bool IsMultiServo { get; }
        bool IsServo { get; }
        bool HasAlarmWarning { get; }
        bool HasLowBattProtection { get; }
        int LockIndex { get; }
    }

    /// <summary>
    /// Lock families, the values of the older LOCKTYPES constants. Pro150 is the 150 series
    /// (E150) under the name LockView uses; no product here is a Traka.
    /// </summary>
    public enum LockType : short
    {
        Undefined = 0,
        Elock = 1,
        Galletec = 2,
        DortaTro = 4,
        Oem = 8,
        Cabinet = 16,
        E150 = 32,
        Pro150 = E150,
        Traka = 64,
    }

    public static class LockExtensions
    {
        /// <summary>
        /// The text LockView lists a product under: "Name (Ssn)".
        /// </summary>
        public static string Description(this ILock product)
        {
            return product.Name + " (" + product.Ssn + ")";
        }

        /// <summary>
        /// The two characters that a lock serial number of this product holds at index 4.
        /// </summary>
        public static string SsnEndsWith(this ILock product)
        {
            return product.Ssn;
        }
    }
}
