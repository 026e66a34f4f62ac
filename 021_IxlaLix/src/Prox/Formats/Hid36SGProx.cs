using System.Collections.Generic;
using IxlaLix.Extension;
using IxlaLix.Helper;

namespace IxlaLix.Prox.Formats
{
    /// <summary>
    /// Defines a 36-bit Hid SG Prox.
    /// </summary>
    public class Hid36SGProx : ProxItem
    {
        public override ProxCardFormat ID
        {
            get { return ProxCardFormat.pcf36SG; }
        }

        public override string Key
        {
            get { return "36SG"; }
        }

        public override string Description
        {
            get { return "36 bit"; }
        }

        public override int CardNumberLength
        {
            get { return 24; }
        }

        public override int CardNumberPosition
        {
            get { return 12; }
        }

        public override int FacilityCodeLength
        {
            get { return 8; }
        }

        public override int FacilityCodePosition
        {
            get { return 2; }
        }

        public override int FacilityUserLength
        {
            get { return 8; }
        }

        public override int FacilityUserPosition
        {
            get { return 27; }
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
                        Template = "-*11-11-11---11-11-11-11-11-11-11-11-",
                        IsEven = false
                    },
                    new ProxParityMask
                    {
                        Template = "---11-11-1*-1-11-11-11-11-11-11-11-11",
                        IsEven = true
                    },
                    new ProxParityMask
                    {
                        Template = "--1-11-11--*11-11-11-11-11-11-11-11-1",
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
            get { return true;}
        }

        public override List<ProxReaderType> ReaderTypes
        {
            get { return new List<ProxReaderType>() { ProxReaderType.StandardProx, ProxReaderType.iClass }; }
        }

#region Methods

        public override string ConvertToBinaryString(string facilityCode, string cardNumber, ProxReaderType readerType)
        {
            string bits = "10" +
                     facilityCode.NumericToBinaryString(FacilityCodeLength) + "00" +
                     cardNumber.NumericToBinaryString(CardNumberLength) + "1";

            ProxHelper.ApplyAllMasks(ref bits, ParityMasks);

            if (readerType == ProxReaderType.iClass)
            {
                bits = "1" + bits;
            }

            return bits;
        }

        public override int TotalLengthForReaderType(ProxReaderType readerType)
        {
            switch (readerType)
            {
                case ProxReaderType.StandardProx:
                    return TotalLength;
                case ProxReaderType.iClass:
                    return 38;
                default:
                    return TotalLength;
            }
        }

#endregion
    }
}
