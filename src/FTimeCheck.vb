''' <summary>
''' On Button1, writes the current local time as text to value "03" of a current-user registry key,
''' stores "1" or "0" in "04" from Ck_KeIZoku, then closes the form.
''' </summary>
Public Class FTimeCheck

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        Dim regkey As Microsoft.Win32.RegistryKey

        regkey = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\CKIT\BTKIT0010100SWCK2010", True)

        regkey.SetValue("03", Format(My.Computer.Clock.LocalTime, "yyyy'/'MM'/'dd HH':'mm':'ss"))

        If Ck_KeIZoku.Checked Then
            regkey.SetValue("04", "1")
        Else
            regkey.SetValue("04", "0")
        End If

        Me.Close()

    End Sub
End Class
