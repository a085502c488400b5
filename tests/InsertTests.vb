Imports SolidWorks.Interop.sldworks

''' <summary>Inserting the QR code: Btn_Exec, the placement form and the picture on the sheet.</summary>
Public Class InsertTests

    <Fact>
    Public Sub ExecThenClick_PlacesCodeOnSheet()
        ' The body runs on the single STA thread that owns every form, so the forms made here are
        ' disposed afterwards and any failure is rethrown to the test runner.
        OnUiThread(
            Sub()
                ' Two names go to the ini and the settings XML is deleted, so the first insert
                ' starts without saved settings and the second reads what the first one wrote.
                SetNames("図番", "作成者")
                Dim swApp = OpenDrawing()
                Dim Drawing As DrawingDoc = swApp.ActiveDoc
                ' The mouse is taken once from the first model view; both passes fire their clicks
                ' through it.
                Dim Mouse As Mouse = Drawing.GetFirstModelView().GetMouse()

                ' The second insert finds the settings XML that the first one wrote.
                For Each Click In {(X:=0.1, Y:=0.05), (X:=0.2, Y:=0.1)}
                    ' A new add-in object on each pass, so frmObj1 can only hold the placement
                    ' form that this pass opened.
                    Dim Addin As New SwAddin
                    Dim Dialog = OpenDialog(swApp, Addin)
                    ' The separator is picked by its list text; the decoded code below shows the
                    ' two values joined by a semicolon, and the saved XML records it as Separater
                    ' 1.
                    Dialog.CmbB_Separater.Text = "セミコロン"
                    ' Exec closes the QR dialog and leaves the placement form in Addin.frmObj1;
                    ' the Pump lets the close and show messages run before the checks.
                    Dialog.Btn_Exec.PerformClick()
                    Pump()
                    Dim Placing As Form_Ins = Addin.frmObj1
                    Assert.True(Dialog.IsDisposed)
                    Assert.True(Placing.Visible)

                    ' The first select places the picture at that point and closes the placement
                    ' form; the second, at (0.3, 0.3), must then add nothing, which is why two
                    ' passes end with 2 pictures and not 4.
                    Mouse.FireMouseSelectNotify(Click.X, Click.Y)
                    Mouse.FireMouseSelectNotify(0.3, 0.3)
                    Pump()
                    Assert.True(Placing.IsDisposed)
                    Assert.Null(Addin.frmObj1)
                Next

                Assert.Equal(2, Drawing.Pictures.Count)
                Dim Picture As SketchPicture = Drawing.Pictures(0)
                ' Rounding to 9 places absorbs floating-point noise, so the first picture sits at
                ' (0.1, 0.05) and is 0.04 by 0.04.
                Assert.Equal({0.1, 0.05, 0.04, 0.04}, {Picture.OriginX, Picture.OriginY, Picture.Width, Picture.Height}.Select(Function(v) Math.Round(v, 9)))
                ' Reading the sheet's picture back as a scanner would shows the values are joined
                ' in the ini's name order.
                Assert.Equal("DW-1001;山田", Decode(Picture.Image))
                Assert.Equal({0.2, 0.1}, {Drawing.Pictures(1).OriginX, Drawing.Pictures(1).OriginY})
                ' The XML holds the settings the inserts saved: code size 20 and separator index
                ' 1.
                Using Xml As New IO.StreamReader(XmlPath)
                    Dim Saved = DirectCast(New Xml.Serialization.XmlSerializer(GetType(SettingDataClass)).Deserialize(Xml), SettingDataClass)
                    Assert.Equal(20.0, Saved.CodeSize)
                    Assert.Equal(1, Saved.Separater)
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub Exec_NoRowsOrEmptyValues_PlacesNothing()
        OnUiThread(
            Sub()
                ' Take(0) gives an empty string array, so the ini gets no lines; each case pairs
                ' the names with the message it must raise and the button that answers it.
                Dim Cases = {(Names:={""}.Take(0).ToArray(), Text:="QRコード化するプロパティがありません。", Answer:="OK"),
                             (Names:={"無い名前"}, Text:="設定プロパティ名が1つでその値が空のため、QRコードは作成できません。", Answer:="OK"),
                             (Names:={"無い1", "無い2"}, Text:="プロパティ値が全て空です。QRコードを作成しますか?", Answer:="No")}
                For Each c In Cases
                    SetNames(c.Names)
                    Dim Addin As New SwAddin
                    Dim Dialog = OpenDialog(OpenDrawing(), Addin)
                    Dim Texts As New List(Of String)

                    ' The watch answers the message box from inside the modal loop that the click
                    ' starts; disposing it after the click stops the timer.
                    Using AnswerMessages(Texts, c.Answer)
                        Dialog.Btn_Exec.PerformClick()
                    End Using

                    ' Closing a message box repaints the preview, which may add its own message.
                    Assert.Contains(c.Text, Texts)
                    ' In every case nothing is placed and the QR dialog stays open, so it is
                    ' closed by hand before the next case.
                    Assert.Null(Addin.frmObj1)
                    Assert.False(Dialog.IsDisposed)
                    Dialog.Close()
                Next

                ' By the insert, the host's active document is a model, not the drawing.
                SetNames("図番")
                Dim swApp = OpenDrawing()
                ' The active document is switched to an empty model after the dialog was set up on
                ' the drawing, so only the insert sees the model.
                Dim Model As New ModelDoc2
                Dim Failures As New List(Of String)
                Dim ModelAddin As New SwAddin
                Dim ModelDialog = OpenDialog(swApp, ModelAddin)
                swApp.ActiveDoc = Model
                Using AnswerMessages(Failures)
                    ModelDialog.Btn_Exec.PerformClick()
                End Using
                ' Exactly one message box opens, whatever its text, and the model gets no picture.
                Assert.Single(Failures)
                Assert.Null(ModelAddin.frmObj1)
                Assert.Empty(Model.Pictures)
            End Sub)
    End Sub

    <Fact>
    Public Sub DocumentEvent_ClosesPlacement()
        OnUiThread(
            Sub()
                SetNames("図番")
                Dim swApp = OpenDrawing()
                Dim Drawing As DrawingDoc = swApp.ActiveDoc
                Dim Addin As New SwAddin
                ' Exec opens the placement form, which is then held in Addin.frmObj1.
                OpenDialog(swApp, Addin).Btn_Exec.PerformClick()
                Pump()
                Dim Placing As Form_Ins = Addin.frmObj1

                ' A save notification on the drawing must close the placement form and clear the
                ' add-in's reference.
                Drawing.FireFileSaveNotify("sample.SLDDRW")
                Pump()

                Assert.True(Placing.IsDisposed)
                Assert.Null(Addin.frmObj1)
                ' With no placement form left to handle it, a click on the sheet adds no picture.
                Drawing.GetFirstModelView().GetMouse().FireMouseSelectNotify(0.1, 0.1)
                Assert.Empty(Drawing.Pictures)
            End Sub)
    End Sub

End Class
