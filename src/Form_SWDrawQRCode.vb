' Turns property values of a SolidWorks drawing, or of a 3D model shown in it, into a QR code and
' hands that code to the insertion step. On Shown it checks the active drawing, loads the
' property-name settings and the XML settings stored next to the DLL, lists the drawing's models
' and fills the grid with name/value pairs from GetPropName_Value. The radio buttons, the model
' list and the settings button refill that grid, and Panel2 previews the grid's values joined by
' the chosen separator. The insert button saves the current choices back to the XML file, writes
' the QR code as a bitmap in the temp folder, opens Form_Ins with the text, file, size and sheet
' scale, and then closes this form. FormLoadFlag is set in Load and makes the control event
' handlers return early; a paint of Panel2, the preview button or the insert button clears it.
Option Explicit On
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports SolidWorksTools

Imports System.IO
Imports System.Runtime.InteropServices

Public Class Form_SWDrawQRCode

    ''SWオブジェクト変数
    Private swApp As SldWorks
    ''Barcodeオブジェクト変数
    Dim bc1 As New DotNetBarcode
    ''フォームロードフラグ
    Dim FormLoadFlag As Boolean
    ''マウス移動イベントオブジェクト　中クリック検知用
    Public WithEvents msMouse As Mouse

    ''' <summary>
    ''' Major SolidWorks version, set in Shown from the first dot-separated part of RevisionNumber;
    ''' for example, "30.1.0" gives 30.
    ''' </summary>
    Public swVer As Integer

    ''座標取得用デリゲート宣言
    Public Delegate Sub SetXYPos(ByVal x As Double, ByVal y As Double)
    Dim GetDrawSheetPos As SetXYPos

    ''参照先となる３Dモデル配列　フルパス
    Dim ModelNames() As String
    ''ModelNameと対応するコンフィギュレーション名配列　ModelNames(ID)のIDと同一
    Dim ConfigNames() As String
    ''3Dモデルドキュメント配列
    Dim ModelDocs_3D() As ModelDoc2
    ''プロパティ名に関する設定クラス
    Dim PropNameSetting As PropNameSettingClass
    ''XMLファイル読込み用クラス
    Dim SettingData As SettingDataClass
    ''セパレーター区切り文字コメント
    Dim SeparaterStrArray() As String = {"カンマ", "セミコロン", "スペース", "タブ"}
    Dim SeparaterArray() As String = {",", ";", vbCrLf, Space(1), vbTab}
    ''DLL自身の名前
    Dim DllName As String = System.IO.Path.GetFileNameWithoutExtension(System.Reflection.Assembly.GetExecutingAssembly().Location)
    ''XMLファイル保存場所
    Public XMLFilePath As String = System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location) & "\" & DllName & ".xml"

    ''QRコード表示文字列
    Private _QRCodeText As String
    ''QRコード表示プロパティ　読み取り専用
    Public ReadOnly Property QRCodeText As String
        Get
            Return _QRCodeText
        End Get
    End Property

    ''図面用紙尺度　幅/高さ
    Private _SheetScale As Double
    ''図面用紙尺度　プロパティ　読み取り専用
    Public ReadOnly Property SheetScale As Double
        Get
            Return _SheetScale
        End Get
    End Property

    Dim swAddinObj As SwAddin
    ''' <summary>
    ''' Model index the dialog opens with. Shown selects it in the list, and the insert button
    ''' overwrites it with the list's current selection (or 0 when there is none) before passing it
    ''' on to Form_Ins.
    ''' </summary>
    Dim ModelSelectIndex As Integer


    ''' <summary>
    ''' Only stores the arguments. Reading the drawing waits for Shown, which runs after Load has
    ''' set FormLoadFlag.
    ''' </summary>
    Public Sub New(swApp As SldWorks, swAddinObj As SwAddin, ModelSelectIndex As Integer)

        ''フォームを初期化する
        InitializeComponent()
        ''SWオブジェクトのセット
        Me.swApp = swApp
        Me.swAddinObj = swAddinObj
        Me.ModelSelectIndex = ModelSelectIndex
    End Sub
    ''Altキーでプレビューの枠を消す
    Private Sub Form_SWDrawQRCode_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Removing the border leaves only the QR code visible in the preview panel. Nothing in
        ' this form restores the border.
        If e.KeyValue = Keys.Menu Then Panel2.BorderStyle = Windows.Forms.BorderStyle.None
    End Sub
    ''ESCキーを押すとキャンセル
    Private Sub Form_SWDrawQRCode_KeyUp(sender As Object, e As KeyEventArgs) Handles MyBase.KeyUp
        ' Escape is handled on KeyUp and marked Handled, so the key is not processed further once
        ' the form closes.
        If e.KeyData = Keys.Escape Then
            e.Handled = True
            Me.Close()
        End If
    End Sub
    ''フォームロード時
    Private Sub Form_SWDrawQRCode_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ''関数で使用する変数
        Dim IsNotPropertySetting As Boolean
        ' This local shadows the field of the same name, so the constructor's value is reached
        ' through Me.ModelSelectIndex and this local holds the resolved index into ModelNames.
        Dim ModelSelectIndex As Integer
        Dim SelectedModelName As String = Nothing
        Dim SelectedConfig As String = Nothing
        Dim IsGetPropErr As Boolean

        IsNotPropertySetting = False

        ''QRコード作成の設定
        With bc1
            ''タイプを"QRコード"に設定
            .Type = DotNetBarcode.Types.QRCode
            ''Print the Check Digit at the end of the Barcode
            .PrintCheckDigitChar = True
        End With


        ''アクティブドキュメントを取得
        Dim swModel As ModelDoc2 = swApp.ActiveDoc
        Dim versions() As String
        ' With no active document the handler does nothing at all, and the form stays open with
        ' empty controls.
        If swModel Is Nothing Then

        Else
            ' The active document is cast to DrawingDoc without a type check, so this code expects
            ' a drawing to be active.
            Dim swDrawDoc As DrawingDoc = swModel
            Dim swSheet As Sheet = swDrawDoc.GetCurrentSheet
            ' A sheet that is not loaded means the drawing is open in quick view mode. Both this
            ' check and the detailing check close the form before any settings are read.
            If Not swSheet.IsLoaded Then
                MessageBox.Show("クイックビューモードでは実行できません。", ToolTitle)
                Me.Close()
            ElseIf swDrawDoc.IsDetailingMode Then
                MessageBox.Show("ディテイリングモードでは実行できません。", ToolTitle)
                Me.Close()

            Else
                ''//SolidWorks versions
                versions = Split(swApp.RevisionNumber, ".")
                ' The result goes into the public swVer field, where other code holding this form
                ' can read it.
                swVer = CInt(versions(0))
                ''プロパティ名に関するXML設定ファイルの読み込み
                PropNameSetting = QRCodeSettings(PropSettingPath, IsGetPropErr)
                ' The property-name settings are required. If they fail to load, the form closes
                ' before the XML settings or the model list are touched.
                If IsGetPropErr Then
                    MessageBox.Show(PropSettingPath & "の読み込みに失敗しました。", ToolTitle)
                    Me.Close()
                Else

                    If IO.File.Exists(XMLFilePath) Then

                        ''SettingData格納
                        SettingData = XMLDeserialize(Of SettingDataClass)(XMLFilePath)
                        '読込みに失敗した場合は、デフォルトの設定を使用
                        ''設定値が空の場合
                        If SettingData Is Nothing Then
                            ' Deserialization returns Nothing when the XML cannot be parsed. The
                            ' defaults are then drawing source, custom properties, size 20 and the
                            ' first separator, the same values used when the file is missing.
                            SettingData = New SettingDataClass
                            SettingData.PropertySource = 0
                            SettingData.PropertyType = 0
                            SettingData.CodeSize = 20.0
                            SettingData.Separater = 0
                        End If
                        ' Normalises the saved values. Source must be 0 or 1. The drawing source
                        ' (0) only supports type 0, so a saved pair of source 0 and type 1 becomes
                        ' type 0. For the 3D source, any type other than 0 or 1 falls back to 0.
                        If SettingData.PropertySource <> 0 And SettingData.PropertySource <> 1 Then SettingData.PropertySource = 0
                        ''プロパティ参照先が，図面の時の値
                        If SettingData.PropertySource = 0 Then
                            If SettingData.PropertyType <> 0 Then SettingData.PropertyType = 0
                        Else
                            SettingData.PropertySource = 1
                            If SettingData.PropertyType <> 0 And SettingData.PropertyType <> 1 Then SettingData.PropertyType = 0
                        End If
                    Else ''XMLファイルが存在しない場合
                        SettingData = New SettingDataClass
                        SettingData.PropertySource = 0
                        SettingData.PropertyType = 0
                        SettingData.CodeSize = 20.0
                        SettingData.Separater = 0
                    End If

                    ''XMLファイル値
                    NumericUpDown1.Value = CType(SettingData.CodeSize, Decimal)

                    ''コントロールの状態設定
                    If SettingData.PropertySource = 0 Then '''''図面の時の値
                        ' The drawing source only reads custom properties, so the type radios are
                        ' forced to custom info and then disabled.
                        RB_Draw.Checked = True
                        RB_CustumInfo.Checked = True
                        RB_CustumInfo.Enabled = False
                        RB_Config.Enabled = False

                        ''3Dモデル
                    Else
                        SettingData.PropertySource = 1
                        RB_3D.Checked = True
                        RB_CustumInfo.Enabled = True
                        RB_Config.Enabled = True
                        ''プロパティタイプが，カスタムならば
                        If SettingData.PropertyType = 0 Then
                            RB_CustumInfo.Checked = True
                            ''プロパティタイプが，コンフィギュレーションならば
                        Else
                            RB_Config.Checked = True
                            SettingData.PropertyType = 1
                        End If
                    End If


                    SelectedModelName = Nothing
                    SelectedConfig = Nothing
                    ''セパレーター設定
                    CmbB_Separater.Items.AddRange(SeparaterStrArray)
                    ' Setting Text raises CmbB_Separater_SelectedIndexChanged. SettingData is
                    ' already assigned at this point, so that handler can write the separator into
                    ' it.
                    CmbB_Separater.Text = SeparaterStrArray(SettingData.Separater)

                    ''図面に表示されている3Dモデル名の取得
                    ModelNames = GetDrawModelName(swModel, ConfigNames, ModelDocs_3D)

                    ''描画されている三次元モデル
                    If Not ModelNames Is Nothing Then
                        ' The list holds one entry per model and configuration for type 1, or one
                        ' entry per distinct model path for type 0. Building it selects item 0.
                        Call InsetListBox_3D(ModelNames, SettingData.PropertyType)
                    End If
                    ''コードから追加した場合
                    If ListB_3DModel.SelectedItems.Count > 0 Then
                        ' The constructor's index is applied only when the list has a selection,
                        ' which happens only when it was filled.
                        ListB_3DModel.SelectedIndex = Me.ModelSelectIndex
                    End If
                    ' Copies the array references into the G_ variables, so code outside this form
                    ' sees the same model documents and configuration names.
                    G_ModelDocs_3D = ModelDocs_3D
                    G_ConfigNames = ConfigNames

                    ''モデル名の指定があればそれを使用
                    If SettingData.PropertyType = 1 Then
                        ' For configurations the list items map one to one onto ModelNames, so the
                        ' list index is already a ModelNames index.
                        ModelSelectIndex = Me.ModelSelectIndex

                    Else
                        If ListB_3DModel.Items.Count > 0 Then
                            ' Custom-info list items are file names, so the index is resolved by
                            ' name. For example, with ModelNames {"C:\a\P1.SLDPRT",
                            ' "C:\a\P1.SLDPRT", "C:\a\P2.SLDPRT"} the list shows {"P1.SLDPRT",
                            ' "P2.SLDPRT"}, and list index 1 resolves to ModelNames index 2. When
                            ' no name matches, the local stays 0.
                            Dim LBitem As String = ListB_3DModel.Items(Me.ModelSelectIndex)
                            For i As Integer = 0 To ModelNames.Length - 1
                                If LBitem = System.IO.Path.GetFileName(ModelNames(i)) Then
                                    SelectedModelName = ModelNames(i)
                                    ModelSelectIndex = i
                                    Exit For
                                End If
                            Next
                        Else
                            ModelSelectIndex = 0
                        End If
                    End If


                    '''プロパティ値
                    Dim PropVals() As PropNameValClass = GetPropName_Value(SettingData, PropNameSetting, swApp, swModel, ModelNames, ConfigNames, ModelDocs_3D, ModelSelectIndex, IsNotPropertySetting)

                    ' GetPropName_Value sets this flag when there are no property settings or
                    ' models to read, and the dialog then closes.
                    If IsNotPropertySetting Then
                        Me.Close()

                    Else
                        ' The model list only matters for the 3D source, so it is disabled when
                        ' values come from the drawing itself.
                        If SettingData.PropertySource = 0 Then
                            ListB_3DModel.Enabled = False

                        Else
                            ListB_3DModel.Enabled = True

                        End If

                        ' Column 0 of each row holds the property name and column 1 its value.
                        ' Panel2_Paint and Btn_Exec_Click read column 1 in row order.
                        If Not PropVals Is Nothing Then
                            DataGridView1.Rows.Clear()
                            For i As Integer = 0 To (PropVals.Length - 1)
                                DataGridView1.Rows.Add()
                                DataGridView1.Rows(i).Cells(0).Value = PropVals(i).Name
                                DataGridView1.Rows(i).Cells(1).Value = PropVals(i).Value
                            Next
                        End If

                        Dim swModelDocExt As ModelDocExtension = swModel.Extension
                        Dim swModelView As ModelView = swModel.GetFirstModelView

                        ''マウスポインタ取得
                        Dim ms As Mouse = swModelView.GetMouse
                        swSheet = swDrawDoc.GetCurrentSheet
                        Dim properties() As Double = swSheet.GetProperties2

                        ''静的メンバー変数に受け渡し
                        msMouse = ms

                        ' Nothing is highlighted, because the grid only displays values.
                        DataGridView1.ClearSelection()

                        ' Disabling sorting keeps the rows in settings order. That order is also
                        ' the order in which the values are joined into the QR text.
                        For Each col As DataGridViewColumn In DataGridView1.Columns
                            ' ソートモードを"NotSortable"にすれば、ユーザーが自動でソートできなくなるはず
                            col.SortMode = DataGridViewColumnSortMode.NotSortable
                        Next col
                    End If 'Close()の後のチェック
                End If
            End If

        End If


    End Sub

    ''プロパティ参照先でコンフィギュレーション選択時　チェックされているものをリストボックスに格納する
    ''引数
    ''ModelNames 図面上に存在している3DモデルID
    ''Proptype プロパティ値取得方法
    Private Sub InsetListBox_3D(ByVal ModelNames() As String, ByVal PropertyType As Integer)

        ListB_3DModel.Items.Clear()
        ' With no models the list stays empty and no selection is made, so SelectedIndexChanged is
        ' not raised.
        If ModelNames Is Nothing Then

        Else

            Dim ModelName As String
            Dim ConfigName As String
            Dim ItemText As String
            ' Configuration mode shows every ModelNames entry as "file(configuration)", keeping
            ' indexes aligned with ModelNames and ConfigNames.
            If PropertyType = 1 Then
                For i As Integer = 0 To ModelNames.Length - 1
                    ModelName = ModelNames(i)
                    ConfigName = ConfigNames(i)

                    ItemText = System.IO.Path.GetFileName(ModelName) & "(" & ConfigName & ")"
                    ListB_3DModel.Items.Add(ItemText)
                Next
            Else
                ' Custom properties belong to the model file rather than to a configuration, so
                ' each path is listed only once.
                Dim NewModelNames() As String = PressModelName(ModelNames)
                For i As Integer = 0 To NewModelNames.Length - 1
                    ModelName = NewModelNames(i)

                    ItemText = System.IO.Path.GetFileName(ModelName)
                    ListB_3DModel.Items.Add(ItemText)
                Next
            End If


            ' Selecting item 0 raises ListB_3DModel_SelectedIndexChanged, which reloads the grid
            ' unless FormLoadFlag is set.
            ListB_3DModel.SelectedIndex = 0
        End If

    End Sub

    ''3Dモデルの重複をなくし，結果を配列にして返します
    ''引数
    ''ModelNames モデルパス格納配列
    ''戻り値　重複をなくした後の文字列配列
    Private Function PressModelName(ByVal ModelNames() As String) As String()
        ' Returns the distinct entries in order of first appearance. For example, {"A", "B", "A",
        ' "C"} gives {"A", "B", "C"}.
        Dim NewStrs() As String = Nothing
        Dim StrItem As String
        Dim ID As Integer
        Dim Cnt As Integer = -1

        ''3Dモデル名の重複をなくす
        If Not ModelNames Is Nothing Then
            For i As Integer = 0 To ModelNames.Length - 1
                StrItem = ModelNames(i)
                ' The first item is added without a lookup, because NewStrs is still Nothing and
                ' Array.IndexOf would throw on a null array.
                If i = 0 Then
                    ''カウント加算
                    Cnt += 1
                    ReDim Preserve NewStrs(Cnt)
                    NewStrs(Cnt) = StrItem
                Else
                    ' Array.IndexOf compares whole strings by ordinal equality, so paths that
                    ' differ only in case or folder count as different entries.
                    ID = Array.IndexOf(NewStrs, StrItem)
                    If ID < 0 Then ''カウントされていないなら
                        ''カウント加算
                        Cnt += 1
                        ReDim Preserve NewStrs(Cnt)
                        NewStrs(Cnt) = StrItem
                    End If
                End If
            Next
        End If

        ' Returns Nothing both for a Nothing input and for an empty array, because the loop never
        ' runs.
        Return NewStrs
    End Function

    Private Sub Btn_Settings_Click(sender As Object, e As EventArgs) Handles Btn_Settings.Click
        ''プロパティ名設定ボタンをクリックすると実行
        ''フォームの表示
        Const MsgHead As String = ToolTitle
        Dim PropVals() As PropNameValClass
        ''アクティブドキュメントを取得
        Dim swModel As ModelDoc2

        Dim SetForm As Form_QRCodeSettings = New Form_QRCodeSettings(swApp, PropNameSetting)
        Dim IsNotPropertySetting As Boolean
        Dim SelectedModelName As String = Nothing
        Dim SelectedConfig As String = Nothing
        SetForm.TopMost = True
        ' The settings dialog is modal, so the code below runs only after it has closed.
        SetForm.ShowDialog()

        Try
            ''値が空ならば処理を中断　キャンセル時はそれまでのプロパティ名設定のまま
            If SetForm.Settings Is Nothing Then Exit Sub

            ''プロパティ名設定クラスを取得
            PropNameSetting = SetForm.Settings

            'プロパティ名を取得
            ''アクティブドキュメントを取得
            swModel = swApp.ActiveDoc
            ''プロパティ値取得元を設定
            If Me.RB_3D.Checked Then
                ' Source and type are taken from the radio buttons rather than from SettingData,
                ' so the refreshed values match what the user currently sees.
                SettingData.PropertySource = 1

            Else
                SettingData.PropertySource = 0

            End If

            If Me.RB_CustumInfo.Checked Then
                SettingData.PropertyType = 0
            Else
                SettingData.PropertyType = 1

            End If


            ''プロパティ値取得
            Try
                ' Values are read for the model selected in the list: the configuration list's index
                ' is the ModelNames index, and a custom list's file name is the first ModelNames entry
                ' with that name.
                Dim ModelIdx As Integer = 0
                ' Index 0 needs no mapping. The first item of either list kind comes from
                ' ModelNames(0), since PressModelName keeps first appearances in order.
                If SettingData.PropertySource = 1 AndAlso ListB_3DModel.SelectedIndex > 0 Then
                    If SettingData.PropertyType = 1 Then
                        ModelIdx = ListB_3DModel.SelectedIndex
                    Else
                        ModelIdx = Array.FindIndex(ModelNames, Function(n) System.IO.Path.GetFileName(n) = CStr(ListB_3DModel.SelectedItem))
                    End If
                End If
                PropVals = GetPropName_Value(SettingData, PropNameSetting,
                                             swApp, swModel, ModelNames, ConfigNames, ModelDocs_3D, ModelIdx, IsNotPropertySetting)
                ''プロパティ値の設定が無い場合
                If IsNotPropertySetting Then Exit Sub
            Catch ex As Exception
                ''プロパティ名の定義が無い場合に実行される
                MessageBox.Show(ex.Message, MsgHead)
                ' Any exception from reading the values leaves the grid as it was.
                Exit Sub
            End Try

            ''dataGridView設定
            DataGridView1.Rows.Clear()
            ' The grid has already been cleared, so a Nothing result leaves it empty.
            If Not PropVals Is Nothing Then
                Dim i As Integer
                For i = 0 To PropVals.Length - 1
                    DataGridView1.Rows.Add()
                    DataGridView1.Rows(i).Cells(0).Value = PropVals(i).Name
                    DataGridView1.Rows(i).Cells(1).Value = PropVals(i).Value
                Next


            End If

            DataGridView1.ClearSelection()

        Catch ex As Exception
            MessageBox.Show(ex.Message, MsgHead)
        End Try
    End Sub

    ''キャンセルボタンを押すとFormを閉じる
    Private Sub Btn_Close_Click(sender As Object, e As EventArgs) Handles Btn_Close.Click
        Me.Close()
    End Sub
    ''QR挿入ボタンでQRコード作成
    Private Sub Btn_Exec_Click(sender As Object, e As EventArgs) Handles Btn_Exec.Click

        Const MsgHead As String = ToolTitle

        ''QRコード表示文字列
        Dim strTextQR As String = ""
        Dim QRCodeSize As Integer = 1 'これはIntでOK
        Dim swApp As SldWorks
        Dim swDrawDoc As DrawingDoc
        Dim swModel As ModelDoc2 = Nothing
        Dim swModelDocExt As ModelDocExtension = Nothing
        Dim swSheet As Sheet
        Dim SheetProperties As Double()
        Dim d_qrScale As Double
        Dim Separater As Integer


        ' The bitmap is always written to the same path, SWDrawQRCode\BarCode.bmp under the user's
        ' temp folder, so each run replaces the previous file.
        Dim tempPath As String = System.IO.Path.GetTempPath() & "SWDrawQRCode"
        Dim tempFile As String = tempPath & "\BarCode.bmp"
        Dim saveData As SettingDataClass = New SettingDataClass
        Dim IsNotEmptyPropValue As Boolean = True
        ''値が空の場合の例外処理
        Try
            ' Clearing the flag lets the list and radio handlers react again.
            Me.FormLoadFlag = False

            ''テンポラリフォルダがなければ作成
            If Not IO.Directory.Exists(tempPath) Then
                Try
                    IO.Directory.CreateDirectory(tempPath)

                Catch ex As Exception
                    MessageBox.Show("テンポラリフォルダが作成できませんでした。", MsgHead)
                    Exit Sub
                End Try
            End If

            'BarCode.bmpがあれば削除
            If IO.File.Exists(tempFile) Then
                Try
                    ' Deleting the old file first lets the existence check after QRSave tell
                    ' whether this run wrote it. A failed delete is ignored.
                    IO.File.Delete(tempFile)

                Catch ex As Exception

                End Try
            End If
            ' An empty grid means there is nothing to encode. This check runs before the settings
            ' are saved, so the XML file stays unchanged.
            If Me.DataGridView1.RowCount = 0 Then
                MessageBox.Show("QRコード化するプロパティがありません。", MsgHead)
                Exit Sub
            End If


            '区切り文字を指定　行の区切り文字　(,), (;), (スペース), (タブ)
            Separater = Array.IndexOf(SeparaterStrArray, CmbB_Separater.Text)
            ' Array.IndexOf returns -1 when the combo text matches none of the four names, and
            ' TranseSeparater then yields an empty separator.
            saveData.Separater = Separater
            ''プロパティタイプ設定
            If Me.RB_CustumInfo.Checked Then
                saveData.PropertyType = 0

            Else
                ''プロパティタイプ設定
                saveData.PropertyType = 1
            End If

            ''QRコードのサイズ(mm)
            Dim CodeSize As Double = Convert.ToDouble(Me.NumericUpDown1.Value)


            ''プロパティ参照先
            If Me.RB_Draw.Checked Then
                saveData.PropertySource = 0
            Else
                saveData.PropertySource = 1
            End If

            ' The same value is saved as CodeSize and passed to Form_Ins.
            saveData.CodeSize = CodeSize
            Try
                ' SetACL is called only on an existing file, before XMLSerialize overwrites it.
                If System.IO.File.Exists(XMLFilePath) Then SetACL(XMLFilePath)
                ' A save failure stops the insert before any bitmap is made, so the settings file
                ' and the inserted code never disagree.
                XMLSerialize(XMLFilePath, saveData)

            Catch ex As Exception
                MessageBox.Show(ex.Message, MsgHead)
                Exit Sub

            End Try


            ''描画されているプロパティ名をQRコード化する値に格納
            For i As Integer = 0 To DataGridView1.Rows.Count - 1

                ' In Visual Basic comparison an empty cell (Nothing) counts as equal to "". The
                ' flag therefore stays True only when every value is empty or Nothing.
                If DataGridView1.Rows(i).Cells(1).Value <> "" Then IsNotEmptyPropValue = False

                ' Every row after the first adds a separator, even when its value is empty, so
                ' positions are kept. Values "A", "", "C" with separator 0 give "A,,C".
                If i = 0 Then
                    strTextQR = DataGridView1.Rows(i).Cells(1).Value
                Else
                    ''値が空の場合には区切り文字だけの値
                    strTextQR = strTextQR & TranseSeparater(saveData.Separater) & DataGridView1.Rows(i).Cells(1).Value

                End If
            Next

            swApp = Me.swApp
            ''アクティブドキュメントを取得
            swModel = swApp.ActiveDoc
            swDrawDoc = swModel
            swSheet = swDrawDoc.GetCurrentSheet
            SheetProperties = swSheet.GetProperties2

            ' Elements 2 and 3 of Sheet.GetProperties2 are the sheet scale's numerator and
            ' denominator, so a 1:5 sheet gives 0.2.
            d_qrScale = SheetProperties(2) / SheetProperties(3)


            ''QRコードがセットされていない場合　または設定が空
            If IsNotEmptyPropValue Then
                ' With several rows, an all-empty grid still produces a text made only of
                ' separators (three rows with commas give ",,") once the user confirms. A single
                ' empty row would give "", so it is refused.
                If DataGridView1.Rows.Count > 1 Then
                    Dim result As DialogResult = MessageBox.Show("プロパティ値が全て空です。QRコードを作成しますか?", MsgHead, MessageBoxButtons.YesNo)
                    If result = DialogResult.No Then
                        Exit Sub

                    Else
                        IsNotEmptyPropValue = False
                    End If
                Else
                    MessageBox.Show("設定プロパティ名が1つでその値が空のため、QRコードは作成できません。", MsgHead)
                    Exit Sub
                End If

            End If


            ''BarCode.bmp出力
            If Not IsNotEmptyPropValue Then
                ' The bitmap is only written when at least one value is non-empty or the user has
                ' accepted an all-empty text.
                bc1.SaveFileType = DotNetBarcode.SaveFileTypes.BMP24
                '　変換対象テキスト，保存先，パーセント
                bc1.QRSave(strTextQR, tempFile, QRCodeSize)
                Panel2.BorderStyle = Windows.Forms.BorderStyle.None
                Panel2.Refresh()
                ' QRSave writes straight to the file, so a missing file is the only failure signal
                ' checked here.
                If Not IO.File.Exists(tempFile) Then
                    MessageBox.Show("QRコードの作成に失敗しました。", MsgHead)
                    Exit Sub
                End If

            End If


            ' A value of -1 means the list has no selection, so index 0 is used instead.
            ModelSelectIndex = ListB_3DModel.SelectedIndex
            If ModelSelectIndex < 0 Then ModelSelectIndex = 0
            ''次のフォームへ
            Dim sub_SWDrawQRCode As New Form_Ins(swApp, strTextQR, tempFile, CodeSize, d_qrScale, Me.swAddinObj, saveData.Separater, ModelSelectIndex)
            sub_SWDrawQRCode.TopMost = True

            'Form_Insオブジェクトにパスを伝える
            Try
                ' The add-in object keeps a reference to the new form. If the assignment fails,
                ' the form is still shown.
                swAddinObj.frmObj1 = sub_SWDrawQRCode
            Catch ex As Exception
                MessageBox.Show(ex.Message, MsgHead)
            End Try

            ' Form_Ins is shown modeless, and this dialog closes right after it opens.
            sub_SWDrawQRCode.Show()
            Me.Close()

        Catch ex As Exception
            MessageBox.Show(ex.Message, MsgHead)

        Finally
            ' FinalReleaseComObject drops every reference held by the runtime wrapper of the
            ' document obtained in this handler, whichever path the handler took.
            If Not swModel Is Nothing Then
                If Marshal.IsComObject(swModel) Then Marshal.FinalReleaseComObject(swModel)
                swModel = Nothing
            End If

            If Not swModelDocExt Is Nothing Then
                Marshal.FinalReleaseComObject(swModelDocExt)
                swModelDocExt = Nothing
            End If
        End Try

    End Sub

    ''セパレータの変換
    Private Function TranseSeparater(ByVal SepID As Integer) As String

        ' Maps the combo index to the text placed between values: 0 comma, 1 semicolon, 2 one
        ' space, 3 tab.
        Select Case SepID
            Case 0
                Return ","
            Case 1
                Return ";"
            Case 2
                Return " "
            Case 3
                Return vbTab
            Case Else
                ' Any other index, including -1 for unmatched combo text, adds nothing, so the
                ' values run together.
                Return ""
        End Select
    End Function

    Public Sub QRCodeout(ByVal e As PaintEventArgs, ByVal QRText As String, ByVal Panel1 As Panel)
        ' The code is drawn from the panel's top-left corner, stretched to the panel's full width
        ' and height.
        bc1.WriteBar(QRText, 0.0F, 0.0F, Panel1.Size.Width, Panel1.Size.Height, e.Graphics)
    End Sub


    Private Sub Btn_QRDsp_Click(sender As Object, e As EventArgs) Handles Btn_QRDsp.Click
        ' Clearing the flag and refreshing redraws the preview from the grid's current values,
        ' including any the user has edited.
        FormLoadFlag = False
        Me.Panel2.Refresh()

    End Sub

    Private Sub Panel2_Paint(sender As Object, e As PaintEventArgs) Handles Panel2.Paint
        Dim QRText As String = ""
        ' While FormLoadFlag is set, nothing is drawn. The flag is cleared at the end of this
        ' handler either way.
        If Not FormLoadFlag Then
            If DataGridView1.Rows.Count > 0 Then
                For i As Integer = 0 To DataGridView1.Rows.Count - 1
                    If i = 0 Then
                        QRText = DataGridView1.Rows(i).Cells(1).Value
                    Else
                        ''値が無くてもセパレーター
                        QRText = QRText & TranseSeparater(SettingData.Separater) & DataGridView1.Rows(i).Cells(1).Value
                    End If

                Next
                ' The text is empty when the grid has one empty row, or when the separator is
                ' unmatched and every value is empty.
                If QRText = "" Then
                    ' The message box repaints the panel while it is open and as it closes, so
                    ' those paints only skip, instead of opening the message again.
                    Static Reporting As Boolean
                    If Reporting Then Exit Sub
                    Reporting = True
                    MessageBox.Show("設定プロパティ名が1つでその値が空のため、QRコードは表示できません。", ToolTitle)
                    ' Update forces the pending repaint of Panel2 now, while Reporting is still
                    ' True, before the guard is cleared.
                    Panel2.Update()
                    Reporting = False
                    Exit Sub
                End If

                QRCodeout(e, QRText, Panel2)

                If FormLoadFlag = False Then
                    Panel2.BorderStyle = Windows.Forms.BorderStyle.None
                End If

            End If

        Else
            QRText = ""
        End If

        ' Clearing the flag here means the first paint after Load ends the load phase for the
        ' other handlers.
        FormLoadFlag = False
    End Sub

    Private Sub ListB_3DModel_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListB_3DModel.SelectedIndexChanged
        If FormLoadFlag Then Exit Sub

        Dim ConfigName As String
        Dim ModelSelectIndex As Integer
        Dim SelectedModelName As String
        Dim IsNotPropertySetting As Boolean
        Dim PropNames() As String
        Dim PropVals() As PropNameValClass
        Dim PropValues() As String = Nothing


        IsNotPropertySetting = False


        ' sender is used late-bound. A -1 index comes from a cleared list.
        If sender.SelectedIndex < 0 Then Exit Sub

        ''アクティブドキュメントを取得
        Dim swModel As ModelDoc2 = swApp.ActiveDoc


        ''プロパティタイプがコンフィギュレーション
        If SettingData.PropertyType = 1 Then
            ' In configuration mode the list index addresses ModelNames and ConfigNames directly.
            SelectedModelName = ModelNames(sender.SelectedIndex)
            ConfigName = ConfigNames(sender.SelectedIndex)

            ModelSelectIndex = sender.SelectedIndex

        Else
            ' In custom mode the file name shown is matched against ModelNames, and the first path
            ' with that name wins.
            Dim FileName As String = ListB_3DModel.SelectedItem
            For i As Integer = 0 To ModelNames.Length - 1
                If FileName = System.IO.Path.GetFileName(ModelNames(i)) Then
                    SelectedModelName = ModelNames(i)
                    ModelSelectIndex = i
                    Exit For
                End If
            Next

            ' An empty configuration name is passed to GetPropNames when custom properties are
            ' read.
            ConfigName = ""

        End If


        ''プロパティ値取得
        PropNames = GetPropNames(swModel, ConfigName, PropValues)

        ' The grid is refreshed only when property names are defined in the settings.
        If Not PropNameSetting.PropNames Is Nothing Then

            PropVals = GetPropName_Value(SettingData, PropNameSetting, swApp, swModel, ModelNames, ConfigNames, ModelDocs_3D, ModelSelectIndex, IsNotPropertySetting)

            ''プロパティ名に設定されている値がないとき，プロパティ値を空にする処理
            If IsNotPropertySetting Then Exit Sub

            ' A Nothing result leaves the previous rows in the grid.
            If Not PropVals Is Nothing Then
                DataGridView1.Rows.Clear()
                For i As Integer = 0 To PropVals.Length - 1
                    DataGridView1.Rows.Add()
                    DataGridView1.Rows(i).Cells(0).Value = PropVals(i).Name
                    DataGridView1.Rows(i).Cells(1).Value = PropVals(i).Value
                Next
            End If

        End If

        ''DataGridView選択クリア
        DataGridView1.ClearSelection()

    End Sub

    ''' <summary>
    ''' This handler also fires when the radio is unchecked because RB_Config was chosen, so it sets
    ''' the property type for both radios.
    ''' </summary>
    Private Sub RB_CustumInfo_CheckedChanged(sender As Object, e As EventArgs) Handles RB_CustumInfo.CheckedChanged

        Dim IsGetPropErr As Boolean
        Dim IsNotPropertySetting As Boolean
        Dim PropVals() As PropNameValClass = Nothing
        Dim ModelSelectIndex As Integer
        Dim SelectedModelName As String

        IsNotPropertySetting = False
        If FormLoadFlag Then Exit Sub

        ''プロパティ名設定クラスを取得
        If SettingData Is Nothing Then
            ''プロパティ名設定の読込
            PropNameSetting = QRCodeSettings(PropSettingPath, IsGetPropErr)
            If IsGetPropErr Then
                MessageBox.Show(PropSettingPath & "の読み込みに失敗しました。", ToolTitle)
                Me.Close()
            End If
            Dim _setInit As SettingDataClass = New SettingDataClass
            If Me.RB_Draw.Checked Then
                _setInit.PropertySource = 0
            Else
                _setInit.PropertySource = 1
            End If
            If Me.RB_CustumInfo.Checked Then
                _setInit.PropertyType = 0
            Else
                _setInit.PropertyType = 1
            End If
            SettingData = _setInit
            _setInit = Nothing

        End If
        If Not SettingData Is Nothing Then
            ' Checked means custom properties (type 0), and unchecked means configuration
            ' properties (type 1).
            If sender.Checked = True Then
                SettingData.PropertyType = 0
            Else
                SettingData.PropertyType = 1
            End If
        End If


        ''3Dモデル
        ModelSelectIndex = ListB_3DModel.SelectedIndex

        If SettingData.PropertyType = 0 Then
            If ModelSelectIndex >= 0 Then
                ''現在指定されている3DモデルのID
                SelectedModelName = ModelNames(ModelSelectIndex)
                If Not ModelNames Is Nothing Then
                    For i As Integer = 0 To ModelNames.Length - 1
                        If System.IO.Path.GetFileName(ModelNames(ModelSelectIndex)) = SelectedModelName Then
                            ModelSelectIndex = i
                            Exit For
                        End If
                    Next
                End If
            End If
        End If

        ''参照先の3Dモデルリストを作成　引数のタイプ"0"=カスタムプロパティ, "1"はコンフィギュレーション
        Call InsetListBox_3D(ModelNames, SettingData.PropertyType)


        ''アクティブドキュメントを取得
        Dim swModel As ModelDoc2 = swApp.ActiveDoc

        ' InsetListBox_3D above reset the list to its first item, which is the first entry of
        ' ModelNames, so the values are read for that entry.
        ModelSelectIndex = 0
        ' Building the list above selected its first item, which raises
        ' ListB_3DModel_SelectedIndexChanged. Once FormLoadFlag is clear, that handler has already
        ' filled the grid, and this call fills it again for the same index.
        PropVals = GetPropName_Value(SettingData, PropNameSetting,
                                             swApp, swModel,
                                             ModelNames, ConfigNames, ModelDocs_3D, ModelSelectIndex, IsNotPropertySetting)
        ''プロパティ名に設定されている値がないとき，プロパティ値を空にする処理
        If IsNotPropertySetting Then Exit Sub

        If Not PropVals Is Nothing Then
            DataGridView1.Rows.Clear()
            For i As Integer = 0 To PropVals.Length - 1
                DataGridView1.Rows.Add()
                DataGridView1.Rows(i).Cells(0).Value = PropVals(i).Name
                DataGridView1.Rows(i).Cells(1).Value = PropVals(i).Value
            Next
        End If

        ''DataGridView選択クリア
        DataGridView1.ClearSelection()

    End Sub

    ''' <summary>
    ''' Handles both source radios. Choosing the 3D radio unchecks this one, which also raises this
    ''' handler.
    ''' </summary>
    Private Sub RB_Draw_CheckedChanged(sender As Object, e As EventArgs) Handles RB_Draw.CheckedChanged
        Dim IsNotPropertySetting As Boolean
        Dim IsGetPropErr As Boolean
        Dim PropVals() As PropNameValClass

        IsNotPropertySetting = False
        ''3Dモデル
        Dim swModel As ModelDoc2 = swApp.ActiveDoc

        ' During the load phase nothing is changed here, not even SettingData.
        If Not FormLoadFlag Then


            ''プロパティ名設定クラスを取得
            If SettingData Is Nothing Then
                ''プロパティ名設定の読込
                PropNameSetting = QRCodeSettings(PropSettingPath, IsGetPropErr)
                If IsGetPropErr Then
                    MessageBox.Show(PropSettingPath & "の読み込みに失敗しました。", ToolTitle)
                    Me.Close()
                End If
                SettingData = New SettingDataClass
                If Me.RB_Draw.Checked = True Then
                    SettingData.PropertySource = 0
                    SettingData.PropertyType = 0
                Else
                    SettingData.PropertySource = 1
                End If

                If Me.RB_CustumInfo.Checked Then
                    SettingData.PropertyType = 0
                Else
                    SettingData.PropertyType = 1
                End If
            End If

            ' The drawing source reads only custom properties from the drawing, so the model list
            ' and configuration choice are locked.
            If sender.Checked = True Then
                ListB_3DModel.Enabled = False
                RB_Config.Enabled = False
                ' Checking this radio raises RB_CustumInfo_CheckedChanged if it was unchecked,
                ' which sets the type to 0 and rebuilds the model list.
                RB_CustumInfo.Checked = True
                RB_CustumInfo.Enabled = False
                SettingData.PropertySource = 0

                swModel = swApp.ActiveDoc
                ''プロパティ取得
                PropVals = GetPropName_Value(SettingData, PropNameSetting, swApp, swModel,
                                             ModelNames, ConfigNames, ModelDocs_3D, 0, IsNotPropertySetting)

                ''3Dモデル及びコンフィグが存在しない場合
                If IsNotPropertySetting Then Exit Sub

                If Not PropVals Is Nothing Then
                    DataGridView1.Rows.Clear()
                    For i As Integer = 0 To PropVals.Length - 1
                        DataGridView1.Rows.Add()
                        DataGridView1.Rows(i).Cells(0).Value = PropVals(i).Name
                        DataGridView1.Rows(i).Cells(1).Value = PropVals(i).Value
                    Next
                End If
            Else
                ' The 3D source re-enables the model list and both property-type radios.
                ListB_3DModel.Enabled = True
                RB_Config.Enabled = True
                RB_CustumInfo.Enabled = True
                SettingData.PropertySource = 1
                ' The 3D source always starts from the first model, index 0, and the list shows it.
                If ListB_3DModel.Items.Count > 0 Then ListB_3DModel.SelectedIndex = 0
                PropVals = GetPropName_Value(SettingData, PropNameSetting, swApp, swModel,
                                             ModelNames, ConfigNames, ModelDocs_3D, 0, IsNotPropertySetting)
                If IsNotPropertySetting Then Exit Sub

                If Not PropVals Is Nothing Then
                    DataGridView1.Rows.Clear()
                    For i As Integer = 0 To PropVals.Length - 1
                        DataGridView1.Rows.Add()
                        DataGridView1.Rows(i).Cells(0).Value = PropVals(i).Name
                        DataGridView1.Rows(i).Cells(1).Value = PropVals(i).Value
                    Next
                End If
            End If
        End If

        ''DataGridView選択クリア
        DataGridView1.ClearSelection()

    End Sub
    ''セパレーター選択時
    Private Sub CmbB_Separater_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CmbB_Separater.SelectedIndexChanged

        '区切り文字を指定　行の区切り文字　(,), (;), (スペース), (タブ)
        ''選択されている対象の配列IDを取得
        If SeparaterStrArray Is Nothing Then Exit Sub

        ' Unmatched combo text leaves the stored separator unchanged. The preview uses this stored
        ' value, while the insert button reads the combo text again.
        Dim ID As Integer = Array.IndexOf(SeparaterStrArray, CmbB_Separater.Text)
        If ID >= 0 Then SettingData.Separater = ID

    End Sub

    ''' <summary>
    ''' Any selection the user makes is cleared at once, so grid rows never appear selected.
    ''' </summary>
    Private Sub DataGridView1_SelectionChanged() Handles DataGridView1.SelectionChanged
        ''データグリッドビューの選択状態を表示しない
        DataGridView1.ClearSelection()
    End Sub

