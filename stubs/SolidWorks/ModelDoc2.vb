' Stand-in for the CAD host's API (stubs/SolidWorks): a document, its extension and its custom
' properties, file-level ("") or of one configuration.
Imports SolidWorks.Interop.swconst

Namespace SolidWorks.Interop.sldworks

    Public Class ModelDoc2
        Private ReadOnly View As New ModelView

        Public Sub New()
            Extension = New ModelDocExtension
            SketchManager = New SketchManager(Me)
        End Sub

        Public ReadOnly Property Extension As ModelDocExtension
        Public ReadOnly Property SketchManager As SketchManager

        ''' <summary>Host side: the pictures inserted into this document, in order.</summary>
        Public ReadOnly Property Pictures As New List(Of SketchPicture)

        ''' <summary>The stand-in keeps no selection, so there is nothing to clear.</summary>
        Public Function ClearSelection2(All As Boolean) As Boolean
            Return True
        End Function

        Public Function GetFirstModelView() As Object
            Return View
        End Function
    End Class

    Public Class ModelDocExtension
        ''' <summary>Configuration name ("" for file-level) to its properties.</summary>
        Friend ReadOnly Managers As New Dictionary(Of String, CustomPropertyManager) From {{"", New CustomPropertyManager}}

        ''' <summary>Nothing for a configuration that the document does not have.</summary>
        Public ReadOnly Property CustomPropertyManager(Configuration As String) As CustomPropertyManager
            Get
                Dim Manager As CustomPropertyManager = Nothing
                Managers.TryGetValue(Configuration, Manager)
                Return Manager
            End Get
        End Property

        Friend Function AddConfiguration(Configuration As String) As CustomPropertyManager
            If Not Managers.ContainsKey(Configuration) Then Managers(Configuration) = New CustomPropertyManager
            Return Managers(Configuration)
        End Function
    End Class

    Public Class CustomPropertyManager
        ''' <summary>Property name to its text, in the order written; names ignore case.</summary>
        Friend ReadOnly Values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        ''' <summary>
        ''' Returns the count. With no properties the arrays are left as they were.
        ''' </summary>
        Public Function GetAll3(ByRef PropNames As Object, ByRef PropTypes As Object, ByRef PropValues As Object,
                                ByRef Resolved As Object, ByRef PropLink As Object) As Integer
            Dim Count As Integer = Values.Count
            If Count = 0 Then Return 0
            Dim Types(Count - 1) As swCustomInfoType_e
            Dim Results(Count - 1) As swCustomInfoGetResult_e
            For i = 0 To Count - 1
                Types(i) = swCustomInfoType_e.swCustomInfoText
                Results(i) = swCustomInfoGetResult_e.swCustomInfoGetResult_ResolvedValue
            Next
            PropNames = New List(Of String)(Values.Keys).ToArray()
            PropTypes = Types
            PropValues = New List(Of String)(Values.Values).ToArray()
            Resolved = Results
            PropLink = New Integer(Count - 1) {}
            Return Count
        End Function

        ''' <summary>
        ''' The stand-in's values are plain text, so the resolved value is the text itself. A name
        ''' that is not present gives "" in both.
        ''' </summary>
        Public Function Get6(FieldName As String, UseCached As Boolean, ByRef ValOut As String, ByRef ResolvedValOut As String,
                             ByRef WasResolved As Boolean, ByRef LinkToProperty As Boolean) As Integer
            LinkToProperty = False
            WasResolved = Values.TryGetValue(FieldName, ValOut)
            If Not WasResolved Then
                ValOut = ""
                ResolvedValOut = ""
                Return swCustomInfoGetResult_e.swCustomInfoGetResult_NotPresent
            End If
            ResolvedValOut = ValOut
            Return swCustomInfoGetResult_e.swCustomInfoGetResult_ResolvedValue
        End Function
    End Class

End Namespace
