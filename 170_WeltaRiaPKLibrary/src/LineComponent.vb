Imports DorroTo.RenderControl.Primes
Imports WeltaRia
Imports ZALDETIA.CommonLibrary

''' <summary>
''' A component for representing a line as a start point and an end point
''' </summary>
Public Class LineComponent
    Inherits ASerializableADP
    Implements WeltaRia.PKLibrary.IComponent
#Region "Module Level Variables"
    ''' <summary>
    ''' Default Line Width for To Primes generated
    ''' </summary>
    Public DefaultPrimeLineWidth As Double = 0.0R

    ''' <summary>
    ''' Default Color for To Primes generated
    ''' </summary>
    Public DefaultPrimeColor As System.Drawing.Color = Drawing.Color.White

    ''' <summary>
    ''' Default Line Style for To Primes generated
    ''' </summary>
    Public DefaultPrimeLineStyle As Short = 5

    ''' <summary>
    ''' The Component ID
    ''' </summary>
    ''' <remarks></remarks>
    Private sID As String = ""

    ''' <summary>
    ''' Start point of the LineComponent
    ''' </summary>
    ''' <remarks></remarks>
    Private oStartPoint As PointD

    ''' <summary>
    ''' End point of the LineComponent
    ''' </summary>
    ''' <remarks></remarks>
    Private oEndPoint As PointD

    ''' <summary>
    ''' The Location that this component was generated at
    ''' </summary>
    ''' <remarks></remarks>
    Private oComponentLocation As ComponentLocations

#End Region

#Region "Constructors"


    ''' <summary>
    ''' Orientations without a case map to NotSpecified. This is not the inverse of
    ''' GenerateCompSeg: LeftHead maps here to LeftHead, but GenerateCompSeg turns it back into
    ''' Head.
    ''' </summary>
    Public Shared Function GetComponentLocationFromCompSegOrientation(ByVal SourceOrientation As WeltaRia.Orientation) As PKLibrary.ComponentLocations
        Select Case SourceOrientation
            Case ParadigmPlus.Orientation.Head
                Return ComponentLocations.Head
            Case ParadigmPlus.Orientation.LeftSide
                Return ComponentLocations.LeftSide
            Case ParadigmPlus.Orientation.LeftHead
                Return ComponentLocations.LeftHead
            Case ParadigmPlus.Orientation.RightSide
                Return ComponentLocations.RightSide
            Case ParadigmPlus.Orientation.RightHead
                Return ComponentLocations.RightHead
            Case ParadigmPlus.Orientation.Sill
                Return ComponentLocations.Sill
            Case Else
                Return ComponentLocations.NotSpecified
        End Select
    End Function


    ''' <summary>
    ''' Constructs a new component
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Constructs a new Line Component
    ''' </summary>
    ''' <param name="NewStartPoint">The StartPoint for the Line</param>
    ''' <param name="NewEndPoint">The EndPoint for the Line</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal NewStartPoint As PointD, ByVal NewEndPoint As PointD)
        MyBase.New()
        Me.StartPoint = NewStartPoint
        Me.EndPoint = NewEndPoint
    End Sub

    ''' <summary>
    ''' Constructs a new Line Component
    ''' </summary>
    ''' <param name="NewStartPoint">The StartPoint for the Line</param>
    ''' <param name="NewEndPoint">The EndPoint for the Line</param>
    ''' <param name="NewComponentLocation">The Component Location</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal NewStartPoint As PointD, ByVal NewEndPoint As PointD, ByVal NewComponentLocation As ComponentLocations)
        MyBase.New()
        Me.StartPoint = NewStartPoint
        Me.EndPoint = NewEndPoint
        Me.ComponentLocation = NewComponentLocation
    End Sub

    ''' <summary>
    ''' Constructs a new Line Component
    ''' </summary>
    ''' <param name="NewStartPoint">The StartPoint for the Line</param>
    ''' <param name="Length">The Length of the Line</param>
    ''' <param name="Angle">The Angle in Radians</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal NewStartPoint As PointD, ByVal Length As Double, ByVal Angle As Double)
        MyBase.New()
        Dim newVectorComponent As New VectorComponent
        Dim newEndPoint As PointD

        ' Angle is in radians measured from the start point. Start (1, 1), length 2 and angle
        ' 0 give an end point of (3, 1).
        newVectorComponent.GenerateFromMagnitudeAndDirection(Length, Angle)
        StartPoint = NewStartPoint
        newEndPoint = newVectorComponent.GetDestinationPoint(NewStartPoint)
        EndPoint = newEndPoint

    End Sub

    ''' <summary>
    ''' Constructs a new Component with a WeltaRia.LineSegment
    ''' </summary>
    ''' <param name="SourceLineSeg">The Source Line Segment to base this one on</param>
    Public Sub New(ByVal SourceLineSeg As WeltaRia.LineSegment)
        MyBase.New()
        Me.StartPoint = New PointD(SourceLineSeg.StartX, SourceLineSeg.StartY)
        Me.EndPoint = New PointD(SourceLineSeg.EndX, SourceLineSeg.EndY)
    End Sub

    ''' <summary>
    ''' Constructs a new Component with a WeltaRia.CompSegment
    ''' </summary>
    ''' <param name="SourceCompSeg">The Source Comp Segment to base this one on</param>
    Public Sub New(ByVal SourceCompSeg As WeltaRia.CompSegment)
        MyBase.New()
        Me.StartPoint = New PointD(SourceCompSeg.StartPoint.X, SourceCompSeg.StartPoint.Y)
        Me.EndPoint = New PointD(SourceCompSeg.EndPoint.X, SourceCompSeg.EndPoint.Y)
        Me.ComponentLocation = GetComponentLocationFromCompSegOrientation(SourceCompSeg.Orientation)
    End Sub

    ''' <summary>
    ''' Constructs a new Component with a WeltaRia.RenderControl.Primes.DrawLine
    ''' </summary>
    ''' <param name="SourceDrawLine">The Source Draw Line to base this one on</param>
    Public Sub New(ByVal SourceDrawLine As DorroTo.RenderControl.Primes.DrawLine)
        MyBase.New()
        Me.StartPoint = New PointD(SourceDrawLine.X1, SourceDrawLine.Y1)
        Me.EndPoint = New PointD(SourceDrawLine.X2, SourceDrawLine.Y2)
    End Sub

    ''' <summary>
    ''' Constructs a new Component with a Linecomponent
    ''' </summary>
    ''' <param name="SourceItem">The Source line to base this one on</param>
    Public Sub New(ByVal SourceItem As LineComponent)
        ' The copy carries over ID, location and drawing defaults. Offset, reverse and
        ' transform results therefore keep the same ID as their source.
        MyBase.New()

        DefaultPrimeLineWidth = SourceItem.DefaultPrimeLineWidth
        DefaultPrimeColor = SourceItem.DefaultPrimeColor
        DefaultPrimeLineStyle = SourceItem.DefaultPrimeLineStyle
        oStartPoint = SourceItem.oStartPoint
        oEndPoint = SourceItem.oEndPoint
        oComponentLocation = SourceItem.ComponentLocation
        sID = SourceItem.sID

    End Sub


