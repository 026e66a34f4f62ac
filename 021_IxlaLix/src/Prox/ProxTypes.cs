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
