Imports System.Drawing.Imaging
Imports MessagingToolkit.QRCode.Codec
Imports MessagingToolkit.QRCode.Codec.Data
Imports Xunit

Public Class QRTests
    ' Starts QR.exe as its users do, with Data.txt beside it: Form1.GetImage then writes the JPEG.
    <Fact>
    Public Sub WritesTheTextOfDataTxtAsAJpegNamedForItsNumber()
        Dim folder = AppDomain.CurrentDomain.BaseDirectory
        Dim image = Path.Combine(folder, "Images", "QR7.jpg")
        Directory.CreateDirectory(Path.GetDirectoryName(image))
        File.Delete(image)
        File.WriteAllLines(Path.Combine(folder, "Data.txt"), {"7", "HELLO WORLD 123"})
        Using qr = Process.Start("mono", """" & Path.Combine(folder, "QR.exe") & """")
            Dim exited = qr.WaitForExit(60000)
            If Not exited Then qr.Kill()
            Assert.True(exited)
        End Using
        Using bitmap As New Bitmap(image)
            Assert.Equal(ImageFormat.Jpeg, bitmap.RawFormat)
            Assert.Equal("HELLO WORLD 123", New QRCodeDecoder().decode(New QRCodeBitmapImage(bitmap)))
        End Using
    End Sub
End Class
