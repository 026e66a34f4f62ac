/*
 * Describes one fixed lock model through ILock, with every member returning a constant. Its Type
 * comes from LOCKTYPES.LT_ELOCK, value 1, and TypeString repeats that constant's name as text.
 * Code that holds it as ILock reads the firmware filename prefix through an explicit
 * implementation that forwards to HW_Filename_Prefix. No state is stored, so members can be read
 * in any order.
 */
using System;
using System.Collections.Generic;
namespace IxlaLix.Product
{
	public class NarcID : ILock
	{
		public string SSN { get { return "71"; } }
		public short Type { get { return LOCKTYPES.LT_ELOCK; } }
		public string LockTypeChar { get { return "C"; } }
		public string TypeString { get { return "LT_ELOCK"; } }
		public string Name { get { return "Narc iD"; } }
		public string NameLabel { get { return "Narc iD"; } }
		public string NameLockEdit { get { return ""; } }      // in lockedit
		public string NameLatchType { get { return ""; } }		// latch names
		/// <summary>
		/// A new list is built on each read, so changes a caller makes to it do not carry over to
		/// later reads.
		/// </summary>
		public List<string> FwCode { get { return new List<string>() { "LEMM" }; } }
		public string HW_Filename_Prefix { get { return "lemmy"; } }
		string ILock.FwFilenamePrefix => HW_Filename_Prefix;
		public int MaxUsers { get { return 3000; } }
		public int MaxLatches { get { return 1; } }
		public bool CanDeleteUser { get { return false; } }
		public int GetMemoryChip { get { return 1; } }
		public bool HasResistor { get { return false; } }
		public bool HasSplitter { get { return false; } }
		public bool HasNetwork { get { return true; } }
		public bool HasDisplay { get { return true; } }
		public bool IsDylan { get { return false; } }
		public bool IsFlexLion { get { return false; } }
		public bool IsHub { get { return false; } }
		public bool IsMetro { get { return false; } }
		public string MA { get { return "MA4154 0000 00"; } }
		public bool IsMultiServo { get { return false; } }
		public bool IsServo { get { return false; } }
		public bool HasAlarmWarning { get { return false; } }
		public bool HasLowBattProtection { get { return false; } }

		public int LockIndex { get { return 15; } }
	}
}
