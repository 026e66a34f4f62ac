/*
 * Derives from Dravebex2_Adv and keeps its three-latch limit and everything it takes from
 * Lion200_300. It replaces only Ssn, the three name strings and LockIndex.
 */
namespace IxlaLix.Product
{
	public class Dravebex2_AdvDigital : Dravebex2_Adv
	{
		public override string Ssn
		{
			get { return "24"; }
		}

		public override string Name
		{
			get { return "Dravebex 2 Adv Digital"; }
		}

		public override string NameLabel
		{
			get { return "DRAVEBEX 2 DIGITAL"; }
		}

		public override string NameLockEdit
		{
			get { return "S2_200/300 Digital"; }
		}

	    public override int LockIndex
	    {
			get { return 24; }
	    }
	}
}
