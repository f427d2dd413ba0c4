' Fills the glass's Vertical Specify and Horizontal Specify questions for GP15 hub patterns from
' the grille bars already drawn. SetSpecifyValues selects the hub, spoke and radius bars from
' Me.GrilleBars that overlap the DO rectangle. It drops repeated hub and spoke bars, and radius
' bars lying beyond a DO radius segment. Each remaining bar becomes X positions (hub bars,
' radius-bar crossings) and Y positions (spoke bars, radius-bar tops). The sorted positions are
' written as coordinates, continuous spans, daylight gaps or symmetric widths, depending on the
' Custom Specify Type answer. The values are then rounded by the joinery settings, and continuous
' totals are rebalanced to the glass or window size.
Imports System.Math
Imports ZALDETIA.Grille.DrawingTools
Imports ZALDETIA.OptionSettings
Imports ZALDETIA.SettingsItems
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports ZALDETIA.Services
Imports WeltaRia.GlobalDeclarations
Imports ZALDETIA.New.Window
Imports ZALDETIA.Segment
Imports ZALDETIA.CommandWrappers
Imports ZALDETIA.Grille.Custom


Partial Public Class GP15
    Inherits clsGrillePattern

    ''' <summary>
    ''' Runs in a fixed order: GetGlassShape and the DO dimension calls come first, because the
    ''' position math and the Daylight Opening cases read Window_Type, Dim_X, Dim_Y, Outside_Tr and
    ''' Bottom_Dist. Next come bar selection, the X and Y arrays, question writing and rounding.
    ''' Past the dimension setup, nothing is done when the glass has no Custom Specify Type
    ''' question.
    ''' </summary>
    Private Sub SetSpecifyValues(ByVal oGlass As Glass)
        Dim S1 As Single, S2 As Single, GB As GrilleBar, I As Integer, Y As Integer, BarCount As Single
        Dim Bottom_Dist As Single, Window_Type As WindowTypes
        Dim Radius_Bar_Offset As Single, StartDY As Boolean, SpecifyDir As String
        Dim Start_X As Single, Start_Y As Single, Dim_Y As Single, Dim_X As Single
        Dim SpecifyType As String, SpecifyQuestion As Integer
        Dim StartQuestion As Integer, S_Rad1 As Single
        Dim NumSpecify As Integer
        ' This local GrilleBars shadows the class member. Me.GrilleBars is read as the source, and
        ' the local list holds only the bars chosen for specifying.
        Dim GrilleBars As New GrilleBarList, Outside_Tr As Single, JoineryItem As JoineryInfo
        ' XValues and YValues keep a default slot at index 0, and positions are stored from index
        ' 1. The write-out loops run from 1 to UBound, so UBound is treated as the number of
        ' positions.
        Dim XValues() As Single, YValues() As Single, XVal As Integer
        Dim Width_Adjust As Single
        Dim GB2 As GrilleBar, BarFound As Boolean, FoundRadius As Boolean
        Dim Minus As Single, Minus2 As Single
        Dim Add_Value As Single
        Dim tmpRadius As Single, HubWidth As Single
        Dim SS_RadSeg1 As RadiusSegment, tmpString As String
        Dim itmpQ As Integer, QuestionVisibleNumber As Integer

        ' Radius_Bar_Offset comes from Frame Radius Point Offset when that dimension exists.
        ' Otherwise it comes from Frame Short Side, but only for the two full-spoke hub window
        ' types named here. It stays 0 when neither applies.
        If Window.Dimensions("Frame Radius Point Offset") Is Nothing = False Then
            Radius_Bar_Offset = Window.Dimensions("Frame Radius Point Offset").Value
        ElseIf (Window.WindowType = WindowTypes.CircleHubAspFullSpoke Or Window.WindowType = WindowTypes.RectangleHubAsspFullSpoke) AndAlso _
               Window.Dimensions("Frame Short Side") Is Nothing = False Then
            Radius_Bar_Offset = Window.Dimensions("Frame Short Side").Value
        End If

        'Create a list of grille bars to be specified
        GetGlassShape(oGlass, Window_Type, FacingTypes.None)

        ' StartDY is set for these hub window types only. It is read later by the centre-line
        ' test, which can drop a hub bar sitting on the DO's horizontal centre.
        Select Case Window_Type
            Case WindowTypes.CircleHubAsspSplitSpoke, WindowTypes.CircleHubAspFullSpoke, WindowTypes.CircleHubAspHalfSpoke, _
                 WindowTypes.HexagonHubAsspHalfSpoke, WindowTypes.HalfCircleHubAsspHalfSpoke, WindowTypes.HexagonHubAsspSplitSpoke, _
                 WindowTypes.TrifoilHubAsspHalfSpoke, WindowTypes.QuatrefoilHubAsspHalfSpoke, _
                 WindowTypes.OctagonHubAsspSplitSpoke, WindowTypes.TrifoilHubAspFullSpoke, WindowTypes.TrapezoidHubAspFullSpoke
                StartDY = True
        End Select

        ' JoineryItem supplies the rounding tolerance, the rounding mode and the round-from-glass
        ' switches used after the questions are written.
        JoineryItem = GetJoineryTypeForPattern(oGlass)

        'Get Adjusted DO Dimensions
        GetDOWidth(oGlass, Window, Dim_X, Outside_Tr, JoineryItem)
        ' Dim_X, Outside_Tr, Dim_Y and Bottom_Dist are read later as these two calls leave them.
        ' Outside_Tr serves as the DO span in X, and Bottom_Dist as the span in Y, in the Daylight
        ' Opening cases.
        GetDOHeight(oGlass, Window, Dim_Y, Bottom_Dist, JoineryItem)

        'Regster Distance from bottom of glass frame to DO
        Dim_Y = Dim_Y - Window.StartY
        ' From here on, Dim_X and Dim_Y are offsets from the window origin. Later code rebuilds
        ' the absolute DO edge as Window.StartX + Dim_X or Window.StartY + Dim_Y. Example: StartX
        ' 2 and a DO result of 5 give Dim_X 3, and 2 + 3 is 5 again.
        Dim_X = Dim_X - Window.StartX

        ' With the lower rectangle turned off, the two half-spoke types take the full-spoke
        ' branches below. Only the local Window_Type changes; Window.WindowType keeps its value
        ' and is still tested later.
        If oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue = "No" And oGlass.Questions("Lower Rectangle Pattern").Visible = True Then
            'Changed the window type to full to eliminate the lower rectangle codes
            Select Case Window_Type
                Case WindowTypes.CircleHubAspHalfSpoke : Window_Type = WindowTypes.CircleHubAspFullSpoke
                Case WindowTypes.RectangleHubAspHalfSpoke : Window_Type = WindowTypes.RectangleHubAsspFullSpoke
            End Select
        End If

        'Set Bar Thickness
        Width_Adjust = Grilleapp.BarThickness

        ' Add_Value caps how many radius bars may add X positions, through the BarCount <
        ' Add_Value tests. If reading the question throws, the cap is 0 and those radius-bar
        ' branches add no X.
        Try : Add_Value = oGlass.Questions("Number of Radius Bars").CurrentFloatValue : Catch : Add_Value = 0 : End Try

        ' Everything below runs only when the glass has a Custom Specify Type question; otherwise
        ' no specify question is touched.
        If oGlass.Questions("Custom Specify Type") Is Nothing = False Then
            'Get Addition Bar Spacing Type (Only used for Bent Bars)
            SpecifyType = oGlass.Questions("Custom Specify Type").CurrentStringValue

            'Get Primary Bar Spacing Type
            SpecifyDir = GetSpecifyDirection(oGlass)

            'Find Arc Bars and Bars X-Located OnSide of Hub
            For Each GB In Me.GrilleBars
                ' Only hub, spoke and radius bars are candidates; other bar types never reach the
                ' position arrays.
                Select Case GB.GrilleBarType
                    Case GrilleBarTypes.HubBar, GrilleBarTypes.SpokeBar, GrilleBarTypes.RadiusBar
                        ' S1, S2 is the midpoint of the bar's drawn segment, used as its location
                        ' for the DO test.
                        S1 = GB.DrawStartX + (GB.DrawEndX - GB.DrawStartX) / 2
                        S2 = GB.DrawStartY + (GB.DrawEndY - GB.DrawStartY) / 2

                        ' A bar is kept when its midpoint, widened by half a bar thickness on each
                        ' side, lies inside the DO rectangle. Example: DOStartX 10, thickness 1
                        ' and midpoint X 9.6 pass, because 9.6 + 0.5 > 10.
                        If S1 + Width_Adjust / 2! > oGlass.DOStartX And _
                             S1 - Width_Adjust / 2! < oGlass.DOStartX + oGlass.DOWidth And _
                             S2 + Width_Adjust / 2! > oGlass.DOStartY And _
                             S2 - Width_Adjust / 2! < oGlass.DOStartY + oGlass.DOHeight Then
                            ' Scans the bars already accepted for a same-type bar at the same
                            ' place. A match sets FoundRadius, so one location is not specified
                            ' twice.
                            FoundRadius = False
                            For Each GB2 In GrilleBars
                                If GB2.GrilleBarType = GB.GrilleBarType Then
                                    Select Case GB.GrilleBarType
                                        Case GrilleBarTypes.SpokeBar
                                            ' Spoke bars match when their DrawStartY values differ
                                            ' by less than one bar thickness. Continue For moves
                                            ' on to the next accepted bar.
                                            If (GB.DrawStartY + Width_Adjust > GB2.DrawStartY And _
                                                GB.DrawStartY - Width_Adjust < GB2.DrawStartY) = False Then Continue For
                                        Case GrilleBarTypes.HubBar
                                            ' Hub bars match when their DrawStartX values differ
                                            ' by less than one bar thickness.
                                            If (GB.DrawStartX + Width_Adjust > GB2.DrawStartX And _
                                                GB.DrawStartX - Width_Adjust < GB2.DrawStartX) = False Then Continue For
                                        ' Radius bars never count as duplicates here, so every
                                        ' radius bar overlapping the DO is kept at this stage.
                                        Case Else
                                            Continue For
                                    End Select
                                    FoundRadius = True
                                    Exit For
                                End If
                            Next
                            ' A hub bar within 0.03125 of the DO's horizontal centre is the centre
                            ' line. For StartDY types with Number Wide hidden, it is kept for
                            ' Split, Closed and Solid hubs and skipped for any other hub type.
                            If GB.GrilleBarType = GrilleBarTypes.HubBar AndAlso Math.Abs(GB.DrawStartX - (oGlass.DOStartX + oGlass.DOWidth / 2)) <= 0.03125 Then
                                If StartDY = True AndAlso oGlass.Questions("Number Wide").Visible = False Then
                                    'Hub Attachment cannot occur if the Hub is in the middle of a Split Spoke location
                                    Select Case oGlass.Questions("Hub Type").CurrentStringValue
                                        Case "Split Hub" 'Do Nothing
                                        Case "Closed Hub", "Solid Hub" 'Do Nothing, code will handle OK
                                        Case Else : FoundRadius = True  'Skip as this is the center line
                                    End Select
                                End If
                            End If
                            ' Continue For here moves to the next bar of Me.GrilleBars. Only bars
                            ' that pass every test are added to the local list.
                            If FoundRadius Then Continue For Else GrilleBars.Add(GB)
                        End If
                End Select
            Next
            ' Radius bars beyond a DO arc are gathered first and removed in a separate pass, after
            ' this scan of the local list ends.
            Dim RadiusBars As New GrilleBarList
            'Gather all radius bars lying outside a radius segment of the daylight opening
            For Each GB In GrilleBars
                If GB.GrilleBarType = GrilleBarTypes.RadiusBar Then
                    For Each seg As ISegment In oGlass.DOSegments
                        ' Only radius-type DO segments are tested. A radius bar is removed if it
                        ' lies beyond any one of them.
                        If seg.SegmentType = SegmentTypes.Radius Then
                            Dim rSeg As RadiusSegment = CType(seg, RadiusSegment)
                            ' The angle and the distance of the bar's centre, measured from the
                            ' arc's centre, decide whether the bar lies outside that arc.
                            Dim angleToBar As Double = GetAngle(rSeg.CenterX, rSeg.CenterY, GB.CenterX, GB.CenterY)
                            Dim radiusToBar As Double = Sqrt((GB.CenterX - rSeg.CenterX) ^ 2 + (GB.CenterY - rSeg.CenterY) ^ 2)
                            Dim SA As Double = rSeg.StartAngle
                            Dim EA As Double = rSeg.EndAngle
                            ' When the arc starts below zero and the bar's angle is above PI, SA
                            ' is shifted by a full turn so both angles are compared in the same
                            ' range. Example: a StartAngle of -0.5 becomes about 5.78 for a bar at
                            ' angle 6.0.
                            If rSeg.StartAngle < 0 AndAlso angleToBar > PI Then SA += (PI * 2)
                            ' EndAngle is added to StartAngle as a sweep. The bar is outside when
                            ' its angle falls within that sweep and its distance is greater than
                            ' the arc radius; one matching segment is enough.
                            If angleToBar >= SA And angleToBar <= SA + EA AndAlso radiusToBar > rSeg.Radius Then
                                RadiusBars.Add(GB)
                                Exit For
                            End If
                        End If
                    Next
                End If
            Next

            'Remove these radius bars from the list
            For Each GB In RadiusBars
                GrilleBars.Remove(GB)
            Next

            'Assign values to each bar location
            Y = 1
            ' Y and XVal are the next free index of each array. BarCount counts the radius bars
            ' that have added X positions, for the Add_Value cap.
            XVal = 1
            BarCount = 0
            ' ReDim to 0 leaves a single default slot at index 0, which the write-out loops skip.
            ReDim YValues(0)
            ReDim XValues(0)
            For Each GB In GrilleBars
                Select Case GB.GrilleBarType
                    Case GrilleBarTypes.SpokeBar
                        ' Each spoke bar contributes its DrawStartY as a horizontal bar position.
                        ReDim Preserve YValues(Y)
                        YValues(Y) = GB.DrawStartY
                        Y += 1
                    Case GrilleBarTypes.HubBar
                        Select Case Window_Type
                            Case WindowTypes.CircleHubAspHalfSpoke, WindowTypes.HexagonHubAsspHalfSpoke, _
                                 WindowTypes.QuatrefoilHubAsspHalfSpoke, WindowTypes.TrapezoidHubAspFullSpoke
                                ' For these types, only hub bars left of the DO centre by more
                                ' than half a thickness are taken, and each also adds its mirror
                                ' about the window's vertical centre. Example: window at 0 with
                                ' width 40 and a bar at 10 adds 10 and 30.
                                If GB.DrawStartX < oGlass.DOStartX + oGlass.DOWidth / 2 - Grilleapp.BarThickness / 2 Then
                                    ReDim Preserve XValues(XVal + 1)
                                    XValues(XVal) = GB.DrawStartX
                                    XVal += 1
                                    XValues(XVal) = Window.StartX + Window.Width - (GB.DrawStartX - Window.StartX)
                                    XVal += 1
                                ElseIf Math.Abs(GB.DrawStartX - (oGlass.DOStartX + oGlass.DOWidth / 2)) <= Grilleapp.BarThickness Then
                                    If GB.StartTouch = True Then
                                        ReDim Preserve XValues(XVal)
                                        XValues(XVal) = GB.DrawStartX
                                        XVal += 1
                                    End If
                                End If
                            Case WindowTypes.HalfCircleHubAsspHalfSpoke, WindowTypes.TrifoilHubAsspHalfSpoke
                                'get left most X hub location
                                ReDim Preserve XValues(XVal)
                                ' Each hub bar adds its DrawStartX, with no mirroring.
                                XValues(XVal) = GB.DrawStartX
                                XVal += 1
                            Case WindowTypes.CircleHubAsspSplitSpoke, WindowTypes.HexagonHubAsspSplitSpoke, WindowTypes.OctagonHubAsspSplitSpoke
                                ' Split-spoke types add the hub bar's right end (DrawEndX), and
                                ' only when Number of Radius Bars is above 0.
                                If Add_Value > 0 Then
                                    'Get right most X hub location
                                    ReDim Preserve XValues(XVal)
                                    XValues(XVal) = GB.DrawEndX
                                    XVal += 1
                                End If
                            Case Else
                                ' Hub bars in other window types add their DrawStartX.
                                ReDim Preserve XValues(XVal)
                                XValues(XVal) = GB.DrawStartX
                                XVal += 1
                        End Select
                    Case GrilleBarTypes.RadiusBar 'offset segment applies to spoke bars that go beyond the hub bar before cutting

                        'Get Radius offset
                        Select Case Window_Type
                            ' For these types the radius bar is handled fully here. Both branches
                            ' end with Continue For, so the centre-point code after the Select is
                            ' never reached.
                            Case WindowTypes.CircleHubAspFullSpoke, WindowTypes.HexagonHubAsspHalfSpoke, _
                                 WindowTypes.HalfCircleHubAsspHalfSpoke, WindowTypes.TrifoilHubAsspHalfSpoke, _
                                 WindowTypes.QuatrefoilHubAsspHalfSpoke

                                ' BarFound becomes True when the bar has a radius segment whose
                                ' centre is 0.03125 or more away from the bar's own centre in X or
                                ' Y. Segments concentric with the bar do not count.
                                BarFound = False
                                For Each ss As ISegment In GB.GrilleBarSegments
                                    If ss.SegmentType = SegmentTypes.Radius Then
                                        BarFound = True
                                        'Skip SS Rad bars that are in the Arch location
                                        If Math.Abs(GB.CenterX - CType(ss, RadiusSegment).CenterX) < 0.03125 AndAlso _
                                            Math.Abs(GB.CenterY - CType(ss, RadiusSegment).CenterY) < 0.03125 Then BarFound = False
                                        If BarFound = True Then Exit For
                                    End If
                                Next
                                ' With such a segment, the X comes from the bar's paired arcs.
                                ' Without one, the Else branch uses the bar's own circle.
                                If BarFound = True Then
                                    ' Only radius bars centred within a bar thickness of the
                                    ' window's vertical centre line are used, up to Add_Value of
                                    ' them.
                                    If Math.Abs(GB.CenterX - Window.StartX - Window.Width / 2) <= Grilleapp.BarThickness Then
                                        If BarCount < Add_Value Then
                                            ' The X crossing is computed only when Lower Rectangle
                                            ' Pattern is No; otherwise this bar can add only the Y
                                            ' below.
                                            If oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue = "No" Then
                                                'Determine radius for each arc segment and call centerpoint of circle for each radius bar location
                                                Dim Temp_Ans(1) As RadiusSegment
                                                For Each SS_RG As ISegment In GB.GrilleBarSegments
                                                    If SS_RG.SegmentType = SegmentTypes.Radius Then
                                                        SS_RadSeg1 = CType(SS_RG, RadiusSegment)
                                                        ' Picks radius segments that start past PI/2 and end
                                                        ' past PI/2. The first one found fills slot 0, and
                                                        ' each later one overwrites slot 1.
                                                        If SS_RadSeg1.StartAngle > PI / 2 And SS_RadSeg1.StartAngle + SS_RadSeg1.EndAngle > PI / 2 Then
                                                            If Temp_Ans(0) Is Nothing Then : Temp_Ans(0) = SS_RG : Else : Temp_Ans(1) = SS_RG : End If
                                                        End If
                                                    End If
                                                Next
                                                'Since the code will always be searching from bottom to top, the SS Arc that occurs first will be stored in the zero slot
                                                If Temp_Ans(0) Is Nothing = False And Temp_Ans(1) Is Nothing = False Then
                                                    Dim RbarRadius As Single
                                                    ' RbarRadius is the mean of the two arc radii.
                                                    ' Example: radii 20 and 18 give 20 - 2/2 = 19.
                                                    RbarRadius = Temp_Ans(0).Radius - (Temp_Ans(0).Radius - Temp_Ans(1).Radius) / 2
                                                    ReDim Preserve XValues(XVal + 1) '<--Add two locations
                                                    ' Left crossing of that circle with the height line
                                                    ' Window.StartY + Dim_Y, computed as cx - sqrt(r^2 -
                                                    ' dy^2). Example: cx 20, r 19 and dy 11.4 give 20 -
                                                    ' 15.2 = 4.8, and the next step mirrors it to 35.2
                                                    ' for a window at 0 with width 40.
                                                    XValues(XVal) = CType(Temp_Ans(0), RadiusSegment).CenterX - Sqrt(RbarRadius ^ 2 - (Window.StartY + Dim_Y - CType(Temp_Ans(0), RadiusSegment).CenterY) ^ 2)
                                                    XVal += 1
                                                    XValues(XVal) = Window.StartX + Window.Width - (XValues(XVal - 1) - Window.StartX)
                                                    XVal += 1
                                                    BarCount += 1
                                                End If
                                            End If
                                            ' The four half-spoke types also take the top of the
                                            ' radius bar (CenterY + Radius) as a Y position. This
                                            ' happens even when no X pair was added.
                                            Select Case Window_Type
                                                Case WindowTypes.HexagonHubAsspHalfSpoke, WindowTypes.HalfCircleHubAsspHalfSpoke, WindowTypes.TrifoilHubAsspHalfSpoke, WindowTypes.QuatrefoilHubAsspHalfSpoke
                                                    'Get top most Y hub location
                                                    ReDim Preserve YValues(Y)
                                                    YValues(Y) = GB.CenterY + GB.Radius
                                                    Y += 1
                                            End Select
                                        End If
                                    End If
                                    ' Skips the centre-point code that follows the window-type
                                    ' Select.
                                    Continue For
                                Else
                                    'Handle Radius Bars at the center location
                                    If Math.Abs(GB.CenterX - Window.StartX - Window.Width / 2) < 0.0001 Then
                                        ' Radius bars without an off-centre segment are handled
                                        ' here when centred within 0.0001 of the window's vertical
                                        ' line, again capped by Add_Value.
                                        If BarCount < Add_Value Then
                                            If oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue = "No" Then
                                                ReDim Preserve XValues(XVal + 1)
                                                ' Crossings of the bar's own circle with the DO
                                                ' height line lie at centre ± sqrt(|r^2 - dy^2|);
                                                ' Abs keeps Sqrt's argument non-negative. Example: r
                                                ' 10 and dy 6 give centre ± 8.
                                                XValues(XVal) = Window.StartX + Window.Width / 2 - Sqrt(Abs(GB.Radius ^ 2 - (Window.StartY + Dim_Y - GB.CenterY) ^ 2))
                                                XVal += 1
                                                XValues(XVal) = Window.StartX + Window.Width / 2 + Sqrt(Abs(GB.Radius ^ 2 - (Window.StartY + Dim_Y - GB.CenterY) ^ 2))
                                                XVal += 1
                                                BarCount += 1
                                            ElseIf Window.WindowType = WindowTypes.CircleHubAspFullHalfRadiusSpoke AndAlso _
                                               oGlass.Questions("Additional Rectangle Options") Is Nothing = False AndAlso _
                                                oGlass.Questions("Additional Rectangle Options").Visible = True AndAlso _
                                                InStr(oGlass.Questions("Additional Rectangle Options").CurrentStringValue, "Perim") > 0 Then
                                                'Find the bottomost horizontal bar from the Hub that is NOT in the perimeter
                                                Dim lowY As Single = -1
                                                ' For the half-radius-spoke window type with a Perim
                                                ' rectangle option, the largest spoke-bar DrawStartY
                                                ' is used as the crossing height in place of the DO
                                                ' height line.
                                                For Each GB2 In GrilleBars
                                                    If GB2.GrilleBarType = GrilleBarTypes.SpokeBar Then
                                                        If GB2.DrawStartY > lowY Then lowY = GB2.DrawStartY
                                                    End If
                                                Next
                                                ' lowY stays -1 when no spoke bar exists, and no X
                                                ' positions are added then.
                                                If lowY > 0 Then
                                                    'Treat the radius bar as a full SS radius bar that starts at the bottom-most SS bar
                                                    ReDim Preserve XValues(XVal + 1)
                                                    ' Same crossing formula as above, measured at lowY
                                                    ' instead of the DO height.
                                                    XValues(XVal) = Window.StartX + Window.Width / 2 - Sqrt(Abs(GB.Radius ^ 2 - (lowY - GB.CenterY) ^ 2))
                                                    XVal += 1
                                                    XValues(XVal) = Window.StartX + Window.Width / 2 + Sqrt(Abs(GB.Radius ^ 2 - (lowY - GB.CenterY) ^ 2))
                                                    XVal += 1
                                                    BarCount += 1
                                                End If
                                            End If
                                            Select Case Window_Type
                                                Case WindowTypes.HexagonHubAsspHalfSpoke, WindowTypes.HalfCircleHubAsspHalfSpoke, WindowTypes.TrifoilHubAsspHalfSpoke, WindowTypes.QuatrefoilHubAsspHalfSpoke
                                                    'Get top most Y hub location
                                                    ReDim Preserve YValues(Y)
                                                    YValues(Y) = GB.CenterY + GB.Radius
                                                    Y += 1
                                            End Select
                                        End If
                                    End If
                                    Continue For
                                End If
                            ' Adds only a Y: the height where the bar's circle crosses the
                            ' vertical DO edge chosen by facing.
                            Case WindowTypes.RectangleHubAspHalfSpoke
                                'Get top most Y hub location
                                ReDim Preserve YValues(Y)
                                ' LeftHand measures from the right DO edge (Window.StartX + Dim_X
                                ' + Outside_Tr), any other facing from the left edge. Because the
                                ' distance is squared, its sign does not matter.
                                If Me.Window.Facing = FacingTypes.LeftHand Then
                                    YValues(Y) = GB.CenterY + Sqrt(GB.Radius ^ 2 - (GB.CenterX - Window.StartX - Dim_X - Outside_Tr) ^ 2)
                                Else
                                    YValues(Y) = GB.CenterY + Sqrt(GB.Radius ^ 2 - (Window.StartX + Dim_X - GB.CenterX) ^ 2)
                                End If
                                Y += 1
                                Continue For
                            ' Full-spoke rectangle, triangle and octagon hubs add one Y per radius
                            ' bar, and one X when a crossing is found. Window.Facing picks the
                            ' left or right side.
                            Case WindowTypes.RectangleHubAsspFullSpoke, WindowTypes.TriangleHubAsspFullSpoke, WindowTypes.OctagonHubAsspFullSpoke
                                'Determine radius for each arc segment and call centerpoint of circle for each radius bar location
                                'No longer does lower bar touch hub for triangle hub applications
                                ReDim Preserve XValues(XVal) '<--Add one location
                                ' Both arrays are grown by one slot before the value is known.
                                ' XVal advances only when an X is actually written, while Y always
                                ' advances below.
                                ReDim Preserve YValues(Y) '<--Add one location
                                ' Same off-centre radius-segment test as in the half-spoke branch.
                                BarFound = False
                                For Each SS_RG As ISegment In GB.GrilleBarSegments
                                    If SS_RG.SegmentType = SegmentTypes.Radius Then
                                        BarFound = True
                                        'Skip SS Rad bars that are in the Arch location
                                        If Math.Abs(GB.CenterX - CType(SS_RG, RadiusSegment).CenterX) < 0.03125 AndAlso _
                                            Math.Abs(GB.CenterY - CType(SS_RG, RadiusSegment).CenterY) < 0.03125 Then BarFound = False
                                        If BarFound = True Then Exit For
                                    End If
                                Next
                                If BarFound = True Then
                                    If oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue = "No" Then
                                        Dim Temp_Ans(1) As RadiusSegment
                                        For Each SS_RG As ISegment In GB.GrilleBarSegments
                                            If SS_RG.SegmentType = SegmentTypes.Radius Then
                                                SS_RadSeg1 = CType(SS_RG, RadiusSegment)
                                                ' LeftHand keeps segments starting past 92 degrees;
                                                ' RightHand keeps segments starting and ending
                                                ' before 88 degrees. Segments starting within 2
                                                ' degrees of PI/2 are therefore never picked.
                                                If Window.Facing = FacingTypes.LeftHand And _
                                                     (SS_RadSeg1.StartAngle > (92 / 180) * PI And _
                                                     SS_RadSeg1.StartAngle + SS_RadSeg1.EndAngle > PI / 2) Then
                                                    If Temp_Ans(0) Is Nothing Then : Temp_Ans(0) = SS_RG : Else : Temp_Ans(1) = SS_RG : End If
                                                ElseIf Window.Facing = FacingTypes.RightHand And _
                                                     (SS_RadSeg1.StartAngle < (88 / 180) * PI And _
                                                     SS_RadSeg1.StartAngle + SS_RadSeg1.EndAngle < (88 / 180) * PI) Then
                                                    If Temp_Ans(0) Is Nothing Then : Temp_Ans(0) = SS_RG : Else : Temp_Ans(1) = SS_RG : End If
                                                End If
                                            End If
                                        Next
                                        'Since the code will always be searching from bottom to top, the SS Arc that occurs first will be stored in the zero slot
                                        If Temp_Ans(0) Is Nothing = False And Temp_Ans(1) Is Nothing = False Then
                                            Dim RbarRadius As Single
                                            ' Mean radius of the two arcs, as above. The crossing
                                            ' is taken on the circle's left side for LeftHand and
                                            ' on its right side otherwise.
                                            RbarRadius = Temp_Ans(0).Radius - (Temp_Ans(0).Radius - Temp_Ans(1).Radius) / 2
                                            ReDim Preserve XValues(XVal)
                                            If Window.Facing = FacingTypes.LeftHand Then
                                                XValues(XVal) = CType(Temp_Ans(0), RadiusSegment).CenterX - Sqrt(RbarRadius ^ 2 - (Window.StartY + Dim_Y - CType(Temp_Ans(0), RadiusSegment).CenterY) ^ 2)
                                            Else
                                                XValues(XVal) = CType(Temp_Ans(0), RadiusSegment).CenterX + Sqrt(RbarRadius ^ 2 - (Window.StartY + Dim_Y - CType(Temp_Ans(0), RadiusSegment).CenterY) ^ 2)
                                            End If
                                            XVal += 1
                                            BarCount += 1
                                        End If
                                    End If
                                Else
                                    ' Without an off-centre segment, the bar's own circle is
                                    ' crossed with the DO height line. The expression equals
                                    ' (Window.StartY + Dim_Y) - CenterY.
                                    If Window.Facing = FacingTypes.LeftHand Then
                                        XValues(XVal) = GB.CenterX - Sqrt(GB.Radius ^ 2 - (Window.StartY - GB.CenterY + Dim_Y) ^ 2)
                                    Else
                                        XValues(XVal) = GB.CenterX + Sqrt(GB.Radius ^ 2 - (Window.StartY - GB.CenterY + Dim_Y) ^ 2)
                                    End If
                                    XVal += 1
                                End If
                                ' The Y is the crossing with the vertical DO edge, as in the
                                ' half-spoke rectangle case.
                                If Window.Facing = FacingTypes.LeftHand Then
                                    YValues(Y) = GB.CenterY + Sqrt(GB.Radius ^ 2 - (GB.CenterX - Window.StartX - Dim_X - Outside_Tr) ^ 2)
                                Else
                                    YValues(Y) = GB.CenterY + Sqrt(GB.Radius ^ 2 - (Window.StartX + Dim_X - GB.CenterX) ^ 2)
                                End If
                                Y += 1
                                Continue For
                            ' Split-spoke types fall through to the centre-point code after this
                            ' Select.
                            Case WindowTypes.CircleHubAsspSplitSpoke, WindowTypes.HexagonHubAsspSplitSpoke, WindowTypes.OctagonHubAsspSplitSpoke
                                'Handled below
                            Case Else
                                ' Radius bars in any other window type add nothing.
                                Continue For
                        End Select

                        'Get center point for all radius bars
                        If Math.Abs(Window.StartX + Window.Width / 2 - GB.CenterX) < 0.03125 And _
                             Math.Abs(Window.StartY + Window.Height / 2 - GB.CenterY) < 0.03125 Then
                            ' Reached only when the bar's centre is within 0.03125 of the window
                            ' centre on both axes. BarFound is reused to mean that the Radius Bar
                            ' Type answer is Elliptical.
                            BarFound = False
                            If IsNothing(oGlass.Questions("Radius Bar Type")) = False Then
                                If oGlass.Questions("Radius Bar Type").CurrentStringValue = "Elliptical" Then BarFound = True
                            End If
                            If BarFound = True Then
                                Dim SS_RadSegLeft As RadiusSegment, SS_RadSegRight As RadiusSegment
                                For Each SS_RG As ISegment In GB.GrilleBarSegments
                                    If SS_RG.SegmentType = SegmentTypes.Radius Then
                                        SS_RadSeg1 = CType(SS_RG, RadiusSegment)
                                        ' The left segment starts and ends between PI/2 and the
                                        ' literal upper bound. The right segment starts between 0
                                        ' and PI and ends between PI/2 and PI. The last matching
                                        ' segment of each kind is the one kept.
                                        If SS_RadSeg1.StartAngle > PI / 2 And SS_RadSeg1.StartAngle < 4.71238898038469 And _
                                             SS_RadSeg1.StartAngle + SS_RadSeg1.EndAngle > PI / 2 And _
                                             SS_RadSeg1.StartAngle + SS_RadSeg1.EndAngle < 4.71238898038469 Then
                                            SS_RadSegLeft = CType(SS_RG, RadiusSegment)
                                        ElseIf SS_RadSeg1.StartAngle > 0 And SS_RadSeg1.StartAngle < PI And _
                                             SS_RadSeg1.StartAngle + SS_RadSeg1.EndAngle > PI / 2 And _
                                             SS_RadSeg1.StartAngle + SS_RadSeg1.EndAngle < PI Then
                                            SS_RadSegRight = CType(SS_RG, RadiusSegment)
                                        End If
                                    End If
                                Next
                                If SS_RadSegLeft Is Nothing = False Then
                                    'Get radius plus half the bar thickness
                                    tmpRadius = SS_RadSegLeft.Radius + Grilleapp.BarThickness / 2
                                    ReDim Preserve XValues(XVal + 1) '<--Add two locations
                                    ' X is the outer edge of the left arc, centre minus (radius +
                                    ' half thickness), mirrored about the window's vertical
                                    ' centre. Example: centre 20, radius 10 and thickness 1 give
                                    ' 9.5, and 30.5 for a window at 0 with width 40.
                                    XValues(XVal) = SS_RadSegLeft.CenterX - tmpRadius
                                    XValues(XVal + 1) = Window.StartX + Window.Width - (XValues(XVal) - Window.StartX)
                                    XVal += 2
                                    BarCount += 1
                                End If
                                If SS_RadSegRight Is Nothing = False Then
                                    'Get radius minus half the bar thickness
                                    tmpRadius = SS_RadSegRight.Radius - Grilleapp.BarThickness / 2
                                    ReDim Preserve YValues(Y + 1) '<--Add two locations
                                    ' Y is the right arc's centre plus (radius - half thickness),
                                    ' mirrored about the window's horizontal centre. Example:
                                    ' centre 20, radius 10, thickness 1 and a window at 0 with
                                    ' height 40 give 29.5 and 10.5.
                                    YValues(Y) = SS_RadSegRight.CenterY + tmpRadius
                                    YValues(Y + 1) = Window.StartY + Window.Height - (YValues(Y) - Window.StartY)
                                    Y += 2
                                End If
                            Else
                                ' Non-elliptical bars add the points one radius left and right of
                                ' the window centre. Example: a window at 0 with width 40 and
                                ' radius 8 gives 12 and 28.
                                ReDim Preserve XValues(XVal + 1) '<--Add two locations
                                XValues(XVal) = Window.StartX + Window.Width / 2 - GB.Radius
                                XVal += 1
                                XValues(XVal) = Window.StartX + Window.Width / 2 + GB.Radius
                                XVal += 1
                            End If
                        End If
                End Select
            Next

            ' Closed and Solid hubs may need an extra X at the glass's horizontal centre.
            If oGlass.Questions("Hub Type").CurrentStringValue = "Closed Hub" OrElse oGlass.Questions("Hub Type").CurrentStringValue = "Solid Hub" Then
                Select Case Window_Type
                    Case WindowTypes.CircleHubAspFullSpoke, WindowTypes.CircleHubAspHalfSpoke, _
                            WindowTypes.HexagonHubAsspHalfSpoke, WindowTypes.HalfCircleHubAsspHalfSpoke, _
                            WindowTypes.TrifoilHubAsspHalfSpoke, WindowTypes.QuatrefoilHubAsspHalfSpoke, _
                            WindowTypes.TrifoilHubAspFullSpoke, WindowTypes.TrapezoidHubAspFullSpoke
                        'Make sure that any Specify of Left Rect Bar in Half Applications does NOT touch the Hub Bar at center location
                        If oGlass.Questions("Number of Spokes").CurrentFloatValue Mod 2 = 0 Then 'Even Number of S.P
                            ' With an even spoke count, the glass centre is added unless some X
                            ' already lies within half a bar thickness of it.
                            BarFound = False
                            For I = 0 To UBound(XValues)
                                If Math.Abs(XValues(I) - oGlass.StartX - oGlass.Width / 2) <= Grilleapp.BarThickness / 2 Then
                                    BarFound = True
                                    Exit For
                                End If
                            Next
                            If BarFound = False Then
                                ReDim Preserve XValues(XVal)
                                XValues(XVal) = oGlass.StartX + oGlass.Width / 2
                                XVal += 1
                            End If
                        End If

                    ' Split-spoke types add the glass centre under the same nearness test, with no
                    ' spoke-count condition.
                    Case WindowTypes.CircleHubAsspSplitSpoke, WindowTypes.HexagonHubAsspSplitSpoke, _
                        WindowTypes.OctagonHubAsspSplitSpoke
                        'Handle rare instances that need to have
                        'one hub bar located in the Center of Half Circle Hub Large Bays (2 & 3 wide)
                        BarFound = False
                        For I = 0 To UBound(XValues)
                            If Math.Abs(XValues(I) - oGlass.StartX - oGlass.Width / 2) <= Grilleapp.BarThickness / 2 Then
                                BarFound = True
                                Exit For
                            End If
                        Next
                        If BarFound = False Then
                            ReDim Preserve XValues(XVal)
                            XValues(XVal) = oGlass.StartX + oGlass.Width / 2
                            XVal += 1
                        End If
                End Select
            End If

            'Remove duplicates
            RemoveDuplicates(YValues, 0.001)
            ' Both arrays are de-duplicated with a 0.001 tolerance before sorting.
            RemoveDuplicates(XValues, 0.001)

            'If Arrays are not in order then sort in ascending order
            System.Array.Sort(YValues)
            ' After the ascending sort, consecutive differences in the continuous and daylight
            ' cases are never negative.
            System.Array.Sort(XValues)

            'Assign Vertical Specify
            Select Case SpecifyType
                Case "CL Coordinates from OS Unit"
                    For I = 1 To UBound(XValues)
                        oGlass.Questions("Vertical Specify " & I).CurrentFloatValue = XValues(I) - Window.StartX
                    Next I
                ' Same, measured from the glass's left edge.
                Case "CL Coordinates from OS Glass (Baseline)"
                    For I = 1 To UBound(XValues)
                        oGlass.Questions("Vertical Specify " & I).CurrentFloatValue = XValues(I) - oGlass.StartX
                    Next I
                ' Question 1 holds the first X from the glass edge, each later question the gap
                ' from the previous X (S_Rad1), and question UBound+1 the rest to the right edge.
                ' The values sum to the glass width. Example: glass at 0 with width 40 and X 10
                ' and 30 gives 10, 20, 10; with no X, question 1 gets the width.
                Case "CL Coordinates from OS Glass (Continuous)"
                    'Added Support for continuous specify
                    If UBound(XValues) = 0 Then
                        oGlass.Questions("Vertical Specify 1").CurrentFloatValue = oGlass.Width
                    Else
                        For I = 1 To UBound(XValues)
                            StartQuestion = I
                            If I = 1 Then
                                oGlass.Questions("Vertical Specify " & StartQuestion).CurrentFloatValue = XValues(I) - oGlass.StartX
                            Else
                                oGlass.Questions("Vertical Specify " & StartQuestion).CurrentFloatValue = XValues(I) - S_Rad1
                            End If
                            If I = UBound(XValues) Then
                                oGlass.Questions("Vertical Specify " & StartQuestion + 1).CurrentFloatValue = oGlass.StartX + oGlass.Width - XValues(I)
                            End If
                            S_Rad1 = XValues(I)
                        Next I
                    End If
                ' Same continuous scheme, measured across the window instead of the glass.
                Case "CL Coordinates from OS Unit (Continuous)"
                    'Added Support for continuous specify
                    If UBound(XValues) = 0 Then
                        oGlass.Questions("Vertical Specify 1").CurrentFloatValue = Window.Width
                    Else
                        For I = 1 To UBound(XValues)
                            StartQuestion = I
                            If I = 1 Then
                                oGlass.Questions("Vertical Specify " & StartQuestion).CurrentFloatValue = XValues(I) - Window.StartX
                            Else
                                oGlass.Questions("Vertical Specify " & StartQuestion).CurrentFloatValue = XValues(I) - S_Rad1
                            End If
                            If I = UBound(XValues) Then
                                oGlass.Questions("Vertical Specify " & StartQuestion + 1).CurrentFloatValue = Window.StartX + Window.Width - XValues(I)
                            End If
                            S_Rad1 = XValues(I)
                        Next I
                    End If
                ' Daylight gaps subtract bar thickness from each span: half a thickness beside
                ' each outer bar, a full thickness between bars. Example: DO left edge 2,
                ' Outside_Tr 36, thickness 1 and X 10 and 30 give 7.5, 19, 7.5. With no X,
                ' question 1 gets Outside_Tr.
                Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)"
                    If UBound(XValues) = 0 Then
                        oGlass.Questions("Vertical Specify 1").CurrentFloatValue = Outside_Tr
                    Else
                        For I = 1 To UBound(XValues)
                            StartQuestion = I
                            If I = 1 Then
                                oGlass.Questions("Vertical Specify " & StartQuestion).CurrentFloatValue = XValues(I) - (Window.StartX + Dim_X) - Width_Adjust / 2
                            Else
                                oGlass.Questions("Vertical Specify " & StartQuestion).CurrentFloatValue = XValues(I) - S_Rad1 - Width_Adjust
                            End If
                            If I = UBound(XValues) Then
                                oGlass.Questions("Vertical Specify " & StartQuestion + 1).CurrentFloatValue = Window.StartX + Dim_X + Outside_Tr - XValues(I) - Width_Adjust / 2
                            End If
                            S_Rad1 = XValues(I)
                        Next I
                    End If
                ' Each question holds the distance across one symmetric pair of positions. Outside
                ' to Outside adds one bar thickness to each.
                Case "Hub(s) Width", "Outside to Outside"
                    HubWidth = 0
                    If SpecifyType = "Outside to Outside" Then HubWidth = Width_Adjust
                    If UBound(XValues) >= 1 Then
                        ' n/2 equals its CInt only when n is even, so an odd count takes the Else
                        ' branch and the middle X stays unpaired.
                        If UBound(XValues) / 2 = CInt(UBound(XValues) / 2) Then
                            NumSpecify = CInt(UBound(XValues) / 2)
                        Else
                            NumSpecify = CInt((UBound(XValues) - 1) / 2)
                        End If
                        'Added 2/18/08 to help to specify simmetrically
                        For I = 1 To NumSpecify
                            ' The outermost pair goes into the highest question. Example: X 5, 10,
                            ' 30, 35 gives question 2 = 35 - 5 = 30 and question 1 = 30 - 10 = 20.
                            oGlass.Questions("Vertical Specify " & NumSpecify - (I - 1)).CurrentFloatValue = XValues(UBound(XValues) - (I - 1)) - XValues(I) + HubWidth
                        Next I
                    End If
            End Select

            'Set Round Bar Location Options
            If JoineryItem.RoundBarLocationsTolerance <= 0 Then : JoineryItem.RoundBarLocationsTolerance = 0.03125 : End If

            'Check if any questions have not been changed and rebuild total X for rounding
            Minus = 0
            'In case it is needed to determine if any Custom Specify questions are visible and if so which number
            If JoineryItem.RoundBarXLocationsfromGlass = True Then
                ' When rounding from glass is on, any Vertical Changed answer containing True
                ' turns it off, so the rounding pass below runs.
                I = 1
                Do Until oGlass.Questions("Vertical Changed " & I) Is Nothing
                    If InStr(oGlass.Questions("Vertical Changed " & I).CurrentStringValue, "True") > 0 Then
                        JoineryItem.RoundBarXLocationsfromGlass = False
                        Exit Do
                    End If
                    I += 1
                Loop
            End If
            ' Rounding runs only when RoundBarXLocationsfromGlass is off. This first pass records
            ' the highest-numbered visible question and stops at the first missing number.
            If JoineryItem.RoundBarXLocationsfromGlass = False Then
                I = 1
                Do Until oGlass.Questions("Vertical Specify " & I) Is Nothing
                    If oGlass.Questions("Vertical Specify " & I).Visible = True Then
                        QuestionVisibleNumber = I
                    End If
                    I += 1
                Loop
                ' Second pass: rounds each visible question by the joinery settings and sums the
                ' results into Minus.
                I = 1
                Do Until oGlass.Questions("Vertical Specify " & I) Is Nothing
                    If oGlass.Questions("Vertical Specify " & I) Is Nothing = False Then
                        If oGlass.Questions("Vertical Specify " & I).Visible = True Then
                            ' A tolerance whose CInt is 1 or more is used as a count of decimal
                            ' places: the value is rounded to one extra place, then the string is
                            ' cut. Example: tolerance 2 turns 7.4567 into 7.457, cut to 7.45. The
                            ' default 0.03125 gives CInt 0 and uses the RoundNearest branches.
                            If CInt(JoineryItem.RoundBarLocationsTolerance) > 0 Then
                                If InStr((oGlass.Questions("Vertical Specify " & I).CurrentFloatValue), ".") > 0 Then
                                    tmpString = CStr(CDbl(oGlass.Questions("Vertical Specify " & I).CurrentFloatValue))
                                    tmpString = Math.Round(CSng(tmpString), CInt(JoineryItem.RoundBarLocationsTolerance) + 1)
                                    oGlass.Questions("Vertical Specify " & I).CurrentFloatValue = (Mid(tmpString, 1, If(InStr(tmpString, ".") > 0, InStr(tmpString, ".") + CInt(JoineryItem.RoundBarLocationsTolerance), Len(tmpString))))
                                End If
                                Minus += (oGlass.Questions("Vertical Specify " & I).CurrentFloatValue)
                            ElseIf JoineryItem.CustomSpecifyRounding = RoundEnum.RoundAllValues Then
                                ' RoundAllValues rounds every visible question with RoundNearest
                                ' at the tolerance.
                                oGlass.Questions("Vertical Specify " & I).CurrentFloatValue = RoundNearest(oGlass.Questions("Vertical Specify " & I).CurrentFloatValue, JoineryItem.RoundBarLocationsTolerance)
                                Minus += (oGlass.Questions("Vertical Specify " & I).CurrentFloatValue)
                            ElseIf JoineryItem.CustomSpecifyRounding = RoundEnum.OnlyRoundUnchangedValues Then
                                ' OnlyRoundUnchangedValues rounds only questions whose Vertical
                                ' Changed is False. For Continuous types the first and last
                                ' visible questions are left unrounded to absorb the remainder.
                                If UCase(oGlass.Questions("Vertical Changed " & I).CurrentStringValue) = UCase("False") Then
                                    If InStr(oGlass.Questions("Custom Specify Type").CurrentStringValue, "Continuous") > 0 And _
                                        (I = 1 Or I = QuestionVisibleNumber) Then
                                    Else
                                        oGlass.Questions("Vertical Specify " & I).CurrentFloatValue = RoundNearest(oGlass.Questions("Vertical Specify " & I).CurrentFloatValue, JoineryItem.RoundBarLocationsTolerance)
                                    End If
                                End If
                                Minus += (oGlass.Questions("Vertical Specify " & I).CurrentFloatValue)
                            End If
                        End If
                    End If
                    I += 1
                Loop
            End If
            'If there is a remainder and all questions have not been changed then adjust values so that the total equals the previous value
            If CInt(JoineryItem.RoundBarLocationsTolerance) = 0 Then
                ' Remainder balancing applies only to the continuous types with a CInt tolerance
                ' of 0. Minus becomes the total width minus the rounded sum.
                Select Case SpecifyType
                    Case "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
                        If Minus > 0 Then
                            Select Case SpecifyType
                                Case "CL Coordinates from OS Glass (Continuous)"
                                    Minus = oGlass.Width - Minus
                                Case "CL Coordinates from OS Unit (Continuous)"
                                    Minus = Window.Width - Minus
                            End Select
                            ' SpecifyQuestion starts at 20 and steps down while those questions
                            ' exist, stopping at the first visible one. That question is treated
                            ' as the last span.
                            SpecifyQuestion = 20
                            Do Until oGlass.Questions("Vertical Specify " & SpecifyQuestion) Is Nothing
                                If oGlass.Questions("Vertical Specify " & SpecifyQuestion).Visible = True Then Exit Do
                                SpecifyQuestion -= 1
                            Loop
                            ' When both end spans were changed, the remainder is shared evenly by
                            ' the unchanged questions up to SpecifyQuestion. Example: a remainder
                            ' of 0.3 over 3 unchanged questions adds 0.1 to each.
                            If InStr(oGlass.Questions("Vertical Changed " & 1).CurrentStringValue, "True") > 0 And InStr(oGlass.Questions("Vertical Changed " & SpecifyQuestion).CurrentStringValue, "True") > 0 And _
                                JoineryItem.CustomSpecifyRounding <> RoundEnum.RoundAllValues Then
                                Minus2 = 0
                                For I = 1 To SpecifyQuestion
                                    If InStr(oGlass.Questions("Vertical Changed " & I).CurrentStringValue, "True") = 0 Then Minus2 += 1
                                Next I
                                If Minus2 > 0 Then
                                    Minus /= Minus2
                                    For I = 1 To SpecifyQuestion
                                        If InStr(oGlass.Questions("Vertical Changed " & I).CurrentStringValue, "True") = 0 Then oGlass.Questions("Vertical Specify " & I).CurrentFloatValue += Minus
                                    Next I
                                End If
                            ElseIf (InStr(oGlass.Questions("Vertical Changed " & 1).CurrentStringValue, "True") > 0 Or _
                                    InStr(oGlass.Questions("Vertical Changed " & SpecifyQuestion).CurrentStringValue, "True") > 0) And _
                                    JoineryItem.CustomSpecifyRounding <> RoundEnum.RoundAllValues Then
                                ' When only one end was changed, the other end takes the whole
                                ' remainder.
                                If InStr(oGlass.Questions("Vertical Changed " & 1).CurrentStringValue, "True") > 0 Then
                                    oGlass.Questions("Vertical Specify " & SpecifyQuestion).CurrentFloatValue += Minus
                                Else
                                    oGlass.Questions("Vertical Specify " & 1).CurrentFloatValue += Minus
                                End If
                            Else
                                ' Otherwise, with neither end changed or with RoundAllValues, the
                                ' remainder is split between the first and last spans. Example:
                                ' width 40 and a sum of 39.9 add 0.05 to each end.
                                oGlass.Questions("Vertical Specify " & 1).CurrentFloatValue += (Minus / 2)
                                oGlass.Questions("Vertical Specify " & SpecifyQuestion).CurrentFloatValue += (Minus / 2)
                            End If
                        End If
                End Select
            End If

            'Lower Rectangle Bar requires a Lower Rectangle Bar to be specified as well from OS Glass
            If Not IsNothing(oGlass.Questions("Lower Rectangle Specify Type")) AndAlso oGlass.Questions("Lower Rectangle Specify Type").Visible = True _
               AndAlso (SpecifyType = "Hub(s) Width" OrElse SpecifyType = "Outside to Outside") Then
                ' For Hub(s) Width and Outside to Outside, a visible Lower Rectangle Specify Type
                ' answer replaces SpecifyType, for the horizontal questions only.
                SpecifyType = oGlass.Questions("Lower Rectangle Specify Type").CurrentAnswer.StringValue
            End If

            Select Case SpecifyType
                ' Bottom to Top numbers Y positions upward from the window's bottom. Otherwise
                ' numbering is reversed and measured down from the window's top. Example: with
                ' three Ys, I = 1 writes question 3.
                Case "CL Coordinates from OS Unit"
                    For I = 1 To UBound(YValues)
                        If InStr(SpecifyDir, "Bottom to Top") > 0 Then
                            oGlass.Questions("Horizontal Specify " & I).CurrentFloatValue = YValues(I) - Window.StartY
                        Else
                            itmpQ = UBound(YValues) + 1 - I
                            oGlass.Questions("Horizontal Specify " & itmpQ).CurrentFloatValue = Window.StartY + Window.Height - YValues(I)
                        End If
                    Next I
                ' Same, relative to the glass instead of the window.
                Case "CL Coordinates from OS Glass (Baseline)"
                    For I = 1 To UBound(YValues)
                        If InStr(SpecifyDir, "Bottom to Top") > 0 Then
                            oGlass.Questions("Horizontal Specify " & I).CurrentFloatValue = YValues(I) - oGlass.StartY
                        Else
                            itmpQ = UBound(YValues) + 1 - I
                            oGlass.Questions("Horizontal Specify " & itmpQ).CurrentFloatValue = oGlass.StartY + oGlass.Height - YValues(I)
                        End If
                    Next I
                Case "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
                    Select Case SpecifyType
                        Case "CL Coordinates from OS Glass (Continuous)"
                            ' Dim_X and Dim_Y are reused here as the reference size; the X work
                            ' that read them as DO offsets is already done.
                            Start_X = oGlass.StartX
                            Start_Y = oGlass.StartY
                            Dim_X = oGlass.Width
                            Dim_Y = oGlass.Height
                        Case "CL Coordinates from OS Unit (Continuous)"
                            Start_X = Window.StartX
                            Start_Y = Window.StartY
                            Dim_X = Window.Width
                            Dim_Y = Window.Height
                    End Select
                    ' With no Y, question 1 gets the full height.
                    If UBound(YValues) = 0 Then
                        oGlass.Questions("Horizontal Specify 1").CurrentFloatValue = Dim_Y
                    Else
                        For I = 1 To UBound(YValues)
                            If InStr(SpecifyDir, "Bottom to Top") > 0 Then
                                StartQuestion = I
                            Else
                                ' In reverse order, the lowest Y goes to question UBound+1, and
                                ' the top span goes to StartQuestion - 1, which is 1 at the last
                                ' step. Example: three Ys fill questions 4, 3, 2, then 1 for the
                                ' top span.
                                StartQuestion = UBound(YValues) + 2 - I
                            End If
                            If I = 1 Then
                                oGlass.Questions("Horizontal Specify " & StartQuestion).CurrentFloatValue = YValues(I) - Start_Y
                            Else
                                oGlass.Questions("Horizontal Specify " & StartQuestion).CurrentFloatValue = YValues(I) - S_Rad1
                            End If
                            If I = UBound(YValues) Then
                                If InStr(SpecifyDir, "Bottom to Top") > 0 Then
                                    oGlass.Questions("Horizontal Specify " & StartQuestion + 1).CurrentFloatValue = Start_Y + Dim_Y - YValues(I)
                                Else
                                    oGlass.Questions("Horizontal Specify " & StartQuestion - 1).CurrentFloatValue = Start_Y + Dim_Y - YValues(I)
                                End If
                            End If
                            S_Rad1 = YValues(I)
                        Next I
                    End If
                ' Daylight gaps in Y start at Window.StartY + Dim_Y over a span of Bottom_Dist,
                ' with the same thickness deductions and ordering as above. With no Y, nothing is
                ' written.
                Case "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)"
                    For I = 1 To UBound(YValues)
                        If InStr(SpecifyDir, "Bottom to Top") > 0 Then
                            StartQuestion = I
                        Else
                            StartQuestion = UBound(YValues) + 2 - I
                        End If
                        If I = 1 Then
                            oGlass.Questions("Horizontal Specify " & StartQuestion).CurrentFloatValue = YValues(I) - (Window.StartY + Dim_Y) - Width_Adjust / 2
                        Else
                            oGlass.Questions("Horizontal Specify " & StartQuestion).CurrentFloatValue = YValues(I) - S_Rad1 - Width_Adjust
                        End If
                        If I = UBound(YValues) Then
                            If InStr(SpecifyDir, "Bottom to Top") > 0 Then
                                oGlass.Questions("Horizontal Specify " & StartQuestion + 1).CurrentFloatValue = Window.StartY + Dim_Y + Bottom_Dist - YValues(I) - Width_Adjust / 2
                            Else
                                oGlass.Questions("Horizontal Specify " & StartQuestion - 1).CurrentFloatValue = Window.StartY + Dim_Y + Bottom_Dist - YValues(I) - Width_Adjust / 2
                            End If
                        End If
                        S_Rad1 = YValues(I)
                    Next I
                ' Symmetric Y widths, paired outermost first, as in the X case.
                Case "Hub(s) Width", "Outside to Outside"
                    HubWidth = 0
                    If SpecifyType = "Outside to Outside" Then HubWidth = Width_Adjust
                    If UBound(YValues) >= 1 Then
                        If UBound(YValues) / 2 = CInt(UBound(YValues) / 2) Then
                            NumSpecify = CInt(UBound(YValues) / 2)
                        Else
                            NumSpecify = CInt((UBound(YValues) - 1) / 2)
                        End If
                        'Added 2/18/08 to help to specify simmetrically
                        For I = 1 To NumSpecify
                            oGlass.Questions("Horizontal Specify " & NumSpecify - (I - 1)).CurrentFloatValue = YValues(UBound(YValues) - (I - 1)) - YValues(I) + HubWidth
                        Next I
                    End If
            End Select

            ' Same round-from-glass switch for Y, driven by the Horizontal Changed answers.
            If JoineryItem.RoundBarYLocationsfromGlass = True Then
                I = 1
                Do Until oGlass.Questions("Horizontal Changed " & I) Is Nothing
                    If InStr(oGlass.Questions("Horizontal Changed " & I).CurrentStringValue, "True") > 0 Then
                        JoineryItem.RoundBarYLocationsfromGlass = False
                        Exit Do
                    End If
                    I += 1
                Loop
            End If

            ' Minus is reset so it collects the rounded Y total.
            Minus = 0
            If JoineryItem.RoundBarYLocationsfromGlass = False Then
                I = 1
                Do Until oGlass.Questions("Horizontal Specify " & I) Is Nothing
                    If oGlass.Questions("Horizontal Specify " & I).Visible = True Then
                        QuestionVisibleNumber = I
                    End If
                    I += 1
                Loop
                I = 1
                Do Until oGlass.Questions("Horizontal Specify " & I) Is Nothing
                    If oGlass.Questions("Horizontal Specify " & I) Is Nothing = False Then
                        If oGlass.Questions("Horizontal Specify " & I).Visible = True Then
                            ' Same decimal-place cut, RoundNearest and unchanged-only rules as for
                            ' Vertical Specify.
                            If CInt(JoineryItem.RoundBarLocationsTolerance) > 0 Then
                                If InStr((oGlass.Questions("Horizontal Specify " & I).CurrentFloatValue), ".") > 0 Then
                                    tmpString = CStr(CDbl(oGlass.Questions("Horizontal Specify " & I).CurrentFloatValue))
                                    tmpString = Math.Round(CSng(tmpString), CInt(JoineryItem.RoundBarLocationsTolerance) + 1)
                                    oGlass.Questions("Horizontal Specify " & I).CurrentFloatValue = (Mid(tmpString, 1, If(InStr(tmpString, ".") > 0, InStr(tmpString, ".") + CInt(JoineryItem.RoundBarLocationsTolerance), Len(tmpString))))
                                End If
                                Minus += oGlass.Questions("Horizontal Specify " & I).CurrentFloatValue
                            ElseIf JoineryItem.CustomSpecifyRounding = RoundEnum.RoundAllValues Then
                                oGlass.Questions("Horizontal Specify " & I).CurrentFloatValue = RoundNearest(oGlass.Questions("Horizontal Specify " & I).CurrentFloatValue, JoineryItem.RoundBarLocationsTolerance)
                                Minus += oGlass.Questions("Horizontal Specify " & I).CurrentFloatValue
                            ElseIf JoineryItem.CustomSpecifyRounding = RoundEnum.OnlyRoundUnchangedValues Then
                                If UCase(oGlass.Questions("Horizontal Changed " & I).CurrentStringValue) = UCase("False") Then
                                    If InStr(oGlass.Questions("Custom Specify Type").CurrentStringValue, "Continuous") > 0 And _
                                        (I = 1 Or I = QuestionVisibleNumber) Then
                                    Else
                                        oGlass.Questions("Horizontal Specify " & I).CurrentFloatValue = RoundNearest(oGlass.Questions("Horizontal Specify " & I).CurrentFloatValue, JoineryItem.RoundBarLocationsTolerance)
                                    End If
                                End If
                                Minus += oGlass.Questions("Horizontal Specify " & I).CurrentFloatValue
                            End If
                        End If
                    End If
                    I += 1
                Loop
            End If
            'If there is a remainder and all questions have not been changed then adjust values so that the total equals the previous value
            If CInt(JoineryItem.RoundBarLocationsTolerance) = 0 Then
                ' Y balancing follows the X case against the glass or window height. Minus2 first
                ' holds that height, then the count of unchanged questions.
                Select Case SpecifyType
                    Case "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
                        If Minus > 0 Then
                            Select Case SpecifyType
                                Case "CL Coordinates from OS Glass (Continuous)"
                                    Minus2 = oGlass.Height
                                Case "CL Coordinates from OS Unit (Continuous)"
                                    Minus2 = Window.Height
                            End Select
                            Minus = Minus2 - Minus
                            SpecifyQuestion = 20
                            Do Until oGlass.Questions("Horizontal Specify " & SpecifyQuestion) Is Nothing
                                If oGlass.Questions("Horizontal Specify " & SpecifyQuestion).Visible = True Then Exit Do
                                SpecifyQuestion -= 1
                            Loop
                            ' The changed flags here are compared to "True" exactly, while the X
                            ' pass looks for "True" anywhere in the answer.
                            If oGlass.Questions("Horizontal Changed " & 1).CurrentStringValue = "True" And _
                                oGlass.Questions("Horizontal Changed " & SpecifyQuestion).CurrentStringValue = "True" And _
                                JoineryItem.CustomSpecifyRounding <> RoundEnum.RoundAllValues Then
                                Minus2 = 0
                                For I = 1 To SpecifyQuestion
                                    If oGlass.Questions("Horizontal Changed " & I).CurrentStringValue <> "True" Then Minus2 += 1
                                Next I
                                If Minus2 > 0 Then
                                    Minus /= Minus2
                                    For I = 1 To SpecifyQuestion
                                        If oGlass.Questions("Horizontal Changed " & I).CurrentStringValue <> "True" Then oGlass.Questions("Horizontal Specify " & I).CurrentFloatValue += Minus
                                    Next I
                                End If
                            ElseIf (oGlass.Questions("Horizontal Changed " & 1).CurrentStringValue = "True" Or _
                                    oGlass.Questions("Horizontal Changed " & SpecifyQuestion).CurrentStringValue = "True") And _
                                     JoineryItem.CustomSpecifyRounding <> RoundEnum.RoundAllValues Then
                                If oGlass.Questions("Horizontal Changed " & 1).CurrentStringValue = "True" Then
                                    oGlass.Questions("Horizontal Specify " & SpecifyQuestion).CurrentFloatValue += Minus
                                Else
                                    oGlass.Questions("Horizontal Specify " & 1).CurrentFloatValue += Minus
                                End If
                            Else
                                oGlass.Questions("Horizontal Specify " & 1).CurrentFloatValue += (Minus / 2)
                                oGlass.Questions("Horizontal Specify " & SpecifyQuestion).CurrentFloatValue += (Minus / 2)
                            End If
                        End If
                End Select
            End If
        End If


    End Sub

End Class
