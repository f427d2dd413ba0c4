' Builds a profile outline from LineComponent and RadiusComponent pieces appended to oComponents,
' with one private GC_ routine per pairing of head edge and sill edge shape. Judging by the
' ComponentLocations each piece gets, the first word of a routine's name describes the Head edge
' and the second describes the Sill edge. Each routine derives its points from StartX, StartY,
' Width, FaceDimension and Radius. VectorComponent turns pairs of points into a direction and its
' reverse, which become the shared angles of neighbouring arcs. Pieces go into the list in loop
' order: left side, head, right side, sill. No routine clears oComponents first, so the caller
' must empty the list for a shape to stand alone.
Imports WeltaRia.PKLibrary.IPKSystem
Imports System.Drawing

Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits ASerializableADP

#Region " Protected Attributes "
#End Region

#Region "Built In Generate Componenets"

#Region "InvOgeeOutInvOgeeIn"

    ''' <summary>
    ''' Builds an inverted-ogee head and an inverted-ogee sill, each made of three Radius arcs,
    ''' joined by straight left and right sides, then moves the whole list vertically by the height
    ''' of two sill arcs. It needs Width/2 to be at most 2*Radius, since Math.Asin returns NaN above
    ''' that. It always returns True.
    ''' </summary>
    Private Function GC_InvOgeeOutInvOgeeIn() As Boolean

        Dim GoodToGo As Boolean
        GoodToGo = False

        Dim SplayLeft As Double
        Dim SplayRight As Double
        Dim LeftSplayWidth As Double
        Dim RightSplayWidth As Double

        'Bottom Defaults
        LeftSplayWidth = Math.Cos(Math.Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)
        RightSplayWidth = Math.Cos(Math.Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)

        ' LeftSplayWidth works out to sqrt((2R)^2 - (W/2)^2), the rise that puts the middle point
        ' exactly 2*Radius from each outer point. With Width 10, Radius 5, FaceDimension 20 and
        ' StartX = StartY = 0, the rise is 10*cos(asin(0.5)) = 8.66, giving the points (0,15),
        ' (5,23.66) and (10,15). The outer points sit one Radius short of StartY+FaceDimension.
        Dim LeftSplayStartPoint As New PointD(StartX, StartY + (FaceDimension) - (Radius))
        Dim LeftSplayEndPoint As New PointD(StartX + (Width / 2), LeftSplayStartPoint.Y + LeftSplayWidth)
        Dim RightSplayEndPoint As New PointD(StartX + Width, StartY + (FaceDimension) - (Radius))

        Dim BottomVectorBottom As VectorComponent
        BottomVectorBottom = New VectorComponent
        ' Arcs of Radius around two points 2*Radius apart touch only on the line joining them, so
        ' one arc ends on this direction and the next starts on its reverse. SplayLeft is read
        ' first, then Direction is turned by PI and AbsoluteDirection is read again to get
        ' SplayRight.
        BottomVectorBottom.GenerateFromStartPointEndPoint(LeftSplayStartPoint, LeftSplayEndPoint)
        SplayLeft = BottomVectorBottom.AbsoluteDirection
        BottomVectorBottom.Direction += Math.PI
        SplayRight = BottomVectorBottom.AbsoluteDirection

        Dim BottomVectorTop As VectorComponent
        BottomVectorTop = New VectorComponent
        ' This repeats the same pairing from the right point toward the middle point.
        ' TopSplayScribeRod points inward and TopSplayBottom points back out, and these are used
        ' by the middle and right head arcs.
        BottomVectorTop.GenerateFromStartPointEndPoint(RightSplayEndPoint, LeftSplayEndPoint)
        Dim TopSplayScribeRod As Double = BottomVectorTop.AbsoluteDirection
        BottomVectorTop.Direction += Math.PI
        Dim TopSplayBottom As Double = BottomVectorTop.AbsoluteDirection

        'Top Defaults
        LeftSplayWidth = Math.Cos(Math.Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)
        RightSplayWidth = Math.Cos(Math.Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)

        ' The sill repeats the head layout at StartY - Radius instead of one Radius before the
        ' face end. With the numbers above, the points are (0,-5), (5,3.66) and (10,-5).
        Dim LeftSplayTopPosition As New PointD(StartX, StartY - (Radius))
        Dim LeftSplayEndPositionTop As New PointD(StartX + (Width / 2), LeftSplayTopPosition.Y + LeftSplayWidth)
        Dim RightTopEndPosition As New PointD(StartX + Width, StartY - (Radius))

        Dim TopVector As VectorComponent
        TopVector = New VectorComponent
        ' Gives the direction pair shared by the left and middle sill arcs.
        TopVector.GenerateFromStartPointEndPoint(LeftSplayTopPosition, LeftSplayEndPositionTop)
        Dim BottomSplayScribeRod As Double = TopVector.AbsoluteDirection
        TopVector.Direction += Math.PI
        Dim BottomSplayTop As Double = TopVector.AbsoluteDirection

        Dim RightSplay As VectorComponent
        RightSplay = New VectorComponent
        ' Gives the direction pair shared by the right and middle sill arcs. The sill arcs use
        ' these in right-to-left order.
        RightSplay.GenerateFromStartPointEndPoint(RightTopEndPosition, LeftSplayEndPositionTop)
        Dim ScribeRod As Double = RightSplay.AbsoluteDirection
        RightSplay.Direction += Math.PI
        Dim Top As Double = RightSplay.AbsoluteDirection


        'Build Composite Components

        'Left Side
        Me.oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + FaceDimension), ComponentLocations.LeftSide, False))

        ' The head arcs run left to right: PI/2 to SplayLeft, then SplayRight to TopSplayBottom,
        ' then TopSplayScribeRod to PI/2. Each arc therefore begins on the reverse of the
        ' direction where the previous one ended.
        Me.oComponents.Add(New RadiusComponent(Radius, LeftSplayStartPoint, (Math.PI / 2), SplayLeft, ComponentLocations.Head))
        Me.oComponents.Add(New RadiusComponent(Radius, LeftSplayEndPoint, SplayRight, TopSplayBottom, ComponentLocations.Head))
        Me.oComponents.Add(New RadiusComponent(Radius, RightSplayEndPoint, TopSplayScribeRod, (Math.PI / 2), ComponentLocations.Head))

        'Right Side
        Me.oComponents.Add(New LineComponent(New PointD(StartX + Width, StartY + FaceDimension), New PointD(StartX + Width, StartY), ComponentLocations.RightSide, False))

        ' The sill arcs continue the loop from the bottom of the right side back toward (StartX,
        ' StartY), so they are added right, middle, left.
        Me.oComponents.Add(New RadiusComponent(Radius, RightTopEndPosition, (Math.PI / 2), ScribeRod, ComponentLocations.Sill))
        Me.oComponents.Add(New RadiusComponent(Radius, LeftSplayEndPositionTop, Top, BottomSplayTop, ComponentLocations.Sill))
        Me.oComponents.Add(New RadiusComponent(Radius, LeftSplayTopPosition, BottomSplayScribeRod, (Math.PI / 2), ComponentLocations.Sill))

        Dim TotalOffset As Double = 0

        ' Sums the absolute radius-box heights of the entries at Components.Count - 1 and
        ' Components.Count - 2 in oComponents. CType raises InvalidCastException if either entry
        ' is not a RadiusComponent.
        TotalOffset += Math.Abs(CType(Me.oComponents.Item(Me.Components.Count - 1), RadiusComponent).GetRadiusBox.Height)
        TotalOffset += Math.Abs(CType(Me.oComponents.Item(Me.Components.Count - 2), RadiusComponent).GetRadiusBox.Height)


        ' Every entry in oComponents is translated from (0,0) to (0,TotalOffset), including any
        ' that were in the list before this call.
        For Each oElement In Me.oComponents
            oElement.Translate(New PointD(0, 0), New PointD(0, TotalOffset))
        Next

        ' The result is True whatever the inputs were.
        Return True

    End Function
