' Stand-in for the CAD host's application object (stubs/SolidWorks). It is not the host: it holds
' only the members that the add-in calls, with the real API's names, and a few host-side calls
' (Fire..., RunMenuItem, MenuItems) that play the user's and the host's part.
' Events are Subs, because Visual Basic cannot declare an event whose delegate returns a value.
Imports SolidWorks.Interop.swconst

Namespace SolidWorks.Interop.sldworks

    Public Class SldWorks
        Public Event FileCloseNotify(FileName As String, reason As Integer)
        Public Event FileOpenPreNotify(FileName As String)
        Public Event FileNewPreNotify(DocType As Integer, TemplateName As String)

        Private AddinCallbacks As Object
        ''' <summary>Menu item text to the name of the add-in's callback method.</summary>
        Private ReadOnly Menus As New Dictionary(Of String, String)

        Public Property ActiveDoc As Object

        Public Function RevisionNumber() As String
            Return "31.1.0"
        End Function

        ''' <summary>
        ''' Opens a drawing written in the stand-in's text format (see DrawingDoc) and makes it the
        ''' active document. A missing file gives Nothing with Errors 2, file not found.
        ''' </summary>
        Public Function OpenDoc6(FileName As String, Type As Integer, Options As Integer, Configuration As String,
                                 ByRef Errors As Integer, ByRef Warnings As Integer) As ModelDoc2
            Errors = 0
            Warnings = 0
            If Type <> swDocumentTypes_e.swDocDRAWING OrElse Not IO.File.Exists(FileName) Then
                Errors = 2
                Return Nothing
            End If
            ActiveDoc = DrawingDoc.Read(FileName)
            Return ActiveDoc
        End Function

        Public Function SetAddinCallbackInfo2(ModuleHandle As Long, AddinCallbacks As Object, Cookie As Integer) As Boolean
            Me.AddinCallbacks = AddinCallbacks
            Return True
        End Function

        Public Function AddMenuItem4(DocumentType As Integer, Cookie As Integer, MenuItem As String, Position As Integer,
                                     CallbackFunction As String, EnableMethod As String, BitmapFilePath As String) As Integer
            Menus(MenuItem) = CallbackFunction
            Return Menus.Count - 1
        End Function

        Public Function RemoveMenu(DocumentType As Integer, MenuItemString As String, CallbackFcnAndModule As String) As Boolean
            Return Menus.Remove(MenuItemString)
        End Function

        ''' <summary>Host side: the menu items that add-ins have added.</summary>
        Public ReadOnly Property MenuItems As ICollection(Of String)
            Get
                Return Menus.Keys
            End Get
        End Property

        ''' <summary>Host side: the user picks a menu item, and the host calls its callback.</summary>
        Public Sub RunMenuItem(MenuItem As String)
            CallByName(AddinCallbacks, Menus(MenuItem), CallType.Method)
        End Sub

        Public Sub FireFileCloseNotify(FileName As String, reason As Integer)
            RaiseEvent FileCloseNotify(FileName, reason)
        End Sub

        Public Sub FireFileOpenPreNotify(FileName As String)
            RaiseEvent FileOpenPreNotify(FileName)
        End Sub

        Public Sub FireFileNewPreNotify(DocType As Integer, TemplateName As String)
            RaiseEvent FileNewPreNotify(DocType, TemplateName)
        End Sub
    End Class

End Namespace
