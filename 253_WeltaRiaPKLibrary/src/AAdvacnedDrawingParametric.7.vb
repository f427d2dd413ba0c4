' Builds closed outlines of parametric shapes by appending LineComponent and RadiusComponent items
' to oComponents. Every point is placed from StartX and StartY plus the shape's Width, Height,
' Radius, ShortSide, HeadLength, PitchAngle or FaceDimension, with Y growing from the sill toward
' the head. Most shapes are traced as one loop: after the first component, each line is built from
' the component added just before it, and the closing line returns to the first point, so the
' order of the Add calls is the order of the outline. The Boolean functions return False before
' adding anything when the angle or a derived length would give a degenerate outline.
' GC_TruncatedHip and GC_ExtendedHalfRound also write back to HeadLength, Radius or ShortSide.
Option Strict Off

Imports System.Math
Imports WeltaRia.BaseMath
Imports WeltaRia.ConstantsDimension
Imports ZALDETIA.DataCore

Partial Public MustInherit Class AAdvacnedDrawingParametric
    Inherits WeltaRia.ASerializableADP

#Region "Feilds"

#End Region

#Region "Drawing Logic"

#Region "Generic Component Created Shapes"

#Region "Shapes without transparent lines."

    ''' <summary>
    ''' Traces left midpoint, top midpoint, right midpoint, bottom midpoint and back; with Width 40
    ''' and Height 20 from the origin the corners are (0,10), (20,20), (40,10) and (20,0).
    ''' </summary>
    Private Sub GC_Diamond()
        ' generates a diamond using line components.
        ' starts with the mid point left.
        oComponents.Add(New LineComponent(New PointD(StartX, StartY + Height / 2), New PointD(StartX + Width / 2, StartY + Height), ComponentLocations.LeftHead, False))
        ' Each later side is built from the line added just before it, so these Adds must stay in
        ' this order.
        oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY + Height / 2), ComponentLocations.RightHead, False))
        oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width / 2, StartY), ComponentLocations.RightSill, False))
        oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY + Height / 2), ComponentLocations.LeftSill, False))
    End Sub

    ''' <summary>
    ''' Width is not read here: the base runs from StartX to StartX + 2 * Radius, so Radius 15 gives
    ''' a base of 30 and a top at StartY + 15.
    ''' </summary>
    Private Sub GC_HalfRound()
        ' starts with the left point.
        Dim oRadComp As New RadiusComponent(ComponentLocations.Head)
        oRadComp.Radius = Radius
        oRadComp.CenterPoint = New PointD(StartX + Radius, StartY)
        ' Angle Pi is the left base point (StartX, StartY) and angle 0 the right one (StartX + 2 *
        ' Radius, StartY), both on the sill line.
        oRadComp.StartAngle = Pi
        oRadComp.EndAngle = 0
        oComponents.Add(oRadComp)
        ' The sill is built from the arc and runs back to the left point, which closes the
        ' outline.
        oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill, False))
    End Sub

    ''' <summary>
    ''' The arc spans the two base corners with the given Radius, so its rise above the sill follows
    ''' from Radius and Width rather than from Height.
    ''' </summary>
    Private Sub GC_Eyebrow()
        ' starts with the left point.
        Dim oRadComp As RadiusComponent
        ' As in every two-point arc in this file, the end the outline moves toward is passed first
        ' and the end it leaves from second; here the outline leaves (StartX, StartY) and reaches
        ' (StartX + Width, StartY).
        oRadComp = New RadiusComponent(New PointD(StartX + Width, StartY), New PointD(StartX, StartY), Radius, True)
        oRadComp.ComponentLocation = ComponentLocations.Head  ' this makes it easy to assign properties later.
        oComponents.Add(oRadComp)
        oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill, False))
    End Sub

    ''' <summary>
    ''' Same arc as GC_Eyebrow, lifted by ShortSide onto two vertical sides, giving four components:
    ''' left side, arc, right side, sill.
    ''' </summary>
    Private Sub GC_ExtendedEyebrow()
        ' starts at the bottom left point.
        oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + ShortSide), ComponentLocations.LeftSide, False))
        Dim oRadComp As RadiusComponent
        oRadComp = New RadiusComponent(New PointD(StartX + Width, StartY + ShortSide), New PointD(StartX, StartY + ShortSide), Radius, True)
        oRadComp.ComponentLocation = ComponentLocations.Head  ' this makes it easy to assign properties later.
        oComponents.Add(oRadComp)
        ' The right side drops from the arc's right end at StartY + ShortSide to the base corner.
        oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide, False))
        oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill, False))
    End Sub

