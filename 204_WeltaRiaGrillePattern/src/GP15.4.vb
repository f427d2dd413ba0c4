' Computes positions of the small open hub and its radius bars on fan- and octagon-with-lower
' glass, and decides which grille "Specify" questions a lite shows, locks or forces. GetRPO
' supplies the vertical hub offset for the window. GetSmallOpenHubCenterPoint uses it for the hub
' centre, and GetRadiusXLocs uses it to intersect a bar circle with the glass daylight-opening
' top. SetSpecifyVisibility first hides and unlocks every numbered question. It then turns them
' back on by shape, pattern and answer state, so each call rebuilds visibility from scratch
' instead of building on the previous pass.
Imports System.Math
Imports WeltaRia.Window
Imports WeltaRia.Interface
Imports ZALDETIA.RenderControl.CustomRender
Imports ZALDETIA.RenderControl.CustomGrille
Imports ZALDETIA.ClassLibrary
Imports ZALDETIA.WindowClassLibrary
Imports ZALDETIA.CommonLibrary

Partial Public Class GP15
    Inherits clsGrillePattern

    ''' <summary>
    ''' Returns the hub centre relative to the window origin. X comes from the glass midpoint for
    ''' fans, or from a window side for octagons. Y comes from the radius point offset plus the
    ''' joinery's centre offset. When the glass or joinery is Nothing, or the shape is neither fan
    ''' nor octagon with lower, fX and fY keep their default of 0.
    ''' </summary>
    Private Function GetSmallOpenHubCenterPoint(ByRef JoineryType As JoineryInfo, ByVal oGlass As Glass) As Point

        Dim ptCenterPoint As Point
        Dim fX, fY As Single
        Dim fHubOffset As Single

        ' Starts as BothSameHeight and only becomes Exterior or Interior when the window itself
        ' has that facing, or when a both-sides window has glass facing one way. An octagon whose
        ' facing stays unresolved matches neither inner Case, so its centre stays at 0,0.
        Dim FacingConstant As FacingTypes = FacingTypes.BothSameHeight

        fHubOffset = GetRPO()

        ' OrElse/AndAlso short-circuit here, so oGlass.GlassFacing is read only after the Nothing
        ' check.
        If window.Facing = FacingTypes.Exterior OrElse _
              (window.Facing = FacingTypes.BothSameHeight AndAlso Not IsNothing(oGlass) AndAlso oGlass.GlassFacing = FacingTypes.Exterior) Then
            FacingConstant = FacingTypes.Exterior
        ElseIf window.Facing = FacingTypes.Interior OrElse _
            (window.Facing = FacingTypes.BothSameHeight AndAlso Not IsNothing(oGlass) AndAlso oGlass.GlassFacing = FacingTypes.Interior) Then
            FacingConstant = FacingTypes.Interior
        End If

        If Not IsNothing(oGlass) AndAlso Not IsNothing(JoineryType) Then
            Select Case oGlass.GlassShape
                Case WindowTypes.FanWithLower

                    ' Horizontal centre of the glass, shifted by the window's start.
                    fX = oGlass.Width / 2 + oGlass.StartX - window.StartX
                    ' fY is first the vertical distance d from the glass DO top down to the hub
                    ' centre. Subtracting it from DOStartY again leaves window.StartY + fHubOffset
                    ' + Radius_Center_Point_Offset. For example, StartY 0, offset 40 and centre
                    ' offset 1 give 41.
                    fY = oGlass.DOStartY - window.StartY - fHubOffset - JoineryType.Radius_Center_Point_Offset
                    fY = oGlass.DOStartY - fY

                Case WindowTypes.OctagonWithLower
                    Select Case FacingConstant
                        Case FacingTypes.Exterior
                            ' Exterior facing puts the hub on the window's right side, inset by
                            ' the same two offsets that set its height.
                            fX = window.Width - fHubOffset - JoineryType.Radius_Center_Point_Offset
                            fY = oGlass.DOStartY - window.StartY - fHubOffset - JoineryType.Radius_Center_Point_Offset
                            fY = oGlass.DOStartY - fY
                        Case FacingTypes.Interior
                            ' Interior facing mirrors the exterior case, so the hub sits inset
                            ' from the window's left side.
                            fX = fHubOffset + JoineryType.Radius_Center_Point_Offset
                            fY = oGlass.DOStartY - window.StartY - fHubOffset - JoineryType.Radius_Center_Point_Offset
                            fY = oGlass.DOStartY - fY
                    End Select
            End Select

        End If

        ptCenterPoint = New Point(fX, fY)
        Return ptCenterPoint

    End Function

    ''' <summary>
    ''' Radius bar positions for the small open hub ring, using the joinery's SmallOpenHubRadius as
    ''' the circle radius.
    ''' </summary>
    Private Function GetSmallOpenHubXLocs(ByRef JoineryType As JoineryInfo, ByVal oGlass As Glass) As Single()
        GetSmallOpenHubXLocs = GetRadiusXLocs(oGlass, JoineryType, JoineryType.SmallOpenHubRadius)
    End Function

    ''' <summary>
    ''' Finds where a circle of BarRadius, centred on the hub from GetSmallOpenHubCenterPoint,
    ''' crosses the glass DO top line. Each result is the centre X ± sqrt(R² − d²), where d is the
    ''' vertical hub-to-DO-top distance. For example, R 10, d 6 and centre X 20 give 12 and 28.
    ''' Other glass shapes leave the array unassigned and return Nothing.
    ''' </summary>
    Public Function GetRadiusXLocs(ByVal oGlass As Glass, _
                                   ByRef JoineryType As JoineryInfo, _
                                   ByVal BarRadius As Single) As Single()
        Dim fRadiusXLocs() As Single
        Dim fX As Single

        ' Read once per call; GetRPO re-reads window dimensions each time it is called.
        Dim fHubOffset As Single = GetRPO()

        Select Case oGlass.GlassShape
            Case WindowTypes.FanWithLower
                ' Two crossings exist only when the radius exceeds d. Otherwise the circle stays
                ' below the DO top and the method returns Nothing, not an empty array.
                If BarRadius > oGlass.DOStartY - window.StartY - fHubOffset - JoineryType.Radius_Center_Point_Offset Then
                    ReDim fRadiusXLocs(1)

                    fX = oGlass.Width / 2 + oGlass.StartX - window.StartX - _
                        Math.Sqrt(Math.Pow(BarRadius, 2) - _
                                Math.Pow(oGlass.DOStartY - window.StartY - fHubOffset _
                                - JoineryType.Radius_Center_Point_Offset, 2))
                    fRadiusXLocs(0) = fX
                    fX = oGlass.Width / 2 + oGlass.StartX - window.StartX + _
                        Math.Sqrt(Math.Pow(BarRadius, 2) _
                                - Math.Pow(oGlass.DOStartY - window.StartY - fHubOffset _
                                - JoineryType.Radius_Center_Point_Offset, 2))
                    fRadiusXLocs(1) = fX
                End If

            Case WindowTypes.OctagonWithLower
                ' The octagon hub sits at a side, so only one crossing lies inside the glass and
                ' the array holds a single element.
                ReDim fRadiusXLocs(0)
                ' Or/And do not short-circuit, so oGlass.GlassFacing is always read here. oGlass
                ' must therefore be non-Nothing, as it already must be for the Select above.
                If window.Facing = FacingTypes.Exterior Or _
                  (window.Facing = FacingTypes.BothSameHeight And oGlass.GlassFacing = FacingTypes.Exterior) Then
                    ' The exterior hub is on the right, so the crossing lies R-dependent distance
                    ' to its left. The interior branch below moves right from a left-side hub
                    ' instead.
                    fX = window.Width - fHubOffset - JoineryType.Radius_Center_Point_Offset - _
                Math.Sqrt(Math.Pow(BarRadius, 2) - _
                          Math.Pow(oGlass.DOStartY - window.StartY - fHubOffset _
                          - JoineryType.Radius_Center_Point_Offset, 2))
                    fRadiusXLocs(0) = fX
                Else
                    fX = fHubOffset + JoineryType.Radius_Center_Point_Offset + _
                   Math.Sqrt(Math.Pow(BarRadius, 2) - _
                             Math.Pow(oGlass.DOStartY - window.StartY - fHubOffset _
                             - JoineryType.Radius_Center_Point_Offset, 2))
                    fRadiusXLocs(0) = fX
                End If

        End Select

        Return fRadiusXLocs

    End Function

    ''' <summary>
    ''' Returns the vertical radius point offset used by the hub geometry. An explicit "Frame Radius
    ''' Point Offset" dimension wins. Fan and octagon windows with lower fall back to "Frame Short
    ''' Side". Any other window without the dimension gets 0.
    ''' </summary>
    Private Function GetRPO() As Single

        Dim fRadiusPointOffset As Single

        If Not window.Dimensions("Frame Radius Point Offset") Is Nothing Then
            fRadiusPointOffset = window.Dimensions("Frame Radius Point Offset").Value

        ElseIf window.WindowType = WindowTypes.FanWithLower Or _
                window.WindowType = WindowTypes.OctagonWithLower Then
            If Not window.Dimensions("Frame Short Side") Is Nothing Then
                fRadiusPointOffset = window.Dimensions("Frame Short Side").Value
            End If
        End If

        ' For FanWithLower this always overrides whatever was read above with Height minus half
        ' the Width. For example, Height 60 and Width 40 give 40.
        If window.WindowType = WindowTypes.FanWithLower Then
            fRadiusPointOffset = window.Height - window.Width / 2
        End If

        Return fRadiusPointOffset

    End Function

    ''' <summary>
    ''' Rebuilds the visibility, lock state and forced answers of a lite's grille questions. It
    ''' starts from its current answers: division type, custom specify type, lower rectangle
    ''' pattern, radius bar count and the "bars through" flags. Lites without a "Custom Specify
    ''' Type" question only receive the initial reset of the numbered questions.
    ''' </summary>
    Private Sub SetSpecifyVisibility(ByVal oGlass As Glass)

        Dim vRadiusStarts As New GrilleBarList
        Dim i As Integer
        Dim fBarThickness As Single
        Dim qstCustomSpec As Question
        Dim joinInfo As JoineryInfo

        Dim JoineryBasicType As Boolean
        Dim sCustomSpecType As String
        Dim sDirectionSpecType As String
        Dim iNumRadius As Integer
        Dim iNumberWide As Integer
        Dim iNumberHigh As Integer
        Dim iNumCSDivisionsWide As Integer
        Dim iNumCSDivisionsHigh As Integer
        Dim bScaleProportionately As Boolean
        Dim bShowCSQuestions As Boolean
        Dim bLockBars As Boolean

        Dim WindowTypeConst As WindowTypes
        Dim answCurrent As Answer
        Dim sBackname As String

        ' GetGlassShape fills WindowTypeConst by reference; every shape-dependent branch below
        ' reads that value, not oGlass.GlassShape.
        GetGlassShape(oGlass, WindowTypeConst)

        'get joinery type for the pattern
        joinInfo = GetJoineryTypeForPattern(oGlass)

        Select Case WindowTypeConst
            Case WindowTypes.FanWithLower, WindowTypes.DoubleCircle, WindowTypes.TripleCircle, _
                WindowTypes.PentagonWithLower, WindowTypes.DiamondWithLower, _
                WindowTypes.FanWithLowerStepped, WindowTypes.OctagonWithLowerStepped, _
                WindowTypes.TrapezoidAngleSmallClipped, WindowTypes.TrapezoidAngleClipped, _
                WindowTypes.pentagonSS, WindowTypes.SemiCircleWithLower

                JoineryBasicType = True 'flag that a radius type was used in this pattern

        End Select

        fBarThickness = Grilleapp.BarThickness

        ' sCustomSpecType stays Nothing unless the division type contains "Specify". With Nothing,
        ' the pattern-question block is skipped and none of the later spec-type Case labels match.
        If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Specify") > 0 Then
            sCustomSpecType = oGlass.Questions("Custom Specify Type").CurrentStringValue
        End If

        ' Reset the vertical and horizontal bars visibility, lock
        i = 1
        ' Each loop walks the numbered questions 1, 2, 3… until the lookup returns Nothing.
        ' Everything starts hidden and unlocked, so the later loops only need to switch questions
        ' on or lock them.
        While Not oGlass.Questions("Vertical Specify " & i) Is Nothing
            oGlass.Questions("Vertical Specify " & i).Visible = False
            oGlass.Questions("Vertical Specify " & i).Locked = False
            i += 1
        End While
        i = 1
        While Not oGlass.Questions("Horizontal Specify " & i) Is Nothing
            oGlass.Questions("Horizontal Specify " & i).Visible = False
            oGlass.Questions("Horizontal Specify " & i).Locked = False
            i += 1
        End While
        i = 1
        While Not oGlass.Questions("Align Radius " & i & " with Vertical") Is Nothing
            oGlass.Questions("Align Radius " & i & " with Vertical").Visible = False
            oGlass.Questions("Align Radius " & i & " with Vertical").Locked = False
            ' Outside Specify mode, every radius is forced to align with the verticals.
            If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Specify") = 0 Then
                oGlass.Questions("Align Radius " & i & " with Vertical").CurrentAnswer = oGlass.Questions("Align Radius " & i & " with Vertical").Answers("Yes")
            End If
            i += 1
        End While

        If Not oGlass.Questions("Custom Specify Type") Is Nothing Then

            If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Specify") > 0 Then
                oGlass.Questions("Custom Specify Type").Visible = True
            Else
                oGlass.Questions("Custom Specify Type").Visible = False
            End If

            ' All answers are shown first. The hub-based answers are then hidden and re-shown only
            ' for the shapes that allow them below.
            oGlass.Questions("Custom Specify Type").Answers.ShowAllAnswers()
            oGlass.Questions("Custom Specify Type").Answers("Hub(s) Width").Visible = False


            If Not oGlass.Questions("Custom Specify Type").Answers("Outside to Outside") Is Nothing Then
                oGlass.Questions("Custom Specify Type").Answers("Outside to Outside").Visible = False
            End If

            Select Case WindowTypeConst
                Case WindowTypes.TrapezoidAngle, WindowTypes.TrapezoidAngleClipped, WindowTypes.TrapezoidAngleSmallClipped, _
                     WindowTypes.pentagonSS
                    ' For trapezoid shapes the answer list is a whitelist. The empty first Case
                    ' keeps CL-coordinate and daylight-opening answers visible. Hub and outside
                    ' answers appear only for the clipped trapezoid and pentagonSS, and every
                    ' other answer is hidden.
                    For Each answCurrent In oGlass.Questions("Custom Specify Type").Answers
                        sBackname = answCurrent.BackendName
                        Select Case sBackname


                                'for a trapezoid but not a hex, don't show answers for the outside to outside.
                            Case "CL Coordinates from OS Glass (Baseline)", "CL Coordinates from OS Unit", _
                                "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)", _
                                "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)"

                            Case "Hub(s) Width", "Outside to Outside"
                                If WindowTypeConst = WindowTypes.TrapezoidAngleClipped Or _
                                    WindowTypeConst = WindowTypes.pentagonSS Then
                                    answCurrent.Visible = True
                                End If

                            Case Else
                                answCurrent.Visible = False

                        End Select
                    Next

                    ' The lower rectangle list uses the same whitelist, minus the daylight-opening
                    ' answers. Here the hub answers appear for TrapezoidAngleClipped only.
                    If Not IsNothing(oGlass.Questions("Lower Rectangle Specify Type")) Then
                    For Each answCurrent In oGlass.Questions("Lower Rectangle Specify Type").Answers
                        sBackname = answCurrent.BackendName
                        Select Case sBackname


                            'for a trapezoid but not a hex, don't show answers for the outside to outside.
                            Case "CL Coordinates from OS Glass (Baseline)", "CL Coordinates from OS Unit", _
                                "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"

                            Case "Hub(s) Width", "Outside to Outside"
                                If WindowTypeConst = WindowTypes.TrapezoidAngleClipped Then
                                    answCurrent.Visible = True
                                End If

                            Case Else
                                answCurrent.Visible = False

                        End Select
                    Next
                    End If

                ' Radius shapes offer hub-based specifying only when at least one radius bar is
                ' requested.
                Case WindowTypes.FanWithLower, WindowTypes.DiamondWithLower, WindowTypes.FanWithLowerStepped
                    If oGlass.Questions("Number of Radius Bars").CurrentFloatValue > 0 Then
                        oGlass.Questions("Custom Specify Type").Answers("Hub(s) Width").Visible = True
                        If Not oGlass.Questions("Custom Specify Type").Answers("Outside to Outside") Is Nothing Then
                            oGlass.Questions("Custom Specify Type").Answers("Outside to Outside").Visible = True
                        End If
                    End If

                Case WindowTypes.SemiCircleWithLower, WindowTypes.PentagonWithLower, WindowTypes.OctagonWithLowerStepped
                    If oGlass.Questions("Number of Radius Bars").CurrentFloatValue > 0 Then
                        oGlass.Questions("Custom Specify Type").Answers("Hub(s) Width").Visible = True
                        If Not oGlass.Questions("Custom Specify Type").Answers("Outside to Outside") Is Nothing Then
                            oGlass.Questions("Custom Specify Type").Answers("Outside to Outside").Visible = True
                        End If
                    End If
            End Select

            ' Runs after the answer visibility is final, so it sees the final set of visible
            ' answers.
            ValidateCurrentAnswer(oGlass.Questions("Custom Specify Type"))

            ' The lower rectangle gets its own specify type only when a lower rectangle pattern is
            ' on and the top is specified by hub width or outside to outside. sCustomSpecType was
            ' read before the validation call above.
            qstCustomSpec = oGlass.Questions("Lower Rectangle Specify Type")
            If Not IsNothing(qstCustomSpec) Then
                qstCustomSpec.Visible = False
                If oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue = "Yes" Then
                    Select Case sCustomSpecType
                        Case "Hub(s) Width", "Outside to Outside"
                            qstCustomSpec.Visible = True
                    End Select
                End If
            End If

            If Not oGlass.Questions("Custom Specify Direction") Is Nothing Then  'if this lite isn't using questions for the grille, don't show

                If oGlass.Questions("Custom Specify Type").Visible Then

                    ' With a hub-based top and a visible lower rectangle type, the lower
                    ' rectangle's type decides the direction choice.
                    sDirectionSpecType = sCustomSpecType
                    If (sDirectionSpecType = "Hub(s) Width" Or sDirectionSpecType = "Outside to Outside") And _
                        oGlass.Questions("Lower Rectangle Specify Type").Visible Then
                        sDirectionSpecType = oGlass.Questions("Lower Rectangle Specify Type").CurrentStringValue
                    End If

                    ' Proportional scaling holds when a lower rectangle pattern is used. Otherwise
                    ' it holds only with radius bars on the listed shapes. FanWithLower and
                    ' TrapezoidAngleClipped hit the empty Case and stay False, as do unlisted
                    ' shapes.
                    bScaleProportionately = False
                    If oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue = "Yes" Then
                        bScaleProportionately = True
                    ElseIf oGlass.Questions("Number of Radius Bars").CurrentFloatValue > 0 Then
                        Select Case WindowTypeConst
                            Case WindowTypes.FanWithLowerStepped, WindowTypes.TrapezoidAngleSmallClipped
                                bScaleProportionately = True
                            Case WindowTypes.pentagonSS, WindowTypes.DiamondWithLower
                                bScaleProportionately = True
                            Case WindowTypes.FanWithLower, WindowTypes.TrapezoidAngleClipped
                            Case WindowTypes.PentagonWithLowerStepped, WindowTypes.HexagonWithLower
                                bScaleProportionately = True
                            Case WindowTypes.RadiusOneCorner, WindowTypes.DiamondWithLowerStepped
                                bScaleProportionately = True
                            Case WindowTypes.OctagonWithLower, WindowTypes.TrapezoidAngle
                                bScaleProportionately = True
                        End Select
                    End If

                    If Not bScaleProportionately Then 'the top can't be scaled proportionately so don't change the direction selection
                        oGlass.Questions("Custom Specify Direction").Visible = False
                    Else

                        Select Case sDirectionSpecType
                            Case "Daylight Opening", "CL Coordinates from OS Unit (Continuous)", "CL Coordinates from OS Unit", _
                                "CL Coordinates from OS Glass (Baseline)", "CL Coordinates from OS Glass (Continuous)"

                                oGlass.Questions("Custom Specify Direction").Answers.ShowAllAnswers()

                                ' The joinery can restrict the direction. In that case the
                                ' question is hidden and pinned to the single allowed answer;
                                ' otherwise the user chooses.
                                Select Case joinInfo.CustomSpecifyDirectionApplicable
                                    Case CustomSpecifyDirections.LeftToRight_BottomToTop_Only
                                        oGlass.Questions("Custom Specify Direction").Visible = False
                                        oGlass.Questions("Custom Specify Direction").CurrentAnswer = oGlass.Questions("Custom Specify Direction").Answers("Left to Right, Bottom to Top")


                                    Case CustomSpecifyDirections.LeftToRight_TopToBottom_Only
                                        oGlass.Questions("Custom Specify Direction").Visible = False
                                        oGlass.Questions("Custom Specify Direction").CurrentAnswer = oGlass.Questions("Custom Specify Direction").Answers("Left to Right, Top to Bottom")

                                    Case Else
                                        oGlass.Questions("Custom Specify Direction").Visible = True
                                End Select

                            Case Else
                                ' Any other spec type, including hub-based or Nothing, gets a
                                ' fixed direction and a hidden question. Only the top-to-bottom
                                ' daylight-opening type gets Top to Bottom; all others get Bottom
                                ' to Top.
                                If sDirectionSpecType = "Daylight Opening (Left to Right, Top to Bottom)" Then
                                    oGlass.Questions("Custom Specify Direction").Answers("Left to Right, Top to Bottom").Visible = True
                                    oGlass.Questions("Custom Specify Direction").CurrentAnswer = oGlass.Questions("Custom Specify Direction").Answers("Left to Right, Top to Bottom")
                                    oGlass.Questions("Custom Specify Direction").Visible = False
                                Else
                                    oGlass.Questions("Custom Specify Direction").CurrentAnswer = oGlass.Questions("Custom Specify Direction").Answers("Left to Right, Bottom to Top")
                                    oGlass.Questions("Custom Specify Direction").Visible = False
                                End If
                        End Select
                    End If
                Else
                    oGlass.Questions("Custom Specify Direction").Visible = False
                End If
            End If

            ' Reset these values
            GetNumberLitesWideHigh(oGlass, iNumberWide, iNumberHigh)

            iNumRadius = 0

            ' A missing radius question throws, and the empty Catch leaves iNumRadius at 0. The
            ' float answer is converted to Integer on assignment.
            Try
                iNumRadius = oGlass.Questions("Number of Radius Bars").CurrentFloatValue
            Catch
            End Try

            ' Pattern Questions
            If Not IsNothing(sCustomSpecType) Then
                Try
                    If oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue = "Yes" Then
                        Select Case WindowTypeConst
                            Case WindowTypes.FanWithLower, WindowTypes.TrapezoidAngleClipped, WindowTypes.pentagonSS, _
                                 WindowTypes.SemiCircleWithLower, WindowTypes.PentagonWithLower, WindowTypes.DiamondWithLower, _
                                 WindowTypes.FanWithLowerStepped, WindowTypes.OctagonWithLowerStepped, WindowTypes.TrapezoidAngleSmallClipped
                                ' With a lower rectangle pattern, the radius count comes from the
                                ' lites wide, not from the question. For example, 6 wide gives 5
                                ' Mod 2 = 1, so (6−2)/2 = 2; 7 wide gives 6 Mod 2 = 0, so (7−1)/2
                                ' = 3. Shapes not listed keep the question's value.
                                If (iNumberWide - 1) Mod 2 = 1 Then
                                    iNumRadius = (iNumberWide - 2) / 2
                                Else
                                    iNumRadius = (iNumberWide - 1) / 2
                                End If
                            Case WindowTypes.TrapezoidAngle
                                iNumRadius = iNumberWide - 1
                        End Select
                        ' An "Align Radius i" question is shown only if it exists, the radius
                        ' question has a current answer, and that question's i-th answer is
                        ' visible. Any exception stops the loop and leaves the remaining questions
                        ' hidden.
                        For i = 1 To iNumRadius
                            If Not oGlass.Questions("Align Radius " & i & " with Vertical") Is Nothing And Not oGlass.Questions("Number of Radius Bars").CurrentAnswer Is Nothing Then
                                If oGlass.Questions("Number of Radius Bars").Answers(i).Visible Then
                                    oGlass.Questions("Align Radius " & i & " with Vertical").Visible = True
                                End If
                            End If
                        Next i
                    End If
                Catch
                End Try
            End If

            ' Determine whether they can or should use scrolling lists for the CS Questions
            GetNumberCSQuestionsVisibleWideHigh(oGlass, iNumCSDivisionsWide, iNumCSDivisionsHigh, bShowCSQuestions)

            ' Without scrolling-list CS questions both counts become 0, so the show-and-lock loops
            ' below do nothing.
            If Not bShowCSQuestions Then
                iNumCSDivisionsWide = 0
                iNumCSDivisionsHigh = 0
            End If

            Select Case sCustomSpecType
                Case "CL Coordinates from OS Unit", "CL Coordinates from OS Glass (Baseline)", _
                    "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)", _
                    "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
                Case "Hub(s) Width", "Outside to Outside"
            End Select

            qstCustomSpec = oGlass.Questions("Lower Rectangle Specify Type")
            If Not IsNothing(qstCustomSpec) Then
                If qstCustomSpec.Visible Then
                    sCustomSpecType = qstCustomSpec.CurrentAnswer.StringValue
                End If
            End If

            Select Case sCustomSpecType
                Case "CL Coordinates from OS Unit", "CL Coordinates from OS Glass (Baseline)", _
                    "Daylight Opening", "Daylight Opening (Left to Right, Top to Bottom)", _
                    "CL Coordinates from OS Glass (Continuous)", "CL Coordinates from OS Unit (Continuous)"
                Case "Hub(s) Width", "Outside to Outside"
            End Select

            Select Case WindowTypeConst
                Case WindowTypes.TrapezoidAngleClipped


                Case WindowTypes.pentagonSS

                Case WindowTypes.DiamondWithLowerStepped

                Case WindowTypes.PentagonWithLowerStepped

                Case WindowTypes.FanWithLowerStepped

                Case WindowTypes.OctagonWithLowerStepped

                Case WindowTypes.SemiCircleWithLower

                Case WindowTypes.TrapezoidAngle

                Case WindowTypes.DoubleCircle

                Case WindowTypes.TripleCircle

                Case WindowTypes.RadiusOneCorner

                Case WindowTypes.TrapezoidAngleSmallClipped

                Case WindowTypes.DiamondWithLower

                Case WindowTypes.HexagonWithLower

            End Select

            ' The vertical lock flag is set if vertical bars are brought through. For the octagon
            ' and stepped diamond/pentagon shapes, bringing horizontal bars through also sets it,
            ' as does having no radius bars and no lower rectangle pattern. iNumRadius here may be
            ' the count derived above.
            If oGlass.Questions("Bring Vertical Bars Through").CurrentStringValue = "Yes" Then
                bLockBars = True
            Else
                If (WindowTypeConst = WindowTypes.OctagonWithLower Or _
                    WindowTypeConst = WindowTypes.DiamondWithLowerStepped Or _
                    WindowTypeConst = WindowTypes.PentagonWithLowerStepped) And _
                    oGlass.Questions("Bring Horizontal Bars Through").CurrentStringValue = "Yes" Then
                    bLockBars = True
                Else
                    If iNumRadius <= 0 And _
                        oGlass.Questions("Lower Rectangle Pattern").CurrentStringValue = "No" Then
                        bLockBars = True
                    End If
                End If
            End If

            ' Only the first iNumCSDivisionsWide vertical questions are shown; any beyond that
            ' stay hidden from the reset.
            For i = 1 To iNumCSDivisionsWide
                If Not oGlass.Questions("Vertical Specify " & i) Is Nothing Then
                    oGlass.Questions("Vertical Specify " & i).Visible = True
                    If bLockBars Then
                        oGlass.Questions("Vertical Specify " & i).Locked = True
                    End If
                End If
            Next i

            ' The horizontal lock depends only on bringing horizontal bars through, so the flag is
            ' cleared before it is re-evaluated.
            bLockBars = False
            If oGlass.Questions("Bring Horizontal Bars Through").CurrentStringValue = "Yes" Then
                bLockBars = True
            End If

            For i = 1 To iNumCSDivisionsHigh
                If Not oGlass.Questions("Horizontal Specify " & i) Is Nothing Then
                    oGlass.Questions("Horizontal Specify " & i).Visible = True
                    If bLockBars Then
                        oGlass.Questions("Horizontal Specify " & i).Locked = True
                    End If
                End If
            Next i

            ' Re-reads the top spec type, so the hub-based exit below tests the top choice, not
            ' the lower rectangle's.
            If InStr(oGlass.Questions("Grille Division Type").CurrentStringValue, "Specify") > 0 Then
                sCustomSpecType = oGlass.Questions("Custom Specify Type").CurrentStringValue
            End If

            Select Case sCustomSpecType
                Case "Hub(s) Width", "Outside to Outside"
                    ' Hub-based specifying skips the half-width locking that follows.
                    Exit Sub
            End Select

            ' For these symmetric shapes only the left half of the vertical questions stays
            ' editable, and later ones are locked. These locks add to any set by bLockBars above.
            Select Case WindowTypeConst
                Case WindowTypes.TrapezoidAngleClipped, WindowTypes.pentagonSS, WindowTypes.PentagonWithLower, _
                     WindowTypes.FanWithLower, WindowTypes.FanWithLowerStepped, WindowTypes.OctagonWithLowerStepped, _
                     WindowTypes.SemiCircleWithLower, WindowTypes.DiamondWithLower, WindowTypes.TrapezoidAngleSmallClipped, _
                     WindowTypes.DoubleCircle, WindowTypes.TripleCircle

                    For i = 1 To iNumCSDivisionsWide
                        Select Case sCustomSpecType
                            Case "CL Coordinates from OS Unit", "CL Coordinates from OS Glass (Baseline)"
                                ' The CL-coordinate types halve the lites wide. For 6 wide, i > 2
                                ' locks, so 1–2 stay editable; for 5 wide, i > 2.5 locks from 3
                                ' on.
                                If iNumberWide / 2 = CInt(iNumberWide / 2) Then
                                    If i > iNumberWide / 2 - 1 Then
                                        oGlass.Questions("Vertical Specify " & i).Locked = True
                                    End If
                                Else
                                    If i > iNumberWide / 2 Then
                                        oGlass.Questions("Vertical Specify " & i).Locked = True
                                    End If
                                End If
                            Case Else
                                ' The other types halve the question count instead. For 4
                                ' questions, i > 2 locks; for 5, i > 3 locks, so the middle
                                ' question stays editable.
                                If iNumCSDivisionsWide Mod 2 = 0 Then
                                    If i > iNumCSDivisionsWide / 2 Then
                                        oGlass.Questions("Vertical Specify " & i).Locked = True
                                    End If
                                Else
                                    If i > (iNumCSDivisionsWide + 1) / 2 Then
                                        oGlass.Questions("Vertical Specify " & i).Locked = True
                                    End If
                                End If
                        End Select
                    Next i
            End Select

        End If

    End Sub

End Class
