Imports WeltaRia.Interface

''' <summary>
''' Represents the overall size of an element based on the components
''' </summary>
''' <remarks></remarks>
Public MustInherit Class AOverallTemplateMeasurement
    Inherits ATemplateMeasurement
    Implements IOverallTemplateMeasurement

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
    ''' Returns overall size measurement type
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public NotOverridable Overloads Overrides ReadOnly Property TemplateMeasurementType() As TemplateMeasurementTypes
        Get
            Return TemplateMeasurementTypes.OverallSize
        End Get
    End Property

#Region " Methods "

    ''' <summary>
    ''' Returns the width or height of the shape built from Components. Returns NaN when the
    ''' list is empty.
    ''' </summary>
    Public Overloads Overrides Function GetValue() As Double

        'Create a new GeneralShapeParametric containing the components of this object
        If Me.Components.Count > 0 Then
            ' A temporary parametric holding the same components is used only to compute the
            ' size.
            Dim adp As New GeneralShapeParametric
            ' Shape auto-calculation is turned off before the components are added and the
            ' properties are recalculated from them.
            adp.AutoCalculateShape = False
            adp.Components.AddRange(Me.Components)
            adp.RecalcuatePropertiesFromComponents()

            'Check the criteria
            Select Case Me.OverallMeasurementType
                Case OverallTemplateMeasurementTypes.Width
                    Return adp.Width
                Case OverallTemplateMeasurementTypes.Height
                    Return adp.Height
                Case OverallTemplateMeasurementTypes.WidthAndHeight
                    ' WidthAndHeight has a value only when the two sides match within 0.001.
                    ' For example, 48 by 48.0005 returns 48, while 48 by 36 returns NaN.
                    If Math.Abs(adp.Width - adp.Height) < 0.001 Then Return adp.Width _
                    Else Return Double.NaN
            End Select
        End If

        'Default to the  base class calcualtion
        Return MyBase.GetValue()

    End Function

#End Region

#End Region


#Region " Properties "

    Private oComponents As New List(Of IComponent)

    ''' <summary>
    ''' Represents the group of components used as the basis for calculating the overall size
    ''' </summary>
    ''' <remarks>
    ''' This property is mergable and can be incrementally updated by Dynamic Dimensioning Templates
    ''' </remarks>
    Public ReadOnly Property Components() As System.Collections.Generic.List(Of IComponent) Implements IOverallTemplateMeasurement.Components
        Get
            ' The list is returned directly so templates can merge components into it.
            Return oComponents
        End Get
    End Property

    Private oOverallMeasurementType As OverallTemplateMeasurementTypes = OverallTemplateMeasurementTypes.Width

    ''' <summary>
    ''' Represents the type of measurement
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property OverallMeasurementType() As OverallTemplateMeasurementTypes Implements IOverallTemplateMeasurement.OverallMeasurementType
        Get
            Return oOverallMeasurementType
        End Get
        Set(ByVal value As OverallTemplateMeasurementTypes)
            If Not oOverallMeasurementType = value Then
                oOverallMeasurementType = value
                OnPropertyChanged("OverallMeasurementType")
            End If
        End Set
    End Property

#End Region

End Class

''' <summary>
''' Represents the concrete class of an overall template measurement
''' </summary>
''' <remarks></remarks>
Public Class OverallTemplateMeasurement
    Inherits AOverallTemplateMeasurement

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
