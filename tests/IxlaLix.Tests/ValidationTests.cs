using IxlaLix.Helper;
using Xunit;

namespace IxlaLix.Tests
{
    public class ValidationTests
    {
        [Fact]
        public void PlainAddressIsValid()
        {
            Assert.True(ValidationHelper.IsValidEmail(" ops@example.com "));
        }

        [Fact]
        public void AddressEndingInDotIsRefused()
        {
            Assert.False(ValidationHelper.IsValidEmail("ops@example.com."));
        }

        [Fact]
        public void TextWithoutAtIsRefused()
        {
            Assert.False(ValidationHelper.IsValidEmail("ops.example.com"));
        }

        [Fact]
        public void AddressWithDisplayNameIsRefused()
        {
            Assert.False(ValidationHelper.IsValidEmail("Ops <ops@example.com>"));
        }
    }
}
