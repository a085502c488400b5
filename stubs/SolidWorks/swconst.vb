' Stand-in for the CAD host's API (stubs/SolidWorks): the constants that the add-in uses.
Namespace SolidWorks.Interop.swconst

    Public Enum swDocumentTypes_e
        swDocNONE = 0
        swDocPART = 1
        swDocASSEMBLY = 2
        swDocDRAWING = 3
    End Enum

    Public Enum swCustomInfoType_e
        swCustomInfoText = 30
    End Enum

    Public Enum swCustomInfoGetResult_e
        swCustomInfoGetResult_CachedValue = 0
        swCustomInfoGetResult_ResolvedValue = 1
        swCustomInfoGetResult_NotPresent = 2
    End Enum

End Namespace
