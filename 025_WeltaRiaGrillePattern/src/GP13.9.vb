' Gathers grille bars on windows and panes that come earlier in the grille engine's order, so a
' pattern on the given glass can line up with them. The horizontal and vertical gatherers stop
' once they reach the target glass. They keep bars whose midpoint lies inside an earlier pane, add
' bars centred in gaps between panes or, for verticals, between adjacent window columns, skip
' positions already listed, and finish through GetCustomPreviousBars. The validator enforces
' minimum spacing and turns a vertical set into counts checked against the glass's questions,
' overwriting the shared JoineryI that the gatherers read.
Imports System.Math
Imports Cio = System.IO
Imports System.Drawing

Imports ZALDETIA.Foundation
Imports ZALDETIA.Foundation.Automation.ParadigmPlus.GrillePattern
Imports ZALDETIA.DataModel
Imports System.Drawing.Graphics
Imports System.Drawing.Drawing2D
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.CommonLibrary.GrilleBarList
Partial Public Class GP13
    Inherits clsGrillePattern


#Region "GetNextGrilleBars"


    ''' <summary>
    ''' Gets the previous horizontal grille bars based on the glass object
    ''' </summary>
    ''' <param name="oGlass">Glass to get the previous grille bars for</param>
    ''' <returns>the previous horizontal grille bars</returns>
    ''' <remarks>
    ''' 28688: fix occurred in the GP savepoint project
    ''' </remarks>
    Private Function GetPreviousHorizontalGrilleBars(ByVal oGlass As Glass) As GrilleBarList
        Dim dblLine() As Double
        Dim sngBarLine As Single
        Dim sngLineBottom As Single
        Dim sngLineTop As Single
        Dim sngBarHeight As Single
        Dim intTempFacingType As FacingTypes
        Dim intTempWindowType As WindowTypes

        Dim sngArcradius As Single
        Dim sngFinalTopY As Single

        Dim GOT1 As Glass
        Dim GOB1 As Glass
        Dim oGridlines As GrilleBarList = New GrilleBarList
        Dim sngGBWidth As Single
        Dim sngGBLength As Single
        Dim sngHorGBWidth As Single
        Dim sngHorGBLength As Single

#Region "Get GlassDOs for jamb gridlines"
        Dim gbTemp As GrilleBar
        Dim blnHorGLExists As Boolean
        Dim sngXLineMiddle As Single
        Dim sngYLineMiddle As Single
        Dim sngCurrentBarHeight As Single
        Dim oGB As GrilleBar
        Dim intglassIndex2 As Integer
        Dim intglassIndex1 As Integer
        Dim iHorBars As Integer
        Dim intBarCount As Integer
        Dim blnHasIntermediateBar As Boolean
        Dim oStep As [Step]
        Dim oWindow As AWindow
        Dim sngRadiusPointOffset As Single
        Dim sngCurrentGBLength As Single
        Dim g As Glass
        Dim gbOrig As GrilleBar
#End Region


        GetGlassShape(oGlass, intTempWindowType, intTempFacingType)

        Dim sngCircleRadius As Single
        Dim sngBarSpacing As Single
        Dim blnDrawCircle As Boolean
        Dim dblFarOverShot As Single
        Dim JI As GP13.JoineryInfo
        ' Highest horizontal bar Y seen while scanning sorted heights. It is never reset between
        ' steps or before the top-bar pass, so it keeps the largest value from any pass; zero
        ' means the spacing and top-bar logic below, which test for a value above zero, is
        ' skipped.
        Dim sngTopMostBarY As Single = 0
        Dim blnDrawTopBar As Boolean
        Dim sngLBarLoc As Single 'Last lite bar location
        Dim sngSprBarLoc As Single
        Dim sngTopOfBar As Single
        Dim sngBarEstimateHeight As Single
        ' Lowest horizontal bar Y seen; 999 is the starting value that any smaller height
        ' replaces.
        sngTopOfBar = 999

        ' Create new GrilleBar to test a flag
        blnDrawTopBar = True
        ' Ends up holding the highest daylight-opening top found among the panes of a step's
        ' window under MatchTopEdgeDLO; a DrawStartY still at 0 means no top bar is added later.
        Dim gbMatchTop As New GrilleBar()
        gbMatchTop.DrawStartY = 0