#End Region

#Region "Shapes with transparent lines."
#Region "Shapes with 90 deg Radius transparent lines."

    ''' <summary>
    '''     Generates the QuarterRound shape using 1 Radius component and 2 line Components.
    ''' </summary>
    ''' <remarks>
    '''     Creates the shape using the Generic Component Creation process.
    ''' </remarks>
    Private Sub GC_QuarterRound()
        ' The footprint is Radius by Radius, and Width and Height are not read; only Left and
        ' Right facings add components.
        Select Case Facing
            Case FacingTypes.Left
                ' With the center on the sill at StartX + Radius, the arc runs from the left base
                ' corner (angle Pi) to the point directly above the center (angle Pi / 2); Radius
                ' 10 at the origin gives (0,0) to (10,10).
                oComponents.Add(New RadiusComponent(Radius, New PointD(StartX + Radius, StartY), Pi, Pi / 2, ComponentLocations.Head))
                ' The vertical right side drops from the top of the arc back to the sill at the
                ' center's X.
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Radius, StartY), ComponentLocations.RightSide, False))
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill, False))
            Case FacingTypes.Right
                ' The left side rises to StartY + Radius, where the arc starts at Pi / 2.
                oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + Radius), ComponentLocations.LeftSide, False))
                ' The center sits at the start corner, so the arc runs from (StartX, StartY +
                ' Radius) to (StartX + Radius, StartY), and only the sill is needed to close.
                oComponents.Add(New RadiusComponent(Radius, New PointD(StartX, StartY), Pi / 2, 0, ComponentLocations.Head))
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill, False))
        End Select
    End Sub

    ''' <summary>
    ''' A quarter shape whose arc joins a base corner to the top of a full-Height side, using Radius
    ''' between two corners instead of a fixed center.
    ''' </summary>
    Private Sub GC_QuarterEyebrow()
        Dim oRadComp As RadiusComponent
        Dim oRadComp2 As RadiusComponent
        Select Case Facing
            Case FacingTypes.Left
                ' Left facing: the tall side is on the right, and the arc rises from the left base
                ' corner to (StartX + Width, StartY + Height).
                oRadComp = New RadiusComponent(New PointD(StartX + Width, StartY + Height), New PointD(StartX, StartY), Radius, True)
                oRadComp.ComponentLocation = ComponentLocations.Head  ' this makes it easy to assign properties later.
                oComponents.Add(oRadComp)
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide, False))
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill, False))
            Case FacingTypes.Right
                ' Right facing mirrors it: the tall side is on the left, and the arc falls from
                ' its top to the right base corner, so no right side is added.
                oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + Height), ComponentLocations.LeftSide, False))
                oRadComp2 = New RadiusComponent(New PointD(StartX + Width, StartY), New PointD(StartX, StartY + Height), Radius, True)
                oRadComp2.ComponentLocation = ComponentLocations.Head  ' this makes it easy to assign properties later.
                oComponents.Add(oRadComp2)
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill, False))
        End Select
    End Sub

    ''' <summary>
    ''' The outline is Radius wide and ShortSide + Radius tall; with Radius 10 and ShortSide 5, the
    ''' Left facing traces (0,0), (0,5), an arc to (10,15), then (10,0) and back.
    ''' </summary>
    Private Sub GC_ExtendedQuarterRound()
        Select Case Facing
            Case FacingTypes.Left
                oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + ShortSide), ComponentLocations.LeftSide, False))
                ' The center is raised by ShortSide, so the arc starts exactly where the left side
                ' ends.
                oComponents.Add(New RadiusComponent(Radius, New PointD(StartX + Radius, StartY + ShortSide), Pi, Pi / 2, ComponentLocations.Head))
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Radius, StartY), ComponentLocations.RightSide, False))
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill, False))
            Case FacingTypes.Right
                ' The left side reaches the arc's start at angle Pi / 2, which is ShortSide +
                ' Radius above the sill.
                oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + ShortSide + Radius), ComponentLocations.LeftSide, False))
                ' The arc ends at (StartX + Radius, StartY + ShortSide), and the right side then
                ' drops by ShortSide to the sill.
                oComponents.Add(New RadiusComponent(Radius, New PointD(StartX, StartY + ShortSide), Pi / 2, 0, ComponentLocations.Head))
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Radius, StartY), ComponentLocations.RightSide, False))
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill, False))
        End Select
    End Sub

    ''' <summary>
    ''' One side is the full Height and the other is ShortSide, joined by an arc of the given
    ''' Radius; Facing picks which side is tall.
    ''' </summary>
    Private Sub GC_ExtendedQuarterEyebrow()
        Dim oRadComp As RadiusComponent
        Dim oRadComp2 As RadiusComponent
        Select Case Facing
            Case FacingTypes.Left
                oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + ShortSide), ComponentLocations.LeftSide, False))
                ' Left facing: the arc rises from the top of the short left side to the top of the
                ' full-height right side.
                oRadComp = New RadiusComponent(New PointD(StartX + Width, StartY + Height), New PointD(StartX, StartY + ShortSide), Radius, True)
                oRadComp.ComponentLocation = ComponentLocations.Head  ' this makes it easy to assign properties later.
                oComponents.Add(oRadComp)
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide, False))
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill, False))
            Case FacingTypes.Right
                oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + Height), ComponentLocations.LeftSide, False))
                ' Right facing: the arc falls from the top of the full-height left side to the top
                ' of the short right side.
                oRadComp2 = New RadiusComponent(New PointD(StartX + Width, StartY + ShortSide), New PointD(StartX, StartY + Height), Radius, True)
                oRadComp2.ComponentLocation = ComponentLocations.Head  ' this makes it easy to assign properties later.
                oComponents.Add(oRadComp2)
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide, False))
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill, False))
        End Select
    End Sub

