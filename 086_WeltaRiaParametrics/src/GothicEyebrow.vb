' Draws a pointed arch built from two arcs as a series of nested layers. The layers are the
' outside frame, any numbered additional details, the glass and the daylight opening, and each is
' inset from the frame by sill, side and head offsets read by name from m_AL. DrawMeLayers finds
' the two arc centres once from the frame width, height, short side and radius. Each loop pass
' then shrinks the arc radius by the head offset and raises the sill, which gives one closed
' region per layer. Alongside the drawing it fills the inherited glass list with Glass objects
' that hold the glass and daylight-opening outlines as segments. For a double-hung operation it
' adds a rectangular lower sash below the arched glass; other operations can add an
' operation-marker layer.
Option Strict Off
Option Explicit On

Imports DorroTo.RenderControl
Imports DorroTo.RenderControl.Primes

'================================================================
'  Class :         GothicEyebrow
'================================================================
Public Class GothicEyebrow
    Inherits Parametric

    '------------------------------------------------------------------------------
    '	Name:		DrawMeLayers
    '
    '   Inputs:
    '           oALLayers   ArrayList       - Returns Layers
    '-------------------------------------------------------------------------------
    Public Overrides Function DrawMeLayers(ByRef oALLayers As ArrayList) As ArrayList

        ' Both angles are in radians and are used only to place the arc centres. Their difference
        ' is the angle between the vertical through an arc centre and the line from that centre to
        ' the apex.
        Dim dLHFrameAngle As Double
        Dim dRHFrameAngle As Double
        Dim iLayer As Integer
        Dim bMoreLayers As Boolean
        Dim bGlassDrawn As Boolean
        Dim bDaylightOpeningDrawn As Boolean
        Dim FrameSill As Single
        Dim FrameSide As Single
        Dim FrameHead As Single
        Dim bBuildGlass As Boolean

        Dim sngFrameWidth As Single
        Dim sngFrameHeight As Single
        Dim sngFrameShortSide As Single
        Dim sngFrameRadius As Single

        Dim sngStartX As Single
        Dim sngStartY As Single

        ' sngSmallRadius is the horizontal distance of each arc centre from the frame's centre
        ' line. The centres sit at StartY - sngOffset.
        Dim sngSmallRadius As Double
        Dim sngOffset As Double

        Dim sngAngle As Single

        Dim oCEShape1 As DrawLine
        Dim oCEShape2 As DrawLine
        Dim oCEShape3 As DrawLine
        Dim oCEShape4 As DrawLine
        Dim oCEShape5 As DrawArc
        Dim oCEShape6 As DrawArc
        Dim oCEShape7 As DrawLine
        Dim oCEShape8 As DrawLine

        ' Despite the names, these four hold angles in radians. 1X is the apex angle seen from the
        ' left-hand centre and 2X is the angle to the top of the right side; the Y values are
        ' their mirrors (pi minus the angle) for the right-hand centre.
        Dim dCenterOfCircle1X As Double
        Dim dCenterOfCircle1Y As Double
        Dim dCenterOfCircle2X As Double
        Dim dCenterOfCircle2Y As Double

        ' At the end of each pass, dIntersectionX holds the layer's width at sill level and
        ' dIntersectionY the apex height above the layer's sill.
        Dim dIntersectionX As Double
        Dim dIntersectionY As Double

        ' These are lengths, not angles: the heights of the left and right straight sides above
        ' the layer's sill. They are zero or negative when the arc reaches the sill directly.
        Dim dIntersectionEndAngle As Double
        Dim dIntersectionStartAngle As Double
        Dim DaylightOpening() As Single
        Dim bBuildList As Boolean

        Dim oFrameOuter As DorroTo.RenderControl.Primes.DrawRegion
        Dim sngGlassStartX As Double
        Dim sngGlassStartY As Double
        Dim oLayer As DorroTo.RenderControl.Primes.LayerContainer
        Dim sGlassLayerName As String
        Dim sngDaylightOpeningWidth As Single
        Dim sngDaylightOpeningHeight As Single
        Dim sngWidth As Single
        Dim sngHeight As Single
        Dim sngDaylightOpeningBottom As Single

        Dim sOpeningMode As String
        Dim oGlass As Glass
        Dim oDaylightOpening As Glass
        Dim sngProportion As Single
        Dim s_AdditionalType As String, s_AdditionalName As String

        ' Index 0 is the lower rectangular sash of a double-hung window. Index 1 is the arched
        ' glass, which is the only index filled for other operations.
        Dim sngGlassSillOffset() As Single
        Dim sngGlassSideOffset() As Single
        Dim sngGlassHeadOffset() As Single

        Dim sngDOSillOffset() As Single
        Dim sngDOSideOffset() As Single
        Dim sngDOHeadOffset() As Single


        ' The function's own return value is a new ArrayList. Every layer built below is appended
        ' to oALLayers.
        DrawMeLayers = New ArrayList

        ' Determine if we have to build the Gedlist or not
        If glass Is Nothing Then
            glass = New GlassList
            bBuildGlass = True
        ElseIf glass.Count > 0 Then
            bBuildGlass = False
        Else
            bBuildGlass = True
        End If

        ' Get needed defaults
        sngFrameWidth = m_AL("Frame Width").f
        sngFrameHeight = m_AL("Frame Height").f
        ' Frame Short Side is optional. When it is absent it stays 0, so the outer arcs run
        ' straight down to the sill corners.
        If m_AL("Frame Short Side") IsNot Nothing Then sngFrameShortSide = m_AL("Frame Short Side").f
        sngFrameRadius = m_AL("Frame Radius").f

        ' This is the angle from vertical of the line from the top of the left short side (0, S)
        ' to the apex (W/2, H).
        dLHFrameAngle = Math.Atan((sngFrameWidth / 2) / (sngFrameHeight - sngFrameShortSide))
        ' The square root is the length of that chord. Asin(chord / 2 / R) is half the angle the
        ' chord subtends on a circle of radius R, so Frame Radius must be at least half the chord
        ' or Asin gives NaN.
        dRHFrameAngle = Math.PI / 2 - Math.Asin(Math.Sqrt((sngFrameWidth / 2) ^ 2 + (sngFrameHeight - sngFrameShortSide) ^ 2) / 2 / sngFrameRadius)

        ' Worked example with W 40, H 50, S 20, R 40: the angles are 0.588 and 1.103, so
        ' sngSmallRadius ≈ 19.70 and sngOffset ≈ 34.81 - 50 = -15.19. The right-hand centre (19.70
        ' right of the centre line, 15.19 above StartY) is then 40 from both the apex and the
        ' short-side top.
        sngSmallRadius = sngFrameRadius * Math.Sin(dRHFrameAngle - dLHFrameAngle)
        sngOffset = sngFrameRadius * Math.Cos(dRHFrameAngle - dLHFrameAngle) - sngFrameHeight

        ' Get needed defaults
        sngStartX = m_AL("StartX").f
        sngStartY = m_AL("StartY").f

        ' When Operation is missing, sOpeningMode stays Nothing. InStr then returns 0, so the
        ' single-glass path is taken.
        If m_AL("Operation") IsNot Nothing Then sOpeningMode = m_AL("Operation").sB

        ' If the Operation has the word hung in it
        If InStr(sOpeningMode, "Hung") > 0 Then
            sOpeningMode = "Double Hung"
            sngProportion = m_AL("Proportion").f
            s_AdditionalType = m_AL("Proportion Type").sB
        End If

        ReDim sngGlassSillOffset(1), sngGlassSideOffset(1), sngGlassHeadOffset(1), sngDOSillOffset(1), sngDOSideOffset(1), sngDOHeadOffset(1)
        If sOpeningMode = "Double Hung" Then
            sngGlassSillOffset(0) = m_AL("Glass Lower Sill Offset").f
            sngGlassSideOffset(0) = m_AL("Glass Lower Side Offset").f
            sngGlassHeadOffset(0) = m_AL("Glass Lower Head Offset").f

            ' Upper-sash offsets are optional. Without them the single-glass offset names are used
            ' for the arched glass.
            If m_AL("Glass Upper Sill Offset") IsNot Nothing Then
                sngGlassSillOffset(1) = m_AL("Glass Upper Sill Offset").f
                sngGlassSideOffset(1) = m_AL("Glass Upper Side Offset").f
                sngGlassHeadOffset(1) = m_AL("Glass Upper Head Offset").f
            Else
                sngGlassSillOffset(1) = m_AL("Glass Sill Offset").f
                ' The side offsets are optional and keep the 0 set by the ReDim when absent.
                If m_AL("Glass Side Offset") IsNot Nothing Then sngGlassSideOffset(1) = m_AL("Glass Side Offset").f
                sngGlassHeadOffset(1) = m_AL("Glass Head Offset").f
            End If

            sngDOSillOffset(0) = m_AL("Daylight Opening Lower Sill Offset from Glass").f
            sngDOSideOffset(0) = m_AL("Daylight Opening Lower Side Offset from Glass").f
            sngDOHeadOffset(0) = m_AL("Daylight Opening Lower Head Offset from Glass").f

            If m_AL("Daylight Opening Upper Sill Offset from Glass") IsNot Nothing Then
                sngDOSillOffset(1) = m_AL("Daylight Opening Upper Sill Offset from Glass").f
                sngDOSideOffset(1) = m_AL("Daylight Opening Upper Side Offset from Glass").f
                sngDOHeadOffset(1) = m_AL("Daylight Opening Upper Head Offset from Glass").f
            Else
                sngDOSillOffset(1) = m_AL("Daylight Opening Sill Offset from Glass").f
                If m_AL("Daylight Opening Side Offset from Glass") IsNot Nothing Then sngDOSideOffset(1) = m_AL("Daylight Opening Side Offset from Glass").f
                sngDOHeadOffset(1) = m_AL("Daylight Opening Head Offset from Glass").f
            End If

        Else
            sngGlassSillOffset(1) = m_AL("Glass Sill Offset").f
            If m_AL("Glass Side Offset") IsNot Nothing Then sngGlassSideOffset(1) = m_AL("Glass Side Offset").f
            sngGlassHeadOffset(1) = m_AL("Glass Head Offset").f

            sngDOSillOffset(1) = m_AL("Daylight Opening Sill Offset from Glass").f
            If m_AL("Daylight Opening Side Offset from Glass") IsNot Nothing Then sngDOSideOffset(1) = m_AL("Daylight Opening Side Offset from Glass").f
            sngDOHeadOffset(1) = m_AL("Daylight Opening Head Offset from Glass").f
        End If

        ' bGlassDrawn is set on the glass pass and bDaylightOpeningDrawn on the daylight-opening
        ' pass, which is always the last pass.
        bMoreLayers = True
        bGlassDrawn = False
        bDaylightOpeningDrawn = False

        ' Loop thru the required additional layers
        If bBuildGlass Then
            oGlass = New Glass
            If sOpeningMode = "Double Hung" Then
                oDaylightOpening = New Glass
            End If
        Else
            If sOpeningMode = "Double Hung" Then
                oGlass = glass(1)
                oDaylightOpening = glass(0)
            Else
                oGlass = glass(0)
            End If
        End If

        ' Reused Glass objects are emptied before refilling so that their segments do not pile up
        ' across repeated calls.
        oGlass.oPC.ClearPrimes()
        oGlass.GlassSegments.Clear()
        oGlass.DOSegments.Clear()
        If sOpeningMode = "Double Hung" Then
            oDaylightOpening.oPC.ClearPrimes()
            oDaylightOpening.GlassSegments.Clear()
            oDaylightOpening.DOSegments.Clear()
        End If

        ' Layer order is 0 for the outside frame with zero offsets, then Additional Detail 1, 2
        ' and so on while "Additional Detail n Sill Offset" exists, then the glass, then the
        ' daylight opening.
        iLayer = 0
        Do While bMoreLayers
            '****************************************************************************
            ' Detemine the start position of the layer
            '****************************************************************************
            If iLayer = 0 Then
                ' Initialize needed defaults
                FrameSill = 0.0
                FrameSide = 0.0
                sngAngle = 0.0
                FrameHead = 0.0
            Else
                ' Additional-detail offsets are measured from the outer frame, not from the
                ' previous layer.
                If Not IsNothing(m_AL("Additional Detail " & iLayer & " Sill Offset")) Then
                    FrameSill = m_AL("Additional Detail " & iLayer & " Sill Offset").f
                    ' When a detail has no side offset, FrameSide and sngAngle keep the previous
                    ' layer's value.
                    If Not IsNothing(m_AL("Additional Detail " & iLayer & " Side Offset")) Then
                        FrameSide = m_AL("Additional Detail " & iLayer & " Side Offset").f
                        ' sngAngle always equals FrameSide in every branch, so the left and right
                        ' insets match. The mirrored arc angles computed later rely on this.
                        sngAngle = m_AL("Additional Detail " & iLayer & " Side Offset").f
                    Else
                        FrameSide = FrameSide
                        sngAngle = sngAngle
                    End If


                    FrameHead = m_AL("Additional Detail " & iLayer & " Head Offset").f

                Else
                    If Not bGlassDrawn Then
                        If sOpeningMode = "Double Hung" Then
                            ' In double hung, the arched glass sill sits above the lower sash:
                            ' lower sill offset + Proportion + lower head offset + upper sill
                            ' offset, e.g. 2 + 30 + 1 + 2 = 35 above StartY.
                            FrameSill = sngGlassSillOffset(0) + sngProportion + sngGlassHeadOffset(0) + sngGlassSillOffset(1)
                        Else
                            FrameSill = sngGlassSillOffset(1)
                        End If
                        FrameSide = sngGlassSideOffset(1)
                        sngAngle = sngGlassSideOffset(1)
                        FrameHead = sngGlassHeadOffset(1)
                        bGlassDrawn = True
                    Else
                        If sOpeningMode = "Double Hung" Then
                            ' Daylight-opening offsets are added to the glass offsets, so they are
                            ' measured from the glass.
                            FrameSill = sngGlassSillOffset(0) + sngProportion + sngGlassHeadOffset(0) + sngGlassSillOffset(1) + sngDOSillOffset(1)
                        Else
                            FrameSill = sngGlassSillOffset(1) + sngDOSillOffset(1)
                        End If
                        FrameSide = sngGlassSideOffset(1) + sngDOSideOffset(1)
                        sngAngle = sngGlassSideOffset(1) + sngDOSideOffset(1)
                        FrameHead = sngGlassHeadOffset(1) + sngDOHeadOffset(1)
                        bDaylightOpeningDrawn = True
                    End If
                End If
            End If
            '************************************************************
            ' Draw Outer Frame
            '************************************************************
            If bDaylightOpeningDrawn Then
                oFrameOuter = New DrawRegion(Primes.PrimeFill.None)
            Else
                oFrameOuter = New DrawRegion(Primes.PrimeFill.pfTrue)
            End If
            '*	Draw Glass	*
            dIntersectionEndAngle = Math.Sqrt((sngFrameRadius - FrameHead) ^ 2 - (sngSmallRadius + sngFrameWidth / 2 - FrameSide) ^ 2) - sngOffset - FrameSill
            dIntersectionStartAngle = Math.Sqrt((sngFrameRadius - FrameHead) ^ 2 - (sngSmallRadius + sngFrameWidth / 2 - sngAngle) ^ 2) - sngOffset - FrameSill
            sngGlassStartY = sngStartY + FrameSill
            ' dIntersectionX first holds the left half-width at sill level. That is W/2 -
            ' FrameSide when a straight side exists; otherwise it is where the arc crosses the
            ' sill, measured from the centre line.
            If dIntersectionEndAngle > 0 Then
                dIntersectionX = sngFrameWidth / 2 - FrameSide
            Else
                dIntersectionX = Math.Sqrt((sngFrameRadius - FrameHead) ^ 2 - (sngOffset + FrameSill) ^ 2) - sngSmallRadius
            End If

            ' This is the layer's left edge. Adding the right half then makes dIntersectionX the
            ' full width, e.g. 20 + 20 = 40 for the outer example.
            sngGlassStartX = sngStartX + sngFrameWidth / 2 - dIntersectionX
            If dIntersectionStartAngle > 0 Then
                dIntersectionX = dIntersectionX + sngFrameWidth / 2 - sngAngle
            Else
                dIntersectionX = dIntersectionX + Math.Sqrt((sngFrameRadius - FrameHead) ^ 2 - (sngOffset + FrameSill) ^ 2) - sngSmallRadius
            End If
            ' This is the angle from the left-hand centre to the top of the right side, using
            ' dIntersectionX / 2 as the half-width because the layer is symmetric. For the outer
            ' example: atan((-15.19 + 20.08) / (19.70 + 20)) ≈ 0.122.
            If dIntersectionStartAngle > 0 Then
                dCenterOfCircle2X = Math.Atan((sngOffset + FrameSill + dIntersectionStartAngle) / (sngSmallRadius + dIntersectionX / 2))
            Else
                dCenterOfCircle2X = Math.Atan((sngOffset + FrameSill) / (sngSmallRadius + dIntersectionX / 2))
            End If

            ' This is the angle at which the arc reaches the centre line, which is the apex. For
            ' the outer example: atan(34.81 / 19.70) ≈ 1.056, so each arc sweeps about 0.934
            ' radians.
            dCenterOfCircle1X = Math.Atan(Math.Sqrt((sngFrameRadius - FrameHead) ^ 2 - sngSmallRadius ^ 2) / sngSmallRadius)
            dCenterOfCircle1Y = Math.PI - dCenterOfCircle1X
            dCenterOfCircle2Y = Math.PI - dCenterOfCircle2X
            ' This is the apex height above the layer sill; for the outer example 34.81 + 15.19 =
            ' 50, the Frame Height.
            dIntersectionY = Math.Sqrt((sngFrameRadius - FrameHead) ^ 2 - sngSmallRadius ^ 2) - sngOffset - FrameSill

            ' The daylight-opening pass stores the DO fields and the glass pass stores the glass
            ' fields. Outer-frame and additional-detail passes store nothing in the Glass objects.
            If bDaylightOpeningDrawn Then
                If sOpeningMode = "Double Hung" Then
                    ' The lower daylight opening is the lower glass rectangle inset further by the
                    ' lower DO offsets. It is traced as four line segments around the rectangle.
                    oDaylightOpening.DOStartX = sngStartX + sngGlassSideOffset(0) + sngDOSideOffset(0)
                    oDaylightOpening.DOStartY = sngStartY + sngGlassSillOffset(0) + sngDOSillOffset(0)
                    oDaylightOpening.DOWidth = sngFrameWidth - 2 * sngGlassSideOffset(0) - 2 * sngDOSideOffset(0)
                    oDaylightOpening.DOHeight = sngProportion - sngDOSillOffset(0) - sngDOHeadOffset(0)
                    oDaylightOpening.DOSegments.AddLineSegment(oDaylightOpening.DOStartX, oDaylightOpening.DOStartY, oDaylightOpening.DOStartX, oDaylightOpening.DOStartY + oDaylightOpening.DOHeight)
                    oDaylightOpening.DOSegments.AddLineSegment(oDaylightOpening.DOStartX, oDaylightOpening.DOStartY + oDaylightOpening.DOHeight, oDaylightOpening.DOStartX + oDaylightOpening.DOWidth, oDaylightOpening.DOStartY + oDaylightOpening.DOHeight)
                    oDaylightOpening.DOSegments.AddLineSegment(oDaylightOpening.DOStartX + oDaylightOpening.DOWidth, oDaylightOpening.DOStartY + oDaylightOpening.DOHeight, oDaylightOpening.DOStartX + oDaylightOpening.DOWidth, oDaylightOpening.DOStartY)
                    oDaylightOpening.DOSegments.AddLineSegment(oDaylightOpening.DOStartX + oDaylightOpening.DOWidth, oDaylightOpening.DOStartY, oDaylightOpening.DOStartX, oDaylightOpening.DOStartY)
                End If

                oGlass.DOStartX = sngGlassStartX
                oGlass.DOStartY = sngGlassStartY
                oGlass.DOWidth = dIntersectionX
                If sOpeningMode = "Double Hung" Then
                    oGlass.DOHeight = dIntersectionY
                Else
                    oGlass.DOHeight = dIntersectionY
                End If

            ElseIf bGlassDrawn Then
                If sOpeningMode = "Double Hung" Then
                    ' The lower glass rectangle spans the full Proportion height and the frame
                    ' width less both lower side offsets.
                    oDaylightOpening.StartX = sngStartX + sngGlassSideOffset(0)
                    oDaylightOpening.StartY = sngStartY + sngGlassSillOffset(0)
                    oDaylightOpening.Width = sngFrameWidth - 2 * sngGlassSideOffset(0)
                    oDaylightOpening.Height = sngProportion
                    oDaylightOpening.GlassSegments.AddLineSegment(oDaylightOpening.StartX, oDaylightOpening.StartY, oDaylightOpening.StartX, oDaylightOpening.StartY + oDaylightOpening.Height)
                    oDaylightOpening.GlassSegments.AddLineSegment(oDaylightOpening.StartX, oDaylightOpening.StartY + oDaylightOpening.Height, oDaylightOpening.StartX + oDaylightOpening.Width, oDaylightOpening.StartY + oDaylightOpening.Height)
                    oDaylightOpening.GlassSegments.AddLineSegment(oDaylightOpening.StartX + oDaylightOpening.Width, oDaylightOpening.StartY + oDaylightOpening.Height, oDaylightOpening.StartX + oDaylightOpening.Width, oDaylightOpening.StartY)
                    oDaylightOpening.GlassSegments.AddLineSegment(oDaylightOpening.StartX + oDaylightOpening.Width, oDaylightOpening.StartY, oDaylightOpening.StartX, oDaylightOpening.StartY)
                End If
                oGlass.StartX = sngGlassStartX
                oGlass.StartY = sngGlassStartY
                oGlass.Width = dIntersectionX

                If sOpeningMode = "Double Hung" Then
                    oGlass.Height = dIntersectionY
                Else
                    oGlass.Height = dIntersectionY
                End If
            End If

            '* Draw Outer Layer
            If dIntersectionEndAngle > 0 Then
                oFrameOuter.AddLine(sngGlassStartX, sngGlassStartY, sngGlassStartX, sngGlassStartY + dIntersectionEndAngle)
                If bDaylightOpeningDrawn Then
                    oGlass.DOSegments.AddLineSegment(sngGlassStartX, sngGlassStartY, sngGlassStartX, sngGlassStartY + dIntersectionEndAngle)
                ElseIf bGlassDrawn Then
                    oGlass.GlassSegments.AddLineSegment(sngGlassStartX, sngGlassStartY, sngGlassStartX, sngGlassStartY + dIntersectionEndAngle)
                End If
            End If
            ' This is the right-hand centre's arc, which forms the left half of the arch. It
            ' starts at the mirrored apex angle and sweeps to the mirrored side-top angle.
            oFrameOuter.AddArc(sngStartX + sngFrameWidth / 2 + sngSmallRadius, sngStartY - sngOffset, sngFrameRadius - FrameHead, dCenterOfCircle1Y, dCenterOfCircle2Y - dCenterOfCircle1Y)

            If bDaylightOpeningDrawn Then
                oGlass.DOSegments.AddRadiusSegment(sngFrameRadius - FrameHead, sngStartX + sngFrameWidth / 2 + sngSmallRadius, sngStartY - sngOffset, dCenterOfCircle1Y, dCenterOfCircle2Y - dCenterOfCircle1Y)
            ElseIf bGlassDrawn Then
                oGlass.GlassSegments.AddRadiusSegment(sngFrameRadius - FrameHead, sngStartX + sngFrameWidth / 2 + sngSmallRadius, sngStartY - sngOffset, dCenterOfCircle1Y, dCenterOfCircle2Y - dCenterOfCircle1Y)
            End If

            ' This is the left-hand centre's arc, which forms the right half of the arch. It runs
            ' from the right side's top angle to the apex angle.
            oFrameOuter.AddArc(sngStartX + sngFrameWidth / 2 - sngSmallRadius, sngStartY - sngOffset, sngFrameRadius - FrameHead, dCenterOfCircle2X, dCenterOfCircle1X - dCenterOfCircle2X)
            If bDaylightOpeningDrawn Then
                oGlass.DOSegments.AddRadiusSegment(sngFrameRadius - FrameHead, sngStartX + sngFrameWidth / 2 - sngSmallRadius, sngStartY - sngOffset, dCenterOfCircle2X, dCenterOfCircle1X - dCenterOfCircle2X)
            ElseIf bGlassDrawn Then
                oGlass.GlassSegments.AddRadiusSegment(sngFrameRadius - FrameHead, sngStartX + sngFrameWidth / 2 - sngSmallRadius, sngStartY - sngOffset, dCenterOfCircle2X, dCenterOfCircle1X - dCenterOfCircle2X)
            End If

            If dIntersectionStartAngle > 0 Then
                oFrameOuter.AddLine(sngGlassStartX + dIntersectionX, sngGlassStartY + dIntersectionStartAngle, sngGlassStartX + dIntersectionX, sngGlassStartY)
                If bDaylightOpeningDrawn Then
                    oGlass.DOSegments.AddLineSegment(sngGlassStartX + dIntersectionX, sngGlassStartY + dIntersectionStartAngle, sngGlassStartX + dIntersectionX, sngGlassStartY)
                ElseIf bGlassDrawn Then
                    oGlass.GlassSegments.AddLineSegment(sngGlassStartX + dIntersectionX, sngGlassStartY + dIntersectionStartAngle, sngGlassStartX + dIntersectionX, sngGlassStartY)
                End If
            End If
            oFrameOuter.AddLine(sngGlassStartX + dIntersectionX, sngGlassStartY, sngGlassStartX, sngGlassStartY)
            If bDaylightOpeningDrawn Then
                oGlass.DOSegments.AddLineSegment(sngGlassStartX + dIntersectionX, sngGlassStartY, sngGlassStartX, sngGlassStartY)
            ElseIf bGlassDrawn Then
                oGlass.GlassSegments.AddLineSegment(sngGlassStartX + dIntersectionX, sngGlassStartY, sngGlassStartX, sngGlassStartY)
            End If


            '* Add Outer Layer to Layer Collection
            If iLayer = 0 Then
                sGlassLayerName = "Outside Frame"
            ElseIf bGlassDrawn Then
                If bDaylightOpeningDrawn Then
                    sGlassLayerName = "Daylight Opening"
                Else
                    sGlassLayerName = "Glass"
                End If
            Else
                sGlassLayerName = "Additional Detail"
            End If
            oLayer = New Primes.LayerContainer(sGlassLayerName)
            oLayer.AddPrime(oFrameOuter)


            '****************************************************************************
            ' Build Glass List 
            '****************************************************************************
            Dim oSegment As LineSegment

            ' For double hung, the lower rectangle is drawn as a second region in the same layer
            ' from the Glass object's own segments, so the drawing and the glass list share its
            ' geometry.
            If sOpeningMode = "Double Hung" Then
                If bDaylightOpeningDrawn Then
                    oFrameOuter = New DrawRegion(Primes.PrimeFill.None)
                    For Each oSegment In oDaylightOpening.DOSegments
                        oFrameOuter.AddLine(oSegment.StartX, oSegment.StartY, oSegment.EndX, oSegment.EndY)
                    Next oSegment

                    oLayer.AddPrime(oFrameOuter)
                ElseIf bGlassDrawn Then
                    oFrameOuter = New DrawRegion(Primes.PrimeFill.pfTrue)
                    For Each oSegment In oDaylightOpening.GlassSegments
                        oFrameOuter.AddLine(oSegment.StartX, oSegment.StartY, oSegment.EndX, oSegment.EndY)
                    Next oSegment

                    oLayer.AddPrime(oFrameOuter)

                End If

                ' + binds tighter than &, so this looks up the next layer's entry; iLayer 2 gives
                ' "Additional Detail 3 Type". When that entry exists, a white line is drawn across
                ' the arched layer's width at the lower DO head height.
                If Not IsNothing(m_AL("Additional Detail " & iLayer + 1 & " Type")) Then
                    sngGlassStartY = sngStartY + sngGlassSillOffset(0) + sngProportion - sngDOHeadOffset(0)
                    oLayer.AddPrime(New DrawLine(sngGlassStartX, sngGlassStartY, sngGlassStartX + dIntersectionX, sngGlassStartY, 0.0, Drawing.Color.White, 0))
                End If
            End If

            ' oLayer is appended at the end of each pass, so the layers go into oALLayers in
            ' drawing order, from the outer frame inward.
            oALLayers.Add(oLayer)

            iLayer += 1
            ' After the daylight-opening pass the loop stops. New objects are appended lower-first
            ' so that their indices match the reuse branch above.
            If bDaylightOpeningDrawn Then
                bMoreLayers = False
                If bBuildGlass Then
                    If sOpeningMode = "Double Hung" Then
                        glass.Add(oDaylightOpening)
                    End If
                    glass.Add(oGlass)
                End If
            End If


            '****************************************************************************
        Loop


        '****************************************************************************
        ' Draw Operation
        '****************************************************************************
        Dim LineX(2) As Single
        Dim LineY(2) As Single

        If sOpeningMode <> "Double Hung" Then
            ' "L" is tested before "R", so a mode containing both letters draws the L marker. The
            ' L marker runs from the right sill corner to the middle of the left side and then to
            ' the top of the right side; R is its mirror, and H draws nothing.
            If InStr(sOpeningMode, "L") > 0 Then
                LineX(0) = sngGlassStartX + dIntersectionX
                LineY(0) = sngGlassStartY
                LineX(1) = sngGlassStartX
                LineY(1) = sngGlassStartY + dIntersectionEndAngle / 2
                LineX(2) = sngGlassStartX + dIntersectionX
                LineY(2) = sngGlassStartY + dIntersectionStartAngle
            ElseIf InStr(sOpeningMode, "R") > 0 Then
                LineX(0) = sngGlassStartX
                LineY(0) = sngGlassStartY
                LineX(1) = sngGlassStartX + dIntersectionX
                LineY(1) = sngGlassStartY + dIntersectionStartAngle / 2
                LineX(2) = sngGlassStartX
                LineY(2) = sngGlassStartY + dIntersectionEndAngle
            ElseIf InStr(sOpeningMode, "H") > 0 Then
            End If
        End If

        ' LineX(0) keeps its default of 0 unless a branch set the points. Only when it is positive
        ' is an Operation layer with two lines added.
        If LineX(0) > 0 Then
            oLayer = New Primes.LayerContainer("Operation")
            oLayer.AddPrime(New DrawLine(LineX(0), LineY(0), LineX(1), LineY(1), 0.0, Drawing.Color.White, 1))
            oLayer.AddPrime(New DrawLine(LineX(1), LineY(1), LineX(2), LineY(2), 0.0, Drawing.Color.White, 1))
            oALLayers.Add(oLayer)
        End If


    End Function


End Class
