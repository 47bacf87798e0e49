' Stands in for the BackStyle and FillStyle enums of the VB PowerPacks shapes
' (Microsoft.VisualBasic.PowerPacks), with the values the program uses.
Namespace Microsoft.VisualBasic.PowerPacks

    Public Enum BackStyle
        Transparent = 0
        Opaque = 1
    End Enum

    Public Enum FillStyle
        Solid = 0
        Transparent = 1
    End Enum

End Namespace
