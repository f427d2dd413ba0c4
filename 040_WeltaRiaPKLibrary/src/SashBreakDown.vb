''' <summary>
''' Holds two String values, Egress and Drywall, alongside two enums whose members carry explicit
''' Integer values starting at zero.
''' </summary>
Public Structure SashBreakDown
    Public Egress As String
    Public Drywall As String
End Structure

Public Enum SashOptions As Integer
    Left_Sash_Fixed = 0
    Left_Sash_Operating = 1
    Right_Sash_Fixed = 2
    Right_Sash_Operating = 3
End Enum

Public Enum SashSplitApplicationScopes As Integer
    Windowset = 0
    Window = 1
End Enum
