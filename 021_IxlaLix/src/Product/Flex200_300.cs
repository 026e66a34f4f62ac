using System;
using System.Collections.Generic;

namespace IxlaLix.Product
{
    public class Flex200_300 : ILock
    {
        #region Properties

        virtual public string Ssn
        {
            get { return "29"; }
        }

        public LockType Type
        {
            get { return LockType.Cabinet; }
        }

        public string LockTypeChar
        {
            get { return "C"; }
        }

        virtual public string Name
        {
            get { return "Flexline x00"; }
        }

        virtual public string NameLabel
        {
            get { return "FLEXLINE"; }
        }

        virtual public string NameLockEdit
        {
            get { return "F x00"; }
        }

        virtual public string NameLatchType
        {
            get { return "Main+3"; }
        }

        public List<string> FwCode
        {
            get { return new List<string> { "SRVFm" }; }
        }

        public string HW_Filename_Prefix
        {
            get { return "srv-live-build"; }
        }

        string ILock.FwFilenamePrefix
        {
          get { return HW_Filename_Prefix; }
        }

        public int MaxUsers
        {
            get { return 6000; }
        }

        public int MaxUsersEfi
        {
            get { return 6000; }
        }

        public int MaxLatches
        {
            get { return 4; }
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
            get { return true; }
        }

        public bool IsHub
        {
            get { return false; }
        }

        public bool IsMetro
        {
            get { return true; }
        }

        public bool IsNarcId
        {
            get { return false; }
        }

        public string MA
        {
            get { return "MA4105 0000 00"; }
        }

        public bool IsMultiServo
        {
            get { return true; }
        }

        public bool IsServo
        {
            get { return true; }
        }

        public bool HasAlarmWarning
        {
          get { return true; }
        }

        public bool HasLowBattProtection
        {
          get { return false; }
        }

        virtual public int LockIndex
        {
            get { return 11; }
        }
    #endregion
    }
}
