/*
 * Describes a lock model of LockType.E150 through ILock using constant values, and only Ssn, Name
 * and LockIndex are virtual. It shares the "nugent" prefix with Dravebex150, Lion150 and
 * OEM150Series but lists only the o150 firmware key. It sets both HasResistor and HasSplitter.
 */
using System;
using System.Collections.Generic;

namespace IxlaLix.Product
{
	/// <summary>
	/// Slash
	/// </summary>
	public class New150Series : ILock
	{
		public virtual string Ssn
		{
			get { return "32"; }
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
			get { return "150 Cabinet (Slash)"; }
		}

		public string NameLabel
		{
			get { return "E150"; }
		}

		/// <summary>
		/// Returns the FwCodeKey.o150 constant, so the edit name follows any change to that key's
		/// value.
		/// </summary>
		public string NameLockEdit
		{
			get { return FwCodeKey.o150; }
		}

		public string NameLatchType
		{
			get { return ""; }
		}

		/// <summary>
		/// A single-key list without o156, built again on each read.
		/// </summary>
		public List<string> FwCode
		{
			get { return new List<string> { FwCodeKey.o150 }; }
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

		/// <summary>
		/// HasResistor and HasSplitter are both true, as in _150Series.
		/// </summary>
		public bool HasResistor
		{
			get { return true; }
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
			get { return "MA3874 0000 00"; }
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

        /// <summary>
        /// Virtual. It reports 5.
        /// </summary>
        public virtual int LockIndex
		{
            get { return 5; }
		}
	}
}
