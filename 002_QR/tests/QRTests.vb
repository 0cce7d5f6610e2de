Imports System.Drawing.Imaging
Imports MessagingToolkit.QRCode.Codec
Imports MessagingToolkit.QRCode.Codec.Data
Imports Xunit

Public Class QRTests
    Private Shared ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory

    ' Starts QR.exe as its users do, with Data.txt beside it, and returns what it prints.
    Private Shared Function RunQR(ByVal number As String, ByVal text As String) As String
        File.WriteAllLines(Path.Combine(Folder, "Data.txt"), {number, text})
        Dim start As New ProcessStartInfo("mono", """" & Path.Combine(Folder, "QR.exe") & """")
        start.UseShellExecute = False
        start.RedirectStandardOutput = True
        Using qr = Process.Start(start)
            Dim output = qr.StandardOutput.ReadToEndAsync()
            Dim exited = qr.WaitForExit(60000)
            If Not exited Then qr.Kill()
            Assert.True(exited)
            Return output.Result
        End Using
    End Function

    ' Form1.GetImage writes the text of Data.txt as Images/QR<no>.jpg.
    <Fact>
    Public Sub WritesTheTextOfDataTxtAsAJpegNamedForItsNumber()
        Dim image = Path.Combine(Folder, "Images", "QR7.jpg")
        Directory.CreateDirectory(Path.GetDirectoryName(image))
        File.Delete(image)
        RunQR("7", "HELLO WORLD 123")
        Using bitmap As New Bitmap(image)
            Assert.Equal(ImageFormat.Jpeg, bitmap.RawFormat)
            Assert.Equal("HELLO WORLD 123", New QRCodeDecoder().decode(New QRCodeBitmapImage(bitmap)))
        End Using
    End Sub

    ' Without the Images folder every save fails: QR.exe gives up and reports the error.
    <Fact>
    Public Sub ReportsTheErrorWhenTheImageCannotBeSaved()
        Dim images = Path.Combine(Folder, "Images")
        If Directory.Exists(images) Then Directory.Delete(images, True)
        Assert.Contains("GetImage", RunQR("8", "NO FOLDER"))
    End Sub
End Class
