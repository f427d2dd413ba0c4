' Gathers grille bar positions already laid out in earlier glasses and windows of the grille
' engine, so the glass being patterned can line its own bars up with them. The horizontal gatherer
' walks the engine's steps and the vertical gatherer walks its windows, each in list order, and
' each stops at the exact instance of the target glass. Each turns its sources into lightweight
' GrilleBar markers: bars of earlier patterns whose midpoint lies in a preceding glass, midpoints
' of gaps between separated glasses, and, for vertical bars, midpoints of gaps between windows in
' neighbouring grid columns. Candidates are dropped when a marker at the same rounded position is
' already in the list, and the horizontal gatherer can also add a bar matching a neighbouring top
' daylight edge plus further bars stepped upward from it. Both lists pass through
' GetCustomPreviousBars before return, while GetPreviousPoints turns selected connection points
' into vertical markers directly.
Imports System.Math
Imports WeltaRia.Interface
Imports WeltaRia.ClassLibrary
Imports ZALDETIA.CommonLibrary
Partial Public Class GP12
    Inherits clsGrillePattern

#Region "Previous Bars"
    ''' <summary>
    ''' Returns horizontal markers gathered from glasses met before oGlass, in the order found, with
    ''' any top-edge match bars appended, then reshaped by GetCustomPreviousBars. Positions are
    ''' compared by DrawStartY rounded to two decimals, so sources within about 0.005 of each other
    ''' give one marker.
    ''' </summary>
    Private Function GetPreviousHorizontalGrilleBars(ByVal oGlass As Glass) As GrilleBarList
        Dim GrilleBars As New GrilleBarList
        ' Starts at 999 so the first sorted bar Y below it replaces it in the minimum search.
        Dim FirstRadiusbarY As Single = 999
        ' Starts at 0 and stays 0 when no bar is gathered, which later blocks the match-bar
        ' arithmetic.
        Dim HighestRadiusBarY As Single
        Dim LowestRadiusBarY As Single = 999
        ' Set False when fewer than one bar fits above the highest gathered bar, and never set
        ' back, so one failing step stops the match scan for all later steps.
        Dim CanDrawMatchPart As Boolean = True
        ' True only when the match bar was appended; the stepped bars are built only then, because
        ' they start from the last list element, which is that match bar.
        Dim IsMatchBarAdded As Boolean
        Dim ShapeType As WindowTypes
        Dim oWGlass As Glass
        Dim ArrayHlb() As Double
        Dim SpaceHt As Single
        Dim GlassTop As Single
        Dim GlassHeight As Single
        ' Scratch bar whose DrawStartY records the highest top daylight edge of neighbouring glass
        ' still below oGlass's top; 0 means none was found and no match bar is made.
        Dim Gbar As New GrilleBar
        Gbar.DrawStartY = 0
        ' A glass shape of 0 means the glass has no shape of its own, so the window type decides
        ' how Top is measured.
        If oGlass.GlassShape = 0 Then
            ShapeType = window.WindowType
        Else
            ShapeType = oGlass.GlassShape
        End If
        Dim Thickness As Single
        Dim Top As Single
        Dim prevBar As GrilleBar
        Dim dBottom As Single
        Dim dHeight As Single
        Dim DoTop As Single
        ' Without a grille engine nothing is gathered and Gbar stays at 0, so
        ' GetCustomPreviousBars receives an empty list.
        If Not grilleEngine Is Nothing Then
            Thickness = Grilleapp.BarThickness

            ' Set Dotop (top of gl)
            DoTop = oGlass.DOStartY
            'Gather Bars in other Glasses
            Select Case ShapeType
                ' Top is the upper limit of the band from DoTop to Top that gathered Y positions
                ' must fall strictly inside; for round and equal-leg shapes it comes from the
                ' window start plus the frame short side, not from the glass extent.
                Case WindowTypes.Ellipse, WindowTypes.Circle
                    Top = window.StartY + window.Dimensions("Frame Short Side").Value
                Case WindowTypes.SemiCircle, WindowTypes.TDL, WindowTypes.SemiCircleCirc
                    Top = oGlass.DOStartY + oGlass.DOHeight
                Case WindowTypes.SemiCirclePent  ' SemiCircle Pentagon
                    ' The band stops half the glass width plus half a bar thickness below the top
                    ' of the glass extent; e.g. DOStartY 0, DOHeight 50, DOWidth 40 and thickness
                    ' 1 give Top = 50 - 20 - 0.5 = 29.5.
                    Top = DoTop + oGlass.DOHeight - oGlass.DOWidth / 2 - Thickness / 2
                Case WindowTypes.EqualLeg
                    Top = window.StartY + window.Dimensions("Frame Short Side").Value
                Case Else
                    Top = DoTop + oGlass.DOHeight
            End Select


            ' Steps are scanned in engine order; the scan ends after the step in which oGlass is
            ' met.
            For Each Step1 As [Step] In grilleEngine.Steps
                Dim tempWindow As AWindow = Step1.window
                ' Set Radius Height in case glass shape is a rectangle inside RadiusDOO window shape.
                Dim RadiusHeight As Single
                If Not tempWindow.Dimensions("Frame Radius Point Offset") Is Nothing Then
                    RadiusHeight = tempWindow.Dimensions("Frame Radius Point Offset").Value
                Else
                    RadiusHeight = 0
                End If
                ' Only windows that already carry a grille pattern contribute existing bars; the
                ' stacked-glass gaps below are gathered from every scanned step.
                If Not tempWindow.Grillepattern Is Nothing Then
                    For Each oWGlass In tempWindow.glass
                        ' Identity test (Is), not equality: the loop stops at the exact Glass
                        ' instance being patterned, so only glasses ahead of it in this window's
                        ' list are used, and oWGlass then holds that instance for the exit test at
                        ' the end of the step.
                        If oWGlass Is oGlass Then Exit For
                        ' Now get all the vertical grillebars for tempwindow.grillepattern
                        For Each vertBar As GrilleBar In tempWindow.Grillepattern.GrilleBars
                            Dim PrevTop As Single = 0
                            ' A horizontal bar qualifies only if its end Y lies within half a bar
                            ' thickness of its start Y; e.g. thickness 0.75 accepts start 20.3
                            ' with end 20.0, since 0.3 is less than 0.375.
                            If vertBar.GrilleBarType = GrilleBarTypes.Horizontal And vertBar.DrawStartY + Thickness / 2 > vertBar.DrawEndY And vertBar.DrawStartY - Thickness / 2 < vertBar.DrawEndY Then ' gets shapeable bar
                                Select Case vertBar.GrilleBarType
                                    Case GrilleBarTypes.Horizontal
                                        PrevTop = vertBar.DrawStartY
                                End Select
                            ElseIf vertBar.GrilleBarType = GrilleBarTypes.Radius Then
                                ' Radius bars are considered only when the current window, not
                                ' tempWindow, is one of the listed triangular or pitched types.
                                Select Case window.WindowType
                                    Case WindowTypes.Equilateral, WindowTypes.EqualLeg, WindowTypes.TDL, WindowTypes.ThreeSidedDoublePitch
                                        Dim IsHoriz As Boolean = False
                                        ' IsHoriz turns True as soon as a radius segment is found
                                        ' whose centre differs from the bar's own centre by 1/32
                                        ' or more in X or Y. A bar with no radius segments, or
                                        ' whose radius segments all share its centre, keeps
                                        ' IsHoriz False and is used.
                                        For Each sSegment As ISegment In vertBar.GrilleBarSegments
                                            If sSegment.SegmentType = SegmentTypes.Radius Then
                                                IsHoriz = True
                                                If System.Math.Abs(vertBar.CenterX - CType(sSegment, RadiusSegment).CenterX) < 1 / 32 AndAlso System.Math.Abs(vertBar.CenterY - CType(sSegment, RadiusSegment).CenterY) < 1 / 32 Then
                                                    IsHoriz = False
                                                End If
                                                If IsHoriz = True Then Exit For
                                            End If
                                        Next
                                        ' For a usable radius bar the higher of its two end Y
                                        ' values becomes the candidate position.
                                        If IsHoriz = False Then
                                            If vertBar.DrawStartY > vertBar.DrawEndY Then
                                                PrevTop = vertBar.DrawStartY
                                            Else
                                                PrevTop = vertBar.DrawEndY
                                            End If
                                        End If
                                End Select
                                ' Check to see if new PrevTop (Mybar) has already been added to the collection
                            End If
                            ' PrevTop of 0 means the bar was rejected above; a genuine position at
                            ' or below 0 is ignored as well.
                            If PrevTop > 0 Then

                                ' The bar's midpoint must lie strictly inside the preceding
                                ' glass's daylight rectangle, so a bar on its edge is not counted
                                ' for that glass.
                                Dim horizDivXValue As Single = vertBar.DrawStartX + (vertBar.DrawEndX - vertBar.DrawStartX) / 2
                                Dim horizDivYValue As Single = vertBar.DrawStartY + (vertBar.DrawEndY - vertBar.DrawStartY) / 2
                                If horizDivXValue > oWGlass.DOStartX And horizDivXValue < oWGlass.DOStartX + oWGlass.DOWidth Then
                                    If horizDivYValue > oWGlass.DOStartY And horizDivYValue < oWGlass.DOStartY + oWGlass.DOHeight Then
                                        ' The candidate Y must also fall strictly inside oGlass's
                                        ' band from DoTop to Top.
                                        If PrevTop > DoTop And PrevTop < Top Then
                                            Dim BarAlreadyInCollection As Boolean = False
                                            ' The duplicate test rounds to two decimals and
                                            ' compares against PrevTop, which for a radius bar is
                                            ' its higher end rather than its start Y.
                                            For Each OldBar As GrilleBar In GrilleBars
                                                If Math.Round(OldBar.DrawStartY, 2) = Math.Round(PrevTop, 2) Then
                                                    BarAlreadyInCollection = True
                                                    Exit For
                                                End If
                                            Next
                                            If BarAlreadyInCollection = False Then
                                                ' A level horizontal bar is added as it stands, with
                                                ' no new marker built.
                                                If vertBar.GrilleBarType = GrilleBarTypes.Horizontal Then
                                                    GrilleBars.Add(vertBar)
                                                Else
                                                    ' Radius bars with equal end Y values are dropped.
                                                    If Not vertBar.DrawEndY = vertBar.DrawStartY Then
                                                        Dim IsSameGlassShape As Boolean = False
                                                        ' Mirroring applies only when both glasses share the
                                                        ' same shape and it is Equilateral, TDL or
                                                        ' ThreeSidedDoublePitch.
                                                        Select Case oGlass.GlassShape
                                                            Case WindowTypes.Equilateral, WindowTypes.TDL, WindowTypes.ThreeSidedDoublePitch
                                                                If oWGlass.GlassShape = oGlass.GlassShape Then IsSameGlassShape = True
                                                        End Select
                                                        Dim MyBar As New GrilleBar
                                                        ' Otherwise the radius bar is reduced to a level
                                                        ' horizontal marker at PrevTop.
                                                        If IsSameGlassShape = False Then
                                                            MyBar.DrawStartY = PrevTop
                                                            MyBar.DrawEndY = PrevTop
                                                            MyBar.GrilleBarType = GrilleBarTypes.Horizontal
                                                        Else
                                                            ' CenterXValue is the midpoint between tempWindow's
                                                            ' right edge and the current window's StartX, and
                                                            ' the bar is reflected across it with x' = 2c - x;
                                                            ' start and end X are swapped so the start stays on
                                                            ' the left. Example: right edge 48 and StartX 52
                                                            ' give c = 50, so a bar centred at 40 becomes one
                                                            ' centred at 60.
                                                            Dim CenterXValue As Single = (tempWindow.StartX + tempWindow.Width + window.StartX) / 2
                                                            MyBar.CenterX = CenterXValue + (CenterXValue - vertBar.CenterX)
                                                            MyBar.CenterX = 2 * CenterXValue - vertBar.CenterX
                                                            MyBar.CenterY = vertBar.CenterY
                                                            MyBar.DrawStartX = 2 * CenterXValue - vertBar.DrawEndX
                                                            MyBar.DrawEndX = 2 * CenterXValue - vertBar.DrawStartX
                                                            ' The start Y takes the higher end; equal ends never
                                                            ' reach here because they were dropped above.
                                                            If vertBar.DrawEndY > vertBar.DrawStartY Then
                                                                MyBar.DrawStartY = vertBar.DrawEndY
                                                                MyBar.DrawEndY = vertBar.DrawStartY
                                                            ElseIf vertBar.DrawStartY > vertBar.DrawEndY Then
                                                                MyBar.DrawStartY = vertBar.DrawStartY
                                                                MyBar.DrawEndY = vertBar.DrawEndY
                                                            End If
                                                            ' Reflection reverses the bar's direction, so the
                                                            ' touch settings at its two ends are exchanged.
                                                            MyBar.StartTouch = vertBar.EndTouch
                                                            MyBar.EndTouch = vertBar.StartTouch
                                                            MyBar.Radius = vertBar.Radius
                                                            MyBar.GrilleBarType = GrilleBarTypes.Radius
                                                        End If
                                                        GrilleBars.Add(MyBar)
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If
                ' When the step's window holds more than one glass, each pair fully separated in Y
                ' contributes the midpoint of the gap between them as a horizontal marker.
                If tempWindow.glass.Count > 1 Then
                    For i As Integer = 0 To tempWindow.glass.Count - 1
                        Dim NostacktoSides As Boolean = False
                        For j As Integer = i + 1 To tempWindow.glass.Count - 1
                            Dim FirstGlass As Glass
                            Dim SecondGlass As Glass
                            ' FirstGlass is the one whose far edge (DOStartY + DOHeight) is
                            ' smaller than the other's DOStartY; glasses that overlap or touch in
                            ' Y are not treated as stacked.
                            If tempWindow.glass(i).DOStartY + tempWindow.glass(i).DOHeight < tempWindow.glass(j).DOStartY Then
                                FirstGlass = tempWindow.glass(i)
                                SecondGlass = tempWindow.glass(j)
                            ElseIf tempWindow.glass(j).DOStartY + tempWindow.glass(j).DOHeight < tempWindow.glass(i).DOStartY Then
                                FirstGlass = tempWindow.glass(j)
                                SecondGlass = tempWindow.glass(i)
                            Else
                                NostacktoSides = True
                            End If
                            If NostacktoSides = False Then
                                ' If any glass of the current pattern lies entirely inside the
                                ' gap, the pair is not adjacent and no marker is made.
                                For k As Integer = 0 To glass.Count - 1
                                    If FirstGlass.DOStartY + FirstGlass.DOHeight < glass(k).DOStartY And glass(k).DOStartY + glass(k).DOHeight < SecondGlass.DOStartY Then
                                        NostacktoSides = True
                                    End If
                                Next
                            End If
                            If NostacktoSides = False Then
                                Dim PriorConnectionPt As Single
                                ' Gap midpoint; e.g. a first glass at DOStartY 10 with DOHeight 20
                                ' (edge 30) and a second at DOStartY 32 give 30 + (32 - 30) / 2 =
                                ' 31.
                                PriorConnectionPt = FirstGlass.DOStartY + FirstGlass.DOHeight + (SecondGlass.DOStartY - (FirstGlass.DOStartY + FirstGlass.DOHeight)) / 2
                                If PriorConnectionPt > DoTop And PriorConnectionPt < Top Then
                                    Dim BarAlreadyInCollection As Boolean = False
                                    For Each Bar1 As GrilleBar In GrilleBars
                                        If Math.Round(Bar1.DrawStartY, 2) = Math.Round(PriorConnectionPt, 2) Then
                                            BarAlreadyInCollection = True
                                            Exit For
                                        End If
                                    Next
                                    If BarAlreadyInCollection = False Then
                                        ' The marker is a new bar with only its Y values set; its
                                        ' bar type is left at the GrilleBar default.
                                        Dim vertBar As New GrilleBar
                                        vertBar.DrawStartY = PriorConnectionPt
                                        vertBar.DrawEndY = PriorConnectionPt
                                        GrilleBars.Add(vertBar)
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If

                ' When matching the top daylight edge, the bars gathered so far set a spacing, and
                ' the daylight edges of this step's glasses are checked for the highest one still
                ' below oGlass's top.
                If JoineryI.MatchTopEdgeDLO = True Then


                    Dim Count As Integer = 0
                    ' Only bars that start below the window's upper bound (StartY + Height) feed
                    ' the spacing; ResetArray is given the array and the next index before each
                    ' store.
                    For Each prevBar In GrilleBars
                        If prevBar.DrawStartY < window.StartY + window.Height Then
                            Call ResetArray(ArrayHlb, Count)
                            ArrayHlb(Count) = prevBar.DrawStartY
                            Count += 1
                        End If
                    Next
                    If Not IsNothing(ArrayHlb) Then
                        ' After the ascending sort, the last pass leaves SpaceHt as the gap
                        ' between the two highest bars, or from dBottom to the bar when there is
                        ' only one. Example: dBottom 0 and bars at 20 and 30 give SpaceHt 10 and
                        ' highest 30.
                        Array.Sort(ArrayHlb)
                        ' dBottom and dHeight are read after this call as the bottom and height of
                        ' oGlass's daylight opening; their sum is the top used below.
                        Call GetDOHeight(oGlass, window, dBottom, dHeight, JoineryI)

                        Dim Bottom As Single = dBottom
                        Dim PriorBarY As Single = Bottom
                        For Count = 0 To UBound(ArrayHlb)
                            Dim HlbBar As New GrilleBar(GrilleBarTypes.Horizontal)
                            HlbBar.DrawStartY = ArrayHlb(Count)
                            ' The bar is built as Horizontal, so only the first branch runs.
                            Select Case HlbBar.GrilleBarType
                                Case GrilleBarTypes.Horizontal
                                    If HlbBar.DrawStartY > HighestRadiusBarY Then HighestRadiusBarY = HlbBar.DrawStartY
                                    If HlbBar.DrawStartY < FirstRadiusbarY Then FirstRadiusbarY = HlbBar.DrawStartY
                                    SpaceHt = HlbBar.DrawStartY - PriorBarY
                                    PriorBarY = HlbBar.DrawStartY
                                Case Else
                            End Select
                        Next
                        If HighestRadiusBarY > 0 Then
                            'Calculate No of High radiusBars with JoineryI.LightSpeedHeightOffset
                            Dim HeightH As Single
                            Dim NOHighbars As Single
                            ' HeightH is the space between the highest gathered bar and oGlass's
                            ' top; dividing it by the last spacing and rounding gives how many
                            ' more bars would fit. Example: top 60, highest 30 and SpaceHt 10 give
                            ' 3.
                            HeightH = dBottom + dHeight - HighestRadiusBarY
                            NOHighbars = GeneralMath.Round(HeightH / SpaceHt, 0, GeneralMath.RoundDirection.Nearest)
                            ' The radius bars set on oGlass are deducted, with one or two more for
                            ' the rectangle and side references; e.g. 3 with 1 radius bar leaves 2
                            ' at center but 0 at side, which disables the match part.
                            Select Case JoineryI.HorizontalDivisionReference
                                Case HorizontalDivisionReference.NumberHighByRectangle
                                    NOHighbars -= oGlass.Questions("Number of Radius Bars").CurrentFloatValue + 1
                                Case HorizontalDivisionReference.NumberHigh_At_Center
                                    NOHighbars -= oGlass.Questions("Number of Radius Bars").CurrentFloatValue
                                Case HorizontalDivisionReference.NumberHigh_At_Side
                                    NOHighbars -= oGlass.Questions("Number of Radius Bars").CurrentFloatValue + 2
                            End Select
                            If NOHighbars < 1 Then CanDrawMatchPart = False
                            If CanDrawMatchPart = True Then
                                For Each oMatchGlass As Glass In tempWindow.glass
                                    Dim GlJoineryinfo As JoineryInfo = JoineryI
                                    ' GlJoineryinfo is assigned from JoineryI and given this
                                    ' window's light-speed offsets before GetDOHeight measures
                                    ' each of its glasses.
                                    GlJoineryinfo.LightSpeedHeightOffset = tempWindow.Grilleapp.LightSpeedOffsetHead
                                    GlJoineryinfo.LightSpeedWidthOffset = tempWindow.Grilleapp.LightSpeedOffsetSide
                                    Call GetDOHeight(oMatchGlass, tempWindow, GlassTop, GlassHeight, GlJoineryinfo)
                                    ' Only a glass whose top daylight edge lies below oGlass's top
                                    ' counts, and Gbar keeps the highest such edge across all
                                    ' scanned steps.
                                    If GlassTop + GlassHeight < dBottom + dHeight Then
                                        If GlassTop + GlassHeight > Gbar.DrawStartY Then
                                            Gbar.DrawStartY = GlassTop + GlassHeight
                                        End If

                                    End If

                                Next
                            End If
                        End If


                    End If
                End If

                ' Once the glass loop of this step has stopped at oGlass, no later steps are
                ' scanned.
                If oWGlass Is oGlass Then Exit For
            Next

            '===============================================================
            'End fillup the Collection Grillebars
            '===============================================================
        End If
        '=========================================================================================================
        ' this is for LastRadiusbar 
        ' as 1.25" is the default top offset needs to be distributed accoridng to the division type
        '=========================================================================================================
        If JoineryI.MatchTopEdgeDLO = True Then
            ' Runs after the step scan: the highest neighbouring daylight edge plus MatchDLOOffset
            ' becomes one more horizontal marker, e.g. an edge at 42 with offset 1 gives 43.
            If Not IsNothing(Gbar) Then
                If Gbar.DrawStartY > 0 Then
                    prevBar = New GrilleBar
                    prevBar.DrawStartY = Gbar.DrawStartY + JoineryI.MatchDLOOffset
                    prevBar.DrawEndY = Gbar.DrawStartY + JoineryI.MatchDLOOffset
                    Dim BarAlreadyInCollection As Boolean = False
                    For Each OldBar As GrilleBar In GrilleBars
                        If Math.Round(OldBar.DrawStartY, 2) = Math.Round(prevBar.DrawStartY, 2) Then
                            BarAlreadyInCollection = True

                            Exit For
                        End If
                    Next
                    If BarAlreadyInCollection = False Then
                        IsMatchBarAdded = True
                        GrilleBars.Add(prevBar)
                    End If
                End If

                ' Find new radius Bar value 

                Dim Count As Integer = 0
                ' The list now holds the match bar, so positions are gathered again from index 0,
                ' sorted, and the spacing is worked out as it was inside the step loop.
                For Each prevBar In GrilleBars
                    If prevBar.DrawStartY < window.StartY + window.Height Then
                        Call ResetArray(ArrayHlb, Count)
                        ArrayHlb(Count) = prevBar.DrawStartY
                        Count += 1
                    End If
                Next
                If Not IsNothing(ArrayHlb) Then
                    Array.Sort(ArrayHlb)
                    Call GetDOHeight(oGlass, window, dBottom, dHeight, JoineryI)

                    Dim Bottom As Single = dBottom
                    Dim PriorBarY As Single = Bottom
                    For Count = 0 To UBound(ArrayHlb)
                        Dim lbar As New GrilleBar(GrilleBarTypes.Horizontal)
                        lbar.DrawStartY = ArrayHlb(Count)
                        Select Case lbar.GrilleBarType
                            Case GrilleBarTypes.Horizontal
                                If lbar.DrawStartY > HighestRadiusBarY Then HighestRadiusBarY = lbar.DrawStartY
                                If lbar.DrawStartY < FirstRadiusbarY Then FirstRadiusbarY = lbar.DrawStartY
                                SpaceHt = lbar.DrawStartY - PriorBarY
                                PriorBarY = lbar.DrawStartY
                            Case Else
                        End Select
                    Next
                    ' Needs a positive spacing and at least one gathered bar before the count and
                    ' pitch are worked out.
                    If SpaceHt > 0 And HighestRadiusBarY > 0 Then
                        'Calculate No of High radiusBars with JoineryI.LightSpeedHeightOffset
                        Dim HeightH As Single
                        Dim NOHighbars As Single
                        Dim HeightH2 As Single
                        HeightH = dBottom + dHeight - HighestRadiusBarY
                        ' NOHighbars counts the spacings that fit above the highest bar, and
                        ' HeightH2 spreads the remaining height evenly over them, centre to
                        ' centre; e.g. HeightH 30 and SpaceHt 10 give 3 and a pitch of 10.
                        NOHighbars = GeneralMath.Round(HeightH / SpaceHt, 0, GeneralMath.RoundDirection.Nearest)
                        HeightH2 = (HeightH / NOHighbars)
                        Select Case JoineryI.DivisionType
                            Case DivisionType.Equal_CenterLines

                            Case DivisionType.Equal_Daylights

                                ' For equal daylights half a bar thickness is taken off the height
                                ' and the thicknesses between lights are removed, so HeightH2 is
                                ' the clear opening. Example: HeightH 30, thickness 1, three
                                ' lights: (29.5 - 2) / 3 is about 9.17.
                                HeightH -= Grilleapp.BarThickness / 2
                                HeightH2 = (HeightH - (NOHighbars - 1) * Grilleapp.BarThickness) / NOHighbars
                        End Select
                        ' The count is then reduced by the reference rules; here the rectangle
                        ' reference subtracts a fixed 2, while center and side still use the
                        ' radius-bar answer.
                        Select Case JoineryI.HorizontalDivisionReference
                            Case HorizontalDivisionReference.NumberHighByRectangle
                                NOHighbars -= 2
                            Case HorizontalDivisionReference.NumberHigh_At_Center
                                NOHighbars -= oGlass.Questions("Number of Radius Bars").CurrentFloatValue
                            Case HorizontalDivisionReference.NumberHigh_At_Side
                                NOHighbars -= oGlass.Questions("Number of Radius Bars").CurrentFloatValue + 2
                        End Select
                        ' Except for the equal-from-centre first-light-half-height type, a further
                        ' radius-bar count minus one is taken off; with one radius bar that
                        ' removes nothing.
                        Select Case JoineryI.RadiusDivisionType
                            Case RadiusDivisionType.EqualDivisionfromCenter_1stLightHalfHeight
                            Case Else
                                NOHighbars -= oGlass.Questions("Number of Radius Bars").CurrentFloatValue - 1
                        End Select
                        If IsMatchBarAdded = True Then
                            ' Each new bar sits one pitch above the last list element, which
                            ' starts as the match bar; with Equal_Daylights the pitch adds a bar
                            ' thickness to the clear opening. Example: match bar 43 and
                            ' center-line pitch 10 give 53, then 63. A count below one adds
                            ' nothing.
                            For Count = 0 To NOHighbars - 1
                                Dim lbar As New GrilleBar
                                Select Case JoineryI.DivisionType
                                    Case DivisionType.Equal_CenterLines
                                        lbar.DrawStartY = GrilleBars(GrilleBars.Count - 1).DrawStartY + HeightH2
                                    Case DivisionType.Equal_Daylights
                                        lbar.DrawStartY = GrilleBars(GrilleBars.Count - 1).DrawStartY + HeightH2 + Grilleapp.BarThickness
                                End Select
                                lbar.DrawEndY = lbar.DrawStartY
                                ' A stepped position already present is skipped; the last element
                                ' then stays the same, so the later passes compute that same
                                ' position again.
                                Dim BarAlreadyInCollection As Boolean = False
                                For Each OldBar As GrilleBar In GrilleBars
                                    If Math.Round(OldBar.DrawStartY, 2) = Math.Round(lbar.DrawStartY, 2) Then
                                        BarAlreadyInCollection = True
                                        Exit For
                                    End If
                                Next
                                If BarAlreadyInCollection = False Then
                                    GrilleBars.Add(lbar)
                                End If

                            Next
                        End If
                    End If
                End If
            End If

        End If
        ' The gathered list goes through GetCustomPreviousBars, and that result, not GrilleBars
        ' itself, is returned.
        Dim CustomHBars As GrilleBarList = GetCustomPreviousBars(oGlass, GrilleBars, JoineryI)
        Return CustomHBars
    End Function
    ''' <summary>
    ''' Returns vertical markers for X positions that earlier pattern bars, gaps between
    ''' side-by-side glasses and gaps between neighbouring windows place strictly inside oGlass's
    ''' daylight X range, then reshaped by alignment and custom rules.
    ''' </summary>
    Private Function GetPreviousVerticalGrilleBars(ByVal oGlass As Glass) As GrilleBarList
        Dim GrilleBars As New GrilleBarList
        Dim IsBarAlreadyInCollection As Boolean
        Dim oWGlass As Glass
        If Not grilleEngine Is Nothing Then
            ' Windows are scanned in the engine's window list order, not by steps.
            For Each tempWindow As Window In grilleEngine.Windows
                If Not tempWindow.Grillepattern Is Nothing Then
                    For Each oWGlass In tempWindow.glass
                        ' Return when oWGlass is same as oglass
                        If oWGlass Is oGlass Then Exit For
                        Dim Left As Single = tempWindow.StartX
                        Dim Right As Single = Left + tempWindow.Width
                        ' Now get all the vertical grillebars for tempwindow.grillepattern
                        For Each vertBar As GrilleBar In tempWindow.Grillepattern.GrilleBars
                            Dim IsVerticalDevision As Boolean = True
                            ' Holds the X midpoint first and then the Y midpoint; the bar must lie
                            ' strictly inside the preceding glass's daylight rectangle on both
                            ' axes.
                            Dim horizDivValue As Single = vertBar.DrawStartX + (vertBar.DrawEndX - vertBar.DrawStartX) / 2
                            If horizDivValue > oWGlass.DOStartX And horizDivValue < oWGlass.DOStartX + oWGlass.DOWidth Then
                                horizDivValue = vertBar.DrawStartY + (vertBar.DrawEndY - vertBar.DrawStartY) / 2
                                If horizDivValue > oWGlass.DOStartY And horizDivValue < oWGlass.DOStartY + oWGlass.DOHeight Then
                                Else
                                    IsVerticalDevision = False
                                End If
                            Else
                                IsVerticalDevision = False
                            End If
                            If IsVerticalDevision = True Then
                                ' Only bars whose start and end X agree to two decimals are
                                ' treated as vertical.
                                If Math.Round(vertBar.DrawStartX, 2) = Math.Round(vertBar.DrawEndX, 2) Then
                                    ' The bar's X must lie strictly inside oGlass's daylight X
                                    ' range.
                                    If oGlass.DOStartX < vertBar.DrawStartX And oGlass.DOStartX + oGlass.DOWidth > vertBar.DrawStartX Then
                                        ' add only once the xcoordinate  bar
                                        If vertBar.GrilleBarType = GrilleBarTypes.Vertical Then
                                            IsBarAlreadyInCollection = False
                                            For Each oldBar As GrilleBar In GrilleBars
                                                ' Duplicates are compared after rounding to whole
                                                ' units, coarser than the two-decimal test used for
                                                ' gap markers; e.g. 12.4 and 11.6 both round to 12
                                                ' and count as one.
                                                If Math.Round(oldBar.DrawStartX) = Math.Round(vertBar.DrawStartX) Then
                                                    IsBarAlreadyInCollection = True
                                                    Exit For
                                                End If
                                            Next
                                            If IsBarAlreadyInCollection = False Then
                                                GrilleBars.Add(vertBar)
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If
                ' This test comes before the gap scan, so once the glass loop has stopped at
                ' oGlass, that window adds its preceding pattern bars but none of its glass gaps,
                ' and later windows are not scanned here.
                If oWGlass Is oGlass Then Exit For
                If tempWindow.glass.Count > 1 Then
                    For i As Integer = 0 To tempWindow.glass.Count - 1
                        Dim NostacktoSides As Boolean = False
                        For j As Integer = i + 1 To tempWindow.glass.Count - 1
                            Dim FirstGlass As Glass
                            Dim SecondGlass As Glass
                            ' Same pairing as for stacked glass, on X: glasses that overlap or
                            ' touch in X are not side by side, and a glass of the current pattern
                            ' lying inside the gap cancels the pair.
                            If tempWindow.glass(i).DOStartX + tempWindow.glass(i).DOWidth < tempWindow.glass(j).DOStartX Then
                                FirstGlass = tempWindow.glass(i)
                                SecondGlass = tempWindow.glass(j)
                            ElseIf tempWindow.glass(j).DOStartX + tempWindow.glass(j).DOWidth < tempWindow.glass(i).DOStartX Then
                                FirstGlass = tempWindow.glass(j)
                                SecondGlass = tempWindow.glass(i)
                            Else
                                NostacktoSides = True
                            End If
                            If NostacktoSides = False Then
                                For k As Integer = 0 To glass.Count - 1
                                    If FirstGlass.DOStartX + FirstGlass.DOWidth < glass(k).DOStartX And glass(k).DOStartX + glass(k).DOWidth < SecondGlass.DOStartX Then
                                        NostacktoSides = True
                                    End If
                                Next
                            End If
                            If NostacktoSides = False Then
                                Dim PriorConnectionPt As Single
                                ' Gap midpoint; e.g. a first glass at DOStartX 0 with DOWidth 24
                                ' and a second at DOStartX 26 give 24 + (26 - 24) / 2 = 25.
                                PriorConnectionPt = FirstGlass.DOStartX + FirstGlass.DOWidth + (SecondGlass.DOStartX - (FirstGlass.DOStartX + FirstGlass.DOWidth)) / 2
                                If PriorConnectionPt > oGlass.DOStartX And PriorConnectionPt < oGlass.DOStartX + oGlass.DOWidth Then
                                    IsBarAlreadyInCollection = False
                                    For Each Bar1 As GrilleBar In GrilleBars
                                        If Math.Round(Bar1.DrawStartX, 2) = Math.Round(PriorConnectionPt, 2) Then
                                            IsBarAlreadyInCollection = True
                                            Exit For
                                        End If
                                    Next
                                    If IsBarAlreadyInCollection = False Then
                                        Dim mybar As New GrilleBar
                                        mybar.GrilleBarType = GrilleBarTypes.Vertical

                                        mybar.DrawStartX = PriorConnectionPt
                                        mybar.DrawEndX = PriorConnectionPt
                                        GrilleBars.Add(mybar)
                                    End If
                                End If
                            End If
                        Next
                    Next
                End If
            Next
            ' This second pass covers every window, including those after oGlass's window, pairing
            ' each with the next one in list order.
            Dim NextIndex As Integer = 1
            For Each tempWindow As Window In grilleEngine.Windows
                ' The last window has no successor and is skipped.
                If NextIndex <= grilleEngine.Windows.Count - 1 Then
                    Dim NextWindow As AWindow = grilleEngine.Windows(NextIndex)
                    ' Only the first grid position of each window is compared; when the next
                    ' window sits one column to the right, the midpoint of the gap between them is
                    ' used, e.g. StartX 0 and Width 30 with the next at StartX 34 give 32.
                    If tempWindow.GridPositions(0).Column + 1 = NextWindow.GridPositions(0).Column Then
                        Dim PriorConnectionPt As Single
                        PriorConnectionPt = tempWindow.StartX + tempWindow.Width + (NextWindow.StartX - tempWindow.StartX - tempWindow.Width) / 2
                        If oGlass.DOStartX < PriorConnectionPt And oGlass.DOStartX + oGlass.DOWidth > PriorConnectionPt Then
                            IsBarAlreadyInCollection = False
                            For Each Bar1 As GrilleBar In GrilleBars
                                If Math.Round(Bar1.DrawStartX, 2) = Math.Round(PriorConnectionPt, 2) Then
                                    IsBarAlreadyInCollection = True
                                    Exit For
                                End If
                            Next
                            If IsBarAlreadyInCollection = False Then
                                Dim mybar As New GrilleBar
                                mybar.DrawStartX = PriorConnectionPt
                                mybar.DrawEndX = PriorConnectionPt
                                mybar.GrilleBarType = GrilleBarTypes.Vertical
                                GrilleBars.Add(mybar)
                            End If
                        End If
                    End If
                End If
                NextIndex += 1
            Next
            '' Now if all bars are not symetrical and depends on bar on x or y axis
            If JoineryI.VerticalAlignment = VerticalAlignmentOptions.Adjusted_Alignment_For_Non_Symmetrical_Alignment Then
                ' For adjusted non-symmetrical alignment the list is replaced by
                ' GetAdjustedAlignmentPreviousBars's result before the custom step.
                GrilleBars = GetAdjustedAlignmentPreviousBars(oGlass, GrilleBars, JoineryI)
            End If
        End If

        Dim CustomVBars As GrilleBarList = GetCustomPreviousBars(oGlass, GrilleBars, JoineryI)
        Return CustomVBars
    End Function
    ''' <summary>
    ''' Builds vertical markers from SelectedConnectionPoints whose X lies strictly inside oGlass's
    ''' daylight X range; Nothing entries are skipped, Y is ignored, and repeated X values are not
    ''' removed.
    ''' </summary>
    Private Function GetPreviousPoints(ByVal oGlass As Glass) As GrilleBarList
        ' Construct A virtual GrilleBarList for selectedconnection point
        Dim VirtualGrillBarColl As New GrilleBarList
        Dim mybar As GrilleBar
        For Each mypt As Point In SelectedConnectionPoints
            If Not mypt Is Nothing Then
                If mypt.X > oGlass.DOStartX And mypt.X < oGlass.DOStartX + oGlass.DOWidth Then
                    mybar = New GrilleBar
                    mybar.DrawStartX = mypt.X
                    mybar.DrawEndX = mypt.X
                    mybar.GrilleBarType = GrilleBarTypes.Vertical
                    VirtualGrillBarColl.Add(mybar)
                End If
            End If

        Next
        Return VirtualGrillBarColl

    End Function
#End Region
End Class
