''' <summary>
''' Holds one unit's size, hardware and name text with its row, unit and position numbers and first
''' or last in row flags.
''' </summary>
Public Structure UnitDims
    Public Size As String
    Public Hardware As String
    Public Desc As String
    Public WindowName As String
    Public Row As Integer
    Public Unit As Integer
    Public UnitNumberOfDO As Integer
    Public Rowposition As Integer
    Public DoNum As Integer
    Public DOLocation As String
    Public RowFirstUnit As Boolean
    Public RowLastUnit As Boolean
End Structure