#End Region

#Region "Properties"
    ''' <summary>
    ''' The component ID
    ''' This value corresponds to the object or PK Key reference in an interface
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ID As String Implements IComponent.ID
        Get
            Return sID
        End Get
        Set(ByVal value As String)
            sID = value
        End Set
    End Property

    ''' <summary>
    ''' The Start Point of the Line
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property StartPoint() As PointD Implements IComponent.StartPoint
        Get
            Return oStartPoint
        End Get
        Set(ByVal value As PointD)
            oStartPoint = value
        End Set
    End Property

    ''' <summary>
    ''' The End Point of the Line
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property EndPoint() As PointD Implements IComponent.EndPoint
        Get
            Return oEndPoint
        End Get
        Set(ByVal value As PointD)
            oEndPoint = value
        End Set
    End Property

    ''' <summary>
    ''' The Type of the Component
    ''' </summary>
    ''' <value></value>
    ''' <returns>Always returns Line</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ComponentType() As ComponentTypes Implements IComponent.ComponentType
        Get
            Return ComponentTypes.Line
        End Get
    End Property

    ''' <summary>
    ''' The Location that this component was generated at
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property ComponentLocation() As ComponentLocations Implements IComponent.ComponentLocation
        Get
            Return oComponentLocation
        End Get
        Set(ByVal value As ComponentLocations)
            oComponentLocation = value
        End Set
    End Property

    ''' <summary>
    ''' The X Coordinate for the Start Point
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property StartX() As Double
        Get
            Return oStartPoint.X
        End Get
        Set(ByVal Value As Double)
            ' The coordinate setters pass values through FixAproximationError; assigning
            ' StartPoint or EndPoint directly does not.
            oStartPoint.X = SharedLibrary.MathHelpers.FixAproximationError(Value)
        End Set
    End Property

    ''' <summary>
    ''' The Y Coordinate for the Start Point
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property StartY() As Double
        Get
            Return oStartPoint.Y
        End Get
        Set(ByVal Value As Double)
            oStartPoint.Y = SharedLibrary.MathHelpers.FixAproximationError(Value)
        End Set
    End Property

    ''' <summary>
    ''' The X Coordinate for the End Point
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property EndX() As Double
        Get
            Return oEndPoint.X
        End Get
        Set(ByVal Value As Double)
            oEndPoint.X = SharedLibrary.MathHelpers.FixAproximationError(Value)
        End Set
    End Property

    ''' <summary>
    ''' The Y Coordinate for the End Point
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property EndY() As Double
        Get
            Return oEndPoint.Y
        End Get
        Set(ByVal Value As Double)
            oEndPoint.Y = SharedLibrary.MathHelpers.FixAproximationError(Value)
        End Set
    End Property

    ''' <summary>
    ''' The Length of the Line
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property Length() As Double Implements IComponent.Length
        Get
            ' Euclidean distance; (0,0)-(3,4) gives 5.
            Return Math.Sqrt(Math.Pow(oStartPoint.X - oEndPoint.X, 2) + Math.Pow(oStartPoint.Y - oEndPoint.Y, 2))
        End Get
    End Property

    ''' <summary>
    ''' The MidPoint of the Line
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property MidPoint() As PointD Implements IComponent.MidPoint
        Get
            Dim newVector As VectorComponent = Me.GetVector
            ' The half-length is applied through the Magnitude setter, which keeps the
            ' direction; (0,0)-(4,0) gives (2,0). For a zero-length line the new magnitude
            ' equals the old one, so StartPoint is returned.
            newVector.Magnitude = Me.Length / 2.0R
            Return newVector.GetDestinationPoint(StartPoint)
        End Get
    End Property

    ''' <summary>
    ''' Returns the Slope value for the Line in the form of y=mx+b
    ''' </summary>
    ''' <value></value>
    ''' <returns>Returns 0 when the line is horizontal or vertical</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property SlopeValue() As Double
        Get
            ' A change below 0.001 on either axis counts as horizontal or vertical and yields
            ' 0. (0,0)-(2,4) gives 2.
            If Math.Abs(EndY - StartY) < 0.001 Or Math.Abs(EndX - StartX) < 0.001 Then
                ' Calculates Vertical or Horizontal
                Return 0
            Else
                Return (Me.EndY - Me.StartY) / (Me.EndX - Me.StartX)
            End If
        End Get
    End Property

    ''' <summary>
    ''' Returns the X component for the Slope Line Calculation based on the formula of y=mx+b
    ''' </summary>
    ''' <value></value>
    ''' <returns>Returns the X component for the Slope Line Calculation based on the formula of y=mx+b</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property XIntercept() As Double
        Get
            If SlopeValue = 0 Then Return Me.StartPoint.X
            Return (-1 * YIntercept) / SlopeValue
        End Get
    End Property

    ''' <summary>
    ''' Returns the Y component for the Slope Line Calculation based on the formula of y=mx+b
    ''' </summary>
    ''' <value></value>
    ''' <returns>Returns the Y component for the Slope Line Calculation based on the formula of y=mx+b</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property YIntercept() As Double
        Get
            ' b = y - m * x from StartPoint; start (1, 3) with slope 2 gives 1. A vertical
            ' line has slope 0 here, so this returns StartY.
            Return Me.StartPoint.Y - (Me.SlopeValue * Me.StartPoint.X)
        End Get
    End Property

#End Region

#Region "Subroutines, Functions"

    ''' <summary>
    ''' Generates a WeltaRia.RenderControl.Primes.DrawLine from the calling class
    ''' using the DefaultPrimeLineWidth, DefaultPrimeColor, and DefaultPrimeLineStyle variables
    ''' </summary>
    ''' <returns>A generated WeltaRia.RenderControl.Primes.DrawLine</returns>
    ''' <remarks>The DefaultPrimeLineWidth, DefaultPrimeColor, and DefaultPrimeLineStyle variables are intentionally constant</remarks>
    Public Function GeneratePrime() As DorroTo.RenderControl.Primes.DrawLine
        ' Coordinates and width are narrowed to Single for the drawing prime.
        Return New DorroTo.RenderControl.Primes.DrawLine(CSng(oStartPoint.X), CSng(oStartPoint.Y), CSng(oEndPoint.X), CSng(oEndPoint.Y), CSng(DefaultPrimeLineWidth), DefaultPrimeColor, DefaultPrimeLineStyle)
    End Function

    Public Function GenerateCompSeg() As WeltaRia.CompSegment
        Dim newCompSeg As New WeltaRia.CompSegment

        ' Left and right sill or head locations collapse to plain Sill or Head. Any other
        ' location assigns Nothing, which for an enum is its zero value.
        Select Case Me.ComponentLocation
            Case PKLibrary.ComponentLocations.Head
                newCompSeg.Orientation = ParadigmPlus.Orientation.Head
            Case PKLibrary.ComponentLocations.LeftSide
                newCompSeg.Orientation = ParadigmPlus.Orientation.LeftSide
            Case PKLibrary.ComponentLocations.RightSide
                newCompSeg.Orientation = ParadigmPlus.Orientation.RightSide
            Case PKLibrary.ComponentLocations.Sill
                newCompSeg.Orientation = ParadigmPlus.Orientation.Sill
            Case PKLibrary.ComponentLocations.LeftSill
                newCompSeg.Orientation = ParadigmPlus.Orientation.Sill
            Case PKLibrary.ComponentLocations.RightSill
                newCompSeg.Orientation = ParadigmPlus.Orientation.Sill
            Case PKLibrary.ComponentLocations.LeftHead
                newCompSeg.Orientation = ParadigmPlus.Orientation.Head
            Case PKLibrary.ComponentLocations.RightHead
                newCompSeg.Orientation = ParadigmPlus.Orientation.Head
            Case Else
                newCompSeg.Orientation = Nothing
        End Select

        newCompSeg.Seg = New WeltaRia.LineSegment(GeneratePrime())
        ' Seg and LineSeg reference the same LineSegment object.
        newCompSeg.LineSeg = CType(newCompSeg.Seg, WeltaRia.LineSegment)
        newCompSeg.StartPoint = New WeltaRia.Point(CSng(Me.StartPoint.X), CSng(Me.StartPoint.Y))
        newCompSeg.EndPoint = New WeltaRia.Point(CSng(Me.EndPoint.X), CSng(Me.EndPoint.Y))

        Return newCompSeg
    End Function

    ''' <summary>
    ''' Offsets the line's coorinates by the specified offset values
    ''' </summary>
    ''' <param name="OffsetDetails">The Offset Details</param>
    ''' <returns>The New LineComponent with the offset applied</returns>
    ''' <remarks></remarks>
    Public Function OffsetComponent(ByVal OffsetDetails As OffsetSettings) As LineComponent
        Dim NewLineComponent As New LineComponent(Me)

        With NewLineComponent
            'Sets the StartPoints
            .StartPoint = New PointD(.StartPoint.X + OffsetDetails.LeftSideOffset - OffsetDetails.RightSideOffset, .StartPoint.Y + OffsetDetails.BottomOffset - OffsetDetails.TopOffset)
            ' Left offset adds to X and right subtracts; bottom adds to Y and top subtracts.
            ' Left 2 with right 0.5 shifts X by 1.5. The original line is unchanged.
            .EndPoint = New PointD(.EndPoint.X + OffsetDetails.LeftSideOffset - OffsetDetails.RightSideOffset, .EndPoint.Y + OffsetDetails.BottomOffset - OffsetDetails.TopOffset)
        End With

        Return NewLineComponent
    End Function

    ''' <summary>
    ''' Rotates the line the specified number of degress versus the specified PivotPoint
    ''' </summary>
    ''' <param name="PivotPoint">The Point in which to rotate the line</param>
    ''' <param name="Radians">The Radians to rotate the line</param>
    ''' <remarks></remarks>
    Public Sub Rotate(ByVal PivotPoint As PointD, ByVal Radians As Double) Implements IComponent.Rotate

        Dim convPivotPoint As System.Drawing.PointF = PivotPoint.GeneratePointF()
        'Creates a new RectPoints
        Dim LinePts() As System.Drawing.PointF = {Me.StartPoint.GeneratePointF(), Me.EndPoint.GeneratePointF()}

        ' PrimeHelper.Rotate takes degrees, so radians are converted; PI / 2 becomes 90. The
        ' points also pass through Single, which limits their precision.
        DorroTo.RenderControl.Primes.PrimeHelper.Rotate(LinePts(0), CSng(Radians * (180 / Math.PI)), convPivotPoint)
        DorroTo.RenderControl.Primes.PrimeHelper.Rotate(LinePts(1), CSng(Radians * (180 / Math.PI)), convPivotPoint)

        'Converts all the new points back into LineComponent Point format
        Me.StartPoint = New PointD(LinePts(0))
        Me.EndPoint = New PointD(LinePts(1))

    End Sub

    ''' <summary>
    ''' Moves the Line from one specified point to another specified point
    ''' </summary>
    ''' <param name="ReferencePoint">The Point in which to move the line from</param>
    ''' <param name="DestinationPoint">The Point in which to move the line to</param>
    ''' <remarks></remarks>
    Public Sub Translate(ByVal ReferencePoint As PointD, ByVal DestinationPoint As PointD) Implements IComponent.Translate

        ' Only the difference matters; moving from (0, 0) to (2, 3) shifts both ends by (2,
        ' 3).
        Dim difX As Double = DestinationPoint.X - ReferencePoint.X
        Dim difY As Double = DestinationPoint.Y - ReferencePoint.Y

        Me.StartPoint = New PointD(Me.StartPoint.X + difX, Me.StartPoint.Y + difY)
        Me.EndPoint = New PointD(Me.EndPoint.X + difX, Me.EndPoint.Y + difY)

    End Sub

    ''' <summary>
    ''' Flips the line vertically of the given ReferencePoint. In this case, the values that will be flipped will be the Y Values
    ''' </summary>
    ''' <param name="ReferencePoint">The point at which to flip</param>
    ''' <remarks>ReferencePoint.Y - LineComponentY Value will adjust for each of the Y Values</remarks>
    Public Sub FlipVertically(ByVal ReferencePoint As PointD) Implements IComponent.FlipVertically

        With Me
            ' Mirrors across the horizontal through ReferencePoint: y becomes 2 *
            ' ReferencePoint.Y - y. With a reference Y of 5, a Y of 2 becomes 8. Start stays
            ' start, so the line's direction is mirrored too.
            .StartPoint = New PointD( _
              (.StartPoint.X), _
              (.StartPoint.Y + ((ReferencePoint.Y - .StartPoint.Y) * 2.0R)))

            .EndPoint = New PointD( _
              (.EndPoint.X), _
              (.EndPoint.Y + ((ReferencePoint.Y - .EndPoint.Y) * 2.0R)))
        End With

    End Sub

    ''' <summary>
    ''' Flips the line horizontally of the given ReferencePoint. In this case, the values that will be flipped will be the X Values
    ''' </summary>
    ''' <param name="ReferencePoint">The point at which to flip</param>
    ''' <remarks>ReferencePoint.X - LineComponentX Value will adjust for each of the X Values</remarks>
    Public Sub FlipHorizontally(ByVal ReferencePoint As PointD) Implements IComponent.FlipHorizontally

        With Me
            ' Mirrors across the vertical through ReferencePoint: x becomes 2 *
            ' ReferencePoint.X - x.
            .StartPoint = New PointD( _
              (.StartPoint.X + ((ReferencePoint.X - .StartPoint.X) * 2.0R)), _
              (.StartPoint.Y))

            .EndPoint = New PointD( _
              (.EndPoint.X + ((ReferencePoint.X - .EndPoint.X) * 2.0R)), _
              (.EndPoint.Y))
        End With

    End Sub

    Enum LineComponentOrientations
        NotSpecified = 0
        Vertical = 1
        Horizontal = 2
        Sloped = 3
    End Enum

    ''' <summary>
    ''' Returns the Orientation of the Line
    ''' </summary>
    ''' <returns>Returns the Orientation of the Line</returns>
    ''' <remarks></remarks>
    Public Function GetLineOrientation() As LineComponentOrientations


        ' Vertical is tested first, so a line whose two points coincide within 0.001 is
        ' reported as Vertical.
        If Math.Abs(Me.StartX - Me.EndX) < 0.001 Then
            Return LineComponentOrientations.Vertical
        ElseIf Math.Abs(Me.StartY - Me.EndY) < 0.001 Then
            Return LineComponentOrientations.Horizontal
        Else
            Return LineComponentOrientations.Sloped
        End If

    End Function

    ''' <summary>
    ''' Returns the Facing of the Line
    ''' </summary>
    ''' <returns>The Facing Type of the Line</returns>
    ''' <remarks></remarks>
    Public Function GetFacing() As WeltaRia.FacingTypes Implements IComponent.GetFacing

        'If sloped, return that
        If Me.GetLineOrientation = PKLibrary.LineComponent.LineComponentOrientations.Sloped Then
            ' Only sloped lines get a facing: positive slope gives Right and negative gives
            ' Left. Horizontal and vertical lines return None.
            If Me.SlopeValue > 0 Then
                Return WeltaRia.FacingTypes.Right
            ElseIf Me.SlopeValue < 0 Then
                Return WeltaRia.FacingTypes.Left
            End If
        End If

        Return WeltaRia.FacingTypes.None

    End Function

    ''' <summary>
    ''' Generates a reverse line by swapping (reversing) the start and end points
    ''' </summary>
    ''' <returns>Returns a new Line Component that is generated based on the current line component with all the points swapped.</returns>
    ''' <remarks>The new line component can be used for calculations with a new order approach.</remarks>
    Public Function GenerateReverseLine() As LineComponent
        Dim newLine As New LineComponent(Me)

        With newLine
            .StartPoint = New PointD(Me.EndPoint.X, Me.EndPoint.Y)
            .EndPoint = New PointD(Me.StartPoint.X, Me.StartPoint.Y)

        End With

        Return newLine

    End Function

    ''' <summary>
    ''' Returns an WeltaRia.RenderControl.Primes.ADrawItems with the Data from the Calling Object
    ''' </summary>
    ''' <returns>An WeltaRia.RenderControl.Primes.ADrawItems with the Data from the Calling Object</returns>
    ''' <remarks>Enables ADraw Conversion Support for Wafers v2.0 Design</remarks>
    Public Function GenerateGeneralPrimeList() As DorroTo.RenderControl.Primes.ADrawItems() Implements IComponent.GenerateGeneralPrimeList
        ' A bound of 0 in VB gives an array of exactly one element.
        Dim PrimeList(0) As DorroTo.RenderControl.Primes.ADrawItems

        PrimeList(0) = Me.GeneratePrime()

        Return PrimeList
    End Function

    ''' <summary>
    ''' Generates a Segment
    ''' </summary>
    ''' <returns>A New ISegment</returns>
    ''' <remarks>Child Methods like this should be avoided when possible due to code confusion</remarks>
    Public Function GenerateSegment() As WeltaRia.ISegment Implements IComponent.GenerateSegment
        Return New WeltaRia.LineSegment(CSng(Me.StartX), CSng(Me.StartY), CSng(Me.EndX), CSng(Me.EndY))
    End Function

