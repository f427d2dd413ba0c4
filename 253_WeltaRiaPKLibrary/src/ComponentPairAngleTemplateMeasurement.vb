Imports WeltaRia.Interface

#Region " Component Angle Pair Measurements "

''' <summary>
''' Enumerates the possible child components of a Component Pair Angle Template Measurement
''' </summary>
''' <remarks></remarks>
Public Structure ComponentAnglePair

    ''' <summary>
    ''' Represents the primary component of the angle
    ''' </summary>
    ''' <remarks></remarks>
    Public PrimaryComponent As IComponent

    ''' <summary>
    ''' Represents the secondary component of the arc
    ''' </summary>
    ''' <remarks></remarks>
    Public SecondaryComponent As IComponent

    ''' <summary>
    ''' Represents the anchor to measure to
    ''' </summary>
    ''' <remarks></remarks>
    Public Anchor As ComponentAnglePairAnchors

    Public Sub New(ByVal NewPrimaryComponent As IComponent, ByVal NewSecondaryComponent As IComponent, ByVal NewAnchor As ComponentAnglePairAnchors)
        Me.PrimaryComponent = NewPrimaryComponent
        Me.SecondaryComponent = NewSecondaryComponent
        Me.Anchor = NewAnchor
    End Sub
End Structure

''' <summary>
''' Represents a measurement of the angle between pairs of components
''' </summary>
''' <remarks></remarks>
Public MustInherit Class AComponentPairAngleTemplateMeasurement
    Inherits ATemplateMeasurement
    Implements IComponentPairAngleTemplateMeasurement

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
    Public NotOverridable Overloads Overrides ReadOnly Property TemplateMeasurementType() As TemplateMeasurementTypes
        Get
            Return TemplateMeasurementTypes.ComponentPairAngle
        End Get
    End Property

#Region " Methods "

    ''' <summary>
    ''' Overriddent to add in measurement of angles
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overloads Overrides Function GetValue() As Double
        'Assume the measurement is valid until a difference is found
        Dim valid As Boolean = True

        'Look for any aspect of the shape that meets all of the criteria
        'We will scan for ALL criteria to ensure that the measurement is valid
        Dim measurement As Double = Double.NaN
        ' Every pair must give the same angle within 0.001. Pairs that yield no angle are
        ' ignored, and an empty list returns NaN.
        For Each mComponent As ComponentAnglePair In Me.ComponentPairs

            Dim thisMeasurement As Double = Double.NaN

            'We will take the angle between two lines along the line direction
            Dim vector1 As VectorComponent = Nothing
            ' A component that is neither a line nor a radius leaves its vector Nothing, so
            ' that pair yields NaN and is skipped.
            Dim vector2 As VectorComponent = Nothing

            'Get the primary vector
            Select Case mComponent.PrimaryComponent.ComponentType
                Case ComponentTypes.Line
                    ' The vector is turned half a turn in place, so it points back along the
                    ' primary line from its end. The angle is then measured at the joint with
                    ' the secondary component.
                    vector1 = DirectCast(mComponent.PrimaryComponent, LineComponent).GetVector
                    'Flip the occuring direction for an internal angle measurement
                    If vector1.Direction > Math.PI Then
                        ' For directions between 0 and 2π, the result stays in that range. For
                        ' example, 3π/2 becomes π/2 and 0 becomes π.
                        vector1.Direction -= Math.PI
                    Else
                        vector1.Direction += Math.PI
                    End If
                Case ComponentTypes.Radius
                    'Use the end-side of the radius to the EndPoint of the arc
                    vector1 = New VectorComponent
                    vector1.GenerateFromStartPointEndPoint(CType(mComponent.PrimaryComponent, RadiusComponent).CenterPoint, mComponent.PrimaryComponent.EndPoint)
                    ' The radial direction from the center to the arc's end is rotated a
                    ' quarter turn, giving the arc's direction at that end.
                    vector1.Direction -= Math.PI / 2
            End Select


            'Get the secondary vector
            Select Case mComponent.SecondaryComponent.ComponentType
                Case ComponentTypes.Line
                    vector2 = DirectCast(mComponent.SecondaryComponent, LineComponent).GetVector
                Case ComponentTypes.Radius
                    'Use the start-side of the radius to the StartPoint of the arc
                    vector2 = New VectorComponent
                    vector2.GenerateFromStartPointEndPoint(CType(mComponent.SecondaryComponent, RadiusComponent).CenterPoint, mComponent.SecondaryComponent.StartPoint)
                    ' The radial direction to the arc's start is rotated by the same quarter
                    ' turn.
                    vector2.Direction -= Math.PI / 2
            End Select

            'Get the angle between the two vectors
            If Not vector1 Is Nothing AndAlso Not vector2 Is Nothing Then
                ' This is the angle from vector1 to vector2 in the positive direction, in the
                ' range (0, 2π]. For example, vector1 at π/2 and vector2 at 0 give 0 + 2π -
                ' π/2 = 3π/2. Equal directions give 2π, not 0.
                If vector2.Direction > vector1.Direction Then
                    thisMeasurement = vector2.Direction - vector1.Direction
                Else
                    thisMeasurement = vector2.Direction + TWOPI - vector1.Direction
                End If
            End If

            'Verify that we have possibly got a valid measurement (the most common length is used).
            'If a value IS found, make sure than it is valid with all other measurements scanned so far
            If (Double.IsNaN(measurement) And Not Double.IsNaN(thisMeasurement)) Then
                measurement = thisMeasurement
            ElseIf Math.Abs(measurement - thisMeasurement) > 0.001 Then
                ' The same tolerance rule applies as for component measurements: a NaN pair
                ' never invalidates the result.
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

    Private oComponentPairs As New List(Of ComponentAnglePair)

    ''' <summary>
    ''' Represents the component pairs to measure
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property ComponentPairs() As System.Collections.Generic.List(Of ComponentAnglePair) Implements IComponentPairAngleTemplateMeasurement.ComponentPairs
        Get
            Return oComponentPairs
        End Get
    End Property

#End Region

End Class

''' <summary>
''' Represents the concrete class of a component pair angle template measurement
''' </summary>
''' <remarks></remarks>
Public Class ComponentPairAngleTemplateMeasurement
    Inherits AComponentPairAngleTemplateMeasurement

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
