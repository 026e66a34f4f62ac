/*
 * Describes a lock model of LockType.Elock through ILock and is the base for NarcIdCsu900 and
 * NarcIdEagle. Ssn, Name, NameLabel, NameLockEdit, FwCode, MA and LockIndex are virtual. The
 * "lemmy" prefix, the limits and the flags, including IsNarcId set to true, are fixed and shared
 * by both subclasses.
 */
using System;
using System.Collections.Generic;

namespace IxlaLix.Product
{
	/// <summary>
	/// NarciD
	/// </summary>
	public class NarcId : ILock
	{
		public virtual string Ssn
		{
			get { return "71"; }
		}

		public LockType Type
		{
			get { return LockType.Elock; }
		}

		/// <summary>
		/// Returns "C" although Type is Elock. Refrigerator pairs the same Type with "U", so the
		/// character cannot be inferred from Type.
		/// </summary>
		public string LockTypeChar
		{
			get { return "C"; }
		}

		public virtual string Name
        {
			get { return "Narc iD"; }
		}

		public virtual string NameLabel
		{
			get { return "Narc iD"; }
		}

		public virtual string NameLockEdit
		{
			get { return ""; }
		}

		public string NameLatchType
		{
			get { return ""; }
		}

		public virtual List<string> FwCode
		{
			get { return new List<string> { FwCodeKey.Lemm }; }
		}

		public string HW_Filename_Prefix
		{
			get { return "lemmy"; }
		}

        /// <summary>
        /// Declared public rather than as an explicit ILock member, unlike the other lock classes.
        /// It can therefore be read through a NarcId reference, and both subclasses expose it the
        /// same way.
        /// </summary>
        public string FwFilenamePrefix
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

		public int MaxLatches
		{
			get { return 1; }
		}

		/// <summary>
		/// False here. The property is not virtual, so both subclasses inherit it unchanged.
		/// </summary>
		public bool CanDeleteUser
		{
			get { return false; }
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
			get { return true; }
		}

		public virtual string MA
		{
			get { return "MA4154 0000 00"; }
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

		public virtual int LockIndex
		{
            get { return 15; }
		}
	}
}
