Imports Microsoft.Win32

''' <summary>The add-in's start behind the licence check, and the licence notice.</summary>
Public Class AddinTests

    <Fact>
    Public Sub ConnectToSW_LicenceRefuses_NoMenuItem()
        OnUiThread(
            Sub()
                ' Removing the licence key first makes each run start with no stored licence
                ' state; passing False means a missing key raises no error.
                Registry.CurrentUser.DeleteSubKeyTree(LicenceKey, False)
                Dim swApp = OpenDrawing()

                ' ConnectToSW returns False right after the failed check, before it registers
                ' callbacks or adds the menu item, so the host's menu list stays empty.
                Assert.False(New SwAddin().ConnectToSW(swApp, 1))

                Assert.Empty(swApp.MenuItems)
                ' Even when it refuses, the check leaves value 02 under the key.
                Using Key = Registry.CurrentUser.OpenSubKey(LicenceKey)
                    Assert.Equal("Colection Kit", Key.GetValue("02"))
                End Using
            End Sub)
    End Sub

    <Fact>
    Public Sub LicenceNotice_OK_RecordsTimeAndChoice()
        OnUiThread(
            Sub()
                Registry.CurrentUser.DeleteSubKeyTree(LicenceKey, False)
                LicCheck(False)

                For Each Checked As Boolean In {True, False}
                    Dim Notice As New FTimeCheck
                    Notice.Ck_KeIZoku.Checked = Checked
                    Notice.Show()
                    ' Taken one second early because the time is stored to whole seconds, so it
                    ' can read earlier than the click.
                    Dim Before As Date = Now.AddSeconds(-1)
                    Notice.Button1.PerformClick()

                    Using Key = Registry.CurrentUser.OpenSubKey(LicenceKey)
                        Dim Time As Date = Date.ParseExact(CStr(Key.GetValue("03")), "yyyy/MM/dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
                        Assert.InRange(Time, Before, Now)
                        Assert.Equal(If(Checked, "1", "0"), Key.GetValue("04"))
                    End Using
                    ' Closing a form opened with Show disposes it.
                    Assert.True(Notice.IsDisposed)
                Next
            End Sub)
    End Sub

End Class
