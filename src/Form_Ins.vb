' Lets the user click once in the active SolidWorks drawing and places a bitmap picture there at a
' fixed printed size, then closes. The constructor stores the picture file, size, sheet scale and
' add-in. Load clears the selection, takes the mouse of the first model view and assigns the
' WithEvents fields, which connects the click handler and the document and application
' notifications. Any file close, open, new, save or document destroy closes the form. FormClosed
' then releases those fields and clears the add-in's reference to this form.
Partial Public Class Form_Ins
    Private swAddin As SwAddin
    Private swApp As SolidWorks.Interop.sldworks.SldWorks
    Private QRCodeText As String
    Private CodeSize As Double
    Private BMPFile As String
    Private SheetScale As Double
    Private Separater As Integer
    Private ModelSelectIndex As Integer '/*//031223

    Private Sub Form_Ins_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyData = Keys.Escape Then
            ' Marking the key as handled stops Escape from being processed further once the form
            ' is closing.
            e.Handled = True
            Me.Close()
        End If
    End Sub

    Private Sub Form_Ins_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        MaximizeBox = False
        MinimizeBox = False
    End Sub

    Public Sub New(swApp As SolidWorks.Interop.sldworks.SldWorks,
                   QRCodeText As String, BMPFile As String, CodeSize As Double,
                   SheetScale As Double, swAddin As SwAddin, Separater As Integer, ModelSelectIndex As Integer)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        Me.swApp = swApp
        Me.QRCodeText = QRCodeText
        Me.BMPFile = BMPFile
        Me.CodeSize = CodeSize
        Me.SheetScale = SheetScale
        Me.swAddin = swAddin
        Me.Separater = Separater
        Me.ModelSelectIndex = ModelSelectIndex '/*//031223

        ' Cleanup is tied to FormClosed so it runs on every path that closes the form: Escape, a
        ' click, or a document or application notification.
        AddHandler Me.FormClosed, AddressOf Form_Ins_FormClosed
    End Sub

    'マウス
    Public WithEvents msMouse As SolidWorks.Interop.sldworks.Mouse
    Private swVer As Integer
    Private Sub Form_Insert_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        'フォームの表示
        MaximizeBox = False
        MinimizeBox = False
        '全ての選択を解除する
        Dim versions() As String
        ' Keeps only the text before the first dot of the revision string as the major version
        ' number.
        versions = Split(swApp.RevisionNumber(), ".")
        swVer = CInt(versions(0))

        Dim swModel As SolidWorks.Interop.sldworks.ModelDoc2 = swApp.ActiveDoc
        ' Clears any existing selection so the next click in the view starts from nothing
        ' selected.
        swModel.ClearSelection2(True)
        'モデル選択処理
        Dim swExt As SolidWorks.Interop.sldworks.ModelDocExtension
        Dim swModelView As SolidWorks.Interop.sldworks.ModelView

        swExt = swModel.Extension
        ' The mouse comes from the first view only, so clicks in other views of the document are
        ' not reported.
        swModelView = swModel.GetFirstModelView()

        'マウス関数
        msMouse = swModelView.GetMouse

        AttachEventHandlers()

    End Sub

    ''' <summary>
    ''' Closing here keeps the form from holding a document that is being destroyed.
    ''' </summary>
    Private Function Fc_DestroyNotify(ByVal DestroyType As Integer) As Integer Handles swDrawDoc.DestroyNotify2
        '/*//050807

        Close()

    End Function
    Private Function Adoc_FileCloseNotify() As Integer Handles swAppEvents.FileCloseNotify
        '閉じる
        Close()
    End Function

    Private Function Fo_FileOpenPreNotify(ByVal Filename As String) As Integer Handles swAppEvents.FileOpenPreNotify
        '閉じる
        Close()
    End Function

    Private Function Fn_FileNewPreNotify(DocType As Integer, Templatename As String) As Integer Handles swAppEvents.FileNewPreNotify
        '閉じる
        Close()
    End Function

    Private Function Fs_FileSaveAsNotify2(ByVal Filename As String) As Integer Handles swDrawDoc.FileSaveAsNotify2
        Close()
    End Function

    Private Function Fs_FileSaveNotify(ByVal Filename As String) As Integer Handles swDrawDoc.FileSaveNotify
        Close()
    End Function

    Private Sub AttachEventHandlers()
        Call AttachSWEvents()

    End Sub

    'イベント
    Private WithEvents swAppEvents As SolidWorks.Interop.sldworks.SldWorks
    Private WithEvents swDrawDoc As SolidWorks.Interop.sldworks.DrawingDoc

    ''' <summary>
    ''' Assigning the WithEvents fields attaches the notifications above; the mouse is attached when
    ''' Load sets msMouse.
    ''' </summary>
    Private Sub AttachSWEvents()
        swAppEvents = swApp
        swDrawDoc = swApp.ActiveDoc
    End Sub

    Private Sub Form_Ins_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs)
        ' Setting the WithEvents fields to Nothing detaches their handlers, so notifications stop
        ' reaching a closed form.
        swAppEvents = Nothing
        swDrawDoc = Nothing
        msMouse = Nothing
        ' Clears the add-in's stored reference to this form.
        swAddin.frmObj1 = Nothing
    End Sub

    ''' <summary>
    ''' X and Y are the clicked point on the sheet in metres. The picture's lower-left corner is set
    ''' there, and its width is CodeSize millimetres on the printed sheet of scale SheetScale.
    ''' </summary>
    Private Function msMouse_MouseSelectNotify(ByVal Ix As Integer, ByVal Iy As Integer, ByVal X As Double, ByVal Y As Double, ByVal Z As Double) As Integer Handles msMouse.MouseSelectNotify
        ''1クリックで1つの画像
        ClickNum = ClickNum + 1
        ' Only the first click inserts a picture; any further click before the form closes returns
        ' without doing anything.
        If ClickNum > 1 Then Return 0

        Dim swModel As SolidWorks.Interop.sldworks.ModelDoc2 = swApp.ActiveDoc
        Dim swPicture As SolidWorks.Interop.sldworks.SketchPicture = swModel.SketchManager.InsertSketchPicture(BMPFile)
        ' Converts millimetres to metres and divides by the sheet scale; for example, CodeSize 20
        ' and SheetScale 2 give 20 / 1000 / 2 = 0.01.
        Dim PictureSize As Double = CodeSize / 1000 / SheetScale

        swPicture.SetOrigin(X, Y)
        ' The same value is passed for width and height, so the picture is placed as a square.
        swPicture.SetSize(PictureSize, PictureSize, True)

        Close()
        Return 0
    End Function

End Class
