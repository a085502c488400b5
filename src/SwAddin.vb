Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished

''' <summary>
''' The class the host loads. The menu item is added only when the licence check passes, and its
''' command checks the licence again before the dialog opens.
''' </summary>
Public Class SwAddin
    Implements ISwAddin

    ''SWオブジェクト変数
    Private swApp As SldWorks
    ''挿入位置指定フォーム　QRコード挿入時にセットされる
    Public frmObj1 As Form_Ins

    Public Function ConnectToSW(ThisSW As Object, Cookie As Integer) As Boolean Implements ISwAddin.ConnectToSW
        swApp = ThisSW
        ''ライセンスチェック
        If Not LicCheck(True) Then Return False

        swApp.SetAddinCallbackInfo2(0, Me, Cookie)
        swApp.AddMenuItem4(swDocumentTypes_e.swDocDRAWING, Cookie, ToolTitle, -1, "SWDrawQRCode", "", "")
        Return True
    End Function

    Public Function DisconnectFromSW() As Boolean Implements ISwAddin.DisconnectFromSW
        swApp.RemoveMenu(swDocumentTypes_e.swDocDRAWING, ToolTitle, "")
        If Not frmObj1 Is Nothing Then frmObj1.Close()
        Return True
    End Function

    ''メニューのコールバック
    Public Sub SWDrawQRCode()
        If Not LicCheck(False) Then Exit Sub

        Dim frm As New Form_SWDrawQRCode(swApp, Me, 0)
        frm.ShowDialog()
    End Sub

End Class
