using System;
using System.Collections.Generic;
using IxlaLix.Extension;

namespace IxlaLix.Prox.Formats
{
    /// <summary>
    /// Defines a 32-bit MIFARE Prox.
    /// </summary>
    public class Mifare32Prox : ProxItem
    {
        public override ProxCardFormat ID
        {
            get { return ProxCardFormat.pcf32MIFARE; }
        }

        public override string Key
        {
            get { return "32MIFARE"; }
        }

        public override string Description
        {
            get { return "32 bit (MiFARE Plus - ISO 14443-4)"; }
        }

        public override int CardNumberLength
        {
            get { return 32; }
        }

        public override int CardNumberPosition
        {
            get { return 0; }
        }

        public override int FacilityCodeLength
        {
            get { return 0; }
        }

        public override int FacilityCodePosition
        {
            get { return 0; }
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
            get { return 32; }
        }

        public override List<ProxParityMask> ParityMasks
        {
            get { return new List<ProxParityMask>(); }
        }

        public override bool HasPinDecodeSupport
        {
            get { return true; }
        }

        public override bool HasFacilityCodeSupport
        {
            get { return false; }
        }

        public override bool HasFacilityUserSupport
        {
            get { return false; }
        }

        public override bool IsFacilityCodeRequired
        {
            get { return false; }
        }

        public override List<ProxReaderType> ReaderTypes
        {
            get { return new List<ProxReaderType>() { ProxReaderType.StandardProx }; }
        }
#region Methods

        public override string ConvertToBinaryString(string facilityCode, string cardNumber, ProxReaderType readerType)
        {
            return cardNumber.NumericToBinaryString(CardNumberLength);
        }

        public override int TotalLengthForReaderType(ProxReaderType readerType)
        {
            return TotalLength;
        }

        /// <summary>
        /// Decodes the card number of the specified data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns></returns>
        /// <exception cref="System.FormatException">data is in an invalid format.</exception>
        public string DecodeCardNumber(string data)
        {
            int pin_parity = Convert.ToInt32(data.Substring(5, 1)) - 4;

            // Shift array to NCIT encoding
            data = data.Remove(0, 1).Insert(0, "0");
            data = data.Remove(5, 1).Insert(5, pin_parity.ToString());

            return Convert.ToInt64("0" + data.Substring(data.Length - 12), 8).ToString();
        }

        /// <summary>
        /// Encodes the card number of the specified data.
        /// </summary>
        /// <param name="data">The data.</param>
        /// <returns></returns>
        public string EncodeCardNumber(string data)
        {
            int pin_parity = Convert.ToInt32(data.Substring(5, 1)) + 4;

            // Shift array back to the stored encoding
            data = data.Remove(0, 1).Insert(0, "8");
            data = data.Remove(5, 1).Insert(5, pin_parity.ToString());

            return data;
        }

#endregion
    }
}
