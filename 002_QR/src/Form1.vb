' Runs as a hidden form that waits for Data.txt beside the executable, reads a number and a text
' line from it, writes that text as a QR code JPEG into the Images folder, and exits. Form1_Load
' drives the flow: waitforFileAvailable blocks until the file can be opened, then GetImage encodes
' the text and saves the image, retrying on failure.
Imports System.IO
Imports System.Threading
Imports System.Drawing.Imaging
Imports MessagingToolkit.QRCode.Codec
Public Class Form1
    Dim filename, data, database

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.ShowInTaskbar = False
        Me.Hide()

        Dim sProcessCommand As String = Path.Combine(Application.StartupPath, "Function.txt")
        ' The wait returns only after the file opens, so this branch runs once it does and the
        ' form stays hidden until then.
        If waitforFileAvailable(Path.Combine(Application.StartupPath, "Data.txt")) Then
            sProcessCommand = Path.Combine(Application.StartupPath, "Data.txt")

            Dim mystream As StreamReader = New StreamReader(sProcessCommand)
            ' The first line names the image and the second is encoded, so a file reading "7" then
            ' "hello" yields Images\QR7.jpg.
            Dim no = mystream.ReadLine
            Dim Text = mystream.ReadLine
            mystream.Close()

            GetImage(Text, Path.Combine(Application.StartupPath, "Images", "QR" & no & ".jpg"))

            Me.Close()
            Application.Exit()
        End If

    End Sub

    Public Function GetImage(ByVal Data As String, ByVal FileName As String)
        Dim i As Integer = 0
        Dim flag As Boolean = False
        ' Retries every 100 ms until the image saves; after ten failed attempts the error is thrown.
        While (flag = False)
            Try
                Dim oQrCodeEncoder As New QRCodeEncoder()
                oQrCodeEncoder.QRCodeEncodeMode = QRCodeEncoder.ENCODE_MODE.BYTE
                oQrCodeEncoder.QRCodeErrorCorrect = QRCodeEncoder.ERROR_CORRECTION.M
                oQrCodeEncoder.QRCodeScale = 4
                oQrCodeEncoder.QRCodeVersion = 0
                Dim m_Image As Image = oQrCodeEncoder.Encode(Data)
                m_Image.Save(FileName, ImageFormat.Jpeg)
                Return m_Image
            Catch ex As Exception
                GC.Collect()
                Thread.Sleep(100)
                i = i + 1
                ' On the tenth failure, Throw rethrows the current exception with its original
                ' stack.
                If i = 10 Then Throw
            End Try
        End While
    End Function

    Private Function waitforFileAvailable(ByVal fileName As String) As Boolean
        Dim count As Integer = 0
        Dim flag As Boolean = False
        waitforFileAvailable = flag
        Dim IsFileReadable As Boolean = False
        While (IsFileReadable = False)
            Try
                ' Opening fails while the file is missing or another process holds it open for
                ' writing, so success means the writer is done with it.
                Dim fs As New FileStream(fileName, FileMode.Open, FileAccess.Read)
                fs.Close()
                IsFileReadable = True

            Catch ex As Exception

                GC.Collect()
                Thread.Sleep(100)
                ' Nothing checks count, so the loop ends only when the file opens.
                count += 1
            Finally
            End Try
        End While

        Return IsFileReadable
    End Function
End Class
