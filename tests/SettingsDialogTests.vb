''' <summary>The property-name settings dialog, opened from the QR dialog's button.</summary>
Public Class SettingsDialogTests

    <Fact>
    Public Sub AddNames_OK_WritesIniInOrderAndReloadsGrid()
        OnUiThread(
            Sub()
                ' The ini starts with one name, so the grid starts with a single row.
                SetNames("図番")
                Dim Dialog = OpenDialog(OpenDrawing())
                Dim Available() As String = Nothing

                ' The watch posts its actions to the settings form's queue once the form is
                ' visible, so they run inside the modal loop that Btn_Settings starts.
                Using Whenever("Form_QRCodeSettings",
                               Sub(Form)
                                   Dim Settings = DirectCast(Form, Form_QRCodeSettings)
                                   ' The available names are captured before any change; the five
                                   ' asserted below are the drawing's own properties.
                                   Available = Settings.ListB_PropNames.Items.Cast(Of String).ToArray()
                                   ' Removing the only name first and then adding the two names
                                   ' shows that the ini follows the order of adding, not the order
                                   ' of the available list.
                                   Settings.ListB_QRPropNames.SelectedItem = "図番"
                                   Settings.Btn_Delete.PerformClick()
                                   For Each Name As String In {"作成者", "図番"}
                                       Settings.ListB_PropNames.SelectedItem = Name
                                       Settings.Btn_Add.PerformClick()
                                   Next
                                   ' OK writes the ini and makes the QR dialog reload its grid
                                   ' with the drawing's values in that order.
                                   Settings.Btn_OK.PerformClick()
                               End Sub)
                    Dialog.Btn_Settings.PerformClick()
                End Using

                Assert.Equal({"図番", "作成者", "品名", "材質", "長さ"}, Available)
                Assert.Equal({"PropertyName=作成者", "PropertyName=図番"}, IO.File.ReadAllLines(IniPath))
                Assert.Equal({"作成者=山田", "図番=DW-1001"}, Grid(Dialog))

                ' The names are read for the model selected in the list, not for the first one.
                Dialog.RB_3D.PerformClick()
                ' With the 3D option on, the second model in the list is selected. Its custom info
                ' has a value only for 品名 and its configuration has one only for 長さ, so the grid
                ' shows which source is read.
                For Each c In {(Type:=Dialog.RB_CustumInfo, Expected:={"品名=フレーム", "長さ="}),
                               (Type:=Dialog.RB_Config, Expected:={"品名=", "長さ=250"})}
                    c.Type.PerformClick()
                    Dialog.ListB_3DModel.SelectedIndex = 1
                    Using Whenever("Form_QRCodeSettings",
                                   Sub(Form)
                                       Dim Settings = DirectCast(Form, Form_QRCodeSettings)
                                       ' The chosen list is replaced as a whole, without using Add
                                       ' or Delete.
                                       Settings.ListB_QRPropNames.Items.Clear()
                                       Settings.ListB_QRPropNames.Items.AddRange({"品名", "長さ"})
                                       Settings.Btn_OK.PerformClick()
                                   End Sub)
                        Dialog.Btn_Settings.PerformClick()
                    End Using
                    Assert.Equal(c.Expected, Grid(Dialog))
                Next
                Dialog.Close()
            End Sub)
    End Sub

    <Fact>
    Public Sub CancelOrUnwritableIni_KeepIniGridAndNames()
        OnUiThread(
            Sub()
                SetNames("図番", "品名")
                Dim Dialog = OpenDialog(OpenDrawing())
                Dim Texts As New List(Of String)

                ' Adding a name and then pressing Cancel must leave both the ini and the grid as
                ' they were at open.
                Using Whenever("Form_QRCodeSettings",
                               Sub(Form)
                                   Dim Settings = DirectCast(Form, Form_QRCodeSettings)
                                   Settings.ListB_PropNames.SelectedItem = "図番"
                                   Settings.Btn_Add.PerformClick()
                                   Settings.Btn_Cancel.PerformClick()
                               End Sub)
                    Dialog.Btn_Settings.PerformClick()
                End Using
                Assert.Equal({"PropertyName=図番", "PropertyName=品名"}, IO.File.ReadAllLines(IniPath))
                Assert.Equal({"図番=DW-1001", "品名="}, Grid(Dialog))

                ' A folder where the ini belongs cannot be written as a file.
                IO.File.Delete(IniPath)
                ' A folder at the ini path makes the file write fail; the Finally block removes it
                ' so later SetNames calls can write the ini again.
                IO.Directory.CreateDirectory(IniPath)
                Try
                    ' Two watches run together here: one works the settings form and the other
                    ' answers the message box that the failed OK raises.
                    Using Answers = AnswerMessages(Texts),
                          Settings = Whenever("Form_QRCodeSettings",
                                   Sub(Form)
                                       DirectCast(Form, Form_QRCodeSettings).Btn_OK.PerformClick()
                                       DirectCast(Form, Form_QRCodeSettings).Btn_Cancel.PerformClick()
                                   End Sub)
                        Dialog.Btn_Settings.PerformClick()
                    End Using
                Finally
                    IO.Directory.Delete(IniPath)
                End Try
                ' Only one message is raised, and it names the settings path whose write failed.
                Assert.Equal({PropSettingPath & "の書き込みに失敗しました。"}, Texts)

                ' The names read at open stay in use.
                Dialog.RB_3D.PerformClick()
                ' On the second model, the grid still lists 図番 and 品名, the names read at open,
                ' showing the failed save changed nothing.
                Dialog.ListB_3DModel.SelectedIndex = 1
                Assert.Equal({"図番=", "品名=フレーム"}, Grid(Dialog))
                Dialog.Close()
            End Sub)
    End Sub

End Class
