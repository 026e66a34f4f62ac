using System.Collections.Generic;
using IxlaLix.Extension;
using IxlaLix.Helper;

namespace IxlaLix.Prox.Formats
{
    /// <summary>
    /// Defines a 36-bit Hid H Prox.
    /// </summary>
    public class Hid36HProx : ProxItem
    {

        public override ProxCardFormat ID
        {
            get { return ProxCardFormat.pcf36H; }
        }

        public override string Key
        {
            get { return "36H"; }
        }

        public override string Description
        {
            get { return "36 bit (H10313A)"; }
        }

        public override int CardNumberLength
        {
            get { return 24; }
        }

        public override int CardNumberPosition
        {
            get { return 1; }
        }

        public override int FacilityCodeLength
        {
            get { return 10; }
        }

        public override int FacilityCodePosition
        {
            get { return 26; }
        }

        public override int FacilityUserLength
        {
            get { return 0; }
        }

        public override int FacilityUserPosition
        {
            get { return 0; }
        }

        public override int TotalLength
        {
            get { return 37; }
        }

        public override List<ProxParityMask> ParityMasks
        {
            get
            {
                return new List<ProxParityMask>
                {
                    new ProxParityMask
                    {
                        Template = "-111111111111111111111111*-----------",
                        IsEven = false
                    },
                    new ProxParityMask
                    {
                        Template = "----------------11111111111111111111*",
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
            get { return false; }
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
            string bits = "1" +
                     cardNumber.NumericToBinaryString(CardNumberLength) + "0" +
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
