using System.Collections.Generic;

namespace IxlaLix.Prox
{
    /// <summary>
    /// Defines a valid Prox format and its attributes.
    /// </summary>
    public abstract class ProxItem
    {

#region Constructor

        /// <summary>
        /// Initialized a new instance of ProxItem.
        /// </summary>
        protected ProxItem()
        {
        }

#endregion

#region Properties

        /// <summary>
        /// Gets the format's id.
        /// </summary>
        public abstract ProxCardFormat ID { get; }

        /// <summary>
        /// Gets the format's key.
        /// </summary>
        public abstract string Key { get; }

        /// <summary>
        /// Gets the format's description.
        /// </summary>
        public abstract string Description { get; }

        /// <summary>
        /// Gets the length of the format's card number in bits.
        /// </summary>
        public abstract int CardNumberLength { get; }


        /// <summary>
        /// Gets the position of the format's card number within a section of bits.
        /// </summary>
        public abstract int CardNumberPosition { get; }

        /// <summary>
        /// Gets the length of the format's facility code in bits.
        /// </summary>
        public abstract int FacilityCodeLength { get; }

        /// <summary>
        /// Gets the position of the format's facility code within a section of bits.
        /// </summary>
        public abstract int FacilityCodePosition { get; }

        /// <summary>
        /// Gets the length of the format's facility user in bits.
        /// </summary>
        public abstract int FacilityUserLength { get; }

        /// <summary>
        /// Gets the position of the format's facility user within a section of bits.
        /// </summary>
        public abstract int FacilityUserPosition { get; }

        /// <summary>
        /// Gets the total length of the format's binary string.
        /// </summary>
        public abstract int TotalLength { get; }

        /// <summary>
        /// Gets a list of parity masks that are used for decoding and encoding.
        /// </summary>
        public abstract List<ProxParityMask> ParityMasks { get; }

        /// <summary>
        /// Gets whether PIN decoding is supported.
        /// </summary>
        public abstract bool HasPinDecodeSupport { get; }

        /// <summary>
        /// Gets whether a facility code is expected.
        /// </summary>
        public abstract bool HasFacilityCodeSupport { get; }

        /// <summary>
        /// Gets whether a facility user is expected.
        /// </summary>
        public abstract bool HasFacilityUserSupport { get; }

        /// <summary>
        /// Gets whether the format requires a facility code when encoding a string.
        /// </summary>
        public abstract bool IsFacilityCodeRequired { get; }

        public abstract List<ProxReaderType> ReaderTypes { get; }

#endregion

#region Methods

        /// <summary>
        /// Converts the specified facility code and card code to a binary string based on the instanced prox format.
        /// </summary>
        /// <param name="facilityCode">The facility code.</param>
        /// <param name="cardNumber">The card number.</param>
        /// <param name="readerType">The reader type used to read the card.</param>
        /// <returns></returns>
        /// <exception cref="System.OverflowException">The facility code or card number are not valid numeric strings.</exception>
        public abstract string ConvertToBinaryString(string facilityCode, string cardNumber, ProxReaderType readerType);
        /// <summary>
        /// Gets the total length of the prox format based on the difference iClass has in the reader's overhead.
        /// </summary>
        /// <param name="readerType">The reader type.</param>
        /// <returns></returns>
        public abstract int TotalLengthForReaderType(ProxReaderType readerType);

        #endregion
    }
}
