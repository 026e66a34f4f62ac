using System;
using System.Collections.Generic;

namespace IxlaLix.Product
{
    public class Cabinet200_300 : ILock
    {
        #region Properties

        public string Ssn
        {
            get { return "21"; }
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
            get { return "Cabinet"; }
        }

        public string NameLabel
        {
            get { return "CABINET"; }
        }

        public string NameLatchType
        {
            get { return ""; }
        }

        public string NameLockEdit
        {
            get { return "BrasaLor Cab"; }
        }

        public List<string> FwCode
        {
            get { return new List<string> { "CAB1" }; }
        }

        public string HW_Filename_Prefix
        {
            get { return "cab7firm"; }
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
            get { return 2; }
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
            get { return false; }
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
            get { return false; }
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
            get { return 2; }
        }
        #endregion
    }
}