#Region "Get Glass DO's and first grillebar"
        ' Without a grille engine nothing is borrowed and no top bar can form, so the result is
        ' whatever GetCustomPreviousBars makes of an empty list.
        If Not (grilleEngine Is Nothing) Then

            sngBarLine = Grilleapp.BarThickness
            sngLineBottom = oGlass.DOStartY
            ' Sets the band that a borrowed bar height must fall strictly inside. Oval, ellipse,
            ' reversed rake, trapezoid, reversed Dutch gable and reversed gable cap it at the
            ' frame's short side above the window start; a center peak gable caps it below the
            ' full DO height by half the DO width and half a bar. Example: DOStartY 10, DOHeight
            ' 60, DOWidth 40, bar 1 give 10 + 60 - 20 - 0.5 = 49.5. Other shapes use the full DO
            ' height.
            Select Case oGlass.GlassShape
                Case WindowTypes.Oval, WindowTypes.Ellipse
                    sngLineTop = window.StartY + window.Dimensions("Frame Short Side").Value
                Case WindowTypes.ReversedRake, WindowTypes.Trapezoid, WindowTypes.ReversedDutchGablewSheds
                    sngLineTop = window.StartY + window.Dimensions("Frame Short Side").Value
                Case WindowTypes.CenterPeakGable
                    sngLineTop = sngLineBottom + oGlass.DOHeight - (oGlass.DOWidth / 2) - (sngBarLine / 2)
                Case WindowTypes.ReversedGable
                    sngLineTop = window.StartY + window.Dimensions("Frame Short Side").Value
                Case Else
                    sngLineTop = sngLineBottom + oGlass.DOHeight
            End Select

            ' Steps are visited in engine order, and bars of each step's window are taken only
            ' from panes listed before oGlass in that window.
            For Each oStep In grilleEngine.Steps
                oWindow = oStep.window
                If Not oWindow.Dimensions("Frame Radius Point Offset") Is Nothing Then
                    sngRadiusPointOffset = oWindow.Dimensions("Frame Radius Point Offset").Value
                Else
                    sngRadiusPointOffset = 0
                End If
                If Not oWindow.Grillepattern Is Nothing Then
                    For Each g In oWindow.glass
                        If g Is oGlass Then
                            Exit For
                        Else
                            ' Each bar of the window's pattern is tested against pane g, so a bar
                            ' is borrowed only when its midpoint falls inside a pane that precedes
                            ' oGlass.
                            For Each gbTemp In oWindow.Grillepattern.GrilleBars

                                'set sngCurrentBarHeight
                                sngCurrentBarHeight = 0
                                ' Sloped, vertical and radius bars leave the height at 0 and are
                                ' skipped below. Any other bar counts as level when its end Y is
                                ' within half a bar thickness of its start Y, and its start Y
                                ' becomes the height. Example: bar 1, start Y 30, end Y 30.4 gives
                                ' 30; end Y 31 gives none.
                                Select Case gbTemp.GrilleBarType
                                    Case GrilleBarTypes.Sloped, GrilleBarTypes.Vertical, GrilleBarTypes.Radius
                                    Case Else
                                        If (gbTemp.DrawStartY + sngBarLine / 2 > gbTemp.DrawEndY) And (gbTemp.DrawStartY - sngBarLine / 2 < gbTemp.DrawEndY) Then
                                            sngCurrentBarHeight = gbTemp.DrawStartY
                                        ElseIf (gbTemp.GrilleBarType = GrilleBarTypes.Sloped) AndAlso (window.WindowType = WindowTypes.Rake Or window.WindowType = WindowTypes.Pentagon _
                                                      Or window.WindowType = WindowTypes.ReversedGable) Then
                                            If gbTemp.DrawStartY > gbTemp.DrawEndY Then
                                                sngCurrentBarHeight = gbTemp.DrawStartY
                                            Else
                                                sngCurrentBarHeight = gbTemp.DrawEndY
                                            End If
                                        End If
                                End Select

                                ' A height of zero or less means no level bar was found, so bars
                                ' lying at or below Y = 0 are ignored as well.
                                If sngCurrentBarHeight > 0 Then

                                    sngXLineMiddle = gbTemp.DrawStartX + (gbTemp.DrawEndX - gbTemp.DrawStartX) / 2
                                    sngYLineMiddle = gbTemp.DrawStartY + (gbTemp.DrawEndY - gbTemp.DrawStartY) / 2

                                    ' The bar's midpoint must lie strictly inside pane g's
                                    ' daylight rectangle and its height strictly inside the band
                                    ' set above.
                                    If (sngXLineMiddle > g.DOStartX) And (sngXLineMiddle < g.DOStartX + g.DOWidth) And (sngYLineMiddle > g.DOStartY) And (sngYLineMiddle < g.DOStartY + g.DOHeight) Then
                                        If ((sngCurrentBarHeight > sngLineBottom) And (sngCurrentBarHeight < sngLineTop)) Then
                                            blnHorGLExists = False
                                            ' Heights are compared after rounding to two decimals,
                                            ' so 30.004 and 29.996 both read as 30.00 and only the
                                            ' first is kept; the same rounded check guards every
                                            ' addition to oGridlines in this method.
                                            For Each gbOrig In oGridlines
                                                With gbOrig
                                                    If Math.Round(.DrawStartY, 2) = Math.Round(sngCurrentBarHeight, 2) Then
                                                        blnHorGLExists = True
                                                        Exit For
                                                    End If
                                                End With
                                            Next
                                            If blnHorGLExists = False Then
                                                ' A level bar of another type is stood for by a new
                                                ' bar typed Horizontal at the same height; a bar
                                                ' already typed Horizontal is added itself.
                                                If gbTemp.GrilleBarType <> GrilleBarTypes.Horizontal Then
                                                    oGB = New GrilleBar
                                                    oGB.DrawStartY = sngCurrentBarHeight
                                                    oGB.DrawEndY = sngCurrentBarHeight
                                                    oGB.GrilleBarType = GrilleBarTypes.Horizontal
                                                    oGridlines.Add(oGB)
                                                Else
                                                    oGridlines.Add(gbTemp)
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            Next gbTemp
                        End If

                    Next g
                End If
                ' For every pair of panes in the window that are stacked with a vertical gap, a
                ' bar is placed at the gap's middle. Pairs that overlap or touch vertically are
                ' skipped; GOT1 takes the pane with the smaller Y and GOB1 the larger.
                If oWindow.glass.Count > 1 Then
                    For iHorBars = 0 To oWindow.glass.Count - 1
                        For intglassIndex1 = iHorBars + 1 To oWindow.glass.Count - 1
                            blnHasIntermediateBar = False
                            If oWindow.glass.Item(iHorBars).DOStartY + oWindow.glass.Item(iHorBars).DOHeight < oWindow.glass.Item(intglassIndex1).DOStartY Then
                                GOT1 = oWindow.glass.Item(iHorBars)
                                GOB1 = oWindow.glass.Item(intglassIndex1)
                            ElseIf oWindow.glass.Item(intglassIndex1).DOStartY + oWindow.glass.Item(intglassIndex1).DOHeight < oWindow.glass.Item(iHorBars).DOStartY Then
                                GOT1 = oWindow.glass.Item(intglassIndex1)
                                GOB1 = oWindow.glass.Item(iHorBars)
                            Else
                                blnHasIntermediateBar = True
                            End If
                            If blnHasIntermediateBar = False Then
                                ' The gap is rejected when any pane of this pattern's own glass
                                ' collection lies wholly inside it. GOT1 and GOB1 are read only
                                ' when the pair passed the stacking test.
                                For intglassIndex2 = 0 To glass.Count - 1
                                    If GOT1.DOStartY + GOT1.DOHeight < glass.Item(intglassIndex2).DOStartY And _
                                    glass.Item(intglassIndex2).DOStartY + glass.Item(intglassIndex2).DOHeight < GOB1.DOStartY Then
                                        blnHasIntermediateBar = True
                                    End If
                                Next
                            End If
                            If blnHasIntermediateBar = False Then
                                ' Example: GOT1 at DOStartY 10 with DOHeight 20 ends at 30; GOB1
                                ' starting at 34 gives 30 + 4 / 2 = 32.
                                sngCurrentBarHeight = GOT1.DOStartY + GOT1.DOHeight + (GOB1.DOStartY - (GOT1.DOStartY + GOT1.DOHeight)) / 2
                                'look for crosswise barheights
                                If (sngCurrentBarHeight > sngLineBottom) And (sngCurrentBarHeight < (sngLineTop)) Then
                                    blnHorGLExists = False
                                    For Each gbOrig In oGridlines
                                        With gbOrig
                                            If Math.Round(.DrawStartY, 2) = Math.Round(sngCurrentBarHeight, 2) Then
                                                blnHorGLExists = True
                                                Exit For
                                            End If
                                        End With
                                    Next
                                    If blnHorGLExists = False Then
                                        gbTemp = New GrilleBar
                                        gbTemp.DrawStartY = sngCurrentBarHeight
                                        gbTemp.DrawEndY = sngCurrentBarHeight
                                        oGridlines.Add(gbTemp)
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If
                'geting glass get dimension
