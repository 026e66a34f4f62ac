using System.Collections.Generic;
using IxlaLix.Extension;
using IxlaLix.Helper;

namespace IxlaLix.Prox.Formats
{
    /// <summary>
    /// Defines a 36-bit Hid M Prox.
    /// </summary>
    public class Hid36MProx : ProxItem
    {
        public override ProxCardFormat ID
        {
            get { return ProxCardFormat.pcf36M; }
        }

        public override string Key
        {
            get { return "36M"; }
        }

        public override string Description
        {
            get { return "36 bit (H10313M)"; }
        }

        public override int CardNumberLength
        {
            get { return 30; }
        }

        public override int CardNumberPosition
        {
            get { return 1; }
        }

        public override int FacilityCodeLength
        {
            get { return 4; }
        }

        public override int FacilityCodePosition
        {
            get { return 31; }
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
            get { return 36; }
        }

        public override List<ProxParityMask> ParityMasks
        {
            get
            {
                return new List<ProxParityMask>
                {
                    new ProxParityMask
                    {
                        Template = "*111111111111111111111111111111-----",
                        IsEven = true
                    },
                    new ProxParityMask
                    {
                        Template = "----------------1111111111111111111*",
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
            get { return true;}
        }

        public override List<ProxReaderType> ReaderTypes
        {
            get { return new List<ProxReaderType>() { ProxReaderType.iClass }; }
        }

#region Methods

        public override string ConvertToBinaryString(string facilityCode, string cardNumber, ProxReaderType readerType)
        {
            string bits = "0" +
                     cardNumber.NumericToBinaryString(CardNumberLength) +
                     facilityCode.NumericToBinaryString(FacilityCodeLength) + "0";

            ProxHelper.ApplyAllMasks(ref bits, ParityMasks);

            if (readerType == ProxReaderType.iClass)
            {
                bits = "1" + bits;
            }
            return bits;
        }

        public override int TotalLengthForReaderType(ProxReaderType readerType)
        {
            return readerType == ProxReaderType.iClass ? TotalLength + 1 : TotalLength;
        }

#endregion
    }
}
