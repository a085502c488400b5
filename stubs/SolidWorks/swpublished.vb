' Stand-in for the CAD host's API (stubs/SolidWorks): the interface that the host loads an add-in by.
Namespace SolidWorks.Interop.swpublished

    Public Interface ISwAddin
        Function ConnectToSW(ThisSW As Object, Cookie As Integer) As Boolean
        Function DisconnectFromSW() As Boolean
    End Interface

End Namespace