#Region "GetGlass Dimensions"
                ' When the pattern must match the daylight opening's top edge, the bars gathered
                ' so far estimate how many evenly spaced gaps still fit up to the arc or peak. If
                ' at least one fits, gbMatchTop is raised to the highest daylight top among the
                ' window's panes.
                If JoineryI.MatchTopEdgeDLO = True Then
                    '<DOC>
                    'The base window glassline(tline)is retrieved from the glassfile to fix the first 
                    'grillebar location.In clsgrilleapp class the getglasslocation acts 
                    'as the base line.The orginal functionality of getglasslocation is unaffected
                    'when the structure  is passed.
                    '</DOC>

                    GetDOHeight(oGlass, window, sngFinalTopY, sngArcradius, JoineryI)
                    ' GetDOWidth supplies sngHorGBWidth for the center peak gable adjustment; the
                    ' following GetDOHeight fills sngFinalTopY and sngArcradius for the estimate.
                    GetDOWidth(oGlass, window, sngHorGBLength, sngHorGBWidth, JoineryI)
                    GetDOHeight(oGlass, window, sngFinalTopY, sngArcradius, JoineryI)
                    ' A center peak gable loses half the DO width from the arc radius and gains
                    ' the springline offset. A reversed gable uses the frame short side less
                    ' sngFinalTopY plus that offset. Other shapes keep the value GetDOHeight
                    ' returned.
                    Select Case oGlass.GlassShape
                        Case WindowTypes.CenterPeakGable
                            sngArcradius = sngArcradius - sngHorGBWidth / 2 + JoineryI.SpringlineBarOffset
                        Case WindowTypes.ReversedGable
                            sngArcradius = window.Dimensions("Frame Short Side").Value - sngFinalTopY + JoineryI.SpringlineBarOffset
                    End Select
                    ' Only heights below the window's top edge (StartY + Height) go into dblLine,
                    ' which is then sorted ascending; dblLine stays Nothing when none qualify, and
                    ' the estimate is skipped.
                    iHorBars = 0
                    For Each oGB In oGridlines
                        If oGB.DrawStartY < (window.StartY + window.Height) Then
                            ' enter y coordinate in array
                            ResetArray(dblLine, iHorBars)
                            dblLine(iHorBars) = oGB.DrawStartY
                            iHorBars += 1
                        End If
                    Next oGB
                    If IsNothing(dblLine) = False Then
                        System.Array.Sort(dblLine)
                        sngBarHeight = sngFinalTopY
                        sngBarEstimateHeight = sngBarHeight

                        ' Walks the sorted heights, recording the highest and leaving
                        ' sngCurrentGBLength as the distance between the last two heights, or from
                        ' sngFinalTopY when there is only one. Example: sngFinalTopY 10 and
                        ' heights 20, 30 give spacing 10 and a highest bar of 30.
                        For iHorBars = 0 To UBound(dblLine)
                            oGB = New GrilleBar(GrilleBarTypes.Horizontal)
                            oGB.DrawStartY = dblLine(iHorBars)
                            Select Case oGB.GrilleBarType
                                Case GrilleBarTypes.Horizontal

                                    If oGB.DrawStartY > sngTopMostBarY Then
                                        sngTopMostBarY = oGB.DrawStartY
                                    End If
                                    If oGB.DrawStartY < sngTopOfBar Then
                                        sngTopOfBar = oGB.DrawStartY
                                    End If
                                    sngCurrentGBLength = oGB.DrawStartY - sngBarEstimateHeight
                                    sngBarEstimateHeight = oGB.DrawStartY

                            End Select
                        Next

                        If sngTopMostBarY > 0 Then
                            ' The distance from the highest bar's top edge to the arc top, divided
                            ' by the spacing and rounded up, gives the count of further gaps.
                            ' Example: sngFinalTopY 10, arc radius 40, highest bar 30, bar
                            ' thickness 1 give 50 - 30.5 = 19.5; with spacing 10 that is 1.95,
                            ' rounded up to 2.
                            sngCircleRadius = sngFinalTopY + sngArcradius - (sngTopMostBarY + (Grilleapp.BarThickness / 2))
                            dblFarOverShot = GeneralMath.Round((sngCircleRadius / sngCurrentGBLength), 0, GeneralMath.RoundDirection.Up)
                            Select Case oGlass.GlassShape
                                ' A reversed rake takes its end point from GetSprBarYLoc at index
                                ' gaps + listed bars - 1, shifted by the window start, and drops
                                ' one gap from the count.
                                Case WindowTypes.ReversedRake
                                    sngLBarLoc = GetSprBarYLoc(oGlass, window, JoineryI, _
                                                (dblFarOverShot + oGridlines.Count - 1))
                                    sngLBarLoc = sngLBarLoc + window.StartY
                                    sngCircleRadius = sngLBarLoc - sngTopMostBarY
                                    dblFarOverShot = dblFarOverShot - 1
                            End Select
                            ' Fewer than one gap, which includes a zero or negative distance,
                            ' means no top bar is sought.
                            If dblFarOverShot < 1 Then
                                blnDrawTopBar = False
                            End If
                            If blnDrawTopBar = True Then
                                ' This loop uses its own variable, so g keeps the value the step
                                ' loop's exit check after this region reads.
                                For Each gTop As Glass In oWindow.glass
                                    ' For each pane of the step's window, JI takes JoineryI with
                                    ' that window's light-speed head and side offsets. The start
                                    ' and height from GetDOHeight sum to the pane's top. Tops
                                    ' below the arc top (sngFinalTopY + sngArcradius) raise
                                    ' gbMatchTop to the largest such value.
                                    JI = JoineryI
                                    With JI
                                        .LightSpeedHeightOffset = oWindow.Grilleapp.LightSpeedOffsetHead
                                        .LightSpeedWidthOffset = oWindow.Grilleapp.LightSpeedOffsetSide
                                        GetDOHeight(gTop, oWindow, sngGBLength, sngGBWidth, JI)
                                    End With
                                    If sngGBLength + sngGBWidth < sngFinalTopY + sngArcradius Then
                                        If (sngGBLength + sngGBWidth > gbMatchTop.DrawStartY) Then
                                            gbMatchTop.DrawStartY = (sngGBLength + sngGBWidth)
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If