#End Region

#Region "InvOgeeOutRectIn"

    ''' <summary>
    ''' Builds the same three-arc inverted-ogee head as above but closes it with a straight sill at
    ''' StartY. Nothing is shifted, because the straight sill already starts at StartY. It always
    ''' returns True.
    ''' </summary>
    Private Function GC_InvOgeeOutRectIn() As Boolean

        Dim GoodToGo As Boolean
        GoodToGo = False

        Dim SplayLeft As Double
        Dim SplayRight As Double
        Dim LeftSplayWidth As Double
        Dim RightSplayWidth As Double

        'Bottom Defaults
        LeftSplayWidth = Math.Cos(Math.Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)
        RightSplayWidth = Math.Cos(Math.Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)

        ' These are the same head points and direction pairs as in GC_InvOgeeOutInvOgeeIn. With
        ' Width 10, Radius 5 and FaceDimension 20, they are (0,15), (5,23.66) and (10,15).
        Dim LeftSplayStartPoint As New PointD(StartX, StartY + (FaceDimension) - (Radius))
        Dim LeftSplayEndPoint As New PointD(StartX + (Width / 2), LeftSplayStartPoint.Y + LeftSplayWidth)
        Dim RightSplayEndPoint As New PointD(StartX + Width, StartY + (FaceDimension) - (Radius))


        Dim BottomVectorBottom As VectorComponent
        BottomVectorBottom = New VectorComponent
        BottomVectorBottom.GenerateFromStartPointEndPoint(LeftSplayStartPoint, LeftSplayEndPoint)
        SplayLeft = BottomVectorBottom.AbsoluteDirection
        BottomVectorBottom.Direction += Math.PI
        SplayRight = BottomVectorBottom.AbsoluteDirection

        Dim BottomVectorTop As VectorComponent
        BottomVectorTop = New VectorComponent
        BottomVectorTop.GenerateFromStartPointEndPoint(RightSplayEndPoint, LeftSplayEndPoint)
        Dim TopSplayScribeRod As Double = BottomVectorTop.AbsoluteDirection
        BottomVectorTop.Direction += Math.PI
        Dim TopSplayBottom As Double = BottomVectorTop.AbsoluteDirection


        'Build Composite Components

        'Left Side
        Me.oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + FaceDimension), ComponentLocations.LeftSide, False))


        ' Three head arcs link the top of the left side to the top of the right side, using the
        ' shared direction pairs so each joint lies on the line between neighbouring points.
        Me.oComponents.Add(New RadiusComponent(Radius, LeftSplayStartPoint, (Math.PI / 2), SplayLeft, ComponentLocations.Head))
        Me.oComponents.Add(New RadiusComponent(Radius, LeftSplayEndPoint, SplayRight, TopSplayBottom, ComponentLocations.Head))
        Me.oComponents.Add(New RadiusComponent(Radius, RightSplayEndPoint, TopSplayScribeRod, (Math.PI / 2), ComponentLocations.Head))

        'Right Side
        Me.oComponents.Add(New LineComponent(New PointD(StartX + Width, StartY + FaceDimension), New PointD(StartX + Width, StartY), ComponentLocations.RightSide, False))

        ' The sill line runs from the foot of the right side back to (StartX, StartY), which
        ' closes the loop at the start of the left side.
        Me.oComponents.Add(New LineComponent(New PointD(StartX + Width, StartY), New PointD(StartX, StartY), ComponentLocations.Sill, False))

        Return True

    End Function
#End Region

#Region "RectOutInvOgeeIn"

    ''' <summary>
    ''' Builds a straight head with an inverted-ogee sill. The sill arcs are measured first, and
    ''' every point and side is then pushed by their combined box height instead of translating the
    ''' list afterwards. It always returns True.
    ''' </summary>
    Private Function GC_RectOutInvOgeeIn() As Boolean

        Dim GoodToGo As Boolean
        GoodToGo = False

        Dim SplayLeft As Double
        Dim SplayRight As Double
        Dim LeftSplayWidth As Double
        Dim RightSplayWidth As Double

        'Bottom Defaults
        LeftSplayWidth = Math.Cos(Math.Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)
        RightSplayWidth = Math.Cos(Math.Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)

        ' The sill points sit at StartY - Radius, with the middle point one rise further along Y.
        ' With Width 10 and Radius 5, they are (0,-5), (5,3.66) and (10,-5).
        Dim LeftSplayTopPosition As New PointD(StartX, StartY - (Radius))
        Dim LeftSplayEndPositionTop As New PointD(StartX + (Width / 2), LeftSplayTopPosition.Y + LeftSplayWidth)
        Dim RightTopEndPosition As New PointD(StartX + Width, StartY - (Radius))

        Dim TopVector As VectorComponent
        TopVector = New VectorComponent
        ' These are the direction pair for the left and middle sill arcs; the next vector gives
        ' the pair for the right and middle arcs.
        TopVector.GenerateFromStartPointEndPoint(LeftSplayTopPosition, LeftSplayEndPositionTop)
        Dim BottomSplayScribeRod As Double = TopVector.AbsoluteDirection
        TopVector.Direction += Math.PI
        Dim BottomSplayTop As Double = TopVector.AbsoluteDirection

        Dim RightSplay As VectorComponent
        RightSplay = New VectorComponent
        RightSplay.GenerateFromStartPointEndPoint(RightTopEndPosition, LeftSplayEndPositionTop)
        Dim ScribeRod As Double = RightSplay.AbsoluteDirection
        RightSplay.Direction += Math.PI
        Dim Top As Double = RightSplay.AbsoluteDirection

        Dim HeightToIncrease As Double
        Dim HeightToIncreaseOne As Double
        Dim HeightToIncreaseTwo As Double

        ' These two arcs are built only to read their radius boxes and are never added to
        ' oComponents.
        Dim TestSplay As New RadiusComponent(Radius, RightTopEndPosition, (Math.PI / 2), ScribeRod, ComponentLocations.Sill)
        HeightToIncreaseOne = Math.Abs(TestSplay.GetRadiusBox.Height)

        Dim TestSplayTwo As New RadiusComponent(Radius, LeftSplayEndPositionTop, Top, BottomSplayTop, ComponentLocations.Sill)
        Dim RadiusBox As New RectangleF
        RadiusBox = TestSplayTwo.GetRadiusBox
        HeightToIncreaseTwo = Math.Abs(RadiusBox.Height)

        ' HeightToIncrease is the sum of the absolute heights of the right and middle sill arc
        ' boxes. Every Y below is offset by this amount, so the sill profile and the sides move
        ' together.
        HeightToIncrease = HeightToIncreaseOne + HeightToIncreaseTwo

        ' The three sill points are shifted after the test arcs have been measured, so the
        ' measurement uses the unshifted positions.
        LeftSplayTopPosition.Y += HeightToIncrease
        LeftSplayEndPositionTop.Y += HeightToIncrease
        RightTopEndPosition.Y += HeightToIncrease


        'Build Composite Components


        'Left Side
        Me.oComponents.Add(New LineComponent(New PointD(StartX, StartY + HeightToIncrease), New PointD(StartX, (StartY + FaceDimension) + HeightToIncrease), ComponentLocations.LeftSide, False))

        ' The head is a single line across the top of both sides at StartY + FaceDimension +
        ' HeightToIncrease.
        Me.oComponents.Add(New LineComponent(New PointD(StartX, (StartY + FaceDimension) + HeightToIncrease), New PointD(StartX + Width, (StartY + FaceDimension) + HeightToIncrease), ComponentLocations.Head, False))

        'Right Side
        Me.oComponents.Add(New LineComponent(New PointD(StartX + Width, (StartY + FaceDimension) + HeightToIncrease), New PointD(StartX + Width, StartY + HeightToIncrease), ComponentLocations.RightSide, False))

        ' The sill arcs are added right to left from the shifted points, ending at the shifted
        ' left point.
        Me.oComponents.Add(New RadiusComponent(Radius, RightTopEndPosition, (Math.PI / 2), ScribeRod, ComponentLocations.Sill))
        Me.oComponents.Add(New RadiusComponent(Radius, LeftSplayEndPositionTop, Top, BottomSplayTop, ComponentLocations.Sill))
        Me.oComponents.Add(New RadiusComponent(Radius, LeftSplayTopPosition, BottomSplayScribeRod, (Math.PI / 2), ComponentLocations.Sill))

        Return True

    End Function
