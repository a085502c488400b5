''' <summary>
''' One property name paired with the value read for it.
''' </summary>
Public Class PropNameValClass
    Public Name As String
    Public Value As String
End Class
