/*
 * Describes a lock model of LockType.Elock through ILock with constant, non-virtual values. Its
 * LockTypeChar is "U" where NarcId gives "C" for the same Type. GetMemoryChip returns 0, as in
 * DortaTro, rather than the 1 that the other classes return.
 */
using System;
using System.Collections.Generic;

namespace IxlaLix.Product
{
	/// <summary>
	/// Refrigerator
	/// </summary>
	public class Refrigerator : ILock
	{
		public string Ssn
		{
			get { return "41"; }
		}

		public LockType Type
		{
			get { return LockType.Elock; }
		}

		public string LockTypeChar
		{
			get { return "U"; }
		}

		public string Name
		{
			get { return "Elock4-Fridge"; }
		}

		public string NameLabel
		{
			get { return "ELOCK"; }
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
		/// Builds a new single-key list holding Uel3 on each read.
		/// </summary>
		public List<string> FwCode
		{
			get { return new List<string> { FwCodeKey.Uel3 }; }
		}

		public string HW_Filename_Prefix
		{
			get { return "e5fw_firm"; }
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
			get { return 0; }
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
			get { return "MA2181 0000 00"; }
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

		/// <summary>
		/// True, together with HasNetwork and HasDisplay.
		/// </summary>
		public bool HasLowBattProtection
		{
			get { return true; }
		}

        public int LockIndex
		{
            get { return 13; }
		}
	}
}
