// Stand-in for the MessagingToolkit.QRCode library (see QRCodeEncoder.cs). Decoding is handed on to
// the ZXing.Net package.
using System;
using MessagingToolkit.QRCode.Codec.Data;
using ZXing;

namespace MessagingToolkit.QRCode.Codec
{
    public class QRCodeDecoder
    {
        // Throws when the image holds no QR code that can be read.
        public string decode(QRCodeBitmapImage image)
        {
            BarcodeReader reader = new BarcodeReader();
            reader.Options.PossibleFormats = new[] { BarcodeFormat.QR_CODE };
            Result result = reader.Decode(image.Bitmap);
            if (result == null)
                throw new ArgumentException("no QR code found in the image");
            return result.Text;
        }
    }
}
