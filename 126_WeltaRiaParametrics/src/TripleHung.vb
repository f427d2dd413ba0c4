' Builds the drawing layers and glass data for a frame split into three stacked glass panes, each
' with an inner daylight opening. DrawMeLayers reads every size and option from m_AL and derives
' the pane and daylight-opening rectangles. It then appends named layer containers to the caller's
' oALLayers in a fixed order, using DrawRectangleRegen for closed rectangles and DrawArrow for
' operation arrows. The same pane geometry is written into the glass list, which is created and
' filled on first use and afterwards updated in place. An optional simulated arch replaces the top
' of the upper daylight opening with a circular arc, both in the layers and in the glass data.
Imports System.Drawing
Imports System.Math
Imports DorroTo.RenderControl.Primes
Imports WeltaRia

Public Class TripleHung
    Inherits Parametric

#Region "  Private Drawing Functions  "

    ''' <summary>
    ''' Returns a closed four-edge region, each edge starting where the previous one ends: from
    ''' (p1x, p1y) to (p1x, p1y + pHeight), across to the far corner, back, and home again, filled
    ''' per eFill. Callers pass width and height as end minus start, so a negative value simply
    ''' places the rectangle on the other side of p1.
    ''' </summary>
    Private Function DrawRectangleRegen(ByVal p1x As Single, ByVal p1y As Single, ByVal pWidth As Single, ByVal pHeight As Single, _
                     ByVal linecolor As System.Drawing.Color, ByVal linestyle As Short, ByVal linewidth As Single, ByVal eFill As DorroTo.RenderControl.Primes.PrimeFill) As DrawRegion
        Dim FRect As New DrawRegion(eFill)
        FRect.AddLine(p1x, p1y, p1x, p1y + pHeight)
        FRect.AddLine(p1x, p1y + pHeight, p1x + pWidth, p1y + pHeight)
        FRect.AddLine(p1x + pWidth, p1y + pHeight, p1x + pWidth, p1y)
        FRect.AddLine(p1x + pWidth, p1y, p1x, p1y)
        Return FRect
    End Function

    ''' <summary>
    ''' Builds a filled arrow polygon sized to sit inside the box given by DOStartX, DOStartY,
    ''' DOWidth and DOHeight. Direction is matched by substring in this order: a capital L or R
    ''' (horizontal, tested first), then Up, then any D, then Both, the last three ignoring case. A
    ''' string that matches none of them yields an empty region. Every branch keeps a 3:2
    ''' long-to-short side ratio.
    ''' </summary>
    Private Function DrawArrow(ByVal oFill As DorroTo.RenderControl.Primes.PrimeFill, ByVal DOStartX As Single, ByVal DOStartY As Single, ByVal DOWidth As Single, ByVal DOHeight As Single, ByVal Direction As String) As DrawRegion
        Dim DROA As New DrawRegion(oFill)
        DROA.KeepColorWhenSelected = True
        Dim ArrowWidth As Single
        Dim ArrowHeight As Single
        Dim ArrowStartX As Single
        Dim ArrowStartY As Single
        ' Horizontal arrows start at a third of the box width, with a height two thirds of that.
        ' If that height reaches a third of the box height, it is capped there and the width is
        ' rescaled to keep 3:2. Example: a 60 x 15 box gives width 20 and height 13.3; since 13.3
        ' >= 5, height becomes 5 and width 7.5.
        If InStr(Direction, "L") > 0 Or InStr(Direction, "R") > 0 Then
            ArrowWidth = DOWidth * (1.0F / 3.0F)
            ArrowHeight = ArrowWidth * 2 / 3
            If ArrowHeight >= DOHeight * (1.0F / 3.0F) Then
                ArrowHeight = DOHeight * (1.0F / 3.0F)
                ArrowWidth = ArrowHeight * 3 / 2
            End If
            ArrowStartX = DOStartX + (DOWidth - ArrowWidth) / 2
            ' ArrowStartY is the vertical centre of the box because the horizontal shapes are
            ' drawn symmetrically above and below it.
            ArrowStartY = DOStartY + DOHeight / 2
        Else
            ' Vertical arrows start at a third of the box height, with a width two thirds of that,
            ' capped at a third of the box width. Example: a box 30 wide and 60 tall gives height
            ' 20 and width 13.3; since 13.3 >= 10, width becomes 10 and height 15. The arrow is
            ' then placed at DOStartX + 10 and DOStartY + 22.5.
            ArrowHeight = DOHeight * (1.0F / 3.0F)
            ArrowWidth = ArrowHeight * 2 / 3
            If ArrowWidth >= DOWidth * (1.0F / 3.0F) Then
                ArrowWidth = DOWidth * (1.0F / 3.0F)
                ArrowHeight = ArrowWidth * 3 / 2
            End If
            ArrowStartX = DOStartX + (DOWidth - ArrowWidth) / 2
            ArrowStartY = DOStartY + (DOHeight - ArrowHeight) / 2
        End If
        If InStr(Direction, "L") > 0 Then
            ' The tip is at (ArrowStartX, ArrowStartY). The head reaches a third of the width
            ' inward and spans ArrowWidth/3 either side of centre. The shaft runs to the far end
            ' with a half-height of ArrowWidth/6, so the total height is 2/3 of the width, which
            ' equals ArrowHeight.
            DROA.AddLine(ArrowStartX, ArrowStartY, ArrowStartX + ArrowWidth / 3, ArrowStartY + ArrowWidth / 3) 'p1
            DROA.AddLine(ArrowStartX + ArrowWidth / 3, ArrowStartY + ArrowWidth / 3, ArrowStartX + ArrowWidth / 3, ArrowStartY + ArrowWidth / 6) 'p2
            DROA.AddLine(ArrowStartX + ArrowWidth / 3, ArrowStartY + ArrowWidth / 6, ArrowStartX + ArrowWidth, ArrowStartY + ArrowWidth / 6) 'p3
            DROA.AddLine(ArrowStartX + ArrowWidth, ArrowStartY + ArrowWidth / 6, ArrowStartX + ArrowWidth, ArrowStartY - ArrowWidth / 6) 'p4
            DROA.AddLine(ArrowStartX + ArrowWidth, ArrowStartY - ArrowWidth / 6, ArrowStartX + ArrowWidth / 3, ArrowStartY - ArrowWidth / 6) 'p5
            DROA.AddLine(ArrowStartX + ArrowWidth / 3, ArrowStartY - ArrowWidth / 6, ArrowStartX + ArrowWidth / 3, ArrowStartY - ArrowWidth / 3) 'p6
            DROA.AddLine(ArrowStartX + ArrowWidth / 3, ArrowStartY - ArrowWidth / 3, ArrowStartX, ArrowStartY) 'p7
        ElseIf InStr(Direction, "R") > 0 Then
            ' Mirror of the left arrow: the shaft starts at ArrowStartX, the head begins two
            ' thirds along, and the tip lies at ArrowStartX + ArrowWidth.
            DROA.AddLine(ArrowStartX, ArrowStartY - ArrowWidth / 6, ArrowStartX, ArrowStartY + ArrowWidth / 6) 'p1
            DROA.AddLine(ArrowStartX, ArrowStartY + ArrowWidth / 6, ArrowStartX + ArrowWidth * 2 / 3, ArrowStartY + ArrowWidth / 6) 'p2
            DROA.AddLine(ArrowStartX + ArrowWidth * 2 / 3, ArrowStartY + ArrowWidth / 6, ArrowStartX + ArrowWidth * 2 / 3, ArrowStartY + ArrowWidth / 3) 'p3
            DROA.AddLine(ArrowStartX + ArrowWidth * 2 / 3, ArrowStartY + ArrowWidth / 3, ArrowStartX + ArrowWidth, ArrowStartY) 'p4
            DROA.AddLine(ArrowStartX + ArrowWidth, ArrowStartY, ArrowStartX + ArrowWidth * 2 / 3, ArrowStartY - ArrowWidth / 3) 'p5
            DROA.AddLine(ArrowStartX + ArrowWidth * 2 / 3, ArrowStartY - ArrowWidth / 3, ArrowStartX + ArrowWidth * 2 / 3, ArrowStartY - ArrowWidth / 6) 'p6
            DROA.AddLine(ArrowStartX + ArrowWidth * 2 / 3, ArrowStartY - ArrowWidth / 6, ArrowStartX, ArrowStartY - ArrowWidth / 6) 'p7
        ElseIf InStr(Direction, "Up", CompareMethod.Text) > 0 Then
            ' The tip is at the larger Y, ArrowStartY + ArrowHeight, and the head occupies the top
            ' third. The shaft is inset ArrowHeight/6 from each side; with the 3:2 ratio that
            ' equals ArrowWidth/4, so the shaft is always half the arrow width and centred.
            DROA.AddLine(ArrowStartX + ArrowWidth / 2, ArrowStartY + ArrowHeight, ArrowStartX + ArrowWidth, ArrowStartY + ArrowHeight - ArrowHeight / 3) 'p1
            DROA.AddLine(ArrowStartX + ArrowWidth, ArrowStartY + ArrowHeight - ArrowHeight / 3, ArrowStartX + ArrowWidth - ArrowHeight / 6, ArrowStartY + ArrowHeight - ArrowHeight / 3) 'p2
            DROA.AddLine(ArrowStartX + ArrowWidth - ArrowHeight / 6, ArrowStartY + ArrowHeight - ArrowHeight / 3, ArrowStartX + ArrowWidth - ArrowHeight / 6, ArrowStartY) 'p3
            DROA.AddLine(ArrowStartX + ArrowWidth - ArrowHeight / 6, ArrowStartY, ArrowStartX + ArrowHeight / 6, ArrowStartY) 'p4
            DROA.AddLine(ArrowStartX + ArrowHeight / 6, ArrowStartY, ArrowStartX + ArrowHeight / 6, ArrowStartY + ArrowHeight * 2 / 3) 'p5
            DROA.AddLine(ArrowStartX + ArrowHeight / 6, ArrowStartY + ArrowHeight * 2 / 3, ArrowStartX, ArrowStartY + ArrowHeight * 2 / 3) 'p6
            DROA.AddLine(ArrowStartX, ArrowStartY + ArrowHeight * 2 / 3, ArrowStartX + ArrowWidth / 2, ArrowStartY + ArrowHeight) 'p7
        ElseIf InStr(Direction, "D", CompareMethod.Text) > 0 Then
            ' Same outline flipped: the tip is at ArrowStartY, the head base at ArrowStartY +
            ' ArrowHeight/3, and the shaft runs up to ArrowStartY + ArrowHeight.
            DROA.AddLine(ArrowStartX + ArrowWidth / 2, ArrowStartY, ArrowStartX + ArrowWidth, ArrowStartY + ArrowHeight - ArrowHeight * 2 / 3) 'p1
            DROA.AddLine(ArrowStartX + ArrowWidth, ArrowStartY + ArrowHeight - ArrowHeight * 2 / 3, ArrowStartX + ArrowWidth - ArrowHeight / 6, ArrowStartY + ArrowHeight - ArrowHeight * 2 / 3) 'p2
            DROA.AddLine(ArrowStartX + ArrowWidth - ArrowHeight / 6, ArrowStartY + ArrowHeight - ArrowHeight * 2 / 3, ArrowStartX + ArrowWidth - ArrowHeight / 6, ArrowStartY + ArrowHeight) 'p3
            DROA.AddLine(ArrowStartX + ArrowWidth - ArrowHeight / 6, ArrowStartY + ArrowHeight, ArrowStartX + ArrowHeight / 6, ArrowStartY + ArrowHeight) 'p4
            DROA.AddLine(ArrowStartX + ArrowHeight / 6, ArrowStartY + ArrowHeight, ArrowStartX + ArrowHeight / 6, ArrowStartY + ArrowHeight - ArrowHeight * 2 / 3) 'p5
            DROA.AddLine(ArrowStartX + ArrowHeight / 6, ArrowStartY + ArrowHeight - ArrowHeight * 2 / 3, ArrowStartX, ArrowStartY + ArrowHeight - ArrowHeight * 2 / 3) 'p6
            DROA.AddLine(ArrowStartX, ArrowStartY + ArrowHeight - ArrowHeight * 2 / 3, ArrowStartX + ArrowWidth / 2, ArrowStartY) 'p7
        ElseIf InStr(Direction, "Both", CompareMethod.Text) > 0 Then
            ' Ten edges. The upper head and shaft match the Up arrow; then, at ArrowStartY, a
            ' second full-width head points down to ArrowStartY - ArrowHeight/3. The shape
            ' therefore spans 4/3 of ArrowHeight and extends that extra third below the centred
            ' box.
            DROA.AddLine(ArrowStartX + ArrowWidth / 2, ArrowStartY + ArrowHeight, ArrowStartX + ArrowWidth, ArrowStartY + ArrowHeight - ArrowHeight / 3) 'p1
            DROA.AddLine(ArrowStartX + ArrowWidth, ArrowStartY + ArrowHeight - ArrowHeight / 3, ArrowStartX + ArrowWidth - ArrowHeight / 6, ArrowStartY + ArrowHeight - ArrowHeight / 3) 'p2
            DROA.AddLine(ArrowStartX + ArrowWidth - ArrowHeight / 6, ArrowStartY + ArrowHeight - ArrowHeight / 3, ArrowStartX + ArrowWidth - ArrowHeight / 6, ArrowStartY) 'p3
            DROA.AddLine(ArrowStartX + ArrowWidth - ArrowHeight / 6, ArrowStartY, ArrowStartX + ArrowWidth, ArrowStartY) 'p4
            DROA.AddLine(ArrowStartX + ArrowWidth, ArrowStartY, ArrowStartX + ArrowWidth / 2, ArrowStartY - ArrowHeight / 3) 'p5
            DROA.AddLine(ArrowStartX + ArrowWidth / 2, ArrowStartY - ArrowHeight / 3, ArrowStartX, ArrowStartY) 'p6
            DROA.AddLine(ArrowStartX, ArrowStartY, ArrowStartX + ArrowHeight / 6, ArrowStartY) 'p7
            DROA.AddLine(ArrowStartX + ArrowHeight / 6, ArrowStartY, ArrowStartX + ArrowHeight / 6, ArrowStartY + ArrowHeight - ArrowHeight / 3) 'p8
            DROA.AddLine(ArrowStartX + ArrowHeight / 6, ArrowStartY + ArrowHeight * 2 / 3, ArrowStartX, ArrowStartY + ArrowHeight * 2 / 3) 'p9
            DROA.AddLine(ArrowStartX, ArrowStartY + ArrowHeight * 2 / 3, ArrowStartX + ArrowWidth / 2, ArrowStartY + ArrowHeight) 'p10
        End If
        Return DROA
    End Function

#End Region

#Region "  DrawMeLayers  "

    ''' <summary>
    ''' Appends this unit's layers to oALLayers and refreshes glass from the parameters in m_AL.
    ''' Layers reach the caller only through oALLayers; nothing is added to the returned list in
    ''' this method.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As ArrayList) As ArrayList
        Dim ReturnArray As New ArrayList
        Dim AllowGlassUpdate As Boolean
        Dim FrameWidth As Single
        Dim FrameHeight As Single
        Dim NumberOfGlassPanes As Integer
        Dim BottomProportion As Single
        Dim CenterProportion As Single
        Dim ProportionType As String
        Dim bSimulatedArch As Boolean
        Dim ArchRadius As Single
        Dim ArchSpacing As Single
        Dim StartX As Single
        Dim StartY As Single
        Dim bDrawLowerGlass As Boolean
        Dim bDrawCenterGlass As Boolean
        Dim bDrawUpperGlass As Boolean
        Dim GlassSillOffset() As Single
        Dim GlassLeftSideOffset() As Single
        Dim GlassRightSideOffset() As Single
        Dim GlassHeadOffset() As Single
        Dim DOSillOffset() As Single
        Dim DOLeftSideOffset() As Single
        Dim DORightSideOffset() As Single
        Dim DOHeadOffset() As Single
        Dim GlassStartX() As Single
        Dim GlassStartY() As Single
        Dim GlassEndX() As Single
        Dim GlassEndY() As Single
        Dim DOStartX() As Single
        Dim DOStartY() As Single
        Dim DOEndX() As Single
        Dim DOEndY() As Single

        Dim Pos As Integer
        Dim bDummyGlass As Boolean
        ' Panes are appended only when the list is absent or empty. An existing non-empty list
        ' is updated in place, in the order of the drawn panes, and no entries are added.
        If glass Is Nothing Then
            ' A list created here starts empty, so every drawn pane below is added to it as a new
            ' entry.
            glass = New GlassList
            AllowGlassUpdate = True
        ElseIf glass.Count > 0 Then
            AllowGlassUpdate = False
        Else
            AllowGlassUpdate = True
        End If
        ' =================================================================================================
        ' Initializing internal variables.
        ' =================================================================================================
        FrameWidth = m_AL("Frame Width").f
        FrameHeight = m_AL("Frame Height").f
        ' The pane count is fixed at three. All the arrays below are sized for indexes 0 to 2: 0
        ' is the lower pane, 1 the centre and 2 the upper.
        NumberOfGlassPanes = 3
        BottomProportion = m_AL("Bottom Proportion").f
        CenterProportion = m_AL("Center Proportion").f
        ProportionType = m_AL("Proportion Type").sB
        ' Arch settings are read only when Simulated Arch is exactly Yes. Otherwise bSimulatedArch
        ' stays False and the radius and spacing stay 0.
        If Not m_AL("Simulated Arch") Is Nothing Then
            If m_AL("Simulated Arch").sB = "Yes" Then
                bSimulatedArch = True
                If Not m_AL("Simulated Arch Radius") Is Nothing Then
                    ArchRadius = m_AL("Simulated Arch Radius").f
                End If
                ' The radius is raised to at least FrameWidth. With non-negative offsets the upper
                ' daylight opening is no wider than the frame, so its half-width over the radius
                ' is at most 1/2. That keeps the Sqrt and ACos arguments below valid and limits
                ' the arc sweep to 60 degrees.
                If ArchRadius < FrameWidth Then
                    ArchRadius = FrameWidth
                End If
                If Not m_AL("Simulated Arch Spacing") Is Nothing Then
                    ArchSpacing = m_AL("Simulated Arch Spacing").f
                End If
            End If
        End If
        ' Upper left corner of the frame.
        StartX = m_AL("StartX").f
        StartY = m_AL("StartY").f

        ' Each pane flag defaults to True when its key is absent. When the key is present, only
        ' the exact value True keeps the pane on, because the single-line Else binds to the inner
        ' If.
        bDrawLowerGlass = True : If Not m_AL("Draw Lower Glass") Is Nothing Then If m_AL("Draw Lower Glass").sB = "True" Then bDrawLowerGlass = True Else bDrawLowerGlass = False
        bDrawCenterGlass = True : If Not m_AL("Draw Middle Glass") Is Nothing Then If m_AL("Draw Middle Glass").sB = "True" Then bDrawCenterGlass = True Else bDrawCenterGlass = False
        bDrawUpperGlass = True : If Not m_AL("Draw Upper Glass") Is Nothing Then If m_AL("Draw Upper Glass").sB = "True" Then bDrawUpperGlass = True Else bDrawUpperGlass = False

        ReDim GlassSillOffset(2)
        ReDim GlassLeftSideOffset(2)
        ReDim GlassRightSideOffset(2)
        ReDim GlassHeadOffset(2)
        ReDim DOSillOffset(2)
        ReDim DOLeftSideOffset(2)
        ReDim DORightSideOffset(2)
        ReDim DOHeadOffset(2)
        ' The twelve glass offsets come under one of two naming schemes. The presence of Glass
        ' Lower Sill Offset alone decides which scheme all twelve reads use.
        If Not m_AL("Glass Lower Sill Offset") Is Nothing Then
            GlassSillOffset(0) = m_AL("Glass Lower Sill Offset").f
            GlassLeftSideOffset(0) = m_AL("Glass Lower Left Side Offset").f
            GlassRightSideOffset(0) = m_AL("Glass Lower Right Side Offset").f
            GlassHeadOffset(0) = m_AL("Glass Lower Head Offset").f
            GlassSillOffset(1) = m_AL("Glass Center Sill Offset").f
            GlassLeftSideOffset(1) = m_AL("Glass Center Left Side Offset").f
            GlassRightSideOffset(1) = m_AL("Glass Center Right Side Offset").f
            GlassHeadOffset(1) = m_AL("Glass Center Head Offset").f
            GlassSillOffset(2) = m_AL("Glass Upper Sill Offset").f
            GlassLeftSideOffset(2) = m_AL("Glass Upper Left Side Offset").f
            GlassRightSideOffset(2) = m_AL("Glass Upper Right Side Offset").f
            GlassHeadOffset(2) = m_AL("Glass Upper Head Offset").f
        Else
            GlassSillOffset(0) = m_AL("Lower Glass Sill Offset").f
            GlassLeftSideOffset(0) = m_AL("Lower Glass Left Side Offset").f
            GlassRightSideOffset(0) = m_AL("Lower Glass Right Side Offset").f
            GlassHeadOffset(0) = m_AL("Lower Glass Head Offset").f
            GlassSillOffset(1) = m_AL("Center Glass Sill Offset").f
            GlassLeftSideOffset(1) = m_AL("Center Glass Left Side Offset").f
            GlassRightSideOffset(1) = m_AL("Center Glass Right Side Offset").f
            GlassHeadOffset(1) = m_AL("Center Glass Head Offset").f
            GlassSillOffset(2) = m_AL("Upper Glass Sill Offset").f
            GlassLeftSideOffset(2) = m_AL("Upper Glass Left Side Offset").f
            GlassRightSideOffset(2) = m_AL("Upper Glass Right Side Offset").f
            GlassHeadOffset(2) = m_AL("Upper Glass Head Offset").f
        End If
        ' Daylight-opening offsets are measured inward from the glass edges. As with the glass
        ' offsets, a single key selects the naming scheme for all twelve reads.
        If Not m_AL("Daylight Opening Lower Sill Offset from Glass") Is Nothing Then
            DOSillOffset(0) = m_AL("Daylight Opening Lower Sill Offset from Glass").f
            DOLeftSideOffset(0) = m_AL("Daylight Opening Lower Left Side Offset from Glass").f
            DORightSideOffset(0) = m_AL("Daylight Opening Lower Right Side Offset from Glass").f
            DOHeadOffset(0) = m_AL("Daylight Opening Lower Head Offset from Glass").f
            DOSillOffset(1) = m_AL("Daylight Opening Center Sill Offset from Glass").f
            DOLeftSideOffset(1) = m_AL("Daylight Opening Center Left Side Offset from Glass").f
            DORightSideOffset(1) = m_AL("Daylight Opening Center Right Side Offset from Glass").f
            DOHeadOffset(1) = m_AL("Daylight Opening Center Head Offset from Glass").f
            DOSillOffset(2) = m_AL("Daylight Opening Upper Sill Offset from Glass").f
            DOLeftSideOffset(2) = m_AL("Daylight Opening Upper Left Side Offset from Glass").f
            DORightSideOffset(2) = m_AL("Daylight Opening Upper Right Side Offset from Glass").f
            DOHeadOffset(2) = m_AL("Daylight Opening Upper Head Offset from Glass").f
        Else
            DOSillOffset(0) = m_AL("Lower Glass to Daylight Opening Sill Offset").f
            DOLeftSideOffset(0) = m_AL("Lower Glass to Daylight Opening Left Side Offset").f
            DORightSideOffset(0) = m_AL("Lower Glass to Daylight Opening Right Side Offset").f
            DOHeadOffset(0) = m_AL("Lower Glass to Daylight Opening Head Offset").f
            DOSillOffset(1) = m_AL("Center Glass to Daylight Opening Sill Offset").f
            DOLeftSideOffset(1) = m_AL("Center Glass to Daylight Opening Left Side Offset").f
            DORightSideOffset(1) = m_AL("Center Glass to Daylight Opening Right Side Offset").f
            DOHeadOffset(1) = m_AL("Center Glass to Daylight Opening Head Offset").f
            DOSillOffset(2) = m_AL("Upper Glass to Daylight Opening Sill Offset").f
            DOLeftSideOffset(2) = m_AL("Upper Glass to Daylight Opening Left Side Offset").f
            DORightSideOffset(2) = m_AL("Upper Glass to Daylight Opening Right Side Offset").f
            DOHeadOffset(2) = m_AL("Upper Glass to Daylight Opening Head Offset").f
        End If

        ReDim GlassStartX(2)
        ReDim GlassStartY(2)
        ReDim GlassEndX(2)
        ReDim GlassEndY(2)
        ReDim DOStartX(2)
        ReDim DOStartY(2)
        ReDim DOEndX(2)
        ReDim DOEndY(2)

        ' Panes stack along Y from StartY: sill and head offsets are added moving through the
        ' stack, and the upper pane's head offset is subtracted from StartY + FrameHeight. The
        ' lower and centre pane heights are BottomProportion and CenterProportion; the upper pane
        ' takes whatever remains.
        GlassStartX(0) = StartX + GlassLeftSideOffset(0)
        GlassStartY(0) = StartY + GlassSillOffset(0)
        GlassEndX(0) = StartX + FrameWidth - GlassRightSideOffset(0)
        GlassEndY(0) = StartY + GlassSillOffset(0) + BottomProportion

        GlassStartX(1) = StartX + GlassLeftSideOffset(1)
        ' Example: StartY 0, FrameHeight 100, every sill offset 2, every head offset 1 and both
        ' proportions 30. The lower pane spans 2 to 32, the centre 32 + 1 + 2 = 35 to 65, and the
        ' upper 65 + 1 + 2 = 68 to 99.
        GlassStartY(1) = StartY + GlassSillOffset(0) + BottomProportion + GlassHeadOffset(0) + GlassSillOffset(1)
        GlassEndX(1) = StartX + FrameWidth - GlassRightSideOffset(1)
        GlassEndY(1) = StartY + GlassSillOffset(0) + BottomProportion + GlassHeadOffset(0) + GlassSillOffset(1) + CenterProportion

        GlassStartX(2) = StartX + GlassLeftSideOffset(2)
        GlassStartY(2) = StartY + GlassSillOffset(0) + BottomProportion + GlassHeadOffset(0) + GlassSillOffset(1) + CenterProportion + GlassHeadOffset(1) + GlassSillOffset(2)
        GlassEndX(2) = StartX + FrameWidth - GlassRightSideOffset(2)
        GlassEndY(2) = StartY + FrameHeight - GlassHeadOffset(2)
        ' Each daylight opening is its pane shrunk by the four DO offsets: DOStart is the pane
        ' start plus the offset, and DOEnd is the pane end minus the offset.
        For Pos = 0 To NumberOfGlassPanes - 1
            DOStartX(Pos) = GlassStartX(Pos) + DOLeftSideOffset(Pos)
            DOStartY(Pos) = GlassStartY(Pos) + DOSillOffset(Pos)
            DOEndX(Pos) = GlassEndX(Pos) - DORightSideOffset(Pos)
            DOEndY(Pos) = GlassEndY(Pos) - DOHeadOffset(Pos)
        Next

        ' Layers are appended in a fixed order: outside of frame, inside of frame, each enabled
        ' glass pane, then the three daylight openings with their optional arrows. The outside
        ' layer is the whole frame rectangle.
        Dim LOFLayers As New DorroTo.RenderControl.Primes.LayerContainer("Outside Of Frame")
        LOFLayers.AddPrime(DrawRectangleRegen(StartX, StartY, FrameWidth, FrameHeight, Color.White, 0, 0, 0))
        oALLayers.Add(LOFLayers)
        Dim LIFLayers As New DorroTo.RenderControl.Primes.LayerContainer("Inside Of Frame")
        ' Additional details are numbered from 1 and read until the first missing Type key, so a
        ' gap in the numbering ends the loop.
        Pos = 1
        Dim FrameX1 As Single
        Dim FrameY1 As Single
        Dim FrameX2 As Single
        Dim FrameY2 As Single
        Dim DOSegment As Integer
        Dim DOX1 As Single
        Dim DOY1 As Single
        Dim DOX2 As Single
        Dim DOY2 As Single
        Dim DOInterlockY As Single
        While Not (IsNothing(m_AL("Additional Detail " & Pos & " Type")))
            ' The Frame test comes first, so a type containing both Frame and Day is drawn as a
            ' frame inset. Side Offset is applied to both the left and the right edge.
            If InStr(m_AL("Additional Detail " & Pos & " Type").sB, "Frame") > 0 Then
                FrameX1 = StartX + m_AL("Additional Detail " & Pos & " Side Offset").f
                FrameY1 = StartY + m_AL("Additional Detail " & Pos & " Sill Offset").f
                FrameX2 = StartX + FrameWidth - m_AL("Additional Detail " & Pos & " Side Offset").f
                FrameY2 = StartY + FrameHeight - m_AL("Additional Detail " & Pos & " Head Offset").f
                LIFLayers.AddPrime(DrawRectangleRegen(FrameX1, FrameY1, FrameX2 - FrameX1, FrameY2 - FrameY1, Color.White, 0, 0, 0))
            ElseIf InStr(m_AL("Additional Detail " & Pos & " Type").sB, "Day") > 0 Then
                ' The digit in the type picks the opening: 1 for lower, 2 for centre, anything
                ' else for upper. Because 1 is tested first, a type containing both digits maps to
                ' the lower opening.
                If InStr(m_AL("Additional Detail " & Pos & " Type").sB, "1") > 0 Then
                    DOSegment = 0
                ElseIf InStr(m_AL("Additional Detail " & Pos & " Type").sB, "2") > 0 Then
                    DOSegment = 1
                Else
                    DOSegment = 2
                End If
                ' Unlike the frame inset, these offsets grow the chosen daylight-opening rectangle
                ' outward on every side, with Side Offset used on both left and right.
                DOX1 = DOStartX(DOSegment) - m_AL("Additional Detail " & Pos & " Side Offset").f
                DOY1 = DOStartY(DOSegment) - m_AL("Additional Detail " & Pos & " Sill Offset").f
                DOX2 = DOEndX(DOSegment) + m_AL("Additional Detail " & Pos & " Side Offset").f
                DOY2 = DOEndY(DOSegment) + m_AL("Additional Detail " & Pos & " Head Offset").f
                LIFLayers.AddPrime(DrawRectangleRegen(DOX1, DOY1, DOX2 - DOX1, DOY2 - DOY1, Color.White, 0, 0, 0))
            Else
                '  Interlock Additional Type
                If FrameX1 <= 0 Then
                    FrameX1 = StartX
                    FrameX2 = FrameX1 + FrameWidth
                End If
                ' Two horizontal lines are drawn, each placed Interlock Offset beyond the head
                ' edge of the lower and of the centre daylight opening.
                DOInterlockY = DOEndY(0) + m_AL("Additional Detail " & Pos & " Interlock Offset").f
                LIFLayers.AddPrime(New DorroTo.RenderControl.Primes.DrawLine(FrameX1, DOInterlockY, FrameX2, DOInterlockY, 0, Color.White, 0))
                DOInterlockY = DOEndY(1) + m_AL("Additional Detail " & Pos & " Interlock Offset").f
                LIFLayers.AddPrime(New DorroTo.RenderControl.Primes.DrawLine(FrameX1, DOInterlockY, FrameX2, DOInterlockY, 0, Color.White, 0))
            End If
            Pos = Pos + 1
        End While
        oALLayers.Add(LIFLayers)
        ' Glass layers are drawn only for enabled panes, but the daylight-opening layers below are
        ' drawn for all three panes regardless of the flags.
        If bDrawLowerGlass Then
            Dim BGLayers As New DorroTo.RenderControl.Primes.LayerContainer("Bottom Glass")
            BGLayers.AddPrime(DrawRectangleRegen(GlassStartX(0), GlassStartY(0), GlassEndX(0) - GlassStartX(0), GlassEndY(0) - GlassStartY(0), Color.White, 0, 0, 0))
            oALLayers.Add(BGLayers)
        End If
        If bDrawCenterGlass Then
            Dim CGLayers As New DorroTo.RenderControl.Primes.LayerContainer("Center Glass")
            CGLayers.AddPrime(DrawRectangleRegen(GlassStartX(1), GlassStartY(1), GlassEndX(1) - GlassStartX(1), GlassEndY(1) - GlassStartY(1), Color.White, 0, 0, 0))
            oALLayers.Add(CGLayers)
        End If
        If bDrawUpperGlass Then
            Dim TGLayers As New DorroTo.RenderControl.Primes.LayerContainer("Top Glass")
            TGLayers.AddPrime(DrawRectangleRegen(GlassStartX(2), GlassStartY(2), GlassEndX(2) - GlassStartX(2), GlassEndY(2) - GlassStartY(2), Color.White, 0, 0, 0))
            oALLayers.Add(TGLayers)
        End If
        Dim BDOLayers As New DorroTo.RenderControl.Primes.LayerContainer("Bottom Daylight Opening")
        ' Daylight-opening rectangles are built with fill 2, while the frame, detail and glass
        ' outlines use fill 0.
        BDOLayers.AddPrime(DrawRectangleRegen(DOStartX(0), DOStartY(0), DOEndX(0) - DOStartX(0), DOEndY(0) - DOStartY(0), Color.White, 0, 0, 2))
        oALLayers.Add(BDOLayers)
        ' Only the presence of Up Operation matters, not its value. The arrow is placed in the
        ' lower opening.
        If Not m_AL("Up Operation") Is Nothing Then
            Dim ArrowLayer As New DorroTo.RenderControl.Primes.LayerContainer("Arrow")
            ArrowLayer.AddPrime(DrawArrow(3, DOStartX(0), DOStartY(0), DOEndX(0) - DOStartX(0), DOEndY(0) - DOStartY(0), "Up"))
            oALLayers.Add(ArrowLayer)
        End If
        Dim CDOLayers As New DorroTo.RenderControl.Primes.LayerContainer("Center Daylight Opening")
        CDOLayers.AddPrime(DrawRectangleRegen(DOStartX(1), DOStartY(1), DOEndX(1) - DOStartX(1), DOEndY(1) - DOStartY(1), Color.White, 0, 0, 2))
        oALLayers.Add(CDOLayers)
        Dim TDOLayers As New DorroTo.RenderControl.Primes.LayerContainer("Top Daylight Opening")
        ' Without the arch, the top opening is a plain rectangle. With it, a fill-0 rectangle
        ' outlines the full opening and a separate fill-2 region replaces the top edge with an
        ' arc.
        If bSimulatedArch = False Then
            TDOLayers.AddPrime(DrawRectangleRegen(DOStartX(2), DOStartY(2), DOEndX(2) - DOStartX(2), DOEndY(2) - DOStartY(2), Color.White, 0, 0, 2))
        Else
            Dim TopDOReg As New DorroTo.RenderControl.Primes.DrawRegion(2)
            TDOLayers.AddPrime(DrawRectangleRegen(DOStartX(2), DOStartY(2), DOEndX(2) - DOStartX(2), DOEndY(2) - DOStartY(2), Color.White, 0, 0, 0))
            Dim YBottom As Single
            Dim ThetaValue1 As Single
            Dim ThetaValue2 As Single
            ' The arc centre sits ArchRadius below DOEndY - ArchSpacing, so the arc's highest
            ' point is ArchSpacing below the opening head. YBottom is where that circle crosses
            ' the side lines. Example: for an opening 30 wide and a radius of 39, Sqrt(39^2 -
            ' 15^2) = 36, so YBottom = DOEndY - ArchSpacing - 3, three units below the arc top.
            YBottom = DOEndY(2) - ArchSpacing - ArchRadius + System.Math.Sqrt(ArchRadius ^ 2 - ((DOEndX(2) - DOStartX(2)) / 2) ^ 2)
            ' ThetaValue1 is the angle, in radians, to the right-hand crossing point, and the arc
            ' sweeps symmetrically to PI - ThetaValue1. For the 30/39 example that is ACos(15/39),
            ' about 1.18 rad, giving a sweep of about 0.79 rad.
            ThetaValue1 = ACos((DOEndX(2) - DOStartX(2)) / 2 / ArchRadius)
            ThetaValue2 = PI - ThetaValue1
            ' The outline runs up the left side to YBottom, across the top along the arc, down the
            ' right side, and back along the StartY edge.
            TopDOReg.AddLine(DOStartX(2), DOStartY(2), DOStartX(2), YBottom)
            TopDOReg.AddArc(DOStartX(2) + (DOEndX(2) - DOStartX(2)) / 2, DOEndY(2) - ArchSpacing - ArchRadius, ArchRadius, ThetaValue1, ThetaValue2 - ThetaValue1)
            TopDOReg.AddLine(DOEndX(2), YBottom, DOEndX(2), DOStartY(2))
            TopDOReg.AddLine(DOEndX(2), DOStartY(2), DOStartX(2), DOStartY(2))
            TDOLayers.AddPrime(TopDOReg)
        End If
        oALLayers.Add(TDOLayers)
        ' The down arrow is sized on the full upper-opening rectangle, even when the arch lowers
        ' its top.
        If Not m_AL("Down Operation") Is Nothing Then
            Dim ArrowLayer As New DorroTo.RenderControl.Primes.LayerContainer("Arrow")
            ArrowLayer.AddPrime(DrawArrow(3, DOStartX(2), DOStartY(2), DOEndX(2) - DOStartX(2), DOEndY(2) - DOStartY(2), "Down"))
            oALLayers.Add(ArrowLayer)
        End If
        ' The value picks the arrow for the centre opening; any other value still adds an empty
        ' Arrow layer. Several layers can share the name Arrow.
        If Not m_AL("Center Operation") Is Nothing Then
            Dim ArrowLayer As New DorroTo.RenderControl.Primes.LayerContainer("Arrow")
            If m_AL("Center Operation").sB = "Up Arrow" Then
                ArrowLayer.AddPrime(DrawArrow(3, DOStartX(1), DOStartY(1), DOEndX(1) - DOStartX(1), DOEndY(1) - DOStartY(1), "Up"))
            ElseIf m_AL("Center Operation").sB = "Down Arrow" Then
                ArrowLayer.AddPrime(DrawArrow(3, DOStartX(1), DOStartY(1), DOEndX(1) - DOStartX(1), DOEndY(1) - DOStartY(1), "Down"))
            ElseIf m_AL("Center Operation").sB = "Both" Then
                ArrowLayer.AddPrime(DrawArrow(3, DOStartX(1), DOStartY(1), DOEndX(1) - DOStartX(1), DOEndY(1) - DOStartY(1), "Both"))
            End If
            oALLayers.Add(ArrowLayer)
        End If
        ' =================================================================================================
        ' Setting Glass.
        ' =================================================================================================
        Dim primeGlass As WeltaRia.Glass
        ' GlassIndex counts only drawn panes, so a skipped pane leaves no entry and later panes
        ' shift down in the list.
        Dim GlassIndex As Integer = 0
        For Pos = 0 To 2
            ' A pane whose draw flag is off is treated as a dummy and skipped entirely.
            If Pos = 0 And bDrawLowerGlass Then
                bDummyGlass = False
            ElseIf Pos = 1 And bDrawCenterGlass Then
                bDummyGlass = False
            ElseIf Pos = 2 And bDrawUpperGlass Then
                bDummyGlass = False
            Else
                bDummyGlass = True
            End If
            If bDummyGlass = False Then
                If AllowGlassUpdate = True Then
                    primeGlass = New Glass
                Else
                    ' With reuse, list entries follow the drawn panes in order.
                    primeGlass = glass.Item(GlassIndex)
                End If
                ' Clearing the primes and both segment lists first keeps a reused entry from
                ' carrying geometry over from an earlier call.
                primeGlass.oPC.ClearPrimes()
                primeGlass.GlassSegments.Clear()
                primeGlass.DOSegments.Clear()
                primeGlass.GlassShape = WindowTypes.Rectangle
                primeGlass.StartX = GlassStartX(Pos)
                primeGlass.StartY = GlassStartY(Pos)
                primeGlass.Width = GlassEndX(Pos) - GlassStartX(Pos)
                primeGlass.Height = GlassEndY(Pos) - GlassStartY(Pos)
                ' The glass segments trace the same closed outline, in the same edge order, as
                ' DrawRectangleRegen.
                primeGlass.GlassSegments.AddLineSegment(GlassStartX(Pos), GlassStartY(Pos), GlassStartX(Pos), GlassEndY(Pos))
                primeGlass.GlassSegments.AddLineSegment(GlassStartX(Pos), GlassEndY(Pos), GlassEndX(Pos), GlassEndY(Pos))
                primeGlass.GlassSegments.AddLineSegment(GlassEndX(Pos), GlassEndY(Pos), GlassEndX(Pos), GlassStartY(Pos))
                primeGlass.GlassSegments.AddLineSegment(GlassEndX(Pos), GlassStartY(Pos), GlassStartX(Pos), GlassStartY(Pos))
                primeGlass.DOStartX = DOStartX(Pos)
                primeGlass.DOStartY = DOStartY(Pos)
                primeGlass.DOWidth = DOEndX(Pos) - DOStartX(Pos)
                primeGlass.DOHeight = DOEndY(Pos) - DOStartY(Pos)
                ' For an arched upper opening, DOHeight loses ArchSpacing so that it ends at the
                ' arc's top. The DOSegments then repeat the arch outline from the Top Daylight
                ' Opening layer, using the same formulas.
                If Pos = 2 And bSimulatedArch = True Then
                    primeGlass.DOHeight -= ArchSpacing
                    Dim YBottom As Single
                    Dim ThetaValue1 As Single
                    Dim ThetaValue2 As Single
                    YBottom = DOEndY(Pos) - ArchSpacing - ArchRadius + System.Math.Sqrt(ArchRadius ^ 2 - ((DOEndX(Pos) - DOStartX(Pos)) / 2) ^ 2)
                    ThetaValue1 = ACos((DOEndX(Pos) - DOStartX(Pos)) / 2 / ArchRadius)
                    ThetaValue2 = PI - ThetaValue1
                    primeGlass.DOSegments.AddLineSegment(DOStartX(Pos), DOStartY(Pos), DOStartX(Pos), YBottom)
                    primeGlass.DOSegments.AddRadiusSegment(ArchRadius, DOStartX(Pos) + (DOEndX(Pos) - DOStartX(Pos)) / 2, DOEndY(Pos) - ArchSpacing - ArchRadius, ThetaValue1, ThetaValue2 - ThetaValue1)
                    primeGlass.DOSegments.AddLineSegment(DOEndX(Pos), YBottom, DOEndX(Pos), DOStartY(Pos))
                    primeGlass.DOSegments.AddLineSegment(DOEndX(Pos), DOStartY(Pos), DOStartX(Pos), DOStartY(Pos))
                Else
                    primeGlass.DOSegments.AddLineSegment(DOStartX(Pos), DOStartY(Pos), DOStartX(Pos), DOEndY(Pos))
                    primeGlass.DOSegments.AddLineSegment(DOStartX(Pos), DOEndY(Pos), DOEndX(Pos), DOEndY(Pos))
                    primeGlass.DOSegments.AddLineSegment(DOEndX(Pos), DOEndY(Pos), DOEndX(Pos), DOStartY(Pos))
                    primeGlass.DOSegments.AddLineSegment(DOEndX(Pos), DOStartY(Pos), DOStartX(Pos), DOStartY(Pos))
                End If
                ' New entries are added in pane order. Reused entries have already been changed in
                ' place through the reference taken from the list.
                If AllowGlassUpdate = True Then glass.Add(primeGlass)
                GlassIndex += 1
            End If
        Next
        Return ReturnArray
    End Function

#End Region

End Class