#Region "標準モジュール Deserialize, Serializeの重複による取りまとめ"
    ''' <summary>
    ''' Reads an XML-serialized object as UTF-8, with FileShare.ReadWrite so that another open
    ''' handle does not block the read.
    ''' </summary>
    Private Shared Function XMLDeserialize(Of T)(ByVal XMLFilePath As String) As T
        Dim Szr As New System.Xml.Serialization.XmlSerializer(GetType(T))
        Using Fs As New System.IO.FileStream(XMLFilePath, IO.FileMode.Open,
                                           IO.FileAccess.Read, IO.FileShare.ReadWrite)

            Using sr As New IO.StreamReader(Fs, System.Text.Encoding.UTF8)
                Try
                    ' A parse failure returns Nothing, which is the default for a class type.
                    ' Errors while opening the file are not caught here.
                    Return DirectCast(Szr.Deserialize(sr), T)
                Catch ex As Exception
                    Return Nothing
                Finally
                    sr.Close()
                End Try
            End Using
        End Using
    End Function

    ''' <summary>
    ''' Writes the object as UTF-8 XML and replaces any existing file, since the append argument is
    ''' False.
    ''' </summary>
    Private Shared Sub XMLSerialize(Of T)(ByVal XMLFilePath As String, ByVal SettingData As T)
        Dim Szr As New System.Xml.Serialization.XmlSerializer(GetType(T))

        Using sw As New IO.StreamWriter(XMLFilePath, False, System.Text.Encoding.UTF8)
            Try
                Szr.Serialize(sw, SettingData)
            Finally
                sw.Close()
            End Try
        End Using
    End Sub
#End Region
    Private Sub Form_SWDrawQRCode_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Set before the form is shown, so handlers raised while Shown fills the controls can
        ' return early.
        FormLoadFlag = True

        MaximizeBox = False
        MinimizeBox = False

        ' ClickNum is reset to 0 each time the form loads.
        ClickNum = 0

    End Sub


End Class