#End Region

#Region "Required Implimentaions for Interface Segment - Unapproved"

#Region "Computations - Required Implimmentation From ISegment"

#Region "Intersection - Unapproved"

    ''' <summary>
    ''' Returns all the points of intersection for the calling component
    ''' </summary>
    ''' <returns>A List of PointD Objects containing All Points</returns>
    ''' <remarks></remarks>
    Public Function GetAllPoints() As System.Collections.Generic.List(Of PointD) Implements IComponent.GetAllPoints
        ' Only the two endpoints are returned, not the intersection points with anything else.
        Dim newList As New List(Of PointD)

        newList.Add(Me.StartPoint)
        newList.Add(Me.EndPoint)

        Return newList

    End Function

    ''' <summary>
    ''' Returns the intersection points with this component and another one
    ''' </summary>
    ''' <param name="CompairComponent">The comparing component.</param>
    ''' <returns>All the points where these components intersect. If there is no intesection this should be an empty list</returns>
    ''' <remarks></remarks>
    Public Function GetIntersectionPoints(ByVal CompairComponent As IComponent) As System.Collections.Generic.List(Of PointD) Implements IComponent.GetIntersectionPoints


        'This is a list of intersection points
        Dim PntList As New List(Of PointD)(3) ' Started a program off with 3


        'Start checking base on the cases with the object being compared
        Select Case CompairComponent.ComponentType

            'Start Line Routines
            Case ComponentTypes.Line

                ' Check to see if this or that version of the line is contained within this one.
                Dim bLineIdentical As Boolean = False

                ' check to see if this point is exactly the same.
                If Me.IsPointOnLine(CompairComponent.StartPoint) = True AndAlso _
                   Me.IsPointOnLine(CompairComponent.EndPoint) = True Then

                    bLineIdentical = True
                ElseIf CompairComponent.IsPointOnLine(Me.StartPoint) AndAlso _
                       CompairComponent.IsPointOnLine(Me.EndPoint) Then
                    bLineIdentical = True
                End If

                ' if the line is identical, then then the intersect is the
                ' entire line, so do not continue.
                If bLineIdentical = False Then

                    '' check to see if the start point of the compared line is on this line
                    ''*************************************************************************

                    ' so add the two start points
                    '------------------------------------------------------------------

                    ' only add the point if it is in fact on the line and there is not
                    ' a point already found that is the same.
                    If Me.IsPointOnLine(CompairComponent.StartPoint) Then
                        'by default let's assume that we dont have something found
                        Dim bPointFound As Boolean = False
                        ' Points within 0.001 on both X and Y count as the same point, so an
                        ' endpoint shared by both lines is listed once.
                        For Each pntPnt As PointD In PntList
                            If Math.Abs(pntPnt.X - CompairComponent.StartPoint.X) < 0.001 Then
                                If Math.Abs(pntPnt.Y - CompairComponent.StartPoint.Y) < 0.001 Then
                                    'close enough
                                    bPointFound = True
                                    Exit For
                                End If
                            End If
                        Next
                        ' if the point was not found in the list, then go ahead and add it.
                        If bPointFound = False Then
                            PntList.Add(CompairComponent.StartPoint)
                        End If

                    End If


                    ' than check the end point
                    If Me.IsPointOnLine(CompairComponent.EndPoint) = True Then
                        'by default let's assume that we dont have something found
                        Dim bPointFound As Boolean = False
                        For Each pntPnt As PointD In PntList
                            If Math.Abs(pntPnt.X - CompairComponent.EndPoint.X) < 0.001 Then
                                If Math.Abs(pntPnt.Y - CompairComponent.EndPoint.Y) < 0.001 Then
                                    'close enough
                                    bPointFound = True
                                    Exit For
                                End If
                            End If
                        Next
                        ' adding the point only if it doesn't already exsist in the list.
                        If bPointFound = False Then
                            PntList.Add(CompairComponent.EndPoint)
                        End If
                    End If


                    '' check to see if the start point of this line is on the compared line
                    ''*************************************************************************
                    ' add both start points.
                    '--------------------------------------------------------------------
                    If CompairComponent.IsPointOnLine(Me.StartPoint) Then
                        'by default let's assume that we dont have something found
                        Dim bPointFound As Boolean = False
                        For Each pntPnt As PointD In PntList
                            If Math.Abs(pntPnt.X - Me.StartPoint.X) < 0.001 Then
                                If Math.Abs(pntPnt.Y - Me.StartPoint.Y) < 0.001 Then
                                    'close enough
                                    bPointFound = True
                                    Exit For
                                End If
                            End If
                        Next
                        ' adding the point only if it doesn't already exsist in the list.
                        If bPointFound = False Then
                            PntList.Add(Me.StartPoint)
                        End If
                    End If


                    If CompairComponent.IsPointOnLine(Me.EndPoint) = True Then
                        'by default let's assume that we dont have something found
                        Dim bPointFound As Boolean = False
                        For Each pntPnt As PointD In PntList
                            If Math.Abs(pntPnt.X - Me.EndPoint.X) < 0.001 Then
                                If Math.Abs(pntPnt.Y - Me.EndPoint.Y) < 0.001 Then
                                    'close enough
                                    bPointFound = True
                                    Exit For
                                End If
                            End If
                        Next
                        ' adding the point only if it doesn't already exsist in the list.
                        If bPointFound = False Then
                            PntList.Add(Me.EndPoint)
                        End If
                    End If


                    'Get the PointD values for the current line, and the compared (used for readability)
                    Dim p1 As PointD = Me.StartPoint
                    Dim p2 As PointD = Me.EndPoint
                    Dim p3 As PointD = CompairComponent.StartPoint
                    Dim p4 As PointD = CompairComponent.EndPoint

                    'Calculation for intersection of two lines in a plane using the denominator
                    Dim u As Double = ((p4.X - p3.X) * (p1.Y - p3.Y) - (p4.Y - p3.Y) * (p1.X - p3.X)) / ((p4.Y - p3.Y) * (p2.X - p1.X) - (p4.X - p3.X) * (p2.Y - p1.Y))
                    'Formulates the point based on the calculated information
                    Dim outPointD As New PointD(p1.X + u * (p2.X - p1.X), p1.Y + u * (p2.Y - p1.Y))

                    Dim bPointAdded As Boolean = False

                    ' check to see if the point has been added already 
                    ' from the start/end points so dont duplicate work. 
                    For Each pntPnt As PointD In PntList
                        If Math.Abs(pntPnt.X - outPointD.X) < 0.001 Then

                            If Math.Abs(pntPnt.Y - outPointD.Y) < 0.001 Then
                                'close enough
                                bPointAdded = True
                                Exit For
                            End If

                        End If
                    Next

                    'Inserts at the end of the list if the point is on this line
                    If bPointAdded = False AndAlso _
                       Me.IsPointOnLine(outPointD) = True AndAlso _
                       CompairComponent.IsPointOnLine(outPointD) = True Then

                        PntList.Add(outPointD)
                    End If

                End If

                'End Line Routines
                'Start Radius Routines
            Case ComponentTypes.Radius

                'Casts the object over to a RadiusComponent
                Dim CompairCmp As RadiusComponent = CType(CompairComponent, RadiusComponent)
                'Get's all the intersection points for this object for the radius calling a helper method inside RadiusComponent
                PntList.AddRange(CompairCmp.GetIntersectionPoints(Me))

        End Select

        'Returns with the completed list
        Return PntList
    End Function

    ''' <summary>
    ''' Returns all the points of intersection for this and any number of controlled components
    ''' </summary>
    ''' <param name="CompairComponents">An array of WeltaRia.PKLibrary.IBaseComponent</param>
    ''' <returns>All the points where these components intersect. If there is no intesection this should be an empty list.</returns>
    ''' <remarks></remarks>
    Public Function GetIntersectionPoints(ByVal CompairComponents() As IComponent) As System.Collections.Generic.List(Of PointD) Implements IComponent.GetIntersectionPoints
        'various points of intersection from the subcalls.

        'Initializes the list with a max of 3 "children" per item
        Dim itrPointList As New List(Of PointD)(3 * CompairComponents.Length)

        For Each CurrentComponent As IComponent In CompairComponents
            itrPointList.AddRange(Me.GetIntersectionPoints(CurrentComponent))
        Next

        'Returns with the completed list
        Return itrPointList

    End Function

    ''' <summary>
    ''' Returns if the point is on the line or not
    ''' </summary>
    ''' <param name="SourcePoint">The point in which to evaluate</param>
    ''' <returns>Returns True or False if obtained</returns>
    ''' <remarks>This function takes into consideration precision issues related to floating point precision values which induce errors into the points</remarks>
    Public Function IsPointOnLine(ByVal SourcePoint As PointD) As Boolean Implements IComponent.IsPointOnLine

        ' check for the point being the start point of the line.

        If Math.Abs(Me.StartPoint.X - SourcePoint.X) < 0.001 Then
            ' StartPoint is matched first because a zero-length vector from StartPoint to the
            ' point has no meaningful direction for the angle test below.
            If Math.Abs(Me.StartPoint.Y - SourcePoint.Y) < 0.001 Then
                ' the point is the start point
                Return True
            End If
        End If


        Dim componentVector As VectorComponent = Me.GetVector
        Dim pointVector As New VectorComponent
        pointVector.GenerateFromStartPointEndPoint(Me.StartPoint, SourcePoint)

        'Check the calling line's end point against a start point created off the source point
        If pointVector.Magnitude <= componentVector.Magnitude + 0.001 Then
            'Since the componentVector's magnitude is enough to reach the EndPoint from the StartPoint, we know that we don't lie outside
            'the tolerance of lying on the point.  Now we need to test it's angle since there is more than one vector component per magnitude

            'Check to make sure the angles from the current line's StartPoint to EndPoint match with the angles from current line's StartPoint to 
            'the StartPoint we created.  
            ' 
            ' The angles would stay the same if the EndPoint and the Start point we created
            '   are both on the line with the same StartPoint as base for direction
            'Else
            '   The angles would differ if the points would place them on different lines and would not be an intersection

            If Math.Abs(pointVector.AbsoluteDirection - componentVector.AbsoluteDirection) < 0.0015 Then
                'The Point is on the line
                Return True
            ElseIf (Math.Abs(pointVector.AbsoluteDirection - Math.PI * 2.0R) < 0.0001 AndAlso componentVector.AbsoluteDirection - 0.0R < 0.0001) OrElse _
                   (Math.Abs(componentVector.AbsoluteDirection - Math.PI * 2.0R) < 0.0001 AndAlso pointVector.AbsoluteDirection - 0.0R < 0.0001) Then
                'The Point is on the line since the vector's direction can be 0 and 2 PI due to the fact it is a circle and can be the same
                '   point with the difference of 2 PI
                Return True
            End If

        End If

        'The Point did not generate a line that matched with the source point
        Return False
    End Function

#End Region

#Region "Transform - Unapproved"

    ''' <summary>
    ''' Returns a transformed component base on the conversion Matrix
    ''' </summary>
    ''' <param name="ConversionMatrix">The conversion matrix used if to transform the component.</param>
    ''' <returns>Reference: http://dotnetperls.com/point</returns>
    ''' <remarks></remarks>
    Public Function GetTransformedComponent(ByVal ConversionMatrix As System.Drawing.Drawing2D.Matrix) As IComponent Implements IComponent.GetTransformedComponent
        Return GetTransformedComponent(ConversionMatrix, False)
    End Function

    ''' <summary>
    ''' Returns a transformed component base on the conversion Matrix
    ''' </summary>
    ''' <param name="ConversionMatrix">The conversion matrix used if to transform the component.</param>
    ''' <param name="FlipMatrix">if the matrix is to be flipped</param>
    ''' <returns>Reference: http://dotnetperls.com/point</returns>
    ''' <remarks></remarks>
    Public Function GetTransformedComponent(ByVal ConversionMatrix As System.Drawing.Drawing2D.Matrix, ByVal FlipMatrix As Boolean) As IComponent Implements IComponent.GetTransformedComponent
        'Sets up a clone object
        Dim newLineComp As New LineComponent(Me)
        ' Coordinates pass through Single PointF values, so the transformed points carry
        ' single precision. TransformPoints rewrites the array in place.
        Dim arrPoints() As System.Drawing.PointF = New System.Drawing.PointF(1) {Me.StartPoint.GeneratePointF, Me.EndPoint.GeneratePointF}

        'Transform
        ConversionMatrix.TransformPoints(arrPoints)

        'New movements
        newLineComp.StartPoint = New PointD(arrPoints(0))
        newLineComp.EndPoint = New PointD(arrPoints(1))

        ' The result is a copy; this component's points are unchanged.
        Return newLineComp
    End Function