#End Region

#Region "2 Radius Components and no line components."
    ''' <summary>
    ''' Two arcs of the same Radius meet at the apex (StartX + Width / 2, StartY + Height); both are
    ''' tagged Head, and one sill line closes the base.
    ''' </summary>
    Private Sub GC_GothicEyebrow()
        ' starts from the left point.
        Dim oRadComp, oRadComp2 As RadiusComponent
        oRadComp = New RadiusComponent(New PointD(StartX + Width / 2, StartY + Height), New PointD(StartX, StartY), Radius, True)
        oRadComp.ComponentLocation = ComponentLocations.Head  ' this makes it easy to assign properties later.
        oComponents.Add(oRadComp)
        ' The second arc leaves the apex the first arc ended at and comes down to the right base
        ' corner.
        oRadComp2 = New RadiusComponent(New PointD(StartX + Width, StartY), New PointD(StartX + Width / 2, StartY + Height), Radius, True)
        oRadComp2.ComponentLocation = ComponentLocations.Head  ' this makes it easy to assign properties later.
        oComponents.Add(oRadComp2)
        oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill, False))
    End Sub

    ''' <summary>
    ''' Same pointed head as GC_GothicEyebrow, with its two ends raised by ShortSide onto vertical
    ''' left and right sides.
    ''' </summary>
    Private Sub GC_ExtendedGothicEyebrow()
        ' starts from the bottom left point.
        oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + ShortSide), ComponentLocations.LeftSide, False))
        Dim oRadComp As RadiusComponent
        oRadComp = New RadiusComponent(New PointD(StartX + Width / 2, StartY + Height), New PointD(StartX, StartY + ShortSide), Radius, True)
        oRadComp.ComponentLocation = ComponentLocations.Head  ' this makes it easy to assign properties later.
        oComponents.Add(oRadComp)
        Dim oRadComp2 As RadiusComponent
        ' The right arc ends at StartY + ShortSide, where the right side starts its drop to the
        ' sill.
        oRadComp2 = New RadiusComponent(New PointD(StartX + Width, StartY + ShortSide), New PointD(StartX + Width / 2, StartY + Height), Radius, True)
        oRadComp2.ComponentLocation = ComponentLocations.Head  ' this makes it easy to assign properties later.
        oComponents.Add(oRadComp2)
        oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide, False))
        oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill, False))
    End Sub

