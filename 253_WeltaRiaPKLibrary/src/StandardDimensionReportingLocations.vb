''' <summary>
''' StandardDimensionReportingLocations structure
''' </summary>
''' <remarks></remarks>
Public Structure StandardDimensionReportingLocations
    Dim DecimalTolerance As Integer
    Dim ShowComponentDimensions As Boolean
    ''' <summary>
    ''' Width through Shape are Boolean switches, one for each reported quantity.
    ''' </summary>
    Dim Width As Boolean
    Dim Height As Boolean
    Dim Radius As Boolean
    Dim Shape As Boolean
    Dim ShowGeneralReport As Boolean
    ''' <summary>
    ''' A Double, unlike the Boolean switches around it.
    ''' </summary>
    Dim ELMReportingOffset As Double
    Dim ELMLength As Boolean
    ''' <summary>
    ''' A String that goes with the ELMLength switch.
    ''' </summary>
    Dim ELMLengthTextOverride As String
End Structure