#End Region
                ' Once the pane loop has stopped on oGlass, no later step is read, so only windows
                ' ahead of the target in engine order contribute.
                If g Is oGlass Then
                    Exit For
                End If
            Next

        End If
#End Region

#Region "Add TopBar"
        ' Check if we need to draw a Top bar
        If JoineryI.MatchTopEdgeDLO = True Then
            If IsNothing(gbMatchTop) = False Then
                ' The matched top bar goes at gbMatchTop's height plus JoineryI.MatchDLOOffset.
                ' blnDrawCircle turns on only when that height is new, and it is what lets the
                ' evenly spaced bars below be added.
                If gbMatchTop.DrawStartY > 0 Then
                    gbTemp = New GrilleBar
                    gbTemp.DrawStartY = (gbMatchTop.DrawStartY + JoineryI.MatchDLOOffset)
                    gbTemp.DrawEndY = (gbMatchTop.DrawStartY + JoineryI.MatchDLOOffset)
                    blnHorGLExists = False
                    For Each gbOrig In oGridlines
                        With gbOrig
                            If Math.Round(.DrawStartY, 2) = Math.Round(gbTemp.DrawStartY, 2) Then
                                blnHorGLExists = True
                                Exit For
                            End If
                        End With
                    Next

                    If blnHorGLExists = False Then
                        blnDrawCircle = True
                        oGridlines.Add(gbTemp)
                    End If
                End If
            End If
            ' The heights, now possibly including the top bar, are collected and sorted again.
            ' Spacing and highest bar are found the same way as in the step loop, but the distance
            ' to the arc top has no half-bar allowance.
            iHorBars = 0
            For Each oGB In oGridlines
                If oGB.DrawStartY < (window.StartY + window.Height) Then
                    ' enter y coordinate in array
                    ResetArray(dblLine, iHorBars)
                    dblLine(iHorBars) = oGB.DrawStartY
                    iHorBars += 1
                End If
            Next oGB
            If IsNothing(dblLine) = False Then
                System.Array.Sort(dblLine)

                GetDOWidth(oGlass, window, sngHorGBLength, sngHorGBWidth, JoineryI)
                GetDOHeight(oGlass, window, sngFinalTopY, sngArcradius, JoineryI)
                Select Case oGlass.GlassShape
                    Case WindowTypes.CenterPeakGable
                        sngArcradius = sngArcradius - sngHorGBWidth / 2 + JoineryI.SpringlineBarOffset
                    Case WindowTypes.ReversedGable
                        sngArcradius = window.Dimensions("Frame Short Side").Value - sngFinalTopY + JoineryI.SpringlineBarOffset
                End Select
                sngBarHeight = sngFinalTopY
                sngBarEstimateHeight = sngBarHeight
                For iHorBars = 0 To UBound(dblLine)
                    oGB = New GrilleBar(GrilleBarTypes.Horizontal)
                    oGB.DrawStartY = dblLine(iHorBars)
                    Select Case oGB.GrilleBarType
                        Case GrilleBarTypes.Horizontal
                            If oGB.DrawStartY > sngTopMostBarY Then
                                sngTopMostBarY = oGB.DrawStartY
                            End If
                            If oGB.DrawStartY < sngTopOfBar Then
                                sngTopOfBar = oGB.DrawStartY
                            End If
                            sngCurrentGBLength = oGB.DrawStartY - sngBarEstimateHeight
                            sngBarEstimateHeight = oGB.DrawStartY

                    End Select
                Next
                ' A spacing of zero or less, or no positive highest bar, leaves the list without
                ' extra bars.
                If (sngCurrentGBLength > 0) And (sngTopMostBarY > 0) Then
                    ' Example: sngFinalTopY 10, arc radius 40, highest bar 30 and spacing 10 give
                    ' 20 / 10 = 2 gaps of 10 for equal center lines.
                    sngCircleRadius = sngFinalTopY + sngArcradius - sngTopMostBarY
                    dblFarOverShot = GeneralMath.Round((sngCircleRadius / sngCurrentGBLength), 0, GeneralMath.RoundDirection.Up)
                    Select Case oGlass.GlassShape
                        Case WindowTypes.ReversedRake
                            sngSprBarLoc = GetSprBarYLoc(oGlass, window, JoineryI, _
                                        (dblFarOverShot + oGridlines.Count - 1))
                            sngSprBarLoc = sngSprBarLoc + window.StartY
                            sngCircleRadius = sngSprBarLoc - sngTopMostBarY
                            dblFarOverShot = dblFarOverShot - 1
                    End Select
                    sngBarSpacing = sngCircleRadius / dblFarOverShot
                    ' Equal daylights makes the glass openings, not the bar centres, equal. Half a
                    ' bar comes off the distance, or a full bar for center peak gable, reversed
                    ' gable and reversed rake, and the bars between gaps are removed before
                    ' dividing. Example: distance 20, bar 1, 2 gaps on a rectangle: 19.5 less 1 is
                    ' 18.5, giving openings of 9.25 and a bar step of 10.25.
                    Select Case JoineryI.DivisionType
                        Case DivisionType.Equal_Daylights

                            sngCircleRadius -= Grilleapp.BarThickness / 2

                            Select Case oGlass.GlassShape
                                Case WindowTypes.CenterPeakGable, WindowTypes.ReversedGable, WindowTypes.ReversedRake
                                    sngCircleRadius -= Grilleapp.BarThickness / 2
                            End Select

                            sngBarSpacing = (sngCircleRadius - ((dblFarOverShot - 1) * Grilleapp.BarThickness)) / dblFarOverShot
                        ' Equal center lines keep the spacing set before this Select, the distance
                        ' divided by the gap count.
                        Case GP13.DivisionType.Equal_CenterLines

                    End Select

                    ' One bar fewer than the gap count is added, except for reversed rake and
                    ' trapezoid windows, which add one per gap; this case tests the window's type
                    ' while the earlier cases test the glass shape.
                    intBarCount = CInt(dblFarOverShot - 1)
                    Select Case window.WindowType
                        Case WindowTypes.ReversedRake, WindowTypes.Trapezoid
                            intBarCount = dblFarOverShot
                    End Select
                    ' Each new bar is placed one step beyond the list's last entry at a larger Y;
                    ' that entry starts as the matched top bar just appended, and each new bar
                    ' becomes the last entry, so the bars climb in turn. A height that already
                    ' exists is not appended, so the next pass measures from the same last entry.
                    If blnDrawCircle = True Then
                        For iHorBars = 1 To intBarCount
                            gbTemp = New GrilleBar
                            Select Case JoineryI.DivisionType
                                Case DivisionType.Equal_CenterLines
                                    gbTemp.DrawStartY = oGridlines.Item(oGridlines.Count - 1).DrawStartY + sngBarSpacing
                                Case DivisionType.Equal_Daylights
                                    gbTemp.DrawStartY = oGridlines.Item(oGridlines.Count - 1).DrawStartY + sngBarSpacing + Grilleapp.BarThickness
                            End Select
                            gbTemp.DrawEndY = gbTemp.DrawStartY


                            blnHorGLExists = False
                            For Each gbOrig In oGridlines
                                With gbOrig
                                    If Math.Round(.DrawStartY, 2) = Math.Round(gbTemp.DrawStartY, 2) Then
                                        blnHorGLExists = True
                                        Exit For
                                    End If
                                End With
                            Next

                            If blnHorGLExists = False Then
                                oGridlines.Add(gbTemp)
                            End If

                        Next iHorBars
                    End If
                End If
            End If
        End If
