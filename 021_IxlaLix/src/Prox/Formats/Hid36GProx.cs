using System.Collections.Generic;
using IxlaLix.Extension;
using IxlaLix.Helper;

namespace IxlaLix.Prox.Formats
{
    /// <summary>
    /// Defines a 36-bit Hid G Prox.
    /// </summary>
    public class Hid36GProx : ProxItem
    {
        public override ProxCardFormat ID
        {
            get { return ProxCardFormat.pcf36G; }
        }

        public override string Key
        {
            get { return "36G"; }
        }

        public override string Description
        {
            get { return "36 bit (G10901)"; }
        }

        public override int CardNumberLength
        {
            get { return 20; }
        }

        public override int CardNumberPosition
        {
            get { return 16; }
        }

        public override int FacilityCodeLength
        {
            get { return 10; }
        }

        public override int FacilityCodePosition
        {
            get { return 6; }
        }

        public override int FacilityUserLength
        {
            get { return 10; }
        }

        public override int FacilityUserPosition
        {
            get { return 21; }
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
                            Template = "-*111111111111111111-----------------",
                            IsEven = true
                        },
                        new ProxParityMask
                        {
                            Template = "------------------111111111111111111*",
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
            get { return true; }
        }

        public override bool IsFacilityCodeRequired
        {
            get { return true; }
        }

        public override List<ProxReaderType> ReaderTypes
        {
            get { return new List<ProxReaderType>() { ProxReaderType.StandardProx, ProxReaderType.iClass }; }
        }

#region Methods

        public override string ConvertToBinaryString(string facilityCode, string cardNumber, ProxReaderType readerType)
        {
            string bits = "100000" +
                     facilityCode.NumericToBinaryString(FacilityCodeLength) +
                     cardNumber.NumericToBinaryString(CardNumberLength) + "0";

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
