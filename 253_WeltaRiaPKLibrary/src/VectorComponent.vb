Imports System.Math
Imports System.Drawing
Imports WeltaRia.SharedLibrary
Imports WeltaRia.PKLibrary.PkGeometry

''' <summary>
''' Represents a directional component of a vector.
''' </summary>
Public Class VectorComponent

    ''' <summary>
    ''' Instantiates an empty, default vector.
    ''' </summary>
    Public Sub New()
        m_RecalculateMagnitude = True
        m_RecalculateDirection = True
    End Sub

    ''' <summary>
    ''' Creates a new vector object with the specified X and Y components
    ''' </summary>
    Public Sub New(ByVal NewXComp As Double, ByVal NewYComp As Double)
        ' This sets both recalculation flags before the components are assigned.
        Me.New()
        XComponent = NewXComp
        YComponent = NewYComp
    End Sub

    Private dXComponent As Double = 0
    ''' <summary>
    ''' Gets or sets the X - component of the vector
    ''' </summary>
    Public Property XComponent() As Double
        Get
            Return Me.dXComponent
        End Get
        Set(ByVal value As Double)
            ' Every assignment passes through FixAproximationError and marks both derived
            ' values stale. Writing the field directly would leave the cached magnitude and
            ' direction out of date.
            Me.dXComponent = FixAproximationError(value)
            Me.m_RecalculateMagnitude = True
            Me.m_RecalculateDirection = True
        End Set
    End Property

    Private dYComponent As Double = 0
    ''' <summary>
    ''' Gets or sets the Y - component of the vector
    ''' </summary>
    Public Property YComponent() As Double
        Get
            Return Me.dYComponent
        End Get
        Set(ByVal value As Double)
            Me.dYComponent = FixAproximationError(value)
            Me.m_RecalculateMagnitude = True
            Me.m_RecalculateDirection = True
        End Set
    End Property


    Private m_RecalculateMagnitude As Boolean = True
    Private m_RecalculateDirection As Boolean = True

    Private m_dMagnitude As Double = 0
    ''' <summary>
    ''' Gets or sets the length of the vector.
    ''' </summary>
    Public Property Magnitude() As Double
        Get
            If Me.m_RecalculateMagnitude Then
                Me.m_dMagnitude = SolvePythagorian(Me.dXComponent, Me.dYComponent, Double.Epsilon)
                Me.m_RecalculateMagnitude = False
            End If
            Return Me.m_dMagnitude
        End Get
        Set(ByVal Value As Double)
            ' While a recalculation is pending the cached value is stale, so the comparison is
            ' skipped and the vector is always rebuilt.
            If (Me.m_RecalculateMagnitude OrElse Value <> Me.m_dMagnitude) Then
                ' Reading Direction first refreshes its cache, so the angle is kept while the
                ' length changes.
                Me.GenerateFromMagnitudeAndDirection(FixAproximationError(Value), Me.Direction)
            End If
        End Set
    End Property

    Private m_dDirection As Double = 0
    ''' <summary>
    ''' Gets or sets the direction of the vector (in radians from x-axis)
    ''' </summary>
    Public Property Direction() As Double
        Get
            If (Me.m_RecalculateDirection) Then
                Me.m_dDirection = MathHelpers.GetVectorArcTan(New PointD(Me.XComponent, Me.YComponent))
                Me.m_RecalculateDirection = False
            End If
            Return Me.m_dDirection
        End Get
        Set(ByVal Value As Double)
            If (Me.m_RecalculateDirection OrElse Value <> Me.m_dDirection) Then
                ' Reading Magnitude first refreshes its cache from the current components, so
                ' the length is kept while the angle changes.
                Me.GenerateFromMagnitudeAndDirection(Me.Magnitude, FixAproximationError(Value))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets the absolute direction of the vector component (radians from x-axis).
    ''' </summary>
    Public ReadOnly Property AbsoluteDirection() As Double
        Get
            Return GetAbsoluteDirection(Direction)
        End Get
    End Property

    Public Shared Function GetAbsoluteDirection(ByVal direction As Double) As Double
        ' Double.MinValue and Double.MaxValue are rejected along with NaN and infinity, so
        ' GetAbsoluteDirection returns 0 for them instead of passing them to
        ' Angle.GetAbsolute.
        If IsInvalidDirection(direction) Then Return 0
        Return PkGeometry.Angle.GetAbsolute(direction)
    End Function

    Public Shared Function IsInvalidDirection(ByVal direction As Double) As Boolean
        Return direction.IsNaNOrInfinity _
            OrElse direction.Equals(Double.MinValue) _
            OrElse direction.Equals(Double.MaxValue)
    End Function

    ''' <summary>
    ''' Generates X and Y components from a magnitude a vector with the given direction.
    ''' </summary>
    ''' <param name="SourceDirection">Direction of magnitude expressed as radians from X-axis</param>
    Public Sub GenerateFromMagnitudeAndDirection(ByVal SourceMagnitude As Double, ByVal SourceDirection As Double)
        ' The X and Y setters flag both caches for recalculation, so the flags must be cleared
        ' after them. Reordering would discard the cache and recompute it from the rounded
        ' components.
        Me.XComponent = SourceMagnitude * Cos(SourceDirection)
        Me.YComponent = SourceMagnitude * Sin(SourceDirection)
        Me.m_RecalculateMagnitude = False
        Me.m_RecalculateDirection = False
        ' The cache keeps the magnitude and direction as given, not recomputed from the
        ' components. A negative magnitude stays negative here, though recomputing it would
        ' give a positive length.
        Me.m_dMagnitude = SourceMagnitude
        Me.m_dDirection = SourceDirection
    End Sub

    ''' <summary>
    ''' Generates a vector with the components and direction of the vector between the two points
    ''' </summary>
    Public Sub GenerateFromStartPointEndPoint(ByVal StartPoint As PointD, ByVal EndPoint As PointD)
        Me.XComponent = EndPoint.X - StartPoint.X
        Me.YComponent = EndPoint.Y - StartPoint.Y
        Me.m_RecalculateDirection = True
        Me.m_RecalculateMagnitude = True
    End Sub

    ''' <summary>
    ''' Returns a new point which represents a point the end of this vector placed at the given starting point.
    ''' </summary>
    ''' <param name="SourcePoint">Starting point of vector.</param>
    Public Function GetDestinationPoint(ByVal SourcePoint As PointD) As PointD
        ' The result is a new point. This vector and its caches are not changed.
        Return New PointD(SourcePoint.X + Me.XComponent, SourcePoint.Y + Me.YComponent)
    End Function

    ''' <summary>
    ''' Gets the direction (radians from x-axis) of the vector between the two points.
    ''' </summary>
    Public Shared Function GetDirection(ByVal startPoint As PointD, ByVal endPoint As PointD) As Double
        Return MathHelpers.GetVectorArcTan(New PointD(endPoint.X - startPoint.X, endPoint.Y - startPoint.Y))
    End Function

    Public Shared Function GetAbsoluteDirection(ByVal startPoint As PointD, ByVal endPoint As PointD) _
    As Double
        Dim dir As Double = MathHelpers.GetVectorArcTan(New PointD(endPoint.X - startPoint.X, endPoint.Y - startPoint.Y))
        ' Only NaN maps to 0. Any other result from GetVectorArcTan is returned unchanged,
        ' with no call to Angle.GetAbsolute.
        If Double.IsNaN(dir) Then
            Return 0
        Else
            Return dir
        End If
    End Function

    Public Shared Function GetMagnitude(ByVal startPoint As PointD, ByVal endPoint As PointD) As Double
        Return startPoint.DistanceTo(endPoint)
    End Function
End Class
