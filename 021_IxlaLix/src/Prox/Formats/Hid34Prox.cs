using System.Collections.Generic;
using IxlaLix.Helper;
using IxlaLix.Extension;


namespace IxlaLix.Prox.Formats
{
    public class Hid34Prox : ProxItem
    {
        #region Main public properties, all must be overriden

        // the ID of this card format
        public override ProxCardFormat ID { get { return ProxCardFormat.pcf34; } }
        // The key for settings and such
        public override string Key { get { return "34"; } }
        // human readable description of this prox card type
        public override string Description { get { return "34 bit (H10306)"; } }
        /// the length of the card number field
        public override int CardNumberLength { get { return 16; } }
        // the position of the card number field
        public override int CardNumberPosition { get { return 18; } }
        // the length of the facility code field
        public override int FacilityCodeLength { get { return 16; } }
        // the position of the facility code field
        public override int FacilityCodePosition { get { return 2; } }
        // the length of the facility user field
        public override int FacilityUserLength { get { return 16; } }
        // the position of the facility user field
        public override int FacilityUserPosition { get { return 17; } }
        // the total length of the prox card in bits
        public override int TotalLength { get { return 35; } }
        // the locations and odd/even checks of the parity masks
        public override List<ProxParityMask> ParityMasks
        {
          get
          {
            return new List<ProxParityMask>
            {
              new ProxParityMask {Template="-*1111111111111111-----------------", IsEven = true},
              new ProxParityMask {Template="------------------1111111111111111*", IsEven = false},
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
        public override bool HasFacilityUserSupport { get { return true; } }
        // is this format require facility codes or optional
        public override bool IsFacilityCodeRequired { get { return true; } }
        // the list of reader types supported by this card
        public override List<ProxReaderType> ReaderTypes
        {
            get
            {
                return new List<ProxReaderType>
                {
                    ProxReaderType.StandardProx,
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
          return bin;
        }
        public override int TotalLengthForReaderType(ProxReaderType readerType)
        {
          // this has a consistent total length on all reader types
          return TotalLength;
        }

        #endregion
    }
}
