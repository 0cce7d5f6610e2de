// Stand-in for the MessagingToolkit.QRCode library (see QRCodeEncoder.cs): the image that
// QRCodeDecoder reads.
using System.Drawing;

namespace MessagingToolkit.QRCode.Codec.Data
{
    public class QRCodeBitmapImage
    {
        internal readonly Bitmap Bitmap;

        public QRCodeBitmapImage(Bitmap bitmap)
        {
            Bitmap = bitmap;
        }
    }
}
