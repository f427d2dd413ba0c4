' Builds the drawing layers for a window bay whose head is a curve made of a small minor-radius
' arc meeting a large major-radius arc, with one straight side taller than the other. DrawMeLayers
' reads every dimension from m_AL and then loops, drawing the same outline again and again at
' growing insets: the outside frame, any numbered additional details, the glass, and finally the
' daylight opening. The glass and daylight-opening passes also store the outline as segments on
' Glass objects held in the inherited glass list. Hung bays get a separate rectangular lower sash.
' Operation chevron lines are drawn last, from the geometry of the final pass.
Option Strict Off

#Region "Imports"

Imports DorroTo.RenderControl
Imports DorroTo.RenderControl.Primes
Imports System.Drawing
Imports System.Math

#End Region

''' <summary>
''' The class keeps no state of its own; the single override below reads m_AL and writes into the
''' inherited glass list and the caller's layer list.
''' </summary>
Public Class QuarterEllipse
    Inherits Parametric

#Region "Methods"

    ''' <summary>
    ''' Results are appended to the caller's oALLayers, one LayerContainer per outline pass plus an
    ''' optional Operation layer; on the final pass the glass list also gains new Glass objects when
    ''' it started empty or Nothing.
    ''' </summary>
    Public Overrides Function DrawMeLayers(ByRef oALLayers As System.Collections.ArrayList) As System.Collections.ArrayList

        Dim lLayers As New ArrayList
        Dim lDoSetGlass As Boolean
        Dim lDoNext As Boolean, lDOReached As Boolean, lStileReached As Boolean
        Dim lDisplayLayerName As String, lInternalPrimFill As PrimeFill
        Dim lBayHt As Single, lBayWd As Single
        Dim lBayOper As String, lBayFacing As String, lTopFrameShortSide As Single
        Dim lTopFrameMinorRd As Single, lTopFrameMajorRd As Single
        Dim lCurveSeg As LineSegment, lHungBayRatio As Single
        Dim lHungBayRatioType As String
        Dim lDistCenter As Double, lCstartX As Double, lCstartY As Double
        Dim lCurveWd As Double, lCurveHt As Double
        Dim lAng1SumStorage As Single, lAng2SumStorage As Single
        Dim lTopCutAngle As Double, lBaseCutAngle As Double
        Dim lOutAng1 As Double, lOutAng2 As Double, lInAng1 As Double, lInAng2 As Double
        Dim lGlassOffsetX As Single, lGlassOffsetY As Single, lDOOffsetY As Single
        Dim lStartX As Single, lStartY As Single
        Dim lCounter As Integer
        Dim lLayerContainer As LayerContainer, lDrawRegion As DrawRegion
        Dim lOperLayerContainer As LayerContainer

        'default glass primes to vector drawing standard
        If glass Is Nothing Then
            glass = New GlassList
            lDoSetGlass = True
        ElseIf glass.Count > 0 Then
            lDoSetGlass = False
        Else
            lDoSetGlass = True
        End If

        Dim lCurrentGlass As Glass
        Dim lDoBCurrentGlass As Glass

        'Get Bay Operator
        If Not m_AL("Operation") Is Nothing Then
            lBayOper = m_AL("Operation").sB
        End If

        'Used to set a hung bay differently for PSD drawings
        If InStr(lBayOper, "Hung") > 0 Then
            lBayOper = "Double Hung"
            lHungBayRatio = m_AL("Proportion").f
            lHungBayRatioType = m_AL("Proportion Type").sB
        End If

        'Get Bay Height and Width - Use Frame Sizes
        lBayWd = m_AL("Frame Width").f
        lBayHt = m_AL("Frame Height").f
        If Not m_AL("Frame Short Side") Is Nothing Then
            lTopFrameShortSide = m_AL("Frame Short Side").f
        End If
        lBayFacing = m_AL("Facing").sB
        lTopFrameMinorRd = m_AL("Frame Minor Radius").f
        lTopFrameMajorRd = m_AL("Frame Major Radius").f

        'Get the top left pt
        lStartX = m_AL("StartX").f
        lStartY = m_AL("StartY").f

        'Glass offsets - index 0 is the lower sash, index 1 the upper one
        Dim lGlassSillOffset(1) As Single
        Dim lGlassSideOffset(1) As Single
        Dim lGlassHeadOffset(1) As Single
        If lBayOper = "Double Hung" Then
            lGlassSillOffset(0) = m_AL("Glass Lower Sill Offset").f
            lGlassSideOffset(0) = m_AL("Glass Lower Side Offset").f
            lGlassHeadOffset(0) = m_AL("Glass Lower Head Offset").f
            If Not m_AL("Glass Upper Sill Offset") Is Nothing Then
                lGlassSillOffset(1) = m_AL("Glass Upper Sill Offset").f
                lGlassSideOffset(1) = m_AL("Glass Upper Side Offset").f
                lGlassHeadOffset(1) = m_AL("Glass Upper Head Offset").f
            Else
                lGlassSillOffset(1) = m_AL("Glass Sill Offset").f
                If Not m_AL("Glass Side Offset") Is Nothing Then
                    lGlassSideOffset(1) = m_AL("Glass Side Offset").f
                End If
                lGlassHeadOffset(1) = m_AL("Glass Head Offset").f
            End If
        Else
            lGlassSillOffset(1) = m_AL("Glass Sill Offset").f
            If Not m_AL("Glass Side Offset") Is Nothing Then
                lGlassSideOffset(1) = m_AL("Glass Side Offset").f
            End If
            lGlassHeadOffset(1) = m_AL("Glass Head Offset").f
        End If

        'Daylight opening offsets from the glass - index 0 is the lower sash, index 1 the upper one
        Dim lDOSillOffset(1) As Single
        Dim lDOSideOffset(1) As Single
        Dim lDOHeadOffset(1) As Single
        If lBayOper = "Double Hung" Then
            lDOSillOffset(0) = m_AL("Daylight Opening Lower Sill Offset from Glass").f
            lDOSideOffset(0) = m_AL("Daylight Opening Lower Side Offset from Glass").f
            lDOHeadOffset(0) = m_AL("Daylight Opening Lower Head Offset from Glass").f
            If Not m_AL("Daylight Opening Upper Sill Offset from Glass") Is Nothing Then
                lDOSillOffset(1) = m_AL("Daylight Opening Upper Sill Offset from Glass").f
                lDOSideOffset(1) = m_AL("Daylight Opening Upper Side Offset from Glass").f
                lDOHeadOffset(1) = m_AL("Daylight Opening Upper Head Offset from Glass").f
            Else
                lDOSillOffset(1) = m_AL("Daylight Opening Sill Offset from Glass").f
                If Not m_AL("Daylight Opening Side Offset from Glass") Is Nothing Then
                    lDOSideOffset(1) = m_AL("Daylight Opening Side Offset from Glass").f
                End If
                lDOHeadOffset(1) = m_AL("Daylight Opening Head Offset from Glass").f
            End If
        Else
            lDOSillOffset(1) = m_AL("Daylight Opening Sill Offset from Glass").f
            If Not m_AL("Daylight Opening Side Offset from Glass") Is Nothing Then
                lDOSideOffset(1) = m_AL("Daylight Opening Side Offset from Glass").f
            End If
            lDOHeadOffset(1) = m_AL("Daylight Opening Head Offset from Glass").f
        End If

        ' Only its complement lBaseCutAngle is used, as the angle where the minor and major arcs
        ' meet. Example: height 60, short side 20, minor radius 10, width 50 gives Atan(30/40) =
        ' 0.6435, doubled 1.2870, so lBaseCutAngle = 1.5708 - 1.2870 = 0.2838 rad.
        lTopCutAngle = Atan((lBayHt - lTopFrameShortSide - lTopFrameMinorRd) / (lBayWd - lTopFrameMinorRd)) * 2
        lBaseCutAngle = PI / 2 - lTopCutAngle

        ' lStileReached marks the glass pass and lDOReached the daylight-opening pass; the loop
        ' ends after the pass in which lDOReached becomes True.
        lDoNext = True
        lStileReached = False
        lDOReached = False

        ' A reused list must hold the lower sash at index 0 and the upper at index 1 for a hung
        ' bay, the same order in which new Glass objects are added at the end of the loop; a
        ' single bay uses index 0.
        If lDoSetGlass Then
            lCurrentGlass = New Glass
            If lBayOper = "Double Hung" Then
                lDoBCurrentGlass = New Glass
            End If
        ElseIf lBayOper = "Double Hung" Then
            lCurrentGlass = glass(1)
            lDoBCurrentGlass = glass(0)
        Else
            lCurrentGlass = glass(0)
        End If

        ' The glass and daylight passes only ever append segments, so without this clearing a
        ' redraw would duplicate every stored outline.
        lCurrentGlass.oPC.ClearPrimes()
        lCurrentGlass.GlassSegments.Clear()
        lCurrentGlass.DOSegments.Clear()
        If lBayOper = "Double Hung" Then
            lDoBCurrentGlass.oPC.ClearPrimes()
            lDoBCurrentGlass.GlassSegments.Clear()
            lDoBCurrentGlass.DOSegments.Clear()
        End If

        lCounter = 0
        ' Each pass draws one outline shrunk by one set of offsets: pass 0 uses none, then each
        ' Additional Detail N found in m_AL, then the glass offsets, then glass plus daylight
        ' offsets. The detail passes stop at the first counter that has no Sill Offset key.
        Do While lDoNext

            'Get Daylight - Glass Offset Variables
            If lCounter = 0 Then
                lGlassOffsetY = 0
                lGlassOffsetX = 0
                lDOOffsetY = 0
            ElseIf Not IsNothing(m_AL("Additional Detail " & lCounter & " Sill Offset")) Then
                lGlassOffsetY = m_AL("Additional Detail " & lCounter & " Sill Offset").f
                lGlassOffsetX = m_AL("Additional Detail " & lCounter & " Side Offset").f
                lDOOffsetY = m_AL("Additional Detail " & lCounter & " Head Offset").f
            Else
                ' The first pass without a detail key is the glass pass; for a hung bay the upper
                ' glass starts above the whole lower sash. Example: lower sill 2, Proportion 30,
                ' lower head 1, upper sill 2 gives lGlassOffsetY = 35.
                If Not lStileReached Then
                    If lBayOper = "Double Hung" Then
                        lGlassOffsetY = lGlassSillOffset(0) + lHungBayRatio + lGlassHeadOffset(0) + lGlassSillOffset(1)
                    Else
                        lGlassOffsetY = lGlassSillOffset(1)
                    End If
                    lGlassOffsetX = lGlassSideOffset(1)
                    lDOOffsetY = lGlassHeadOffset(1)
                    lStileReached = True
                Else
                    ' The next pass is the daylight opening; its offsets are the glass offsets
                    ' plus the daylight offsets, so it lies inside the glass outline.
                    If lBayOper = "Double Hung" Then
                        lGlassOffsetY = lGlassSillOffset(0) + lHungBayRatio + lGlassHeadOffset(0) + lGlassSillOffset(1) + lDOSillOffset(1)
                    Else
                        lGlassOffsetY = lGlassSillOffset(1) + lDOSillOffset(1)
                    End If
                    lGlassOffsetX = lGlassSideOffset(1) + lDOSideOffset(1)
                    lDOOffsetY = lGlassHeadOffset(1) + lDOHeadOffset(1)
                    lDOReached = True
                End If

            End If

            ' Only the daylight-opening region is filled; every earlier outline is drawn unfilled.
            If lDOReached Then
                lInternalPrimFill = PrimeFill.Filled
            Else
                lInternalPrimFill = PrimeFill.None
            End If

            lDrawRegion = New DrawRegion(lInternalPrimFill)

            ' lDistCenter is the height of the short straight side left above the inset sill, up
            ' to the minor arc centre; when it is zero or negative the sill line cuts into the
            ' minor arc and no short side is drawn.
            lDistCenter = lTopFrameShortSide - lGlassOffsetY
            ' The major arc is centred lTopFrameMajorRd below the head on the tall edge, so at the
            ' inset side it reaches Sqrt(R'^2 - offsetX^2) above its centre, R' being the major
            ' radius less lDOOffsetY. Example: radius 100, height 60, lDOOffsetY 2, offsets X 3
            ' and Y 2 give Sqrt(9604 - 9) - 40 - 2 = 55.95. An X offset above R' gives NaN.
            lCurveHt = CSng(Sqrt((lTopFrameMajorRd - lDOOffsetY) ^ 2 - lGlassOffsetX ^ 2) - (lTopFrameMajorRd - lBayHt) - lGlassOffsetY)
            ' With a short side present the width is the bay less both side offsets; otherwise the
            ' far end is where the inset sill line meets the inset minor arc. Example: width 50,
            ' offset X 3, minor radius 10, lDOOffsetY 1, short side 20, offset Y 22 gives 50 - 3 -
            ' (10 - Sqrt(81 - 4)) = 45.78.
            If lDistCenter > 0 Then
                lCurveWd = lBayWd - 2 * lGlassOffsetX
            Else
                lCurveWd = lBayWd - lGlassOffsetX - (lTopFrameMinorRd - Sqrt((lTopFrameMinorRd - lDOOffsetY) ^ 2 - (lTopFrameShortSide - lGlassOffsetY) ^ 2))
            End If

            lCstartY = lStartY + lGlassOffsetY
            ' Left-facing bays are mirrored: the tall side sits on the right at the bay width less
            ' the side offset, so the outline's left edge is found by subtracting lCurveWd.
            If lBayFacing = "Left" Then
                lCstartX = lStartX + lBayWd - lGlassOffsetX - lCurveWd
            Else
                lCstartX = lStartX + lGlassOffsetX
            End If

            ' Only the glass and daylight passes update Glass objects; the frame and
            ' additional-detail passes produce drawing primes only.
            If lDOReached Then
                ' The lower sash daylight opening is a plain rectangle inset from the lower glass,
                ' with its four sides added in order so they form a closed loop.
                If lBayOper = "Double Hung" Then
                    lDoBCurrentGlass.DOStartX = lStartX + lGlassSideOffset(0) + lDOSideOffset(0)
                    lDoBCurrentGlass.DOStartY = lStartY + lGlassSillOffset(0) + lDOSillOffset(0)
                    lDoBCurrentGlass.DOWidth = lBayWd - 2 * lGlassSideOffset(0) - 2 * lDOSideOffset(0)
                    lDoBCurrentGlass.DOHeight = lHungBayRatio - lDOSillOffset(0) - lDOHeadOffset(0)
                    lDoBCurrentGlass.DOSegments.AddLineSegment(lDoBCurrentGlass.DOStartX, lDoBCurrentGlass.DOStartY, lDoBCurrentGlass.DOStartX, lDoBCurrentGlass.DOStartY + lDoBCurrentGlass.DOHeight)
                    lDoBCurrentGlass.DOSegments.AddLineSegment(lDoBCurrentGlass.DOStartX, lDoBCurrentGlass.DOStartY + lDoBCurrentGlass.DOHeight, lDoBCurrentGlass.DOStartX + lDoBCurrentGlass.DOWidth, lDoBCurrentGlass.DOStartY + lDoBCurrentGlass.DOHeight)
                    lDoBCurrentGlass.DOSegments.AddLineSegment(lDoBCurrentGlass.DOStartX + lDoBCurrentGlass.DOWidth, lDoBCurrentGlass.DOStartY + lDoBCurrentGlass.DOHeight, lDoBCurrentGlass.DOStartX + lDoBCurrentGlass.DOWidth, lDoBCurrentGlass.DOStartY)
                    lDoBCurrentGlass.DOSegments.AddLineSegment(lDoBCurrentGlass.DOStartX + lDoBCurrentGlass.DOWidth, lDoBCurrentGlass.DOStartY, lDoBCurrentGlass.DOStartX, lDoBCurrentGlass.DOStartY)
                End If
                lCurrentGlass.DOStartX = lCstartX
                lCurrentGlass.DOStartY = lCstartY
                lCurrentGlass.DOWidth = lCurveWd
                ' The upper daylight height of a hung bay is measured from the frame short side,
                ' less every sill, sash and head offset below and above it, rather than taken from
                ' lCurveHt.
                If lBayOper = "Double Hung" Then
                    lCurrentGlass.DOHeight = lTopFrameShortSide - lGlassSillOffset(0) - lHungBayRatio - lGlassHeadOffset(0) - lGlassSillOffset(1) - lGlassHeadOffset(1) - lDOSillOffset(1) - lDOHeadOffset(1)
                Else
                    lCurrentGlass.DOHeight = lCurveHt
                End If
            ElseIf lStileReached Then
                ' The lower sash glass is the rectangle inset by the lower side and sill offsets,
                ' with Proportion as its height.
                If lBayOper = "Double Hung" Then
                    lDoBCurrentGlass.StartX = lStartX + lGlassSideOffset(0)
                    lDoBCurrentGlass.StartY = lStartY + lGlassSillOffset(0)
                    lDoBCurrentGlass.Width = lBayWd - 2 * lGlassSideOffset(0)
                    lDoBCurrentGlass.Height = lHungBayRatio
                    lDoBCurrentGlass.GlassSegments.AddLineSegment(lDoBCurrentGlass.StartX, lDoBCurrentGlass.StartY, lDoBCurrentGlass.StartX, lDoBCurrentGlass.StartY + lDoBCurrentGlass.Height)
                    lDoBCurrentGlass.GlassSegments.AddLineSegment(lDoBCurrentGlass.StartX, lDoBCurrentGlass.StartY + lDoBCurrentGlass.Height, lDoBCurrentGlass.StartX + lDoBCurrentGlass.Width, lDoBCurrentGlass.StartY + lDoBCurrentGlass.Height)
                    lDoBCurrentGlass.GlassSegments.AddLineSegment(lDoBCurrentGlass.StartX + lDoBCurrentGlass.Width, lDoBCurrentGlass.StartY + lDoBCurrentGlass.Height, lDoBCurrentGlass.StartX + lDoBCurrentGlass.Width, lDoBCurrentGlass.StartY)
                    lDoBCurrentGlass.GlassSegments.AddLineSegment(lDoBCurrentGlass.StartX + lDoBCurrentGlass.Width, lDoBCurrentGlass.StartY, lDoBCurrentGlass.StartX, lDoBCurrentGlass.StartY)
                End If
                lCurrentGlass.StartX = lCstartX
                lCurrentGlass.StartY = lCstartY
                lCurrentGlass.Width = lCurveWd
                ' Same rule as the upper daylight height, without the daylight offsets.
                If lBayOper = "Double Hung" Then
                    lCurrentGlass.Height = lTopFrameShortSide - lGlassSillOffset(0) - lHungBayRatio - lGlassHeadOffset(0) - lGlassSillOffset(1) - lGlassHeadOffset(1)
                Else
                    lCurrentGlass.Height = lCurveHt
                End If
            End If

            ' Left-facing: the minor arc, centred near the left edge, runs from PI - lBaseCutAngle
            ' to PI or to the sill crossing. The major arc, centred on the right edge, runs from
            ' the top of the tall right side at PI/2 + Asin(offsetX / R') round to that same
            ' junction angle.
            If lBayFacing = "Left" Then
                lInAng1 = PI - lBaseCutAngle
                If lDistCenter >= 0 Then
                    lInAng2 = PI
                Else
                    ' The Asin of how far the inset sill sits above the minor arc centre, relative
                    ' to the inset radius, gives the angle at which the sill meets the arc.
                    lInAng2 = PI - Asin((lGlassOffsetY - lTopFrameShortSide) / (lTopFrameMinorRd - lDOOffsetY))
                End If
                lOutAng1 = PI / 2 + Asin(lGlassOffsetX / (lTopFrameMajorRd - lDOOffsetY))
                lOutAng2 = lInAng1

                ' The short side is drawn only while it still has positive length.
                If lDistCenter > 0 Then
                    lDrawRegion.AddLine(lCstartX, lCstartY, lCstartX, lCstartY + lDistCenter)
                    If lDOReached Then
                        lCurrentGlass.DOSegments.AddLineSegment(lCstartX, lCstartY, lCstartX, lCstartY + lDistCenter)
                    ElseIf lStileReached Then
                        lCurrentGlass.GlassSegments.AddLineSegment(lCstartX, lCstartY, lCstartX, lCstartY + lDistCenter)
                    End If
                End If

                ' Each piece goes into the region and, on the glass or daylight pass, into that
                ' Glass's segment list too; AddRadiusSegment takes the radius first, unlike
                ' AddArc, and both take a sweep equal to the end angle minus the start angle.
                lDrawRegion.AddArc(lStartX + lTopFrameMinorRd, lStartY + lTopFrameShortSide, lTopFrameMinorRd - lDOOffsetY, lInAng1, lInAng2 - lInAng1)
                If lDOReached Then
                    lCurrentGlass.DOSegments.AddRadiusSegment(lTopFrameMinorRd - lDOOffsetY, lStartX + lTopFrameMinorRd, lStartY + lTopFrameShortSide, lInAng1, lInAng2 - lInAng1)
                ElseIf lStileReached Then
                    lCurrentGlass.GlassSegments.AddRadiusSegment(lTopFrameMinorRd - lDOOffsetY, lStartX + lTopFrameMinorRd, lStartY + lTopFrameShortSide, lInAng1, lInAng2 - lInAng1)
                End If

                lDrawRegion.AddArc(lStartX + lBayWd, lStartY + lBayHt - lTopFrameMajorRd, lTopFrameMajorRd - lDOOffsetY, lOutAng1, lOutAng2 - lOutAng1)
                If lDOReached Then
                    lCurrentGlass.DOSegments.AddRadiusSegment(lTopFrameMajorRd - lDOOffsetY, lStartX + lBayWd, lStartY + lBayHt - lTopFrameMajorRd, lOutAng1, lOutAng2 - lOutAng1)
                ElseIf lStileReached Then
                    lCurrentGlass.GlassSegments.AddRadiusSegment(lTopFrameMajorRd - lDOOffsetY, lStartX + lBayWd, lStartY + lBayHt - lTopFrameMajorRd, lOutAng1, lOutAng2 - lOutAng1)
                End If

                ' Closing edges: the tall right side goes down to the sill, then the sill runs
                ' back to the start point.
                lDrawRegion.AddLine(lCstartX + lCurveWd, lCstartY + lCurveHt, lCstartX + lCurveWd, lCstartY)
                If lDOReached Then
                    lCurrentGlass.DOSegments.AddLineSegment(lCstartX + lCurveWd, lCstartY + lCurveHt, lCstartX + lCurveWd, lCstartY)
                ElseIf lStileReached Then
                    lCurrentGlass.GlassSegments.AddLineSegment(lCstartX + lCurveWd, lCstartY + lCurveHt, lCstartX + lCurveWd, lCstartY)
                End If

                lDrawRegion.AddLine(lCstartX + lCurveWd, lCstartY, lCstartX, lCstartY)
                If lDOReached Then
                    lCurrentGlass.DOSegments.AddLineSegment(lCstartX + lCurveWd, lCstartY, lCstartX, lCstartY)
                ElseIf lStileReached Then
                    lCurrentGlass.GlassSegments.AddLineSegment(lCstartX + lCurveWd, lCstartY, lCstartX, lCstartY)
                End If
            Else
                ' Right-facing mirror: the minor arc, centred near the right edge, runs from 0 or
                ' the sill crossing up to lBaseCutAngle. The major arc, centred on the left edge,
                ' continues from there to PI/2 - Asin(offsetX / R'), which is the top of the tall
                ' left side.
                If lDistCenter > 0 Then
                    lInAng1 = 0
                Else
                    lInAng1 = Asin((lGlassOffsetY - lTopFrameShortSide) / (lTopFrameMinorRd - lDOOffsetY))
                End If
                lInAng2 = lBaseCutAngle
                lOutAng1 = lInAng2
                lOutAng2 = PI / 2 - Asin(lGlassOffsetX / (lTopFrameMajorRd - lDOOffsetY))

                ' Here the tall side is on the left, starting at the inset sill.
                lDrawRegion.AddLine(lCstartX, lCstartY, lCstartX, lCstartY + lCurveHt)
                If lDOReached Then
                    lCurrentGlass.DOSegments.AddLineSegment(lCstartX, lCstartY, lCstartX, lCstartY + lCurveHt)
                ElseIf lStileReached Then
                    lCurrentGlass.GlassSegments.AddLineSegment(lCstartX, lCstartY, lCstartX, lCstartY + lCurveHt)
                End If

                lDrawRegion.AddArc(lStartX, lStartY + lBayHt - lTopFrameMajorRd, lTopFrameMajorRd - lDOOffsetY, lOutAng1, lOutAng2 - lOutAng1)
                If lDOReached Then
                    lCurrentGlass.DOSegments.AddRadiusSegment(lTopFrameMajorRd - lDOOffsetY, lStartX, lStartY + lBayHt - lTopFrameMajorRd, lOutAng1, lOutAng2 - lOutAng1)
                ElseIf lStileReached Then
                    lCurrentGlass.GlassSegments.AddRadiusSegment(lTopFrameMajorRd - lDOOffsetY, lStartX, lStartY + lBayHt - lTopFrameMajorRd, lOutAng1, lOutAng2 - lOutAng1)
                End If

                lDrawRegion.AddArc(lStartX + lBayWd - lTopFrameMinorRd, lStartY + lTopFrameShortSide, lTopFrameMinorRd - lDOOffsetY, lInAng1, lInAng2 - lInAng1)
                If lDOReached Then
                    lCurrentGlass.DOSegments.AddRadiusSegment(lTopFrameMinorRd - lDOOffsetY, lStartX + lBayWd - lTopFrameMinorRd, lStartY + lTopFrameShortSide, lInAng1, lInAng2 - lInAng1)
                ElseIf lStileReached Then
                    lCurrentGlass.GlassSegments.AddRadiusSegment(lTopFrameMinorRd - lDOOffsetY, lStartX + lBayWd - lTopFrameMinorRd, lStartY + lTopFrameShortSide, lInAng1, lInAng2 - lInAng1)
                End If

                ' The short right side is drawn only while lDistCenter is positive.
                If lDistCenter > 0 Then
                    lDrawRegion.AddLine(lCstartX + lCurveWd, lCstartY + lDistCenter, lCstartX + lCurveWd, lCstartY)
                    If lDOReached Then
                        lCurrentGlass.DOSegments.AddLineSegment(lCstartX + lCurveWd, lCstartY + lDistCenter, lCstartX + lCurveWd, lCstartY)
                    ElseIf lStileReached Then
                        lCurrentGlass.GlassSegments.AddLineSegment(lCstartX + lCurveWd, lCstartY + lDistCenter, lCstartX + lCurveWd, lCstartY)
                    End If
                End If

                lDrawRegion.AddLine(lCstartX + lCurveWd, lCstartY, lCstartX, lCstartY)
                If lDOReached Then
                    lCurrentGlass.DOSegments.AddLineSegment(lCstartX + lCurveWd, lCstartY, lCstartX, lCstartY)
                ElseIf lStileReached Then
                    lCurrentGlass.GlassSegments.AddLineSegment(lCstartX + lCurveWd, lCstartY, lCstartX, lCstartY)
                End If
            End If

            ' The layer name follows the pass: pass 0 is the frame, the glass and daylight passes
            ' take their own names, and any other pass is an additional detail.
            If lCounter = 0 Then
                lDisplayLayerName = "Outside Frame"
            ElseIf lStileReached Then
                If lDOReached Then
                    lDisplayLayerName = "Daylight Opening"
                Else
                    lDisplayLayerName = "Glass"
                End If
            Else
                lDisplayLayerName = "Additional Detail"
            End If

            ' Each pass gets its own LayerContainer, appended directly to oALLayers.
            lLayerContainer = New LayerContainer(lDisplayLayerName)
            lLayerContainer.AddPrime(lDrawRegion)
            oALLayers.Add(lLayerContainer)

            ' For a hung bay the lower sash rectangle is redrawn from the segments just stored, as
            ' a second region in the same layer, filled only on the daylight pass.
            If lBayOper = "Double Hung" Then
                If lDOReached Then
                    lDrawRegion = New DrawRegion(PrimeFill.Filled)
                    For Each lCurveSeg In lDoBCurrentGlass.DOSegments
                        lDrawRegion.AddLine(lCurveSeg.StartX, lCurveSeg.StartY, lCurveSeg.EndX, lCurveSeg.EndY)
                    Next
                    lLayerContainer.AddPrime(lDrawRegion)
                ElseIf lStileReached Then
                    lDrawRegion = New DrawRegion(PrimeFill.None)
                    For Each lCurveSeg In lDoBCurrentGlass.GlassSegments
                        lDrawRegion.AddLine(lCurveSeg.StartX, lCurveSeg.StartY, lCurveSeg.EndX, lCurveSeg.EndY)
                    Next
                    lLayerContainer.AddPrime(lDrawRegion)
                End If

                ' When the next pass will be an additional detail, a white horizontal line is
                ' drawn across the current outline width at the top of the lower sash glass less
                ' the lower daylight head offset; lCstartY is overwritten to place it.
                If Not IsNothing(m_AL("Additional Detail " & (lCounter + 1) & " Type")) Then
                    lCstartY = lStartY + lGlassSillOffset(0) + lHungBayRatio - lDOHeadOffset(0)
                    lLayerContainer.AddPrime(New DrawLine(lCstartX, lCstartY, lCstartX + lCurveWd, lCstartY, 0, Color.White, 0))
                End If
            End If

            lCounter += 1

            ' New Glass objects join the list only when it was created or empty here, lower sash
            ' first, so later calls find them at the indexes read above.
            If lDOReached Then
                lDoNext = False
                If lDoSetGlass Then
                    If lBayOper = "Double Hung" Then
                        glass.Add(lDoBCurrentGlass)
                    End If
                    glass.Add(lCurrentGlass)
                End If
            End If
        Loop

        '**** Control Point Location
        Dim lControlPtX(2) As Single
        ' These three chevron points come from the final daylight-opening pass's lCstartX,
        ' lCstartY, lCurveWd, lCurveHt and lDistCenter.
        Dim lControlPtY(2) As Single

        If lBayFacing = "Left" Then
            lAng1SumStorage = lDistCenter - lCurveWd
            lAng2SumStorage = lCurveHt
        Else
            lAng1SumStorage = lCurveHt
            lAng2SumStorage = lDistCenter - lCurveWd
        End If

        ' An operation containing L is checked before R, so a name containing both gets the L
        ' shape. The L chevron has its apex on the left edge at half lDistCenter, and both ends on
        ' the right edge: one at the sill and one at the top of that edge.
        If InStr(lBayOper, "L") > 0 Then
            lControlPtX(0) = lCstartX + lCurveWd
            lControlPtY(0) = lCstartY
            lControlPtX(1) = lCstartX
            If lBayFacing = "Left" Then
                lControlPtY(2) = lCstartY + lCurveHt
                lControlPtY(1) = lCstartY + lDistCenter / 2
            Else
                lControlPtY(2) = lCstartY + lDistCenter
                lControlPtY(1) = lCstartY + lDistCenter / 2
            End If
            lControlPtX(2) = lCstartX + lCurveWd
        ElseIf InStr(lBayOper, "R") > 0 Then
            lControlPtX(0) = lCstartX
            lControlPtY(0) = lCstartY
            lControlPtX(1) = lCstartX + lCurveWd
            If lDistCenter / 2 < lCurveHt Then
                lControlPtY(1) = lCstartY + lDistCenter / 2
            Else
                lControlPtY(1) = lCstartY + lCurveHt / 2
            End If
            If lBayFacing = "Left" Then
                lControlPtY(2) = lCstartY + lDistCenter
            Else
                lControlPtY(2) = lCstartY + lCurveHt
            End If
            lControlPtX(2) = lCstartX
        End If

        ' Both arrays start at zero, so when neither branch ran this test fails and no Operation
        ' layer is added; a first point at X zero or less is skipped the same way.
        If lControlPtX(0) > 0 Then
            lOperLayerContainer = New LayerContainer("Operation")
            lOperLayerContainer.AddPrime(New DrawLine(lControlPtX(0), lControlPtY(0), lControlPtX(1), lControlPtY(1), 0, Color.White, 1))
            lOperLayerContainer.AddPrime(New DrawLine(lControlPtX(1), lControlPtY(1), lControlPtX(2), lControlPtY(2), 0, Color.White, 1))
            oALLayers.Add(lOperLayerContainer)
        End If

        Return lLayers

    End Function

#End Region

End Class
