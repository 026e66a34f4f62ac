using System;
using System.Collections.Generic;

namespace IxlaLix.Product
{
    public class Flex150 : ILock
    {
        #region Properties

        virtual public string Ssn
        {
            get { return "39"; }
        }

        public LockType Type
        {
            get { return LockType.E150; }
        }

        public string LockTypeChar
        {
            get { return "B"; }
        }

        virtual public string Name
        {
            get { return "Flexline 150"; }
        }

        virtual public string NameLabel
        {
            get { return "FLEXLINE"; }
        }

        virtual public string NameLockEdit
        {
            get { return "F 150"; }
        }

        virtual public string NameLatchType
        {
            get { return "Servo-1"; }
        }

        public List<string> FwCode
        {
            get { return new List<string> { @"o150", @"o156" }; }
        }

        public string HW_Filename_Prefix
        {
          get { return "nugent"; }
        }

        string ILock.FwFilenamePrefix
        {
          get { return HW_Filename_Prefix; }
        }

        public int MaxUsers
        {
            get { return 250; }
        }

        public int MaxUsersEfi
        {
            get { return 250; }
        }

        public int MaxLatches
        {
            get { return 1; }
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
            get { return false; }
        }

        public bool HasDisplay
        {
            get { return false; }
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
            get { return "MA4103 0000 00"; }
        }

        public bool IsMultiServo
        {
            get { return false; }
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
            get { return 8; }
        }
    #endregion
    }
}
