#Region "Description Code Enumarations"


''' <summary>
''' Used to determine how to handle unit and/or glass identifiers.
''' </summary>
Public Enum DuplicateRemovalMethod
    ''' <summary>
    ''' Remove_All_Duplicates is 0, so it is the default for Struct_Description_Settings.
    ''' </summary>
    Remove_All_Duplicates
    Remove_Duplicate_Groups
    ' Members the PK libraries name (appended).
    RemoveAdjacent = 5
    RemoveNonAdjacent = 6
End Enum

#End Region
