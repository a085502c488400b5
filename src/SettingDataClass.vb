''' <summary>
''' Options for GetPropName_Value, which chooses the property source and level from PropertySource
''' and PropertyType.
''' </summary>
Public Class SettingDataClass
    Public PropertyType As Integer
    Public PropertySource As Integer
    Public CodeSize As Double
    Public Separater As Integer
End Class
