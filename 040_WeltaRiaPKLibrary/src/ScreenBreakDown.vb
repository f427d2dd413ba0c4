''' <summary>
''' Records a screen's text attributes together with its row, unit and position numbers and flags
''' for being first or last in its row.
''' </summary>
Public Structure ScreenBreakDown
    Public Color As String
    Public Mesh As String
    Public Type As String
    Public ShippedSeparate As String
    Public Desc As String
    Public Row As Integer
    Public Unit As Integer
    Public UnitNumberOfDO As Integer
    Public Rowposition As Integer
    Public RowFirstUnit As Boolean
    Public RowLastUnit As Boolean
    Public RowFirstScreen As Boolean
    Public RowLastScreen As Boolean
End Structure
