' Sets up and maintains a grille pattern across a window's glass panes, choosing default answers
' for each pane's questions and reacting when one answer changes. Initialize fills in missing pane
' shapes, marks the upper of two stacked panes as a horizontal meeting-point rectangle, and picks
' shape-dependent counts for width, height, radius bars and spokes. It then runs
' QuestionChangeLogic once per pane and settles visibility. QuestionChangeLogic finds the pane
' that owns the changed question, copies division and count answers from the first pane to the
' others, and derives dependent answers such as the radius-bar count or the hub height before
' calling ValidateSpecifyOptions. When the joinery info from the first pane asks for it, both
' methods wrap their work in ReorderGlass(False) and ReorderGlass(True), recording the pane list
' in OrigWindowGlassList just before the first call.
Option Explicit On

Imports ZALDETIA.CommonLibrary
Imports WeltaRia.RenderControl
Imports System.Math
Imports ZALDETIA.Data.Tools.ZALDETIAConvert
Imports ZALDETIA.Data.Tools
Imports ZALDETIA.CommonLibrary.ZALDETIAStrings

Partial Public Class GP15
    Inherits clsGrillePattern

    ''' <summary>
    ''' Assigned the pattern's glass list right before ReorderGlass(False) runs, in both Initialize
    ''' and QuestionChangeLogic.
    ''' </summary>
    Public OrigWindowGlassList As GlassList

    ''' <summary>
    ''' Order matters here: shapes are settled first, then visible Div and Cascade answers are
    ''' picked, then shape defaults are applied, then each pane runs through QuestionChangeLogic,
    ''' and visibility is set last.
    ''' </summary>
    Public Overrides Sub Initialize()
        'If there are no glasses, add a window so the pattern passes testing
        If glass.Count <= 0 Then
            'Use current window for test case
            Window.DrawMe()
        End If

        'If there are no glasses in the window then exit sub
        If glass.Count = 0 Then Exit Sub

        Validate_Questions()
        Dim aCount As Integer
        Dim aAnswer As Answer
        Dim g As Glass
        Dim aQuestion As Question

        ' A pane with no shape of its own takes the window's type, so the shape Select Case blocks
        ' below always have a shape to match on.
        For Each g In glass
            If g.GlassShape = WindowTypes.NoType Then
                g.GlassShape = window.WindowType
            End If
        Next

        ' Only the first two panes are compared, to decide which one sits above the other.
        If window.glass.Count > 1 Then
            Dim iTop As Integer = 0
            Dim iBottom As Integer = 1
            ' Example: if pane 0 has StartY 40 and pane 1 has Height 30, then 40 > 30, so pane 1
            ' is taken as the top pane and pane 0 as the bottom.
            If window.glass(iTop).StartY > window.glass(iBottom).Height Then  'top is higher than bottom so swap
                iTop = 1
                iBottom = 0
            ElseIf window.glass(iBottom).StartY > window.glass(iTop).Height Then  'normal condition
            Else    '2 glasses are overlapping so do not know which is top
                ' When neither test passes, both indexes become -1, so no pane is given the
                ' meeting-point shape.
                iTop = -1
                iBottom = -1
            End If

            ' The top pane's new shape sends it into the RectangleMeetingPointHorizontal branch of
            ' the defaults below.
            If iTop >= 0 And iBottom >= 0 Then
                window.glass(iTop).GlassShape = WindowTypes.RectangleMeetingPointHorizontal
            End If
        End If

        'Get the window type from the first glass since the info is the same in all glasses 
        Dim JoineryInfo As JoineryInfo
        ' JoineryInfo is read once from pane 0, and its ReorderGlass and WideHighReference
        ' settings drive every pane.
        If window.glass.Count > 0 Then
            JoineryInfo = GetJoineryTypeForPattern(window.glass(0))
        End If


        OrigWindowGlassList = glass
        ' This pairs with ReorderGlass(True) at the end of the method, so all per-pane work runs
        ' between the two calls.
        If JoineryInfo.ReorderGlass Then
            ReorderGlass(False)
        End If
        ' The Open Hub answer is made visible for every pane before any defaults are chosen.
        For Each g In glass
            g.Questions("Hub Type").Answers("Open Hub").Visible = True
            For Each aQuestion In g.Questions
                ' For each Div or Cascade question, the first answer that is visible in list order
                ' becomes the current answer; if none is visible, the current answer is left
                ' unchanged.
                If aQuestion.QuestionType = QuestionTypes.Div Or aQuestion.QuestionType = QuestionTypes.Cascade Then
                    For aCount = 0 To aQuestion.Answers.Count - 1
                        If aQuestion.Answers(aCount).Visible = True Then
                            aQuestion.CurrentAnswer = aQuestion.Answers(aCount)
                            Exit For
                        End If
                    Next
                End If
            Next
        Next

        ' Under Daylight_Opening, each Number Wide and Number High default is one higher than
        ' under any other reference, for example 3 and 2 against 2 and 1 for CircleTopBottom. This
        ' matches the +1 that QuestionChangeLogic adds to the wide count under Number_Of_Bars.
        For Each g In glass
            Select Case g.GlassShape
                Case WindowTypes.RectangleMeetingPointHorizontal
                    If JoineryInfo.WideHighReference = WideHighReference.Daylight_Opening Then
                        g.Questions("Number Wide").CurrentAnswer = g.Questions("Number Wide").Answers("2")
                        g.Questions("Number High").CurrentAnswer = g.Questions("Number High").Answers("2")
                    Else
                        g.Questions("Number Wide").CurrentAnswer = g.Questions("Number Wide").Answers("1")
                        g.Questions("Number High").CurrentAnswer = g.Questions("Number High").Answers("1")
                    End If
                    'Number of Radius Bars
                Case WindowTypes.CircleTopCircleBottom, WindowTypes.IsoscelesTrapezoid, WindowTypes.TriangleShapeCircleTop, WindowTypes.TriangleShapeCircleBottom
                    ' These four shapes get radius bars and spokes but no Number Wide or Number
                    ' High default.
                    g.Questions("Number of Radius Bars").CurrentAnswer = g.Questions("Number of Radius Bars").Answers("1")
                    g.Questions("Number of Spokes").CurrentAnswer = g.Questions("Number of Spokes").Answers("3")
                Case WindowTypes.CircleTopBottom
                    g.Questions("Number of Radius Bars").CurrentAnswer = g.Questions("Number of Radius Bars").Answers("1")
                    g.Questions("Number of Spokes").CurrentAnswer = g.Questions("Number of Spokes").Answers("3")
                    If JoineryInfo.WideHighReference = WideHighReference.Daylight_Opening Then
                        g.Questions("Number Wide").CurrentAnswer = g.Questions("Number Wide").Answers("3")
                        g.Questions("Number High").CurrentAnswer = g.Questions("Number High").Answers("2")
                    Else
                        g.Questions("Number Wide").CurrentAnswer = g.Questions("Number Wide").Answers("2")
                        g.Questions("Number High").CurrentAnswer = g.Questions("Number High").Answers("1")
                    End If
                Case WindowTypes.RectangleWideCircleTopBottom, WindowTypes.RectangleWideCircleTop, WindowTypes.RectangleWideCircleBottom
                    g.Questions("Number of Radius Bars").CurrentAnswer = g.Questions("Number of Radius Bars").Answers("1")
                    g.Questions("Number of Spokes").CurrentAnswer = g.Questions("Number of Spokes").Answers("3")
                    If JoineryInfo.WideHighReference = WideHighReference.Daylight_Opening Then
                        g.Questions("Number Wide").CurrentAnswer = g.Questions("Number Wide").Answers("4")
                        g.Questions("Number High").CurrentAnswer = g.Questions("Number High").Answers("2")
                    Else
                        g.Questions("Number Wide").CurrentAnswer = g.Questions("Number Wide").Answers("3")
                        g.Questions("Number High").CurrentAnswer = g.Questions("Number High").Answers("1")
                    End If
                ' These shapes start with zero radius bars. Because of that, a later Number Wide
                ' change leaves their radius-bar count alone, since that update only runs when the
                ' count is nonzero.
                Case WindowTypes.CircleWideTriangleTop, WindowTypes.Pentagon
                    g.Questions("Number of Radius Bars").CurrentAnswer = g.Questions("Number of Radius Bars").Answers("0")
                    g.Questions("Number of Spokes").CurrentAnswer = g.Questions("Number of Spokes").Answers("4")
                Case WindowTypes.Round, WindowTypes.Hexagon, WindowTypes.Triangle
                    g.Questions("Number of Radius Bars").CurrentAnswer = g.Questions("Number of Radius Bars").Answers("1")
                    g.Questions("Number of Spokes").CurrentAnswer = g.Questions("Number of Spokes").Answers("1")
                Case WindowTypes.Circle, WindowTypes.TrapezoidShapeCircleTopBottom, WindowTypes.RectangleWideTriangleTop
                    g.Questions("Number of Radius Bars").CurrentAnswer = g.Questions("Number of Radius Bars").Answers("1")
                    g.Questions("Number of Spokes").CurrentAnswer = g.Questions("Number of Spokes").Answers("1")
                    If JoineryInfo.WideHighReference = WideHighReference.Daylight_Opening Then
                        g.Questions("Number Wide").CurrentAnswer = g.Questions("Number Wide").Answers("2")
                        g.Questions("Number High").CurrentAnswer = g.Questions("Number High").Answers("2")
                    Else
                        g.Questions("Number Wide").CurrentAnswer = g.Questions("Number Wide").Answers("1")
                        g.Questions("Number High").CurrentAnswer = g.Questions("Number High").Answers("1")
                    End If
            End Select

            ' Lower Rectangle Pattern is set to Yes exactly for the shapes that also received
            ' Number Wide and Number High defaults above, except RectangleMeetingPointHorizontal,
            ' which is left as it was.
            Select Case g.GlassShape
                Case WindowTypes.CircleTopCircleBottom, WindowTypes.IsoscelesTrapezoid, WindowTypes.TriangleShapeCircleTop, _
                     WindowTypes.TriangleShapeCircleBottom, WindowTypes.Round, WindowTypes.Hexagon, _
                     WindowTypes.Triangle, WindowTypes.CircleWideTriangleTop, WindowTypes.Pentagon
                    g.Questions("Lower Rectangle Pattern").CurrentAnswer = g.Questions("Lower Rectangle Pattern").Answers("No")         '10/08
                Case WindowTypes.CircleTopBottom, WindowTypes.RectangleWideCircleTopBottom, WindowTypes.RectangleWideCircleTop, _
                 WindowTypes.RectangleWideCircleBottom, WindowTypes.Circle, WindowTypes.TrapezoidShapeCircleTopBottom, _
                 WindowTypes.RectangleWideTriangleTop
                    g.Questions("Lower Rectangle Pattern").CurrentAnswer = g.Questions("Lower Rectangle Pattern").Answers("Yes")         '10/08
            End Select

            ' Every pane is reset to Typical before company defaults are applied, and
            ' SetCompanyDefaults may change any of the answers chosen above.
            aQuestion = g.Questions("Grille Division Type")
            aQuestion.CurrentAnswer = aQuestion.Answers("Typical")
            SetCompanyDefaults(g)
            ' Passing the same question as both the changed and the original value makes the
            ' Typical choice behave like a user change. For the first pane, this copies Typical to
            ' the other panes and refreshes specify visibility and values. QuestionChangeLogic
            ' also runs its own ReorderGlass pair, nested inside this method's pair.
            QuestionChangeLogic(aQuestion, aQuestion)
        Next
        ' "None" is offered only when the pattern has more than one pane. With a single pane, it
        ' is hidden.
        For Each g In glass
            aAnswer = g.Questions("Grille Division Type").Answers("None")
            If glass.Count = 1 Then
                aAnswer.Visible = False
            Else
                aAnswer.Visible = True
            End If
        Next
        ' Pattern-level questions are all hidden, and SetVisibility then decides what each pane
        ' shows.
        For Each aQuestion In Questions
            aQuestion.Visible = False
        Next
        For Each g In glass
            SetVisibility(g)
        Next
        ' This restores the order changed by ReorderGlass(False) at the top of the method.
        If JoineryInfo.ReorderGlass Then
            ReorderGlass(True)
        End If
    End Sub

    ''' <summary>
    ''' Reacts to one answer change. It works out the owning pane, spreads first-pane changes to the
    ''' other panes, updates dependent answers on the owning pane and revalidates specify options,
    ''' all inside an optional ReorderGlass bracket.
    ''' </summary>
    Public Overrides Sub QuestionChangeLogic(ByVal changedquestion As Question, ByVal origquestion As Question)
        Dim WideCount, GlassCount As Single
        Dim aQuestion As Question
        Dim WorkingGlass As Glass

        'If there are no glasses in the window then exit sub
        If glass.Count = 0 Then Exit Sub

        Validate_Questions()

        'Determine number of wide pieces of glass
        Dim JoineryInfo As JoineryInfo
        If window.glass.Count > 0 Then
            JoineryInfo = GetJoineryTypeForPattern(window.glass(0))
        End If

        OrigWindowGlassList = glass
        ' The flag is saved now because JoineryInfo can be reassigned in the Number Wide branch,
        ' and the closing ReorderGlass(True) must match the opening call.
        Dim blnGlassReordered As Boolean = JoineryInfo.ReorderGlass
        If JoineryInfo.ReorderGlass Then
            ReorderGlass(False)
        End If

        For Each WorkingGlass In glass
            If WorkingGlass.Questions(changedquestion.BackendName) Is changedquestion Then
                Exit For
            End If
        Next

        ' When the loop ends, WorkingGlass is the pane whose question object is changedquestion,
        ' and GlassCount is that pane's position. bIsNothing stays True only when the owner is the
        ' first pane, because any earlier pane clears it before the match.
        Dim bIsNothing As Boolean = True
        For Each WorkingGlass In glass
            If WorkingGlass.Questions(changedquestion.BackendName) Is changedquestion Then
                Exit For
            Else
                bIsNothing = False
            End If
            GlassCount += 1
        Next

        ' Example: with three panes, setting Number Wide to "3" on pane 0 copies "3" to panes 1
        ' and 2 where their question is unlocked. Changes made on other panes are not copied.
        If bIsNothing Then
            Select Case changedquestion.BackendName
                Case "Grille Division Type", "Number Wide", "Number High"
                    For Each OtherGlass As Glass In glass
                        If Not bIsNothing Then
                            aQuestion = OtherGlass.Questions(changedquestion.BackendName)
                            With aQuestion
                                If Not .Locked Then
                                    ' A locked question is normally left alone, but a Grille
                                    ' Division Type other than "None" is forced onto locked panes
                                    ' as well.
                                    .CurrentAnswer = .Answers(changedquestion.CurrentAnswer.BackendName)
                                ElseIf changedquestion.BackendName = "Grille Division Type" AndAlso Not changedquestion.CurrentAnswer.BackendName = "None" Then
                                    'override
                                    .CurrentAnswer = .Answers(changedquestion.CurrentAnswer.BackendName)
                                End If
                            End With
                        End If
                        bIsNothing = False
                    Next
                ' These two names are matched but need no copying.
                Case "Bring Vertical Bars Through"
                Case "Bring Horizontal Bars Through"
            End Select

        End If

        ' Name checks in this chain use UCase on both sides, so they ignore case. Grille Division
        ' Type itself needs no extra work here, and the Bring options are excluded from the count
        ' handling below.
        If UCase(changedquestion.BackendName) = UCase("Grille Division Type") Then
            Select Case UCase(WorkingGlass.Questions("Grille Division Type").CurrentStringValue)
                Case UCase("Typical"), UCase("Aligned"), UCase("Custom Aligned"), UCase("Custom"), UCase("None")
                Case UCase("Specify Radius"), UCase("Specify X Locations")
            End Select
        ElseIf UCase(changedquestion.BackendName) = UCase("Rectangle Shape Type") Then
            ' Any rectangle shape type whose text contains "Extended" turns on the lower rectangle
            ' pattern for the owning pane only.
            If InStr(changedquestion.CurrentStringValue, "Extended") > 0 Then
                WorkingGlass.Questions("Lower Rectangle Pattern").CurrentAnswer = WorkingGlass.Questions("Lower Rectangle Pattern").Answers("Yes")
            End If
        ElseIf UCase(changedquestion.DisplayName) = UCase("Align Radius Bars with All Verticals") Then
        ElseIf UCase(changedquestion.DisplayName) = UCase("Hub Type") Then
        ElseIf InStr(UCase(changedquestion.DisplayName), UCase("Bring")) <= 0 Then
            Select Case UCase(changedquestion.DisplayName)
                Case UCase("Number Wide")
                    ' The radius-bar count follows Number Wide only while the lower rectangle
                    ' pattern is visible or set to "Yes".
                    If WorkingGlass.Questions("Lower Rectangle Pattern").Visible Or WorkingGlass.Questions("Lower Rectangle Pattern").CurrentStringValue = "Yes" Then
                        WideCount = WorkingGlass.Questions("Number Wide").CurrentFloatValue

                        JoineryInfo = GetJoineryTypeForPattern(glass(0))
                        ' WideCount starts as the Number Wide answer and gains one under
                        ' Number_Of_Bars. For example, 3 becomes 4.
                        If JoineryInfo.WideHighReference = WideHighReference.Number_Of_Bars Then
                            WideCount += 1
                        End If
                        ' A radius-bar count of zero is kept at zero, so this update never turns
                        ' radius bars on.
                        If WorkingGlass.Questions("Number of Radius Bars").CurrentFloatValue <> 0 Then
                            Select Case WorkingGlass.GlassShape
                                Case WindowTypes.CircleTopBottom, _
                                    WindowTypes.RectangleWideCircleTopBottom, WindowTypes.RectangleWideCircleTop, _
                                    WindowTypes.RectangleWideCircleBottom, WindowTypes.CircleShapeInRectangleInShape
                                    ' For these shapes, an even WideCount gives WideCount/2 - 1
                                    ' radius bars and an odd one gives (WideCount - 1)/2. For
                                    ' example, 4 gives 1 and 5 gives 2. The result is turned into
                                    ' text to find the answer by name.
                                    If (WideCount / 2) = CInt(WideCount / 2) Then
                                        WorkingGlass.Questions("Number of Radius Bars").CurrentAnswer = WorkingGlass.Questions("Number of Radius Bars").Answers(CStr(WideCount / 2 - 1))
                                    Else
                                        WorkingGlass.Questions("Number of Radius Bars").CurrentAnswer = WorkingGlass.Questions("Number of Radius Bars").Answers(CStr((WideCount - 1) / 2))
                                    End If
                                ' Other shapes get one fewer radius bar than WideCount. For
                                ' example, 3 gives 2.
                                Case Else
                                    WorkingGlass.Questions("Number of Radius Bars").CurrentAnswer = WorkingGlass.Questions("Number of Radius Bars").Answers(CStr(WideCount - 1))
                            End Select
                        End If
                    End If
                Case UCase("Number of Spokes")
                Case UCase("Number of Radius Bars")
                    ' A positive radius-bar count unlocks Hub Type. A count of zero does not lock
                    ' it again.
                    If CInt(WorkingGlass.Questions("Number of Radius Bars").CurrentFloatValue) > 0 Then
                        WorkingGlass.Questions("Hub Type").Locked = False
                    End If
                Case UCase("Solid Hub Specify Width")
                    Dim col, Row As Single
                    GetStandardSpecifyHubWidthHeight(WorkingGlass, JoineryInfo, col, Row)
                    ' The height keeps the standard hub's proportion. For example, a width of 2
                    ' with Row 3 and col 4 gives a height of 2 × 3 / 4 = 1.5.
                    WorkingGlass.Questions("Solid Hub Specify Height").CurrentFloatValue = WorkingGlass.Questions("Solid Hub Specify Width").CurrentFloatValue * Row / col
            End Select
        End If

        'Changing the Grille Division Type forces a callback for all glasses
        'all other actions requiring a callback are performed on the current glass only
        Select Case changedquestion.BackendName
            ' Specify visibility and values are refreshed only on the owning pane.
            Case "Grille Division Type", "Custom Specify Type", "Lower Rectangle Specify Type"
                SetSpecifyVisibility(WorkingGlass)
                SetSpecifyValues(WorkingGlass)
        End Select

        If InStr(changedquestion.BackendName, "Horizontal Specify ") > 0 Or InStr(changedquestion.BackendName, "Vertical Specify ") > 0 Then
            ' If a specify value moved by no more than 0.00001, the questions are not passed on,
            ' so validation runs without a specific change to act on.
            If Abs(changedquestion.CurrentFloatValue - origquestion.CurrentFloatValue) <= 0.00001 Then
                'values are changing due to pan with antispan changes
                ValidateSpecifyOptions(WorkingGlass, Nothing, Nothing)
            Else
                ValidateSpecifyOptions(WorkingGlass, changedquestion, origquestion)
            End If
        Else
            ' All other changes, including Initialize's call with the same question twice, pass
            ' both questions to validation.
            ValidateSpecifyOptions(WorkingGlass, changedquestion, origquestion)
        End If
        ' This uses the saved flag rather than JoineryInfo, so the restore matches the
        ' ReorderGlass(False) call made at the start.
        If blnGlassReordered Then
            ReorderGlass(True)
        End If
    End Sub
End Class
