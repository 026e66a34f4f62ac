/*
 * Describes a lock model of LockType.E150 through ILock and is the base for OEM150SeriesNorrofen.
 * Besides the names, Ssn, FwCode and LockIndex, the IsMetro and HasAlarmWarning flags are also
 * virtual, so a subclass can change those two. The remaining flags, the limits, MA and the
 * "nugent" prefix stay fixed.
 */
using System;
using System.Collections.Generic;

namespace IxlaLix.Product
{
    /// <summary>
    /// Dylan
    /// </summary>
    public class OEM150Series : ILock
	{
		public virtual string Ssn
		{
			get { return "33"; }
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
			get { return "150 OEM (Dylan)"; }
		}

		public virtual string NameLabel
		{
			get { return "150OEM"; }
		}

		/// <summary>
		/// Tied to the FwCodeKey.o150 constant, as in New150Series.
		/// </summary>
		public virtual string NameLockEdit
		{
			get { return FwCodeKey.o150; }
		}

		public virtual string NameLatchType
		{
			get { return ""; }
		}

		public virtual List<string> FwCode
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

		/// <summary>
		/// IsDylan is true here, and OEM150SeriesNorrofen inherits it.
		/// </summary>
		public bool IsDylan
		{
			get { return true; }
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
		/// Virtual and false here. OEM150SeriesNorrofen does not override it, so it also reads
		/// false.
		/// </summary>
		public virtual bool IsMetro
		{
			get { return false; }
		}

		public bool IsNarcId
		{
			get { return false; }
		}

		/// <summary>
		/// The same MA string as Dravebex150.
		/// </summary>
		public string MA
		{
			get { return "MA4102 0000 00"; }
		}

		public bool IsMultiServo
		{
			get { return false; }
		}

		public bool IsServo
		{
			get { return false; }
		}

		public virtual bool HasAlarmWarning
		{
			get { return false; }
		}

		public bool HasLowBattProtection
		{
			get { return false; }
		}

        public virtual int LockIndex
		{
            get { return 6; }
		}
	}
}
