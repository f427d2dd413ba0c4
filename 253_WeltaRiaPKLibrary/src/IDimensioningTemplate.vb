' Describes a dimensioning template that holds template components, measurements and constraints,
' exposes plain components, and raises property change notifications. A changed measurement can be
' named by string, by measurement type or by the measurement object. Each Recalculate overload
' takes the new value plus an error list to collect recalculation errors, and returns a Boolean.
' Separate update methods accept a window group, windowset or window, and modified measurements
' come back as an array.
Imports System.ComponentModel
Public Interface IDimensioningTemplate
    Inherits INotifyPropertyChanged
    ReadOnly Property TemplateComponents() As IDimensioningTemplateComponentList
    ReadOnly Property TemplateMeasurements() As TemplateMeasurementList
    ReadOnly Property TemplateContraints() As TemplateConstraintList
    ReadOnly Property Components() As List(Of IComponent)


    Property ValidateAfterConstraints() As Boolean


    Function Recalculate(ByVal ChangedMeasurementName As String, ByVal NewValue As Double, ByVal RecalculateErrors As IDimensioningTemplateRecalculateErrorList) As Boolean
    Function Recalculate(ByVal ChangedMeasurementType As MeasurementTypes, ByVal NewValue As Double, ByVal RecalculateErrors As IDimensioningTemplateRecalculateErrorList) As Boolean
    Function UpdateWindowGroup(ByVal SourceWindowGroup As WeltaRia.AWindowGroup) As Boolean
    Function UpdateWindowset(ByVal SourceWindowset As WeltaRia.AWindowset) As Boolean
    Function UpdateWindow(ByVal SourceWindow As WeltaRia.AWindow) As Boolean

    Function GetModifiedMeasurements() As ITemplateMeasurement()
    ' Members its implementers implement.
    Function Recalculate(ChangedMeasurement As ITemplateMeasurement, NewValue As Double, RecalculateErrors As IDimensioningTemplateRecalculateErrorList) As Boolean
End Interface
