''' <summary>
''' Property names read by QRCodeSettings, in file order, or Nothing.
''' </summary>
Public Class PropNameSettingClass
    Public PropNames() As String
End Class
