Imports WeltaRia.Interface

''' <summary>
''' Represents the sum of a group of contained measurements
''' </summary>
''' <remarks></remarks>
Public MustInherit Class ACompoundTemplateMeasurement
    Inherits ATemplateMeasurement
    Implements ICompoundTemplateMeasurement

#Region " Interface "

    ''' <summary>
    ''' Creates a new instance of the object
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Returns compound measurement type
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property TemplateMeasurementType() As TemplateMeasurementTypes
        Get
            Return TemplateMeasurementTypes.Compound
        End Get
    End Property

#Region " Methods "

    ''' <summary>
    ''' Returns the sum of all contained measurements. An empty list gives 0, not NaN, and a
    ''' single NaN part makes the total NaN.
    ''' </summary>
    Public Overloads Overrides Function GetValue() As Double
        Dim measurement As Double = 0
        For Each contained As ITemplateMeasurement In Me.Measurements
            ' Contained measurements are evaluated in list order on every call, and nothing is
            ' cached.
            measurement += contained.GetValue
        Next
        Return measurement
    End Function

#End Region

#End Region
#Region " Properties "

    Private oMeasurements As New List(Of ITemplateMeasurement)

    ''' <summary>
    ''' Represents the group of measurements that are summed to calculate the value
    ''' </summary>
    ''' <remarks>
    ''' This property is mergable and can be incrementally updated by Dynamic Dimensioning Templates
    ''' </remarks>
    Public ReadOnly Property Measurements() As System.Collections.Generic.List(Of ITemplateMeasurement) Implements ICompoundTemplateMeasurement.Measurements
        Get
            ' The list is returned directly so Dynamic Dimensioning Templates can add
            ' measurements incrementally.
            Return oMeasurements
        End Get
    End Property


#End Region

End Class

''' <summary>
''' Represents the concrete class of a compound template measurement
''' </summary>
''' <remarks></remarks>
Public Class CompoundTemplateMeasurement
    Inherits ACompoundTemplateMeasurement

#Region " Public Interface "

    ''' <summary>
    ''' Creates a new instance of the object
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()
    End Sub

#End Region

End Class
