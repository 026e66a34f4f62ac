/*
 * Specializes NarcId with its own Ssn, names, LockIndex 26 and a single Leme firmware key. It
 * keeps the "lemmy" prefix, the limits, the flags and CanDeleteUser false from the base.
 */
using System.Collections.Generic;

namespace IxlaLix.Product
{
	/// <summary>
	/// NarciD
	/// </summary>
	public class NarcIdEagle : NarcId
	{
		public override string Ssn
		{
			get { return "72"; }
		}

		public override string Name
		{
			get { return "Narc iD Eagle"; }
		}

		public override string NameLabel
		{
			get { return "Narc iD Eagle"; }
		}

        public override string NameLockEdit
		{
			get { return ""; }
		}

		public override List<string> FwCode
		{
			get { return new List<string> { FwCodeKey.Leme }; }
		}

		public override string MA
		{
            get { return "@TODO"; }
		}

		public override int LockIndex
		{
			get { return 26; }
		}
	}
}
