Imports WeltaRia.Interface

''' <summary>
''' Represents a constraint that limits a measurement relative to another measurement
''' </summary>
''' <remarks></remarks>
Public MustInherit Class AMeasurementLimitationConstraint
    Inherits ATemplateConstraint
    Implements IMeasurementLimitationConstraint

#Region " Interface "

    ''' <summary>
    ''' Creates a new instance of the class
    ''' </summary>
    ''' <remarks></remarks>
    Protected Sub New()
        'No Op
    End Sub

#End Region

#Region " Properties "

    ''' <summary>
    ''' Returns MeasurementLimitationConstraint
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property TemplateConstraintType() As TemplateConstraintTypes
        Get
            Return TemplateConstraintTypes.MeasurementLimitation
        End Get
    End Property

#Region " Method "

    ''' <summary>
    ''' Returns true if the constraint is valid
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function IsConstrained() As Boolean

        ' Both measurements must be set. If either is missing, or the base returns False, the
        ' result is False.
        If MyBase.IsConstrained AndAlso Not LimitedMeasurement Is Nothing AndAlso Not LimitingMeasurement Is Nothing Then

            Dim measurement1 As Double = LimitedMeasurement.GetValue
            ' A NaN from either measurement makes every comparison below false, so the result
            ' is False.
            Dim measurement2 As Double = LimitingMeasurement.GetValue

            'Conditions to violate a constraint
            'Use a 0.001 tolerance in the compare
            Select Case LimitationOption
                ' Each case returns True when its relation holds within 0.001. For example,
                ' LessThan with 9.9995 against 10 is False, because 9.9995 is not below 9.999,
                ' while LessThanOrEqual with 10.0005 against 10 is True.
                Case MeasurementLimitationOptions.Equals
                    If Math.Abs(measurement1 - measurement2) < 0.001 Then Return True
                Case MeasurementLimitationOptions.LessThan
                    If measurement1 < measurement2 - 0.001 Then Return True
                Case MeasurementLimitationOptions.LessThanOrEqual
                    If measurement1 < measurement2 + 0.001 Then Return True
                Case MeasurementLimitationOptions.GreaterThan
                    If measurement1 > measurement2 + 0.001 Then Return True
                Case MeasurementLimitationOptions.GreaterThanOrEqual
                    If measurement1 > measurement2 - 0.001 Then Return True
            End Select

        End If

        'No reason to modify
        Return False

    End Function

    ''' <summary>
    ''' Measurement Limitation Constraintd locks values that cannot be modified by this object
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function EnforceConstraint() As Boolean
        ' This always returns False: the constraint never changes either measurement.
        Return False
    End Function

#End Region

#End Region

#Region " Properties "

    Private oLimitedMeasurement As ITemplateMeasurement = Nothing

    ''' <summary>
    ''' Represents the measurement being constrained
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LimitedMeasurement() As ITemplateMeasurement Implements IMeasurementLimitationConstraint.LimitedMeasurement
        Get
            Return oLimitedMeasurement
        End Get
        Set(ByVal value As ITemplateMeasurement)
            ' Measurements are compared by reference, so assigning an equal but different
            ' object still raises PropertyChanged.
            If Not oLimitedMeasurement Is value Then
                oLimitedMeasurement = value
                OnPropertyChanged("LimitedMeasurement")
            End If
        End Set
    End Property

    Private oLimitingMeasurement As ITemplateMeasurement = Nothing

    ''' <summary>
    ''' Represents the limiting measurement
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LimitingMeasurement() As ITemplateMeasurement Implements IMeasurementLimitationConstraint.LimitingMeasurement
        Get
            Return oLimitingMeasurement
        End Get
        Set(ByVal value As ITemplateMeasurement)
            If Not oLimitingMeasurement Is value Then
                oLimitingMeasurement = value
                OnPropertyChanged("LimitingMeasurement")
            End If
        End Set
    End Property

    Private oLimitationOption As MeasurementLimitationOptions = MeasurementLimitationOptions.Equals

    ''' <summary>
    ''' Represents how the limited measurement is compared with the limiting measurement
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property LimitationOption() As MeasurementLimitationOptions Implements IMeasurementLimitationConstraint.LimitationOption
        Get
            Return oLimitationOption
        End Get
        Set(ByVal value As MeasurementLimitationOptions)
            If oLimitationOption <> value Then
                oLimitationOption = value
                OnPropertyChanged("LimitationOption")
            End If
        End Set
    End Property

#End Region

End Class

''' <summary>
''' Represents the concrete class of a measurement limitation constraint
''' </summary>
''' <remarks></remarks>
Public Class MeasurementLimitationConstraint
    Inherits AMeasurementLimitationConstraint

#Region " Public Interface "

    ''' <summary>
    '''Creates a new instance of the class
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()
    End Sub

#End Region

End Class
