/*
 * Lock type codes as short constants; each nonzero value is a distinct power of two.
 */
namespace IxlaLix.Product
{
	public class LOCKTYPES
	{
		public const short LT_UNDEFINED = 0;
		public const short LT_ELOCK = 1;
		public const short LT_GALLETEC = 2;
		public const short LT_DORTATRO = 4;
		public const short LT_OEM = 8;
		public const short LT_CABINET = 16;
		public const short LT_E150 = 32;

	}
}
