using System;
using System.Collections.Generic;
using IxlaLix.Extension;
using IxlaLix.Helper;

namespace IxlaLix.Prox.Formats
{
    /// <summary>
    /// Defines a 48-bit Hid Prox.
    /// </summary>
    public class Hid48Prox : ProxItem
    {
        public override ProxCardFormat ID
        {
            get { return ProxCardFormat.pcf48; }
        }

        public override string Key
        {
            get { return "48"; }
        }

        public override string Description
        {
            get { return "48 bit (Corp 1000)"; }
        }

        public override int CardNumberLength
        {
            get { return 23; }
        }

        public override int CardNumberPosition
        {
            get { return 24; }
        }

        public override int FacilityCodeLength
        {
            get { return 22; }
        }

        public override int FacilityCodePosition
        {
            get { return 2; }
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
            get { return 49; }
        }

        public override List<ProxParityMask> ParityMasks
        {
            get { return new List<ProxParityMask>(); }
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
            get { return new List<ProxReaderType>() { ProxReaderType.StandardProx, ProxReaderType.iClass }; }
        }

#region Methods

        public override string ConvertToBinaryString(string facilityCode, string cardNumber, ProxReaderType readerType)
        {
            string bits = "";
            List<ProxParityMask> masks = new List<ProxParityMask>();

            switch (readerType)
            {
                case ProxReaderType.StandardProx:
                    bits =
                        "100" +
                        facilityCode.NumericToBinaryString(FacilityCodeLength) +
                        cardNumber.NumericToBinaryString(CardNumberLength) + "1";

                    masks = new List<ProxParityMask>
                        {
                            new ProxParityMask
                            {
                                Template = "--*-11-11-11-11-11-11-11-11-11-11-11-11-11-11-11-",
                                IsEven = true
                            },
                            new ProxParityMask
                            {
                                Template = "---11-11-11-11-11-11-11-11-11-11-11-11-11-11-11-*",
                                IsEven = false
                            },
                            new ProxParityMask
                            {
                                Template = "-*11111111111111111111111111111111111111111111111",
                                IsEven = false
                            }
                        };
                    break;
                case ProxReaderType.iClass:
                    bits =
                        "10" +
                        facilityCode.NumericToBinaryString(FacilityCodeLength) +
                        cardNumber.NumericToBinaryString(CardNumberLength) + "1";

                    masks = new List<ProxParityMask>
                        {
                            new ProxParityMask
                            {
                                Template = "-*-11-11-11-11-11-11-11-11-11-11-11-11-11-11-11-",
                                IsEven = true
                            },
                            new ProxParityMask
                            {
                                Template = "--11-11-11-11-11-11-11-11-11-11-11-11-11-11-11-*",
                                IsEven = false
                            },
                            new ProxParityMask
                            {
                                Template = "*11111111111111111111111111111111111111111111111",
                                IsEven = false
                            }
                        };
                    break;
                default:
                    throw new ArgumentOutOfRangeException("readerType", readerType, null);
            }
            
            ProxHelper.ApplyAllMasks(ref bits, masks);

            return bits;
        }

        public override int TotalLengthForReaderType(ProxReaderType readerType)
        {
            return readerType == ProxReaderType.iClass ? TotalLength - 1 : TotalLength;
        }

#endregion
    }
}