#End Region

#Region "OgeeOutInvOgeeIn"

    ''' <summary>
    ''' Builds an ogee head, with its arcs bulging the opposite way to the inverted form, together
    ''' with an inverted-ogee sill. Both profiles and the sides are shifted by the measured height
    ''' of two sill arcs. It always returns True.
    ''' </summary>
    Private Function GC_OgeeOutInvOgeeIn() As Boolean

        Dim GoodToGo As Boolean
        GoodToGo = False

        Dim SplayLeft As Double
        Dim SplayRight As Double
        Dim LeftSplayWidth As Double
        Dim RightSplayWidth As Double

        'Bottom Defaults
        LeftSplayWidth = Math.Cos(Math.Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)
        RightSplayWidth = Math.Cos(Math.Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)

        ' The head points are mirrored. The outer points sit one Radius past the face end and the
        ' middle point is the rise before them. With Width 10, Radius 5 and FaceDimension 20, they
        ' are (0,25), (5,16.34) and (10,25).
        Dim LeftSplayEndPosition As New PointD(StartX, (StartY + FaceDimension) + (Radius))
        Dim LeftSplayEndPositionTop As New PointD(StartX + (Width / 2), LeftSplayEndPosition.Y - LeftSplayWidth)
        Dim RightSplayEndPosition As New PointD(StartX + Width, (StartY + FaceDimension) + (Radius))

        Dim BottomVector As VectorComponent
        BottomVector = New VectorComponent
        ' reverseBottomSplay points from the left head point to the middle one, and BottomSplay is
        ' its reverse. These are used as the joint between the first and second head arcs.
        BottomVector.GenerateFromStartPointEndPoint(LeftSplayEndPosition, LeftSplayEndPositionTop)
        Dim reverseBottomSplay As Double = BottomVector.AbsoluteDirection
        BottomVector.Direction += Math.PI
        Dim BottomSplay As Double = BottomVector.AbsoluteDirection

        Dim RightSplay As VectorComponent
        RightSplay = New VectorComponent
        ' ReverseRightSplay and RightBottomSplay give the joint between the middle and right head
        ' arcs.
        RightSplay.GenerateFromStartPointEndPoint(RightSplayEndPosition, LeftSplayEndPositionTop)
        Dim ReverseRightSplay As Double = RightSplay.AbsoluteDirection
        RightSplay.Direction += Math.PI
        Dim RightBottomSplay As Double = RightSplay.AbsoluteDirection


        'Top Defaults
        LeftSplayWidth = Math.Cos(Math.Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)
        RightSplayWidth = Math.Cos(Math.Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)

        ' The sill points use the same layout as the other inverted-ogee sills, at StartY -
        ' Radius.
        Dim LeftSplayTopPosition As New PointD(StartX, StartY - (Radius))
        Dim LeftSplayEndPositionTopEnd As New PointD(StartX + (Width / 2), LeftSplayTopPosition.Y + LeftSplayWidth)
        Dim RightSplayTopEndPosition As New PointD(StartX + Width, StartY - (Radius))

        Dim TopBottomVector As VectorComponent
        TopBottomVector = New VectorComponent
        TopBottomVector.GenerateFromStartPointEndPoint(LeftSplayTopPosition, LeftSplayEndPositionTopEnd)
        Dim BottomSplayScribe As Double = TopBottomVector.AbsoluteDirection
        TopBottomVector.Direction += Math.PI
        Dim BottomSplayTop As Double = TopBottomVector.AbsoluteDirection

        Dim TopRightSplay As VectorComponent
        TopRightSplay = New VectorComponent
        TopRightSplay.GenerateFromStartPointEndPoint(RightSplayTopEndPosition, LeftSplayEndPositionTopEnd)
        Dim ScribeRod As Double = TopRightSplay.AbsoluteDirection
        TopRightSplay.Direction += Math.PI
        Dim Top As Double = TopRightSplay.AbsoluteDirection


        Dim HeightToIncrease As Double
        Dim HeightToIncreaseOne As Double
        Dim HeightToIncreaseTwo As Double

        ' These arcs are built only for measurement. The sum of their box heights becomes the
        ' shift applied to both point sets.
        Dim TestSplay As New RadiusComponent(Radius, RightSplayTopEndPosition, (Math.PI / 2), ScribeRod, ComponentLocations.Sill)
        HeightToIncreaseOne = Math.Abs(TestSplay.GetRadiusBox.Height)

        Dim TestSplayTwo As New RadiusComponent(Radius, LeftSplayEndPositionTopEnd, Top, BottomSplayTop, ComponentLocations.Sill)
        Dim RadiusBox As New RectangleF
        RadiusBox = TestSplayTwo.GetRadiusBox
        HeightToIncreaseTwo = Math.Abs(RadiusBox.Height)

        HeightToIncrease = HeightToIncreaseOne + HeightToIncreaseTwo

        ' Both the sill points and the head points are moved, so the head stays FaceDimension away
        ' from the sill.
        LeftSplayTopPosition.Y += HeightToIncrease
        LeftSplayEndPositionTopEnd.Y += HeightToIncrease
        RightSplayTopEndPosition.Y += HeightToIncrease

        LeftSplayEndPosition.Y += HeightToIncrease
        LeftSplayEndPositionTop.Y += HeightToIncrease
        RightSplayEndPosition.Y += HeightToIncrease

        'Build Composite Components


        'Left Side
        Me.oComponents.Add(New LineComponent(New PointD(StartX, StartY + HeightToIncrease), New PointD(StartX, (StartY + FaceDimension) + HeightToIncrease), ComponentLocations.LeftSide, False))

        ' The head arcs start and end at 3*PI/2 instead of PI/2, which matches the outer points
        ' lying one Radius past the side ends rather than before them.
        Me.oComponents.Add(New RadiusComponent(Radius, LeftSplayEndPosition, (3 * Math.PI) / 2, reverseBottomSplay, ComponentLocations.Head))
        Me.oComponents.Add(New RadiusComponent(Radius, LeftSplayEndPositionTop, BottomSplay, RightBottomSplay, ComponentLocations.Head))
        Me.oComponents.Add(New RadiusComponent(Radius, RightSplayEndPosition, ReverseRightSplay, (3 * Math.PI) / 2, ComponentLocations.Head))

        'Right Side
        Me.oComponents.Add(New LineComponent(New PointD(StartX + Width, (StartY + FaceDimension) + HeightToIncrease), New PointD(StartX + Width, StartY + HeightToIncrease), ComponentLocations.RightSide, False))

        ' The sill arcs run right to left from the shifted sill points, as in the other
        ' inverted-ogee sills.
        Me.oComponents.Add(New RadiusComponent(Radius, RightSplayTopEndPosition, (Math.PI / 2), ScribeRod, ComponentLocations.Sill))
        Me.oComponents.Add(New RadiusComponent(Radius, LeftSplayEndPositionTopEnd, Top, BottomSplayTop, ComponentLocations.Sill))
        Me.oComponents.Add(New RadiusComponent(Radius, LeftSplayTopPosition, BottomSplayScribe, (Math.PI / 2), ComponentLocations.Sill))

        Return True

    End Function
#End Region

#Region "InvOgeeOutOgeeIn"

    ''' <summary>
    ''' Builds an inverted-ogee head with an ogee sill. The sill points sit one Radius past StartY
    ''' and the middle sill point is pulled back by the rise. Nothing is shifted, and the routine
    ''' always returns True.
    ''' </summary>
    Private Function GC_InvOgeeOutOgeeIn() As Boolean

        Dim GoodToGo As Boolean
        GoodToGo = False

        Dim SplayLeft As Double
        Dim SplayRight As Double
        Dim LeftSplayWidth As Double
        Dim RightSplayWidth As Double


        'Bottom Defaults
        LeftSplayWidth = Math.Cos(Math.Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)
        RightSplayWidth = Math.Cos(Math.Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)

        ' These are the same head points as in GC_InvOgeeOutInvOgeeIn. With Width 10, Radius 5 and
        ' FaceDimension 20, they are (0,15), (5,23.66) and (10,15).
        Dim LeftSplayStartPoint As New PointD(StartX, StartY + (FaceDimension) - (Radius))
        Dim LeftSplayEndPoint As New PointD(StartX + (Width / 2), LeftSplayStartPoint.Y + LeftSplayWidth)
        Dim RightSplayEndPoint As New PointD(StartX + Width, StartY + (FaceDimension) - (Radius))

        Dim BottomVectorBottom As VectorComponent
        BottomVectorBottom = New VectorComponent
        BottomVectorBottom.GenerateFromStartPointEndPoint(LeftSplayStartPoint, LeftSplayEndPoint)
        SplayLeft = BottomVectorBottom.AbsoluteDirection
        BottomVectorBottom.Direction += Math.PI
        SplayRight = BottomVectorBottom.AbsoluteDirection

        Dim BottomVectorTop As VectorComponent
        BottomVectorTop = New VectorComponent
        BottomVectorTop.GenerateFromStartPointEndPoint(RightSplayEndPoint, LeftSplayEndPoint)
        Dim TopSplayScribeRod As Double = BottomVectorTop.AbsoluteDirection
        BottomVectorTop.Direction += Math.PI
        Dim TopSplayBottom As Double = BottomVectorTop.AbsoluteDirection


        'Top Defaults
        LeftSplayWidth = Math.Cos(Math.Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)
        RightSplayWidth = Math.Cos(Math.Asin((Width / 2) / (Radius + Radius))) * (Radius + Radius)

        ' The sill points are mirrored. With the same numbers, they are (0,5), (5,-3.66) and
        ' (10,5).
        Dim LeftSplayEndPositionTopEnd As New PointD(StartX, StartY + (Radius))
        Dim LeftSplayEndPositionTop As New PointD(StartX + (Width / 2), LeftSplayEndPositionTopEnd.Y - LeftSplayWidth)
        Dim RightSplayEndPositionTopEnd As New PointD(StartX + Width, StartY + (Radius))


        Dim BottomVectorBottomTop As VectorComponent
        BottomVectorBottomTop = New VectorComponent
        ' SplayLeftTop runs from the left sill point to the middle one, and SplayRightTop is its
        ' reverse. These form the joint between the left and middle sill arcs.
        BottomVectorBottomTop.GenerateFromStartPointEndPoint(LeftSplayEndPositionTopEnd, LeftSplayEndPositionTop)
        Dim SplayLeftTop As Double = BottomVectorBottomTop.AbsoluteDirection
        BottomVectorBottomTop.Direction += Math.PI
        Dim SplayRightTop As Double = BottomVectorBottomTop.AbsoluteDirection

        Dim BottomVectorTopTop As VectorComponent
        BottomVectorTopTop = New VectorComponent
        ' These form the joint between the right and middle sill arcs.
        BottomVectorTopTop.GenerateFromStartPointEndPoint(RightSplayEndPositionTopEnd, LeftSplayEndPositionTop)
        Dim TopSplayScribeRodTop As Double = BottomVectorTopTop.AbsoluteDirection
        BottomVectorTopTop.Direction += Math.PI
        Dim TopSplayBottomTop As Double = BottomVectorTopTop.AbsoluteDirection

        'Build Composite Components

        'Left Side
        Me.oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + FaceDimension), ComponentLocations.LeftSide, False))

        ' The head arcs use the same angle chain as in the inverted-ogee head above.
        Me.oComponents.Add(New RadiusComponent(Radius, LeftSplayStartPoint, (Math.PI / 2), SplayLeft, ComponentLocations.Head))
        Me.oComponents.Add(New RadiusComponent(Radius, LeftSplayEndPoint, SplayRight, TopSplayBottom, ComponentLocations.Head))
        Me.oComponents.Add(New RadiusComponent(Radius, RightSplayEndPoint, TopSplayScribeRod, (Math.PI / 2), ComponentLocations.Head))

        'Right Side
        Me.oComponents.Add(New LineComponent(New PointD(StartX + Width, StartY + FaceDimension), New PointD(StartX + Width, StartY), ComponentLocations.RightSide, False))

        ' The sill arcs run right to left and begin and end at 3*PI/2, the mirror of the PI/2 ends
        ' used where the sill points sit before StartY.
        Me.oComponents.Add(New RadiusComponent(Radius, RightSplayEndPositionTopEnd, (3 * Math.PI) / 2, TopSplayScribeRodTop, ComponentLocations.Sill))
        Me.oComponents.Add(New RadiusComponent(Radius, LeftSplayEndPositionTop, TopSplayBottomTop, SplayRightTop, ComponentLocations.Sill))
        Me.oComponents.Add(New RadiusComponent(Radius, LeftSplayEndPositionTopEnd, SplayLeftTop, (3 * Math.PI) / 2, ComponentLocations.Sill))
        Return True
    End Function
