' Turns the named parameters held in m_AL into drawing primitives for a rectangular frame with
' nested glass and daylight-opening outlines. Geometry is built inward: the frame box comes from
' StartX, StartY, Frame Width and Frame Height, the glass box is inset from it by spacer offsets,
' and the daylight opening is inset from the glass. DrawMeLayers groups its primitives into named
' LayerContainer objects appended to the caller's list, and also rewrites the first Glass in the
' glass list so its segments match what was drawn. DrawMe instead returns a flat list for a layout
' split into a lower and an upper pane. Both build closed outlines through DrawRectangleRegen, and
' DrawMeLayers uses DrawArrow for arrow-style operation symbols.
Option Strict Off
Option Explicit On

Imports DorroTo.RenderControl
Imports DorroTo.RenderControl.Primes
''' <summary>
''' Every value is looked up by name in m_AL, where .f gives a Single and .sB gives a string;
''' optional lookups are tested against Nothing before .f or .sB is read, while required ones such
''' as Frame Width are read directly.
''' </summary>
Public Class Rectangle
    Inherits Parametric
    Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Appends layer containers to oALLayers in this order: Outside Of Frame, Inside Of Frame (only
    ''' when at least one additional detail exists), Glass and Daylight Opening (only when the glass
    ''' box lies strictly inside the frame), and Operation (only when a symbol was drawn). The
    ''' returned ArrayList is never filled, so callers get results only through oALLayers.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList
        Dim ALReturn As New ArrayList
        ' CreateNew is True when there is no glass list yet or it is empty; then a fresh Glass is
        ' built and, if the glass block runs, added to the list. When the list already holds
        ' items, item 0 is reused and rewritten in place, so repeated calls keep one entry rather
        ' than stacking new ones.
        Dim CreateNew As Boolean
        If glass Is Nothing Then
            glass = New GlassList
            CreateNew = True
        ElseIf glass.Count > 0 Then
            CreateNew = False
        Else
            CreateNew = True
        End If
        Dim GlassStartX, GlassStartY, GlassEndX, GlassEndY, DOStartX, DOStartY, DOEndX, DOEndY As System.Single
        Dim sngDepth, sngHeight, FrameStartX, FrameStartY As System.Single
        Dim SpacerSideOffset, SpacerRightOffset, SpacerSillOffset, SpacerHeadOffset As System.Single
        Dim DOSideOffset, DORightOffset, DOSillOffset, DOHeadOffset As System.Single
        Dim oGlass As WeltaRia.Glass
        Dim oLayerContainerInside, LayerContainer As DorroTo.RenderControl.Primes.LayerContainer
        ' Frame Width is kept in sngDepth and used as the horizontal extent throughout; both keys
        ' are read without a Nothing check, so they must be present.
        sngDepth = m_AL.Item("Frame Width").f
        sngHeight = m_AL.Item("Frame Height").f

        Dim FrameArchRadius, FrameArchSpacing As System.Single
        Dim FrameArch As Boolean
        FrameStartX = m_AL.Item("StartX").f
        FrameStartY = m_AL.Item("StartY").f

        ' The simulated arch is only enabled by the exact value Yes. A missing radius leaves 0,
        ' which the clamp below then raises to the frame width.
        If Not m_AL.Item("Simulated Arch") Is Nothing Then
            If m_AL.Item("Simulated Arch").sB = "Yes" Then
                FrameArch = True
                If Not m_AL.Item("Simulated Arch Radius") Is Nothing Then FrameArchRadius = m_AL.Item("Simulated Arch Radius").f
                ' Keeping the radius at least the frame width keeps half the daylight-opening
                ' width no larger than the radius, as long as that opening is no wider than the
                ' frame, so the Sqrt and Acos in the arch code get valid input.
                If FrameArchRadius < sngDepth Then FrameArchRadius = sngDepth
                If Not m_AL.Item("Simulated Arch Spacing") Is Nothing Then FrameArchSpacing = m_AL.Item("Simulated Arch Spacing").f
            End If
        End If


        ' Defaults to True; only an explicit No makes operation symbols use the OS frame box or a
        ' marked detail instead of the daylight opening.
        Dim DORelatingToFrame As Boolean = True
        If Not m_AL.Item("Operation Within Daylight Opening") Is Nothing Then
            If m_AL.Item("Operation Within Daylight Opening").sB = "No" Then DORelatingToFrame = False
        End If

        ' Glass offsets are read only when Glass Sill Offset exists; a single Side Offset applies
        ' to both sides, else separate Left and Right keys are required. Without these keys all
        ' four stay 0, the glass box equals the frame box, and the strict inside test further down
        ' then skips glass and daylight opening entirely.
        If Not m_AL.Item("Glass Sill Offset") Is Nothing Then
            SpacerSillOffset = m_AL.Item("Glass Sill Offset").f
            If Not m_AL.Item("Glass Side Offset") Is Nothing Then
                SpacerSideOffset = m_AL.Item("Glass Side Offset").f
                SpacerRightOffset = SpacerSideOffset
            Else
                SpacerSideOffset = CType(m_AL.Item("Glass Left Side Offset").f, Single)
                SpacerRightOffset = CType(m_AL.Item("Glass Right Side Offset").f, Single)
            End If
            SpacerHeadOffset = m_AL.Item("Glass Head Offset").f
        End If

        ' Two key naming schemes describe the same glass-to-daylight-opening insets; the Glass to
        ' Daylight Opening names win when both exist. With neither present the daylight opening
        ' coincides with the glass.
        If Not IsNothing(m_AL.Item("Glass to Daylight Opening Sill Offset")) Then
            DOSillOffset = CType(m_AL.Item("Glass to Daylight Opening Sill Offset").f, Single)
            If Not m_AL.Item("Glass to Daylight Opening Side Offset") Is Nothing Then
                DOSideOffset = CType(m_AL.Item("Glass to Daylight Opening Side Offset").f, Single)
                DORightOffset = DOSideOffset
            Else
                DOSideOffset = CType(m_AL.Item("Glass to Daylight Opening Left Side Offset").f, Single)
                DORightOffset = CType(m_AL.Item("Glass to Daylight Opening Right Side Offset").f, Single)
            End If
            DOHeadOffset = CType(m_AL.Item("Glass to Daylight Opening Head Offset").f, Single)
        ElseIf Not m_AL.Item("Daylight Opening Sill Offset from Glass") Is Nothing Then
            DOSillOffset = CType(m_AL.Item("Daylight Opening Sill Offset from Glass").f, Single)
            If Not m_AL.Item("Daylight Opening Side Offset from Glass") Is Nothing Then
                DOSideOffset = CType(m_AL.Item("Daylight Opening Side Offset from Glass").f, Single)
                DORightOffset = DOSideOffset
            Else
                DOSideOffset = CType(m_AL.Item("Daylight Opening Left Side Offset from Glass").f, Single)
                DORightOffset = CType(m_AL.Item("Daylight Opening Right Side Offset from Glass").f, Single)
            End If
            DOHeadOffset = CType(m_AL.Item("Daylight Opening Head Offset from Glass").f, Single)
        End If


        ' Worked example: frame at (0,0) sized 1000 by 1500, glass offsets side 20, sill 25, head
        ' 30 and daylight offsets 10 all round give glass from (20,25) to (980,1470) and daylight
        ' opening from (30,35) to (970,1460). Sill offsets move StartY up and head offsets move
        ' EndY down.
        GlassStartX = FrameStartX + SpacerSideOffset
        GlassStartY = FrameStartY + SpacerSillOffset
        GlassEndX = FrameStartX + sngDepth - SpacerRightOffset
        GlassEndY = FrameStartY + sngHeight - SpacerHeadOffset
        DOStartX = GlassStartX + DOSideOffset
        DOStartY = GlassStartY + DOSillOffset
        DOEndX = GlassEndX - DORightOffset
        DOEndY = GlassEndY - DOHeadOffset

        ' This container is added to oALLayers before any detail or glass layers, so it is always
        ' the first layer this method appends.
        LayerContainer = New DorroTo.RenderControl.Primes.LayerContainer("Outside Of Frame")

        Dim OperationStartX, OperationStartY, OperationEndX, OperationEndY As System.Single
        Dim OSFrameLeft, OSFrameSill, OSFrameWidth, OSFrameHeight As Single
        ' OSFrameWidth and OSFrameHeight hold the right and head edge coordinates, not sizes,
        ' which is why the rectangle call subtracts the left and sill coordinates. When the OS
        ' offsets are present all four keys are needed; otherwise the box falls back to the frame
        ' itself and no extra outline is drawn.
        If Not m_AL.Item("OS Frame Sill Offset") Is Nothing Then
            OSFrameLeft = FrameStartX + m_AL.Item("OS Frame Left Side Offset").f
            OSFrameSill = FrameStartY + m_AL.Item("OS Frame Sill Offset").f
            OSFrameWidth = FrameStartX + sngDepth - m_AL.Item("OS Frame Right Side Offset").f
            OSFrameHeight = FrameStartY + sngHeight - m_AL.Item("OS Frame Head Offset").f
            LayerContainer.AddPrime(DrawRectangleRegen(OSFrameLeft, OSFrameSill, OSFrameWidth - OSFrameLeft, OSFrameHeight - OSFrameSill, Color.White, 0, 0, (0)))
        Else
            OSFrameLeft = FrameStartX
            OSFrameSill = FrameStartY
            OSFrameWidth = sngDepth + FrameStartX
            OSFrameHeight = sngHeight + FrameStartY
        End If

        ' This runs before the detail loop, so a detail marked as operation boundary overrides the
        ' OS frame box; when DORelatingToFrame is True both are later overwritten by the daylight
        ' opening.
        If Not DORelatingToFrame Then
            OperationStartX = OSFrameLeft
            OperationStartY = OSFrameSill
            OperationEndX = OSFrameWidth
            OperationEndY = OSFrameHeight
        End If


        ' The frame outline itself, drawn with fill value 0, as are the other plain outlines in
        ' this method.
        LayerContainer.AddPrime(DrawRectangleRegen(FrameStartX _
                                                , FrameStartY _
                                                , sngDepth _
                                                , sngHeight, Color.White _
                                                , 0 _
                                                , 0 _
                                                , 0))
        oALLayers.Add(LayerContainer)


        ' One container collects all detail rectangles and miter lines; it is created even when no
        ' detail exists, but is only appended to oALLayers inside the loop.
        oLayerContainerInside = New DorroTo.RenderControl.Primes.LayerContainer("Inside Of Frame")
        Dim iCount As Integer
        Dim sP1x, sP1y, sP2x, sP2y As Single
        Dim sPP1x, sPP1y, sPP2x, sPP2y As Single
        iCount = 1
        ' Details are numbered from 1 and read until the first number without a Sill Offset, so a
        ' gap in numbering ends the loop. Head Offset is read without a check and must exist for
        ' every detail that has a Sill Offset.
        Do Until IsNothing(m_AL.Item("Additional Detail " & iCount & " Sill Offset"))

            ' A symmetric Side Offset wins over Left/Right. If neither form exists, sP1x (and sP2x
            ' below) keep the previous detail's value, or 0 for the first detail.
            If Not m_AL.Item("Additional Detail " & iCount & " Side Offset") Is Nothing Then
                sP1x = FrameStartX + m_AL.Item("Additional Detail " & iCount & " Side Offset").f
            ElseIf Not m_AL.Item("Additional Detail " & iCount & " Left Side Offset") Is Nothing Then
                sP1x = FrameStartX + m_AL.Item("Additional Detail " & iCount & " Left Side Offset").f
            End If

            sP1y = FrameStartY + m_AL.Item("Additional Detail " & iCount & " Sill Offset").f
            If Not m_AL.Item("Additional Detail " & iCount & " Side Offset") Is Nothing Then
                sP2x = FrameStartX + sngDepth - m_AL.Item("Additional Detail " & iCount & " Side Offset").f
            ElseIf Not m_AL.Item("Additional Detail " & iCount & " Right Side Offset") Is Nothing Then
                sP2x = FrameStartX + sngDepth - m_AL.Item("Additional Detail " & iCount & " Right Side Offset").f
            End If

            sP2y = FrameStartY + sngHeight - m_AL.Item("Additional Detail " & iCount & " Head Offset").f

            oLayerContainerInside.AddPrime(DrawRectangleRegen(sP1x _
                                                         , sP1y _
                                                         , sP2x - sP1x _
                                                         , sP2y - sP1y, Color.White _
                                                         , 0 _
                                                         , 0 _
                                                         , 0))
            ' The container is added once, on the first detail; later details add primes to the
            ' same object, which oALLayers already references.
            If iCount = 1 Then oALLayers.Add(oLayerContainerInside)

            ' Only Yes marks the boundary; when several details are marked, the last one read
            ' wins.
            If Not m_AL.Item("Additional Detail " & iCount & " Is Operation Boundary") Is Nothing AndAlso m_AL.Item("Additional Detail " & iCount & " Is Operation Boundary").sB = "Yes" Then
                OperationStartX = sP1x
                OperationStartY = sP1y
                OperationEndX = sP2x
                OperationEndY = sP2y
            End If

            ' A mitered detail joins each of its four corners to the matching corner of the
            ' previous detail's rectangle, held in sPP1x to sPP2y. The first detail has no
            ' predecessor, so it draws no miter lines.
            If Not IsNothing(m_AL.Item("Additional Detail " & iCount & " Miter")) AndAlso m_AL.Item("Additional Detail " & iCount & " Miter").sB = "Yes" Then
                If iCount <> 1 Then
                    oLayerContainerInside.AddPrime(New DrawLine(sP1x, sP1y, sPP1x, sPP1y, 0, Color.White, CType(5, Short)))
                    oLayerContainerInside.AddPrime(New DrawLine(sP1x, sP2y, sPP1x, sPP2y, 0, Color.White, CType(5, Short)))
                    oLayerContainerInside.AddPrime(New DrawLine(sP2x, sP2y, sPP2x, sPP2y, 0, Color.White, CType(5, Short)))
                    oLayerContainerInside.AddPrime(New DrawLine(sP2x, sP1y, sPP2x, sPP1y, 0, Color.White, CType(5, Short)))
                End If
            End If


            ' Saved after the miter step so the next detail can connect to this one; after the
            ' loop sP1x to sP2y still hold the last detail, which the operation code falls back
            ' on.
            sPP1x = sP1x
            sPP1y = sP1y
            sPP2x = sP2x
            sPP2y = sP2y
            iCount = iCount + 1
        Loop


        ' Glass and daylight opening are produced only when the glass box is strictly inside the
        ' frame on all four sides, so any zero or negative spacer offset skips this whole block
        ' and leaves the glass list untouched.
        If GlassStartX > FrameStartX And GlassStartY > FrameStartY And GlassEndX < FrameStartX + sngDepth And GlassEndY < FrameStartY + sngHeight Then
            Dim oLayerContainerGlass As New DorroTo.RenderControl.Primes.LayerContainer("Glass")

            oLayerContainerGlass.AddPrime(DrawRectangleRegen(GlassStartX _
                                                      , GlassStartY _
                                                      , GlassEndX - GlassStartX _
                                                      , GlassEndY - GlassStartY, Color.White _
                                                      , 0 _
                                                      , 0 _
                                                      , 0))
            oALLayers.Add(oLayerContainerGlass)

            Dim LayerContainerDO As New DorroTo.RenderControl.Primes.LayerContainer("Daylight Opening")

            ' Without an arch the daylight opening is a single rectangle with fill value 2.
            If Not FrameArch Then
                LayerContainerDO.AddPrime(DrawRectangleRegen(DOStartX _
                                                        , DOStartY _
                                                        , DOEndX - DOStartX _
                                                        , DOEndY - DOStartY, Color.White _
                                                        , 0 _
                                                        , 0 _
                                                        , 2))


            Else
                ' With an arch the fill-0 rectangle marks the full opening, and a separate region
                ' with fill value 2 traces the straight sides up to the arch and the arc across
                ' the top.
                Dim oRegion As New DorroTo.RenderControl.Primes.DrawRegion(2)
                LayerContainerDO.AddPrime(DrawRectangleRegen(DOStartX _
                                                        , DOStartY _
                                                        , DOEndX - DOStartX _
                                                        , DOEndY - DOStartY, Color.White _
                                                        , 0 _
                                                        , 0 _
                                                        , 0))
                Dim dArchStart, dHeight, dAngle As System.Single
                ' The arc's centre sits at the opening's horizontal middle and FrameArchRadius
                ' below DOEndY minus the spacing, so its top reaches DOEndY minus
                ' FrameArchSpacing. dHeight is where that circle meets the side edges: centre Y
                ' plus Sqrt(R² − (w/2)²). Example: width 800, radius 1000 gives Sqrt(840000) ≈
                ' 916.5, so the sides stop about 83.5 below the arch top.
                dHeight = DOEndY - FrameArchSpacing - FrameArchRadius + Math.Sqrt(Math.Pow(FrameArchRadius, 2) - Math.Pow((DOEndX - DOStartX) / 2, 2))
                ' dAngle is the angle from the centre to where the circle meets the right edge,
                ' Acos((w/2)/R); for w = 800, R = 1000 this is about 1.159 rad. The arc is passed
                ' start dAngle and extent π − 2·dAngle, about 0.823 rad, which reaches the
                ' mirrored left-edge angle π − dAngle.
                dAngle = Math.Acos(((DOEndX - DOStartX) / 2) / FrameArchRadius)
                dArchStart = (Math.PI - CType(dAngle, System.Single))
                oRegion.AddLine(DOStartX, DOStartY, DOStartX, dHeight)
                oRegion.AddArc(DOStartX + ((DOEndX - DOStartX) / 2), DOEndY - FrameArchSpacing - FrameArchRadius, FrameArchRadius, CType(dAngle, System.Single), (CType(dArchStart, System.Single) - CType(dAngle, System.Single)))
                oRegion.AddLine(DOEndX, dHeight, DOEndX, DOStartY)
                oRegion.AddLine(DOEndX, DOStartY, DOStartX, DOStartY)
                LayerContainerDO.AddPrime(oRegion)

            End If

            oALLayers.Add(LayerContainerDO)
            ' Reusing item 0 keeps the list at one Glass for this shape; a new Glass is only made
            ' when the list had none.
            If CreateNew Then
                oGlass = New WeltaRia.Glass
            Else
                oGlass = glass.Item(0)
            End If
            ' Clearing before refilling keeps repeated calls from accumulating primes or segments
            ' on a reused Glass.
            oGlass.oPC.ClearPrimes()
            oGlass.GlassSegments.Clear()
            oGlass.DOSegments.Clear()

            oGlass.GlassShape = WindowTypes.Rectangle

            oGlass.StartX = GlassStartX
            oGlass.StartY = GlassStartY
            oGlass.Width = GlassEndX - GlassStartX
            oGlass.Height = GlassEndY - GlassStartY
            ' Glass segments run left edge up, top edge across, right edge down, bottom edge back,
            ' matching the edge order DrawRectangleRegen uses.
            oGlass.GlassSegments.AddLineSegment(GlassStartX, GlassStartY, GlassStartX, GlassEndY)
            oGlass.GlassSegments.AddLineSegment(GlassStartX, GlassEndY, GlassEndX, GlassEndY)
            oGlass.GlassSegments.AddLineSegment(GlassEndX, GlassEndY, GlassEndX, GlassStartY)
            oGlass.GlassSegments.AddLineSegment(GlassEndX, GlassStartY, GlassStartX, GlassStartY)


            oGlass.DOStartX = DOStartX
            oGlass.DOStartY = DOStartY
            oGlass.DOWidth = DOEndX - DOStartX
            oGlass.DOHeight = DOEndY - DOStartY
            If Not FrameArch Then
                oGlass.DOSegments.AddLineSegment(DOStartX, DOStartY, DOStartX, DOEndY)
                oGlass.DOSegments.AddLineSegment(DOStartX, DOEndY, DOEndX, DOEndY)
                oGlass.DOSegments.AddLineSegment(DOEndX, DOEndY, DOEndX, DOStartY)
                oGlass.DOSegments.AddLineSegment(DOEndX, DOStartY, DOStartX, DOStartY)
            Else
                Dim dArchStart, dHeight, dAngle As System.Single
                ' In arch mode the stored daylight height excludes FrameArchSpacing, ending at the
                ' arch top, while DOEndY itself is unchanged. The segment math repeats the drawing
                ' math above so both outlines stay identical.
                oGlass.DOHeight -= FrameArchSpacing
                dHeight = DOEndY - FrameArchSpacing - FrameArchRadius + Math.Sqrt(Math.Pow(FrameArchRadius, 2) - Math.Pow((DOEndX - DOStartX) / 2, 2))
                dAngle = Math.Acos(((DOEndX - DOStartX) / 2) / FrameArchRadius)
                dArchStart = (Math.PI - CType(dAngle, System.Single))
                oGlass.DOSegments.AddLineSegment(DOStartX, DOStartY, DOStartX, dHeight)
                ' AddRadiusSegment takes the radius first and then the centre, unlike AddArc
                ' above; the start angle and extent are the same.
                oGlass.DOSegments.AddRadiusSegment(FrameArchRadius, DOStartX + ((DOEndX - DOStartX) / 2), DOEndY - FrameArchSpacing - FrameArchRadius, CType(dAngle, System.Single), (CType(dArchStart, System.Single) - CType(dAngle, System.Single)))
                oGlass.DOSegments.AddLineSegment(DOEndX, dHeight, DOEndX, DOStartY)
                oGlass.DOSegments.AddLineSegment(DOEndX, DOStartY, DOStartX, DOStartY)

            End If
            ' A reused Glass already sits in the list, so only a newly built one is added.
            If CreateNew Then glass.Add(oGlass)
        End If

        ' A missing Operation leaves an empty string, which matches none of the tests below and
        ' produces no operation layer.
        Dim OperationLine As String = String.Empty
        If Not m_AL.Item("Operation") Is Nothing Then
            OperationLine = m_AL.Item("Operation").sB
        End If

        ' A DOStartX of 0 or less, as with a frame at X 0 and no side offsets, switches to the
        ' last detail's rectangle; with no details at all those values are 0.
        If Not DOStartX > 0 Then
            DOEndX = sP2x
            DOEndY = sP2y
            DOStartX = sP1x
            DOStartY = sP1y
        End If

        ' Operation symbols other than arrows are drawn in the Operation box; with
        ' DORelatingToFrame True it is the daylight opening (or the detail fallback above),
        ' overriding any earlier choice.
        If DORelatingToFrame Then
            OperationStartX = DOStartX
            OperationStartY = DOStartY
            OperationEndX = DOEndX
            OperationEndY = DOEndY
        End If

        ' FourX and FourY hold the three points of one two-line chevron and are reused for each
        ' chevron drawn.
        Dim FourX(2), FourY(2) As Single
        LayerContainer = New DorroTo.RenderControl.Primes.LayerContainer("Operation")
        ' Tests run in order and the first match wins; the arrow names are checked before the
        ' single letters because Left Arrow contains L. Arrows are sized from the daylight-opening
        ' box, not the Operation box, and use fill value 3.
        If InStr(OperationLine, "Left Arrow") > 0 Then
            LayerContainer.AddPrime(DrawArrow(3, DOStartX, DOStartY, DOEndX - DOStartX, DOEndY - DOStartY, "Left"))
        ElseIf InStr(OperationLine, "Right Arrow") > 0 Then
            LayerContainer.AddPrime(DrawArrow(3, DOStartX, DOStartY, DOEndX - DOStartX, DOEndY - DOStartY, "Right"))
        ElseIf InStr(OperationLine, "L") > 0 And InStr(OperationLine, "Tilt") > 0 Then
            ' L with Tilt draws a chevron with its point at the left edge's midpoint and arms to
            ' the right corners, then a V whose point is at the sill midpoint and whose arms reach
            ' the head corners.
            FourX(0) = OperationEndX
            FourY(0) = OperationStartY
            FourX(1) = OperationStartX
            FourY(1) = OperationStartY + (OperationEndY - OperationStartY) / 2
            FourX(2) = OperationEndX
            FourY(2) = OperationEndY
            LayerContainer.AddPrime(New DrawLine(FourX(0), FourY(0), FourX(1), FourY(1), 0, Color.White, 1))
            LayerContainer.AddPrime(New DrawLine(FourX(1), FourY(1), FourX(2), FourY(2), 0, Color.White, 1))

            FourX(0) = OperationStartX
            FourY(0) = OperationEndY
            FourX(1) = OperationStartX + (OperationEndX - OperationStartX) / 2
            FourY(1) = OperationStartY
            FourX(2) = OperationEndX
            FourY(2) = OperationEndY
            LayerContainer.AddPrime(New DrawLine(FourX(0), FourY(0), FourX(1), FourY(1), 0, Color.White, 1))
            LayerContainer.AddPrime(New DrawLine(FourX(1), FourY(1), FourX(2), FourY(2), 0, Color.White, 1))

        ElseIf InStr(OperationLine, "R") > 0 And InStr(OperationLine, "Tilt") > 0 Then
            ' R with Tilt mirrors that: the chevron points to the right edge's midpoint with arms
            ' to the left corners, followed by the same V from the head corners to the sill
            ' midpoint.
            FourX(0) = OperationStartX
            FourY(0) = OperationStartY
            FourX(1) = OperationEndX
            FourY(1) = OperationStartY + (OperationEndY - OperationStartY) / 2
            FourX(2) = OperationStartX
            FourY(2) = OperationEndY
            LayerContainer.AddPrime(New DrawLine(FourX(0), FourY(0), FourX(1), FourY(1), 0, Color.White, 1))
            LayerContainer.AddPrime(New DrawLine(FourX(1), FourY(1), FourX(2), FourY(2), 0, Color.White, 1))

            FourX(0) = OperationStartX
            FourY(0) = OperationEndY
            FourX(1) = OperationStartX + (OperationEndX - OperationStartX) / 2
            FourY(1) = OperationStartY
            FourX(2) = OperationEndX
            FourY(2) = OperationEndY
            LayerContainer.AddPrime(New DrawLine(FourX(0), FourY(0), FourX(1), FourY(1), 0, Color.White, 1))
            LayerContainer.AddPrime(New DrawLine(FourX(1), FourY(1), FourX(2), FourY(2), 0, Color.White, 1))

        ElseIf InStr(OperationLine, "L") > 0 Then
            ' A plain L, reached only when Tilt is absent, draws just the left-pointing chevron.
            FourX(0) = OperationEndX
            FourY(0) = OperationStartY
            FourX(1) = OperationStartX
            FourY(1) = OperationStartY + (OperationEndY - OperationStartY) / 2
            FourX(2) = OperationEndX
            FourY(2) = OperationEndY
            LayerContainer.AddPrime(New DrawLine(FourX(0), FourY(0), FourX(1), FourY(1), 0, Color.White, 1))
            LayerContainer.AddPrime(New DrawLine(FourX(1), FourY(1), FourX(2), FourY(2), 0, Color.White, 1))

        ElseIf InStr(OperationLine, "R") > 0 Then
            ' A plain R, reached only when the string has no L and no Tilt with R, draws just the
            ' right-pointing chevron.
            FourX(0) = OperationStartX
            FourY(0) = OperationStartY
            FourX(1) = OperationEndX
            FourY(1) = OperationStartY + (OperationEndY - OperationStartY) / 2
            FourX(2) = OperationStartX
            FourY(2) = OperationEndY
            LayerContainer.AddPrime(New DrawLine(FourX(0), FourY(0), FourX(1), FourY(1), 0, Color.White, 1))
            LayerContainer.AddPrime(New DrawLine(FourX(1), FourY(1), FourX(2), FourY(2), 0, Color.White, 1))

        ElseIf InStr(OperationLine, "H") > 0 And InStr(OperationLine, "A") > 0 Then
            ' H together with A draws both the V to the sill midpoint and an inverted V from the
            ' sill corners up to the head midpoint. A string containing L or R never reaches this
            ' test.
            FourX(0) = OperationStartX
            FourY(0) = OperationEndY
            FourX(1) = OperationStartX + (OperationEndX - OperationStartX) / 2
            FourY(1) = OperationStartY
            FourX(2) = OperationEndX
            FourY(2) = OperationEndY
            LayerContainer.AddPrime(New DrawLine(FourX(0), FourY(0), FourX(1), FourY(1), 0, Color.White, 1))
            LayerContainer.AddPrime(New DrawLine(FourX(1), FourY(1), FourX(2), FourY(2), 0, Color.White, 1))

            FourX(0) = OperationStartX
            FourY(0) = OperationStartY
            FourX(1) = OperationStartX + (OperationEndX - OperationStartX) / 2
            FourY(1) = OperationEndY
            FourX(2) = OperationEndX
            FourY(2) = OperationStartY
            LayerContainer.AddPrime(New DrawLine(FourX(0), FourY(0), FourX(1), FourY(1), 0, Color.White, 1))
            LayerContainer.AddPrime(New DrawLine(FourX(1), FourY(1), FourX(2), FourY(2), 0, Color.White, 1))

        ElseIf InStr(OperationLine, "A") > 0 Then
            ' A alone draws only the inverted V pointing to the head midpoint.
            FourX(0) = OperationStartX
            FourY(0) = OperationStartY
            FourX(1) = OperationStartX + (OperationEndX - OperationStartX) / 2
            FourY(1) = OperationEndY
            FourX(2) = OperationEndX
            FourY(2) = OperationStartY
            LayerContainer.AddPrime(New DrawLine(FourX(0), FourY(0), FourX(1), FourY(1), 0, Color.White, 1))
            LayerContainer.AddPrime(New DrawLine(FourX(1), FourY(1), FourX(2), FourY(2), 0, Color.White, 1))

        ElseIf InStr(OperationLine, "H") > 0 Then
            ' H alone draws only the V pointing to the sill midpoint.
            FourX(0) = OperationStartX
            FourY(0) = OperationEndY
            FourX(1) = OperationStartX + (OperationEndX - OperationStartX) / 2
            FourY(1) = OperationStartY
            FourX(2) = OperationEndX
            FourY(2) = OperationEndY
            LayerContainer.AddPrime(New DrawLine(FourX(0), FourY(0), FourX(1), FourY(1), 0, Color.White, 1))
            LayerContainer.AddPrime(New DrawLine(FourX(1), FourY(1), FourX(2), FourY(2), 0, Color.White, 1))

        End If
        ' The Operation container is appended only when some branch added primes; Count is
        ' converted to Boolean, so any non-zero count counts as True.
        If LayerContainer.oPrimes.Count Then oALLayers.Add(LayerContainer)
        Return ALReturn
    End Function
    ''' <summary>
    ''' Builds a LineSegment from the four given coordinates and returns it through the function
    ''' name.
    ''' </summary>
    Private Function AddLineSegment(ByVal LSStartX As System.Single, ByVal LSStartY As System.Single, ByVal LSEndX As System.Single, ByVal LSEndY As System.Single) As LineSegment

        AddLineSegment = New LineSegment
        AddLineSegment.StartX = LSStartX
        AddLineSegment.StartY = LSStartY
        AddLineSegment.EndX = LSEndX
        AddLineSegment.EndY = LSEndY
    End Function

    ''' <summary>
    ''' Builds a flat list for a frame split horizontally into a lower pane (index 0) and an upper
    ''' pane (index 1), each with its own glass and daylight-opening insets. All lower and upper
    ''' offset keys, plus Proportion and Proportion Type, are read without Nothing checks and must
    ''' exist. The list holds the frame outline, then the additional details in key order, then both
    ''' glass rectangles, then both daylight openings.
    ''' </summary>
    Public Overrides Function DrawMe() As System.Collections.ArrayList
        Dim ALReturn As New ArrayList
        Dim DOCount As Integer
        Dim sngDepth, sngHeight As System.Single
        Dim sngTempHeight, FrameStartX, FrameStartY As System.Single
        Dim iCount As Integer
        Dim SpacerSideOffset(), SpacerRightOffset(), SpacerSillOffset(), SpacerHeadOffset() As System.Single
        Dim DOSideOffsetFromSpacers(), DOSillOffsetFromSpacers(), DOHeadOffsetFromSpacers(), DORightOffsetFromSpacers() As System.Single

        sngDepth = m_AL.Item("Frame Width").f
        sngHeight = m_AL.Item("Frame Height").f
        sngTempHeight = sngHeight
        ' DOCount fixes the pane count at 2, matching the arrays sized with ReDim (1) below.
        DOCount = 2
        Dim sngProportion As System.Single = m_AL.Item("Proportion").f
        Dim sProportionType As String = m_AL.Item("Proportion Type").sB
        FrameStartX = m_AL.Item("StartX").f
        FrameStartY = m_AL.Item("StartY").f
        ReDim SpacerSillOffset(1)
        ReDim SpacerSideOffset(1)
        ReDim SpacerRightOffset(1)
        ReDim SpacerHeadOffset(1)
        ReDim DOSideOffsetFromSpacers(1)
        ReDim DORightOffsetFromSpacers(1)
        ReDim DOHeadOffsetFromSpacers(1)
        ReDim DOSillOffsetFromSpacers(1)
        SpacerSillOffset(0) = m_AL.Item("Glass Lower Sill Offset").f
        SpacerSideOffset(0) = m_AL.Item("Glass Lower Left Side Offset").f
        SpacerRightOffset(0) = m_AL.Item("Glass Lower Right Side Offset").f
        SpacerHeadOffset(0) = m_AL.Item("Glass Lower Head Offset").f
        SpacerSillOffset(1) = m_AL.Item("Glass Upper Sill Offset").f
        SpacerSideOffset(1) = m_AL.Item("Glass Upper Left Side Offset").f
        SpacerRightOffset(1) = m_AL.Item("Glass Upper Right Side Offset").f
        SpacerHeadOffset(1) = m_AL.Item("Glass Upper Head Offset").f
        DOSillOffsetFromSpacers(0) = m_AL.Item("Daylight Opening Lower Sill Offset from Glass").f
        DOSideOffsetFromSpacers(0) = m_AL.Item("Daylight Opening Lower Left Side Offset from Glass").f
        DORightOffsetFromSpacers(0) = m_AL.Item("Daylight Opening Lower Right Side Offset from Glass").f
        DOHeadOffsetFromSpacers(0) = m_AL.Item("Daylight Opening Lower Head Offset from Glass").f
        DOSillOffsetFromSpacers(1) = m_AL.Item("Daylight Opening Upper Sill Offset from Glass").f
        DOSideOffsetFromSpacers(1) = m_AL.Item("Daylight Opening Upper Left Side Offset from Glass").f
        DORightOffsetFromSpacers(1) = m_AL.Item("Daylight Opening Upper Right Side Offset from Glass").f
        DOHeadOffsetFromSpacers(1) = m_AL.Item("Daylight Opening Upper Head Offset from Glass").f

        ' sngProportion is turned into the split height measured up from FrameStartY. With Percent
        ' and Glass it is a fraction of the total glass height; with Percent alone a fraction of
        ' the total daylight height; otherwise an absolute distance.
        If InStr(sProportionType, "Percent") > 0 Then
            If InStr(sProportionType, "Glass") > 0 Then
                ' Example: height 1500, lower sill 20, lower head 10, upper sill 10, upper head 30
                ' leaves 1430 of glass; 0.5 gives 715, plus 30 gives a split at 745, so the lower
                ' glass runs 20 to 735 and the upper 755 to 1470, both 715 tall.
                sngProportion = (sngTempHeight - SpacerSillOffset(0) - SpacerHeadOffset(0) - SpacerSillOffset(1) - SpacerHeadOffset(1)) * sngProportion
                sngProportion = sngProportion + SpacerSillOffset(0) + SpacerHeadOffset(0)
            Else
                ' Same idea with daylight heights: the four daylight offsets are also removed
                ' before scaling, and the lower pane's spacer and daylight sill and head offsets
                ' are added back so the fraction applies to the lower daylight opening.
                sngProportion = (sngTempHeight - SpacerSillOffset(0) - SpacerHeadOffset(0) - SpacerSillOffset(1) - SpacerHeadOffset(1) - DOSillOffsetFromSpacers(0) - DOHeadOffsetFromSpacers(0) - DOSillOffsetFromSpacers(1) - DOHeadOffsetFromSpacers(1)) * sngProportion
                sngProportion = sngProportion + SpacerSillOffset(0) + DOSillOffsetFromSpacers(0) + DOHeadOffsetFromSpacers(0) + SpacerHeadOffset(0)
            End If
        Else
            ' An absolute value is taken as measured from the bottom only when Proportion Type
            ' contains Bottom; otherwise it is measured from the top, so 600 in a 1500 frame puts
            ' the split at 900.
            If InStr(sProportionType, "Bottom") <= 0 Then sngProportion = sngTempHeight - sngProportion
        End If

        Dim GlassStartX(1), GlassStartY(1), GlassEndX(1), GlassEndY(1), DOStartX(1), DOStartY(1), DOEndX(1), DOEndY(1) As Single
        Dim SpacerTopSpandrel As Single

        GlassStartX(0) = FrameStartX + SpacerSideOffset(0)
        GlassStartY(0) = FrameStartY + SpacerSillOffset(0)
        GlassEndX(0) = FrameStartX + sngDepth - SpacerRightOffset(0)
        GlassEndY(0) = FrameStartY + sngProportion - SpacerHeadOffset(0)
        ' Lower glass stops the lower head offset below the split and upper glass starts the upper
        ' sill offset above it, so the split line is the shared reference for both panes.
        SpacerTopSpandrel = FrameStartY + sngProportion + 0 + SpacerSillOffset(1)

        GlassStartX(1) = FrameStartX + SpacerSideOffset(1)
        GlassStartY(1) = SpacerTopSpandrel
        GlassEndX(1) = FrameStartX + sngDepth - SpacerRightOffset(1)
        GlassEndY(1) = FrameStartY + sngHeight - SpacerHeadOffset(1)
        ' Each daylight opening is inset from its own pane's glass.
        For iCount = 0 To DOCount - 1
            DOStartX(iCount) = GlassStartX(iCount) + DOSideOffsetFromSpacers(iCount)
            DOStartY(iCount) = GlassStartY(iCount) + DOSillOffsetFromSpacers(iCount)
            DOEndX(iCount) = GlassEndX(iCount) - DORightOffsetFromSpacers(iCount)
            DOEndY(iCount) = GlassEndY(iCount) - DOHeadOffsetFromSpacers(iCount)
        Next iCount
        ' The frame outline is always the first entry in the returned list.
        ALReturn.Add(DrawRectangleRegen(FrameStartX, FrameStartY, sngDepth, sngHeight, Color.White, 0, 0, 0))
        Dim sngX1, sngX2, sngY1, sngY2 As System.Single
        Dim sngDOX1, sngDOX2, sngDOY1, sngDOY2 As System.Single

        iCount = 1
        ' Details are read from 1 until the first number without a Type. The substring tests run
        ' in order, so a type containing both Frame and Day is treated as Frame.
        Do Until IsNothing(m_AL.Item("Additional Detail " & iCount & " Type"))
            If InStr(m_AL.Item("Additional Detail " & iCount & " Type").sB, "Frame") > 0 Then
                ' A Frame detail is a rectangle inset from the frame by one Side Offset on both
                ' sides; its X bounds stay in sngX1 and sngX2 for later interlock lines.
                sngX1 = FrameStartX + m_AL.Item("Additional Detail " & iCount & " Side Offset").f
                sngY1 = FrameStartY + m_AL.Item("Additional Detail " & iCount & " Sill Offset").f
                sngX2 = FrameStartX + sngDepth - m_AL.Item("Additional Detail " & iCount & " Side Offset").f
                sngY2 = FrameStartY + sngHeight - m_AL.Item("Additional Detail " & iCount & " Head Offset").f
                ALReturn.Add(DrawRectangleRegen(sngX1, sngY1, sngX2 - sngX1, sngY2 - sngY1, Color.White, 0, 0, 0))
            ElseIf InStr(m_AL.Item("Additional Detail " & iCount & " Type").sB, "Day") > 0 Then
                Dim DetailBelongsTo As Integer
                ' A Day type containing 1 attaches to the lower pane's opening; any other Day type
                ' attaches to the upper one.
                If InStr(m_AL.Item("Additional Detail " & iCount & " Type").sB, "1") > 0 Then
                    DetailBelongsTo = 0
                Else
                    DetailBelongsTo = 1
                End If

                ' The rectangle surrounds the chosen opening's start corner: Side Offset to either
                ' side of DOStartX, from Sill Offset below DOStartY to Head Offset above it.
                sngDOX1 = DOStartX(DetailBelongsTo) - m_AL.Item("Additional Detail " & iCount & " Side Offset").f
                sngDOY1 = DOStartY(DetailBelongsTo) - m_AL.Item("Additional Detail " & iCount & " Sill Offset").f
                sngDOX2 = DOStartX(DetailBelongsTo) + m_AL.Item("Additional Detail " & iCount & " Side Offset").f
                sngDOY2 = DOStartY(DetailBelongsTo) + m_AL.Item("Additional Detail " & iCount & " Head Offset").f
                ALReturn.Add(DrawRectangleRegen(sngDOX1, sngDOY1, sngDOX2 - sngDOX1, sngDOY2 - sngDOY1, Color.White, 0, 0, 0))
            Else
                ' Any other type draws a horizontal line at the lower daylight opening's head plus
                ' Interlock Offset. It spans the last Frame detail's X range; when sngX1 is not
                ' positive, as when no Frame detail came first, it spans the full frame width.
                If Not sngX1 > 0 Then
                    sngX1 = FrameStartX
                    sngX2 = sngX1 + sngDepth
                End If
                sngDOY1 = DOEndY(0) + m_AL.Item("Additional Detail " & iCount & " Interlock Offset").f
                ALReturn.Add(New DrawLine(sngX1, sngDOY1, sngX2, sngDOY1, 0, Color.White, 0))
            End If
            iCount = iCount + 1
        Loop

        ' Glass rectangles go in with fill 0, then daylight openings with fill value 2, lower pane
        ' before upper in each.
        For iCount = 0 To DOCount - 1
            ALReturn.Add(DrawRectangleRegen(GlassStartX(iCount), GlassStartY(iCount), GlassEndX(iCount) - GlassStartX(iCount), GlassEndY(iCount) - GlassStartY(iCount), Color.White, 0, 0, 0))
        Next
        For iCount = 0 To DOCount - 1
            ALReturn.Add(DrawRectangleRegen(DOStartX(iCount), DOStartY(iCount), DOEndX(iCount) - DOStartX(iCount), DOEndY(iCount) - DOStartY(iCount), Color.White, 0, 0, 2))
        Next
        Return ALReturn
    End Function

    ''' <summary>
    ''' Returns a closed four-sided DrawRegion with corner (p1x, p1y), traced left side up, top
    ''' across, right side down and bottom back to the start, with eFill as its fill; a negative
    ''' width or height just flips the trace.
    ''' </summary>
    Private Function DrawRectangleRegen(ByVal p1x As System.Single, ByVal p1y As System.Single, ByVal pWidth As System.Single, ByVal pHeight As Single, ByVal linecolor As System.Drawing.Color, ByVal linestyle As System.Int16, ByVal linewidth As System.Single, ByVal eFill As Primes.PrimeFill) As Primes.DrawRegion
        Dim j As New DorroTo.RenderControl.Primes.DrawRegion(eFill)
        j.AddLine(p1x, p1y, p1x, p1y + pHeight)
        j.AddLine(p1x, p1y + pHeight, p1x + pWidth, p1y + pHeight)
        j.AddLine(p1x + pWidth, p1y + pHeight, p1x + pWidth, p1y)
        j.AddLine(p1x + pWidth, p1y, p1x, p1y)
        Return j
    End Function

    ''' <summary>
    ''' Builds an arrow region centred in the given box, pointing the way Direction names, with
    ''' oFill as its fill.
    ''' </summary>
    Private Function DrawArrow(ByVal oFill As Primes.PrimeFill, ByVal DOStartX As Single, ByVal DOStartY As Single, ByVal DOWidth As Single, ByVal DOHeight As Single, ByVal Direction As String) As DorroTo.RenderControl.Primes.DrawRegion
        Dim OperationFourEndX, OperationFourEndY As System.Single

        Dim OperationFourLength, OperationFourHeight As Single

        Dim j As New DorroTo.RenderControl.Primes.DrawRegion(oFill)
        ' The arrow is one third of the box width long and two thirds of that tall; if that height
        ' reaches a third of the box height, height is capped there and length is reset to 1.5
        ' times the height. Example: a 900 by 300 box gives length 300 and height 200, which is
        ' capped to 100, giving length 150.
        OperationFourLength = DOWidth * (1.0F / 3.0F)
        OperationFourHeight = OperationFourLength * 2 / 3
        If OperationFourHeight >= DOHeight * (1.0F / 3.0F) Then
            OperationFourHeight = DOHeight * (1.0F / 3.0F)
            OperationFourLength = OperationFourHeight * 3 / 2
        End If
        ' OperationFourEndX is the arrow's left end, centring it horizontally; OperationFourEndY
        ' is the vertical middle. For the 900 by 300 box at (0,0) that is (375,150).
        OperationFourEndX = DOStartX + (DOWidth - OperationFourLength) / 2
        OperationFourEndY = DOStartY + DOHeight / 2
        ' Left-pointing: the tip is at the left end, the head widens to ±length/3 at one third
        ' along, and the shaft is ±length/6 tall out to the right end; seven lines close back at
        ' the tip.
        If InStr(Direction, "L") > 0 Then
            j.AddLine(OperationFourEndX, OperationFourEndY, OperationFourEndX + OperationFourLength / 3, OperationFourEndY + OperationFourLength / 3)
            j.AddLine(OperationFourEndX + OperationFourLength / 3, OperationFourEndY + OperationFourLength / 3, OperationFourEndX + OperationFourLength / 3, OperationFourEndY + OperationFourLength / 6)
            j.AddLine(OperationFourEndX + OperationFourLength / 3, OperationFourEndY + OperationFourLength / 6, OperationFourEndX + OperationFourLength, OperationFourEndY + OperationFourLength / 6)
            j.AddLine(OperationFourEndX + OperationFourLength, OperationFourEndY + OperationFourLength / 6, OperationFourEndX + OperationFourLength, OperationFourEndY - OperationFourLength / 6)
            j.AddLine(OperationFourEndX + OperationFourLength, OperationFourEndY - OperationFourLength / 6, OperationFourEndX + OperationFourLength / 3, OperationFourEndY - OperationFourLength / 6)
            j.AddLine(OperationFourEndX + OperationFourLength / 3, OperationFourEndY - OperationFourLength / 6, OperationFourEndX + OperationFourLength / 3, OperationFourEndY - OperationFourLength / 3)
            j.AddLine(OperationFourEndX + OperationFourLength / 3, OperationFourEndY - OperationFourLength / 3, OperationFourEndX, OperationFourEndY)
        ElseIf InStr(Direction, "CL") > 0 Then
            j.AddLine(OperationFourEndX, OperationFourEndY, OperationFourEndX + OperationFourLength / 3, OperationFourEndY + OperationFourLength / 3)
            j.AddLine(OperationFourEndX + OperationFourLength / 3, OperationFourEndY + OperationFourLength / 3, OperationFourEndX + OperationFourLength / 3, OperationFourEndY + OperationFourLength / 6)
            j.AddLine(OperationFourEndX + OperationFourLength / 3, OperationFourEndY + OperationFourLength / 6, OperationFourEndX + OperationFourLength / 3, OperationFourEndY + OperationFourLength / 6)
            j.AddLine(OperationFourEndX + OperationFourLength * 2 / 3, OperationFourEndY - OperationFourLength / 6, OperationFourEndX + OperationFourLength / 3, OperationFourEndY - OperationFourLength / 6)
            j.AddLine(OperationFourEndX + OperationFourLength / 3, OperationFourEndY - OperationFourLength / 6, OperationFourEndX + OperationFourLength / 3, OperationFourEndY - OperationFourLength / 3)
            j.AddLine(OperationFourEndX + OperationFourLength / 3, OperationFourEndY - OperationFourLength / 3, OperationFourEndX, OperationFourEndY)
        ElseIf InStr(Direction, "CR") > 0 Then
            j.AddLine(OperationFourEndX + OperationFourLength / 3, OperationFourEndY + OperationFourLength / 6, OperationFourEndX + OperationFourLength / 3, OperationFourEndY + OperationFourLength / 6)
            j.AddLine(OperationFourEndX + OperationFourLength * 2 / 3, OperationFourEndY + OperationFourLength / 6, OperationFourEndX + OperationFourLength * 2 / 3, OperationFourEndY + OperationFourLength / 3)
            j.AddLine(OperationFourEndX + OperationFourLength * 2 / 3, OperationFourEndY + OperationFourLength / 3, OperationFourEndX + OperationFourLength, OperationFourEndY)
            j.AddLine(OperationFourEndX + OperationFourLength, OperationFourEndY, OperationFourEndX + OperationFourLength * 2 / 3, OperationFourEndY - OperationFourLength / 3)
            j.AddLine(OperationFourEndX + OperationFourLength * 2 / 3, OperationFourEndY - OperationFourLength / 3, OperationFourEndX + OperationFourLength * 2 / 3, OperationFourEndY - OperationFourLength / 6)
            j.AddLine(OperationFourEndX + OperationFourLength * 2 / 3, OperationFourEndY - OperationFourLength / 6, OperationFourEndX + OperationFourLength / 3, OperationFourEndY - OperationFourLength / 6)
        Else
            ' Right-pointing, the path taken for Right since it contains neither L nor CR: the
            ' shaft runs ±length/6 from the left end to two thirds along, the head widens to
            ' ±length/3 and meets at the tip at the right end; seven lines close back at the tail.
            j.AddLine(OperationFourEndX, OperationFourEndY - OperationFourLength / 6, OperationFourEndX, OperationFourEndY + OperationFourLength / 6)
            j.AddLine(OperationFourEndX, OperationFourEndY + OperationFourLength / 6, OperationFourEndX + OperationFourLength * 2 / 3, OperationFourEndY + OperationFourLength / 6)
            j.AddLine(OperationFourEndX + OperationFourLength * 2 / 3, OperationFourEndY + OperationFourLength / 6, OperationFourEndX + OperationFourLength * 2 / 3, OperationFourEndY + OperationFourLength / 3)
            j.AddLine(OperationFourEndX + OperationFourLength * 2 / 3, OperationFourEndY + OperationFourLength / 3, OperationFourEndX + OperationFourLength, OperationFourEndY)
            j.AddLine(OperationFourEndX + OperationFourLength, OperationFourEndY, OperationFourEndX + OperationFourLength * 2 / 3, OperationFourEndY - OperationFourLength / 3)
            j.AddLine(OperationFourEndX + OperationFourLength * 2 / 3, OperationFourEndY - OperationFourLength / 3, OperationFourEndX + OperationFourLength * 2 / 3, OperationFourEndY - OperationFourLength / 6)
            j.AddLine(OperationFourEndX + OperationFourLength * 2 / 3, OperationFourEndY - OperationFourLength / 6, OperationFourEndX, OperationFourEndY - OperationFourLength / 6)
        End If
        Return j
    End Function

End Class
