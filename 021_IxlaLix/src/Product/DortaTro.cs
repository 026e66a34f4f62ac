/*
 * Describes one lock model through ILock as constant values: identifiers, display strings,
 * firmware keys and filename prefix, user and latch limits, and capability flags. No member is
 * virtual and nothing is stored, so every read returns a literal except FwCode, which builds a new
 * list.
 */
using System;
using System.Collections.Generic;

namespace IxlaLix.Product
{
	/// <summary>
	/// DortaTro
	/// </summary>
	public class DortaTro : ILock
	{
		public string Ssn
		{
			get { return "61"; }
		}

		public LockType Type
		{
			get { return LockType.DortaTro; }
		}

		/// <summary>
		/// The character is a literal and is not computed from Type, so changing one leaves the
		/// other as it is.
		/// </summary>
		public string LockTypeChar
		{
			get { return "S"; }
		}

		public string Name
		{
			get { return "DortaTro"; }
		}

		public string NameLabel
		{
			get { return "DORTATRO"; }
		}

		/// <summary>
		/// NameLockEdit and NameLatchType return empty strings, not null.
		/// </summary>
		public string NameLockEdit
		{
			get { return ""; }
		}

		public string NameLatchType
		{
			get { return ""; }
		}

		/// <summary>
		/// A new one-element list is built on each read, so a caller that adds or removes keys does
		/// not change what the next read returns.
		/// </summary>
		public List<string> FwCode
		{
            get { return new List<string> { FwCodeKey.Snx5 }; }
		}

		public string HW_Filename_Prefix
		{
            get { return "snap5x"; }
		}

        /// <summary>
        /// An explicit interface implementation that forwards to HW_Filename_Prefix: it is
        /// reachable only through an ILock reference, and both give "snap5x".
        /// </summary>
        string ILock.FwFilenamePrefix
		{
			get { return HW_Filename_Prefix; }
		}

		/// <summary>
		/// MaxUsers and MaxUsersEfi both return 999.
		/// </summary>
		public int MaxUsers
		{
			get { return 999; }
		}

        public int MaxUsersEfi
        {
            get { return 999; }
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
			get { return "MA1967 0000 00"; }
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
            get { return 16; }
		}
	}
}
