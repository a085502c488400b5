Imports SolidWorks.Interop.sldworks

''' <summary>
''' Chooses, in order, the property names to encode from those that the drawing and the models on
''' its sheet hold. OK writes them to PropSettingPath; Settings stays Nothing when cancelled.
''' </summary>
Public Class Form_QRCodeSettings

    ''SWオブジェクト変数
    Private swApp As SldWorks
    ''現在のプロパティ名設定
    Private PropNameSetting As PropNameSettingClass
    ''OKで設定されたプロパティ名設定　キャンセル時はNothing
    Public Settings As PropNameSettingClass

    Public Sub New(swApp As SldWorks, PropNameSetting As PropNameSettingClass)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        Me.swApp = swApp
        Me.PropNameSetting = PropNameSetting
    End Sub

    Private Sub Form_QRCodeSettings_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim PropValues() As String = Nothing

        ''図面のプロパティ名
        AddPropNames(GetPropNames(swApp.ActiveDoc, "", PropValues))
        ''図面上の3Dモデルのプロパティ名　ファイル及びコンフィギュレーション
        If Not G_ModelDocs_3D Is Nothing Then
            For i As Integer = 0 To G_ModelDocs_3D.Length - 1
                ' A model that is not loaded has no document to read.
                If Not G_ModelDocs_3D(i) Is Nothing Then
                    AddPropNames(GetPropNames(G_ModelDocs_3D(i), "", PropValues))
                    AddPropNames(GetPropNames(G_ModelDocs_3D(i), G_ConfigNames(i), PropValues))
                End If
            Next
        End If

        ''QRコード化するプロパティ名
        If Not PropNameSetting Is Nothing AndAlso Not PropNameSetting.PropNames Is Nothing Then
            ListB_QRPropNames.Items.AddRange(PropNameSetting.PropNames)
        End If
    End Sub

    ''プロパティ名を重複なしで一覧に追加する
    Private Sub AddPropNames(ByVal Names() As String)
        If Names Is Nothing Then Exit Sub
        For Each Name As String In Names
            If Not ListB_PropNames.Items.Contains(Name) Then ListB_PropNames.Items.Add(Name)
        Next
    End Sub

    Private Sub Btn_Add_Click(sender As Object, e As EventArgs) Handles Btn_Add.Click
        If ListB_PropNames.SelectedIndex < 0 Then Exit Sub
        ListB_QRPropNames.Items.Add(ListB_PropNames.SelectedItem)
    End Sub

    Private Sub Btn_Delete_Click(sender As Object, e As EventArgs) Handles Btn_Delete.Click
        If ListB_QRPropNames.SelectedIndex < 0 Then Exit Sub
        ListB_QRPropNames.Items.RemoveAt(ListB_QRPropNames.SelectedIndex)
    End Sub

    ''' <summary>
    ''' Writes one line "PropertyName=name" for each name, in order, the format QRCodeSettings reads.
    ''' </summary>
    Private Sub Btn_OK_Click(sender As Object, e As EventArgs) Handles Btn_OK.Click
        Dim PropNames(ListB_QRPropNames.Items.Count - 1) As String
        Dim Lines(ListB_QRPropNames.Items.Count - 1) As String

        For i As Integer = 0 To PropNames.Length - 1
            PropNames(i) = ListB_QRPropNames.Items(i)
            Lines(i) = "PropertyName=" & PropNames(i)
        Next

        Try
            IO.File.WriteAllLines(PropSettingPath, Lines, System.Text.Encoding.UTF8)
        Catch ex As Exception
            MessageBox.Show(PropSettingPath & "の書き込みに失敗しました。", ToolTitle)
            Exit Sub
        End Try

        Settings = New PropNameSettingClass
        Settings.PropNames = PropNames
        Me.Close()
    End Sub

End Class
