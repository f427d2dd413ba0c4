Imports WeltaRia.Interface
Imports System.Drawing

#Region " Component Measurements "

''' <summary>
''' Enumerates the possible child components of a Component Measurement Template Measurement
''' </summary>
''' <remarks></remarks>
Public Structure ComponentMeasurementComponent

    ''' <summary>
    ''' Represents the component to be measured
    ''' </summary>
    ''' <remarks></remarks>
    Public Component As IComponent

    ''' <summary>
    ''' Represents the anchor to measure to
    ''' </summary>
    ''' <remarks></remarks>
    Public Anchor As ComponentMeasurementAnchors

    Public Sub New(ByVal NewComponent As IComponent, ByVal NewAnchor As ComponentMeasurementAnchors)
        Me.Component = NewComponent
        Me.Anchor = NewAnchor
    End Sub
End Structure

''' <summary>
''' Represents a measurement of a particular component
''' </summary>
''' <remarks></remarks>
Public MustInherit Class AComponentMeasurementTemplateMeasurement
    Inherits ATemplateMeasurement
    Implements IComponentMeasurementTemplateMeasurement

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
    ''' Returns component measurement type
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public NotOverridable Overloads Overrides ReadOnly Property TemplateMeasurementType() As WeltaRia.PKLibrary.TemplateMeasurementTypes
        Get
            Return TemplateMeasurementTypes.ComponentMeasurement
        End Get
    End Property

#Region " Methods "

    ''' <summary>
    ''' Returns the one value shared by every component that yields a value, within 0.001.
    ''' Returns NaN if the components disagree or none yields a value.
    ''' </summary>
    Public Overloads Overrides Function GetValue() As Double
        'Assume the measurement is valid until a difference is found
        Dim valid As Boolean = True

        'Look for any aspect of the shape that meets all of the criteria
        'We will scan for ALL criteria to ensure that the measurement is valid
        Dim measurement As Double = Double.NaN
        ' An empty Components list leaves the measurement as NaN, so NaN is returned.
        For Each mComponent As ComponentMeasurementComponent In Me.Components

            Dim thisMeasurement As Double = Double.NaN

            'Check the Type
            Select Case Me.ComponentMeasurementType

                Case ComponentMeasurementTypes.Length
                    thisMeasurement = mComponent.Component.Length

                Case ComponentMeasurementTypes.Radius, ComponentMeasurementTypes.DynamicRadius
                    ' Only radius components have a radius. Other types stay NaN and are
                    ' ignored in the comparison below.
                    If mComponent.Component.ComponentType = PKLibrary.ComponentTypes.Radius Then
                        'Get the measurement TO the point
                        thisMeasurement = CType(mComponent.Component, RadiusComponent).Radius
                    End If

                Case ComponentMeasurementTypes.VerticalDistance

                    Select Case mComponent.Component.ComponentType
                        Case PKLibrary.ComponentTypes.Line
                            'Get the measurement TO the side of the component
                            thisMeasurement = Math.Abs(mComponent.Component.StartPoint.Y - mComponent.Component.EndPoint.Y)

                        Case PKLibrary.ComponentTypes.Radius
                            'Get the measurement TO the side of the component's radius box
                            Dim rect As RectangleF = CType(mComponent.Component, RadiusComponent).GetRadiusBox
                            ' The difference is taken as an absolute value, so the orientation
                            ' of the box does not change the sign.
                            thisMeasurement = Math.Abs(rect.Top - rect.Bottom)

                    End Select

                Case ComponentMeasurementTypes.HorizontalDistance

                    Select Case mComponent.Component.ComponentType
                        Case PKLibrary.ComponentTypes.Line
                            'Get the measurement TO the side of the component
                            thisMeasurement = Math.Abs(mComponent.Component.StartPoint.X - mComponent.Component.EndPoint.X)

                        Case PKLibrary.ComponentTypes.Radius
                            'Get the measurement TO the side of the component's radius box
                            Dim rect As RectangleF = CType(mComponent.Component, RadiusComponent).GetRadiusBox
                            thisMeasurement = Math.Abs(rect.Right - rect.Left)

                    End Select

                Case ComponentMeasurementTypes.StartAngle
                    If mComponent.Component.ComponentType = PKLibrary.ComponentTypes.Radius Then
                        thisMeasurement = CType(mComponent.Component, RadiusComponent).StartAngle
                    End If

                Case ComponentMeasurementTypes.EndAngle
                    If mComponent.Component.ComponentType = PKLibrary.ComponentTypes.Radius Then
                        thisMeasurement = CType(mComponent.Component, RadiusComponent).EndAngle
                    End If

                Case ComponentMeasurementTypes.Rise
                    If mComponent.Component.ComponentType = PKLibrary.ComponentTypes.Line Then
                        ' Rise is scaled to a run of 12. For example, a vector with X 24 and Y
                        ' 6 gives 6 * 12 / 24 = 3, that is 3 in 12.
                        thisMeasurement = CType(mComponent.Component, LineComponent).GetVector.YComponent * (12 / CType(mComponent.Component, LineComponent).GetVector.XComponent)
                    End If

                Case ComponentMeasurementTypes.Run
                    If mComponent.Component.ComponentType = PKLibrary.ComponentTypes.Line Then
                        ' Run is fixed at 12 for any line, to match the scaling used for Rise.
                        thisMeasurement = 12
                    End If
            End Select

            'Verify that we have possibly got a valid measurement (the most common length is used).
            'If a value IS found, make sure than it is valid with all other measurements scanned so far
            If (Double.IsNaN(measurement) And Not Double.IsNaN(thisMeasurement)) Then
                ' The first value found becomes the reference that later components are
                ' checked against.
                measurement = thisMeasurement
            ElseIf Math.Abs(measurement - thisMeasurement) > 0.001 Then
                ' If either side is NaN the difference is NaN, which never exceeds the
                ' tolerance. Components that yield no value therefore never invalidate the
                ' result.
                valid = False
                Exit For
            End If
        Next

        'Do we have a valid measurement at the end of the scan?
        If valid Then
            Return measurement
        Else
            ' The base returns NaN.
            Return MyBase.GetValue
        End If

    End Function

#End Region

#End Region

#Region " Properties "

    Private oComponents As New List(Of ComponentMeasurementComponent)

    ''' <summary>
    ''' Represents the components to place in the group
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property Components() As System.Collections.Generic.List(Of ComponentMeasurementComponent) Implements IComponentMeasurementTemplateMeasurement.Components
        Get
            Return oComponents
        End Get
    End Property

    Private oComponentMeasurementType As ComponentMeasurementTypes = ComponentMeasurementTypes.Length

    ''' <summary>
    ''' Represents the type of measurement
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ComponentMeasurementType() As ComponentMeasurementTypes Implements IComponentMeasurementTemplateMeasurement.ComponentMeasurementType
        Get
            Return oComponentMeasurementType
        End Get
        Set(ByVal value As ComponentMeasurementTypes)
            If Not oComponentMeasurementType = value Then
                oComponentMeasurementType = value
                OnPropertyChanged("ComponentMeasurementType")
            End If
        End Set
    End Property

#End Region

End Class

''' <summary>
''' Represents the concrete class of a component measurement template measurement
''' </summary>
''' <remarks></remarks>
Public Class ComponentMeasurementTemplateMeasurement
    Inherits AComponentMeasurementTemplateMeasurement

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

#End Region
