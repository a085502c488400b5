' Stand-in for the CAD host's API (stubs/SolidWorks): a document's view, its mouse, and the pictures
' placed on it.
Namespace SolidWorks.Interop.sldworks

    Public Class ModelView
        Private ReadOnly Mouse As New Mouse

        Public Function GetMouse() As Mouse
            Return Mouse
        End Function
    End Class

    Public Class Mouse
        ''' <summary>X, Y and Z are the picked point in the document's units, metres.</summary>
        Public Event MouseSelectNotify(Ix As Integer, Iy As Integer, X As Double, Y As Double, Z As Double)

        ''' <summary>Host side: the user clicks the point (X, Y) on the sheet.</summary>
        Public Sub FireMouseSelectNotify(X As Double, Y As Double)
            RaiseEvent MouseSelectNotify(0, 0, X, Y, 0)
        End Sub
    End Class

    Public Class SketchManager
        Private ReadOnly Document As ModelDoc2

        Friend Sub New(Document As ModelDoc2)
            Me.Document = Document
        End Sub

        ''' <summary>Reads the image at once; Nothing when the file does not exist.</summary>
        Public Function InsertSketchPicture(FileName As String) As SketchPicture
            If Not IO.File.Exists(FileName) Then Return Nothing
            Dim Picture As SketchPicture
            Using Stream As New IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read), Image As New Bitmap(Stream)
                Picture = New SketchPicture(New Bitmap(Image))
            End Using
            Document.Pictures.Add(Picture)
            Return Picture
        End Function
    End Class

    Public Class SketchPicture
        Friend Sub New(Image As Bitmap)
            Me.Image = Image
            ' Inserted at the image's own size, from its resolution in dots per inch.
            Width = Image.Width / Image.HorizontalResolution * 0.0254
            Height = Image.Height / Image.VerticalResolution * 0.0254
        End Sub

        ''' <summary>Host side: the image as read at insertion.</summary>
        Public ReadOnly Property Image As Bitmap
        ''' <summary>Host side: the lower-left corner and the size, in metres.</summary>
        Public Property OriginX As Double
        Public Property OriginY As Double
        Public Property Width As Double
        Public Property Height As Double

        Public Function SetOrigin(X As Double, Y As Double) As Boolean
            OriginX = X
            OriginY = Y
            Return True
        End Function

        ''' <summary>With KeepAspectRatio the height follows the width.</summary>
        Public Function SetSize(Width As Double, Height As Double, KeepAspectRatio As Boolean) As Boolean
            Me.Width = Width
            Me.Height = If(KeepAspectRatio, Width * Image.Height / Image.Width, Height)
            Return True
        End Function
    End Class

End Namespace
