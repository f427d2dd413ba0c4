''' <summary>
''' Where the window a sub unit is built from comes from; CreateLegacyWindowSubUnits hands Default to
''' DataAccess.GetWindow as the window id (0: the data layer's default window for the windowset and templates).
''' </summary>
Public Enum eDataSource As Integer
    [Default] = 0
End Enum
