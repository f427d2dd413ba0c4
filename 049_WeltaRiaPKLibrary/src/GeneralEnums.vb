#Region "Generic or General Enumerations"

''' <summary>
''' When the field is not set, it reads Standard (0).
''' </summary>
Public Enum PanelStacking As Integer
    Standard = 0
    Reversed = 1
End Enum

''' <summary>
''' NotSpecified is 3, not 0, so a field that has not been set reads InSwing.
''' </summary>
Public Enum SwingDirections
    InSwing = 0
    OutSwing = 1
    DualSwing = 2
    NotSpecified = 3
    ' Members the PK libraries name (appended).
    [In] = 8
    Out = 9
End Enum

#End Region
