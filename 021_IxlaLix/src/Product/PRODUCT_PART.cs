/*
 * Memory chip identifiers, ALPHA as 0 and BETA as 1, nested in PRODUCT_PART.
 */
namespace IxlaLix.Product
{
	public class PRODUCT_PART
	{
		public enum MEMORY_CHIP
		{
			ALPHA = 0,
			BETA = 1
		}
	}
}
