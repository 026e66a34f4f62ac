/*
 * Describes a lock model through ILock as constant values and is the base for Dravebex150Digital
 * and Dravebex2_150. Only Ssn, the four name strings, FwCode and LockIndex are virtual. Type, the
 * filename prefix, the limits and the flags are fixed here, and every subclass inherits them
 * unchanged.
 */
using System;
using System.Collections.Generic;

namespace IxlaLix.Product
{
	/// <summary>
	/// Dravebex 150
	/// </summary>
	public class Dravebex150 : ILock
	{
		public virtual string Ssn
		{
			get { return "38"; }
		}

		public LockType Type
		{
			get { return LockType.E150; }
		}

		public string LockTypeChar
		{
			get { return "B"; }
		}

		public virtual string Name
		{
			get { return "Dravebex 150"; }
		}

		public virtual string NameLabel
		{
			get { return "DRAVEBEX"; }
		}

		public virtual string NameLockEdit
		{
			get { return "S 150"; }
		}

		public virtual string NameLatchType
		{
			get { return "DC-1"; }
		}

		/// <summary>
		/// Returns two keys, o150 then o156, in a new list on each read. A subclass that overrides
		/// it chooses its own keys.
		/// </summary>
		public virtual List<string> FwCode
		{
			get { return new List<string> { FwCodeKey.o150, FwCodeKey.o156 }; }
		}

		public string HW_Filename_Prefix
		{
			get { return "nugent"; }
		}

        /// <summary>
        /// An explicit ILock member that forwards to HW_Filename_Prefix, so both return "nugent".
        /// Neither is virtual, so every subclass keeps this prefix.
        /// </summary>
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
			get { return true; }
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
			get { return false; }
		}

		public bool IsHub
		{
			get { return false; }
		}

		/// <summary>
		/// IsMetro is true while IsFlexLion and IsServo are false. The flags are independent
		/// literals, so a caller can see any combination of them.
		/// </summary>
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
			get { return "MA4102 0000 00"; }
		}

		public bool IsMultiServo
		{
			get { return false; }
		}

		public bool HasAlarmWarning
		{
			get { return true; }
		}

		public bool HasLowBattProtection
		{
			get { return false; }
		}

		public bool IsServo
		{
			get { return false; }
		}

	    /// <summary>
	    /// Virtual so that each subclass can report its own index. This base reports 7.
	    /// </summary>
	    public virtual int LockIndex
	    {
		    get { return 7; }
	    }
	}
}
