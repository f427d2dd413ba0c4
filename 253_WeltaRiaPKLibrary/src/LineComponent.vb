' Models a straight drawing segment between two PointD ends and converts it to and from the other
' line forms the library uses: render primes, CompSeg and LineSegment records, XAML path text, DXF
' LINE entities and an XML serialization. Constructors build the line from those forms, from a
' length and angle, or from a previous component's end. The LineComponent copy constructor and
' Copy carry every field, so methods that return a changed line (offset, reverse, transform) clone
' first and then move the ends. Geometry queries share a 0.001 tolerance: orientation and slope
' treat near-equal coordinates as equal, and IsPointOnLine, which both GetIntersectionPoints
' overloads lean on, accepts points within 0.001 of the segment. Rotate, Translate and the flips
' change this instance in place, while the Generate and Get methods leave it untouched.
Imports System.Drawing.Drawing2D
Imports System.Drawing
Imports Microsoft.VisualBasic
Imports System.Xml

Public Class LineComponent
    Inherits ASerializableADP
    Implements IComponent

    ''' <summary>
    ''' Passed as the width argument of every DrawLine that GeneratePrime builds. Copy carries it
    ''' over, but GetSerialization does not write it, so a line loaded into a new instance starts
    ''' from this default.
    ''' </summary>
    Public DefaultPrimeLineWidth As Double = 0
    ''' <summary>
    ''' Passed unchanged as the style argument of the DrawLine from GeneratePrime. Like the width,
    ''' Copy carries it and the XML leaves it out.
    ''' </summary>
    Public DefaultPrimeLineStyle As Short = 5
    Private sID As String = ""
    Private oStartPoint As PointD
    Private oEndPoint As PointD
    ''' <summary>
    ''' Lines that no constructor or load gives a color keep White, for example those built from a
    ''' RegionLine, a CompSegment or by GetPerpendicularNormalComponent.
    ''' </summary>
    Private oColor As Color = Color.White
    ''' <summary>
    ''' Stays at the enum's zero value unless a constructor, Copy, the setter or LoadSerialization
    ''' sets it. GenerateCompSeg maps it to a CompSegment orientation, and GetSerialization writes
    ''' it as an integer.
    ''' </summary>
    Private oComponentLocation As ComponentLocations
    ''' <summary>
    ''' Handed to every DrawLine from GeneratePrime and copied from a source DrawLine, but
    ''' GetSerialization does not write it.
    ''' </summary>
    Private bKeepColorWhenSelected As Boolean = False

    ''' <summary>
    ''' Maps the six named CompSegment orientations one to one onto locations, and anything else to
    ''' NotSpecified. GenerateCompSeg maps the other way but folds LeftHead and RightHead into Head,
    ''' so a LeftHead location that makes the round trip comes back as Head.
    ''' </summary>
    Public Shared Function GetComponentLocationFromCompSegOrientation(ByVal SourceOrientation As Orientation) As ComponentLocations
        Select Case SourceOrientation
            Case Orientation.Head : Return ComponentLocations.Head
            Case Orientation.LeftSide : Return ComponentLocations.LeftSide
            Case Orientation.LeftHead : Return ComponentLocations.LeftHead
            Case Orientation.RightSide : Return ComponentLocations.RightSide
            Case Orientation.RightHead : Return ComponentLocations.RightHead
            Case Orientation.Sill : Return ComponentLocations.Sill
            Case Else : Return ComponentLocations.NotSpecified
        End Select
    End Function

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Sets the ends through the StartPoint and EndPoint properties, which store the points as
    ''' given. Color stays White and location stays at its default.
    ''' </summary>
    Public Sub New(ByVal NewStartPoint As PointD, ByVal NewEndPoint As PointD, Optional ByVal KeepColorWhenSelected As Boolean = False)
        Me.New()
        Me.StartPoint = NewStartPoint
        Me.EndPoint = NewEndPoint
        Me.KeepColorWhenSelected = KeepColorWhenSelected
    End Sub
    ''' <summary>
    ''' NewColor is a packed ARGB integer as Color.FromArgb(Integer) reads it, with alpha in the top
    ''' byte. A value whose top byte is zero therefore gives a fully transparent color.
    ''' </summary>
    Public Sub New(ByVal NewStartPoint As PointD, ByVal NewEndPoint As PointD, ByVal NewColor As Integer, Optional ByVal KeepColorWhenSelected As Boolean = False)
        Me.New(NewStartPoint, NewEndPoint, KeepColorWhenSelected)
        Me.Color = Color.FromArgb(NewColor)
    End Sub
    ''' <summary>
    ''' Chains with KeepColorWhenSelected False and then sets the caller's value, so the result is
    ''' the same as passing it straight through. Color stays White.
    ''' </summary>
    Public Sub New(ByVal NewStartPoint As PointD, ByVal NewEndPoint As PointD, ByVal NewComponentLocation As ComponentLocations, Optional ByVal KeepColorWhenSelected As Boolean = False)
        Me.New(NewStartPoint, NewEndPoint, False)
        Me.ComponentLocation = NewComponentLocation
        Me.KeepColorWhenSelected = KeepColorWhenSelected
    End Sub
    ''' <summary>
    ''' Angle uses the same units as VectorComponent directions, which are radians elsewhere in
    ''' this class. This constructor leaves color, ID and location at their defaults.
    ''' </summary>
    ''' <summary>
    ''' A line that goes on from where PreviousComponent ends (the shapes build their outlines so, side by side).
    ''' </summary>
    Public Sub New(ByVal PreviousComponent As IComponent, ByVal NewEndPoint As PointD, ByVal NewComponentLocation As ComponentLocations, Optional ByVal KeepColorWhenSelected As Boolean = False)
        ' Only the previous component's EndPoint is read, so each new segment starts at exactly
        ' the coordinates where the previous one ended.
        Me.New(PreviousComponent.EndPoint, NewEndPoint, NewComponentLocation, KeepColorWhenSelected)
    End Sub

    ''' <summary>A copy of a line component (AAdvacnedDrawingParametric copies the components it intersects).</summary>
    Public Sub New(ByVal SourceComponent As IComponent)
        ' Takes only the two ends and the location from the source; ID, color, prime width and
        ' style, and KeepColorWhenSelected stay at their defaults. A LineComponent argument binds
        ' to the more specific LineComponent overload instead, which copies everything.
        Me.New(SourceComponent.StartPoint, SourceComponent.EndPoint, SourceComponent.ComponentLocation)
    End Sub

    ''' <summary>
    ''' The end is the destination a VectorComponent reaches from NewStartPoint when given Length
    ''' and Angle. The calling code passes Angle as the same kind of value it passes elsewhere to
    ''' GenerateFromMagnitudeAndDirection.
    ''' </summary>
    Public Sub New(ByVal NewStartPoint As PointD, ByVal Length As Double, ByVal Angle As Double)
        Dim Vector As New VectorComponent
        Vector.GenerateFromMagnitudeAndDirection(Length, Angle)
        Me.StartPoint = NewStartPoint
        Me.EndPoint = Vector.GetDestinationPoint(NewStartPoint)
    End Sub
    ''' <summary>
    ''' Same as the length-and-angle constructor, after which the packed ARGB integer becomes the
    ''' color.
    ''' </summary>
    Public Sub New(ByVal NewStartPoint As PointD, ByVal Length As Double, ByVal Angle As Double, ByVal NewColor As Integer)
        Me.New(NewStartPoint, Length, Angle)
        Me.Color = Color.FromArgb(NewColor)
    End Sub
    ''' <summary>
    ''' Copies only the four coordinates from the LineSegment. Color, location and ID stay at their
    ''' defaults.
    ''' </summary>
    Public Sub New(ByVal SourceLineSeg As WeltaRia.LineSegment)
        Me.New()
        Me.StartPoint = New PointD(SourceLineSeg.StartX, SourceLineSeg.StartY)
        Me.EndPoint = New PointD(SourceLineSeg.EndX, SourceLineSeg.EndY)
    End Sub
    ''' <summary>
    ''' Besides the ends, the CompSegment's orientation goes through
    ''' GetComponentLocationFromCompSegOrientation, so any orientation outside the six named ones
    ''' gives NotSpecified.
    ''' </summary>
    Public Sub New(ByVal SourceCompSeg As CompSegment)
        Me.New()
        Me.StartPoint = New PointD(SourceCompSeg.StartPoint.X, SourceCompSeg.StartPoint.Y)
        Me.EndPoint = New PointD(SourceCompSeg.EndPoint.X, SourceCompSeg.EndPoint.Y)
        ComponentLocation = GetComponentLocationFromCompSegOrientation(SourceCompSeg.Orientation)
    End Sub
    ''' <summary>
    ''' Takes the color and KeepColorWhenSelected from the DrawLine as well as its ends. Its width
    ''' and style are not read, so GeneratePrime later uses DefaultPrimeLineWidth and
    ''' DefaultPrimeLineStyle instead.
    ''' </summary>
    Public Sub New(ByVal SourceDrawLine As DorroTo.RenderControl.Primes.DrawLine)
        Me.New()
        Me.StartPoint = New PointD(SourceDrawLine.X1, SourceDrawLine.Y1)
        Me.EndPoint = New PointD(SourceDrawLine.X2, SourceDrawLine.Y2)
        Me.Color = SourceDrawLine.LineColor
        Me.KeepColorWhenSelected = SourceDrawLine.KeepColorWhenSelected
    End Sub
    Public Sub New(ByVal SourceRegionLine As DorroTo.RenderControl.Primes.DrawRegion.RegionLine)
        Me.New()
        Me.StartPoint = New PointD(SourceRegionLine.X1, SourceRegionLine.Y1)
        Me.EndPoint = New PointD(SourceRegionLine.X2, SourceRegionLine.Y2)
    End Sub
    ''' <summary>
    ''' Full copy through Copy, so ID, location, color, prime width and style, and
    ''' KeepColorWhenSelected all come along. OffsetComponent, GenerateReverseLine,
    ''' GetTransformedComponent and CloneComponent pass Me and bind to this overload.
    ''' </summary>
    Public Sub New(ByVal SourceItem As LineComponent)
        Me.New()
        Me.Copy(SourceItem)
    End Sub

    ''' <summary>
    ''' Free text that Copy carries over and GetSerialization does not write.
    ''' </summary>
    Property ID() As String Implements IComponent.ID
        Get
            Return sID
        End Get
        Set(ByVal value As String)
            sID = value
        End Set
    End Property
    ''' <summary>
    ''' The single-coordinate setters pass the value through FixAproximationError. The StartPoint
    ''' and EndPoint setters, and the constructors that use them, store the point exactly as given.
    ''' </summary>
    Public Property StartX() As Double
        Get
            Return oStartPoint.X
        End Get
        Set(ByVal value As Double)
            oStartPoint.X = SharedLibrary.MathHelpers.FixAproximationError(value)
        End Set
    End Property
    Public Property StartY() As Double
        Get
            Return oStartPoint.Y
        End Get
        Set(ByVal value As Double)
            oStartPoint.Y = SharedLibrary.MathHelpers.FixAproximationError(value)
        End Set
    End Property
    Public Property EndX() As Double
        Get
            Return oEndPoint.X
        End Get
        Set(ByVal value As Double)
            oEndPoint.X = SharedLibrary.MathHelpers.FixAproximationError(value)
        End Set
    End Property
    Public Property EndY() As Double
        Get
            Return oEndPoint.Y
        End Get
        Set(ByVal value As Double)
            oEndPoint.Y = SharedLibrary.MathHelpers.FixAproximationError(value)
        End Set
    End Property
    Public Property Color() As Color
        Get
            Return oColor
        End Get
        Set(ByVal value As Color)
            oColor = value
        End Set
    End Property
    Public Property KeepColorWhenSelected() As Boolean
        Get
            Return bKeepColorWhenSelected
        End Get
        Set(ByVal value As Boolean)
            bKeepColorWhenSelected = value
        End Set
    End Property
    ''' <summary>
    ''' Euclidean distance between the ends; for example, (0,0) to (3,4) gives 5.
    ''' </summary>
    Public ReadOnly Property Length() As Double Implements IComponent.Length
        Get
            Return Math.Sqrt((oStartPoint.X - oEndPoint.X) ^ 2 + (oStartPoint.Y - oEndPoint.Y) ^ 2)
        End Get
    End Property
    Public ReadOnly Property MidPoint() As PointD Implements IComponent.MidPoint
        Get
            ' Average of the ends; for example, (0,0) and (4,2) give (2,1).
            ' GetPerpendicularNormalComponent starts from this point.
            Return New PointD((Me.StartPoint.X + Me.EndPoint.X) / 2, (Me.StartPoint.Y + Me.EndPoint.Y) / 2)
        End Get
    End Property
    Public ReadOnly Property SlopeValue() As Double
        Get
            ' If the rise or the run is under 0.001, the result is 0, so vertical lines, which
            ' would divide by zero, report the same slope as horizontal ones. Otherwise the result
            ' is rise over run; for example, (0,0) to (2,4) gives 2.
            If Math.Abs(Me.EndY - Me.StartY) < 0.001 Or Math.Abs(Me.EndX - Me.StartX) < 0.001 Then
                Return 0
            Else
                Return (Me.EndY - Me.StartY) / (Me.EndX - Me.StartX)
            End If
        End Get
    End Property
    Public ReadOnly Property XIntercept() As Double
        Get
            ' Horizontal and vertical lines have slope 0 here; they return the start's X.
            If Me.SlopeValue = 0 Then Return Me.StartPoint.X
            ' Computes -b/m: for (1,3) to (3,7) the slope is 2 and YIntercept is 1, which gives
            ' -0.5.
            Return -Me.YIntercept / Me.SlopeValue
        End Get
    End Property
    Public ReadOnly Property YIntercept() As Double
        Get
            ' Computes b = y - m*x at the start point. Because the slope reads 0 for vertical
            ' lines, this returns StartY for them.
            Return Me.StartPoint.Y - Me.SlopeValue * Me.StartPoint.X
        End Get
    End Property

    Public Function GeneratePrime() As DorroTo.RenderControl.Primes.DrawLine
        ' Reads the backing fields directly, so the prime has exactly the stored coordinates,
        ' together with this line's color, KeepColorWhenSelected and the two default prime
        ' settings.
        Dim Prime As New DorroTo.RenderControl.Primes.DrawLine(Me.oStartPoint.X, Me.oStartPoint.Y, Me.oEndPoint.X, Me.oEndPoint.Y, Me.DefaultPrimeLineWidth, Me.Color, Me.DefaultPrimeLineStyle)
        Prime.KeepColorWhenSelected = Me.KeepColorWhenSelected
        Return Prime
    End Function
    Public Function GenerateCompSeg() As CompSegment
        Dim NewCompSeg As New CompSegment
        ' LeftSill and RightSill both become Sill, and LeftHead and RightHead both become Head.
        ' Any location without a case, NotSpecified included, becomes Orientation.NotSpecified.
        Select Case Me.ComponentLocation
            Case ComponentLocations.Head : NewCompSeg.Orientation = Orientation.Head
            Case ComponentLocations.LeftSide : NewCompSeg.Orientation = Orientation.LeftSide
            Case ComponentLocations.RightSide : NewCompSeg.Orientation = Orientation.RightSide
            Case ComponentLocations.Sill : NewCompSeg.Orientation = Orientation.Sill
            Case ComponentLocations.LeftSill : NewCompSeg.Orientation = Orientation.Sill
            Case ComponentLocations.RightSill : NewCompSeg.Orientation = Orientation.Sill
            Case ComponentLocations.LeftHead : NewCompSeg.Orientation = Orientation.Head
            Case ComponentLocations.RightHead : NewCompSeg.Orientation = Orientation.Head
            Case Else : NewCompSeg.Orientation = Orientation.NotSpecified
        End Select
        ' Seg and LineSeg are set to the same LineSegment object, which is built from a freshly
        ' generated prime.
        NewCompSeg.Seg = New WeltaRia.LineSegment(Me.GeneratePrime)
        NewCompSeg.LineSeg = NewCompSeg.Seg
        ' The CompSegment points take Single values, so the coordinates are rounded to single
        ' precision here.
        NewCompSeg.StartPoint = New WeltaRia.Point(Convert.ToSingle(Me.StartPoint.X), Convert.ToSingle(Me.StartPoint.Y))
        NewCompSeg.EndPoint = New WeltaRia.Point(Convert.ToSingle(Me.EndPoint.X), Convert.ToSingle(Me.EndPoint.Y))
        Return NewCompSeg
    End Function
    Public Function OffsetComponent(ByVal OffsetDetails As OffsetSettings) As LineComponent
        Dim NewComp As New LineComponent(Me)
        ' Works on a full copy and leaves this line unchanged. Left and bottom offsets add, while
        ' right and top offsets subtract. For example, LeftSideOffset 2 with RightSideOffset 0.5
        ' shifts X by +1.5, and BottomOffset 1 with TopOffset 3 shifts Y by -2.
        NewComp.StartPoint = New PointD(NewComp.StartPoint.X + OffsetDetails.LeftSideOffset - OffsetDetails.RightSideOffset, NewComp.StartPoint.Y + OffsetDetails.BottomOffset - OffsetDetails.TopOffset)
        NewComp.EndPoint = New PointD(NewComp.EndPoint.X + OffsetDetails.LeftSideOffset - OffsetDetails.RightSideOffset, NewComp.EndPoint.Y + OffsetDetails.BottomOffset - OffsetDetails.TopOffset)
        Return NewComp
    End Function
    Public Sub Rotate(ByVal PivotPoint As PointD, ByVal Radians As Double) Implements IComponent.Rotate
        ' The ends turn through PrimeHelper.Rotate on PointF values and are handed degrees,
        ' Radians times 180/π, so π/2 becomes 90. Both ends turn about the same pivot, and the
        ' round trip through PointF leaves them at single precision.
        Dim PivotPoint2 As PointF = PivotPoint.GeneratePointF
        Dim NewPoint As PointF

        NewPoint = Me.StartPoint.GeneratePointF
        DorroTo.RenderControl.Primes.PrimeHelper.Rotate(NewPoint, Convert.ToSingle(Radians * (180 / Math.PI)), PivotPoint2)
        Me.StartPoint = New PointD(NewPoint)

        NewPoint = Me.EndPoint.GeneratePointF
        DorroTo.RenderControl.Primes.PrimeHelper.Rotate(NewPoint, Convert.ToSingle(Radians * (180 / Math.PI)), PivotPoint2)
        Me.EndPoint = New PointD(NewPoint)

    End Sub
    Public Sub Translate(ByVal ReferencePoint As PointD, ByVal DestinationPoint As PointD) Implements IComponent.Translate
        ' Moves both ends by the vector from ReferencePoint to DestinationPoint, so only the
        ' difference matters. For example, (1,1) to (4,3) shifts each end by (3,2).
        Dim xChange As Double = DestinationPoint.X - ReferencePoint.X
        Dim yChange As Double = DestinationPoint.Y - ReferencePoint.Y

        Me.StartPoint = New PointD(Me.StartPoint.X + xChange, Me.StartPoint.Y + yChange)
        Me.EndPoint = New PointD(Me.EndPoint.X + xChange, Me.EndPoint.Y + yChange)
    End Sub
    Public Sub FlipVertically(ByVal ReferencePoint As PointD) Implements IComponent.FlipVertically
        ' Mirrors each Y across the horizontal line through ReferencePoint: y becomes 2*Ry - y, so
        ' with Ry at 5 a Y of 2 becomes 8. X is kept.
        Me.StartPoint = New PointD(Me.StartPoint.X, Me.StartPoint.Y + (ReferencePoint.Y - Me.StartPoint.Y) * 2)
        Me.EndPoint = New PointD(Me.EndPoint.X, Me.EndPoint.Y + (ReferencePoint.Y - Me.EndPoint.Y) * 2)
    End Sub
    Public Sub FlipHorizontally(ByVal ReferencePoint As PointD) Implements IComponent.FlipHorizontally
        ' Mirrors each X across the vertical line through ReferencePoint: x becomes 2*Rx - x. Y is
        ' kept.
        Me.StartPoint = New PointD(Me.StartPoint.X + (ReferencePoint.X - Me.StartPoint.X) * 2, Me.StartPoint.Y)
        Me.EndPoint = New PointD(Me.EndPoint.X + (ReferencePoint.X - Me.EndPoint.X) * 2, Me.EndPoint.Y)
    End Sub
    Public Function GetLineOrientation() As LineComponentOrientations
        ' Vertical is tested first, so a line whose ends coincide within 0.001 reports Vertical.
        ' NotSpecified is never returned.
        If Math.Abs(Me.StartX - Me.EndX) < 0.001 Then
            Return LineComponentOrientations.Vertical
        ElseIf Math.Abs(Me.StartY - Me.EndY) < 0.001 Then
            Return LineComponentOrientations.Horizontal
        Else
            Return LineComponentOrientations.Sloped
        End If
    End Function
    Public Function GetSlopeOrientation() As SlopeOrientation
        ' Differences within 0.001, and negative differences, fall to the Negative branches. So a
        ' vertical line going up gives NegativeXPostiveY, and a horizontal line going right gives
        ' PositiveXNegativeY.
        If Me.EndPoint.X > Me.StartPoint.X + 0.001 Then
            If Me.EndPoint.Y > Me.StartPoint.Y + 0.001 Then
                Return SlopeOrientation.PositiveXPositiveY
            Else
                Return SlopeOrientation.PositiveXNegativeY
            End If
        Else
            If Me.EndPoint.Y > Me.StartPoint.Y + 0.001 Then
                Return SlopeOrientation.NegativeXPostiveY
            Else
                Return SlopeOrientation.NegativeXNegativeY
            End If
        End If
    End Function
    Public Function GetFacing() As WeltaRia.FacingTypes Implements IComponent.GetFacing
        ' Only Sloped lines get a facing, and Sloped means both rise and run are at least 0.001,
        ' so SlopeValue is nonzero here. A rising slope gives Negative and a falling slope gives
        ' Positive; horizontal and vertical lines give NotSpecified.
        If Me.GetLineOrientation = LineComponentOrientations.Sloped Then
            If Me.SlopeValue > 0 Then
                Return WeltaRia.FacingTypes.Negative
            ElseIf Me.SlopeValue < 0 Then
                Return WeltaRia.FacingTypes.Positive
            End If
        End If
        Return WeltaRia.FacingTypes.NotSpecified
    End Function
    Public Function GenerateReverseLine() As LineComponent
        ' Makes a full copy and then swaps the ends into new PointD values, so ID, color and
        ' location match this line and only the direction changes.
        Dim NewComp As New LineComponent(Me)
        NewComp.StartPoint = New PointD(Me.EndPoint.X, Me.EndPoint.Y)
        NewComp.EndPoint = New PointD(Me.StartPoint.X, Me.StartPoint.Y)
        Return NewComp
    End Function
    Public Property EndPoint() As PointD Implements IComponent.EndPoint
        Get
            Return oEndPoint
        End Get
        Set(ByVal value As PointD)
            oEndPoint = value
        End Set
    End Property
    Public Property StartPoint() As PointD Implements IComponent.StartPoint
        Get
            Return oStartPoint
        End Get
        Set(ByVal value As PointD)
            oStartPoint = value
        End Set
    End Property
    Public ReadOnly Property ComponentType() As ComponentTypes Implements IComponent.ComponentType
        Get
            Return ComponentTypes.Line
        End Get
    End Property
    Public Property ComponentLocation() As ComponentLocations Implements IComponent.ComponentLocation
        Get
            Return oComponentLocation
        End Get
        Set(ByVal value As ComponentLocations)
            oComponentLocation = value
        End Set
    End Property
    Public Function GenerateGeneralPrimeList() As DorroTo.RenderControl.Primes.ADrawItems() Implements IComponent.GenerateGeneralPrimeList
        Return New DorroTo.RenderControl.Primes.ADrawItems() {Me.GeneratePrime}
    End Function
    Public Function GenerateSegment() As WeltaRia.ISegment Implements IComponent.GenerateSegment
        ' Coordinates are narrowed to Single with CSng.
        Dim NewLineSeg As New WeltaRia.LineSegment(CSng(Me.StartX), CSng(Me.StartY), CSng(Me.EndX), CSng(Me.EndY))
        Return NewLineSeg
    End Function
    Public Function GetAllPoints() As System.Collections.Generic.List(Of PointD) Implements IComponent.GetAllPoints
        Dim oList As New System.Collections.Generic.List(Of PointD)
        ' Always returns two points, start then end, and ComponentsMatch compares these lists.
        oList.Add(Me.StartPoint)
        oList.Add(Me.EndPoint)
        Return oList
    End Function
    Public Function GetIntersectionPoints(ByVal CompairComponent As IComponent) As System.Collections.Generic.List(Of PointD) Implements IComponent.GetIntersectionPoints
        Dim l As New System.Collections.Generic.List(Of PointD)(3)
        ' Only Line and Radius are handled here. Any other component type returns an empty list.
        Select Case CompairComponent.ComponentType
            Case ComponentTypes.Line
                'Check if Start or End or Any components endpoints are in the other line
                If Me.IsPointOnLine(CompairComponent.StartPoint) Then
                    l.Add(CompairComponent.StartPoint)
                ElseIf Me.IsPointOnLine(CompairComponent.EndPoint) Then
                    l.Add(CompairComponent.EndPoint)
                ElseIf CompairComponent.IsPointOnLine(Me.StartPoint) Then
                    l.Add(Me.StartPoint)
                ElseIf CompairComponent.IsPointOnLine(Me.EndPoint) Then
                    l.Add(Me.EndPoint)
                End If

                ' The computed crossing is tried only when no end lies on the other line. Touching
                ' or overlapping lines are answered by that one endpoint alone.
                If l.Count <= 0 Then
                    ' Find out if the intersection point exist on both lines

                    Dim Parallel As Boolean = False
                    If Me.IsPointOnLine(CompairComponent.StartPoint) AndAlso Me.IsPointOnLine(CompairComponent.EndPoint) Then
                        Parallel = True
                    ElseIf CompairComponent.IsPointOnLine(Me.StartPoint) AndAlso CompairComponent.IsPointOnLine(Me.EndPoint) Then
                        Parallel = True
                    End If

                    If Parallel = False Then    'If they are parallel they should of already been taken care of.

                        'Do not take this line of code to mean that the function is dividing by zero it is supposed to be like that!
                        Dim YInterceptRatio As Double
                        Dim IntersectionPoint As PointD

                        Dim Line1A As PointD = Me.StartPoint
                        Dim Line1B As PointD = Me.EndPoint
                        Dim Line2A As PointD = CompairComponent.StartPoint
                        Dim Line2B As PointD = CompairComponent.EndPoint
                        ' YInterceptRatio is the parameter t along this line where it crosses the
                        ' infinite line through the other component's ends, and the point is
                        ' Line1A plus t times this line's direction. For (0,0)-(2,2) against
                        ' (0,2)-(2,0), the numerator is -4 and the denominator is -8, so t is 0.5
                        ' and the point is (1,1). For parallel lines the denominator is 0, and
                        ' Double division then yields Infinity or NaN rather than an exception.
                        YInterceptRatio = ((Line2B.X - Line2A.X) * (Line1A.Y - Line2A.Y) - (Line2B.Y - Line2A.Y) * (Line1A.X - Line2A.X)) / ((Line2B.Y - Line2A.Y) * (Line1B.X - Line1A.X) - (Line2B.X - Line2A.X) * (Line1B.Y - Line1A.Y))
                        IntersectionPoint = New PointD(Line1A.X + (YInterceptRatio * (Line1B.X - Line1A.X)), Line1A.Y + (YInterceptRatio * (Line1B.Y - Line1A.Y)))


                        'Check if point already exist in list
                        Dim bAlreadyexist As Boolean = False

                        For Each nPt In l
                            If Math.Abs(nPt.X - IntersectionPoint.X) < 0.001 AndAlso Math.Abs(nPt.Y - IntersectionPoint.Y) < 0.001 Then
                                bAlreadyexist = True
                                Exit For
                            End If
                        Next

                        ' The candidate is kept only if IsPointOnLine accepts it for both
                        ' segments, which turns the infinite-line crossing into a segment
                        ' crossing. When t lies outside 0 to 1, the point falls off this line and
                        ' is rejected.
                        If bAlreadyexist = False AndAlso Me.IsPointOnLine(IntersectionPoint) AndAlso CompairComponent.IsPointOnLine(IntersectionPoint) Then
                            l.Add(IntersectionPoint)
                        End If
                    End If

                    'Check to see if match and if so replace with start or end points

                    For a As Integer = 0 To l.Count - 1
                        ' A computed point that PointsAreEqual matches to an end is replaced by
                        ' that end's exact value, so callers comparing with the ends get identical
                        ' coordinates rather than nearly equal ones.
                        If SharedLibrary.MathHelpers.PointsAreEqual(Me.StartPoint, l(a)) Then
                            l(a) = Me.StartPoint
                        ElseIf SharedLibrary.MathHelpers.PointsAreEqual(Me.EndPoint, l(a)) Then
                            l(a) = Me.EndPoint
                        ElseIf SharedLibrary.MathHelpers.PointsAreEqual(CompairComponent.StartPoint, l(a)) Then
                            l(a) = CompairComponent.StartPoint
                        ElseIf SharedLibrary.MathHelpers.PointsAreEqual(CompairComponent.EndPoint, l(a)) Then
                            l(a) = CompairComponent.EndPoint
                        End If
                    Next
                End If

                'Check to see if there are problens with duplcate points
                For a As Integer = 0 To l.Count - 1
                    For b As Integer = a + 1 To l.Count - 1
                        If SharedLibrary.MathHelpers.PointsAreEqual(l(a), l(b)) Then
                            l.RemoveAt(b)
                        End If
                    Next
                Next
            Case ComponentTypes.Radius
                ' Radius intersections are delegated to the RadiusComponent, passing this line as
                ' the argument.
                l.AddRange(DirectCast(CompairComponent, RadiusComponent).GetIntersectionPoints(Me))
        End Select
        Return l
    End Function
    Public Function GetIntersectionPoints(ByVal CompairComponents() As IComponent) As System.Collections.Generic.List(Of PointD) Implements IComponent.GetIntersectionPoints
        ' Concatenates each component's results in order, without removing points shared between
        ' components. An empty array gives an empty list.
        Dim l As New System.Collections.Generic.List(Of PointD)(3 * CompairComponents.Length)

        For Each Comp As IComponent In CompairComponents
            l.AddRange(Me.GetIntersectionPoints(Comp))
        Next

        Return l
    End Function
    Public Function IsPointOnLine(ByVal SourcePoint As PointD) As Boolean Implements IComponent.IsPointOnLine
        Dim Distance As Double
        ' An end within PointsAreEqual's tolerance counts at once. Any other point is projected
        ' onto the infinite line through the ends.
        If SharedLibrary.MathHelpers.PointsAreEqual(Me.StartPoint, SourcePoint) Or SharedLibrary.MathHelpers.PointsAreEqual(Me.EndPoint, SourcePoint) Then
            Return True
        Else
            'Get the normal on the line that its midpoint is the closest pain to the given point.
            Dim LineLength As Double = Me.EndPoint.DistanceTo(Me.StartPoint)
            ' U is SourcePoint's projection parameter, the dot product over the squared length.
            ' For (0,0)-(4,0) and the point (2,0.0005), U is 8/16 = 0.5, the closest point is
            ' (2,0), and the distance 0.0005 passes the 0.001 test. The point (5,0) also passes
            ' here, with U 1.25, so the direction checks below must reject it.
            Dim U As Double = (((SourcePoint.X - Me.StartPoint.X) * (Me.EndPoint.X - Me.StartPoint.X)) + ((SourcePoint.Y - Me.StartPoint.Y) * (Me.EndPoint.Y - Me.StartPoint.Y))) / (LineLength * LineLength)
            Dim ClostsPoint As New PointD(Me.StartPoint.X + (U * (Me.EndPoint.X - Me.StartPoint.X)), Me.StartPoint.Y + (U * (Me.EndPoint.Y - Me.StartPoint.Y)))
            Distance = SourcePoint.DistanceTo(ClostsPoint)

            If Distance < 0.001 Then
                'the point is on the line segment

                'Set up the slopes for my vectors

                Dim PointVector As VectorComponent = Me.GetVector
                Dim StartNormalVector As VectorComponent = Me.GetVector
                Dim StartPointVector As New VectorComponent
                Dim EndPointVector As New VectorComponent

                'Reverse my line vector so I can get the angle that the line would have to be at to go from the start point to the end
                StartNormalVector.Direction = StartNormalVector.Direction + Math.PI

                StartPointVector.GenerateFromStartPointEndPoint(Me.StartPoint, SourcePoint)
                EndPointVector.GenerateFromStartPointEndPoint(Me.EndPoint, SourcePoint)

                ' perform correction for 0 = 2PI

                If Math.Abs(PointVector.Direction - (Math.PI * 2)) < 0.001 Then
                    PointVector.Direction = 0
                End If
                If Math.Abs(StartNormalVector.Direction - (Math.PI * 2)) < 0.001 Then
                    StartNormalVector.Direction = 0
                End If
                If Math.Abs(StartPointVector.Direction - (Math.PI * 2)) < 0.001 Then
                    StartPointVector.Direction = 0
                End If
                If Math.Abs(EndPointVector.Direction - (Math.PI * 2)) < 0.001 Then
                    EndPointVector.Direction = 0
                End If

                ' Each end must see the point within a quarter turn, plus 0.0001, of the way
                ' toward the other end: the start-to-point direction near the line's direction,
                ' and the end-to-point direction near the reversed direction. For (5,0) on
                ' (0,0)-(4,0), the end-to-point direction is opposite the reversed line, so the
                ' test fails and the point counts as off the segment.
                If StartPointVector.AbsoluteDirection > (PointVector.AbsoluteDirection - (Math.PI / 2)) - 0.0001 AndAlso StartPointVector.AbsoluteDirection < (PointVector.AbsoluteDirection + (Math.PI / 2)) + 0.0001 AndAlso EndPointVector.AbsoluteDirection > (StartNormalVector.AbsoluteDirection - (Math.PI / 2)) - 0.0001 AndAlso EndPointVector.AbsoluteDirection < (StartNormalVector.AbsoluteDirection + (Math.PI / 2)) + 0.0001 Then
                    Return True
                End If

            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Builds a new vector on each call, so IsPointOnLine can change the Direction of the result
    ''' without touching the line.
    ''' </summary>
    Public Function GetVector() As VectorComponent 'So I can convert to a vector and do any stuff to it that I want
        Dim NewLineVector As New VectorComponent
        NewLineVector.GenerateFromStartPointEndPoint(Me.StartPoint, Me.EndPoint)
        Return NewLineVector
    End Function
    Public ReadOnly Property Direction() As Double
        Get
            Return PKLibrary.VectorComponent.GetDirection(Me.StartPoint, Me.EndPoint)
        End Get
    End Property
    Public ReadOnly Property AbsoluteDirection() As Double
        Get
            Return PKLibrary.VectorComponent.GetAbsoluteDirection(Me.StartPoint, Me.EndPoint)
        End Get
    End Property
    Public Function GetTransformedComponent(ByVal ConversionMatrix As Matrix) As IComponent Implements IComponent.GetTransformedComponent
        Return Me.GetTransformedComponent(ConversionMatrix, False)
    End Function
    Public Function GetTransformedComponent(ByVal ConversionMatrix As Matrix, ByVal FlipMatrix As Boolean) As IComponent Implements IComponent.GetTransformedComponent
        ' Works on a full copy, so ID, color and location survive. TransformPoints rewrites the
        ' PointF array in place, which is why the new ends are read back from Points, at single
        ' precision.
        Dim CopyLineComponent As New LineComponent(Me)
        Dim Points(1) As PointF
        Points(0) = Me.StartPoint.GeneratePointF
        Points(1) = Me.EndPoint.GeneratePointF

        ConversionMatrix.TransformPoints(Points)
        CopyLineComponent.StartPoint = New PointD(Points(0))
        CopyLineComponent.EndPoint = New PointD(Points(1))

        Return CopyLineComponent
    End Function
    Public Function GetPerpendicularNormalComponent(ByVal Magnitude As Double, ByVal Offset As Double) As LineComponent Implements IComponent.GetPerpendicularNormalComponent
        Dim CurrentVector As VectorComponent = Me.GetVector
        Dim NormalVector As New VectorComponent
        Dim OffsetVector As New VectorComponent

        ' The normal points a quarter turn one way from the line's direction, and the offset a
        ' quarter turn the other way. The start lies Offset units from MidPoint on one side, and
        ' the end lies Magnitude units back across, so Magnitude 3 with Offset 1 ends 2 units from
        ' the midpoint on the normal side.
        NormalVector.GenerateFromMagnitudeAndDirection(Magnitude, CurrentVector.Direction + (Math.PI / 2))
        OffsetVector.GenerateFromMagnitudeAndDirection(Offset, CurrentVector.Direction - (Math.PI / 2))

        Dim NewStartPoint As PointD = OffsetVector.GetDestinationPoint(Me.MidPoint)
        Dim NewEndPoint As PointD = NormalVector.GetDestinationPoint(NewStartPoint)

        ' Built with the two-point constructor, so color, location and ID are defaults rather than
        ' copies of this line's values.
        Return New LineComponent(NewStartPoint, NewEndPoint)

    End Function
    Public Function GetXAMLPathString() As String Implements IComponent.GetXAMLPathString
        ' Y is negated to match XAML's downward y axis, and numbers use three decimals in
        ' invariant culture, so (1.5,2)-(3,4) gives "M 1.500,-2.000 L 3.000,-4.000 ". The trailing
        ' space separates this text from the next segment's when strings are joined.
        Return "M " & Me.StartX.ToString("F3", Globalization.CultureInfo.InvariantCulture) & "," & (Me.StartY * -1).ToString("F3", Globalization.CultureInfo.InvariantCulture) & " L " & Me.EndX.ToString("F3", Globalization.CultureInfo.InvariantCulture) & "," & (Me.EndY * -1).ToString("F3", Globalization.CultureInfo.InvariantCulture) & " "
    End Function
    Public Function GetDXFPathString(ByVal LayerName As String) As String Implements IComponent.GetDXFPathString
        ' Builds a DXF LINE entity as group-code and value line pairs: 0 names the entity, 8 the
        ' layer, 62 the color index from Color2ACI, 10 and 20 the start X and Y, and 11 and 21 the
        ' end X and Y, with 100 subclass markers before the entity and line data. Coordinates use
        ' invariant culture with no fixed decimals, and unlike the XAML string, Y is not negated.
        Dim ACI As String
        Dim PathString As String

        'get color
        ACI = DorroTo.RenderControl.Primes.MyUtility.Color2ACI(Me.Color)

        'generate ACad statment
        PathString = " 0" & vbCrLf & "LINE" & vbCrLf & "100" & vbCrLf & "AcDbEntity" & vbCrLf & " 8" & vbCrLf & LayerName & vbCrLf & " 62" & vbCrLf & ACI & vbCrLf & "100" & vbCrLf & "AcDbLine" & vbCrLf & " 10" & vbCrLf & Me.StartX.ToString(Globalization.CultureInfo.InvariantCulture) & vbCrLf & " 20" & vbCrLf & Me.StartY.ToString(Globalization.CultureInfo.InvariantCulture) & vbCrLf & " 11" & vbCrLf & Me.EndX.ToString(Globalization.CultureInfo.InvariantCulture) & vbCrLf & " 21" & vbCrLf & Me.EndY.ToString(Globalization.CultureInfo.InvariantCulture) & vbCrLf

        Return PathString
    End Function
    Public Function Copy(ByVal SourceComponent As IComponent) As Boolean Implements IComponent.Copy
        ' Returns True only for a line source. For any other type, ID and location are still
        ' copied, but the geometry and styling stay as they were.
        Dim CompareValue As Boolean = False
        'Copy location stuff
        Me.ID = SourceComponent.ID
        Me.ComponentLocation = SourceComponent.ComponentLocation

        If SourceComponent.ComponentType = ComponentTypes.Line Then
            Dim NewComp As LineComponent = DirectCast(SourceComponent, LineComponent)
            Me.DefaultPrimeLineWidth = NewComp.DefaultPrimeLineWidth
            Me.DefaultPrimeLineStyle = NewComp.DefaultPrimeLineStyle
            Me.Color = NewComp.Color
            Me.KeepColorWhenSelected = NewComp.KeepColorWhenSelected
            ' The fields are assigned directly, so the points come across exactly as the source
            ' holds them.
            Me.oStartPoint = NewComp.StartPoint
            Me.oEndPoint = NewComp.EndPoint
            CompareValue = True
        End If
        Return CompareValue
    End Function
    Public Function CloneComponent() As IComponent Implements IComponent.CloneComponent
        Dim CloneItem As New LineComponent(Me)
        Return CloneItem
    End Function
    ''' <summary>
    ''' Always returns True and stores the point as given.
    ''' </summary>
    Public Function UpdateStartPoint(ByVal NewPoint As PointD) As Boolean Implements IComponent.UpdateStartPoint
        Me.StartPoint = NewPoint
        Return True
    End Function
    Public Function UpdateEndPoint(ByVal NewPont As PointD) As Boolean Implements IComponent.UpdateEndPoint
        Me.EndPoint = NewPont
        Return True
    End Function
    Public Function ComponentsMatch(ByVal oCompareComponent As IComponent) As Boolean Implements IComponent.ComponentsMatch
        Dim bReturn As Boolean = False

        ' A component never matches itself or Nothing, and only another line can match.
        If Me IsNot Nothing AndAlso oCompareComponent IsNot Nothing AndAlso Me IsNot oCompareComponent Then
            If oCompareComponent.ComponentType = ComponentTypes.Line Then
                Dim myPoints As List(Of PointD) = Me.GetAllPoints
                Dim rPoints As List(Of PointD) = oCompareComponent.GetAllPoints
                Dim fnd As New List(Of PointD)


                ' Each of this line's ends must equal some end of the other under PointsAreEqual,
                ' and direction is ignored, so (0,0)-(1,1) matches (1,1)-(0,0). The outer loop
                ' stops early only when the first end finds nothing.
                If myPoints.Count > 1 AndAlso myPoints.Count = rPoints.Count Then
                    For Each pnt1 As PointD In myPoints
                        For Each pnt2 In rPoints

                            If SharedLibrary.MathHelpers.PointsAreEqual(pnt1, pnt2) Then
                                fnd.Add(pnt2)
                                Exit For
                            End If
                        Next

                        If fnd.Count = 0 Then
                            Exit For
                        End If
                    Next

                    bReturn = (fnd.Count = myPoints.Count)
                End If
            End If
        End If

        Return bReturn
    End Function
    ' Determines if the point is on the line segment
    Public Function DoesPointSegmentLine(ByVal oPoint As PointD) As Boolean
        Dim bDoesPointInLine As Boolean = False

        If Me IsNot Nothing Then
            Dim oLineOrinetation As PKLibrary.LineComponent.LineComponentOrientations
            Dim nStartX As Double = Me.StartX
            Dim nStartY As Double = Me.StartY
            Dim nEndX As Double = Me.EndX
            Dim nEndY As Double = Me.EndY
            Dim nSlopeValue As Double = Me.SlopeValue
            Dim nYIntercept As Double = Me.YIntercept
            Dim nMYI As Double
            Dim nMXI As Double
            Dim nMinimum As Double
            Dim nMaximum As Double
            Dim bPassTest As Boolean = False

            ' Horizontal and vertical lines are tested by coordinate range, because SlopeValue is
            ' 0 for both. Sloped lines use the slope-intercept form.
            oLineOrinetation = Me.GetLineOrientation

            Select Case oLineOrinetation
                Case PKLibrary.LineComponent.LineComponentOrientations.Vertical, PKLibrary.LineComponent.LineComponentOrientations.Horizontal

                    ' For a vertical line, the point's X must be within 0.001 of the line, and
                    ' then its Y is checked against the Y range. On (2,0)-(2,5), the point (2,3)
                    ' passes, and so does (2,5.0005) through the tolerance.
                    If Math.Abs(nStartX - nEndX) < 0.001 Then

                        If Math.Abs(oPoint.X - nStartX) < 0.001 Then

                            If nStartY > nEndY Then
                                nMinimum = nEndY
                                nMaximum = nStartY
                            Else
                                nMinimum = nStartY
                                nMaximum = nEndY
                            End If

                            nMXI = oPoint.Y
                            bPassTest = True
                        End If
                    Else
                        If Math.Abs(nStartY - nEndY) < 0.001 Then

                            If Math.Abs(oPoint.Y - nStartY) < 0.001 Then
                                ' then my point is on my line
                                ' now the question is, "is it inside my line segment"

                                If nStartX > nEndX Then
                                    nMinimum = nEndX
                                    nMaximum = nStartX
                                Else
                                    nMinimum = nStartX
                                    nMaximum = nEndX
                                End If

                                nMXI = oPoint.X
                                bPassTest = True
                            End If
                        End If
                    End If

                    If bPassTest = True Then

                        If nMXI > nMinimum - 0.001 AndAlso nMXI < nMaximum + 0.001 Then
                            'the point is inside the line
                            bDoesPointInLine = True
                        End If
                    End If
                Case Else
                    ' nMYI is the line's Y at the point's X, and a point within 0.001 of it lies
                    ' on the infinite line.
                    nMYI = (nSlopeValue * oPoint.X) + nYIntercept

                    ' Containment then depends on PointD.CompareTo ranking the point strictly
                    ' between the two ends, in either order. Because the comparisons are strict, a
                    ' point that CompareTo ranks equal to an end is not counted.
                    If Math.Abs(oPoint.Y - nMYI) < 0.001 Then
                        ' then my point is on my line
                        ' now the question is, "is it inside my line segment", so I just test for the nears start point and end point

                        If oPoint.CompareTo(Me.StartPoint) > 0 AndAlso oPoint.CompareTo(Me.EndPoint) < 0 Then
                            bDoesPointInLine = True
                        ElseIf oPoint.CompareTo(Me.EndPoint) > 0 AndAlso oPoint.CompareTo(Me.StartPoint) < 0 Then
                            'both the above compare tests are to find if the point is inside the segment
                            bDoesPointInLine = True
                        End If
                    End If
            End Select
        End If

        Return bDoesPointInLine
    End Function
    Public Overrides Function GetSerialization(ByVal ForStandard As Boolean, ByVal ForHashCode As Boolean) As String
        Dim XMLDOc As New System.Text.StringBuilder
        ' The writer must be flushed and closed before the StringBuilder is read, or buffered text
        ' may be missing from the result.
        Dim xmlWriter As XmlWriter = XmlWriter.Create(XMLDOc, ZALDETIA.CommonLibrary.XmlSettingHelper.GetSettings)
        ' Only StartPoint, EndPoint, ComponentLocation and Color are written, each as a child
        ' element with a Value attribute. ID, KeepColorWhenSelected and the prime width and style
        ' are not part of the output.
        xmlWriter.WriteStartElement("LineComponent")

        'Primitives kinda
        xmlWriter.WriteStartElement("StartPoint")
        xmlWriter.WriteAttributeString("Value", SharedLibrary.DrawingHelpers.PointDToString(Me.oStartPoint, System.Globalization.CultureInfo.InvariantCulture))
        xmlWriter.WriteEndElement()

        'Primitives kinda
        xmlWriter.WriteStartElement("EndPoint")
        xmlWriter.WriteAttributeString("Value", SharedLibrary.DrawingHelpers.PointDToString(Me.oEndPoint, System.Globalization.CultureInfo.InvariantCulture))
        xmlWriter.WriteEndElement()

        'Primitives kinda
        xmlWriter.WriteStartElement("ComponentLocation")
        ' The location is stored as its integer value and the color as a signed ARGB integer, the
        ' forms LoadSerialization reads back with CInt.
        xmlWriter.WriteAttributeString("Value", CInt(Me.oComponentLocation).ToString)
        xmlWriter.WriteEndElement()

        'Primitives kinda
        xmlWriter.WriteStartElement("Color")
        xmlWriter.WriteAttributeString("Value", Me.oColor.ToArgb.ToString)
        xmlWriter.WriteEndElement()

        xmlWriter.WriteEndElement()
        xmlWriter.Flush()
        xmlWriter.Close()
        Return XMLDOc.ToString
    End Function

    Public Overrides Function LoadSerialization(ByVal ADPSerialization As String, ByVal CheckPKUpdate As Boolean) As String
        Dim xmlDoc As New XmlDocument
        ' With no resolver, the document is parsed without fetching external resources such as
        ' DTDs.
        xmlDoc.XmlResolver = Nothing

        xmlDoc.LoadXml(ADPSerialization)

        ' Delegates to the node overload with the document's root element.
        Return (LoadSerialization(xmlDoc.DocumentElement, CheckPKUpdate))

    End Function

    Public Overrides Function LoadSerialization(ByVal ADPNode As System.Xml.XmlNode, ByVal CheckPKUpdate As Boolean) As String
        ' The result is always the empty string. A root other than LineComponent leaves the
        ' instance unchanged, and child elements missing from the XML keep their current values.
        Dim strResult As String = ""

        'Check to ensure that it is the correct node type
        If ADPNode.Name = "LineComponent" Then

            'It's correct, load next child node in XmlNode
            For Each oNode As System.Xml.XmlNode In ADPNode.ChildNodes

                Dim strValue As String = ""

                ' A child without a Value attribute yields an empty string, which is passed on to
                ' ParsePointD as it is and which makes CInt throw for ComponentLocation and Color.
                If Not IsNothing(oNode.Attributes.Item("Value")) Then strValue = oNode.Attributes.Item("Value").Value

                Select Case oNode.Name
                    ' Fields are set directly and the location integer is converted to the enum by
                    ' assignment. Unknown element names are ignored.
                    Case "StartPoint" : Me.oStartPoint = SharedLibrary.DrawingHelpers.ParsePointD(strValue, System.Globalization.CultureInfo.InvariantCulture)
                    Case "EndPoint" : Me.oEndPoint = SharedLibrary.DrawingHelpers.ParsePointD(strValue, System.Globalization.CultureInfo.InvariantCulture)
                    Case "ComponentLocation" : Me.oComponentLocation = CInt(strValue)
                    Case "Color" : Me.oColor = Color.FromArgb(CInt(strValue))
                End Select
            Next
        End If

        Return strResult
    End Function


    ''' <summary>
    ''' The direction the line runs from start to end, as GetSlopeOrientation classifies it.
    ''' </summary>
    Public Enum SlopeOrientation
        PositiveXPositiveY
        PositiveXNegativeY
        NegativeXPostiveY
        NegativeXNegativeY
        ' Members the PK libraries name (appended).
        Negative = 7
        Positive = 8
    End Enum
    ''' <summary>
    ''' Classifies a line by its direction within the 0.001 tolerance, and DoesPointSegmentLine
    ''' chooses its test from this value.
    ''' </summary>
    Public Enum LineComponentOrientations
        NotSpecified
        Vertical
        Horizontal
        Sloped
    End Enum

End Class
