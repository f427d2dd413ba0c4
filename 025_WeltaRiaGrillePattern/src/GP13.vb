' Prepares, updates and lays out per-glass grille questions for a window, with spokes, radius
' bars, hub type and lite counts feeding a config string. Initialize, QuestionChangeLogic and
' ApplyLayout share the glass list, JoineryI and OrigWindowGlassList. Each may reorder the glass
' first when JoineryI.ReorderGlass is set, working on the reordered list. Before reordering, each
' stores the current list in OrigWindowGlassList, and ReorderGlass(True) later puts that stored
' list back into both glass and window.glass.
Option Strict Off
Option Explicit On
Imports WeltaRia.CommonLibrary
Partial Public Class GP13
    Inherits clsGrillePattern
    ''' <summary>
    ''' Joinery settings whose ReorderGlass flag decides whether the glass list is swapped; set by
    ''' QuestionChangeLogic and ApplyLayout, so Initialize's checks see whatever value was last
    ''' assigned.
    ''' </summary>
    Dim JoineryI As JoineryInfo

    ''' <summary>
    ''' Glass order captured just before a reorder; ReorderGlass(True) returns this list so the
    ''' original order can be restored.
    ''' </summary>
    Public OrigWindowGlassList As GlassList

    Public Overrides Sub Initialize()
        Dim QCounter As Integer
        Dim QAnswer As Answer
        Dim GlassI As Glass
        Dim QQuestion As Question

        ' An empty list gets one window.DrawMe call; if glass is still empty afterwards, nothing
        ' is initialized.
        If glass.Count <= 0 Then
            window.DrawMe()
        End If
        If glass.Count = 0 Then Exit Sub
        Validate_Questions()
        For Each GlassI In glass
            ' A shape of 0 is treated as unset and takes the window type, so the shape Select
            ' further down has a value to match.
            If GlassI.GlassShape = 0 Then
                GlassI.GlassShape = window.WindowType
            End If
        Next
        ' Snapshot taken before any reorder so the final ReorderGlass(True) can restore this
        ' order.
        OrigWindowGlassList = glass
        If JoineryI.ReorderGlass Then
            ReorderGlass()
        End If
        For Each GlassI In glass
            ' Open Hub is made visible before the defaulting loop, so it can be picked if it is
            ' the first visible Hub Type answer.
            GlassI.Questions("Hub Type").Answers("Open Hub").Visible = True
            For Each QQuestion In GlassI.Questions
                ' Each combo question defaults to its first visible answer; a question with no
                ' visible answer keeps its current one.
                If QQuestion.QuestionType = QuestionTypes.clsComboBox Or QQuestion.QuestionType = QuestionTypes.clsComboBoxStandard Then
                    For QCounter = 0 To QQuestion.Answers.Count - 1
                        If QQuestion.Answers.Item(QCounter).Visible Then
                            QQuestion.CurrentAnswer = QQuestion.Answers.Item(QCounter)
                            Exit For
                        End If
                    Next
                End If
            Next
            Select Case GlassI.GlassShape
                ' These four bypass shapes start at 3 wide with 1 radius bar; the other listed
                ' shapes keep the defaults chosen above.
                Case WindowTypes.window_ByPass_Frame_1Center_2SideHorn, WindowTypes.window_ByPass_Frame_2ndSash_RadiusTL, WindowTypes.window_ByPass_Frame_RadiusTL_RadiusBL, WindowTypes.window_ByPass_Frame_RadiusTR_RadiusBR
                    GlassI.Questions("Number Wide").CurrentAnswer = GlassI.Questions("Number Wide").Answers(CStr(3))
                    GlassI.Questions("Number of Radius Bars").CurrentAnswer = GlassI.Questions("Number of Radius Bars").Answers(CStr(1))
                Case WindowTypes.window_Casement_Frame_Trapezoid
                Case WindowTypes.window_Casement_Frame_RadiusBL_RadiusBR, WindowTypes.window_Casement_Frame_SplitTop, WindowTypes.window_Vent_Frame_RadiusBL_RadiusBR
                Case WindowTypes.window_FrenchCasement_Frame_RadiusTL_RadiusTR
                Case WindowTypes.window_TwoWideFixed_Frame_RadiusTR_RadiusBR
            End Select

            ' Typical is forced and run through the change logic as if chosen by the user. That
            ' call overwrites OrigWindowGlassList with the already reordered list, so the saved
            ' snapshot is put back afterwards to keep the final restore pointing at the
            ' pre-reorder order.
            QQuestion = GlassI.Questions("Grille Division Type")
            QQuestion.CurrentAnswer = QQuestion.Answers("Typical")
            Dim SavedOrigGlassList As GlassList = OrigWindowGlassList
            QuestionChangeLogic(QQuestion, QQuestion)
            OrigWindowGlassList = SavedOrigGlassList

            SetCompanyDefaults(GlassI)

        Next
        For Each GlassI In glass
            QAnswer = GlassI.Questions("Grille Division Type").Answers("None")
            ' The None division is hidden when there is only one glass and offered when there are
            ' several.
            If glass.Count = 1 Then
                QAnswer.Visible = False
            Else
                QAnswer.Visible = True
            End If
        Next
        ' Pattern-level questions are all hidden; per-glass visibility is then rebuilt by
        ' SetVisibility.
        For Each QQuestion In Questions
            QQuestion.Visible = False
        Next
        For Each GlassI In glass
            SetVisibility(GlassI)
        Next
        If JoineryI.ReorderGlass Then
            ReorderGlass(True)
        End If
    End Sub

    ''' <summary>
    ''' Applies the side effects of one changed question to the glass that owns it, then runs
    ''' ValidateSpecifyOptions on that glass.
    ''' </summary>
    Public Overrides Sub QuestionChangeLogic(ByVal changedquestion As Question, ByVal origquestion As Question)
        Dim ThisGlass As Glass
        If glass.Count = 0 Then Exit Sub
        If glass.Count > 0 Then
            For Each ThisGlass In glass
                ' Ownership is tested by reference (Is) against the same-named question of each
                ' glass; if no glass matches, JoineryI keeps its previous value.
                If changedquestion Is ThisGlass.Questions(changedquestion.BackendName) Then
                    JoineryI = GetJoineryType(ThisGlass)
                    Exit For
                End If
            Next
        End If
        OrigWindowGlassList = glass
        If JoineryI.ReorderGlass Then
            ReorderGlass()
        End If

        'This searches through each Glass in the GlassList until the Glass that owns the changedquestion is found.
        For Each ThisGlass In glass
            If ThisGlass.Questions(changedquestion.BackendName) Is changedquestion Then
                Exit For
            End If
        Next
        Dim iLastBar As Single
        ' Backend names are compared upper-cased, so matching ignores case.
        Select Case UCase(changedquestion.BackendName)
            Case UCase("Grille Division Type")
                Select Case UCase(ThisGlass.Questions("Grille Division Type").CurrentStringValue)
                    Case UCase("Typical")
                    Case UCase("Aligned")
                    Case UCase("Custom Aligned")
                    Case UCase("Custom")
                    Case UCase("None")
                    Case UCase("Specify Radius")
                    Case UCase("Specify X Locations")
                End Select
            Case UCase("Align Radius Bars with All Verticals")
            Case UCase("Hub Type")
            Case UCase("Number Wide")
                ' Radius bars follow Number Wide only while Lower Rectangle Pattern is visible and
                ' the bar count is nonzero; 4 wide gives 4/2-1 = 1 bar, 5 wide gives (5-1)/2 = 2
                ' bars, looked up as answers "1" and "2".
                If ThisGlass.Questions("Lower Rectangle Pattern").Visible Then
                    iLastBar = ThisGlass.Questions("Number Wide").CurrentFloatValue
                    If ThisGlass.Questions("Number of Radius Bars").CurrentFloatValue <> 0 Then
                        ' Even test: half the width equals its integer conversion only for even
                        ' counts.
                        If iLastBar / 2 = CInt(iLastBar / 2) Then
                            ThisGlass.Questions("Number of Radius Bars").CurrentAnswer = ThisGlass.Questions("Number of Radius Bars").Answers(CStr(iLastBar / 2 - 1))
                        Else
                            ThisGlass.Questions("Number of Radius Bars").CurrentAnswer = ThisGlass.Questions("Number of Radius Bars").Answers(CStr((iLastBar - 1) / 2))
                        End If
                    End If
                End If
            Case UCase("Number of Spokes")
            Case UCase("Number of Radius Bars")
                ' Hub Type is unlocked once at least one radius bar is chosen; it is not relocked
                ' here.
                If CInt(ThisGlass.Questions("Number of Radius Bars").CurrentFloatValue) > 0 Then
                    ThisGlass.Questions("Hub Type").Locked = False
                End If
            ' Either specify type refreshes which specify fields show and their values.
            Case UCase("Custom Specify Type"), UCase("Lower Rectangle Specify Type")
                SetSpecifyVisibility(ThisGlass)
                SetSpecifyValues(ThisGlass)
        End Select
        ' Runs for every changed question, including those with no case above.
        ValidateSpecifyOptions(ThisGlass, changedquestion, origquestion)

        If JoineryI.ReorderGlass Then
            ReorderGlass(True)
        End If
    End Sub

    Public Overrides Sub ApplyLayout()
        Dim ThisGlass As Glass
        Dim gh, gw As Integer
        Dim hhreq, wwreq As Boolean
        Dim goodGs As Boolean

        ' No layout is produced when the grille app is named None or there is no glass.
        If Grilleapp.DisplayName = "None" Then Exit Sub
        If glass.Count = 0 Then Exit Sub
        ' A first glass with no questions means setup has not run yet, so Initialize builds them;
        ' otherwise the existing ones are validated.
        If glass(0).Questions.Count = 0 Then
            Initialize()
        Else
            Validate_Questions()
        End If

        GrilleBars.Clear()

        If glass.Count > 0 Then
            ' The reorder decision comes from the first glass and is kept in blnGlassReordered,
            ' because JoineryI is reassigned per glass inside the loop below.
            JoineryI = GetJoineryType(glass(0))
        End If
        OrigWindowGlassList = glass
        Dim blnGlassReordered As Boolean = JoineryI.ReorderGlass
        If JoineryI.ReorderGlass Then
            ReorderGlass()
        End If
        For Each ThisGlass In glass
            ' Glasses whose division type name contains Typical get the standard settings.
            If InStr(ThisGlass.Questions("Grille Division Type").CurrentAnswer.BackendName, "Typical") > 0 Then
                SetStandards(ThisGlass)
            End If
        Next
        Dim quest As Question
        Dim ans As Answer
        For Each ThisGlass In glass
        quest = ThisGlass.Questions("Grille Division Type")
        ans = quest.Answers(quest.CurrentAnswer.BackendName)
        'If the selected grille division type is hidden then we assign the first visible answer instead
        If ans.Visible = False Then
            For Each ans In quest.Answers
                If ans.Visible Then
                    quest.CurrentAnswer = ans
                    Exit For
                End If
            Next
        End If
        Next

        GrilleBars.Clear()

        Dim ThisGlassHasGrill As Boolean = False
        If Not Grilleapp Is Nothing And glass.Count > 0 Then
            If Grilleapp.DisplayName <> "None" Then ThisGlassHasGrill = True
        End If

        If ThisGlassHasGrill Then


            For Each ThisGlass In glass

                wwreq = False
                hhreq = False
                JoineryI = GetJoineryTypeForPattern(ThisGlass)
                ' A zero bar thickness defaults to 0.25, but only when the grille app has
                ' questions.
                If Grilleapp.BarThickness = 0 Then
                    If Grilleapp.Questions.Count > 0 Then
                        Grilleapp.BarThickness = 0.25
                    End If
                End If
                SetVisibility(ThisGlass)

                ValidateSpecifyOptions(ThisGlass, Nothing, Nothing)

                ' The gothic pattern is applied for every division type except None.
                If ThisGlass.Questions("Grille Division Type").CurrentStringValue <> "None" Then
                    ApplyGothicPattern(ThisGlass)
                End If

                ' Standard is Yes when each visible Number Wide and Number High equals the gw and
                ' gh values passed to SetGothicStandards; a hidden count counts as matching.
                goodGs = SetGothicStandards(ThisGlass, gw, gh)
                If ThisGlass.Questions("Number Wide").Visible Then
                    If ThisGlass.Questions("Number Wide").CurrentFloatValue = gw Then
                        wwreq = True
                    End If
                Else
                    wwreq = True
                End If
                If ThisGlass.Questions("Number High").Visible Then
                    If ThisGlass.Questions("Number High").CurrentFloatValue = gh Then
                        hhreq = True
                    End If
                Else
                    hhreq = True
                End If
                If wwreq And hhreq Then
                    ThisGlass.Questions("Standard").CurrentAnswer = ThisGlass.Questions("Standard").Answers("Yes")
                Else
                    ThisGlass.Questions("Standard").CurrentAnswer = ThisGlass.Questions("Standard").Answers("No")
                End If
                'Create config string
                ThisGlass.Questions("Grille Config String").CurrentStringValue = ThisGlass.Questions("Number of Spokes").CurrentFloatValue & "S" & ThisGlass.Questions("Number of Radius Bars").CurrentFloatValue

                ' The hub suffix is R for Open Hub, CR for Split Hub and IR for anything else, so
                ' 4 spokes and 2 radius bars with a split hub give 4S2CR.
                If ThisGlass.Questions("Hub Type").CurrentStringValue = "Open Hub" Then
                    ThisGlass.Questions("Grille Config String").CurrentStringValue = ThisGlass.Questions("Grille Config String").CurrentStringValue & "R"
                Else
                    If ThisGlass.Questions("Hub Type").CurrentStringValue = "Split Hub" Then
                        ThisGlass.Questions("Grille Config String").CurrentStringValue = ThisGlass.Questions("Grille Config String").CurrentStringValue & "CR"
                    Else
                        ThisGlass.Questions("Grille Config String").CurrentStringValue = ThisGlass.Questions("Grille Config String").CurrentStringValue & "IR"
                    End If
                End If
                ' With more than one lite in both directions the lite total is prefixed, so 3 wide
                ' by 2 high turns 4S2R into 6L:4S2R.
                If ThisGlass.Questions("Number Wide").CurrentFloatValue > 1 And ThisGlass.Questions("Number High").CurrentFloatValue > 1 Then
                    ThisGlass.Questions("Grille Config String").CurrentStringValue = (ThisGlass.Questions("Number Wide").CurrentFloatValue * ThisGlass.Questions("Number High").CurrentFloatValue) & "L:" & ThisGlass.Questions("Grille Config String").CurrentStringValue
                End If

                ' Lite counts are computed after the config string is finished for this glass.
                CalcNumLites(ThisGlass)

            Next
        End If
        ' Restores the original order using the flag saved before the loop.
        If blnGlassReordered Then
            ReorderGlass(True)
        End If
    End Sub

    ''' <summary>
    ''' Keeps glass and window.glass on the same list; a Nothing result leaves both unchanged.
    ''' </summary>
    Sub ReorderGlass(Optional ByVal ResetToOriginal As Boolean = False)
        Dim NewGlassList As New GlassList
        NewGlassList = ReorderGlass(glass, ResetToOriginal)
        If Not IsNothing(NewGlassList) Then
            glass = NewGlassList
            window.glass = NewGlassList
        End If
    End Sub
    ''' <summary>
    ''' With ResetToOriginal set, the stored OrigWindowGlassList is returned. Otherwise
    ''' CustomReorderGlass gets first say; when it returns Nothing, a two-glass list [A, B] becomes
    ''' [B, A] and any other count is returned unchanged.
    ''' </summary>
    Function ReorderGlass(ByVal FullGlassList As GlassList, Optional ByVal ResetToOriginal As Boolean = False) As GlassList
        If ResetToOriginal Then
            Dim GL As New GlassList
            GL = OrigWindowGlassList
            Return GL
        End If
        Dim GList As GlassList
        GList = FullGlassList
        Dim GL2 As GlassList = CustomReorderGlass(window, GList)
        If IsNothing(GL2) Then
            Dim glasscount As Integer = FullGlassList.Count
            If glasscount = 2 Then
                GL2 = New GlassList
                GL2.Add(FullGlassList(1))
                GL2.Add(FullGlassList(0))
            Else
                GL2 = GList
            End If
        End If
        Return GL2
    End Function

    ''' <summary>
    ''' Recursive product on Single; any value at or below 1 returns 1, so 4 gives 4*3*2*1 = 24 and
    ''' 2.5 gives 2.5*1.5*1 = 3.75.
    ''' </summary>
    Function Factorial(ByVal number As Single) As Single
        If number <= 1 Then
            Return 1
        Else
            Return number * Factorial(number - 1)
        End If
    End Function
End Class