#End Region

#End Region

#End Region

#Region "Additional Methods - Unapproved"
    ''' <summary>
    ''' Returns the Vector Components of this Line Component
    ''' </summary>
    ''' <returns>Returns the Vector Components of this Line Component</returns>
    ''' <remarks></remarks>
    Public Function GetVector() As VectorComponent
        ' A fresh vector is built on each call, so callers such as MidPoint can change it
        ' without touching this line.
        Dim tmpVector As New VectorComponent
        tmpVector.GenerateFromStartPointEndPoint(Me.StartPoint, Me.EndPoint)
        Return tmpVector
    End Function

    ''' <summary>
    ''' Returns a vector component perpendicular(normal) to the midpoint of the line component
    ''' </summary>
    ''' <returns>A LineComponent that represents a vector p-normal to the midpoint of the lineComponent</returns>
    ''' <remarks></remarks>
    Public Function GetPerpendicularNormalComponent(ByVal Magnitude As Double, ByVal Offset As Double) As LineComponent Implements IComponent.GetPerpendicularNormalComponent
        Dim lineVector As VectorComponent = GetVector()
        Dim normalVector As New VectorComponent
        Dim offsetVector As New VectorComponent

        ' The normal points at +PI / 2 from the line direction and the offset at -PI / 2, so
        ' they lie on opposite sides. For (0,0)-(4,0) with Magnitude 2 and Offset 1, the
        ' result runs from about (2, -1) to (2, 1).
        normalVector.GenerateFromMagnitudeAndDirection(Magnitude, lineVector.Direction + (Math.PI / 2))
        offsetVector.GenerateFromMagnitudeAndDirection(Offset, lineVector.Direction - (Math.PI / 2))

        Dim offsetMidPoint As PointD = offsetVector.GetDestinationPoint(Me.MidPoint)
        Dim normalPoint As PointD = normalVector.GetDestinationPoint(offsetMidPoint)


        Return New LineComponent(offsetMidPoint, normalPoint)
    End Function

