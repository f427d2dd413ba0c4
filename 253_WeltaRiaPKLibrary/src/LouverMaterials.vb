''' <summary>
''' LouverMaterials enumeration
''' </summary>
''' <remarks></remarks>
Public Enum LouverMaterials
    ''' <summary>
    ''' Glass is 0, so an unset material reads as Glass, not Other.
    ''' </summary>
    Glass
    Other
    ' Members the PK libraries name (appended).
    Louver = 6
    Vinyl = 7
    lmSolid = 8
End Enum
