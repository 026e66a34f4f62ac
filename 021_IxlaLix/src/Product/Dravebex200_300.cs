/*
 * Describes a lock model of LockType.Oem through ILock with constant values. No member is virtual,
 * so a subclass cannot change any of them by overriding. It shares the Oem1 firmware key, the
 * "oem7" prefix and the MA string with OEM200_300. It differs from that class in Ssn, names,
 * LockIndex, IsMetro and HasLowBattProtection.
 */
using System;
using System.Collections.Generic;

namespace IxlaLix.Product
{
	/// <summary>
	/// Dravebex 200_300
	/// </summary>
	public class Dravebex200_300 : ILock
	{
		public string Ssn
		{
			get { return "58"; }
		}

		public LockType Type
		{
			get { return LockType.Oem; }
		}

		public string LockTypeChar
		{
			get { return "O"; }
		}

		public string Name
		{
			get { return "Dravebex x00"; }
		}

		public string NameLabel
		{
			get { return "DRAVEBEX"; }
		}

		public string NameLockEdit
		{
			get { return "Sx00"; }
		}

		/// <summary>
		/// Returns the literal text "[DYNAMIC]" in place of a latch name, and this class does no
		/// substitution on it.
		/// </summary>
		public string NameLatchType
		{
			get { return "[DYNAMIC]"; }
		}

		/// <summary>
		/// Builds a new single-key list holding Oem1 on each read.
		/// </summary>
		public List<string> FwCode
		{
			get { return new List<string> { FwCodeKey.Oem1 }; }
		}

		public string HW_Filename_Prefix
		{
			get { return "oem7"; }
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
            get { return 3000; }
        }

        /// <summary>
        /// Allows two latches, and both user limits are 3000.
        /// </summary>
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
			get { return "MA2251 0000 00"; }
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
			get { return false; }
		}

        public int LockIndex
		{
            get { return 10; }
		}
	}
}
