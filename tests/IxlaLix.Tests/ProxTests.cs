using System;
using System.Linq;
using IxlaLix.Extension;
using IxlaLix.Helper;
using IxlaLix.Prox;
using IxlaLix.Prox.Formats;
using Xunit;

namespace IxlaLix.Tests
{
    public class ProxTests
    {
        [Fact]
        public void H10301CardGetsItsBitsAndParity()
        {
            var format = ProxHelper.ProxList.First(f => f.ID == ProxCardFormat.pcf26);

            // Leading 1, even parity, facility 1, card 1, odd parity.
            Assert.Equal("1" + "1" + "00000001" + "0000000000000001" + "0",
                format.ConvertToBinaryString("1", "1", ProxReaderType.StandardProx));
        }

        [Fact]
        public void EveryFormatMeetsItsOwnParityMasks()
        {
            foreach (var format in ProxHelper.ProxList.Where(f => f.ReaderTypes.Contains(ProxReaderType.StandardProx)))
            {
                string bits = format.ConvertToBinaryString("3", "1234", ProxReaderType.StandardProx);

                Assert.True(bits.All(c => c == '0' || c == '1'), format.Key);
                foreach (var mask in format.ParityMasks)
                {
                    int ones = mask.Template.Select((t, i) => t != '-' && bits[i] == '1').Count(one => one);
                    Assert.True(ones % 2 == (mask.IsEven ? 0 : 1), $"{format.Key} {mask.Template}");
                }
            }
        }

        [Fact]
        public void IClassReaderAddsALeadingOne()
        {
            var format = new Hid37Prox();

            string standard = format.ConvertToBinaryString("", "1234", ProxReaderType.StandardProx);

            Assert.Equal("1" + standard, format.ConvertToBinaryString("", "1234", ProxReaderType.iClass));
        }

        [Fact]
        public void IClassLengthIsTheLengthOfTheIClassBits()
        {
            foreach (var format in ProxHelper.ProxList.Where(f => f.ReaderTypes.Contains(ProxReaderType.iClass)))
            {
                Assert.True(format.ConvertToBinaryString("3", "1234", ProxReaderType.iClass).Length ==
                    format.TotalLengthForReaderType(ProxReaderType.iClass), format.Key);
            }
        }

        [Fact]
        public void FacilityCodeTooWideForItsFieldIsRefused()
        {
            var format = new Hid26Prox();

            Assert.Throws<OverflowException>(() => format.ConvertToBinaryString("256", "1", ProxReaderType.StandardProx));
        }

        [Fact]
        public void Hid48RefusesAnUnknownReaderType()
        {
            Assert.Throws<ArgumentOutOfRangeException>(() => new Hid48Prox().ConvertToBinaryString("1", "1", (ProxReaderType)7));
        }

        [Fact]
        public void MifareCardSurvivesTheStoredCode()
        {
            // As lvupdate stores a MIFARE card: 48 bits as octal digits, then the card's own encoding.
            var mifare = new Mifare32Prox();
            string stored = mifare.EncodeCardNumber(
                mifare.ConvertToBinaryString("", "3000000000", ProxReaderType.StandardProx).BinaryStringToBase64(48));

            Assert.Equal(16, stored.Length);
            Assert.Equal("3000000000", mifare.DecodeCardNumber(stored));
        }

        [Fact]
        public void StoredCodeReadsBackAsTheSameBits()
        {
            string bits = new Hid26Prox().ConvertToBinaryString("1", "1", ProxReaderType.StandardProx);

            Assert.EndsWith(bits, bits.BinaryStringToBase64(48).Base64toBinaryString());
        }
    }
}
