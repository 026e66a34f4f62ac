/*
 * Reuses Lion200_300, so it inherits Type Cabinet, the SrvFm firmware key, the "Main+3" latch type
 * and the flags. It overrides Ssn, the names, LockIndex 19 and the latch limit, which becomes 3.
 */
namespace IxlaLix.Product
{
	/// <summary>
	/// Dravebex2_200_300
	/// </summary>
	public class Dravebex2_Adv : Lion200_300
	{
		public override string Ssn
		{
			get { return "25"; }
		}

		public override string Name
		{
			get { return "Dravebex 2 Adv"; }
		}

		public override string NameLabel
		{
			get { return "DRAVEBEX 2"; }
		}

		public override string NameLockEdit
		{
			get { return "S2 200/300"; }
		}

	    public override int MaxLatches
		{
			get { return 3; }
		}

	    public override int LockIndex
	    {
			get { return 19; }
	    }
	}
}
