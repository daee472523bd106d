' Stand-in for the Office core enums (Microsoft.Office.Core) that the add-in and the host stand-in use.
Namespace Microsoft.Office.Core

    Public Enum MsoTriState
        msoTrue = -1
        msoFalse = 0
    End Enum

    Public Enum RibbonControlSize
        RibbonControlSizeLarge = 1
    End Enum

End Namespace