#End Region

#Region "HalfOgeeOutHalfOgeeIn"

    ''' <summary>
    ''' Builds a two-arc half ogee on both head and sill, rising across the full Width in a
    ''' direction set by Facing. The routine returns True only when Facing is Left or Right and a
    ''' usable splay is found.
    ''' </summary>
    Private Function GC_HalfOgeeOutHalfOgeeIn() As Boolean

        Dim GoodToGo As Boolean
        GoodToGo = False

        ' Only FacingTypes.Left and FacingTypes.Right are handled. Any other value adds nothing
        ' and returns False.
        Select Case Facing
            'Case Facing Left
            Case FacingTypes.Left

                'Left Splay
                Dim Splay As Double = (Math.Cos(Math.Asin((Width) / (Radius + Radius))) * (Radius + Radius))

                ' The splay uses the full Width: Splay = sqrt((2R)^2 - W^2), which needs Width <=
                ' 2*Radius. For example, Width 8 and Radius 5 give 10*cos(asin(0.8)) = 6, while
                ' Width 12 with Radius 5 gives NaN.
                If (Double.IsNaN(Splay)) Then
                    ' The formula is re-evaluated after the request and reads Radius again, so a
                    ' Radius changed by the request is picked up. If the result is still NaN, the
                    ' routine returns False before anything is added.
                    Me.OnDefaultPropertyRequested(ExtendedMeasurementTypes.Radius)
                    Splay = Math.Cos(Math.Asin((Width) / (Radius + Radius))) * (Radius + Radius)
                    If (Double.IsNaN(Splay)) Then
                        Return False
                    End If

                End If
                'Top
                Dim HalfOgeeOutTopRight As New PointD(StartX, StartY + FaceDimension + Radius)
                ' The two head points are 2*Radius apart. With Width 8, Radius 5, FaceDimension 20
                ' and the origin at StartX = StartY = 0, they are (0,25) and (8,19), which are
                ' sqrt(64+36) = 10 apart.
                Dim HalfOgeeOutTopLeft As New PointD(StartX + Width, HalfOgeeOutTopRight.Y - Splay)

                ' HalfOgeeOutTopScribe points from the left head point to the right one, and
                ' HalfOgeeOutTopSplay is the reverse. These are used as the joint between the two
                ' head arcs.
                Dim HalfOgeeOutTopVector As New VectorComponent
                HalfOgeeOutTopVector.GenerateFromStartPointEndPoint(HalfOgeeOutTopRight, HalfOgeeOutTopLeft)
                Dim HalfOgeeOutTopScribe As Double = HalfOgeeOutTopVector.AbsoluteDirection
                HalfOgeeOutTopVector.Direction += Math.PI
                Dim HalfOgeeOutTopSplay As Double = HalfOgeeOutTopVector.AbsoluteDirection

                'Bottom
                Dim HalfOgeeOutBottomRight As New PointD(StartX, StartY + Radius)
                ' The sill pair mirrors the head pair at StartY + Radius. With the numbers above,
                ' it is (0,5) and (8,-1).
                Dim HalfOgeeOutBottomLeft As New PointD(StartX + Width, HalfOgeeOutBottomRight.Y - Splay)
                Dim HalfOgeeOutBottomVector As New VectorComponent
                HalfOgeeOutBottomVector.GenerateFromStartPointEndPoint(HalfOgeeOutBottomRight, HalfOgeeOutBottomLeft)
                Dim HalfOgeeOutBottomScribe As Double = HalfOgeeOutBottomVector.AbsoluteDirection
                HalfOgeeOutBottomVector.Direction += Math.PI
                Dim HalfOgeeOutBottomSplay As Double = HalfOgeeOutBottomVector.AbsoluteDirection

                'Build Composite Components
                'Left Side
                Me.oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + FaceDimension), ComponentLocations.LeftSide, False))

                ' The head's left arc starts at 3*PI/2 and its right arc ends at PI/2, so the two
                ' ends of the half ogee face opposite ways.
                Me.oComponents.Add(New RadiusComponent(Radius, HalfOgeeOutTopRight, (3 * Math.PI) / 2, HalfOgeeOutTopScribe, ComponentLocations.Head))
                Me.oComponents.Add(New RadiusComponent(Radius, HalfOgeeOutTopLeft, HalfOgeeOutTopSplay, (Math.PI / 2), ComponentLocations.Head))

                ' These duplicate arcs are never added. They exist only so their EndPoint and
                ' StartPoint can place the right side, whose ends are offset by Splay and so are
                ' not at StartY and StartY+FaceDimension.
                Dim HalfOgeeOutTop As New RadiusComponent(Radius, HalfOgeeOutTopLeft, HalfOgeeOutTopSplay, (Math.PI / 2), ComponentLocations.Head)
                Dim HalfOgeeOutBottomTwo As New RadiusComponent(Radius, HalfOgeeOutBottomLeft, (Math.PI / 2), HalfOgeeOutBottomSplay, ComponentLocations.Sill)
                ' The right side runs from the end of the head's right arc to the start of the
                ' sill's right arc, so its length depends on Splay as well as FaceDimension.
                Me.oComponents.Add(New LineComponent(HalfOgeeOutTop.EndPoint, HalfOgeeOutBottomTwo.StartPoint, ComponentLocations.RightSide, False))

                ' The sill arcs run from the right point back to the left one, which closes the
                ' loop at the foot of the left side.
                Me.oComponents.Add(New RadiusComponent(Radius, HalfOgeeOutBottomLeft, (Math.PI / 2), HalfOgeeOutBottomSplay, ComponentLocations.Sill))
                Me.oComponents.Add(New RadiusComponent(Radius, HalfOgeeOutBottomRight, HalfOgeeOutBottomScribe, (3 * Math.PI) / 2, ComponentLocations.Sill))

                ' GoodToGo is set to True only after all six pieces have been added.
                GoodToGo = True
                'Case Facing Right
            Case FacingTypes.Right

                'Left Splay
                Dim Splay As Double = (Math.Cos(Math.Asin((Width) / (Radius + Radius))) * (Radius + Radius))

                If (Double.IsNaN(Splay)) Then
                    Me.OnDefaultPropertyRequested(ExtendedMeasurementTypes.Radius)
                    Splay = Math.Cos(Math.Asin((Width) / (Radius + Radius))) * (Radius + Radius)
                    If (Double.IsNaN(Splay)) Then
                        Return False
                    End If

                End If
                'Top
                Dim HalfOgeeOutTopLeft As New PointD(StartX + Width, StartY + FaceDimension + Radius)
                ' In this mirrored case the high point is at StartX + Width and the low point,
                ' reduced by Splay, is at StartX.
                Dim HalfOgeeOutTopRight As New PointD(StartX, HalfOgeeOutTopLeft.Y - Splay)

                Dim HalfOgeeOutTopVector As New VectorComponent
                HalfOgeeOutTopVector.GenerateFromStartPointEndPoint(HalfOgeeOutTopLeft, HalfOgeeOutTopRight)
                Dim HalfOgeeOutTopScribe As Double = HalfOgeeOutTopVector.AbsoluteDirection
                HalfOgeeOutTopVector.Direction += Math.PI
                Dim HalfOgeeOutTopSplay As Double = HalfOgeeOutTopVector.AbsoluteDirection

                'Bottom
                Dim HalfOgeeOutBottomLeft As New PointD(StartX + Width, StartY + (Radius))
                Dim HalfOgeeOutBottomRight As New PointD(StartX, HalfOgeeOutBottomLeft.Y - Splay)
                Dim HalfOgeeOutBottomVector As New VectorComponent
                HalfOgeeOutBottomVector.GenerateFromStartPointEndPoint(HalfOgeeOutBottomLeft, HalfOgeeOutBottomRight)
                Dim HalfOgeeOutBottomScribe As Double = HalfOgeeOutBottomVector.AbsoluteDirection
                HalfOgeeOutBottomVector.Direction += Math.PI
                Dim HalfOgeeOutBottomSplay As Double = HalfOgeeOutBottomVector.AbsoluteDirection


                'Build Composite Components
                Dim HalfOgeeOutBottomTwo As New RadiusComponent(Radius, HalfOgeeOutBottomRight, HalfOgeeOutBottomSplay, (Math.PI / 2), ComponentLocations.Sill)
                ' These duplicates are built only to read the end of the sill's left arc and the
                ' start of the head's left arc. The left side spans between those two points.
                Dim HalfOgeeOutTop As New RadiusComponent(Radius, HalfOgeeOutTopRight, (Math.PI / 2), HalfOgeeOutTopSplay, ComponentLocations.Head)
                ' The left side is the offset edge here, and it is added first so the loop order
                ' matches the other routines.
                Me.oComponents.Add(New LineComponent(HalfOgeeOutBottomTwo.EndPoint, HalfOgeeOutTop.StartPoint, ComponentLocations.LeftSide, False))
                ' The head arcs run from the left point to the right one. The right arc ends at
                ' 3*PI/2, where the straight right side begins.
                Me.oComponents.Add(New RadiusComponent(Radius, HalfOgeeOutTopRight, (Math.PI / 2), HalfOgeeOutTopSplay, ComponentLocations.Head))
                Me.oComponents.Add(New RadiusComponent(Radius, HalfOgeeOutTopLeft, HalfOgeeOutTopScribe, (3 * Math.PI) / 2, ComponentLocations.Head))

                'Right Side
                Me.oComponents.Add(New LineComponent(New PointD(StartX + Width, StartY + FaceDimension), New PointD(StartX + Width, StartY), ComponentLocations.RightSide, False))

                ' The sill arcs run from the right point to the left one, ending at PI/2 where the
                ' left side started.
                Me.oComponents.Add(New RadiusComponent(Radius, HalfOgeeOutBottomLeft, (3 * Math.PI) / 2, HalfOgeeOutBottomScribe, ComponentLocations.Sill))
                Me.oComponents.Add(New RadiusComponent(Radius, HalfOgeeOutBottomRight, HalfOgeeOutBottomSplay, (Math.PI / 2), ComponentLocations.Sill))

                GoodToGo = True
        End Select
        ' The result is False for an unhandled Facing or an unusable Radius, and True after a full
        ' outline has been added.
        Return GoodToGo
    End Function

#End Region

#Region "RectOutHalfOgeeIn"

    ''' <summary>
    ''' Builds a straight head with a two-arc half-ogee sill. The sill arcs are created first, and
    ''' their endpoints fix how long each side must be so the head line stays square. It returns
    ''' False for an unhandled Facing or an unusable Radius.
    ''' </summary>
    Private Function GC_RectOutHalfOgeeIn() As Boolean

        Dim GoodToGo As Boolean
        GoodToGo = False

        Select Case Facing
            'Case Facing Left
            Case FacingTypes.Left

                'Left Splay
                Dim Splay As Double = (Math.Cos(Math.Asin((Width) / (Radius + Radius))) * (Radius + Radius))

                ' The same splay rule applies as in the half-ogee routine: Width must not exceed
                ' 2*Radius. The Radius default is requested once, then the routine gives up with
                ' False.
                If (Double.IsNaN(Splay)) Then
                    Me.OnDefaultPropertyRequested(ExtendedMeasurementTypes.Radius)
                    Splay = Math.Cos(Math.Asin((Width) / (Radius + Radius))) * (Radius + Radius)
                    If (Double.IsNaN(Splay)) Then
                        Return False
                    End If

                End If


                'Top
                Dim LeftSplayTopPosition As New PointD(StartX, StartY + FaceDimension + Radius)
                Dim LeftSplayEndPositionTop As New PointD(StartX + Width, LeftSplayTopPosition.Y - Splay)

                Dim TopVector As VectorComponent
                TopVector = New VectorComponent
                TopVector.GenerateFromStartPointEndPoint(LeftSplayTopPosition, LeftSplayEndPositionTop)
                Dim BottomSplayScribeRod As Double = TopVector.AbsoluteDirection
                TopVector.Direction += Math.PI
                Dim BottomSplayTop As Double = TopVector.AbsoluteDirection

                'Bottom
                Dim LeftSplayBottomPosition As New PointD(StartX, StartY + Radius)
                ' The sill pair is (StartX, StartY + Radius) and (StartX + Width, that Y - Splay).
                ' With Width 8 and Radius 5, the points are (0,5) and (8,-1).
                Dim LeftSplayEndPositionBottom As New PointD(StartX + Width, LeftSplayBottomPosition.Y - Splay)

                Dim BottomVector As VectorComponent
                BottomVector = New VectorComponent
                BottomVector.GenerateFromStartPointEndPoint(LeftSplayBottomPosition, LeftSplayEndPositionBottom)
                Dim TopSplayScribeRod As Double = BottomVector.AbsoluteDirection
                BottomVector.Direction += Math.PI
                Dim TopSplayBottom As Double = BottomVector.AbsoluteDirection

                ' The sill arcs are created before any line, so their endpoints can size the
                ' sides. They are added to the list last.
                Dim LeftBottomSplay As New RadiusComponent(Radius, LeftSplayEndPositionBottom, ((Math.PI / 2)), TopSplayBottom, ComponentLocations.RightSill)
                Dim RightBottomSplay As New RadiusComponent(New RadiusComponent(Radius, LeftSplayBottomPosition, TopSplayScribeRod, 3 * Math.PI / 2, ComponentLocations.LeftSill))

                ' HeightToShift = S - E + FaceDimension, where S is the Y where the right sill arc
                ' starts and E is the Y where the left sill arc ends. The right side then spans
                ' StartY - E + FaceDimension, which is exactly FaceDimension when E equals StartY.
                ' For example, with S - E = 6 and FaceDimension 20, the head line sits 26 past
                ' StartY.
                Dim HeightToShift As Double = LeftBottomSplay.StartPoint.Y - RightBottomSplay.EndPoint.Y + FaceDimension

                'Build Composite Components

                'Left Side
                Me.oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + HeightToShift), ComponentLocations.LeftSide, False))

                Me.oComponents.Add(New LineComponent(New PointD(StartX, StartY + HeightToShift), New PointD(StartX + Width, StartY + HeightToShift), ComponentLocations.Head, False))


                ' The right side ends exactly at the start of the right sill arc, so the outline
                ' stays continuous whatever the arc geometry is.
                Me.oComponents.Add(New LineComponent(New PointD(StartX + Width, StartY + HeightToShift), LeftBottomSplay.StartPoint, ComponentLocations.RightSide, False))
                ' The order of pieces is left side, head, right side, right sill arc, left sill
                ' arc.
                Me.oComponents.Add(LeftBottomSplay)
                Me.oComponents.Add(RightBottomSplay)

                ' GoodToGo is set only after all five pieces have been added.
                GoodToGo = True
                'Case Facing Right
            Case FacingTypes.Right


                'Left Splay
                Dim Splay As Double = (Math.Cos(Math.Asin((Width) / (Radius + Radius))) * (Radius + Radius))

                If (Double.IsNaN(Splay)) Then
                    Me.OnDefaultPropertyRequested(ExtendedMeasurementTypes.Radius)
                    Splay = Math.Cos(Math.Asin((Width) / (Radius + Radius))) * (Radius + Radius)
                    If (Double.IsNaN(Splay)) Then
                        Return False
                    End If

                End If


                'Top
                Dim LeftSplayTopPosition As New PointD(StartX + Width, StartY + FaceDimension + Radius)
                ' This mirrors the left-facing layout, with the high point at StartX + Width and
                ' the low point at StartX.
                Dim LeftSplayEndPositionTop As New PointD(StartX, LeftSplayTopPosition.Y - Splay)

                Dim TopVector As VectorComponent
                TopVector = New VectorComponent
                TopVector.GenerateFromStartPointEndPoint(LeftSplayTopPosition, LeftSplayEndPositionTop)
                Dim BottomSplayScribeRod As Double = TopVector.AbsoluteDirection
                TopVector.Direction += Math.PI
                Dim BottomSplayTop As Double = TopVector.AbsoluteDirection

                'Bottom
                Dim LeftSplayBottomPosition As New PointD(StartX + Width, StartY + Radius)
                ' With Width 8 and Radius 5, the sill pair is (8,5) and (0,-1).
                Dim LeftSplayEndPositionBottom As New PointD(StartX, LeftSplayBottomPosition.Y - Splay)

                Dim BottomVector As VectorComponent
                BottomVector = New VectorComponent
                BottomVector.GenerateFromStartPointEndPoint(LeftSplayBottomPosition, LeftSplayEndPositionBottom)
                Dim TopSplayScribeRod As Double = BottomVector.AbsoluteDirection
                BottomVector.Direction += Math.PI
                Dim TopSplayBottom As Double = BottomVector.AbsoluteDirection

                ' The RightSill arc runs from 3*PI/2 toward the low point, and the LeftSill arc
                ' runs from the reverse direction to PI/2.
                Dim LeftBottomSplay As New RadiusComponent(Radius, LeftSplayBottomPosition, (3 * (Math.PI) / 2), TopSplayScribeRod, ComponentLocations.RightSill)
                Dim RightBottomSplay As New RadiusComponent(Radius, LeftSplayEndPositionBottom, TopSplayBottom, Math.PI / 2, ComponentLocations.LeftSill)

                ' HeightToShift = E - S + FaceDimension, where E is the Y where the left sill arc
                ' ends and S is the Y where the right sill arc starts. The right side spans this
                ' full height, and the left side spans StartY - S + FaceDimension, which is
                ' FaceDimension when S equals StartY.
                Dim HeightToShift As Double = RightBottomSplay.EndPoint.Y - LeftBottomSplay.StartPoint.Y + FaceDimension

                'Build Composite Components

                'Left Side
                Me.oComponents.Add(New LineComponent(RightBottomSplay.EndPoint, New PointD(StartX, StartY + HeightToShift), ComponentLocations.LeftSide, False))

                Me.oComponents.Add(New LineComponent(New PointD(StartX, StartY + HeightToShift), New PointD(StartX + Width, StartY + HeightToShift), ComponentLocations.Head, False))


                ' The right side runs straight from the head line down to (StartX + Width,
                ' StartY). The sill arcs are appended after it.
                Me.oComponents.Add(New LineComponent(New PointD(StartX + Width, StartY + HeightToShift), New PointD(StartX + Width, StartY), ComponentLocations.RightSide, False))
                Me.oComponents.Add(LeftBottomSplay)
                Me.oComponents.Add(RightBottomSplay)

                GoodToGo = True


        End Select
        ' The result is True only after one of the two facings has built its outline.
        Return GoodToGo
    End Function

#End Region


#End Region

End Class
