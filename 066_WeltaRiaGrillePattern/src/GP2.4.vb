' Helpers for the grille pattern that match grille bars to the sides of a glass pane, work out
' joinery and support-bar settings, detect duplicate bars, reorder panes, and build bars that run
' along chosen edges. FindPrairieBar and GetBarLocs both take their geometry from component
' segments of the glass. GetBarLocs also reads the shared JoineryI and Grilleapp.BarThickness for
' its offsets and bar widths. GetPatternJoineryType loads a joinery record, fills defaults, can
' change the glass's questions, and then passes the record to SyncLayerSettings. ReorderGlass
' writes its result back to both the class's glass list and the window's glass list.
Imports ZALDETIA.Debug.DebugTimer
Imports System.Math
Imports System.Convert
Imports WeltaRia.GrillePattern.clsGrillePattern

Partial Public Class GP2
    Inherits clsGrillePattern

#Region "declarations"

#End Region

#Region "Methods"

    ''' <summary>
    ''' Finds the bar that serves as the ladder for one side of the pane. It first gathers the
    ''' candidate bars for that side and picks a reference point on the segment. It then takes out
    ''' the nearest bars one per pass until it reaches the LadderCount-th one. It returns Nothing
    ''' when the side has no ladder count or when no bar was settled within five passes.
    ''' </summary>
    Private Function FindPrairieBar(ByVal oGlass As Glass, _
                                    ByVal CurrentSegment As CompSegment, _
                                    ByVal AllPrairieBars As GrillebarList, _
                                    ByVal ForDivisionPoint As Boolean) As GrilleBar
        Dim ladders As LadderSegs
        ' GetLadderCount fills in the ladders record passed to it, which holds one ladder count
        ' for each side.
        GetLadderCount(oGlass, ladders)
        Dim Gbarlist As New GrillebarList
        Dim oGB As GrilleBar
        Dim hascp As Boolean = False
        Dim CPx As Single
        Dim cpY As Single
        Dim lines As GrillebarList
        Dim w As Integer
        Dim LadderCount As Integer
        Dim thisLadder As GrilleBar
        Select Case CurrentSegment.Orientation
            Case CSOrientation.LeftSide, _
                CSOrientation.RightSide
                For Each oGB In AllPrairieBars
                    Select Case oGB.GrilleBarType
                        Case GrilleBarTypes.SidePrairie
                            Gbarlist.Add(oGB)
                        Case GrilleBarTypes.CustomBar
                            If oGB.StartTouch AndAlso oGB.EndTouch Then Gbarlist.Add(oGB)
                    End Select
                Next
                ' Side segments use X as the reference coordinate; cpY stays 0 unless a slanted
                ' side sets hascp.
                CPx = CurrentSegment.StartPoint.X
                cpY = 0
                ' A side that is off vertical by more than 1/128 is measured from its midpoint, so
                ' distances become point-to-point rather than perpendicular.
                If Abs(CurrentSegment.StartPoint.X - CurrentSegment.EndPoint.X) > (1 / 128) Then
                    hascp = True
                    CPx = (CurrentSegment.StartPoint.X + CurrentSegment.EndPoint.X) / 2
                End If
            Case CSOrientation.Head, _
                   CSOrientation.LeftStepHead, _
                   CSOrientation.RightStepHead, _
                   CSOrientation.Sill
                For Each oGB In AllPrairieBars
                    Select Case oGB.GrilleBarType
                        Case GrilleBarTypes.PrairieBar
                            Gbarlist.Add(oGB)
                        Case GrilleBarTypes.SpacerBar
                            ' Spacer bars count as head or sill candidates only on straight-edged
                            ' shapes, or on round shapes when the condition below holds.
                            Select Case oGlass.GlassShape
                                Case WindowTypes.Trapezoid, _
                                    WindowTypes.Shield, _
                                    WindowTypes.Hexagonal, _
                                    WindowTypes.pentagonal, _
                                    WindowTypes.Shield_1, _
                                    WindowTypes.Threequarterhexagonal
                                    Gbarlist.Add(oGB)
                                Case WindowTypes.Circular, _
                                    WindowTypes.HalfRound, _
                                    WindowTypes.QuarterRound, _
                                    WindowTypes.Eyebrow, _
                                    WindowTypes.Elliptical, _
                                    WindowTypes.Threequarterrectangular
                                    If True Then
                                        Dim prod As Integer
                                        For Each prairieBls As GrilleBar In AllPrairieBars
                                            Select Case prairieBls.GrilleBarType
                                                Case GrilleBarTypes.PrairieBar
                                                    prod += 1
                                            End Select
                                        Next
                                        ' On round shapes, a spacer bar is a candidate when the
                                        ' number of PrairieBar entries equals the sill ladder
                                        ' count, or whenever this is not a division-point lookup.
                                        If prod = ladders.Sill Or ForDivisionPoint = False Then _
                                            Gbarlist.Add(oGB)
                                    End If
                            End Select
                        Case GrilleBarTypes.CustomBar
                            If oGB.StartTouch AndAlso oGB.EndTouch Then Gbarlist.Add(oGB)
                    End Select
                Next
                ' Head and sill segments use Y as the reference; the same 1/128 slope test
                ' switches to a midpoint reference.
                CPx = 0
                CPy = CurrentSegment.StartPoint.Y
                If Abs(CurrentSegment.StartPoint.Y - CurrentSegment.EndPoint.Y) > (1 / 128) Then
                    hasCP = True
                    CPY = (CurrentSegment.StartPoint.Y + CurrentSegment.EndPoint.Y) / 2
                End If

                If CurrentSegment.Orientation = CSOrientation.Head Then
                    Select Case oGlass.GlassShape
                        ' On these shapes the reference moves to the segment's end point when that
                        ' point is higher than the midpoint, e.g. a head from (0,30) to (40,50)
                        ' gives a midpoint Y of 40, which is replaced by (40,50).
                        Case WindowTypes.Trapezoid, WindowTypes.pentagonal, WindowTypes.Shield_1
                            If CPY < CurrentSegment.EndPoint.Y Then
                                CPY = CurrentSegment.EndPoint.Y
                                CPX = CurrentSegment.EndPoint.X
                            End If


                        ' For an arched head on these shapes, the reference is the top of the arc:
                        ' the arc centre moved up by the inside radius.
                        Case WindowTypes.Shield, WindowTypes.Threequarterhexagonal
                            If CurrentSegment.ISRadius > 0 Then
                                CPx = CurrentSegment.RadSeg.CenterX
                                CPY = CurrentSegment.RadSeg.CenterY + CurrentSegment.ISRadius
                            End If


                        ' For other curved heads, only X changes, to the segment's start X.
                        Case Else
                            If CurrentSegment.ISRadius > 0 Then
                                CPx = CurrentSegment.StartPoint.X
                            End If
                    End Select
                End If

        End Select

        ' Step-head segments get no case here, so LadderCount stays 0 and the loop below returns
        ' Nothing on its first pass.
        Select Case CurrentSegment.Orientation
            Case CSOrientation.Head
                LadderCount = ladders.Head
            Case CSOrientation.Sill
                LadderCount = ladders.Sill
            Case CSOrientation.LeftSide
                LadderCount = ladders.LeftSide
            Case CSOrientation.RightSide
                LadderCount = ladders.RightSide
        End Select
        lines = New GrillebarList
        w = 0
        ' Each pass finds the nearest remaining candidate. Below the target count it sets that bar
        ' aside in lines and drops it from Gbarlist. Example with LadderCount 2 and no exact hit:
        ' pass one removes the nearest bar, and pass two returns the second nearest.
        Do Until thisLadder IsNot Nothing
            If LadderCount = 0 Then Return Nothing ' we've dealt with all ladders for this comp
            Dim closestBar As GrilleBar = Nothing
            Dim closestDist As Single
            Dim Dist As Single
            ' By default, distance is measured perpendicular from the reference point to the line
            ' through the bar's drawn ends.
            For Each oGB In Gbarlist
                Dist = Calculate_Perpendicular_Distance( _
                    oGB.DrawStartX, _
                    oGB.DrawStartY, _
                    oGB.DrawEndX, _
                    oGB.DrawEndY, _
                    CPx, _
                    cpY)
                Select Case oGlass.GlassShape
                    ' Arched spacer bars on these shapes are measured to a single point at the top
                    ' of their arc, since start and end are both that point.
                    Case WindowTypes.Shield, WindowTypes.Threequarterhexagonal
                        If oGB.GrilleBarType = GrilleBarTypes.SpacerBar Then
                            Dist = Calculate_Perpendicular_Distance( _
                                oGB.CenterX, _
                                oGB.CenterY + oGB.Radius, _
                                oGB.CenterX, _
                                oGB.CenterY + oGB.Radius, _
                                CPx, _
                                cpY)
                        End If
                End Select
                ' With a midpoint reference, the plain distance between the bar's midpoint and the
                ' reference replaces either value above.
                If hascp = True Then
                    Dist = CalcLength( _
                        (oGB.DrawStartX + oGB.DrawEndX) / 2, _
                        (oGB.DrawStartY + oGB.DrawEndY) / 2, _
                        CPx, _
                        cpY)
                End If
                ' Ties go to the later bar because of the <= test. A bar that becomes the nearest
                ' while within 1/128 is taken as the ladder at once.
                If closestBar Is Nothing Then
                    closestDist = Dist
                    closestBar = oGB
                    If Dist <= 1 / 128 Then thisLadder = closestBar
                ElseIf Dist <= closestDist Then
                    closestDist = Dist
                    closestBar = oGB
                    If Dist <= 1 / 128 Then thisLadder = closestBar
                End If
            Next
            ' A bar found exactly in this pass is still moved into lines. The loop then stops
            ' because thisLadder is set.
            If closestBar IsNot Nothing Then
                If lines.Count = LadderCount - 1 Then
                    thisLadder = closestBar
                Else
                    lines.Add(closestBar)
                    Gbarlist.Remove(closestBar)
                End If
            End If
            ' Allows five passes in all (w = 0 to 4), even when the wanted bar is never settled.
            If w >= 4 Then Exit Do
            w += 1
        Loop
        Return thisLadder
    End Function

    ''' <summary>
    ''' Returns the joinery's support-bar setting. Only when that setting is OptionalSupports is it
    ''' replaced by the glass's "Support Bars" answer.
    ''' </summary>
    Private Function GetsupportBarType( _
         ByVal oglass As Glass, _
         ByRef joineryI As JoineryInfo) _
         As SupportBarsValid
        GetsupportBarType = joineryI.SupportBarsValid
        Dim SupportAnswer As String
        If oglass IsNot Nothing Then
            Dim SupportQ As Question = oglass.Questions("Support Bars")
            If SupportQ IsNot Nothing Then
                ' Non-optional settings are returned unchanged, whatever the question is answered.
                If Not joineryI.SupportBarsValid = GP2.SupportBarsValid.OptionalSupports Then Exit Function
                SupportAnswer = SupportQ.CurrentAnswer.BackendName
                ' Any answer other than these two leaves the result at OptionalSupports.
                Select Case SupportAnswer
                    Case "Stub Supports"
                        GetsupportBarType = GP2.SupportBarsValid.StubSupports
                    Case "Full Supports"
                        GetsupportBarType = GP2.SupportBarsValid.FullSupports
                End Select
            End If
        End If
    End Function

    ''' <summary>
    ''' Reports whether oNewGB duplicates a bar already in oGBList. Spacer bars must match on all
    ''' coordinates. Straight bar types must lie on the same line and overlap. Any other bar type is
    ''' never treated as a duplicate.
    ''' </summary>
    Private Function ValidateDuplicateBar(ByVal oGBList As GrillebarList, _
                                          ByVal oNewGB As GrilleBar) _
                                          As Boolean
        Select Case oNewGB.GrilleBarType
            ' Spacer bars are compared only with other spacer bars, and each end coordinate and
            ' centre coordinate must agree within 1/32.
            Case GrilleBarTypes.SpacerBar
                For Each oGB As GrilleBar In oGBList
                    If Not oGB.GrilleBarType = oNewGB.GrilleBarType Then Continue For
                    If Abs(oGB.DrawStartX - oNewGB.DrawStartX) < (1 / 32) AndAlso _
                        Abs(oGB.DrawStartY - oNewGB.DrawStartY) < (1 / 32) AndAlso _
                        Abs(oGB.DrawEndX - oNewGB.DrawEndX) < (1 / 32) AndAlso _
                        Abs(oGB.DrawEndY - oNewGB.DrawEndY) < (1 / 32) AndAlso _
                        Abs(oGB.CenterX - oNewGB.CenterX) < (1 / 32) AndAlso _
                        Abs(oGB.CenterY - oNewGB.CenterY) < (1 / 32) Then Return True
                Next

            ' Straight types are compared against every bar in the list, whatever its type.
            Case GrilleBarTypes.PrairieBar, GrilleBarTypes.SidePrairie, GrilleBarTypes.CustomBar
                Dim SpacerOverageTolerence As Single = 0.001
                For Each oGB As GrilleBar In oGBList
                    ' These are the distances of the existing bar's two ends from the infinite
                    ' line through the new bar; both under 0.001 means the two bars are collinear.
                    Dim spacerBarStartOverage As Single = (Calculate_Perpendicular_Distance(oNewGB.DrawStartX, oNewGB.DrawStartY, oNewGB.DrawEndX, oNewGB.DrawEndY, oGB.DrawStartX, oGB.DrawStartY))
                    Dim SpacerBarEndOverage As Single = (Calculate_Perpendicular_Distance(oNewGB.DrawStartX, oNewGB.DrawStartY, oNewGB.DrawEndX, oNewGB.DrawEndY, oGB.DrawEndX, oGB.DrawEndY))
                    If spacerBarStartOverage < SpacerOverageTolerence And SpacerBarEndOverage < SpacerOverageTolerence Then
                        ' Collinear bars count as duplicates only if an end of one lies on the
                        ' other. Collinear bars that are apart end to end are skipped by Continue
                        ' For.
                        If Not IsPointOnGrilleBar(oGB, New Point(oNewGB.DrawStartX, oNewGB.DrawStartY)) Then
                            If Not IsPointOnGrilleBar(oGB, New Point(oNewGB.DrawEndX, oNewGB.DrawEndY)) Then
                                If Not IsPointOnGrilleBar(oNewGB, New Point(oGB.DrawStartX, oGB.DrawStartY)) Then
                                    If Not IsPointOnGrilleBar(oNewGB, New Point(oGB.DrawEndX, oGB.DrawEndY)) Then Continue For
                                End If
                            End If
                        End If
                        Return True
                    End If
                Next
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Loads the joinery record for the glass and fills in its defaults. It can also change the
    ''' glass's questions, and it finishes by syncing the internal grille layer.
    ''' </summary>
    Private Function GetPatternJoineryType(ByVal oGlass As Glass) As JoineryInfo
        Dim aType As JoineryInfo
        aType.InternalGrilles.BarThickness = -99
        aType = GetJoineryType(oGlass)
        ' With no ladder count set, Prairie gets 1 ladder, DblPrairie gets 2, and any other
        ' pattern gets 0.
        If aType.standardLadders.LadderCount <= 0 Then
            Dim count As Integer
            Select Case aType.PatternType
                Case PatternTypes.Prairie
                    count = 1
                Case PatternTypes.DblPrairie
                    count = 2
            End Select
            aType.standardLadders.LadderCount = count
        End If

        ' This test reads the class's JoineryI rather than the new aType, so its result depends on
        ' what JoineryI held before the call.
        If JoineryI.SupportBarsValid = SupportBarsValid.StubSupports Then
            Select Case aType.SupportBarPurpose
                Case GP2.SupportBarOrientations.none
                    aType.SupportBarPurpose = GP2.SupportBarOrientations.SillOnly
            End Select
        End If

        ' When supports are optional, a "Full Supports" answer gives support bars on all
        ' components; other answers keep the loaded purpose.
        If aType.SupportBarsValid = GP2.SupportBarsValid.OptionalSupports Then
            Dim SBQuestion As Question = oGlass.Questions("Support Bars")

            If Not IsNothing(SBQuestion) AndAlso Not IsNothing(SBQuestion.CurrentAnswer) Then
                Select Case SBQuestion.CurrentAnswer.BackendName
                    Case "Full Supports"
                        aType.SupportBarPurpose = GP2.SupportBarOrientations.AllComponents
                End Select
            End If
        End If


        ' A single coping offset is copied to head, sill and side only when none of those three
        ' has its own value.
        If aType.InteriorGrilles.CopingOffset <> 0 And aType.InteriorGrilles.CopingOffsetHead = 0 And aType.InteriorGrilles.CopingOffsetSill = 0 And aType.InteriorGrilles.CopingOffsetSide = 0 Then
            aType.InteriorGrilles.CopingOffsetHead = aType.InteriorGrilles.CopingOffset
            aType.InteriorGrilles.CopingOffsetSill = aType.InteriorGrilles.CopingOffset
            aType.InteriorGrilles.CopingOffsetSide = aType.InteriorGrilles.CopingOffset
        End If
        aType.InteriorGrilles.BarThickness = Grilleapp.BarThickness

        ' The Frank pattern turns off support bars, spokes and sill support. It keeps one bar wide
        ' unless extra vertical bars are allowed.
        Select Case aType.PatternType
            Case PatternTypes.Frank
                aType.SupportBarPurpose = SupportBarOrientations.none
                aType.SupportBarsValid = SupportBarsValid.None

                aType.StandardNumberOfSpokes = 0
                aType.SpokeOptions = SpokeOptionsEnum.NA

                aType.SillSupport = False
                If Not aType.FrankSettings.AllowExtraVerticalBars Then
                    aType.FrankSettings.StandardNumWide = 1
                End If

        End Select
        ' The overall LightSpeed height offset fills head and sill only when both of those are
        ' zero.
        If aType.LightSpeedHeightOffset <> 0 And aType.LightSpeed_HeadOffset = 0 And aType.LightSpeed_SillOffset = 0 Then
            aType.LightSpeed_HeadOffset = aType.LightSpeedHeightOffset
            aType.LightSpeed_SillOffset = aType.LightSpeedHeightOffset
        End If

        Select Case oGlass.GlassShape
            Case WindowTypes.Trapezoid, _
                WindowTypes.pentagonal, _
                WindowTypes.Shield_1
                Select Case aType.SupportBarsValid
                    Case SupportBarsValid.MidBarSupport
                        ' Mid-bar supports on these shapes force "Number Wide" and "Number High"
                        ' to the "0" answer and hide both questions from the user.
                        oGlass.Questions("Number Wide").CurrentAnswer = oGlass.Questions("Number Wide").Answers("0")
                        oGlass.Questions("Number Wide").Visible = False
                        oGlass.Questions("Number High").CurrentAnswer = oGlass.Questions("Number High").Answers("0")
                        oGlass.Questions("Number High").Visible = False
                End Select
        End Select
        SyncLayerSettings(aType)
        Return aType
    End Function
    ''' <summary>
    ''' Fills the internal grille layer from the joinery's Internal fields when that layer has no
    ''' settings of its own, and copies surround settings to the interior layer.
    ''' </summary>
    Private Sub SyncLayerSettings(ByRef CustomerJoinery As GP2.JoineryInfo)
        ' And binds tighter than Or, so this runs when the layer's bar thickness is not positive
        ' and either its main coping offset is not positive or all three per-side offsets are not
        ' positive.
        If CustomerJoinery.InternalGrilles.BarThickness <= 0 And (CustomerJoinery.InternalGrilles.CopingOffset <= 0 Or CustomerJoinery.InternalGrilles.CopingOffsetHead <= 0 And CustomerJoinery.InternalGrilles.CopingOffsetSide <= 0 And CustomerJoinery.InternalGrilles.CopingOffsetSill <= 0) Then
            If CustomerJoinery.InternalBarThickness > 0 Then CustomerJoinery.InternalGrilles.BarThickness = CustomerJoinery.InternalBarThickness
            ' DrawToCutLength is copied every time this block runs; thickness and offset are
            ' copied only when their source is positive.
            CustomerJoinery.InternalGrilles.DrawToCutLength = CustomerJoinery.InternalDrawn2InsideSpacer
            If CustomerJoinery.InternalInsideSpacerOffset > 0 Then
                CustomerJoinery.InternalGrilles.CopingOffset = CustomerJoinery.InternalInsideSpacerOffset
                ' As in GetPatternJoineryType, a lone coping offset is spread to head, sill and
                ' side only when all three are zero.
                If CustomerJoinery.InternalGrilles.CopingOffset <> 0 And CustomerJoinery.InternalGrilles.CopingOffsetHead = 0 And CustomerJoinery.InternalGrilles.CopingOffsetSill = 0 And CustomerJoinery.InternalGrilles.CopingOffsetSide = 0 Then
                    CustomerJoinery.InternalGrilles.CopingOffsetHead = CustomerJoinery.InternalGrilles.CopingOffset
                    CustomerJoinery.InternalGrilles.CopingOffsetSill = CustomerJoinery.InternalGrilles.CopingOffset
                    CustomerJoinery.InternalGrilles.CopingOffsetSide = CustomerJoinery.InternalGrilles.CopingOffset
                End If
            End If
            ' Only the two start points that both enums share are mapped; any other value leaves
            ' CopingStartPoint as it was.
            Select Case CustomerJoinery.InternalSpacerOffsetPoint
                Case InternalStartPointEnum.Based_From_DaylightOpening
                    CustomerJoinery.InternalGrilles.CopingStartPoint = DivisionStartPointEnum.Based_From_DaylightOpening
                Case InternalStartPointEnum.Based_From_Glass
                    CustomerJoinery.InternalGrilles.CopingStartPoint = DivisionStartPointEnum.Based_From_Glass
            End Select
            If CustomerJoinery.InternalBarThickness_Checkrail > 0 Then CustomerJoinery.InternalGrilles.CheckRailBarThickness = CustomerJoinery.InternalBarThickness_Checkrail
        End If
        ' This runs whether or not the internal layer was filled above.
        If CustomerJoinery.SurroundSettings.HasSurround Then CustomerJoinery.InteriorGrilles.SurroundSettings = CustomerJoinery.SurroundSettings
    End Sub

    ''' <summary>
    ''' Replaces the class's pane list and the window's pane list with the reordered list, and
    ''' leaves both alone when the reorder gives Nothing.
    ''' </summary>
    Public Sub ReorderGlass(Optional ByVal ResetToOriginal As Boolean = False)
        Dim ReorderedGlassList As New GlassList
        ReorderedGlassList = ReorderGlass(glass, ResetToOriginal)
        If Not IsNothing(ReorderedGlassList) Then
            glass = ReorderedGlassList
            window.glass = ReorderedGlassList
        End If
    End Sub

    ''' <summary>
    ''' Gives the pane order to use: the original list on reset, otherwise any custom order. Without
    ''' a custom order, a two-pane list is swapped and any other list comes back unchanged.
    ''' </summary>
    Public Function ReorderGlass(ByVal FullGlassList As GlassList, Optional ByVal ResetToOriginal As Boolean = False) As GlassList
        Dim CustomOverride As GlassList
        ' The new empty list is replaced at once by OrigWindowGlassList.
        If ResetToOriginal Then
            ReorderGlass = New GlassList
            ReorderGlass = OrigWindowGlassList
            Exit Function
        End If
        CustomOverride = FullGlassList
        ' A custom reorder that gives Nothing leads to the default rule below.
        ReorderGlass = CustomReorderGlass(window, CustomOverride)
        If IsNothing(ReorderGlass) Then
            Dim grwoup As Integer = FullGlassList.Count
            ' The default for exactly two panes is to swap them, e.g. panes A,B come back as B,A
            ' in a new list.
            If grwoup = 2 Then
                ReorderGlass = New GlassList
                ReorderGlass.Add(FullGlassList(1))
                ReorderGlass.Add(FullGlassList(0))
            Else
                ReorderGlass = CustomOverride
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds perimeter and centre bars. Pass w = 0 handles horizontal choices from HorzStr ("Top",
    ''' "Bottom", "Centered"), and pass w = 1 handles vertical choices from VertStr ("Left",
    ''' "Right", "Centered"). Each chosen edge yields a bar placed inside that edge by the given
    ''' offset.
    ''' </summary>
    Private Function GetBarLocs(ByVal oGlass As Glass, _
                                ByVal oSurroundGlass As Glass, _
                                ByVal oSpacerGlass As Glass, _
                                ByVal VertStr As String, _
                                ByVal HorzStr As String, _
                                ByVal SillOffset As Single, _
                                ByVal SideOffset As Single, _
                                ByVal HeadOffset As Single) _
                                As GrillebarList

        Dim CS3D() As CompSegment
        Dim cs() As CompSegment
        Dim CS2() As CompSegment
        Dim CS4() As CompSegment
        Dim Bars As New GrillebarList
        Dim Angle As Double
        Dim StartAngle As Single
        Dim EndAngle As Single
        Dim BarCrossAngle As Single
        Dim BarCrossAngleEnd As Single
        Dim w As Integer
        Dim i As Integer
        Dim x As Integer
        Dim p As Integer
        Dim CPoints() As Point

        ' Daylight-opening and OS-frame starts both measure from the daylight-opening segments;
        ' any other start measures from the glass segments.
        Select Case JoineryI.DivisionStartPoint
            Case DivisionStartPointEnum.Based_From_DaylightOpening
                cs = GetCompSegments(oGlass.DOSegments, oGlass.GlassShape, oGlass.GlassFacing)
            Case DivisionStartPointEnum.Based_From_OS_Frame
                cs = GetCompSegments(oGlass.DOSegments, oGlass.GlassShape, oGlass.GlassFacing)
            Case Else
                cs = GetCompSegments(oGlass.GlassSegments, oGlass.GlassShape, oGlass.GlassFacing)
        End Select
        Dim Os As CompSettings
        ' Os is still at its default values here, so cs holds the segments with no offset applied.
        cs = CalcCompLengths(cs, Os)

        w = 0
        Do
            Dim BorA As Boolean

            For i = 0 To UBound(cs)
                BorA = False
                ' Pass 0 picks the sill for "Bottom" and every segment that is not a sill or a
                ' side for "Top", which includes step heads.
                If w = 0 Then
                    Select Case cs(i).Orientation
                        Case CSOrientation.Sill
                            If InStr(HorzStr, "Bottom") > 0 Then
                                BorA = True
                            End If
                        Case CSOrientation.LeftSide, CSOrientation.RightSide
                        Case Else
                            If InStr(HorzStr, "Top") > 0 Then
                                BorA = True
                            End If
                    End Select
                End If
                ' Pass 1 picks only left and right sides; sills and heads are skipped.
                If w = 1 Then
                    Select Case cs(i).Orientation
                        Case CSOrientation.Sill
                            Continue For
                        Case CSOrientation.LeftSide
                            If InStr(VertStr, "Left") > 0 Then
                                BorA = True
                            End If
                        Case CSOrientation.RightSide
                            If InStr(VertStr, "Right") > 0 Then
                                BorA = True
                            End If
                        Case Else
                            Continue For
                    End Select
                End If
                ' Only the chosen edge's offset is set, so CalcCompLengths moves just that edge.
                If BorA = True Then
                    Os.HeadO = 0
                    Os.SideO = 0
                    Os.SillO = 0
                    Select Case cs(i).Orientation
                        Case CSOrientation.Head, _
                             CSOrientation.LeftStepHead, CSOrientation.RightStepHead

                            ' With a daylight-opening end point, the offset also takes off half a
                            ' bar thickness, so the bar's edge rather than its centre line sits at
                            ' the offset.
                            If JoineryI.DivisionEndPoint = DivisionType.DaylightOpening Then
                                Os.HeadO = -JoineryI.LightSpeed_HeadOffset - HeadOffset - (Grilleapp.BarThickness / 2)
                            Else
                                Os.HeadO = -JoineryI.LightSpeed_HeadOffset - HeadOffset
                            End If
                        Case CSOrientation.LeftSide, CSOrientation.RightSide


                            If JoineryI.DivisionEndPoint = DivisionType.DaylightOpening Then
                                Os.SideO = -JoineryI.LightSpeedWidthOffset - SideOffset - (Grilleapp.BarThickness / 2)
                            Else
                                Os.SideO = -JoineryI.LightSpeedWidthOffset - SideOffset
                            End If
                        Case CSOrientation.Sill

                            If JoineryI.DivisionEndPoint = DivisionType.DaylightOpening Then
                                Os.SillO = -JoineryI.LightSpeed_SillOffset - SillOffset - (Grilleapp.BarThickness / 2)
                            Else
                                Os.SillO = -JoineryI.LightSpeed_SillOffset - SillOffset
                            End If
                    End Select
                    ' Every offset segment with the same orientation as cs(i) gets a bar. An
                    ' orientation that occurs several times therefore yields a bar from each such
                    ' segment on every matching i.
                    CS2 = CalcCompLengths(cs, Os)

                    For p = 0 To UBound(CS2)
                        If CS2(p).Orientation = cs(i).Orientation Then
                            ' Curved edges are rebuilt from the daylight-opening segments with
                            ' only the head offset, shifted by the radius difference between cs(i)
                            ' and the daylight segment at the same index.
                            If CS2(p).OSRadius > 0 Then
                                CS4 = GetCompSegments(oGlass.DOSegments, oGlass.GlassShape, oGlass.GlassFacing)
                                Dim HO As CompSettings
                                HO.HeadO = Os.HeadO

                                ' The radius shift is applied only when both segment sets have the
                                ' same count, so that index i means the same edge in both.
                                If UBound(cs) = UBound(CS4) Then
                                    If cs(i).RadSeg Is Nothing And cs(i).Seg IsNot Nothing Then
                                        cs(i).RadSeg = cs(i).Seg
                                    End If
                                    If CS4(i).RadSeg Is Nothing And CS4(i).Seg IsNot Nothing Then
                                        CS4(i).RadSeg = CS4(i).Seg
                                    End If
                                    If cs(i).RadSeg IsNot Nothing And CS4(i).RadSeg IsNot Nothing _
                                        Then _
                                        HO.HeadO += (cs(i).RadSeg.Radius - CS4(i).RadSeg.Radius)
                                End If
                                CS3D = CalcCompLengths(CS4, HO)

                                ' Any failure while building the arc bar is ignored, and that edge
                                ' then gets no curved bar.
                                Try
                                    StartAngle = GetAngle(CS3D(i).RadSeg.CenterX, CS3D(i).RadSeg.CenterY, CS3D(i).StartPoint.X, CS3D(i).StartPoint.Y)
                                    EndAngle = GetAngle(CS3D(i).RadSeg.CenterX, CS3D(i).RadSeg.CenterY, CS3D(i).EndPoint.X, CS3D(i).EndPoint.Y)
                                    ' Stain and three-quarter rectangular shapes get no curved bar
                                    ' here.
                                    If (oGlass.GlassShape = WindowTypes.Stain Or oGlass.GlassShape = WindowTypes.Threequarterrectangular) Then
                                    Else
                                        Bars.Add(oGlass.GetRadiusGrilleBar( _
                                                     CS3D(i).RadSeg.CenterX, _
                                                     CS3D(i).RadSeg.CenterY, _
                                                     CS3D(i).OSRadius, _
                                                     EndAngle, _
                                                     Grilleapp.BarThickness))
                                        ' The arc bar's drawn ends are set to the segment's end
                                        ' and start, in that reversed order.
                                        Bars(Bars.Count - 1).DrawStartX = CS3D(i).EndPoint.X
                                        Bars(Bars.Count - 1).DrawStartY = CS3D(i).EndPoint.Y
                                        Bars(Bars.Count - 1).DrawEndX = CS3D(i).StartPoint.X
                                        Bars(Bars.Count - 1).DrawEndY = CS3D(i).StartPoint.Y
                                    End If
                                Catch
                                End Try
                                CS2 = CalcCompLengths(cs, Os)
                            Else
                                ' A straight edge gives a line bar through its midpoint.
                                ' BarCrossAngle and BarCrossAngleEnd hold that midpoint's X and Y.
                                Angle = GetAngle(CS2(p).StartPoint.X, CS2(p).StartPoint.Y, CS2(p).EndPoint.X, CS2(p).EndPoint.Y)
                                BarCrossAngle = CS2(p).StartPoint.X + (CS2(p).EndPoint.X - CS2(p).StartPoint.X) / 2
                                BarCrossAngleEnd = CS2(p).StartPoint.Y + (CS2(p).EndPoint.Y - CS2(p).StartPoint.Y) / 2
                                ' Edges within 1/16 of vertical or horizontal snap to exactly PI /
                                ' 2 or 0.
                                If Abs(CS2(p).StartPoint.X - CS2(p).EndPoint.X) < (1 / 16) Then
                                    Angle = PI / 2
                                ElseIf Abs(CS2(p).StartPoint.Y - CS2(p).EndPoint.Y) < (1 / 16) Then
                                    Angle = 0
                                End If
                                Bars.Add(oGlass.GetLineGrilleBar( _
                                             BarCrossAngle, _
                                             BarCrossAngleEnd, _
                                             Angle, _
                                             Grilleapp.BarThickness))
                            End If
                        End If
                    Next
                End If
            Next i

            ' A centred bar passes through the midpoint between the midpoints of the first two
            ' straight edges of the pass: head and sill in pass 0, the two sides in pass 1.
            If (w = 0 And (InStr(HorzStr, "Centered") > 0)) Or (w = 1 And InStr(VertStr, "Centered") > 0) Then
                CPoints = New Point(1) {}
                x = -1
                For i = 0 To UBound(cs)

                    If ((w = 1 And ((cs(i).Orientation = CSOrientation.LeftSide) Or (cs(i).Orientation = CSOrientation.RightSide))) _
                         Or (w = 0 And ((cs(i).Orientation = CSOrientation.Head) Or (cs(i).Orientation = CSOrientation.Sill)))) _
                         AndAlso (cs(i).OSRadius = 0) Then
                        x = x + 1
                        ' Only the first two matching edges are kept, and the bar takes the angle
                        ' of the last edge recorded.
                        If x <= 1 Then
                            CPoints(x) = New Point
                            CPoints(x).X = cs(i).StartPoint.X + (cs(i).EndPoint.X - cs(i).StartPoint.X) / 2
                            CPoints(x).Y = cs(i).StartPoint.Y + (cs(i).EndPoint.Y - cs(i).StartPoint.Y) / 2
                            Angle = GetAngle(cs(i).StartPoint.X, cs(i).StartPoint.Y, cs(i).EndPoint.X, cs(i).EndPoint.Y)
                        End If
                    End If
                Next i
                ' Example: a head with midpoint (15,40) and a sill with midpoint (15,0) give a
                ' centred bar at (15,20). With fewer than two straight edges, no bar is added.
                If Not CPoints(0) Is Nothing And Not CPoints(1) Is Nothing Then
                    BarCrossAngle = CPoints(0).X + (CPoints(1).X - CPoints(0).X) / 2
                    BarCrossAngleEnd = CPoints(0).Y + (CPoints(1).Y - CPoints(0).Y) / 2
                    Bars.Add(oGlass.GetLineGrilleBar(BarCrossAngle, BarCrossAngleEnd, Angle, Grilleapp.BarThickness))
                End If
            End If
            ' The loop runs for w = 0 and w = 1 only.
            w = w + 1
        Loop Until w > 1

        Return Bars
    End Function

#End Region

End Class
