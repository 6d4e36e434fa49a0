// Stands in for the GdPicture imaging/PDF SDK: the enums the suite's code uses.
namespace GdPicture
{
    /// <summary>Result of an SDK call. The code compares with OK only.</summary>
    public enum GdPictureStatus
    {
        OK = 0,
        GenericError = 1,
        InvalidParameter = 2,
        FileNotFound = 3,
    }

    /// <summary>Compression of a multi-page TIFF. AUTO: lossless Deflate, 8-bit grey when every pixel is grey, else RGB.</summary>
    public enum TiffCompression
    {
        TiffCompressionAUTO = 0,
    }

    /// <summary>Format of a file, read from its first bytes. 001 takes the PDF route on 1000.</summary>
    public enum DocumentFormat
    {
        DocumentFormatUNKNOWN = 0,
        DocumentFormatBMP = 1,
        DocumentFormatJPEG = 2,
        DocumentFormatPNG = 3,
        DocumentFormatGIF = 4,
        DocumentFormatTIFF = 5,
        DocumentFormatPDF = 1000,
    }
}
