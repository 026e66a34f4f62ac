/*
 * Specializes Dravebex150 with its own Ssn, names, latch type "Servo-1" and LockIndex 17. Its
 * FwCode override returns the same keys in the same order as the base: o150, then o156.
 */
using System.Collections.Generic;

namespace IxlaLix.Product
{
    /// <summary>
	/// Dravebex 2 150
	/// </summary>
	public class Dravebex2_150 : Dravebex150
	{
		public override string Ssn
		{
			get { return "36"; }
		}

		public override string Name
		{
			get { return "Dravebex 2 150"; }
		}

		public override string NameLabel
		{
			get { return "DRAVEBEX 2"; }
		}

		public override string NameLockEdit
		{
			get { return "S2 150"; }
		}

		public override string NameLatchType
		{
			get { return "Servo-1"; }
		}

		public override List<string> FwCode
		{
			get { return new List<string> { FwCodeKey.o150, FwCodeKey.o156 }; }
		}

	    public override int LockIndex
	    {
		    get { return 17; }
	    }
	}
}