#End Region

#Region "ADP Implimentation - Unapproved"

    ''' <summary>
    ''' Generates the Expose Serialized ADP Data for this Object - Must be Overridden
    ''' </summary>
    ''' <param name="ForStandard">When Forstandard is True then items should suffix the Serialization Routine with "STD"</param>
    ''' <param name="ForHashCode">When the ForHashCode is True then the Exposed Serialization should skip any items that do not affect the Hash Code Method</param>
    ''' <returns>The serialized XML as a String</returns>
    ''' <remarks></remarks>
    Public Overrides Function GetSerialization(ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean) As String

        Dim newStringBuilder As New System.Text.StringBuilder
        Dim newXmlWriter As System.Xml.XmlWriter = System.Xml.XmlWriter.Create(newStringBuilder, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings)

        With newXmlWriter
            .WriteStartElement("LineComponent")

            'Component Start Point
            .WriteStartElement("StartPoint")
            ' InvariantCulture keeps the number format independent of the machine's locale, so
            ' LoadSerialization reads the same text back.
            .WriteAttributeString("Value", SharedLibrary.DrawingHelpers.PointDToString(Me.oStartPoint, System.Globalization.CultureInfo.InvariantCulture))
            .WriteEndElement()

            'Component End Point
            .WriteStartElement("EndPoint")
            .WriteAttributeString("Value", SharedLibrary.DrawingHelpers.PointDToString(Me.oEndPoint, System.Globalization.CultureInfo.InvariantCulture))
            .WriteEndElement()

            'Component Location
            .WriteStartElement("ComponentLocation")
            ' The location is written as its integer value. ID and the DefaultPrime fields are
            ' not written and do not survive a save and load.
            .WriteAttributeString("Value", CType(Me.oComponentLocation, Integer).ToString)
            .WriteEndElement()

            'Closes the Properties Level 1
            .WriteEndElement()

            ' The writer must be flushed and closed before the StringBuilder is read, or the
            ' output may be incomplete.
            .Flush()
            .Close()

        End With

        Return newStringBuilder.ToString

    End Function

    ''' <summary>
    ''' Parses the Serializations Out - Must be Overridden
    ''' </summary>
    ''' <param name="ADPSerialization">The ADPSerialization to parse</param>
    ''' <param name="CheckPKUpdate">When CheckPKUpdate = True then the LoadSerialization will check to see if the Primary Key is required for updating otherwise it will add</param>
    ''' <returns>Empty if data is saved. If data fails, a string with a message is returned.</returns>
    ''' <remarks>CheckPKUpdate allows for more fine grain control on saving</remarks>
    Public Overrides Function LoadSerialization(ByVal ADPSerialization As String, ByVal CheckPKUpdate As Boolean) As String
        Dim newXmlDoc As New System.Xml.XmlDocument()
        ' With no resolver, LoadXml does not fetch external DTDs or entities named in the
        ' document. Malformed XML makes LoadXml throw XmlException.
        newXmlDoc.XmlResolver = Nothing

        'Changes the XML from how it is stored to XMLDocument
        newXmlDoc.LoadXml(ADPSerialization)

        'Parses the items out
        Return LoadSerialization(newXmlDoc.DocumentElement, CheckPKUpdate)
    End Function

    ''' <summary>
    ''' Parses the Serializations Out - Must be Overridden
    ''' </summary>
    ''' <param name="ADPNode">The ADP XmlNode to parse</param>
    ''' <param name="CheckPKUpdate">When CheckPKUpdate = True then the LoadSerialization will check to see if the Primary Key is required for updating otherwise it will add</param>
    ''' <returns>Empty if data is saved. If data fails, a string with a message is returned.</returns>
    ''' <remarks>CheckPKUpdate allows for more fine grain control on saving</remarks>
    Public Overrides Function LoadSerialization(ByVal ADPNode As System.Xml.XmlNode, ByVal CheckPKUpdate As Boolean) As String
        Dim sbStatus As New Text.StringBuilder()

        'Makes sure we are reading the right type of node here
        If ADPNode.Name = "LineComponent" Then
            ' Only the elements present overwrite fields; any that are missing keep their
            ' current values, and unknown element names are ignored. A root with another name
            ' changes nothing.
            For Each xmlNod As Xml.XmlNode In ADPNode.ChildNodes
                'By default assumes that no value was defined
                Dim SubVal As String = ""

                'If a value is defined, it uses it
                If IsNothing(xmlNod.Attributes("Value")) = False Then SubVal = xmlNod.Attributes("Value").Value

                'Selects the data
                Select Case xmlNod.Name
                    Case "StartPoint"
                        Me.oStartPoint = SharedLibrary.DrawingHelpers.ParsePointD(SubVal, System.Globalization.CultureInfo.InvariantCulture)

                    Case "EndPoint"
                        Me.oEndPoint = SharedLibrary.DrawingHelpers.ParsePointD(SubVal, System.Globalization.CultureInfo.InvariantCulture)

                    Case "ComponentLocation"
                        ' This expects the integer form written by GetSerialization, not an
                        ' enum name.
                        Me.oComponentLocation = CType(SubVal, ComponentLocations)

                End Select

            Next
        End If

        'Returns the Status
        Return sbStatus.ToString

    End Function

#End Region


End Class
