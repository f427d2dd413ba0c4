''' <summary>
''' OverallTemplateMeasurementTypes enumeration
''' </summary>
''' <remarks>The overall measurement type created for the component</remarks>
Public Enum OverallTemplateMeasurementTypes
    ''' <summary>
    ''' Width is 0, so an unset type reads as Width rather than WidthAndHeight.
    ''' </summary>
    Width
    Height
    WidthAndHeight
End Enum
