/*
 * Describes a lock model through ILock with constant values. Every read returns a literal except
 * FwCode, which builds a new list. Ssn, LockTypeChar, Name, NameLatchType and LockIndex are
 * virtual. NameLabel, NameLockEdit, FwCode, the limits and all the flags are fixed for any derived
 * class. It shares Type E150, the "nugent" prefix and the o150/o156 keys with Dravebex150.
 */
using System;
using System.Collections.Generic;

namespace IxlaLix.Product
{
    /// <summary>
    /// Talratia 150
    /// </summary>
    public class Lion150 : ILock
    {
        public virtual string Ssn
        {
            get { return "37"; }
        }

        public LockType Type
        {
            get { return LockType.E150; }
        }

        /// <summary>
        /// Virtual here, unlike in the other E150 classes, so a derived class may report a
        /// character that differs from this one while Type stays E150.
        /// </summary>
        public virtual string LockTypeChar
        {
            get { return "B"; }
        }

        public virtual string Name
        {
            get { return "Talratia 150"; }
        }

        public string NameLabel
        {
            get { return "TALRATIA"; }
        }

        public string NameLockEdit
        {
            get { return "L 150"; }
        }

        public virtual string NameLatchType
        {
            get { return "Servo-1"; }
        }

        /// <summary>
        /// Not virtual, so a derived class cannot change the keys or their order (o150, then o156).
        /// </summary>
        public List<string> FwCode
        {
            get { return new List<string> { FwCodeKey.o150, FwCodeKey.o156 }; }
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

        /// <summary>
        /// IsFlexLion, IsMetro and IsServo are all true while IsMultiServo is false. Lion200_300
        /// instead sets IsMultiServo to true and allows four latches.
        /// </summary>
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

        /// <summary>
        /// Virtual. This base reports 9.
        /// </summary>
        public virtual int LockIndex
        {
            get { return 9; }
        }
    }
}
