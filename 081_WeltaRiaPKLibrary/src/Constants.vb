''' <summary>
''' The dimension and answer names that NonCS_CalcLimitations' rough opening checks (ValidateUserROWidth and
''' ValidateUserROHeight) look up as Constants.X, with the names the other PK libraries give these dimensions and
''' answers.
''' </summary>
Friend NotInheritable Class Constants
    ''' <summary>The windowset's tip-to-tip measurement type (049's TipToTipMeasurementTypeDimensionName).</summary>
    Public Const cTipToTipMeasurementTypeFld As String = "TipToTip Measurement Type"
    ''' <summary>Its rough opening answer (049's TipToTipRoughOpeningIdentifierString).</summary>
    Public Const cMethodTOptionRough As String = "Rough Opening"
    Public Const cCallWidthFld As String = "Call Width"
    Public Const cCallHeightFld As String = "Call Height"
    ''' <summary>The call size answer that names no call size.</summary>
    Public Const c590Zero As String = "0"
    Public Const cFloatWidthFld As String = "Float Width"
    Public Const cFloatHeightFld As String = "Float Height"
    Public Const cOverallWidthFld As String = "Overall Width"
    Public Const cOverallHeightFld As String = "Overall Height"
End Class
