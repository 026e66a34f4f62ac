using System.Collections.Generic;
using IxlaLix.Product;

namespace IxlaLix.Helper
{
    /// <summary>
    /// A product whose attributes are set one by one.
    /// </summary>
    public class LockData : ILock
    {
        public string Ssn { get; set; }
        public LockType Type { get; set; }
        public string LockTypeChar { get; set; }
        public string Name { get; set; }
        public string NameLabel { get; set; }
        public string NameLockEdit { get; set; }
        public string NameLatchType { get; set; }
        public List<string> FwCode { get; set; }
        public string FwFilenamePrefix { get; set; }
        public int MaxUsers { get; set; }
        public int MaxUsersEfi { get; set; }
        public int MaxLatches { get; set; }
        public bool CanDeleteUser { get; set; }
        public int GetMemoryChip { get; set; }
        public bool HasResistor { get; set; }
        public bool HasSplitter { get; set; }
        public bool HasNetwork { get; set; }
        public bool HasDisplay { get; set; }
        public bool IsDylan { get; set; }
        public bool IsFlexLion { get; set; }
        public bool IsHub { get; set; }
        public bool IsMetro { get; set; }
        public bool IsNarcId { get; set; }
        public string MA { get; set; }
        public bool IsMultiServo { get; set; }
        public bool IsServo { get; set; }
        public bool HasAlarmWarning { get; set; }
        public bool HasLowBattProtection { get; set; }
        public int LockIndex { get; set; }
    }

    /// <summary>
    /// A credential kind: its two-letter code, its name in CSV files and its labels.
    /// </summary>
    public class AccessType
    {
        public string Code { get; set; }
        public string CodeCsv { get; set; }
        public string Description { get; set; }
        public string Label { get; set; }
    }

    /// <summary>
    /// A latch that can hang on a lock's connector, told apart by its resistance.
    /// </summary>
    public class LatchConnector
    {
        public string Name { get; set; }
        public string ShortName { get; set; }
        public int Resistance { get; set; }
        public int Value { get; set; }

        /// <summary>
        /// The latch number a lock reports, the same as Value.
        /// </summary>
        public int Id
        {
            get { return Value; }
        }
    }

    /// <summary>
    /// The wireless module's firmware generation.
    /// </summary>
    public enum WifiModuleType
    {
        V219,
        V222,
    }
}