#End Region

#End Region

#Region "Full Circle and Full Oval."

    ''' <summary>
    '''     Generates the FullCircle shape using 1 reverse Radius component.
    ''' </summary>
    ''' <remarks>
    '''     Creates the shape using the Generic Component Creation process.
    ''' </remarks>
    Private Sub GC_FullCircle()
        ' first create the reverse of it.
        Dim oRadComp As RadiusComponent = New RadiusComponent(ComponentLocations.Head)
        ' The center lies Radius above and right of the start, so the circle fills the square from
        ' (StartX, StartY) with side 2 * Radius.
        oRadComp.CenterPoint = New PointD(StartX + Radius, StartY + Radius)
        oRadComp.Radius = Radius
        oRadComp.StartAngle = 0
        oRadComp.EndAngle = 2 * Pi
        ' The original arc is replaced by its reversed copy, and only that copy is added.
        oRadComp = oRadComp.GenerateReverseLine
        oComponents.Add(oRadComp)
    End Sub

    ''' <summary>
    '''     Generates the FullOval shape using 2 minor radius and 2 major radius components.
    ''' </summary>
    ''' <remarks>
    '''     Creates the shape using the Generic Component Creation process.
    ''' </remarks>
    Private Sub GC_FullOval()
        ' Four tangent arcs approximate an oval: small side arcs at the left and right, and large
        ' head and sill arcs. MinorRadius is the side radius and MajorRadius the head and sill
        ' radius, and the branch picks which one is derived from the given MinorRadius.
        Dim MajorRadius, MinorRadius As Double
        If Width > Height Then
            MinorRadius = Me.MinorRadius
            ' Width 100, Height 60 and MinorRadius 10 give 10 + 40 / Sin(2 * Atan(20 / 40)) = 10 +
            ' 40 / 0.8 = 50 for the offset, so MajorRadius is 60 and the head arc's center ends up
            ' exactly 60 - 10 = 50 from each side arc's center, which makes them tangent.
            MajorRadius = Me.MinorRadius + (Width / 2 - Me.MinorRadius) / Sin(Atan((Height / 2 - Me.MinorRadius) / (Width / 2 - Me.MinorRadius)) * 2)
            ' A 0/0 or a zero sine in the formula above gives NaN or infinity, and the radius then
            ' falls back to the given minor radius.
            If Double.IsNaN(MajorRadius) = True OrElse Double.IsInfinity(MajorRadius) = True Then
                MajorRadius = Me.MinorRadius
            End If
        Else
            ' When Height is at least Width, the roles swap: head and sill take the given radius
            ' and the side arcs get the derived larger one, so Width 60 and Height 100 give side
            ' radius 60.
            MajorRadius = Me.MinorRadius
            MinorRadius = Me.MinorRadius + (Height / 2 - Me.MinorRadius) / Sin(Atan((Width / 2 - Me.MinorRadius) / (Height / 2 - Me.MinorRadius)) * 2)
            If Double.IsNaN(MinorRadius) = True OrElse Double.IsInfinity(MinorRadius) = True Then
                MinorRadius = Me.MinorRadius
            End If
        End If
        Dim BigAngle As Double
        ' BigAngle is the angle at which the head arc meets the right side arc; with Width 100,
        ' Height 60 and MajorRadius 60 it is Pi - 2 * Atan(3), about 0.6435 radians, and Width
        ' equal to Height gives exactly Pi / 2.
        BigAngle = Pi - Atan((Height / 2 - MajorRadius) / (Width / 2 - MajorRadius)) * 2
        ' now that we have the bigangle we can calc the angles for the 4 components.
        Dim a7 As Double = BigAngle
        Dim a6 As Double = -BigAngle
        Dim a1 As Double = a7
        Dim a2 As Double = Pi - a1
        ' create the components now.
        ' create the minor radius component for the left side.
        Dim oRadComp1 As RadiusComponent = New RadiusComponent(ComponentLocations.LeftSide)
        oRadComp1.CenterPoint = New PointD(StartX + MinorRadius, StartY + Height / 2)
        oRadComp1.Radius = MinorRadius
        ' The left arc spans Pi - BigAngle to Pi + BigAngle, meeting the head and sill arcs at the
        ' same tangent points.
        oRadComp1.StartAngle = Pi - BigAngle
        oRadComp1.EndAngle = Pi - a6
        ' create the major radius component for the top side.
        Dim oRadComp2 As RadiusComponent = New RadiusComponent(ComponentLocations.Head)
        ' The head arc's center is MajorRadius below the top edge, so its highest point touches
        ' StartY + Height.
        oRadComp2.CenterPoint = New PointD(StartX + Width / 2, StartY + Height - MajorRadius)
        oRadComp2.Radius = MajorRadius
        oRadComp2.StartAngle = a1
        oRadComp2.EndAngle = a2
        ' create the minor radius component for the right side.
        Dim oRadComp3 As RadiusComponent = New RadiusComponent(ComponentLocations.RightSide)
        oRadComp3.CenterPoint = New PointD(StartX + Width - MinorRadius, StartY + Height / 2)
        oRadComp3.Radius = MinorRadius
        ' The right arc is symmetric about angle 0, from -BigAngle to BigAngle.
        oRadComp3.StartAngle = a6
        oRadComp3.EndAngle = BigAngle
        ' create the major radius component for the Sill Side.
        Dim oRadComp4 As RadiusComponent = New RadiusComponent(ComponentLocations.Sill)
        oRadComp4.CenterPoint = New PointD(StartX + Width / 2, StartY + MajorRadius)
        oRadComp4.Radius = MajorRadius
        ' Adding Pi to both head angles puts the sill arc on the opposite side of its center,
        ' which is MajorRadius above StartY.
        oRadComp4.StartAngle = a7 + Pi
        oRadComp4.EndAngle = a2 + Pi
        ' create the reverse direction lines.
        oRadComp1 = oRadComp1.GenerateReverseLine()
        oRadComp2 = oRadComp2.GenerateReverseLine()
        oRadComp3 = oRadComp3.GenerateReverseLine()
        oRadComp4 = oRadComp4.GenerateReverseLine()
        oComponents.Add(oRadComp1)
        oComponents.Add(oRadComp2)
        oComponents.Add(oRadComp3)
        oComponents.Add(oRadComp4)
    End Sub

