// Stand-in for the MessagingToolkit.QRCode library, which NuGet does not serve: only the members that
// bed (001_Barcode) and QR (002_QR) call. Encoding is handed on to the QRCoder package.
using System.Drawing;
using System.IO;
using QRCoder;

namespace MessagingToolkit.QRCode.Codec
{
    public class QRCodeEncoder
    {
        public enum ENCODE_MODE { BYTE }

        public enum ERROR_CORRECTION { M = QRCodeGenerator.ECCLevel.M, H = QRCodeGenerator.ECCLevel.H }

        public ENCODE_MODE QRCodeEncodeMode { get; set; }
        public ERROR_CORRECTION QRCodeErrorCorrect { get; set; }
        public int QRCodeScale { get; set; }
        // 0 lets the encoder take the smallest version that holds the data.
        public int QRCodeVersion { get; set; }

        // Throws when the data does not fit the set version and error correction.
        public Bitmap Encode(string content)
        {
            QRCodeData data = new QRCodeGenerator().CreateQrCode(content, (QRCodeGenerator.ECCLevel)QRCodeErrorCorrect,
                true /* byte mode */, false, QRCodeGenerator.EciMode.Default, QRCodeVersion == 0 ? -1 : QRCodeVersion);
            // A BMP drawn pixel by pixel: GDI+ drawing under Mono widens each module by a pixel.
            return new Bitmap(new MemoryStream(new BitmapByteQRCode(data).GetGraphic(QRCodeScale)));
        }
    }
}
