namespace IxlaLix.Prox
{
    /// <summary>
    /// Prox card formats. The first values are those lvupdate stored before (pcf36G was pcf36G10901).
    /// </summary>
    public enum ProxCardFormat
    {
        pcf26 = 0,
        pcf33 = 1,
        pcf33B = 2,
        pcf34 = 3,
        pcf35 = 4,
        pcf35B = 5,
        pcf36SG = 6,
        pcf36G = 7,
        pcf37 = 8,
        pcf37FC = 9,
        pcf42 = 11,
        pcf48 = 12,
        pcf36H = 13,
        pcf34W = 14,
        pcf35H = 15,
        pcf36M = 16,
        pcf37KAISER = 17,
        pcf37KAISERB = 18,
        pcf32MIFARE = 19,
        // The names lvupdate gives the same formats; F37B is its 37-bit pcf37B4.
        F26 = pcf26, F33 = pcf33, F33B = pcf33B, F34 = pcf34, F35 = pcf35, F35B = pcf35B, F36SG = pcf36SG,
        F36G = pcf36G, F36H = pcf36H, F37NOFC = pcf37, F37WITHFC = pcf37FC, F37B = 10, F42BI = pcf42,
        F48 = pcf48, Mifare32 = pcf32MIFARE,
        // The facility-code user formats of lvupdate's audit processing.
        StdWiegand_26bit = pcf26, StdWiegand_37bit_FC = pcf37FC, HID_33bit = pcf33, HID_33bit_B = pcf33B,
        HID_34bit = pcf34, HID_35bit = pcf35, HID_35bit_B = pcf35B, Siemens_36bit = pcf36SG, G10901 = pcf36G,
        Net_32Bit = pcf42, HidCorporate1000FC35 = 20, Cdp1 = 21, DefaultIdsComplex = 22, DefaultIdsSimple = 23,
        HidDirect = 24,
    }

    /// <summary>
    /// The reader a card is read with; iClass readers add a leading bit to some formats.
    /// Standard is the name LockView uses for StandardProx.
    /// </summary>
    public enum ProxReaderType
    {
        StandardProx = 0,
        iClass = 1,
        Standard = StandardProx,
        StdProx = StandardProx,
        IClass = iClass,
        IsProxInterface = iClass,
    }

    /// <summary>
    /// One parity bit of a format. In Template, '*' is the parity bit, '1' the bits it covers and
    /// '-' the bits it ignores. IsEven: the covered bits and the parity bit hold an even count of ones.
    /// </summary>
    public class ProxParityMask
    {
        public string Template { get; set; }
        public bool IsEven { get; set; }
    }
}
