' Drives the grille questions for a window's glass panes. Initialize prepares each pane's shape,
' answers, visibility and defaults. QuestionChangeLogic reacts to one edited question by adjusting
' its pane, then copying settings to other panes and to later windows. Both methods share the
' JoineryI field, taken from the pane whose settings are in play. Its ReorderGlass flag decides
' whether the glass list is reordered with ReorderGlass(False) before the work and restored with
' ReorderGlass(True) after it. Panes are matched to a changed question by object identity, and
' each pane's settings are looked up in its Questions collection by backend name.
Option Strict Off
Imports ZALDETIA.Utility
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.WindowClassLibrary

Partial Public Class GP2
    Inherits clsGrillePattern

#Region "Class Variables And Properties"
    'Patterns and Custom Use these
    Public JoineryI As JoineryInfo
    ''' <summary>
    ''' Set to the glass list at the start of each pass, before any reordering is applied.
    ''' </summary>
    Public OrigWindowGlassList As GlassList

    ' Flag to avoid infinite looping
    Private m_Validate_Questions_Called As Boolean
#End Region

#Region "Initialize"
    ''' <summary>
    ''' Ensures the window has glass, fixes each pane's shape and answers, then hides the pattern's
    ''' own questions; any reorder done at the start is undone at the end.
    ''' </summary>
    Public Overrides Sub Initialize()
        ' When the window has no panes yet, DrawMe is called first; the count is checked again
        ' afterward so the rest runs only if panes now exist.
        If glass.Count <= 0 Then
            window.DrawMe()
        End If
        If glass.Count = 0 Then Exit Sub

        ' Validate_Questions runs before any pane is read, in both Initialize and
        ' QuestionChangeLogic.
        Validate_Questions()

        ' Initialize JoineryI with the current joinery type of the
        ' first pane of glass so that CustomizeGrilleInterface will
        ' only display the selected division type.
        If glass.Count > 0 Then
            JoineryI = GetPatternJoineryType(glass(0))
        End If

        ' Retrieve joinery type and orig glass list before processing
        ' glass to determine whether or not the list needs to be reordered.
        OrigWindowGlassList = glass
        ' ReorderGlass(False) here is paired with ReorderGlass(True) at the end of the method, and
        ' no exit lies between them, so a reordered list is always put back.
        If JoineryI.ReorderGlass Then
            ReorderGlass(False)
        End If

        Dim oP As Glass
        Dim selectedquestion As Question

        For Each oP In glass
            ' A shape of 0 means unset: the pane takes the window's type, and a window type of
            ' NONE falls back to RECTANGLE, so each pane leaves the loop with a nonzero shape.
            If oP.GlassShape = 0 Then
                oP.GlassShape = window.WindowType
                If oP.GlassShape = WindowTypes.NONE Then
                    oP.GlassShape = WindowTypes.RECTANGLE
                End If
            End If

            ' Per pane the order is: validate answers, reset the division type, fetch joinery, set
            ' visibility, then apply company defaults, so the defaults come after the reset.
            ValidateCurrentAnswers(oP)

            ' Set default answer for Grille Division Question
            selectedquestion = oP.Questions("Grille Division Type")
            ' Answers(0) is simply the first answer in the list, whatever its name; this drops any
            ' earlier division choice on every pane.
            selectedquestion.CurrentAnswer = selectedquestion.Answers(0)

            ' Retrieve joinery type for each pane of glass
            GetPatternJoineryType(oP)

            ' Change questions for specific pane of glass
            SetVisibility(oP)

            ' User Setting or zaldetia_dll settings by changing XML files
            SetCompanyDefaults(oP)
        Next

        'Make all Questions Invisible 
        For Each selectedquestion In Questions
            ' This hides the pattern-level Questions collection, not the per-pane questions
            ' handled in the loop above.
            selectedquestion.Visible = False
        Next

        ' Reorder glass list back to original order if necessary.
        If JoineryI.ReorderGlass Then
            ReorderGlass(True)
        End If
    End Sub
#End Region

#Region "Question Change Logic"
    ''' <summary>
    ''' Handles one edited question. It finds the owning pane and applies pane-level rules. It
    ''' copies the division type from the first pane to the rest, and copies daylight openings and
    ''' spacing to panes at other start points and to later windows. It also clamps daylight
    ''' openings to the joinery maximum.
    ''' </summary>
    Public Overrides Sub QuestionChangeLogic(ByVal changedquestion As Question, ByVal origquestion As Question)
        Dim p As Integer
        Dim oP2, oP As Glass
        Dim selectedquestion As Question
        Dim paneJoinery As JoineryInfo

        If glass.Count = 0 Then Exit Sub

        Validate_Questions()

        If glass.Count > 0 Then
            ' Retrieve joinery type of glass that contains changed question
            For Each oP In glass
                ' Ownership is by reference: a pane owns the change only if its question under the
                ' same backend name is the very object passed in. If no pane matches, JoineryI
                ' keeps its previous value.
                If changedquestion Is oP.Questions(changedquestion.BackendName) Then
                    JoineryI = GetPatternJoineryType(oP)
                    Exit For
                End If
            Next
        End If

        ' Retrieve joinery type and orig glass list before processing
        ' glass to determine whether or not the list needs to be reordered.
        OrigWindowGlassList = glass
        If JoineryI.ReorderGlass Then
            ReorderGlass(False)
        End If

        ' thissamelocation stays True only when the owning pane is first in the possibly reordered
        ' list; any earlier pane sets it False. When a match is found, oP is left pointing at the
        ' owning pane, which later steps rely on.
        Dim thissamelocation As Boolean = True
        ' Count to see if any glass before comes before changed pane of glass
        For Each oP In glass
            If changedquestion Is oP.Questions(changedquestion.BackendName) Then
                Exit For
            Else
                thissamelocation = False
            End If
            p = p + 1
        Next

        ' Detailed logic for changing the settings happens here
        Select Case UCase(changedquestion.BackendName)
            Case UCase("Grille Division Type")
                ' InStr with CompareMethod.Text matches "Typical" anywhere in the answer text,
                ' ignoring case, so an answer merely containing it qualifies.
                If InStr(changedquestion.CurrentStringValue, "Typical", CompareMethod.Text) > 0 Then
                    SetStandardPrairieNum()
                ElseIf UCase(changedquestion.CurrentStringValue) = UCase("None") Then
                End If
            Case UCase("Horizontal Bar Daylight Opening")
                ' Keeps the pane's horizontal and vertical daylight openings equal when the
                ' horizontal one is edited.
                oP.Questions("Vertical Bar Daylight Opening").CurrentFloatValue = changedquestion.CurrentFloatValue
            Case UCase("Bring Horizontal Bars Through"), UCase("Bring Vertical Bars Through")
                If changedquestion.CurrentStringValue = "No" Then
                End If
        End Select
        ' A "Custom" division picks the Custom Specify Type from the joinery's start and end
        ' points. Daylight opening to daylight opening gives "Daylight Opening", glass to centre
        ' line gives "CL Coordinates from Glass", and OS frame to centre line gives "CL
        ' Coordinates from OS Unit". Every other pair leaves the answer unchanged.
        If changedquestion.BackendName = "Grille Division Type" _
            And changedquestion.CurrentStringValue = "Custom" Then
            Select Case JoineryI.DivisionStartPoint
                Case DivisionStartPointEnum.Based_From_DaylightOpening
                    Select Case JoineryI.DivisionEndPoint
                        Case DivisionType.CenterLine
                        Case DivisionType.DaylightOpening
                            oP.Questions("Custom Specify Type").CurrentAnswer = oP.Questions("Custom Specify Type").Answers("Daylight Opening")
                    End Select
                Case DivisionStartPointEnum.Based_From_Glass
                    Select Case JoineryI.DivisionEndPoint
                        Case DivisionType.CenterLine
                            oP.Questions("Custom Specify Type").CurrentAnswer = oP.Questions("Custom Specify Type").Answers("CL Coordinates from Glass")
                        Case DivisionType.DaylightOpening
                    End Select
                Case DivisionStartPointEnum.Based_From_OS_Frame
                    Select Case JoineryI.DivisionEndPoint
                        Case DivisionType.CenterLine
                            oP.Questions("Custom Specify Type").CurrentAnswer = oP.Questions("Custom Specify Type").Answers("CL Coordinates from OS Unit")
                        Case DivisionType.DaylightOpening
                    End Select
            End Select
        End If

        If changedquestion.BackendName = "Custom Specify Type" Then
            Select Case origquestion.CurrentStringValue
                Case ""
            End Select
        End If

        ' Runs only when the change came from the first pane. The first pass of the loop skips
        ' that pane, since the flag is still True, and then clears the flag, so each later pane
        ' gets a copy. With three panes, pane 0 is skipped and panes 1 and 2 take the new division
        ' type.
        If thissamelocation Then
            Select Case changedquestion.BackendName
                Case "Grille Division Type"
                    For Each oP In glass
                        If Not thissamelocation Then
                            selectedquestion = oP.Questions(changedquestion.BackendName)
                            If selectedquestion.QuestionType = QuestionTypes.ComboBox Or selectedquestion.QuestionType = QuestionTypes.RadioButton Then
                                ' A "None" choice is not copied, so other panes keep their
                                ' division type. Other choices are copied by the answer's backend
                                ' name, and "Custom" also sets the bars to "Top & Bottom" and
                                ' "Left & Right".
                                If changedquestion.CurrentStringValue <> "None" Then
                                    selectedquestion.CurrentAnswer = selectedquestion.Answers(changedquestion.CurrentAnswer.BackendName)
                                    If selectedquestion.CurrentStringValue = "Custom" Then
                                        oP.Questions("Horizontal Bars").CurrentAnswer = oP.Questions("Horizontal Bars").Answers("Top & Bottom")
                                        oP.Questions("Vertical Bars").CurrentAnswer = oP.Questions("Vertical Bars").Answers("Left & Right")
                                    End If
                                End If
                            Else
                                ' Non-choice questions copy the raw value: numeric ones as a
                                ' float, anything else as a string.
                                If selectedquestion.QuestionType = QuestionTypes.FreeNumeric Then
                                    selectedquestion.CurrentFloatValue = changedquestion.CurrentFloatValue
                                Else
                                    selectedquestion.CurrentStringValue = changedquestion.CurrentStringValue
                                End If
                            End If
                        End If
                        thissamelocation = False
                    Next
            End Select
        End If
        ' Skipped when the changed and original question are the same object.
        If changedquestion IsNot origquestion Then
            Select Case changedquestion.BackendName
                Case "Horizontal Bar Daylight Opening", "Vertical Bar Daylight Opening", _
                        "Grille Bar Spacing"
                    ' For all other panes in the same location
                    ' set same values of these settings
                    For Each oP2 In glass
                        ' Panes whose start point differs from the owning pane in X or Y get the
                        ' new value. Panes sharing that start point, the owning pane included, are
                        ' left as they are. A horizontal change is also written to the vertical
                        ' value.
                        If oP2.StartX <> oP.StartX Or _
                                oP2.StartY <> oP.StartY Then
                            selectedquestion = oP2.Questions(changedquestion.BackendName)
                            selectedquestion.CurrentFloatValue = changedquestion.CurrentFloatValue
                            If selectedquestion.Visible Then
                            End If
                            Select Case changedquestion.BackendName
                                Case "Horizontal Bar Daylight Opening"
                                    oP2.Questions("Vertical Bar Daylight Opening").CurrentFloatValue = changedquestion.CurrentFloatValue
                            End Select
                        End If

                        ' The limit comes from the owning pane's joinery, not oP2's, and is
                        ' applied after copying to every pane in the list, the owning pane
                        ' included. With a maximum of 3.5, a value of 4 becomes 3.5; a maximum of
                        ' 0 or less turns the check off.
                        paneJoinery = GetPatternJoineryType(oP)
                        ' Validate current value not greater than max daylight opening.
                        If paneJoinery.MaxDaylightOpening > 0 Then
                            If oP2.Questions("Vertical Bar Daylight Opening").CurrentFloatValue _
                                    > paneJoinery.MaxDaylightOpening Then
                                oP2.Questions("Vertical Bar Daylight Opening").CurrentFloatValue _
                                        = paneJoinery.MaxDaylightOpening
                            End If
                            If oP2.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue _
                                    > paneJoinery.MaxDaylightOpening Then
                                oP2.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue _
                                        = paneJoinery.MaxDaylightOpening
                            End If
                        End If
                    Next
                    ' Propagation to other windows runs only for a visible question and uses the
                    ' owning pane's values after clamping.
                    If changedquestion.Visible Then
                        ' Set values for all other windows on the same elevation
                        Dim foundChange As Boolean = False
                        Dim windowB As Boolean = False
                        Dim newwindow As Window
                        ' windowB marks reaching the current window, and foundChange is set only
                        ' at the end of that pass. As a result, only windows listed after the
                        ' current one are updated, while earlier windows and this one are
                        ' untouched.
                        For Each newwindow In grilleEngine.Windows
                            If newwindow Is window Then
                                windowB = True
                            End If
                            If foundChange Then
                                For Each oP2 In newwindow.glass
                                    If oP2.Questions("Horizontal Bar Daylight Opening") IsNot Nothing Then
                                        oP2.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue = oP.Questions("Horizontal Bar Daylight Opening").CurrentFloatValue
                                    End If
                                    If oP2.Questions("Vertical Bar Daylight Opening") IsNot Nothing Then
                                        ' The vertical daylight opening is copied only to panes
                                        ' whose "Bring Vertical Bars Through" question exists and
                                        ' is answered "No"; the horizontal opening and the spacing
                                        ' are copied whenever the target question exists.
                                        If Not IsNothing(oP2.Questions("Bring Vertical Bars Through")) _
                                                AndAlso oP2.Questions("Bring Vertical Bars Through").CurrentStringValue = "No" Then
                                            oP2.Questions("Vertical Bar Daylight Opening").CurrentFloatValue = oP.Questions("Vertical Bar Daylight Opening").CurrentFloatValue
                                        End If
                                    End If
                                    If oP2.Questions("Grille Bar Spacing") IsNot Nothing Then
                                        oP2.Questions("Grille Bar Spacing").CurrentFloatValue = oP.Questions("Grille Bar Spacing").CurrentFloatValue
                                    End If
                                Next
                            End If
                            If windowB Then foundChange = True
                        Next
                    End If
            End Select
        End If

        ' Undoes the reorder done near the top of the method when JoineryI calls for it.
        If JoineryI.ReorderGlass Then
            ReorderGlass(True)
        End If
    End Sub
#End Region

End Class
