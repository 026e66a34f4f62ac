using System.Collections.Generic;
using IxlaLix.Extension;
using IxlaLix.Helper;

namespace IxlaLix.Prox.Formats
{
    /// <summary>
    /// Defines a 42-bit Hid Prox.
    /// </summary>
    public class Hid42Prox : ProxItem
    {
        public override ProxCardFormat ID
        {
            get { return ProxCardFormat.pcf42; }
        }

        public override string Key
        {
            get { return "42"; }
        }

        public override string Description
        {
            get { return "42 bit (H10313C)"; }
        }

        public override int CardNumberLength
        {
            get { return 20; }
        }

        public override int CardNumberPosition
        {
            get { return 26; }
        }

        public override int FacilityCodeLength
        {
            get { return 20; }
        }

        public override int FacilityCodePosition
        {
            get { return 6; }
        }

        public override int FacilityUserLength
        {
            get { return 20; }
        }

        public override int FacilityUserPosition
        {
            get { return 1; }
        }

        public override int TotalLength
        {
            get { return 43; }
        }

        public override List<ProxParityMask> ParityMasks
        {
            get
            {
                return new List<ProxParityMask>
                {
                    new ProxParityMask
                    {
                        Template = "------*1111111111111111111111-------------------",
                        IsEven = false
                    },
                    new ProxParityMask
                    {
                        Template = "------------------------11111111111111111111111*",
                        IsEven = true
                    }
                };
            }
        }

        public override bool HasPinDecodeSupport
        {
            get { return false; }
        }

        public override bool HasFacilityCodeSupport
        {
            get { return true; }
        }

        public override bool HasFacilityUserSupport
        {
            get { return true; }
        }

        public override bool IsFacilityCodeRequired
        {
            get { return true; }
        }

        public override List<ProxReaderType> ReaderTypes
        {
            get { return new List<ProxReaderType>() { ProxReaderType.StandardProx }; }
        }
#region Methods

        public override string ConvertToBinaryString(string facilityCode, string cardNumber, ProxReaderType readerType)
        {
            string bits = "0000010" +
                     cardNumber.NumericToBinaryString(CardNumberLength) +
                     facilityCode.NumericToBinaryString(FacilityCodeLength) + "0";

            ProxHelper.ApplyAllMasks(ref bits, ParityMasks);

            return bits;
        }

        public override int TotalLengthForReaderType(ProxReaderType readerType)
        {
            return TotalLength;
        }

#endregion
    }
}
