' Replacement for the barcode library that the dialog uses (stubs/DotNetBarcode): only the members
' that the project calls. The QR encoding is handed on to the QRCoder package.
Imports QRCoder

Public Class DotNetBarcode

    Public Enum Types
        QRCode
    End Enum

    Public Enum SaveFileTypes
        BMP24
    End Enum

    ''' <summary>Only QRCode is written.</summary>
    Public Property Type As Types
    ''' <summary>A QR code has no check digit, so this changes nothing.</summary>
    Public Property PrintCheckDigitChar As Boolean
    ''' <summary>Only BMP24 is written.</summary>
    Public Property SaveFileType As SaveFileTypes

    ''' <summary>The code's modules, its quiet zone included; True is dark.</summary>
    Private Shared Function Modules(Text As String) As List(Of Collections.BitArray)
        Using Generator As New QRCodeGenerator()
            Return Generator.CreateQrCode(Text, QRCodeGenerator.ECCLevel.M, True, False, QRCodeGenerator.EciMode.Utf8).ModuleMatrix
        End Using
    End Function

    ''' <summary>Draws the text's QR code filling the square that fits the rectangle at (X, Y).</summary>
    Public Sub WriteBar(Text As String, X As Single, Y As Single, Width As Single, Height As Single, Graphics As Graphics)
        Dim Matrix As List(Of Collections.BitArray) = Modules(Text)
        Dim Size As Single = Math.Min(Width, Height) / Matrix.Count
        Graphics.FillRectangle(Brushes.White, X, Y, Size * Matrix.Count, Size * Matrix.Count)
        For Row As Integer = 0 To Matrix.Count - 1
            For Column As Integer = 0 To Matrix.Count - 1
                If Matrix(Row)(Column) Then Graphics.FillRectangle(Brushes.Black, X + Column * Size, Y + Row * Size, Size, Size)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Writes the text's QR code as a 24-bit BMP, Size pixels to a module. The file is written
    ''' through a FileStream, so that a path with backslashes works where the IO layer maps it.
    ''' </summary>
    Public Sub QRSave(Text As String, FileName As String, Size As Integer)
        Dim Matrix As List(Of Collections.BitArray) = Modules(Text)
        Using Image As New Bitmap(Matrix.Count * Size, Matrix.Count * Size, Imaging.PixelFormat.Format24bppRgb)
            For Py As Integer = 0 To Image.Height - 1
                For Px As Integer = 0 To Image.Width - 1
                    Image.SetPixel(Px, Py, If(Matrix(Py \ Size)(Px \ Size), Color.Black, Color.White))
                Next
            Next
            Using Stream As New IO.FileStream(FileName, IO.FileMode.Create)
                Image.Save(Stream, Imaging.ImageFormat.Bmp)
            End Using
        End Using
    End Sub

End Class
