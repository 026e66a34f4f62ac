using IxlaLix.Helper;
using IxlaLix.Product;
using Xunit;

namespace IxlaLix.Tests
{
    public class ProductTests
    {
        [Fact]
        public void SerialNumberFindsItsProductAndLimits()
        {
            // Characters 5 and 6 of a lock serial number are the product's Ssn.
            ILock product = ProductHelper.GetByLsn("1234710000000001");

            Assert.IsType<NarcId>(product);
            Assert.Equal(3000, product.MaxUsers);
            Assert.Equal(1, product.MaxLatches);
            Assert.True(product.IsNarcId);
        }

        [Fact]
        public void SsnFindsTheOverridingProduct()
        {
            ILock product = ProductHelper.GetBySsn("25");

            Assert.IsType<Dravebex2_Adv>(product);
            Assert.Equal(3, product.MaxLatches);
        }

        [Fact]
        public void SerialOfWrongLengthIsRefused()
        {
            Assert.Null(ProductHelper.GetByLsn("123471"));
            Assert.Null(ProductHelper.GetBySsn("710"));
        }

        [Fact]
        public void EachProductHasItsOwnSsnAndListIndex()
        {
            Assert.Equal(ProductHelper.LockProducts.Count, new System.Collections.Generic.HashSet<string>(ProductHelper.LockProducts.ConvertAll(p => p.Ssn)).Count);
            Assert.Equal(ProductHelper.LockProducts.Count, new System.Collections.Generic.HashSet<int>(ProductHelper.LockProducts.ConvertAll(p => p.LockIndex)).Count);
        }
    }
}
