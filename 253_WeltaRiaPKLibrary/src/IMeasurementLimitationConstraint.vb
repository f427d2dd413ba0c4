''' <summary>
''' IMeasurementLimitationConstraint interface
''' </summary>
''' <remarks></remarks>
Public Interface IMeasurementLimitationConstraint
    Inherits ITemplateConstraint

#Region "Variables"
    ''' <summary>
    ''' The measurement whose value the constraint restricts.
    ''' </summary>
    Property LimitedMeasurement() As ITemplateMeasurement
    ''' <summary>
    ''' The measurement that the limited one is compared against.
    ''' </summary>
    Property LimitingMeasurement() As ITemplateMeasurement
    ''' <summary>
    ''' The comparison to apply, such as LessThanOrEqual.
    ''' </summary>
    Property LimitationOption() As MeasurementLimitationOptions
#End Region

End Interface
