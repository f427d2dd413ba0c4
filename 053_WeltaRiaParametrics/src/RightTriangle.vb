' Builds the drawing layers for a frame whose head slopes from a short side up to the full frame
' height, reading every dimension by name from the m_AL parameter table. DrawMeLayers first turns
' the centre proportion into a height. It then walks nested outlines from the outer frame inward,
' through any additional details, the glass and the daylight opening, and appends one named
' LayerContainer per outline to the caller's list. The glass and daylight outlines are also
' recorded as line segments on Glass objects in the inherited glass list, which is created once
' and reused so that later calls refill the same objects. A double hung operation adds a
' rectangular lower pane and a horizontal line, and an operation containing L or R adds a two-line
' opening mark.
Imports System.Drawing
Imports System.Math
Imports WeltaRia
Imports WindowClassLibrary
Imports DorroTo.RenderControl
Imports com.brasatec.Interop.Parametrics.Interface

''' <summary>
''' A Parametric whose only member draws the sloped-head frame, taking everything it needs from m_AL
''' and the inherited glass list.
''' </summary>
Public Class RightTriangle
    Inherits Parametric

    ''' <summary>
    ''' Appends layers to oALLayers in drawing order: Outside Frame, one Inside Frame per additional
    ''' detail, Glass, Daylight Opening, then Operation when one applies. Callers read the drawing
    ''' from oALLayers.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        'defines the geometry of the right-triangle
        'this can be defined in various ways but becomes clearer when defined in a class such as 'Daylight Opening' or 'Glass' in
        'terms of left width, right width, left start and right start because these values are known when defined as Offsets from
        'either the Daylight Opening or Panel boundaries.

        Dim oALPrimeContainers As New System.Collections.ArrayList
        Dim i As Integer
        Dim FirstPane As Boolean
        Dim DLOFlag As Boolean
        Dim GlassFlag As Boolean
        ' Two-slot arrays: slot 0 is the lower pane of a double hung, and slot 1 is the upper pane
        ' or the only pane.
        Dim DLOSillOffset() As Single
        Dim DLOLeftSideOffset() As Single
        Dim DLORightSideOffset() As Single
        Dim DLOHeadOffset() As Single
        Dim WorkName As String
        Dim FrameWidth As Single
        Dim FrameHeight As Single
        Dim FrameShortSide As Single
        Dim GlassSillOffset() As Single
        Dim GlassLeftSideOffset() As Single
        Dim GlassRightSideOffset() As Single
        Dim GlassHeadOffset() As Single
        Dim DistanceOffset As Single
        Dim WorkHorizontal As Single
        Dim X1 As Single
        Dim X2 As Single
        Dim MaxPaneNumber As Integer
        Dim FacingSide As String
        Dim StartX As Single
        Dim StartY As Single
        Dim FrameAngle As Single
        Dim FrameSlope As Single
        Dim FrameCenterProportion As Single
        Dim FrameCenterProportionType As String
        Dim WorkOperation As String
        Dim WorkLeftSide() As Single
        Dim WorkRightSide() As Single
        Dim WorkSill() As Single
        Dim WorkHead() As Single
        Dim DLOLeftSideStart() As Single
        Dim DLOSillStart() As Single
        Dim DLORightSideStart() As Single
        Dim DLOHeadStart() As Single
        Dim WorkOriginX As Single
        Dim oSubHoriz As Primes.DrawRegion
        Dim WorkFill As Primes.PrimeFill
        Dim TopHeadOffset As Single
        Dim LSHORT As LineSegment
        Dim WorkOriginXY As Single
        Dim WorkOriginXX As Single
        ' LeftOperation holds the x values and RightOperation the matching y values of the three
        ' operation-mark points.
        Dim LeftOperation() As Single
        Dim RightOperation() As Single
        Dim oOperationLayerContainer As Primes.LayerContainer
        ' HO and DistanceOffset hold the heights of the right and left vertical edges of the
        ' current outline.
        Dim HO As Single
        Dim G As Glass
        Dim DOG As Glass
        Dim AddNewGlass As Boolean
        Dim oPC As Primes.LayerContainer
        Dim OMA As Single
        Dim k As Integer
        ' JHO, TopHeadOffset, JRO and JLO are the current outline's insets from the outside frame:
        ' JHO from the sill, TopHeadOffset from the left side, JRO from the right side and JLO
        ' from the sloped head.
        Dim JLO As Single
        Dim JRO As Single
        Dim JHO As Single

        ' A missing or empty glass list means new Glass objects are created and added when the
        ' loop ends; otherwise the existing objects are reused and refilled.
        If IsNothing(glass) Then
            glass = New GlassList
            AddNewGlass = True
        Else
            If glass.Count > 0 Then
                AddNewGlass = False
            Else
                AddNewGlass = True
            End If

        End If

        ' The slope is the rise, FrameHeight minus FrameShortSide, over FrameWidth. For example,
        ' width 100, height 60 and short side 20 give a rise of 40, a tangent of 0.4 and a
        ' FrameAngle of about 0.38 radians.
        FrameWidth = m_AL("Frame Width").f
        FrameHeight = m_AL("Frame Height").f
        FrameShortSide = m_AL("Frame Short Side").f
        FrameAngle = CSng(Math.Atan((FrameHeight - FrameShortSide) / FrameWidth))
        FrameSlope = (FrameHeight - FrameShortSide) / FrameWidth

        ' The code treats a Nothing lookup as an absent entry. Without a Proportion entry the type
        ' stays Nothing, InStr returns 0 for every test below, and the proportion ends up equal to
        ' FrameShortSide.
        If Not IsNothing(m_AL("Proportion")) Then
            FrameCenterProportion = m_AL("Proportion").f
            FrameCenterProportionType = m_AL("Proportion Type").sB
        End If
        FacingSide = m_AL("Facing").sB
        StartX = m_AL("StartX").f
        StartY = m_AL("StartY").f
        ' Without an Operation entry WorkOperation stays Nothing, which does not equal DoubleHung,
        ' so one pane is drawn.
        If Not IsNothing(m_AL("Operation")) Then WorkOperation = m_AL("Operation").sB
        'if the frame is horizontally divided set the maxpanenumber to 2 (two panels) otherwise set the maxpanenumber to 1 (one panel)
        If WorkOperation = "DoubleHung" Then
            MaxPaneNumber = 2
        Else
            MaxPaneNumber = 1
        End If

        ' For a single pane only slot 1 is filled, so slot 0 stays zero and adds nothing to the
        ' lower-pane terms in the sums further down.
        GlassSillOffset = New Single(1) {}
        GlassLeftSideOffset = New Single(1) {}
        GlassRightSideOffset = New Single(1) {}
        GlassHeadOffset = New Single(1) {}

        If WorkOperation = "DoubleHung" Then
            'bottom of glass offsetts:
            GlassSillOffset(0) = m_AL("Lower Glass Sill Offset").f
            'left of glass offsetts:
            GlassLeftSideOffset(0) = m_AL("Lower Glass Left Side Offset").f
            'right of glass offsetts:
            GlassRightSideOffset(0) = m_AL("Lower Glass Right Side Offset").f
            'top of glass offsetts:
            GlassHeadOffset(0) = m_AL("Lower Glass Head Offset").f
            GlassSillOffset(1) = m_AL("Upper Glass Sill Offset").f
            GlassLeftSideOffset(1) = m_AL("Upper Glass Left Side Offset").f
            GlassRightSideOffset(1) = m_AL("Upper Glass Right Side Offset").f
            GlassHeadOffset(1) = m_AL("Upper Glass Head Offset").f
        Else
            GlassSillOffset(1) = m_AL("Glass Sill Offset").f
            ' A single Glass Side Offset applies to both sides when the separate left value is
            ' absent.
            If Not IsNothing(m_AL("Glass Left Side Offset")) Then
                GlassLeftSideOffset(1) = m_AL("Glass Left Side Offset").f
                GlassRightSideOffset(1) = m_AL("Glass Right Side Offset").f
            Else
                GlassLeftSideOffset(1) = m_AL("Glass Side Offset").f
                GlassRightSideOffset(1) = GlassLeftSideOffset(1)
            End If
            GlassHeadOffset(1) = m_AL("Glass Head Offset").f
        End If

        DLOSillOffset = New Single(1) {}
        DLOLeftSideOffset = New Single(1) {}
        DLORightSideOffset = New Single(1) {}
        DLOHeadOffset = New Single(1) {}

        If WorkOperation = "DoubleHung" Then
            'bottom o f frame offsetts:
            DLOSillOffset(0) = m_AL("Daylight Opening Lower Sill Offset from Glass").f
            'left of frame offsetts:
            DLOLeftSideOffset(0) = m_AL("Daylight Opening Lower Left Side Offset from Glass").f

            'right of frame offsetts:
            DLORightSideOffset(0) = m_AL("Daylight Opening Lower Right Side Offset from Glass").f
            DLOHeadOffset(0) = m_AL("Daylight Opening Lower Head Offset from Glass").f
            'bottom o f frame offsetts:
            DLOSillOffset(1) = m_AL("Daylight Opening Upper Sill Offset from Glass").f
            'left of frame offsetts:
            DLOLeftSideOffset(1) = m_AL("Daylight Opening Upper Left Side Offset from Glass").f
            'right of frame offsetts:
            DLORightSideOffset(1) = m_AL("Daylight Opening Upper Right Side Offset from Glass").f
            'top of frame offsetts:
            DLOHeadOffset(1) = m_AL("Daylight Opening Upper Head Offset from Glass").f

        Else
            'bottom of frame offsetts:
            DLOSillOffset(1) = m_AL("Daylight Opening Sill Offset from Glass").f
            'left of frame offsetts:
            If Not IsNothing(m_AL("Daylight Opening Left Side Offset from Glass")) Then
                ' This is the same fallback as for the glass: one symmetrical daylight side offset
                ' when no left value is given.
                DLOLeftSideOffset(1) = m_AL("Daylight Opening Left Side Offset from Glass").f
                'right of frame offsetts:
                DLORightSideOffset(1) = m_AL("Daylight Opening Right Side Offset from Glass").f
            Else
                DLOLeftSideOffset(1) = m_AL("Daylight Opening Side Offset from Glass").f
                'right of frame offsetts:
                DLORightSideOffset(1) = DLOLeftSideOffset(1)
            End If
            'top of frame offsetts:
            DLOHeadOffset(1) = m_AL("Daylight Opening Head Offset from Glass").f
        End If
        'convert the Proportions sill offset from a percent to an actual dimension
        If InStr(FrameCenterProportionType, "Percent") > 0 Then
            'Is Proportion to be a Proportion of the Glass or the Pane?
            If InStr(FrameCenterProportionType, "Glass") > 0 Then
                'divide the height of the two lite area into a percentage based upon the Daylight sills
                FrameCenterProportion = (FrameShortSide - GlassSillOffset(0) - GlassHeadOffset(0) - _
                    GlassSillOffset(1) - GlassHeadOffset(1)) * _
                    FrameCenterProportion
                'add the bottom sill offset to the Daylight sill
                FrameCenterProportion = FrameCenterProportion + GlassSillOffset(0) + GlassHeadOffset(0)
            Else 'divide the height of the two lite area into a percentage based upon the Panel edges
                ' A panel-based percentage is taken of the short side less all glass and daylight
                ' sill and head offsets of both panes, then raised by the lower pane's offsets.
                ' For example, short side 100, each of the eight offsets 2 and a fraction of 0.5
                ' give (100 - 16) * 0.5 + 8 = 50.
                FrameCenterProportion = (FrameShortSide - _
                    GlassSillOffset(0) - GlassHeadOffset(0) - GlassSillOffset(1) - GlassHeadOffset(1) - _
                    DLOSillOffset(0) - DLOHeadOffset(0) - DLOSillOffset(1) - DLOHeadOffset(1)) * _
                    FrameCenterProportion
                'add the bottom sill offset to the Daylight sill
                FrameCenterProportion = FrameCenterProportion + GlassSillOffset(0) + DLOSillOffset(0) + DLOHeadOffset(0) + GlassHeadOffset(0)
            End If
        Else
            'if it is not a percent measured from the edge of the frame
            'measure from either the inside or outside of the bottom of the frame
            If InStr(FrameCenterProportionType, "Glass Height") > 0 Then
                ' An absolute glass-height value measured from the bottom is raised by the lower
                ' pane's four offsets. Otherwise it is measured down from the short side after
                ' adding the upper pane's four offsets.
                If InStr(FrameCenterProportionType, "Bottom") > 0 Then
                    FrameCenterProportion = FrameCenterProportion + GlassSillOffset(0) + DLOSillOffset(0) + DLOHeadOffset(0) + GlassHeadOffset(0)
                Else
                    FrameCenterProportion = FrameShortSide - (FrameCenterProportion + GlassSillOffset(1) + DLOSillOffset(1) + DLOHeadOffset(1) + GlassHeadOffset(1))
                End If
            Else
                'or from the top edge of the short rail
                If InStr(FrameCenterProportionType, "Bottom") <= 0 Then
                    ' A plain absolute value is measured from the sill when the type mentions
                    ' Bottom, and otherwise down from the top of the short side, so 30 on a short
                    ' side of 100 becomes 70.
                    FrameCenterProportion = FrameShortSide - FrameCenterProportion
                End If
            End If
            'end if on type of Proportions
        End If

        'now that we have the Proportions height determined
        'determine the two areas defined by the Proportions

        ReDim WorkLeftSide(1)
        ReDim WorkSill(1)
        ReDim WorkRightSide(1)
        ReDim WorkHead(1)
        ReDim DLOLeftSideStart(1)
        ReDim DLOSillStart(1)
        ReDim DLORightSideStart(1)
        ReDim DLOHeadStart(1)

        If WorkOperation = "DoubleHung" Then
            ' This is the glass rectangle of each pane in drawing coordinates, inset from StartX
            ' and StartY; the lower pane is topped and the upper pane based at the proportion
            ' height.
            WorkLeftSide(0) = StartX + GlassLeftSideOffset(0)
            WorkSill(0) = StartY + GlassSillOffset(0)
            WorkRightSide(0) = StartX + FrameWidth - GlassRightSideOffset(0)
            WorkHead(0) = StartY + FrameCenterProportion - GlassHeadOffset(0)
            WorkLeftSide(1) = StartX + GlassLeftSideOffset(1)
            WorkSill(1) = StartY + FrameCenterProportion + 0 + GlassSillOffset(1)
            WorkRightSide(1) = StartX + FrameWidth - GlassRightSideOffset(1)
            WorkHead(1) = StartY + FrameHeight - GlassHeadOffset(1)
        Else
            WorkLeftSide(1) = StartX + GlassLeftSideOffset(1)
            WorkSill(1) = StartY + GlassSillOffset(1)
            WorkRightSide(1) = StartX + FrameWidth - GlassRightSideOffset(1)
            WorkHead(1) = StartY + FrameHeight - GlassHeadOffset(1)
        End If
        ' Each pane's daylight rectangle is inset from its glass rectangle: left and sill move in
        ' by adding their offsets, right and head by subtracting theirs.
        For k = 0 To MaxPaneNumber - 1
            DLOLeftSideStart(k) = WorkLeftSide(k) + DLOLeftSideOffset(k)
            DLOSillStart(k) = WorkSill(k) + DLOSillOffset(k)
            DLORightSideStart(k) = WorkRightSide(k) - DLORightSideOffset(k)
            DLOHeadStart(k) = WorkHead(k) - DLOHeadOffset(k)
        Next k
        'select the Daylight Opening from the glass collection
        If AddNewGlass Then
            G = New Glass
            If WorkOperation = "DoubleHung" Then
                DOG = New Glass
            End If
        Else
            If WorkOperation = "DoubleHung" Then
                ' An existing double hung list holds the lower pane at index 0 and the upper at
                ' index 1, matching the order the objects are added when the loop ends.
                G = CType(glass.Item(1), Glass)
                DOG = CType(glass.Item(0), Glass)
            Else
                G = CType(glass.Item(0), Glass)
            End If
        End If
        'clear the existing prime collection and reset
        G.oPC.ClearPrimes()
        G.GlassSegments.Clear()
        G.DOSegments.Clear()

        If WorkOperation = "DoubleHung" Then
            DOG.oPC.ClearPrimes()
            DOG.GlassSegments.Clear()
            DOG.DOSegments.Clear()
        End If

        'the starting point for the Daylight Opening is the bottom left corner
        'the starting point for the glass is the left widths, sill, or operation divider and head.
        'Step 1 Start at the Sill's closest point to the Head which is the left, operation divider or right sill Start
        'Step 2 move vertically to the Left or operation divider or right height
        'Step 3 move horizontally to the right or daylight opening's right start side's height
        'Step 4 move vertically to the sill or operation divider or left Start's height
        'Step 5 move horizontally to the Sill's Start at the left, right or operation divider height
        i = 0
        ' Each loop pass draws one nested outline, and the pass that draws the daylight opening
        ' clears FirstPane to end the loop.
        FirstPane = True
        While FirstPane
            If i = 0 Then
                ' Pass 0 is the outer frame, with no insets.
                JHO = 0.0
                TopHeadOffset = 0.0
                JRO = 0.0
                JLO = 0.0
                WorkName = "Outside Frame"
            Else
                ' Additional Detail entries are numbered from 1 and are read until the first
                ' missing sill offset; each becomes an Inside Frame outline.
                If Not IsNothing(m_AL("Additional Detail " & CStr(i) & " Sill Offset")) Then ' this means this is a real one
                    JHO = CSng(m_AL("Additional Detail " & CStr(i) & " Sill Offset").f)
                    TopHeadOffset = CSng(m_AL("Additional Detail " & CStr(i) & " Left Side Offset").f)
                    JRO = CSng(m_AL("Additional Detail " & CStr(i) & " Right Side Offset").f)
                    JLO = CSng(m_AL("Additional Detail " & CStr(i) & " Head Offset").f)
                    WorkName = "Inside Frame"
                Else                                ' this must be a non real glass
                    ' After the details come the glass pass and then the daylight pass. GlassFlag
                    ' stays set during the daylight pass, so the checks below test DLOFlag first.
                    If GlassFlag = False Then
                        If WorkOperation = "DoubleHung" Then
                            ' For a double hung the glass outline drawn here is the upper pane, so
                            ' its sill sits above the lower glass offsets, the proportion height
                            ' and the upper glass sill offset.
                            JHO = GlassSillOffset(0) + FrameCenterProportion + GlassHeadOffset(0) + GlassSillOffset(1)
                        Else
                            JHO = GlassSillOffset(1)
                        End If
                        TopHeadOffset = GlassLeftSideOffset(1)
                        JRO = GlassRightSideOffset(1)
                        JLO = GlassHeadOffset(1)
                        GlassFlag = True
                        WorkName = "Glass"
                    ElseIf DLOFlag = False Then
                        If WorkOperation = "DoubleHung" Then
                            ' The daylight insets are the upper glass insets plus the upper
                            ' daylight offsets.
                            JHO = GlassSillOffset(0) + FrameCenterProportion + GlassHeadOffset(0) + GlassSillOffset(1) + DLOSillOffset(1)
                        Else
                            JHO = GlassSillOffset(1) + DLOSillOffset(1)
                        End If
                        TopHeadOffset = GlassLeftSideOffset(1) + DLOLeftSideOffset(1)
                        JRO = GlassRightSideOffset(1) + DLORightSideOffset(1)
                        JLO = GlassHeadOffset(1) + DLOHeadOffset(1)
                        DLOFlag = True
                        WorkName = "Daylight Opening"
                    End If
                End If
            End If

            WorkOriginX = 0.0
            ' With Left facing, the short side is on the left and the full height on the right;
            ' Right facing mirrors this. In both cases DistanceOffset ends as the left edge height
            ' and HO as the right edge height.
            If FacingSide = "Left" Then
                If i <> 0 Then
                    ' JLO / Cos(FrameAngle) turns the head inset, measured square to the sloped
                    ' head, into a vertical drop. Adding or subtracting the side inset times
                    ' Tan(FrameAngle) shifts it by the slope's rise across that inset. On pass 0,
                    ' X1 and X2 are still zero.
                    X1 = CSng(JLO / Cos(FrameAngle) - TopHeadOffset * Math.Tan(FrameAngle))
                    X2 = CSng(JLO / Cos(FrameAngle) + TopHeadOffset * Math.Tan(FrameAngle))
                End If
                HO = FrameHeight - X2 - JHO
                ' While the inset head still clears the inset sill at the short side, the outline
                ' has four edges. Otherwise it is a triangle whose run is the right edge height
                ' divided by the slope, so HO 40 with a tangent of 0.4 gives a run of 100.
                If FrameShortSide - JHO > X1 Then
                    'depth is the Daylight Opening side
                    WorkHorizontal = FrameWidth - TopHeadOffset - JRO
                    ' On pass 0, with width 100, height 60 and short side 20, this gives
                    ' DistanceOffset 20, HO 60 and WorkHorizontal 100.
                    DistanceOffset = CType(FrameShortSide - X1 - JHO, Single)
                    WorkOriginX = StartX + TopHeadOffset
                Else
                    WorkHorizontal = CSng(HO / Math.Tan(FrameAngle))
                    DistanceOffset = 0.0
                    ' The triangle is anchored at the inset right side, so its origin moves right
                    ' by whatever width the slope cuts off.
                    WorkOriginX = StartX + FrameWidth - JRO - WorkHorizontal
                End If
            Else
                If i <> 0 Then
                    X1 = CSng(JLO / Cos(FrameAngle) - JRO * Math.Tan(FrameAngle))
                    X2 = CSng(JLO / Cos(FrameAngle) + JRO * Math.Tan(FrameAngle))
                End If
                DistanceOffset = FrameHeight - X2 - JHO
                ' Right facing starts the outline at StartX plus JRO.
                WorkOriginX = StartX + JRO

                If FrameShortSide - JHO > X1 Then
                    'depth is the Daylight Opening side
                    WorkHorizontal = FrameWidth - TopHeadOffset - JRO
                    ' This is the short right edge height of a four-edge outline; in the triangle
                    ' case below it is zero.
                    HO = CType(FrameShortSide - X1 - JHO, Single)
                Else
                    WorkHorizontal = CSng(DistanceOffset / Math.Tan(FrameAngle))
                    HO = 0.0
                End If
            End If
            ' Only the daylight opening outline is drawn filled.
            If DLOFlag Then
                WorkFill = Primes.PrimeFill.Filled
            Else
                WorkFill = Primes.PrimeFill.None
            End If
            oSubHoriz = New Primes.DrawRegion(WorkFill)

            If DLOFlag Then
                If WorkOperation = "DoubleHung" Then
                    ' The lower pane of a double hung is a plain rectangle, recorded as four
                    ' segments: up the left, across the top, down the right and back along the
                    ' sill.
                    DOG.DOStartX = StartX + GlassLeftSideOffset(0) + DLOLeftSideOffset(0)
                    DOG.DOStartY = StartY + GlassSillOffset(0) + DLOSillOffset(0)
                    DOG.DOWidth = FrameWidth - GlassRightSideOffset(0) - GlassLeftSideOffset(0) - DLORightSideOffset(0) - DLOLeftSideOffset(0)
                    DOG.DOHeight = FrameCenterProportion - DLOSillOffset(0) - DLOHeadOffset(0)
                    DOG.DOSegments.AddLineSegment(DOG.DOStartX, DOG.DOStartY, DOG.DOStartX, DOG.DOStartY + DOG.DOHeight)
                    DOG.DOSegments.AddLineSegment(DOG.DOStartX, DOG.DOStartY + DOG.DOHeight, DOG.DOStartX + DOG.DOWidth, DOG.DOStartY + DOG.DOHeight)
                    DOG.DOSegments.AddLineSegment(DOG.DOStartX + DOG.DOWidth, DOG.DOStartY + DOG.DOHeight, DOG.DOStartX + DOG.DOWidth, DOG.DOStartY)
                    DOG.DOSegments.AddLineSegment(DOG.DOStartX + DOG.DOWidth, DOG.DOStartY, DOG.DOStartX, DOG.DOStartY)
                End If
                ' The upper or only daylight opening takes the outline just computed. For a double
                ' hung its height is the short side less the sill and head insets.
                G.DOStartX = WorkOriginX
                G.DOStartY = StartY + JHO
                G.DOWidth = WorkHorizontal
                If WorkOperation = "DoubleHung" Then
                    G.DOHeight = FrameShortSide - JHO - JLO
                ElseIf FacingSide = "Left" Then
                    G.DOHeight = HO
                Else
                    G.DOHeight = DistanceOffset
                End If
            ElseIf GlassFlag Then
                If WorkOperation = "DoubleHung" Then
                    DOG.StartX = StartX + GlassLeftSideOffset(0)
                    DOG.StartY = StartY + GlassSillOffset(0)
                    DOG.Width = FrameWidth - GlassRightSideOffset(0) - GlassLeftSideOffset(0)
                    DOG.Height = FrameCenterProportion
                    DOG.GlassSegments.AddLineSegment(DOG.StartX, DOG.StartY, DOG.StartX, DOG.StartY + DOG.Height)
                    DOG.GlassSegments.AddLineSegment(DOG.StartX, DOG.StartY + DOG.Height, DOG.StartX + DOG.Width, DOG.StartY + DOG.Height)
                    DOG.GlassSegments.AddLineSegment(DOG.StartX + DOG.Width, DOG.StartY + DOG.Height, DOG.StartX + DOG.Width, DOG.StartY)
                    DOG.GlassSegments.AddLineSegment(DOG.StartX + DOG.Width, DOG.StartY, DOG.StartX, DOG.StartY)
                End If
                G.StartX = WorkOriginX
                G.StartY = StartY + JHO
                G.Width = WorkHorizontal
                If WorkOperation = "DoubleHung" Then
                    ' The upper pane's glass height is the short side less the lower glass
                    ' offsets, the proportion and the upper glass offsets.
                    G.Height = FrameShortSide - GlassSillOffset(0) - FrameCenterProportion - GlassHeadOffset(0) - GlassSillOffset(1) - GlassHeadOffset(1)
                ElseIf FacingSide = "Left" Then
                    G.Height = HO
                Else
                    G.Height = DistanceOffset
                End If
            End If

            ' The outline is traced from the bottom left: up the left edge, along the slope to the
            ' top right, down the right edge and back along the sill. On the glass or daylight
            ' pass each edge is also stored on G; frame passes store nothing.
            OMA = StartY + JHO
            WorkOriginXY = OMA + DistanceOffset
            ' A zero-height left edge is skipped, leaving a triangle of three edges.
            If DistanceOffset > 0.0 Then
                oSubHoriz.AddLine(WorkOriginX, OMA, WorkOriginX, WorkOriginXY)
                If DLOFlag Then
                    G.DOSegments.AddLineSegment(WorkOriginX, OMA, WorkOriginX, WorkOriginXY)
                ElseIf GlassFlag Then
                    G.GlassSegments.AddLineSegment(WorkOriginX, OMA, WorkOriginX, WorkOriginXY)
                End If
            End If
            OMA = WorkOriginXY
            WorkOriginXY = StartY + JHO + HO
            WorkOriginXX = WorkOriginX + WorkHorizontal
            oSubHoriz.AddLine(WorkOriginX, OMA, WorkOriginXX, WorkOriginXY)
            If DLOFlag Then
                G.DOSegments.AddLineSegment(WorkOriginX, OMA, WorkOriginXX, WorkOriginXY)
            ElseIf GlassFlag Then
                G.GlassSegments.AddLineSegment(WorkOriginX, OMA, WorkOriginXX, WorkOriginXY)
            End If
            ' From here WorkOriginX is the right x, and after the last edge OMA is the sill y.
            ' Both are still set when the loop ends and anchor the operation mark.
            WorkOriginX = WorkOriginXX
            OMA = WorkOriginXY
            WorkOriginXY = WorkOriginXY - HO
            If HO > 0.0 Then
                oSubHoriz.AddLine(WorkOriginX, OMA, WorkOriginX, WorkOriginXY)
                If DLOFlag Then
                    G.DOSegments.AddLineSegment(WorkOriginX, OMA, WorkOriginX, WorkOriginXY)
                ElseIf GlassFlag Then
                    G.GlassSegments.AddLineSegment(WorkOriginX, OMA, WorkOriginX, WorkOriginXY)
                End If
            End If
            WorkOriginXX = WorkOriginX - WorkHorizontal
            OMA = WorkOriginXY
            oSubHoriz.AddLine(WorkOriginX, OMA, WorkOriginXX, OMA)
            If DLOFlag Then
                G.DOSegments.AddLineSegment(WorkOriginX, OMA, WorkOriginXX, OMA)
            ElseIf GlassFlag Then
                G.GlassSegments.AddLineSegment(WorkOriginX, OMA, WorkOriginXX, OMA)
            End If
            ' Each outline gets its own layer, named after the pass.
            oPC = New Primes.LayerContainer(WorkName)
            oPC.AddPrime(oSubHoriz)
            oALLayers.Add(oPC)

            If WorkOperation = "DoubleHung" Then
                ' The lower pane's daylight or glass outline is added to the same layer as the
                ' upper one.
                If DLOFlag Then
                    oSubHoriz = New Primes.DrawRegion(Primes.PrimeFill.Filled)
                    For Each LSHORT In DOG.DOSegments
                        oSubHoriz.AddLine(LSHORT.StartX, LSHORT.StartY, LSHORT.EndX, LSHORT.EndY)
                    Next
                    oPC.AddPrime(oSubHoriz)
                ElseIf GlassFlag Then
                    oSubHoriz = New Primes.DrawRegion(Primes.PrimeFill.None)
                    For Each LSHORT In DOG.GlassSegments
                        oSubHoriz.AddLine(LSHORT.StartX, LSHORT.StartY, LSHORT.EndX, LSHORT.EndY)
                    Next
                    oPC.AddPrime(oSubHoriz)
                End If
                ' k still holds the value the earlier For loop ended on, 2 for a double hung, so
                ' this checks Additional Detail 3 Type. When that entry is present, a white
                ' horizontal line is drawn across the outline width at the proportion height,
                ' raised by the lower glass sill offset and lowered by the lower daylight head
                ' offset.
                If Not IsNothing(m_AL("Additional Detail " & CStr(k + 1) & " Type")) Then
                    OMA = StartY + GlassSillOffset(0) + FrameCenterProportion - DLOHeadOffset(0)
                    oPC.AddPrime(New Primes.DrawLine(WorkOriginX - WorkHorizontal, OMA, WorkOriginX, OMA, 0.0, Color.White, 0))
                End If
            End If
            ' The loop ends after the daylight pass. New Glass objects are added lower pane first,
            ' so indexes 0 and 1 match the lookup above.
            If DLOFlag Then
                FirstPane = False
                If AddNewGlass Then
                    If WorkOperation = "DoubleHung" Then
                        glass.Add(DOG)
                    End If
                    glass.Add(G)
                End If
            End If
            i = i + 1
        End While
        ReDim LeftOperation(2)
        ReDim RightOperation(2)
        If FacingSide = "Left" Then
            DistanceOffset = CSng(DistanceOffset)
            HO = CSng(HO)
        Else
            DistanceOffset = CSng(DistanceOffset)
            HO = CSng(HO)
        End If
        ' For an L operation the mark runs from the bottom right corner to the left edge and back
        ' up to the top of the right edge. The middle point sits at half HO unless that reaches
        ' the left edge height, in which case it sits at half the left edge height.
        If InStr(WorkOperation, "L") > 0 Then
            LeftOperation(0) = WorkOriginX
            RightOperation(0) = OMA
            LeftOperation(1) = WorkOriginX - WorkHorizontal
            If HO / 2 < DistanceOffset Then
                RightOperation(1) = OMA + HO / 2
            Else
                RightOperation(1) = OMA + DistanceOffset / 2
            End If
            LeftOperation(2) = WorkOriginX
            RightOperation(2) = OMA + HO
        ElseIf InStr(WorkOperation, "R") > 0 Then
            ' R mirrors this: from the bottom left corner to the right edge and back to the top of
            ' the left edge. The middle point sits at half the left edge height unless that
            ' reaches HO, in which case it sits at half HO.
            LeftOperation(0) = WorkOriginX - WorkHorizontal
            RightOperation(0) = OMA
            LeftOperation(1) = WorkOriginX
            If DistanceOffset / 2 < HO Then
                RightOperation(1) = OMA + DistanceOffset / 2
            Else
                RightOperation(1) = OMA + HO / 2
            End If
            LeftOperation(2) = WorkOriginX - WorkHorizontal
            RightOperation(2) = OMA + DistanceOffset
        End If
        ' LeftOperation(0) stays zero when the operation contains neither letter, so no Operation
        ' layer is added then.
        If LeftOperation(0) > 0 Then
            oOperationLayerContainer = New Primes.LayerContainer("Operation")
            oOperationLayerContainer.AddPrime(New Primes.DrawLine(LeftOperation(0), RightOperation(0), LeftOperation(1), RightOperation(1), 0.0, Color.White, 1))
            oOperationLayerContainer.AddPrime(New Primes.DrawLine(LeftOperation(1), RightOperation(1), LeftOperation(2), RightOperation(2), 0.0, Color.White, 1))
            oALLayers.Add(oOperationLayerContainer)
        End If

        Return oALPrimeContainers
    End Function

End Class
