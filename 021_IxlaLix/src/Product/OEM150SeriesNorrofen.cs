/*
 * Specializes OEM150Series with its own Ssn, Name and LockIndex 20. Its FwCode override returns
 * the same o150, o156 list as the base. NameLabel, the flags and the limits are inherited.
 */
using System.Collections.Generic;

namespace IxlaLix.Product
{
	public class OEM150SeriesNorrofen : OEM150Series
	{
		public override string Ssn
		{
			get { return "34"; }
		}

		public override string Name
		{
			get { return "150 OEM (Dylan-Norrofen)"; }
		}

		public override List<string> FwCode
		{
			get { return new List<string> { FwCodeKey.o150, FwCodeKey.o156 }; }
		}

		public override int LockIndex
		{
			get { return 20; }
		}
	}
}
