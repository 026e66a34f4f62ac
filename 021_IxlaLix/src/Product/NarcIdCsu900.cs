/*
 * Specializes NarcId with its own Ssn, names, LockIndex 27 and a single Lemr firmware key. It
 * keeps the "lemmy" prefix, the limits, the flags and CanDeleteUser false from the base.
 */
using System.Collections.Generic;

namespace IxlaLix.Product
{
	/// <summary>
	/// Narc iD
	/// </summary>
	public class NarcIdCsu900 : NarcId
	{
		public override string Ssn
		{
			get { return "73"; }
		}

		public override string Name
		{
			get { return "Narc iD CSU 900"; }
		}

		public override string NameLabel
		{
			get { return "Narc iD CSU 900"; }
		}

		public override string NameLockEdit
		{
			get { return ""; }
		}

		public override List<string> FwCode
		{
			get { return new List<string> { FwCodeKey.Lemr }; }
		}

		public override string MA
		{
			get { return "@TODO"; }
		}

		public override int LockIndex
		{
			get { return 27; }
		}
	}
}