#End Region
        ' Both the borrowed and the spaced bars go through GetCustomPreviousBars, whose result
        ' replaces the list returned.
        oGridlines = GetCustomPreviousBars(oGlass, oGridlines, JoineryI) 'adds any necessary bars that go beyond a LDL
        Return oGridlines
    End Function
    ''' <summary>
    '''   retrieves the the previous vertical grillebars of the given glass
    ''' </summary>
    ''' <param name="oGlass">The reference to the Glass</param>
    ''' <returns>The grillebarduplicatelistt</returns>
    ''' <remarks></remarks>
    Private Function GetPreviousVerticalGrilleBars(ByVal oGlass As Glass) As GrilleBarList
        Dim oGridlines As GrilleBarList = New GrilleBarList
        Dim blnISBar As Boolean
        Dim iyCount2 As Integer
        Dim GBFound As GrilleBar
        Dim iyCount As Integer
        Dim intGlassIndex As Integer
        Dim GOL As Glass
        Dim GOR As Glass
        Dim gtemp As Glass
        Dim oWindow As Window
        Dim oGB As GrilleBar

#Region "Get Lite bar at center line from previous grillebars"
        'loop thru "top" windows
        If Not (grilleEngine Is Nothing) Then

#Region "Third Try: look at existing grillebars"
            Dim blnSideGLExists As Boolean
            Dim sngXCoord As Single
            Dim oChildWindow As AWindow
            Dim dblStartX As Single
            Dim dblEndX As Single
            Dim blnPointWithinGlass As Boolean
            Dim sngLineMiddle As Single

            ' Windows are visited in the engine's Windows order. For each window with a pattern,
            ' bars are borrowed from panes listed before oGlass.
            For Each oWindow In grilleEngine.Windows 'look for Windows with grillepatterns
                If Not oWindow.Grillepattern Is Nothing Then
                    For Each gtemp In oWindow.glass
                        If gtemp Is oGlass Then
                            Exit For
                        Else
                            dblEndX = oWindow.StartX
                            dblStartX = dblEndX + oWindow.Width
                            For Each oGB In oWindow.Grillepattern.GrilleBars
                                blnPointWithinGlass = True
                                ' A bar counts for pane gtemp only when its midpoint lies strictly
                                ' inside the pane's daylight rectangle, X first and then Y;
                                ' sngLineMiddle is reused for both coordinates.
                                sngLineMiddle = oGB.DrawStartX + (oGB.DrawEndX - oGB.DrawStartX) / 2

                                If (sngLineMiddle > gtemp.DOStartX) And (sngLineMiddle < gtemp.DOStartX + gtemp.DOWidth) Then
                                    sngLineMiddle = oGB.DrawStartY + (oGB.DrawEndY - oGB.DrawStartY) / 2
                                    If Not ((sngLineMiddle > gtemp.DOStartY) And (sngLineMiddle < gtemp.DOStartY + gtemp.DOHeight)) Then
                                        blnPointWithinGlass = False
                                    End If
                                Else
                                    blnPointWithinGlass = False
                                End If

                                If blnPointWithinGlass = True Then
                                    'see if it lies on the edge of the glass pattern geometry or whether it's a vertical grillebar

                                    If ((Math.Round(oGB.DrawStartX, 2) = Math.Round(oGB.DrawEndX, 2)) Or (oGB.GrilleBarType = GrilleBarTypes.Sloped)) _
                                    AndAlso ((oGlass.DOStartX < oGB.DrawStartX) And (oGlass.DOStartX + oGlass.DOWidth > oGB.DrawStartX)) Then
                                        ' Reached for bars that are vertical (equal start and end
                                        ' X to two decimals) or sloped and whose start X lies
                                        ' strictly inside oGlass's horizontal daylight span.
                                        ' Radius and radius-center bars move on to the next bar. A
                                        ' sloped bar is stood for by the X of its end with the
                                        ' smaller Y.
                                        Select Case oGB.GrilleBarType
                                            Case GrilleBarTypes.RadiusCenter, GrilleBarTypes.Radius
                                                Continue For
                                            Case Else
                                                sngXCoord = oGB.DrawStartX
                                                If oGB.GrilleBarType = GrilleBarTypes.Sloped Then
                                                    If oGB.DrawEndY > oGB.DrawStartY Then
                                                        sngXCoord = oGB.DrawStartX
                                                    Else
                                                        sngXCoord = oGB.DrawEndX
                                                    End If
                                                End If
                                        End Select
                                        'make sure it's not on a PBI
                                        blnSideGLExists = CheckforDuplicate(oGridlines, sngXCoord, "x")

                                        ' Only an X that CheckforDuplicate does not report is
                                        ' used. A sloped bar is then replaced by a line bar built
                                        ' by GetLineGrilleBar through that X on oGlass. Other
                                        ' types outside the radius and vertical cases are added as
                                        ' they are, and vertical, radius and radius-center bars
                                        ' add nothing.
                                        If blnSideGLExists = False Then
                                            Select Case oGB.GrilleBarType
                                                Case GrilleBarTypes.RadiusCenter, GrilleBarTypes.Vertical, GrilleBarTypes.Radius
                                                Case GrilleBarTypes.Sloped
                                                    GBFound = GetLineGrilleBar(sngXCoord, (oGlass.StartY + oGlass.Height) / 2, 1.5707964F, Grilleapp.BarThickness, oGlass, Nothing, Nothing, JoineryI)
                                                    oGridlines.Add(GBFound)
                                                Case Else
                                                    oGridlines.Add(oGB)
                                            End Select
                                        End If
                                    End If
                                End If
                            Next oGB
                        End If
                    Next
                End If

                ' Start checking for empty glass spaces to place Lite bars
                ' First To check whether Empty glass spaces exist in between the lite bars

                If gtemp Is oGlass Then
                    ' Once the pane loop has stopped on oGlass, the window scan ends before any
                    ' gap bars for that window are added.
                    Exit For
                End If

                'See if there are empty glass spaces
                'between the lite bars
                If oWindow.glass.Count > 1 Then
                    ' For each pair of panes in the window that sit side by side with a horizontal
                    ' gap, a Point bar goes at the gap's middle X. Overlapping or touching pairs
                    ' are skipped; GOL takes the pane with the smaller X and GOR the larger.
                    For iyCount = 0 To oWindow.glass.Count - 1
                        For iyCount2 = iyCount + 1 To oWindow.glass.Count - 1
                            blnISBar = False
                            If oWindow.glass.Item(iyCount).DOStartX + oWindow.glass.Item(iyCount).DOWidth < oWindow.glass.Item(iyCount2).DOStartX Then
                                GOL = oWindow.glass.Item(iyCount)
                                GOR = oWindow.glass.Item(iyCount2)
                            ElseIf oWindow.glass.Item(iyCount2).DOStartX + oWindow.glass.Item(iyCount2).DOWidth < oWindow.glass.Item(iyCount).DOStartX Then
                                GOL = oWindow.glass.Item(iyCount2)
                                GOR = oWindow.glass.Item(iyCount)
                            Else
                                blnISBar = True
                            End If
                            If blnISBar = False Then

                                'Now to check whether that glassspace exists acrosss the height of the glass 
                                'against which the LiteBar is being positioned 
                                For intGlassIndex = 0 To glass.Count - 1
                                    ' The gap is rejected when any pane of this pattern's own
                                    ' glass collection lies wholly inside it horizontally.
                                    If GOL.DOStartX + GOL.DOWidth < glass.Item(intGlassIndex).DOStartX And _
                                    glass.Item(intGlassIndex).DOStartX + glass.Item(intGlassIndex).DOWidth < GOR.DOStartX Then
                                        blnISBar = True
                                    End If
                                Next
                            End If
                            If blnISBar = False Then
                                ' Example: GOL at DOStartX 0 with DOWidth 30 ends at 30; GOR
                                ' starting at 36 gives 30 + 6 / 2 = 33. It is kept only if
                                ' strictly inside oGlass's horizontal span and not already listed.
                                sngXCoord = GOL.DOStartX + GOL.DOWidth + (GOR.DOStartX - (GOL.DOStartX + GOL.DOWidth)) / 2

                                If ((sngXCoord > oGlass.DOStartX) And (sngXCoord < (oGlass.DOStartX + oGlass.DOWidth))) Then
                                    blnSideGLExists = False
                                    blnSideGLExists = CheckforDuplicate(oGridlines, sngXCoord, "x")

                                    If blnSideGLExists = False Then
                                        oGB = New GrilleBar
                                        oGB.DrawStartX = sngXCoord
                                        oGB.DrawEndX = sngXCoord
                                        oGB.GrilleBarType = GrilleBarTypes.Point
                                        oGridlines.Add(oGB)
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If
            Next 'oWindow

            ' Pairs each window with the one after it in the Windows collection, since iyCount
            ' runs one ahead of the loop position starting at 1; the last window has no follower
            ' and is skipped.
            iyCount = 1
            For Each oWindow In grilleEngine.Windows 'look for Windows with grillepatterns
                If iyCount <= grilleEngine.Windows.Count - 1 Then
                    oChildWindow = grilleEngine.Windows(iyCount)

                    'Look for a sidepoint in between the windows which do not have the glass geometry
                    If (oWindow.GridPositions(0).Column + 1) = oChildWindow.GridPositions(0).Column Then
                        ' When the follower's first grid position is in the next column, a Point
                        ' bar goes midway across the space between the two frames. Example: a
                        ' window at StartX 0 with Width 50 and a follower at StartX 54 give 50 + 4
                        ' / 2 = 52.
                        sngXCoord = oWindow.StartX + oWindow.Width + ((oChildWindow.StartX - (oWindow.StartX) - oWindow.Width) / 2)
                        If oGlass.DOStartX < sngXCoord And oGlass.DOStartX + oGlass.DOWidth > sngXCoord Then
                            blnSideGLExists = False
                            blnSideGLExists = CheckforDuplicate(oGridlines, sngXCoord, "x")
                            If blnSideGLExists = False Then
                                oGB = New GrilleBar
                                oGB.DrawStartX = sngXCoord
                                oGB.DrawEndX = sngXCoord
                                oGB.GrilleBarType = GrilleBarTypes.Point
                                oGridlines.Add(oGB)
                            End If
                        End If
                    End If

                End If
                iyCount += 1
            Next


