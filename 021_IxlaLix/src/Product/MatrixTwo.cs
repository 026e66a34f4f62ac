/*
 * Derives from Dravebex2_Adv, so it takes the three-latch limit and the firmware, flags and limits
 * of Lion200_300. It replaces only Ssn, the names and LockIndex 18.
 */
namespace IxlaLix.Product
{
    /// <summary>
	/// MatrixTwo
	/// </summary>
	public class MatrixTwo : Dravebex2_Adv
	{
		public override string Ssn
		{
			get { return "26"; }
		}

		public override string Name
		{
			get { return "Matrix 2.0"; }
		}

		public override string NameLabel
		{
			get { return "MATRIX 2.0"; }
		}

        public override string NameLockEdit
		{
			get { return "Matrix 2.0"; }
		}

	    public override int LockIndex
	    {
		    get { return 18; }
	    }
	}
}
