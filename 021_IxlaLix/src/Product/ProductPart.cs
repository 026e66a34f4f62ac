/*
 * Holds a nested enum naming two memory chip variants.
 */
namespace IxlaLix.Product
{
    public class ProductPart
    {
        public enum MemoryChip
        {
            Alpha,
            Beta,
        }
    }
}
