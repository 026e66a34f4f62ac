/*
 * Describes a lock model of LockType.Oem through ILock with constant, non-virtual values. Compared
 * with OEM200_300, it differs in Ssn, names, LockIndex, the Oem6 firmware key, the "oem7big"
 * prefix and a 6000-user limit. Its latch count, MA string and flags match that class.
 */
using System;
using System.Collections.Generic;

namespace IxlaLix.Product
{
	/// <summary>
	/// OEM6000
	/// </summary>
	public class OEM6000Ixtavio : ILock
	{
		public string Ssn
		{
			get { return "52"; }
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
			get { return "OEM 6000"; }
		}

		public string NameLabel
		{
			get { return "IXTAVIO"; }
		}

		public string NameLockEdit
		{
			get { return ""; }
		}

		public string NameLatchType
		{
			get { return ""; }
		}

		/// <summary>
		/// Builds a new list holding only Oem6 on each read.
		/// </summary>
		public List<string> FwCode
		{
            get { return new List<string> { FwCodeKey.Oem6 }; }
		}

		public string HW_Filename_Prefix
		{
			get { return "oem7big"; }
		}

        string ILock.FwFilenamePrefix
		{
            get { return HW_Filename_Prefix; }
		}

		/// <summary>
		/// Both user limits are 6000, twice the 3000 of OEM200_300.
		/// </summary>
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
			get { return false; }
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
			get { return true; }
		}

        public int LockIndex
		{
            get { return 21; }
		}
	}
}
