using System;
using System.Collections.Generic;

namespace IxlaLix.Product
{
    public class CabinetHub : ILock
    {
        #region Properties

        public string Ssn
        {
            get { return "22"; }
        }

        public LockType Type
        {
            get { return LockType.Cabinet; }
        }

        public string LockTypeChar
        {
            get { return "C"; }
        }

        public string Name
        {
            get { return "Cabinet Hub"; }
        }

        public string NameLabel
        {
            get { return "CABINET"; }
        }

        public string NameLockEdit
        {
            get { return "BrasaLor Cab"; }
        }
        
        public string NameLatchType
        {
            get { return ""; }
        }

        public List<string> FwCode
        {
            get { return new List<string> { "CAB1m" }; }
        }

        public string HW_Filename_Prefix
        {
            get { return "cab72firm"; }
        }

        string ILock.FwFilenamePrefix
        {
          get { return HW_Filename_Prefix; }
        }

        public int MaxUsers
        {
            get { return 3000; }
        }

        public int MaxUsersEfi
        {
            get { return 15000; }
        }

        public int MaxLatches
        {
            get { return 32; }
        }

        public bool CanDeleteUser
        {
            get { return true; }
        }

        public int GetMemoryChip
        {
            get { return 1; }
        }

        public bool HasResistor
        {
            get { return true; }
        }

        public bool HasSplitter
        {
            get { return false; }
        }

        public bool HasNetwork
        {
            get { return true; }
        }

        public bool HasDisplay
        {
            get { return true; }
        }

        public bool IsDylan
        {
            get { return false; }
        }

        public bool IsFlexLion
        {
            get { return false; }
        }

        public bool IsHub
        {
            get { return true; }
        }

        public bool IsMetro
        {
            get { return false; }
        }

        public bool IsNarcId
        {
            get { return false; }
        }

        public string MA
        {
            get { return "MA2250 0000 00"; }
        }

        public bool IsMultiServo
        {
            get { return false; }
        }

        public bool IsServo
        {
            get { return false; }
        }

        public bool HasAlarmWarning
        {
          get { return false; }
        }

        public bool HasLowBattProtection
        {
          get { return true; }
        }

        public int LockIndex
        {
            get { return 3; }
        }
        #endregion
    }
}
