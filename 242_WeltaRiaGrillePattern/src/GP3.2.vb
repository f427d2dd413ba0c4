' Places horizontal grille bars inside a glass, decides which grille questions and answers each
' glass shows and what values they hold, and works out the start and width of a glass once the
' LightSpeed offsets are taken off. The three methods share the inherited JoineryI settings,
' Grilleapp.BarThickness, window and the glass collection. SetVisibility writes the "Horizontal
' Bar Daylight Opening" answer on every glass, and GetHorizontalBarLoc reads it back, so bar
' positions follow whatever SetVisibility last stored. GetDOWidth stands apart and hands its
' results back through its ByRef arguments.
Option Strict Off
Option Explicit On

Imports System.Math
Imports CC = ZALDETIA.CommonLibrary.TextFacility.CompressorClass
Imports WeltaRia.DebugLogLib.BuildLogClass

Partial Public Class GP3
    Inherits clsGrillePattern

#Region "Group Name Constants"

#End Region

#Region "Question & Answer Name Constants"

#End Region

    ''' <summary>
    ''' Builds horizontal bars for one glass: for each of Bottom, Top and Center named in
    ''' BarOrientation it adds a pair of bars spaced by the "Bar to Bar Daylight Opening" answer,
    ''' each spanning the full daylight-opening width at a fixed Y.
    ''' </summary>
    Private Function GetHorizontalBarLoc(ByVal BarOrientation As String, ByVal oGlass As Glass) As GrilleBarList

        'Return type for this DL is the to distance form the starting points.  This includes
        'everything from the start point to the center of the bar.

        Dim ReturnValue As GrilleBarList
        Dim AnswerDistance As Single
        Dim LowestHorizBarCLDims As Single
        Dim DOStartY As Single
        Dim DOStartX As Single
        Dim DOWidth As Single
        Dim DOHeight As Single
        Dim CurrentBarOr As String
        Dim BarSpacing As Single

        Dim objBar As GrilleBar

        ReturnValue = New GrilleBarList

        ' The vertical reference comes from the daylight opening or from the full glass, depending
        ' on the division start point. The X span set further down always uses the daylight
        ' opening either way.
        If JoineryI.DivisionStartPoint = DivisionStartPointEnum.Based_From_DaylightOpening Then
            DOStartX = oGlass.DOStartX
            DOStartY = oGlass.DOStartY
            DOWidth = oGlass.DOWidth
            DOHeight = oGlass.DOHeight

        Else
            DOStartX = oGlass.StartX
            DOStartY = oGlass.StartY
            DOWidth = oGlass.Width
            DOHeight = oGlass.Height

        End If

        ' Distance from the glass edge to the first bar of a Bottom or Top pair, as stored on the
        ' glass by SetVisibility.
        LowestHorizBarCLDims = oGlass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue

        BarSpacing = oGlass.Questions("Bar to Bar Daylight Opening").CurrentFloatValue
        ' Only four-sided and wheel glass shapes produce bars; any other shape returns an empty
        ' list.
        Select Case oGlass.GlassShape

            Case WindowTypes.Glass_4_Sided, _
                WindowTypes.Optional_Wheel_Window
                Dim barCount As Integer

                ' Fixed order Bottom, Top, Center. Each word found in BarOrientation
                ' (case-insensitive) adds two bars, so an orientation such as "Top & Bottom"
                ' yields four bars and one naming all three yields six.
                For barCount = 0 To 2

                    If barCount = 0 Then
                        CurrentBarOr = "Bottom"
                    ElseIf barCount = 1 Then
                        CurrentBarOr = "Top"
                    Else
                        CurrentBarOr = "Center"
                    End If

                    If InStr(BarOrientation, CurrentBarOr, CompareMethod.Text) > 0 Then

                        Dim barlistCount As Integer

                        For barlistCount = 0 To 1

                            objBar = New GrilleBar

                            If barlistCount = 0 Then
                                AnswerDistance = LowestHorizBarCLDims
                            Else
                                ' The second bar sits one bar thickness plus the bar-to-bar gap
                                ' past the first. For example, with a distance of 8, thickness 1
                                ' and spacing 10, the bars are at 8 and 19.
                                AnswerDistance = LowestHorizBarCLDims + Grilleapp.BarThickness + BarSpacing
                            End If

                            ' When the division end point is the daylight opening, the stored
                            ' distance reaches the bar's near edge, so half the thickness is added
                            ' to land on the centerline. Otherwise the distance is already the
                            ' centerline. Only the bottom pair also adds LightSpeedHeightOffset.
                            If barCount = 0 Then
                                If JoineryI.DivisionEndPoint = DivisionType.DaylightOpening Then
                                    objBar.DrawStartY = DOStartY + JoineryI.LightSpeedHeightOffset + AnswerDistance + Grilleapp.BarThickness / 2
                                Else
                                    objBar.DrawStartY = DOStartY + JoineryI.LightSpeedHeightOffset + AnswerDistance
                                End If

                            ElseIf barCount = 1 Then
                                If JoineryI.DivisionEndPoint = DivisionType.DaylightOpening Then
                                    ' Top bars mirror the bottom ones, measured down from the top
                                    ' edge of the opening.
                                    objBar.DrawStartY = DOStartY + DOHeight - AnswerDistance - Grilleapp.BarThickness / 2
                                Else
                                    objBar.DrawStartY = DOStartY + DOHeight - AnswerDistance
                                End If

                            ElseIf barlistCount = 0 Then
                                ' Center bars ignore AnswerDistance and straddle the middle of the
                                ' opening. With DOStartY 0, DOHeight 100, spacing 10 and thickness
                                ' 1 on a daylight-opening end point, they land at 50 - 5 - 0.5 =
                                ' 44.5 and 55.5.
                                If JoineryI.DivisionEndPoint = DivisionType.DaylightOpening Then
                                    objBar.DrawStartY = DOStartY + DOHeight / 2 - BarSpacing / 2 - Grilleapp.BarThickness / 2
                                Else
                                    objBar.DrawStartY = DOStartY + DOHeight / 2 - BarSpacing / 2
                                End If

                            Else
                                If JoineryI.DivisionEndPoint = DivisionType.DaylightOpening Then
                                    objBar.DrawStartY = DOStartY + DOHeight / 2 + BarSpacing / 2 + Grilleapp.BarThickness / 2
                                Else
                                    objBar.DrawStartY = DOStartY + DOHeight / 2 + BarSpacing / 2
                                End If

                            End If

                            objBar.DrawStartX = oGlass.DOStartX
                            objBar.DrawEndX = oGlass.DOStartX + oGlass.DOWidth
                            ' Horizontal bar, so the end Y equals the start Y.
                            objBar.DrawEndY = objBar.DrawStartY
                            objBar.GrilleBarType = GrilleBarTypes.Horizontal_Bar
                            ReturnValue.Add(objBar)


                        Next

                    End If

                Next

        End Select
        Return ReturnValue
    End Function

    ''' <summary>
    ''' For every glass, derives the edge and bar distances from the window geometry and keeps them
    ''' at or above the minimum daylight opening. It then sets which grille answers are visible for
    ''' the chosen division type and the space available, renames "Specify" questions, and finally
    ''' hides the pattern's own questions.
    ''' </summary>
    Public Sub SetVisibility()

        Dim answerCount As Integer
        Dim CopyGlass As Boolean
        Dim CLValue As Single
        Dim ErrorMessage As String
        Dim FirstSetting As Boolean
        Dim GlassCount As Integer
        Dim MinCenterDimension As Single
        Dim NumBarsToPlace As Integer
        Dim PassConditions As Boolean
        Dim PrairieDesign As Boolean
        Dim RequiredSpace As Single
        Dim SetCenterline As Boolean
        Dim SpaceForBars As Single
        Dim WorkingQuestion As Question
        Dim WorkingAnswer As Answer
        Dim DispAnswer As Answer
        Dim WorkingGlass As Glass
        Dim MinGlassSize As Single

        Dim ProcessGlass As Boolean
        ProcessGlass = True

        For Each WorkingGlass In glass

            WorkingQuestion = WorkingGlass.Questions("Grille Division Type")

            If InStr(WorkingQuestion.CurrentStringValue, "Custom") <= 0 Then
                ProcessGlass = False
                Exit For
            End If

        Next

        FirstSetting = True
        NumBarsToPlace = glass.Count
        GlassCount = 1
        ' Lower bound that the clamps below apply to both the vertical and horizontal bar daylight
        ' openings.
        MinGlassSize = JoineryI.MinDaylightOpening

        ' PrairieDesign, passed here and read afterwards, decides whether the bar distances are
        ' derived from the window geometry or left as they are.
        Call GetStandardPrairieSize(PrairieDesign, 0, 0)

        For Each WorkingGlass In glass
            'Make the "none" option visible
            If NumBarsToPlace = 1 Then
                ' With a single glass the "None" division answer is hidden. With more than one
                ' glass it is shown.
                WorkingGlass.Questions("Grille Division Type").Answers("None").Visible = False
            Else
                WorkingGlass.Questions("Grille Division Type").Answers("None").Visible = True
            End If

            CopyGlass = False

            ' The description is copied to other glasses when GetGlassDescription reports an error
            ' or when this is the first glass processed.
            ErrorMessage = GetGlassDescription(WorkingGlass, window.glass, window)

            If Len(ErrorMessage) > 0 Or GlassCount = 1 Then
                CopyGlass = True
            End If

            'Trouble accepting the crossCut value to all glasses
            SetGlassQuestionDescriptions(WorkingGlass, ErrorMessage, CopyGlass)

            CopyGlass = False
            ErrorMessage = Nothing

            GlassCount = GlassCount + 1
            WorkingGlass.Questions("Grille Division Type").Visible = True

            If Not PrairieDesign Then
                SetCenterline = False

                ' CLValue is the bar spacing less half a bar thickness. If it exceeds the gap
                ' between the window edge and this glass's opening, the bar daylight opening
                ' becomes the remainder, checked against the bottom gap first, then the top.
                ' Example: spacing 5, thickness 1, bottom gap 3 gives CLValue 4.5 and an opening
                ' of 1.5.
                CLValue = WorkingGlass.Questions("Grille Bar Spacing").CurrentFloatValue - (Grilleapp.BarThickness / 2)

                'Check Horizontal Bar Daylight Opening.
                If CLValue - (WorkingGlass.DOStartY - window.StartY) > 0 Then
                    'Set horizontal to this amount
                    WorkingGlass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue = CLValue - (WorkingGlass.DOStartY - window.StartY)
                ElseIf CLValue - (window.StartY + window.Height - WorkingGlass.DOStartY - WorkingGlass.DOHeight) > 0 Then
                    'Set horizontal to this amount
                    WorkingGlass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue = CLValue - (window.StartY + window.Height - WorkingGlass.DOStartY - WorkingGlass.DOHeight)
                ElseIf WorkingGlass.StartX = glass.Item(0).StartX And WorkingGlass.StartY = glass.Item(0).StartY Then
                    'Check to see if you want the horizontal based on distance from the top or bottom of the window.  Select the smallest.
                    If (WorkingGlass.DOStartY - window.StartY) < (window.StartY + window.Height - WorkingGlass.DOStartY - WorkingGlass.DOHeight) Then
                        ' Only the glass sharing glass(0)'s start point reaches this branch. It
                        ' rebuilds the bar spacing from the existing horizontal opening plus the
                        ' smaller of the two window gaps plus half a thickness.
                        WorkingGlass.Questions("Grille Bar Spacing").CurrentFloatValue = WorkingGlass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue + (WorkingGlass.DOStartY - window.StartY) + _
                        Grilleapp.BarThickness / 2

                    Else
                        WorkingGlass.Questions("Grille Bar Spacing").CurrentFloatValue = WorkingGlass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue + (window.StartY + window.Height - WorkingGlass.DOStartY - WorkingGlass.DOHeight) + _
                        Grilleapp.BarThickness / 2

                    End If

                    ' CLValue is refreshed so the vertical check below uses the rebuilt spacing.
                    CLValue = WorkingGlass.Questions("Grille Bar Spacing").CurrentFloatValue - Grilleapp.BarThickness / 2

                    ' Index 0 is skipped because WorkingGlass already holds the new spacing; every
                    ' other glass receives the same value.
                    For GlassCount = 1 To glass.Count - 1
                        glass.Item(GlassCount).Questions("Grille Bar Spacing").CurrentFloatValue = WorkingGlass.Questions("Grille Bar Spacing").CurrentFloatValue
                    Next

                Else
                    'Use the horizontal bar daylight opening already setup
                    WorkingGlass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue = glass.Item(0).Questions("Horizontal Bar Daylight Opening").CurrentFloatValue

                End If

                'Check Vertical Bar Daylight Opening
                If CLValue - (WorkingGlass.DOStartX - window.StartX) > 0 Then
                    'Set vertical to this amount
                    WorkingGlass.Questions("Vertical Bar Daylight Opening").CurrentFloatValue = CLValue - (WorkingGlass.DOStartX - window.StartX)
                ElseIf CLValue - (window.StartX + window.Width - WorkingGlass.DOStartX - WorkingGlass.DOWidth) > 0 Then
                    'Set vertical to this amount
                    WorkingGlass.Questions("Vertical Bar Daylight Opening").CurrentFloatValue = CLValue - (window.StartX + window.Width - WorkingGlass.DOStartX - WorkingGlass.DOWidth)
                Else
                    ' When neither side gap is smaller than CLValue, the vertical opening simply
                    ' matches the horizontal one.
                    WorkingGlass.Questions("Vertical Bar Daylight Opening").CurrentFloatValue = WorkingGlass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue
                End If

            End If

            ' Raises a too-small vertical opening to the minimum. In non-prairie designs the same
            ' deficit is added to the bar spacing and to the horizontal opening. Example: minimum
            ' 2, vertical 1.5, spacing 5 gives spacing 5.5 and horizontal plus 0.5.
            If WorkingGlass.Questions("Vertical Bar Daylight Opening").CurrentFloatValue < MinGlassSize Then

                If Not PrairieDesign Then
                    WorkingGlass.Questions("Grille Bar Spacing").CurrentFloatValue = WorkingGlass.Questions("Grille Bar Spacing").CurrentFloatValue + (MinGlassSize - WorkingGlass.Questions("Vertical Bar Daylight Opening").CurrentFloatValue)

                    ' Only the glass at glass(0)'s start point pushes its adjusted spacing to
                    ' every glass.
                    If WorkingGlass.StartX = glass.Item(0).StartX And WorkingGlass.StartY = glass.Item(0).StartY Then
                        For Each objGlass As Glass In glass
                            objGlass.Questions("Grille Bar Spacing").CurrentFloatValue = WorkingGlass.Questions("Grille Bar Spacing").CurrentFloatValue
                        Next
                    End If

                    ' The deficit is read from the vertical value before it is overwritten just
                    ' below, so this line must stay ahead of that assignment.
                    WorkingGlass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue = WorkingGlass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue + (MinGlassSize - WorkingGlass.Questions("Vertical Bar Daylight Opening").CurrentFloatValue)

                End If

                WorkingGlass.Questions("Vertical Bar Daylight Opening").CurrentFloatValue = MinGlassSize

            End If

            ' Same clamp for the horizontal opening, adding its deficit to the spacing and the
            ' vertical opening. A vertical opening raised here is not checked against the minimum
            ' again.
            If WorkingGlass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue < MinGlassSize Then

                If Not PrairieDesign Then
                    WorkingGlass.Questions("Grille Bar Spacing").CurrentFloatValue = WorkingGlass.Questions("Grille Bar Spacing").CurrentFloatValue + (MinGlassSize - WorkingGlass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue)
                    WorkingGlass.Questions("Vertical Bar Daylight Opening").CurrentFloatValue = WorkingGlass.Questions("Vertical Bar Daylight Opening").CurrentFloatValue + (MinGlassSize - WorkingGlass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue)
                End If

                WorkingGlass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue = MinGlassSize

            End If


            ' Any division type containing "Typical" gets the standard options, with both bar
            ' questions shown but locked.
            If InStr(WorkingGlass.Questions("Grille Division Type").CurrentStringValue, "Typical", CompareMethod.Text) > 0 Then
                'Set all standard Prarie Bar Options
                SetStandardOptions(WorkingGlass)

                WorkingQuestion = WorkingGlass.Questions("Vertical Bars")
                WorkingQuestion.Visible = True
                WorkingQuestion.Locked = True

                WorkingQuestion = WorkingGlass.Questions("Horizontal Bars")
                WorkingQuestion.Visible = True
                WorkingQuestion.Locked = True

            Else
                ' Exact, case-insensitive match on "Custom" or "None". Any other value leaves the
                ' bar questions as they were.
                Select Case UCase(WorkingGlass.Questions("Grille Division Type").CurrentStringValue)

                    Case UCase("Custom")
                        WorkingGlass.Questions("Vertical Bars").Visible = True
                        WorkingGlass.Questions("Vertical Bars").Locked = False
                        WorkingGlass.Questions("Horizontal Bars").Visible = True
                        WorkingGlass.Questions("Horizontal Bars").Locked = False

                        WorkingGlass.Questions("Vertical Bars").Answers("None").Visible = True
                        WorkingGlass.Questions("Horizontal Bars").Answers("None").Visible = True

                    Case UCase("None")

                        WorkingGlass.Questions("Vertical Bars").Visible = False
                        ' Choosing "None" hides both bar questions and forces their answers to
                        ' "None".
                        WorkingGlass.Questions("Vertical Bars").CurrentAnswer = WorkingGlass.Questions("Vertical Bars").Answers("None")

                        WorkingGlass.Questions("Horizontal Bars").Visible = False
                        WorkingGlass.Questions("Horizontal Bars").CurrentAnswer = WorkingGlass.Questions("Horizontal Bars").Answers("None")

                End Select
            End If

            ' Pass 0 checks the width for the paired vertical answer; pass 1 checks the height for
            ' the paired horizontal answer.
            For answerCount = 0 To 1
                PassConditions = False

                If answerCount = 0 Then
                    'check the Left & Right first.
                    'Calculate required space
                    SpaceForBars = WorkingGlass.DOWidth
                    ' Space per side is edge opening plus thickness plus bar-to-bar gap, and two
                    ' more thicknesses cover the outer bars. Example: width 40, opening 3,
                    ' thickness 1, gap 2 leaves 40 - 12 - 2 = 26 for the center.
                    RequiredSpace = WorkingGlass.Questions("Vertical Bar Daylight Opening").CurrentFloatValue + Grilleapp.BarThickness + WorkingGlass.Questions("Bar to Bar Daylight Opening").CurrentFloatValue
                    MinCenterDimension = JoineryI.MinCenterVerticalDLO
                    WorkingQuestion = WorkingGlass.Questions("Vertical Bars")
                    WorkingAnswer = WorkingQuestion.Answers("Left & Right")
                ElseIf answerCount = 1 Then
                    'Check the top & bottom
                    SpaceForBars = WorkingGlass.DOHeight
                    RequiredSpace = WorkingGlass.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue + Grilleapp.BarThickness + WorkingGlass.Questions("Bar to Bar Daylight Opening").CurrentFloatValue
                    MinCenterDimension = JoineryI.MinCenterHorizontalDLO
                    WorkingQuestion = WorkingGlass.Questions("Horizontal Bars")
                    WorkingAnswer = WorkingQuestion.Answers("Top & Bottom")
                End If

                'Subtract the bars from top and bottom of the space
                SpaceForBars = SpaceForBars - 2 * RequiredSpace - 2 * Grilleapp.BarThickness

                'Set the default answer
                DispAnswer = WorkingQuestion.Answers("Centered")

                'Test if there is enough space to display this answer
                If SpaceForBars < MinCenterDimension Then
                    'Not enough space make this question invisible.
                    WorkingAnswer.Visible = False
                    ' If the paired answer no longer fits and was selected, the selection moves to
                    ' "Centered", so the current answer is never a hidden one.
                    If WorkingQuestion.CurrentAnswer Is WorkingAnswer Then
                        WorkingQuestion.CurrentAnswer = DispAnswer
                    End If

                    DispAnswer.Visible = True
                Else
                    WorkingAnswer.Visible = True

                    ' When there is room, a "Centered" selection is moved back to the paired
                    ' answer and "Centered" is hidden, so only one of the two is ever visible.
                    If WorkingQuestion.CurrentAnswer Is DispAnswer Then
                        WorkingQuestion.CurrentAnswer = WorkingAnswer
                    End If

                    DispAnswer.Visible = False

                End If

                ' Both are cleared because the For Each below reuses WorkingQuestion as its loop
                ' variable.
                WorkingQuestion = Nothing
                WorkingAnswer = Nothing
            Next

            'Rename questions for Center distance
            For Each WorkingQuestion In WorkingGlass.Questions
                ' The display name is rebuilt from BackendName, not from the current DisplayName,
                ' so repeated calls do not stack "CenterLine" onto the name.
                If InStr(WorkingQuestion.BackendName, "Specify") > 0 Then
                    WorkingQuestion.Visible = False
                    WorkingQuestion.DisplayName = Replace(WorkingQuestion.BackendName, "Specify", "Specify CenterLine")
                End If
            Next

            FirstSetting = False


        Next

        ' Runs once after all glasses are set, using the same PrairieDesign flag.
        Call SetDOSizeVisibility(PrairieDesign)

        ' Hides every question on the pattern itself; the per-glass questions set above are not
        ' affected.
        For Each WorkingQuestion In Questions
            WorkingQuestion.Visible = False
        Next

    End Sub

    ''' <summary>
    ''' Computes, for one glass, the X start and width left after the LightSpeed offsets, following
    ''' the glass shape's sloped or curved sides. Both results come back through the ByRef DOStartX
    ''' and DOWidth.
    ''' </summary>
    Private Function GetDOWidth(ByVal oGlass As Glass, ByRef DOStartX As Single, ByRef DOWidth As Single) As Single

        Dim xDist As Single
        Dim yDist As Single
        Dim LSOffsetW As Single
        Dim LSOffsetH As Single
        Dim LSRadiusForH As Single

        Dim CenterXOffset As Single
        Dim CenterYOffset As Single
        Dim FrameRadiusPointOffset As Single
        Dim FrameAngle As Single
        Dim DOHeight As Single

        ' The radius point offset comes from "Frame Radius Point Offset" if present, otherwise
        ' from "Frame Short Side" except on the two radius-top trapezoid types, otherwise it stays
        ' 0.
        If Not window.Dimensions("Frame Radius Point Offset") Is Nothing Then
            FrameRadiusPointOffset = window.Dimensions("Frame Radius Point Offset").Value
        ElseIf Not window.Dimensions("Frame Short Side") Is Nothing And (window.WindowType <> WindowTypes.Radius_Top_Cathedral_Trapezoid And window.WindowType <> WindowTypes.Radius_Top_Trapezoid) Then
            FrameRadiusPointOffset = window.Dimensions("Frame Short Side").Value
        End If


        ' "Frame YA" is read only when "Frame XA" exists; both stay 0 otherwise.
        If Not window.Dimensions("Frame XA") Is Nothing Then
            CenterXOffset = window.Dimensions("Frame XA").Value
            CenterYOffset = window.Dimensions("Frame YA").Value
        End If

        ' Tan and Sin take radians, so this value is used as radians. When the dimension is absent
        ' it stays 0, and the angled cases then divide by Tan(0) = 0 and produce infinite values.
        If Not window.Dimensions("Frame Pitch Angle") Is Nothing Then
            FrameAngle = window.Dimensions("Frame Pitch Angle").Value
        End If

        ' Distances from the window origin; all shape formulas work in these window-relative
        ' coordinates.
        xDist = oGlass.DOStartX - window.StartX
        yDist = oGlass.DOStartY - window.StartY

        LSOffsetW = JoineryI.LightSpeedWidthOffset
        LSOffsetH = JoineryI.LightSpeedHeightOffset

        Select Case oGlass.GlassShape
            Case WindowTypes.Clipped_Corner_Trapezoid
                If window.Facing = FacingTypes.In Then
                    ' Facing In insets the sloped side along the pitch angle; otherwise the
                    ' straight side is inset by the width offset.
                    DOStartX = xDist + LSOffsetH / Tan(FrameAngle) + LSOffsetH / Sin(FrameAngle)
                Else
                    DOStartX = xDist + LSOffsetW
                End If

            Case WindowTypes.Radius_Top_Tri_Vent
                DOStartX = xDist + LSOffsetH / Tan(FrameAngle) + LSOffsetW / Sin(FrameAngle)

            Case WindowTypes.Radius_Bottom_Tri_Vent
                DOStartX = xDist + LSOffsetH / Tan(FrameAngle) + LSOffsetW / Sin(FrameAngle)

            Case WindowTypes.Radius_Bottom_Trapezoid
                LSRadiusForH = yDist - FrameRadiusPointOffset + oGlass.DOHeight - LSOffsetH
                ' The offset arc radius is reduced by the height offset, and the start is the
                ' window center less the half-chord sqrt(R² - d²) at the offset row. If d exceeds
                ' R, Sqrt gets a negative argument and yields NaN.
                DOStartX = window.Width / 2 - Sqrt(LSRadiusForH ^ 2 - (yDist + LSOffsetH - FrameRadiusPointOffset) ^ 2)

            Case WindowTypes.Radius_Top_Trapezoid
                If window.Facing = FacingTypes.In Then
                    ' Facing decides which side is the arc. Facing In starts on the arc, while the
                    ' other branch starts at the straight side and takes its width from the arc
                    ' below.
                    LSRadiusForH = Sqrt((window.Width - xDist - FrameRadiusPointOffset) ^ 2 + (yDist - FrameRadiusPointOffset) ^ 2) - LSOffsetH
                    DOStartX = window.Width - Sqrt(LSRadiusForH ^ 2 - (yDist - FrameRadiusPointOffset + LSOffsetH) ^ 2) - FrameRadiusPointOffset
                Else
                    LSRadiusForH = Sqrt((xDist + oGlass.DOWidth - FrameRadiusPointOffset) ^ 2 + (yDist - FrameRadiusPointOffset) ^ 2) - LSOffsetH
                    DOStartX = xDist + LSOffsetW
                End If

            Case WindowTypes.Radius_Top_Bottom_Trapezoid
                ' Same half-chord construction, with the circle center found from "FRAME RADIUS"
                ' less the window height.
                LSRadiusForH = window.Dimensions("FRAME RADIUS").Value - window.Height + yDist + oGlass.DOHeight - LSOffsetH
                DOStartX = window.Width / 2 - Sqrt(LSRadiusForH ^ 2 - (window.Dimensions("FRAME RADIUS").Value - window.Height + yDist + LSOffsetH) ^ 2)

            Case WindowTypes.Radius_Top_Tri_Rhomboid
                If window.Facing = FacingTypes.In Then
                    LSRadiusForH = Sqrt((CenterXOffset + window.Width - xDist) ^ 2 + (CenterYOffset + yDist) ^ 2) - LSOffsetH
                    DOStartX = window.Width + CenterXOffset - Sqrt(LSRadiusForH ^ 2 - (CenterYOffset + yDist + LSOffsetH) ^ 2)
                Else
                    LSRadiusForH = Sqrt((CenterXOffset + xDist + oGlass.DOWidth) ^ 2 + (CenterYOffset + yDist) ^ 2) - LSOffsetH
                    DOStartX = xDist + LSOffsetW
                End If

            Case WindowTypes.Radius_Top_Bottom_Tri_Rhomboid
                If Not window.Dimensions("Frame Radius") Is Nothing Then
                    LSRadiusForH = yDist - FrameRadiusPointOffset + oGlass.DOHeight - LSOffsetH
                    ' With "Frame Radius" the start is that radius less the half-chord; otherwise
                    ' the chord comes from the minor radius, shrunk by the height offset inside
                    ' the square root.
                    DOStartX = window.Dimensions("Frame Radius").Value - Sqrt(LSRadiusForH ^ 2 - (yDist + LSOffsetH - FrameRadiusPointOffset) ^ 2)
                Else
                    LSRadiusForH = Sqrt((yDist - FrameRadiusPointOffset) ^ 2 + (window.Dimensions("Frame Minor Radius").Value - xDist) ^ 2)
                    DOStartX = window.Dimensions("Frame Minor Radius").Value - Sqrt((LSRadiusForH - LSOffsetH) ^ 2 - (yDist + LSOffsetH - FrameRadiusPointOffset) ^ 2)
                End If

            Case WindowTypes.Radius_Bottom_Teardrop_Tri_Rhomboid
                If window.Facing = FacingTypes.In Then
                    LSRadiusForH = Sqrt((yDist - FrameRadiusPointOffset) ^ 2 + (window.Dimensions("Frame Minor Radius").Value - xDist) ^ 2)
                    DOStartX = window.Dimensions("Frame Minor Radius").Value - Sqrt((LSRadiusForH - LSOffsetH) ^ 2 - (yDist + LSOffsetH - FrameRadiusPointOffset) ^ 2)
                Else
                    LSRadiusForH = Sqrt((yDist - FrameRadiusPointOffset) ^ 2 + (window.Dimensions("Frame Minor Radius").Value - window.Width + xDist + oGlass.DOWidth) ^ 2)
                    DOStartX = xDist + LSOffsetW
                End If

            Case WindowTypes.Half_Circle
                ' The radius runs from the offset center to the glass's top row, less the height
                ' offset; the start is the center X less the half-chord at the offset bottom row.
                LSRadiusForH = Sqrt(CenterXOffset ^ 2 + (CenterYOffset + (yDist + oGlass.DOHeight)) ^ 2) - LSOffsetH
                DOStartX = window.Width / 2 + CenterXOffset - Sqrt(LSRadiusForH ^ 2 - (CenterYOffset + yDist + LSOffsetH) ^ 2)

            Case WindowTypes.Radius_Bottom_Equilateral_Triangle
                ' Converts 30 degrees to radians, so the height offset is divided by about 0.866;
                ' an offset of 0.5 insets the start by about 0.577.
                DOStartX = xDist + LSOffsetH / Cos(30 / 180 * PI)

            Case WindowTypes.Radius_Top_Right_Angle_Triangle
                DOStartX = xDist + LSOffsetH / (Tan(FrameAngle)) + LSOffsetW / (Sin(FrameAngle))

            Case Else
                ' Straight-sided shapes just move in by the width offset on the left.
                DOStartX = xDist + LSOffsetW
        End Select

        ' Several cases here reuse LSRadiusForH, and some reuse DOStartX, from the first Select,
        ' so the two Selects must stay in this order and agree on shape.
        Select Case oGlass.GlassShape
            Case WindowTypes.Clipped_Corner_Trapezoid
                DOWidth = oGlass.DOWidth - LSOffsetH / Tan(FrameAngle) - LSOffsetH / Sin(FrameAngle) - LSOffsetW

            Case WindowTypes.Radius_Top_Tri_Vent
                DOWidth = oGlass.DOWidth - 2 * LSOffsetH / Tan(FrameAngle) - 2 * LSOffsetW / Sin(FrameAngle)

            Case WindowTypes.Radius_Bottom_Tri_Vent
                DOWidth = oGlass.DOWidth - 2 * LSOffsetH / Tan(FrameAngle) - 2 * LSOffsetW / Sin(FrameAngle)

            Case WindowTypes.Radius_Bottom_Trapezoid
                ' Full chord, twice the half-chord used for the start, so the opening stays
                ' centered.
                DOWidth = 2 * Sqrt(LSRadiusForH ^ 2 - (yDist + LSOffsetH - FrameRadiusPointOffset) ^ 2)

            Case WindowTypes.Radius_Top_Trapezoid
                If window.Facing = FacingTypes.In Then
                    DOWidth = Sqrt(LSRadiusForH ^ 2 - (yDist - FrameRadiusPointOffset + LSOffsetH) ^ 2) + FrameRadiusPointOffset - (window.Width - (xDist + oGlass.DOWidth) + LSOffsetW)
                Else
                    DOWidth = Sqrt(LSRadiusForH ^ 2 - (yDist + LSOffsetH - FrameRadiusPointOffset) ^ 2) - DOStartX + FrameRadiusPointOffset

                End If

            Case WindowTypes.Radius_Top_Bottom_Trapezoid
                DOWidth = 2 * Sqrt(LSRadiusForH ^ 2 - (window.Dimensions("FRAME RADIUS").Value - window.Height + yDist + LSOffsetH) ^ 2)

            Case WindowTypes.Radius_Top_Tri_Rhomboid
                If window.Facing = FacingTypes.In Then
                    DOWidth = window.Width - DOStartX - (window.Width - xDist - oGlass.DOWidth) - LSOffsetW
                Else
                    DOWidth = Sqrt(LSRadiusForH ^ 2 - (CenterYOffset + yDist + LSOffsetH) ^ 2) - CenterXOffset - DOStartX
                End If

            Case WindowTypes.Radius_Top_Bottom_Tri_Rhomboid
                ' Symmetric opening: equal insets on both sides of the window width.
                DOWidth = window.Width - 2 * DOStartX

            Case WindowTypes.Radius_Bottom_Teardrop_Tri_Rhomboid
                If window.Facing = FacingTypes.In Then
                    DOWidth = window.Width - window.Dimensions("Frame Minor Radius").Value + Sqrt((LSRadiusForH - LSOffsetH) ^ 2 - (yDist + LSOffsetH - FrameRadiusPointOffset) ^ 2) - (window.Width - (xDist + oGlass.DOWidth) + LSOffsetW)
                Else
                    DOWidth = window.Width - window.Dimensions("Frame Minor Radius").Value + Sqrt((LSRadiusForH - LSOffsetH) ^ 2 - (yDist + LSOffsetH - FrameRadiusPointOffset) ^ 2) - (xDist + LSOffsetW)
                End If

            Case WindowTypes.Half_Circle
                DOWidth = 2 * (Sqrt(LSRadiusForH ^ 2 - (CenterYOffset + yDist + LSOffsetH) ^ 2) - CenterXOffset)

            Case WindowTypes.Radius_Bottom_Equilateral_Triangle
                DOWidth = oGlass.DOWidth - 2 * LSOffsetH / Cos(30 / 180 * PI)

            Case WindowTypes.Radius_Top_Right_Angle_Triangle
                DOWidth = oGlass.DOWidth - 2 * LSOffsetH / Tan(FrameAngle) - 2 * LSOffsetW / Sin(FrameAngle)

            Case Else
                ' Both sides lose the width offset. Example: window.StartX 10, glass DOStartX 12,
                ' DOWidth 30, offset 0.5 give a start of 12.5 after the conversion below and a
                ' width of 29.
                DOWidth = oGlass.DOWidth - 2 * LSOffsetW
        End Select


        ' Converts the window-relative start back to the same absolute coordinates the glass uses;
        ' DOWidth needs no conversion.
        DOStartX = DOStartX + window.StartX

        ' Nothing in this function assigns the local DOHeight, so callers read the results from
        ' DOStartX and DOWidth.
        Return DOHeight


    End Function


End Class