#End Region

    ''' <summary>
    ''' Radius and ShortSide are overwritten from Width and Height before drawing; Width 40 and
    ''' Height 50 give Radius 20 and ShortSide 30, and the arc's top then lands at StartY + 50.
    ''' </summary>
    Private Function GC_ExtendedHalfRound() As Boolean
        Dim oRadComp As RadiusComponent
        Dim bSuccess As Boolean = False
        Radius = Width / 2
        ShortSide = Height - Radius
        oComponents.Add(New LineComponent(New PointD(StartX, StartY), New PointD(StartX, StartY + ShortSide), ComponentLocations.LeftSide, False))
        oRadComp = New RadiusComponent(ComponentLocations.Head)
        oRadComp.Radius = Radius
        oRadComp.CenterPoint = New PointD(StartX + Radius, StartY + ShortSide)
        oRadComp.StartAngle = Pi
        oRadComp.EndAngle = 0
        oComponents.Add(oRadComp)
        oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX + Width, StartY), ComponentLocations.RightSide, False))
        oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), New PointD(StartX, StartY), ComponentLocations.Sill, False))
        ' No input leads to False here; the flag is set unconditionally.
        bSuccess = True
        Return bSuccess
    End Function

    ''' <summary>
    ''' A trapezoid on a base of baseWidth, which the caller passes instead of Width, with a flat
    ''' head of HeadLength centered at StartY + Height.
    ''' </summary>
    Private Function GC_TruncatedHip(ByVal baseWidth As Double) As Boolean
        Dim offset As Double
        Dim ptStart, ptEnd, ptLeftHead, ptRightHead As PointD
        ' An out-of-range HeadLength is zeroed and a default is requested for it, and the offset
        ' below is computed from HeadLength as it stands after that call.
        If HeadLength >= baseWidth OrElse HeadLength <= 0 Then
            HeadLength = 0
            Me.OnDefaultPropertyRequested(New ExtendedMeasurementTypes() {ExtendedMeasurementTypes.HeadLength})
        End If
        ' baseWidth 100 and HeadLength 40 give offset 30, so the outline runs (0,0), (30,H),
        ' (70,H), (100,0) and back to the start.
        offset = (baseWidth - HeadLength) / 2
        ptStart = New PointD(StartX, StartY)
        ptLeftHead = New PointD(ptStart.X + offset, StartY + Height)
        ptRightHead = New PointD(ptLeftHead.X + HeadLength, ptLeftHead.Y)
        ptEnd = New PointD(ptStart.X + baseWidth, ptStart.Y)
        oComponents.Add(New LineComponent(ptStart, ptLeftHead, ComponentLocations.LeftSide, False))
        oComponents.Add(New LineComponent(ptLeftHead, ptRightHead, ComponentLocations.Head, False))
        oComponents.Add(New LineComponent(ptRightHead, ptEnd, ComponentLocations.RightSide, False))
        oComponents.Add(New LineComponent(ptEnd, ptStart, ComponentLocations.Sill, False))
        Return True
    End Function

    ''' <summary>
    ''' A parallelogram whose head and sill both slope at PitchAngle; pitches within 0.0001 of Pi /
    ''' 2 are rejected because Tan and Cos blow up there.
    ''' </summary>
    Private Function GC_AngleOutAngleIn() As Boolean
        If PitchAngle + 0.0001 >= Pi / 2 Then
            Return False
        End If
        ' rise is how far the sloped edge climbs over the full Width.
        Dim rise As Double = Tan(PitchAngle) * Width
        Dim pt As PointD
        ' A vertical side of FaceDimension / Cos(PitchAngle) keeps the perpendicular distance
        ' between the parallel head and sill equal to FaceDimension.
        Dim sideLength As Double = FaceDimension / Cos(PitchAngle)
        pt = Nothing
        Select Case Facing
            Case FacingTypes.Left
                ' With PitchAngle Pi / 4, Width 100 and FaceDimension 10, the Left facing traces
                ' (0,0), (0,14.142), (100,114.142), (100,100) and back to (0,0).
                pt = New PointD(StartX, StartY + sideLength)
                oComponents.Add(New LineComponent(New PointD(StartX, StartY), pt, ComponentLocations.LeftSide, False))
                pt.X = pt.X + Width
                pt.Y = pt.Y + rise
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), pt, ComponentLocations.Head, False))
                pt.Y = pt.Y - sideLength
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), pt, ComponentLocations.RightSide, False))
                ' Closing on Item(0).StartPoint takes the first component in the whole list, so
                ' this shape must be the only content of oComponents when the method starts.
                pt = oComponents.Item(0).StartPoint
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), pt, ComponentLocations.Sill, False))
            Case FacingTypes.Right
                ' Right facing slopes the other way: the left side stands on StartY + rise and the
                ' right side comes down to StartY, so the same inputs trace (0,100), (0,114.142),
                ' (100,14.142), (100,0) and back.
                pt = New PointD(StartX, StartY + sideLength + rise)
                oComponents.Add(New LineComponent(New PointD(StartX, StartY + rise), pt, ComponentLocations.LeftSide, False))
                pt.X = pt.X + Width
                pt.Y = pt.Y - rise
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), pt, ComponentLocations.Head, False))
                pt.Y = pt.Y - sideLength
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), pt, ComponentLocations.RightSide, False))
                pt = oComponents.Item(0).StartPoint
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), pt, ComponentLocations.Sill, False))
        End Select
        Return True
    End Function

    ''' <summary>
    ''' A sloped edge joins a flat head of HeadLength, and on the inside a flat sill of sillLength
    ''' joins a sloped edge; this needs HeadLength less than Width and a positive sillLength.
    ''' </summary>
    Private Function GC_AngleRectOutAngleRectIn() As Boolean
        If PitchAngle + 0.0001 >= Pi / 2 Then
            Return False
        End If
        If HeadLength + 0.001 >= Width Then
            Return False
        End If
        Dim rise As Double
        Dim pt As PointD
        ' Shortening the head by Tan(PitchAngle / 2) * FaceDimension keeps the inner slope
        ' parallel to the outer one, since Tan(P) * Tan(P / 2) equals 1 / Cos(P) - 1, which is the
        ' extra height sideLength has over FaceDimension.
        Dim sillLength As Double = HeadLength - Tan(PitchAngle / 2) * FaceDimension
        If sillLength <= 0.001 Then
            Return False
        End If
        Dim sideLength As Double = FaceDimension / Cos(PitchAngle)
        rise = Tan(PitchAngle) * (Width - HeadLength)
        pt = Nothing
        Select Case Facing
            Case FacingTypes.Left
                ' With PitchAngle Pi / 4, FaceDimension 10, Width 100 and HeadLength 40,
                ' sillLength is 35.858, and the outline runs (0,0), (0,14.142), (60,74.142),
                ' (100,74.142), (100,64.142), (64.142,64.142) and back, with the last edge at
                ' slope 1.
                pt = New PointD(StartX, StartY + sideLength)
                oComponents.Add(New LineComponent(New PointD(StartX, StartY), pt, ComponentLocations.LeftSide, False))
                pt.X = pt.X + (Width - HeadLength)
                pt.Y = pt.Y + rise
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), pt, ComponentLocations.LeftHead, False))
                pt.X = pt.X + HeadLength
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), pt, ComponentLocations.Head, False))
                pt.Y = pt.Y - FaceDimension
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), pt, ComponentLocations.RightSide, False))
                pt.X = pt.X - sillLength
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), pt, ComponentLocations.Sill, False))
                pt = oComponents.Item(0).StartPoint
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), pt, ComponentLocations.LeftSill, False))
            Case FacingTypes.Right
                ' Right facing mirrors it: the left side spans FaceDimension below the head, the
                ' sloped edge comes down to (StartX + Width, StartY + sideLength), and the right
                ' side reaches StartY.
                pt = New PointD(StartX, StartY + rise + sideLength)
                oComponents.Add(New LineComponent(New PointD(StartX, StartY + sideLength + rise - FaceDimension), pt, ComponentLocations.LeftSide, False))
                pt.X = pt.X + HeadLength
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), pt, ComponentLocations.Head, False))
                pt.X = pt.X + (Width - HeadLength)
                pt.Y = pt.Y - rise
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), pt, ComponentLocations.RightHead, False))
                pt.Y = pt.Y - sideLength
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), pt, ComponentLocations.RightSide, False))
                ' This sets X to StartX + sillLength and Y to the first point's height, which puts
                ' the inner corner FaceDimension below the head.
                pt.X = pt.X - (Width - sillLength)
                pt.Y = oComponents.Item(0).StartPoint.Y
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), pt, ComponentLocations.LeftSill, False))
                pt = oComponents.Item(0).StartPoint
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), pt, ComponentLocations.Sill, False))
        End Select
        Return True
    End Function

    ''' <summary>
    ''' A sloped edge and a flat head of HeadLength outside, with a single sloped sill inside that
    ''' runs the full Width at PitchAngle.
    ''' </summary>
    Private Function GC_AngleRectOutAngleIn() As Boolean
        If PitchAngle + 0.0001 >= Pi / 2 Then
            Return False
        End If
        If HeadLength + 0.001 >= Width Then
            Return False
        End If
        Dim pt As PointD
        Dim rise, rightSideLength As Double
        Dim sideLength As Double = FaceDimension / Cos(PitchAngle)
        rise = Tan(PitchAngle) * (Width - HeadLength)
        Dim fullRise As Double = Tan(PitchAngle) * Width
        pt = Nothing
        ' The right side is shortened by the climb the head would have made over HeadLength, so
        ' its lower end sits at fullRise and the sill stays parallel to the sloped head edge.
        rightSideLength = sideLength - Tan(PitchAngle) * HeadLength
        If rightSideLength <= 0.001 Then
            Return False
        End If
        Select Case Facing
            Case FacingTypes.Left
                ' With PitchAngle Pi / 4, FaceDimension 10, Width 100 and HeadLength 10, the
                ' outline runs (0,0), (0,14.142), (90,104.142), (100,104.142), (100,100) and back;
                ' HeadLength 20 would make rightSideLength negative and return False.
                pt = New PointD(StartX, StartY + sideLength)
                oComponents.Add(New LineComponent(New PointD(StartX, StartY), pt, ComponentLocations.LeftSide, False))
                pt.X = pt.X + (Width - HeadLength)
                pt.Y = pt.Y + rise
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), pt, ComponentLocations.LeftHead, False))
                pt.X = pt.X + HeadLength
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), pt, ComponentLocations.Head, False))
                pt.Y = pt.Y - rightSideLength
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), pt, ComponentLocations.RightSide, False))
                pt = oComponents.Item(0).StartPoint
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), pt, ComponentLocations.Sill, False))
            Case FacingTypes.Right
                ' Right facing starts at StartY + fullRise, so the same inputs trace (0,100),
                ' (0,104.142), (10,104.142), (100,14.142), (100,0) and back to (0,100).
                pt = New PointD(StartX, StartY + fullRise + rightSideLength)
                oComponents.Add(New LineComponent(New PointD(StartX, StartY + fullRise), pt, ComponentLocations.LeftSide, False))
                pt.X = pt.X + HeadLength
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), pt, ComponentLocations.Head, False))
                pt.X = pt.X + (Width - HeadLength)
                pt.Y = pt.Y - rise
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), pt, ComponentLocations.RightHead, False))
                pt.Y = pt.Y - sideLength
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), pt, ComponentLocations.RightSide, False))
                pt = oComponents.Item(0).StartPoint
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), pt, ComponentLocations.Sill, False))
        End Select
        Return True
    End Function

    ''' <summary>
    ''' A rectangle of Width by Height whose inner corner is cut by a slope at PitchAngle, leaving a
    ''' vertical face of FaceDimension under the head.
    ''' </summary>
    Private Function GC_RectOutAngleRectIn() As Boolean
        If PitchAngle + 0.0001 >= Pi / 2 Then
            Return False
        End If
        Dim pt As PointD
        ' sillLength is the horizontal run the slope needs to climb Height - FaceDimension; it
        ' must lie strictly between 0.001 and Width - 0.001.
        Dim sillLength As Double = (Height - FaceDimension) / Tan(PitchAngle)
        If sillLength <= 0.001 OrElse sillLength + 0.001 >= Width Then
            Return False
        End If
        pt = Nothing
        Select Case Facing
            Case FacingTypes.Left
                ' With PitchAngle Pi / 4, Height 60, FaceDimension 10 and Width 100, sillLength is
                ' 50, and the outline runs (0,0), (0,60), (100,60), (100,50), (50,50) and back,
                ' with both lower edges tagged Sill.
                pt = New PointD(StartX, StartY + Height)
                oComponents.Add(New LineComponent(New PointD(StartX, StartY), pt, ComponentLocations.LeftSide, False))
                pt.X = pt.X + Width
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), pt, ComponentLocations.Head, False))
                pt.Y = pt.Y - FaceDimension
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), pt, ComponentLocations.RightSide, False))
                pt.X = pt.X - (Width - sillLength)
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), pt, ComponentLocations.Sill, False))
                pt = oComponents.Item(0).StartPoint
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), pt, ComponentLocations.Sill, False))
                Return True
            Case FacingTypes.Right
                ' Right facing puts the short face on the left and the full-height side on the
                ' right, so the same inputs trace (0,50), (0,60), (100,60), (100,0), (50,50) and
                ' back to (0,50).
                pt = New PointD(StartX, StartY + Height)
                oComponents.Add(New LineComponent(New PointD(StartX, StartY + Height - FaceDimension), pt, ComponentLocations.LeftSide, False))
                pt.X = pt.X + Width
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), pt, ComponentLocations.Head, False))
                pt.Y = pt.Y - Height
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), pt, ComponentLocations.RightSide, False))
                pt.X = pt.X - sillLength
                pt.Y = pt.Y + (Height - FaceDimension)
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), pt, ComponentLocations.Sill, False))
                pt = oComponents.Item(0).StartPoint
                oComponents.Add(New LineComponent(oComponents.Item(oComponents.Count - 1), pt, ComponentLocations.Sill, False))
                Return True
            ' Facing values other than Left and Right add nothing and report failure.
            Case Else
                Return False
        End Select
    End Function

#End Region

#End Region

End Class ' AdvancedDrawingParametric
