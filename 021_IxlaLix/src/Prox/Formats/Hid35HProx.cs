using System.Collections.Generic;
using IxlaLix.Helper;
using IxlaLix.Extension;

namespace IxlaLix.Prox.Formats
{
    public class Hid35HProx : ProxItem
    {
        #region Main public properties, all must be overriden

        // the ID of this card format
        public override ProxCardFormat ID { get { return ProxCardFormat.pcf35H; } }
        // The key for settings and such
        public override string Key { get { return "35H"; } }
        // human readable description of this prox card type
        public override string Description { get { return "35 bit (H50217)"; } }
        /// the length of the card number field
        public override int CardNumberLength { get { return 20; } }
        // the position of the card number field
        public override int CardNumberPosition { get { return 14; } }
        // the length of the facility code field
        public override int FacilityCodeLength { get { return 12; } }
        // the position of the facility code field
        public override int FacilityCodePosition { get { return 2; } }
        // the length of the facility user field
        public override int FacilityUserLength { get { return 0; } }
        // the position of the facility user field
        public override int FacilityUserPosition { get { return 0; } }
        // the total length of the prox card in bits
        public override int TotalLength { get { return 35; } }
        // the locations and odd/even checks of the parity masks
        public override List<ProxParityMask> ParityMasks
        {
          get
          {
            return new List<ProxParityMask>
            {
              new ProxParityMask {Template="-*11-11-11-11-11-11-11-11-11-11-11-", IsEven = true},
              new ProxParityMask {Template="-11-11-11-11-11-11-11-11-11-11-11-*", IsEven = false},
              new ProxParityMask {Template="*1111111111111111111111111111111111", IsEven = false},
            };
          }
        }
        // does this prox card build support pin decode
        public override bool HasPinDecodeSupport
        {
            get { return false; }
        }
        // does this prox card support facility codes
        public override bool HasFacilityCodeSupport { get { return true; } }
        // does this format have facility user support
        public override bool HasFacilityUserSupport { get { return false; } }
        // is this format require facility codes or optional
        public override bool IsFacilityCodeRequired { get { return true; } }
        // the list of reader types supported by this card
        public override List<ProxReaderType> ReaderTypes
        {
            get
            {
                return new List<ProxReaderType>
                {
                    ProxReaderType.iClass
                };
            }
        }

        #endregion

        #region Methods

        public override string ConvertToBinaryString(string facilityCode, string cardNumber, ProxReaderType readerType)
        {
          // pad the card number to the correct length with 0s
          var bin = "10" +
            facilityCode.NumericToBinaryString(FacilityCodeLength) +
            cardNumber.NumericToBinaryString(CardNumberLength) + "1";
          ProxHelper.ApplyAllMasks(ref bin, ParityMasks);
          // if this is a iclass swap block we shift the card over one bit and add a 1
          if (readerType == ProxReaderType.iClass)
          {
            bin = "1" + bin;
          }

          // return the binary string
          return bin;
        }
        public override int TotalLengthForReaderType(ProxReaderType readerType)
        {
          // the iclass encoding adds a leading bit to the total length
          return readerType == ProxReaderType.iClass ? TotalLength + 1 : TotalLength;
        }

        #endregion
    }
}
