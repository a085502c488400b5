''' <summary>The QR dialog on a drawing, opened by the command behind the licence check.</summary>
Public Class DialogTests

    <Fact>
    Public Sub Open_ShowsDrawingValuesOrSavedState()
        OnUiThread(
            Sub()
                SetNames("図番", "作成者")
                ' With no saved settings written, the dialog starts on the drawing's own
                ' properties, one grid row "name=value" for each set name in order, with the model
                ' list disabled.
                Dim Dialog = OpenDialog(OpenDrawing())

                Assert.Equal({"図番=DW-1001", "作成者=山田"}, Grid(Dialog))
                Assert.True(Dialog.RB_Draw.Checked)
                Assert.True(Dialog.RB_CustumInfo.Checked)
                ' Each model that the sheet's views reference is listed once, by file name.
                Assert.Equal({"Bracket.SLDPRT", "Frame.SLDASM"}, Dialog.ListB_3DModel.Items.Cast(Of String))
                Assert.False(Dialog.ListB_3DModel.Enabled)
                Assert.Equal("カンマ", Dialog.CmbB_Separater.Text)
                Assert.Equal(20D, Dialog.NumericUpDown1.Value)
                Dialog.Close()

                SetNames("長さ")
                ' The saved 1s select the model source and configuration properties, separator
                ' entry 1 is the semicolon, and the code size is 30.
                IO.File.WriteAllText(XmlPath, "<SettingDataClass><PropertyType>1</PropertyType><PropertySource>1</PropertySource>" &
                                     "<CodeSize>30</CodeSize><Separater>1</Separater></SettingDataClass>")
                Dialog = OpenDialog(OpenDrawing())

                Assert.True(Dialog.RB_3D.Checked)
                Assert.True(Dialog.RB_Config.Checked)
                Assert.True(Dialog.ListB_3DModel.Enabled)
                Assert.Equal("セミコロン", Dialog.CmbB_Separater.Text)
                Assert.Equal(30D, Dialog.NumericUpDown1.Value)
                ' With configuration properties shown, the first entry is the first model's first
                ' configuration, whose value is 100.
                Assert.Equal({"長さ=100"}, Grid(Dialog))
                Dialog.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub SourceTypeAndModel_ShowThatModelsValues()
        OnUiThread(
            Sub()
                SetNames("品名", "長さ")
                Dim Dialog = OpenDialog(OpenDrawing())

                Dialog.RB_3D.PerformClick()
                ' On the model source the grid reads the selected model's file-level properties,
                ' and a name the model lacks shows an empty value.
                Assert.Equal({"品名=ブラケット", "長さ="}, Grid(Dialog))
                Dialog.ListB_3DModel.SelectedIndex = 1
                Assert.Equal({"品名=フレーム", "長さ="}, Grid(Dialog))

                Dialog.RB_Config.PerformClick()
                ' Configuration entries are "model(configuration)" in view order, each pair once,
                ' so Bracket appears twice, with Default and Long.
                Assert.Equal({"Bracket.SLDPRT(Default)", "Bracket.SLDPRT(Long)", "Frame.SLDASM(Default)"}, Dialog.ListB_3DModel.Items.Cast(Of String))
                Assert.Equal({"品名=", "長さ=100"}, Grid(Dialog))
                Dialog.ListB_3DModel.SelectedIndex = 1
                Assert.Equal({"品名=", "長さ=250"}, Grid(Dialog))

                Dialog.RB_Draw.PerformClick()
                Assert.False(Dialog.ListB_3DModel.Enabled)
                ' The drawing has neither property, so both values are empty.
                Assert.Equal({"品名=", "長さ="}, Grid(Dialog))

                ' Back on the model source, the list shows the model whose values the grid holds.
                Dialog.RB_3D.PerformClick()
                ' Selecting Frame here does not survive the two source switches that follow.
                Dialog.ListB_3DModel.SelectedIndex = 1
                Dialog.RB_Draw.PerformClick()
                Dialog.RB_3D.PerformClick()
                Assert.Equal({"Bracket.SLDPRT", "品名=ブラケット", "長さ="}, {CStr(Dialog.ListB_3DModel.SelectedItem)}.Concat(Grid(Dialog)))
                Dialog.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub Preview_PaintsValuesJoinedWithSeparator()
        OnUiThread(
            Sub()
                SetNames("図番", "作成者")
                Dim Dialog = OpenDialog(OpenDrawing())

                ' The separator is taken from the box's text, so "DW-1001" and the second value
                ' are joined with a single space.
                Dialog.CmbB_Separater.Text = "スペース"
                Dialog.Btn_QRDsp.PerformClick()
                Using Shown As New Bitmap(Dialog.Panel2.Width, Dialog.Panel2.Height)
                    ' The preview is painted on Panel2, so the panel is rendered to a bitmap and
                    ' the code read back from it.
                    Dialog.Panel2.DrawToBitmap(Shown, New Rectangle(Point.Empty, Shown.Size))
                    Assert.Equal("DW-1001 山田", Decode(Shown))
                End Using
                Dialog.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub Preview_SingleEmptyValue_Refused()
        OnUiThread(
            Sub()
                ' No property has this name, so the single value is empty and showing the code is
                ' refused with a message.
                SetNames("無い名前")
                Dim Dialog = OpenDialog(OpenDrawing())
                Dim Texts As New List(Of String)

                Using AnswerMessages(Texts)
                    Dialog.Btn_QRDsp.PerformClick()
                    Pump()
                    Dialog.Close()
                End Using

                Assert.Equal({"設定プロパティ名が1つでその値が空のため、QRコードは表示できません。"}, Texts)
            End Sub)
    End Sub

    <Fact>
    Public Sub CancelAndEscape_CloseDialog()
        OnUiThread(
            Sub()
                SetNames("図番")
                Dim Dialog = OpenDialog(OpenDrawing())
                ' The close button and Escape in the grid both close and dispose the dialog.
                Dialog.Btn_Close.PerformClick()
                Assert.True(Dialog.IsDisposed)

                Dialog = OpenDialog(OpenDrawing())
                PressKey(Dialog.DataGridView1, Keys.Escape)
                Assert.True(Dialog.IsDisposed)
            End Sub)
    End Sub

    <Fact>
    Public Sub Open_QuickViewDetailingUnloadedOrUnreadableIni_ShowMessageAndClose()
        OnUiThread(
            Sub()
                SetNames("図番")
                ' Each case pairs a drawing setting line with the one message expected; the dialog
                ' shows it while opening and disposes itself.
                Dim Cases = {({"quickview=true"}, "クイックビューモードでは実行できません。"),
                             ({"detailing=true"}, "ディテイリングモードでは実行できません。"),
                             ({"unloaded=models/Bracket.SLDPRT"}, "デタッチドローイングでは実行できません。")}
                For Each c In Cases
                    Dim Texts As New List(Of String)
                    Using AnswerMessages(Texts)
                        Dim Dialog = OpenDialog(OpenDrawing(c.Item1))
                        Assert.Equal({c.Item2}, Texts)
                        Assert.True(Dialog.IsDisposed)
                    End Using
                Next

                ' Holding the file open with no sharing makes the dialog's read of its settings
                ' fail; the failure message names PropSettingPath.
                Using Lock As New IO.FileStream(IniPath, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None)
                    Dim Texts As New List(Of String)
                    Using AnswerMessages(Texts)
                        Dim Dialog = OpenDialog(OpenDrawing())
                        Assert.Equal({PropSettingPath & "の読み込みに失敗しました。"}, Texts)
                        Assert.True(Dialog.IsDisposed)
                    End Using
                End Using
            End Sub)
    End Sub

End Class
