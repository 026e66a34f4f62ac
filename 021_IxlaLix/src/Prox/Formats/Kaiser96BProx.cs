using System.Collections.Generic;
using IxlaLix.Extension;
using IxlaLix.Helper;

namespace IxlaLix.Prox.Formats
{
    /// <summary>
    /// Defines a 37-bit Kaiser 96B Prox.
    /// </summary>
    public class Kaiser96BProx : ProxItem
    {
        public override ProxCardFormat ID
        {
            get { return ProxCardFormat.pcf37KAISERB; }
        }

        public override string Key
        {
            get { return "SK96B"; }
        }

        public override string Description
        {
            get { return "37 bit (SK 96B)"; }
        }

        public override int CardNumberLength
        {
            get { return 23; }
        }

        public override int CardNumberPosition
        {
            get { return 13; }
        }

        public override int FacilityCodeLength
        {
            get { return 12; }
        }

        public override int FacilityCodePosition
        {
            get { return 1; }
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
                        Template = "*1111111111111111111-----------------",
                        IsEven = true
                    },
                    new ProxParityMask
                    {
                        Template = "-----------------1111111111111111111*",
                        IsEven = false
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
                     facilityCode.NumericToBinaryString(FacilityCodeLength) +
                     cardNumber.NumericToBinaryString(CardNumberLength) + "1";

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
