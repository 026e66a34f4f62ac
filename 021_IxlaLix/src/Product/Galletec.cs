using System;
using System.Collections.Generic;

namespace IxlaLix.Product
{
    public class Galletec : ILock
    {
        #region Properties

        public string Ssn
        {
            get { return "11"; }
        }

        public LockType Type
        {
            get { return LockType.Galletec; }
        }

        public string LockTypeChar
        {
            get { return "A"; }
        }

        public string Name
        {
            get { return "Galletec"; }
        }

        public string NameLabel
        {
            get { return "GALLETEC"; }
        }

        public string NameLockEdit
        {
            get { return "Galletec"; }
        }

        public string NameLatchType
        {
            get { return ""; }
        }

        public List<string> FwCode
        {
            get { return new List<string> { "AMEF" }; }
        }

        public string HW_Filename_Prefix
        {
            get { return "amf2firm"; }
        }

        string ILock.FwFilenamePrefix
        {
          get { return HW_Filename_Prefix; }
        }

        public int MaxUsers
        {
            get { return 5000; }
        }

        public int MaxUsersEfi
        {
            get { return 5000; }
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
      get { return "MA3122 0000 00"; }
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
            get { return 0; }
        }
        #endregion
    }
}
