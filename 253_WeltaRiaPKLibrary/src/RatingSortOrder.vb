''' <summary>
''' RatingSortOrder enumeration
''' </summary>
''' <remarks></remarks>
Public Enum RatingSortOrder
    ''' <summary>
    ''' Ascending is 0, so a default value is Ascending. NotSet is 2, not the default.
    ''' </summary>
    Ascending
    Descending
    NotSet
End Enum
