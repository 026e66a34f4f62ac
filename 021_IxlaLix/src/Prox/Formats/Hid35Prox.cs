using System.Collections.Generic;
using IxlaLix.Extension;
using IxlaLix.Helper;

namespace IxlaLix.Prox.Formats
{
    /// <summary>
    /// Defines a 35-bit Hid Prox.
    /// </summary>
    public class Hid35Prox : ProxItem
    {
        public override ProxCardFormat ID
        {
            get { return ProxCardFormat.pcf35; }
        }

        public override string Key
        {
            get { return "35"; }
        }

        public override string Description
        {
            get { return "35 bit (Corp 1000)"; }
        }

        public override int CardNumberLength
        {
            get { return 20; }
        }

        public override int CardNumberPosition
        {
            get { return 15; }
        }

        public override int FacilityCodeLength
        {
            get { return 12; }
        }

        public override int FacilityCodePosition
        {
            get { return 3; }
        }

        public override int FacilityUserLength
        {
            get { return 12; }
        }

        public override int FacilityUserPosition
        {
            get { return 21; }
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
                Template = "-*--1--1--1--1--1--1--1--1--1--1--1-",
                IsEven = true
            },
            new ProxParityMask
            {
                Template = "--*11-11-11-11-11-11-11-11-11-11-11-",
                IsEven = true
            },
            new ProxParityMask
            {
                Template = "----11-11-11-11-11-11-11-11-11-11-1*",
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
            get { return new List<ProxReaderType>() { ProxReaderType.StandardProx }; }
        }

#region Methods

        public override string ConvertToBinaryString(string facilityCode, string cardNumber, ProxReaderType readerType)
        {
            string bits = "100" +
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
