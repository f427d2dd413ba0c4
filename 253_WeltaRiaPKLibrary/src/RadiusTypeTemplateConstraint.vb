Imports WeltaRia.Interface

''' <summary>
''' Represents a constraint that intends to limit a given window to the nearest sweep angle
''' </summary>
''' <remarks></remarks>
Public MustInherit Class ARadiusTypeTemplateConstraint
    Inherits ATemplateConstraint
    Implements IRadiusTypeTemplateConstraint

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
    ''' Returns RadiusType
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides ReadOnly Property TemplateConstraintType() As WeltaRia.PKLibrary.TemplateConstraintTypes
        Get
            Return TemplateConstraintTypes.RadiusType
        End Get
    End Property

#Region " Method "

    ''' <summary>
    ''' Returns true if the constraint is valid
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function IsConstrained() As Boolean
        ' This never reports a need to update, so the constraint acts only when
        ' EnforceConstraint is called directly.
        Return False
    End Function

    ''' <summary>
    ''' Attempts to enforce the constraint
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Overrides Function EnforceConstraint() As Boolean

        'Go through each radius listed and adjust its angles to match
        Dim StartAngle, EndAngle, SweepAngle As Double
        Dim mRadiusVector As VectorComponent
        Dim mRadiusLine As LineComponent
        Dim mEndVector As VectorComponent
        Dim mRadius As RadiusComponent
        Dim mArcStartVector As VectorComponent
        ' Each radius component is rewritten in place. An empty list changes nothing and still
        ' returns True.
        For Each mRadius In Me.Components

            'Get the components StartAnge, EndAngle and check for invalid values
            mArcStartVector = New VectorComponent
            mArcStartVector.GenerateFromMagnitudeAndDirection(mRadius.Radius, mRadius.StartAngle)
            ' A direction within 0.0001 of a full turn is snapped to 0.
            If Math.Abs(mArcStartVector.AbsoluteDirection - TWOPI) < 0.0001 Then mArcStartVector.Direction = 0

            mEndVector = New VectorComponent
            mEndVector.GenerateFromMagnitudeAndDirection(mRadius.Radius, mRadius.EndAngle)
            If Math.Abs(mEndVector.AbsoluteDirection - TWOPI) < 0.0001 Then mEndVector.Direction = 0

            'Get the angle of the StartPoint
            StartAngle = (mArcStartVector.AbsoluteDirection - mArcStartVector.Direction) / TWOPI

            'Get the angle of the EndPoint
            EndAngle = (mEndVector.AbsoluteDirection - mEndVector.Direction) / TWOPI

            'Create a new line between the start and end of the componment
            mRadiusLine = New LineComponent(mRadius.StartPoint, mRadius.EndPoint, False)

            'Redtermine the centerpoint based on the target sweep angle
            Dim mStartRadiusVector As New VectorComponent
            ' The chord was taken from the current end points before any property is
            ' overwritten, so only the center, radius and angles change. Both vectors start at
            ' the chord midpoint and point half a turn apart.
            mStartRadiusVector.GenerateFromStartPointEndPoint(mRadiusLine.MidPoint, mRadiusLine.StartPoint)
            Dim mEndRadiusVector As New VectorComponent
            mEndRadiusVector.GenerateFromStartPointEndPoint(mRadiusLine.MidPoint, mRadiusLine.EndPoint)

            'Rotate the EndVector to the correct direction (set as clockwise)
            If (mRadius.SweepAngle > 0) Xor (Me.RadiusTypeConstraintOption = RadiusTypeConstraintOptions.InvertedHalfCircle OrElse Me.RadiusTypeConstraintOption = RadiusTypeConstraintOptions.InvertedQuarterCircle) Then
                ' The sign of the existing sweep is kept (reversed for the inverted options), and
                ' only its size is replaced by the target.
                mEndRadiusVector.Direction = mStartRadiusVector.Direction + Me.GetTargetSweepAngle()
            Else
                mEndRadiusVector.Direction = mStartRadiusVector.Direction - Me.GetTargetSweepAngle()
            End If

            'Determine the radius
            SweepAngle = Math.Abs(mEndRadiusVector.Direction - mStartRadiusVector.Direction)
            ' The radius is half the chord divided by the sine of half the sweep. For example,
            ' a chord of 40 with a half circle gives 20 / sin(π/2) = 20, and with a quarter
            ' circle gives 20 / sin(π/4) ≈ 28.28.
            mRadiusVector = New VectorComponent
            'Take half the length of the chord, and divide by the sin of the half sweep angle to get the radius
            mRadiusVector.GenerateFromMagnitudeAndDirection(mRadiusLine.Length / 2 / Math.Sin(SweepAngle / 2), mStartRadiusVector.Direction + Math.PI + Math.Sign(mEndRadiusVector.Direction - mStartRadiusVector.Direction) * (Math.PI / 2 - SweepAngle / 2))

            'Set the radius values
            mRadius.CenterPoint = mRadiusVector.GetDestinationPoint(mRadiusLine.StartPoint)
            mRadius.Radius = mRadiusVector.Magnitude
            mRadius.StartAngle = mRadiusVector.Direction - Math.PI
            mRadius.EndAngle = mRadiusVector.Direction - Math.PI + (mEndRadiusVector.Direction - mStartRadiusVector.Direction)

        Next

        'Return true since all our radiuses have been adjusted
        Return True

    End Function

#End Region

#End Region

#Region " Properties "

    Private oComponents As New List(Of RadiusComponent)

    ''' <summary>
    ''' Represents the components to place in the group
    ''' </summary>
    ''' <remarks></remarks>
    Public ReadOnly Property Components() As System.Collections.Generic.List(Of RadiusComponent) Implements IRadiusTypeTemplateConstraint.Components
        Get
            Return oComponents
        End Get
    End Property

    ''' <summary>
    ''' Without an explicit option, the target is a half circle.
    ''' </summary>
    Private oRadiusTypeConstraintOption As RadiusTypeConstraintOptions = RadiusTypeConstraintOptions.HalfCircle

    ''' <summary>
    ''' Represents the sweep angle of the radius
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property RadiusTypeConstraintOption() As RadiusTypeConstraintOptions Implements IRadiusTypeTemplateConstraint.RadiusTypeConstraintOption
        Get
            Return oRadiusTypeConstraintOption
        End Get
        Set(ByVal value As RadiusTypeConstraintOptions)
            If oRadiusTypeConstraintOption <> value Then
                oRadiusTypeConstraintOption = value
                OnPropertyChanged("RadiusTypeConstraintOption")
            End If
        End Set
    End Property

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' Returns the sweep angle based on the constraint option
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetTargetSweepAngle() As Double
        Select Case Me.RadiusTypeConstraintOption
            Case RadiusTypeConstraintOptions.HalfCircle, RadiusTypeConstraintOptions.InvertedHalfCircle
                Return Math.PI
            Case RadiusTypeConstraintOptions.QuarterCircle, RadiusTypeConstraintOptions.InvertedQuarterCircle
                Return Math.PI / 2
            Case Else
                ' For any other option the target sweep is 0, so the radius step divides by
                ' sin(0) = 0.
                Return 0
        End Select
    End Function

#End Region

End Class

''' <summary>
''' Represents the concrete class of a radius type template constraint
''' </summary>
''' <remarks></remarks>
Public Class RadiusTypeTemplateConstraint
    Inherits ARadiusTypeTemplateConstraint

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
