/*
 * Reuses Dravebex150 but reports its own Ssn, names and LockIndex 23. The edit name, latch type,
 * firmware keys, limits and flags all come from the base unchanged.
 */
namespace IxlaLix.Product
{
	/// <summary>
	/// DravebexDigital150
	/// </summary>
	public class Dravebex150Digital : Dravebex150
	{
		public override string Ssn
		{
			get { return "35"; }
		}

		public override string Name
		{
			get { return "Dravebex 2 Digital"; }
		}

		public override string NameLabel
		{
			get { return "DRAVEBEX 2 DIGITAL"; }
		}

	    public override int LockIndex
	    {
		    get { return 23; }
	    }
	}
}