#End Region

        End If 'not grilleengine is nothing
#End Region
        ' Borrowed, gap and between-window bars go through GetCustomPreviousBars with JoineryI as
        ' it currently stands.
        oGridlines = GetCustomPreviousBars(oGlass, oGridlines, JoineryI) 'adds any necessary bars that go beyond a LDL
        Return oGridlines
    End Function
    ''' <summary>
    '''   retrieves  PreviousPoints
    ''' </summary>
    ''' <param name="oGlass">The reference to the Glass</param>
    ''' <returns>The grillebarduplicatelistt</returns>
    ''' <remarks></remarks>
    Private Function GetPreviousPoints(ByVal oGlass As Glass) As GrilleBarList
        Dim oGridlines As GrilleBarList = New GrilleBarList
        Dim oGB As GrilleBar
        Dim sngCPCoordinate As Point
        For Each sngCPCoordinate In Me.SelectedConnectionPoints
            ' The list holds the window's connection points; a missing entry is skipped.
            If Not sngCPCoordinate Is Nothing Then
                ' A connection point whose X lies strictly inside oGlass's horizontal daylight
                ' span becomes a Point bar at that X. No duplicate check is made here, so two
                ' points with the same X give two bars; an empty selection gives an empty list.
                If (sngCPCoordinate.X > oGlass.DOStartX) And (sngCPCoordinate.X < oGlass.DOStartX + oGlass.DOWidth) Then
                    oGB = New GrilleBar
                    oGB.DrawStartX = sngCPCoordinate.X
                    oGB.DrawEndX = sngCPCoordinate.X
                    oGB.GrilleBarType = GrilleBarTypes.Point
                    oGridlines.Add(oGB)
                End If
            End If
        Next
        Return oGridlines
    End Function

    ''' <summary>
    ''' Validates the collection of previous grillebars
    ''' </summary>
    ''' <param name="oGlass"></param>
    ''' <param name="oGBs">the previous grillebars</param>
    ''' <param name="numWideHigh">common wide</param>
    ''' <returns>True if the grillebars are valid</returns>
    ''' <remarks></remarks>
    Private Function ValidatePreviousGrilleBars(ByVal oGlass As Glass, ByVal oGBs As GrilleBarList, ByRef NumWideHigh As Integer, Optional ByRef NumRad As Integer = 0) As Boolean
        Dim sngMinDist As Single
        Dim sngBarThickness As Single
        Dim blnValid As Boolean
        Dim iWide As Integer
        Dim intRad As Integer
        Dim sngDOStartY As Single
        Dim sngDOHeight As Single

        '** Get the array of lineys and array of gbs in window
        If oGBs.Count > 0 Then
            ' With no bars at all, False is returned and NumWideHigh and NumRad are left
            ' unchanged, because blnValid is set True only in this branch.
            sngMinDist = Grilleapp.MinDistance
            sngBarThickness = Grilleapp.BarThickness
            blnValid = True

            ' Overwrites the shared JoineryI with the joinery chosen for oGlass; the gatherers and
            ' GetCustomPreviousBars read this member afterwards.
            JoineryI = GetJoineryTypeForPattern(oGlass)
            Dim sngGBines As Single
            Dim sngOldY As Single

            ' The first bar's type picks the branch: Horizontal checks the set by Y, anything else
            ' by X. Every ordered pair is compared, so any two bars closer than MinDistance make
            ' the set invalid. Example: MinDistance 2 with bars at 10 and 11.5 fails.
            If oGBs(0).GrilleBarType = GrilleBarTypes.Horizontal Then
                GetDOHeight(oGlass, window, sngDOStartY, sngDOHeight, JoineryI)
                For Each oGB1 As GrilleBar In oGBs
                    Dim sngTestY As Single = oGB1.DrawStartY
                    For Each oGB2 As GrilleBar In oGBs
                        If oGB2 Is oGB1 = False Then
                            If Math.Abs(sngTestY - oGB2.DrawStartY) < sngMinDist Then
                                blnValid = False
                                Exit For
                            End If
                        End If
                    Next
                    If blnValid = False Then Exit For
                Next oGB1
                ' NumWideHigh becomes the bar count even when the spacing check failed; no
                ' question answers are consulted for horizontal sets.
                NumWideHigh = oGBs.Count
            Else
                ' GetDOWidth gives the daylight start X in sngOldY and the width in sngGBines, so
                ' sngOldY + sngGBines / 2 is the centre line used below.
                GetDOWidth(oGlass, window, sngOldY, sngGBines, JoineryI)
                For Each oGB1 As GrilleBar In oGBs
                    Dim sngTestX As Single = oGB1.DrawStartX
                    For Each oGB2 As GrilleBar In oGBs
                        If oGB2 Is oGB1 = False Then
                            If Math.Abs(sngTestX - oGB2.DrawStartX) < sngMinDist Then
                                blnValid = False
                                Exit For
                            End If
                        End If
                    Next
                    If blnValid = False Then Exit For
                Next oGB1
                If blnValid Then
                    Dim intTotalBars As Integer
                    Dim blnIsBarAtCenter As Boolean
                    Dim oAnswer As Answer

                    '** Determine the number of bars in column
                    intTotalBars = oGBs.Count
                    ' For fan, shed, gable, rake and garrison shapes, each bar between the left
                    ' daylight edge and a margin short of the centre counts twice toward Number
                    ' Wide and once toward radius bars. A bar straddling the centre within half a
                    ' bar thickness is flagged. Bars right of the centre add nothing.
                    Select Case window.WindowType
                        Case WindowTypes.FanA, WindowTypes.CenterPeakGable, WindowTypes.ReversedRake, _
                               WindowTypes.FanShedA, WindowTypes.ShedA, WindowTypes.Garrison, _
                               WindowTypes.ShedB, WindowTypes.FanShedB, WindowTypes.ReversedDutchGablewSheds
                            iWide = 0
                            intRad = 0
                            For Each oGB As GrilleBar In oGBs
                                Select Case window.WindowType
                                    Case WindowTypes.FanA, WindowTypes.FanShedA, WindowTypes.Garrison, WindowTypes.FanShedB
                                        ' Fan-type shapes use the glass's DO start Y above the
                                        ' window start as the margin. Example: start X 0, width
                                        ' 100, offset 5: bars at X 10 and 40 count, being below
                                        ' 45, and a bar at 50 with thickness 1 is the centre bar.
                                        If oGB.DrawStartX > sngOldY And oGB.DrawStartX < (sngOldY + sngGBines / 2) - (oGlass.DOStartY - window.StartY) Then
                                            iWide += 2
                                            intRad += 1
                                        ElseIf (oGB.DrawStartX - sngBarThickness / 2) < (sngOldY + sngGBines / 2) And (oGB.DrawStartX + sngBarThickness / 2) > (sngOldY + sngGBines / 2) Then
                                            'The lite bar is at the center
                                            blnIsBarAtCenter = True
                                        End If
                                    Case Else
                                        ' Other shapes in this group use one bar thickness as the
                                        ' margin.
                                        If oGB.DrawStartX > sngOldY And oGB.DrawStartX < (sngOldY + sngGBines / 2) - sngBarThickness Then
                                            iWide += 2
                                            intRad += 1
                                        ElseIf (oGB.DrawStartX - sngBarThickness / 2) < (sngOldY + sngGBines / 2) And (oGB.DrawStartX + sngBarThickness / 2) > (sngOldY + sngGBines / 2) Then
                                            'The lite bar is at the center
                                            blnIsBarAtCenter = True
                                        End If
                                End Select
                            Next
                            ' Number Wide is twice the counted bars plus 2 with a centre bar, or
                            ' plus 1 without. Continuing the example, 2 counted bars and a centre
                            ' bar give 6, with 2 radius bars.
                            If blnIsBarAtCenter Then
                                iWide += 2
                            Else
                                iWide += 1
                            End If
                            Select Case window.WindowType
                                Case WindowTypes.ReversedRake, WindowTypes.ReversedDutchGablewSheds
                                    ' A reversed rake or reversed Dutch gable whose glass answers
                                    ' Yes to Lower Rectangle Pattern reports -1 radius bars. That
                                    ' skips the radius answer check below and is passed back
                                    ' through NumRad.
                                    If oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue = "Yes" Then
                                        intRad = -1
                                    End If
                            End Select
                        Case Else
                            ' Any other window type takes the bar count as radius bars and one
                            ' more as Number Wide. Example: 3 bars give NumRad 3 and Number Wide
                            ' 4.
                            intRad = intTotalBars
                            iWide = intTotalBars + 1
                    End Select

                    ' Answers are looked up by the count as text, and a hidden answer makes the
                    ' set invalid, yet NumRad and NumWideHigh are still written. With Number Wide
                    ' below 2 and no radius bars, the set is invalid and neither output changes.
                    If iWide >= 2 Or intRad > 0 Then
                        '**  Make sure that question answer in range
                        If intRad > 0 Then
                            oAnswer = oGlass.Questions("Number of Radius Bars").Answers(CStr(intRad))
                            If oAnswer.Visible = False Then blnValid = False
                        End If
                        If oGlass.Questions("Number Wide").Visible Then
                            oAnswer = oGlass.Questions("Number Wide").Answers(CStr(iWide))
                            If oAnswer.Visible = False Then blnValid = False
                        End If
                        NumRad = intRad
                        NumWideHigh = iWide
                    Else
                        blnValid = False
                    End If
                End If
            End If

        End If

        ' False when the list is empty, any spacing is below MinDistance, or an answer check
        ' fails.
        Return blnValid
    End Function


#End Region
End Class
