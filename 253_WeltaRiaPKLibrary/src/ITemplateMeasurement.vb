Imports System.ComponentModel
Imports WeltaRia.CommonLibrary

''' <summary>
''' ITemplateMeasurement interface
''' </summary>
''' <remarks></remarks>
Public Interface ITemplateMeasurement
    Inherits INotifyPropertyChanged

#Region "Variables"
    ''' <summary>
    ''' Returns or sets the name of the template measurement
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property Name() As String

    ''' <summary>
    ''' Returns or sets the MeasurementType that was used to create the component
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property MeasurementType() As MeasurementTypes

    ''' <summary>
    ''' Returns or sets whether the component should not be changed by any recalculations
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property Locked() As Boolean

    ''' <summary>
    ''' Gets/sets the locked value of the template measurement
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property LockedValue() As Double

    ''' <summary>
    ''' Gets/sets whether the measurement is readonly or can be dragged
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Property IsReadOnly() As Boolean

    ''' <summary>
    ''' Gets the template measurement type
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property TemplateMeasurementType() As TemplateMeasurementTypes

    ''' <summary>
    ''' Gets the list of linked measurements via the ITemplateMeasurement interface
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    ReadOnly Property LinkedMeasurements() As ITemplateMeasurementList
#End Region

#Region "Functions"
    ''' <summary>
    ''' Returns the value of the template measurement as a double, where appropriate.  IE Returns the angle as a double
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Function GetValue() As Double
#End Region

End Interface
