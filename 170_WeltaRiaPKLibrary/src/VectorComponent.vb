Public Class VectorComponent


#Region "Module Level Variables"


    Private dXComponent As Double = 0.0R


    Private dYComponent As Double = 0.0R
    Private m_MagnitudeSet As Boolean = False
    Private m_DirectionSet As Boolean = False
    Private m_dMagnitude As Double = 0.0R
    Private m_dDirection As Double = 0.0R

#End Region

#Region "Constructors"

    Public Sub New()
    End Sub

    Public Sub New(ByVal NewXComp As Double, ByVal NewYComp As Double)
        Me.New()

        Me.XComponent = NewXComp
        Me.YComponent = NewYComp
        m_MagnitudeSet = False
        m_DirectionSet = False

    End Sub


#End Region

#Region "Properties"


    ''' <summary>
    ''' The X Component of the Vector
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property XComponent() As Double
        Get
            Return dXComponent
        End Get
        Set(ByVal Value As Double)

            dXComponent = SharedLibrary.MathHelpers.FixAproximationError(Value)
            m_MagnitudeSet = False
            m_DirectionSet = False

        End Set
    End Property


    ''' <summary>
    ''' The Y Component of the Vector
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property YComponent() As Double

        Get
            Return dYComponent
        End Get
        Set(ByVal Value As Double)

            dYComponent = SharedLibrary.MathHelpers.FixAproximationError(Value)
            m_MagnitudeSet = False
            m_DirectionSet = False
        End Set

    End Property

    ''' <summary>
    ''' The Magnitude of the Vector
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Magnitude() As Double
        Get
            If m_MagnitudeSet = False Then
                m_dMagnitude = Math.Sqrt(Math.Pow(dXComponent, 2) + Math.Pow(dYComponent, 2))
                m_MagnitudeSet = True
            End If

            Return m_dMagnitude
        End Get
        Set(ByVal Value As Double)

            If Value <> Magnitude Then
                GenerateFromMagnitudeAndDirection(SharedLibrary.MathHelpers.FixAproximationError(Value), Direction)
            End If

        End Set
    End Property

    ''' <summary>
    ''' The Direction of the Vector in Radians
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property Direction() As Double
        Get

            If m_DirectionSet = False Then
                m_dDirection = SharedLibrary.MathHelpers.GetVectorArcTan(New PointD(XComponent, YComponent))
                m_DirectionSet = True
            End If

            Return m_dDirection

        End Get
        Set(ByVal Value As Double)

            If Value <> Direction Then
                Me.GenerateFromMagnitudeAndDirection(Magnitude, SharedLibrary.MathHelpers.FixAproximationError(Value))
            End If

        End Set
    End Property


    ''' <summary>
    ''' Returns the Direction Absolutely (between 0 and 2 * PI radians)
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property AbsoluteDirection() As Double
        Get
            Dim dirValue As Double = Direction

            If dirValue < 0.0R Then
                While dirValue < 0.0R
                    dirValue += Math.PI * 2.0R
                End While
            ElseIf dirValue >= Math.PI * 2.0R Then
                While dirValue >= Math.PI * 2.0R
                    dirValue -= Math.PI * 2.0R
                End While
            End If

            Return dirValue
        End Get
    End Property

#End Region

#Region "Subroutines, Functions"

    ''' <summary>
    ''' Sets the Vector using a Magnitude and Direction Combo
    ''' </summary>
    ''' <param name="SourceMagnitude">Magnitude of the Vector</param>
    ''' <param name="SourceDirection">Direction in Radians</param>
    ''' <remarks></remarks>
    Public Sub GenerateFromMagnitudeAndDirection(ByVal SourceMagnitude As Double, ByVal SourceDirection As Double)
        XComponent = SourceMagnitude * Math.Cos(SourceDirection)
        YComponent = SourceMagnitude * Math.Sin(SourceDirection)
        m_MagnitudeSet = True
        m_DirectionSet = True
        m_dMagnitude = SourceMagnitude
        m_dDirection = SourceDirection
    End Sub

    ''' <summary>
    ''' Sets the Vector using a Start and EndPoint
    ''' </summary>
    ''' <param name="StartPoint">The Start Point of the Vector</param>
    ''' <param name="EndPoint">The End Point of the Vector</param>
    ''' <remarks></remarks>
    Public Sub GenerateFromStartPointEndPoint(ByVal StartPoint As PointD, ByVal EndPoint As PointD)
        XComponent = EndPoint.X - StartPoint.X
        YComponent = EndPoint.Y - StartPoint.Y
    End Sub

    ''' <summary>
    ''' Returns the End Point if applyed to the specified Source Point
    ''' </summary>
    ''' <param name="SourcePoint">The Start Point to Move the Vector From</param>
    ''' <returns>End Point using the Source Point using the Components</returns>
    ''' <remarks></remarks>
    Public Function GetDestinationPoint(ByVal SourcePoint As PointD) As PointD
        Return New PointD(SourcePoint.X + Me.XComponent, SourcePoint.Y + Me.YComponent)
    End Function

#End Region

End Class
