' Stand-in for the CAD host's API (stubs/SolidWorks): a drawing, its current sheet and the sheet's
' views, read from a small text file of the stand-in's own:
'   ; a comment
'   scale=1:2                      the sheet's scale (1:1 if left out)
'   quickview=true                 opened in quick view: the sheet is not loaded
'   detailing=true                 opened in detailing mode
'   view=<model path>|<config>     a view of a model's configuration, one line a view, in order
'   unloaded=<model path>          that model is not loaded, so its views reference no document
'   [drawing]                      the drawing's own custom properties follow, one name=value a line
'   [<model path>]                 the model's file-level properties follow
'   [<model path>|<config>]        the properties of that configuration follow
' Settings come before the first section. The file is read as UTF-8.
Namespace SolidWorks.Interop.sldworks

    Public Class DrawingDoc
        Inherits ModelDoc2

        Public Event DestroyNotify2(DestroyType As Integer)
        Public Event FileSaveAsNotify2(FileName As String)
        Public Event FileSaveNotify(FileName As String)

        Private Sheet As Sheet
        Private Detailing As Boolean

        Public Function GetCurrentSheet() As Object
            Return Sheet
        End Function

        Public Function IsDetailingMode() As Boolean
            Return Detailing
        End Function

        Public Sub FireDestroyNotify2(DestroyType As Integer)
            RaiseEvent DestroyNotify2(DestroyType)
        End Sub

        Public Sub FireFileSaveAsNotify2(FileName As String)
            RaiseEvent FileSaveAsNotify2(FileName)
        End Sub

        Public Sub FireFileSaveNotify(FileName As String)
            RaiseEvent FileSaveNotify(FileName)
        End Sub

        Friend Shared Function Read(FileName As String) As DrawingDoc
            Dim Doc As New DrawingDoc
            Dim Models As New Dictionary(Of String, ModelDoc2)
            Dim Unloaded As New List(Of String)
            Dim ViewLines As New List(Of String())
            Dim Scale() As String = {"1", "1"}
            Dim Loaded As Boolean = True
            Dim Target As CustomPropertyManager = Nothing

            Dim ModelOf = Function(Path As String) As ModelDoc2
                              If Not Models.ContainsKey(Path) Then Models(Path) = New ModelDoc2
                              Return Models(Path)
                          End Function

            For Each RawLine As String In IO.File.ReadAllLines(FileName, Text.Encoding.UTF8)
                Dim Line As String = RawLine.Trim()
                If Line = "" OrElse Line.StartsWith(";") Then Continue For
                If Line.StartsWith("[") AndAlso Line.EndsWith("]") Then
                    Dim Section() As String = Line.Substring(1, Line.Length - 2).Split("|"c)
                    If Section(0) = "drawing" Then
                        Target = Doc.Extension.CustomPropertyManager("")
                    Else
                        Target = ModelOf(Section(0)).Extension.AddConfiguration(If(Section.Length > 1, Section(1), ""))
                    End If
                    Continue For
                End If
                Dim Eq As Integer = Line.IndexOf("="c)
                If Eq <= 0 Then Throw New IO.InvalidDataException(FileName & ": " & RawLine)
                Dim Key As String = Line.Substring(0, Eq).Trim()
                Dim Value As String = Line.Substring(Eq + 1).Trim()
                If Target IsNot Nothing Then
                    Target.Values(Key) = Value
                    Continue For
                End If
                Select Case Key
                    Case "scale" : Scale = Value.Split(":"c)
                    Case "quickview" : Loaded = Not CBool(Value)
                    Case "detailing" : Doc.Detailing = CBool(Value)
                    Case "view" : ViewLines.Add(Value.Split("|"c))
                    Case "unloaded" : Unloaded.Add(Value)
                    Case Else : Throw New IO.InvalidDataException(FileName & ": " & RawLine)
                End Select
            Next

            Dim Views As New List(Of Object)
            For Each ViewLine As String() In ViewLines
                Dim Model As ModelDoc2 = ModelOf(ViewLine(0))
                Model.Extension.AddConfiguration(ViewLine(1))
                Views.Add(New View(ViewLine(0), ViewLine(1), If(Unloaded.Contains(ViewLine(0)), Nothing, Model)))
            Next
            Doc.Sheet = New Sheet(CDbl(Scale(0)), CDbl(Scale(1)), Loaded, Views.ToArray())
            Return Doc
        End Function
    End Class

    Public Class Sheet
        Private ReadOnly Properties() As Double
        Private ReadOnly Loaded As Boolean
        Private ReadOnly Views() As Object

        Friend Sub New(ScaleNumerator As Double, ScaleDenominator As Double, Loaded As Boolean, Views() As Object)
            ' Indexes 2 and 3 are the scale's numerator and denominator; the stand-in sets no other.
            Properties = {0, 0, ScaleNumerator, ScaleDenominator, 0, 0, 0, 0}
            Me.Loaded = Loaded
            Me.Views = Views
        End Sub

        Public Function IsLoaded() As Boolean
            Return Loaded
        End Function

        ''' <summary>The views as an Object() of View; Nothing when the sheet has none.</summary>
        Public Function GetViews() As Object
            If Views.Length = 0 Then Return Nothing
            Return Views
        End Function

        Public Function GetProperties2() As Object
            Return Properties.Clone()
        End Function
    End Class

    Public Class View
        Private ReadOnly ModelName As String

        Friend Sub New(ModelName As String, Configuration As String, Document As ModelDoc2)
            Me.ModelName = ModelName
            ReferencedConfiguration = Configuration
            ReferencedDocument = Document
        End Sub

        Public Function GetReferencedModelName() As String
            Return ModelName
        End Function

        Public ReadOnly Property ReferencedConfiguration As String

        ''' <summary>Nothing when the model is not loaded.</summary>
        Public ReadOnly Property ReferencedDocument As ModelDoc2
    End Class

End Namespace
