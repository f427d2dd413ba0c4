' Decides which grille application and pattern each window may use, orders the windows into
' answering steps, lays out grille bars step by step, and finds vertical connection points between
' neighbouring windows. ApplyGrilles drives the main path: ValidateGrilles resets and refilters
' visibility, FilterPatternsPerShape applies exclusions and repairs each window's selection,
' SetupSteps builds the ordered Steps list, and then each step's pattern is laid out. Shape rules
' are kept locally in the IsGPIValid overloads and the nested pattern classifier. Exclusions,
' none-detection, custom step order and copy or mirror checks go to the LibraryObject's
' WindowQuestionFiltering functions. The Steps list is shared state: the connection-point search
' reads bars from windows in earlier steps, so step order changes its results.
Option Strict Off
Option Explicit On
Imports System
Imports ZALDETIA.CommonLibrary
Imports ZALDETIA.Interface
Imports System.Collections
Imports System.Linq


''' <summary>
''' Grille engine whose public overrides change a window's application or pattern and then rely on
''' ApplyGrilles or the validation helpers to bring visibility, selections and steps back in line.
''' Most checks return early or fall back to defaults when LibraryObject is Nothing.
''' </summary>
Public Class VSAGrilleEngine
    Inherits clsGrilleEngine
    ''' <summary>
    ''' Negated and passed to LoadGrillesTruncations for each step that ApplyGrilles lays out.
    ''' </summary>
    Private DeleteGrilleValid As Boolean = False
    ''' <summary>
    ''' Set once SetupSteps or SetupSubUnitSteps has run ValidateGrilles and FilterPatternsPerShape.
    ''' After that, later step setups on this engine skip that pass, while ApplyGrilles still
    ''' validates on every call.
    ''' </summary>
    Private QChangeLogicRan As Boolean
    ''' <summary>
    ''' Set True by ValidateGrilles. FilterPatternsPerShape runs its shape-only, row and width
    ''' checks only while this is True, so a call made before any validation goes straight to
    ''' exclusions and selection repair.
    ''' </summary>
    Private m_bUseNewPatternFiltering As Boolean

    ''' <summary>
    ''' Each window holds its own application objects, so the shared application is matched by
    ''' DisplayName and the window's own copy is applied through its GAI. Windows with no match keep
    ''' their current application, and the function returns False whatever was applied.
    ''' </summary>
    Public Overrides Function ApplyCommonGrilleAppToWindowSet(ByVal grilleapp As AGrilleApp, ByVal windowset As AWindowset) As Boolean
        For Each oW As AWindow In windowset.Windows
            Dim oGA As AGrilleApp = Nothing
            For Each oCandidate As AGrilleApp In oW.AllGrilleApps
                If oCandidate.DisplayName = grilleapp.DisplayName Then
                    oGA = oCandidate
                    Exit For
                End If
            Next
            If oGA Is Nothing = False Then
                ApplyAppAndQuestions(oW, oGA.GAI)
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Switches a window to the application with the given GAI while carrying over the answers of
    ''' the current application's questions. Answers are matched by BackendName. The old answers are
    ''' captured into three parallel arrays (names, answers, answered-by) that share the index
    ''' ntemp. They are written back only after the new application has been initialized, and
    ''' nothing changes when the GAI is unknown or the target application is hidden.
    ''' </summary>
    Public Sub ApplyAppAndQuestions(ByVal oW As AWindow, ByVal GAI As Integer)
        Dim questionnames() As String = Nothing
        Dim questionanswers() As String = Nothing
        Dim answeredbys() As AnsweredBy = Nothing
        Dim i As Integer
        Dim ntemp As Integer
        ' Resolved from the window's own list, so a GAI the window does not offer yields Nothing
        ' and the whole body is skipped.
        Dim ganew As AGrilleApp = oW.GetGrilleApp(GAI)
        Dim aAppsExceptions As String()
        Dim q As Question
        aAppsExceptions = Nothing
        If oW.Grilleapp Is Nothing = False AndAlso ganew Is Nothing = False Then
            ' Backend names in this list are left out of the snapshot; a Nothing result means
            ' every question of the current application is captured.
            aAppsExceptions = GetSyncExceptionList(oW.Grilleapp, ganew)
        End If
        If ganew Is Nothing = False Then
            If oW.Grilleapp Is Nothing = False Then
                ntemp = 0
                ' Each kept question grows all three arrays by one slot with ReDim Preserve, so
                ' for any index i the name, answer and answered-by values describe the same
                ' question.
                For Each q In oW.Grilleapp.Questions
                    If aAppsExceptions Is Nothing OrElse Array.IndexOf(aAppsExceptions, q.BackendName) < 0 Then
                        ReDim Preserve questionnames(ntemp)
                        ReDim Preserve questionanswers(ntemp)
                        ReDim Preserve answeredbys(ntemp)
                        questionnames(ntemp) = q.BackendName
                        answeredbys(ntemp) = q.AnsweredBy
                        Select Case q.QuestionType
                            Case QuestionTypes.FreeNumeric
                                ' With Option Strict Off the numeric value is stored as text and
                                ' converted back on restore, e.g. 1.5 is kept as "1.5" and
                                ' assigned back as 1.5.
                                questionanswers(ntemp) = q.CurrentFloatValue
                            Case QuestionTypes.FreeFormText
                                questionanswers(ntemp) = q.CurrentStringValue
                            Case Else
                                If IsNothing(q.CurrentAnswer) = False Then
                                    ' Choice questions are remembered by the chosen answer's
                                    ' BackendName. An unanswered one is stored as an empty string,
                                    ' and the restore step applies it only if the new question has
                                    ' an answer under that name.
                                    questionanswers(ntemp) = q.CurrentAnswer.BackendName
                                Else
                                    questionanswers(ntemp) = ""
                                End If
                        End Select
                        ntemp = ntemp + 1
                    End If
                Next q
            End If
            ' A hidden target application leaves the window's application, answers and AnsweredBy
            ' flag exactly as they were.
            If ganew.Visible Then
                oW.Grilleapp = ganew
                ' Initialize runs before the restore loop, so the carried answers are written onto
                ' the freshly initialized application.
                oW.Grilleapp.Initialize()
                oW.GrilleAppAnsweredBy = AnsweredBy.User
                ' Restoring needs a non-empty snapshot and a new application with questions. The
                ' Nothing check inside the loop skips names the new application does not have,
                ' e.g. a captured "Color" with no "Color" question is dropped.
                If questionnames Is Nothing = False And ganew.Questions.Count > 0 Then
                    For i = 0 To UBound(questionnames)
                        If (Not (ganew.Questions(questionnames(i))) Is Nothing) Then
                            Select Case ganew.Questions(questionnames(i)).QuestionType
                                Case QuestionTypes.FreeNumeric
                                    ganew.Questions(questionnames(i)).CurrentFloatValue = questionanswers(i)
                                Case QuestionTypes.FreeFormText
                                    ganew.Questions(questionnames(i)).CurrentStringValue = questionanswers(i)
                                Case Else
                                    ' A choice answer is copied only when the new question offers
                                    ' an answer with the same backend name; otherwise the new
                                    ' question keeps whatever Initialize gave it.
                                    If (Not (ganew.Questions(questionnames(i)).Answers(questionanswers(i))) Is Nothing) Then
                                        ganew.Questions(questionnames(i)).CurrentAnswer = ganew.Questions(questionnames(i)).Answers(questionanswers(i))
                                    End If

                            End Select
                            ' Copying AnsweredBy keeps a question the user answered marked as
                            ' user-answered after the switch, even when its value could not be
                            ' restored.
                            ganew.Questions(questionnames(i)).AnsweredBy = answeredbys(i)
                        End If
                    Next i
                    ' QuestionChangeLogic fires once, with the first question as both arguments,
                    ' and only when the snapshot held at least two questions (UBound above zero).
                    ' A single carried question does not trigger it.
                    If UBound(questionnames) > 0 And oW.Grilleapp.Questions.Count > 0 Then
                        oW.Grilleapp.QuestionChangeLogic(oW.Grilleapp.Questions(0), oW.Grilleapp.Questions(0))
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same DisplayName matching as ApplyCommonGrilleAppToWindowSet, but over every window of the
    ''' engine instead of one window set; it also returns False regardless.
    ''' </summary>
    Public Overrides Function ApplyCommonGrilleAppToAllWindowSets(ByVal grilleapp As AGrilleApp) As Boolean
        For Each oW As AWindow In Windows
            Dim oGA As AGrilleApp = Nothing
            For Each oCandidate As AGrilleApp In oW.AllGrilleApps
                If oCandidate.DisplayName = grilleapp.DisplayName Then
                    oGA = oCandidate
                    Exit For
                End If
            Next
            If oGA Is Nothing = False Then
                ApplyAppAndQuestions(oW, oGA.GAI)
            End If
        Next
        Return False
    End Function
    ''' <summary>
    ''' Applies the pattern with the same GPI to every window of the engine, skipping windows where
    ''' it would be missing, hidden, or already selected. Returns False regardless.
    ''' </summary>
    Public Overrides Function ApplyCommonGrillePatternToAllWindowSets(ByVal grillepattern As AGrillePattern) As Boolean
        Dim GPToApply As AGrillePattern
        Dim ApplyGP As Boolean
        For Each oW As AWindow In Windows
            GPToApply = oW.GetGrillePattern(grillepattern.GPI)
            ApplyGP = True
            ' Applied only when the window has a pattern with this GPI, its full list still holds
            ' that pattern by DisplayName, the pattern is visible, and the window's current
            ' pattern has a different GPI. Example: a window already on GPI 5 skips a request for
            ' GPI 5.
            If Not (GPToApply Is Nothing) AndAlso Not (oW.AllGrillePatterns(GPToApply.DisplayName) Is Nothing) Then
                If GPToApply.Visible Then
                    If Not oW.GrillePattern Is Nothing Then
                        'Dont re apply the same gp to a window that already has that gp
                        If oW.GrillePattern.GPI = GPToApply.GPI Then
                            ApplyGP = False
                        End If
                    End If
                Else
                    'Dont apply patterns that arent visible
                    ApplyGP = False
                End If
            Else
                'Dont re apply gp's that we have removed
                ApplyGP = False
            End If
            ' ApplyGrillePatternToWindow looks the pattern up again by GPI on the window, so the
            ' window's own pattern object is the one installed.
            If ApplyGP Then ApplyGrillePatternToWindow(oW, GPToApply)
        Next
        Return False
    End Function
    ''' <summary>
    ''' Same four skip rules as ApplyCommonGrillePatternToAllWindowSets, limited to the windows of
    ''' one window set.
    ''' </summary>
    Public Overrides Function ApplyCommonGrillePatternToWindowSet(ByVal grillepattern As AGrillePattern, ByVal windowset As AWindowset) As Boolean
        Dim GPToApply As AGrillePattern
        Dim ApplyGP As Boolean
        For Each oW As AWindow In windowset.Windows
            GPToApply = oW.GetGrillePattern(grillepattern.GPI)
            ApplyGP = True
            If Not (GPToApply Is Nothing) AndAlso Not (oW.AllGrillePatterns(GPToApply.DisplayName) Is Nothing) Then
                If GPToApply.Visible Then
                    If Not oW.GrillePattern Is Nothing Then
                        'Dont re apply the same gp to a window that already has that gp
                        If oW.GrillePattern.GPI = GPToApply.GPI Then
                            ApplyGP = False
                        End If
                    End If
                Else
                    'Dont apply patterns that arent visible
                    ApplyGP = False
                End If
            Else
                'Dont re apply gp's that we have removed
                ApplyGP = False
            End If
            If ApplyGP Then ApplyGrillePatternToWindow(oW, GPToApply)
        Next
        Return False
    End Function
    ''' <summary>
    ''' Full rebuild of grille layout: revalidate visibility, rebuild steps, clear old bars, lay out
    ''' each step's pattern in step order, then run the library hooks around it.
    ''' ApplyConnectionPointsToWindow and ApplyConnectionPointsToWindowSet call it after storing new
    ''' points.
    ''' </summary>
    Public Overrides Sub ApplyGrilles()
        Dim oGlass As Glass
        Dim oStep As [Step]
        ' NOTE: Added based on ticket #2429
        ValidateGrilles()
        'Need to refilter patterns per shape.
        ' Patterns are being expanded and not removed when they should not be visible and should be removed
        FilterPatternsPerShape(Me)

        ' Steps must be built after selections settle, because windows whose application or
        ' pattern is none are not stepped.
        SetupSteps()
        For Each oStep In Steps
            ' Bars of every stepped pattern and each glass's TDL list are emptied first, so
            ' ApplyLayout below starts from nothing instead of adding to an earlier layout.
            oStep.window.Grillepattern.GrilleBars.Clear()
            For Each oGlass In oStep.window.glass
                oGlass.TDLGlass.Clear()
            Next
        Next
        ' Library hook that sees the engine after clearing and before any layout.
        LibraryObject.RunPKLibraryClassFunction(210, "WindowQuestionFiltering", "BeforeGrillesApplied", New Object() {Me})
        ' Layouts run in Steps order, the same order GetPreviousVerticalGrilleBars walks when it
        ' collects bars from windows stepped before a given glass.
        For Each oStep In Steps
            If oStep.window.Grilleapp Is Nothing = False AndAlso oStep.window.Grillepattern Is Nothing = False Then
                oStep.window.Grillepattern.ApplyLayout()
                ' Truncations are loaded on the window group that owns the stepped window, once
                ' per laid-out step.
                oStep.window.ParentWindowset.ParentWindowGroup.LoadGrillesTruncations(Not DeleteGrilleValid)
                LibraryObject.RunPKLibraryClassFunction(210, "WindowQuestionFiltering", "AfterGrillesAppliedToWindow", New Object() {Me, oStep.window})
            End If
        Next oStep
        ' Sub-unit steps only receive the per-window library hook here; no separate layout is run
        ' for them.
        Dim oSubUnitSteps As StepList = SetupSubUnitSteps()
        For Each oStep In oSubUnitSteps
            If oStep.window.Grilleapp Is Nothing = False AndAlso oStep.window.Grillepattern Is Nothing = False Then
                LibraryObject.RunPKLibraryClassFunction(210, "WindowQuestionFiltering", "AfterGrillesAppliedToWindow", New Object() {Me, oStep.window})
            End If
        Next oStep
        Dim oW As AWindow
        ' HasConnectionPointsWindow is evaluated for every window of the engine before the
        ' stacking and final library hooks run.
        For Each oW In Windows
            HasConnectionPointsWindow(oW)
        Next
        LibraryObject.RunPKLibraryClassFunction(210, "WindowQuestionFiltering", "GenerateStackingAlignmentPoints", New Object() {Me})
        LibraryObject.RunPKLibraryClassFunction(210, "WindowQuestionFiltering", "AfterGrillesApplied", New Object() {Me})

    End Sub
    ''' <summary>
    ''' Rebuilds the engine's Steps list, which decides the order in which windows are answered and
    ''' laid out. When the first window set is not custom-mulled, each set is ordered on its own by
    ''' glass span. Otherwise the whole engine is ordered row by row in SetupStepsSideBySide. A
    ''' library-supplied order may then replace the result, and pattern questions are hidden
    ''' afterwards.
    ''' </summary>
    Public Overrides Sub SetupSteps()
        Dim nStepNumber As Integer
        Dim stTempSteps As StepList, stProxySteps As StepList, stCustomSteps As StepList
        Dim oStep As [Step]

        Dim oWindowList As WindowList
        Dim oWindowset As AWindowset
        Dim oWindow As AWindow
        Dim bNeedsSideBySide As Boolean
        Dim nI As Integer
        'We need to validate grilles before we perform the logic that follows
        ' or we get duplicate steps
        Dim bValidated As Boolean = True
        ' Validation must come first or duplicate steps appear. The flag limits it to the first
        ' step setup on this engine.
        If Not Me.QChangeLogicRan Then
            ValidateGrilles()
            FilterPatternsPerShape(Me)
            Me.QChangeLogicRan = True
        End If

        ' Steps is rebuilt from scratch on every call, so no earlier order survives.
        Steps.Clear()
        ' Only the first window set's CustomMulling flag decides between per-set ordering and the
        ' whole-engine row ordering.
        If WindowSets(0).CustomMulling = False Then
            For Each oWindowset In WindowSets
                oWindowList = New WindowList
                For Each oWindow In oWindowset.Windows
                    ' A window qualifies only with both an application and a pattern, neither of
                    ' them none, and glass present after an optional redraw. Both none checks
                    ' report True when no library object is loaded, so then no window qualifies.
                    If oWindow.Grilleapp Is Nothing = False And oWindow.Grillepattern Is Nothing = False Then
                        If GrilleAppIsNone(oWindow.Grilleapp) = False And GrillePatternIsNone(oWindow.Grillepattern) = False Then
                            If WindowHasGlass(oWindow) = True Then
                                oWindowList.Add(oWindow)
                            End If
                        End If
                    End If

                Next
                If oWindowList.Count > 0 Then
                    Dim bSash As Boolean = False
                    ' The set counts as having a sash when any window has exactly two lites
                    ' stacked apart in DO coordinates. Example: lites at DOStartY 0 with height 30
                    ' and at DOStartY 32, since 32 > 0 + 30.
                    For Each oWin As AWindow In oWindowList
                        If oWin.glass.Count = 2 AndAlso (oWin.glass.Item(0).DOStartY > (oWin.glass.Item(1).DOStartY + oWin.glass.Item(1).DOHeight) _
                        Or (oWin.glass.Item(1).DOStartY > (oWin.glass.Item(0).DOStartY + oWin.glass.Item(0).DOHeight))) Then
                            bSash = True
                        End If
                    Next

                    'Default to bottom to top
                    bNeedsSideBySide = True
                    ' A single custom combo window in the set switches the whole set from
                    ' largest-span-first to the sash and smallest-span rule below.
                    For Each oWindow In oWindowList
                        If oWindow.WindowType = WindowTypes.CustomCombo Then
                            bNeedsSideBySide = False
                            Exit For
                        End If
                    Next
                    ' One window is picked per pass, so Count passes are enough to step every
                    ' qualifying window in the set.
                    For nI = 0 To oWindowList.Count - 1
                        Dim dLengthOfLowestGlass As Single = 0
                        Dim oWindowtoStep As AWindow = Nothing
                        For Each oWindow In oWindowList
                            Dim bAlreadyDone As Boolean
                            Dim dCurLengthOfLowestGlass As Single
                            bAlreadyDone = False
                            'make sure window hasnt already been stepped 
                            For Each oStep In Steps
                                If oWindow Is oStep.window Then
                                    bAlreadyDone = True
                                End If
                            Next

                            If bAlreadyDone = False Then
                                ' Span runs from the first lite's StartY to the bottom of the last
                                ' lite in list order. Example: first StartY 0 and last StartY 30
                                ' with Height 20 give 50.
                                If oWindow.glass.Count > 0 Then
                                    'figure the distance from the top glass to bottom glass
                                    dCurLengthOfLowestGlass = (oWindow.glass(oWindow.glass.Count - 1).StartY + oWindow.glass(oWindow.glass.Count - 1).Height) - oWindow.glass(0).StartY
                                    '09/20/2017 - Ticket #3681 - we were bringing back the incorrect window. 
                                    ' For example, if a complex part did not get an answer on the answer here end up in the first step (SideBySide)
                                    ' and the rest were Custom, we were bringing the widest one back first. This allows the custom window that is not
                                    ' answered to come back first.
                                    If bNeedsSideBySide = True Then
                                        ' Largest span wins here. The Nothing test lets the first
                                        ' candidate win even when its span is 0, so a window is
                                        ' always picked while unstepped ones remain.
                                        If dLengthOfLowestGlass < dCurLengthOfLowestGlass Or oWindowtoStep Is Nothing Then
                                            oWindowtoStep = oWindow
                                            dLengthOfLowestGlass = dCurLengthOfLowestGlass
                                        End If
                                    Else
                                        'this line added 2/8/2013 to handle sash windows
                                        If bSash = True AndAlso oWindow.glass.Count = 2 AndAlso (oWindow.glass.Item(0).DOStartY > (oWindow.glass.Item(1).DOStartY + oWindow.glass.Item(1).DOHeight) _
                            Or (oWindow.glass.Item(1).DOStartY > (oWindow.glass.Item(0).DOStartY + oWindow.glass.Item(0).DOHeight))) Then
                                            oWindowtoStep = oWindow
                                            dLengthOfLowestGlass = dCurLengthOfLowestGlass
                                            Exit For
                                        Else
                                            If dLengthOfLowestGlass > dCurLengthOfLowestGlass Or oWindowtoStep Is Nothing Then
                                                oWindowtoStep = oWindow
                                                dLengthOfLowestGlass = dCurLengthOfLowestGlass
                                            End If
                                        End If

                                    End If

                                End If
                            End If
                        Next oWindow

                        If oWindowtoStep Is Nothing = False Then
                            oStep = New [Step]
                            oStep.window = oWindowtoStep
                            ' nStepNumber is not reset between window sets, so numbering continues
                            ' across sets starting from 0.
                            oStep.StepNumber = nStepNumber
                            Steps.Add(oStep)
                            nStepNumber = nStepNumber + 1
                        End If

                    Next
                End If
            Next
        Else
            ' The whole engine is ordered row by row; sub-unit expansion is off, so each step is a
            ' top-level window.
            Steps = SetupStepsSideBySide(Me, False)
        End If
        stTempSteps = New StepList
        stProxySteps = New StepList
        stCustomSteps = New StepList
        ' A copy of the default steps is handed to the library so it can build its own order
        ' without touching Steps.
        stProxySteps.AddRange(Steps)
        'Find out if there any custom CPK Code
        stCustomSteps = SetupCustomSteps(Windows.Item(0).ParentWindowset.ParentWindowGroup, stProxySteps)
        'The above step returns nothing if not applicable
        If IsNothing(stCustomSteps) = False Then
            stTempSteps.AddRange(stCustomSteps)
        End If
        ' Library steps replace the defaults only when the counts match, e.g. 4 default and 4
        ' custom steps. A library result of 3 steps is ignored and the default order stays.
        If IsNothing(stTempSteps) = False AndAlso stTempSteps.Count > 0 AndAlso stTempSteps.Count = Steps.Count Then
            Steps = stTempSteps
        End If

        ' Pattern questions are hidden on every window that has a pattern and glass, whether or
        ' not it was stepped.
        For Each oW As AWindow In Windows
            If oW.GrillePattern Is Nothing = False And oW.glass.Count > 0 Then
                For Each q As Question In oW.Grillepattern.Questions
                    q.Visible = False
                Next
            End If
        Next
    End Sub
    ''' <summary>
    ''' Orders windows row by row, bottom-up by ascending start Y. Within a row it uses the same
    ''' span and sash rules as SetupSteps. Step numbers are taken from the list count, so they are
    ''' consecutive from 0. With SubUnitSteps True, each chosen window is replaced by its glass-type
    ''' sub-units.
    ''' </summary>
    Private Function SetupStepsSideBySide(ByVal SourceEngine As AGrilleEngine, ByVal SubUnitSteps As Boolean) As StepList
        ' A missing engine returns Nothing instead of an empty list; SetupSteps assigns that
        ' straight into Steps.
        If SourceEngine Is Nothing Then Return Nothing
        Dim nI As Integer
        Dim dLengthOfLowestGlass As Single
        Dim oWindowtoStep As AWindow

        Dim oTempWindowList As WindowList = New WindowList
        Dim oSteps As StepList = New StepList
        Dim oStep As [Step]
        Dim dColumns() As Double = Nothing
        Dim dRows() As Double = Nothing
        Dim oTempWindowList2 As WindowList

        Dim bNeedsSideBySide As Boolean

        '08/13/2018 - Ticket #4418 - we were adding windows that have null grillapps 
        Dim oSelectedList As System.Collections.Generic.List(Of AWindow) = New System.Collections.Generic.List(Of AWindow)(SourceEngine.Windows.Count)
        ' Every window of the engine is considered at once, across all window sets, unlike the
        ' per-set loop in SetupSteps.
        oTempWindowList.AddRange(SourceEngine.Windows)

        'Sort them so we can answer grilles from left to right, bottom to top
        GetWindowLocations(oTempWindowList, dColumns, dRows)
        If dRows Is Nothing = False Then
            'Sort them so we can answer grilles from left to right, bottom to top
            Array.Sort(dRows)

            ' Rows are visited from the smallest start Y upward, and each row is fully stepped
            ' before the next.
            For Each RowLoc As Double In dRows
                ' Only windows that belong to this row and can hold grilles come back; a tall
                ' window is placed in the highest-Y row it touches.
                oTempWindowList2 = GetWindowsInRow(oTempWindowList, RowLoc, dRows)
                ' The selection below is repeated once per window in the row; once the row is
                ' exhausted, oSelectedList makes the repeats add nothing.
                For Each win1 As AWindow In oTempWindowList2
                    Dim bSash As Boolean = False
                    Dim oWindow As AWindow
                    ' The sash flag is worked out per row here, not per window set as in
                    ' SetupSteps.
                    For Each oWin As AWindow In oTempWindowList2
                        If oWin.glass.Count = 2 AndAlso (oWin.glass.Item(0).DOStartY > (oWin.glass.Item(1).DOStartY + oWin.glass.Item(1).DOHeight) _
                            Or (oWin.glass.Item(1).DOStartY > (oWin.glass.Item(0).DOStartY + oWin.glass.Item(0).DOHeight))) Then
                            bSash = True
                        End If
                    Next

                    'Check each row of windows, if they all have a custom shape, we don't need
                    '    to order by logical X order, else we do 
                    'Default to bottom to top unless a custom window is in the block of windows:
                    bNeedsSideBySide = True
                    For Each oWindow In oTempWindowList2
                        If oWindow.WindowType = WindowTypes.CustomCombo Then
                            bNeedsSideBySide = False
                            Exit For
                        End If
                    Next
                    ' Each pass picks at most one unselected window from the row.
                    For nI = 0 To oTempWindowList2.Count - 1
                        dLengthOfLowestGlass = 0
                        oWindowtoStep = Nothing
                        For Each oWindow In oTempWindowList2
                            Dim bAlreadyDone As Boolean
                            Dim dCurLengthOfLowestGlass As Single
                            bAlreadyDone = False
                            bAlreadyDone = oSelectedList.Contains(oWindow)
                            If bAlreadyDone = False Then
                                ' No glass-count guard is needed because GetWindowsInRow admits
                                ' only windows with glass.
                                dCurLengthOfLowestGlass = (oWindow.glass(oWindow.glass.Count - 1).StartY + oWindow.glass(oWindow.glass.Count - 1).Height) - oWindow.glass(0).StartY
                                '09/20/2017 - Ticket #3681 - we were bringing back the incorrect window. 
                                ' For example, if a complex part did not get an answer on the answer here end up in the first step (SideBySide)
                                ' and the rest were Custom, we were bringing the widest one back first. This allows the custom window that is not
                                ' answered to come back first.
                                If bNeedsSideBySide = True Then
                                    If dLengthOfLowestGlass < dCurLengthOfLowestGlass Or oWindowtoStep Is Nothing Then
                                        oWindowtoStep = oWindow
                                        dLengthOfLowestGlass = dCurLengthOfLowestGlass
                                    End If
                                Else
                                    'this line added 2/8/2013 to handle sash windows
                                    If bSash = True AndAlso oWindow.glass.Count = 2 AndAlso (oWindow.glass.Item(0).DOStartY > (oWindow.glass.Item(1).DOStartY + oWindow.glass.Item(1).DOHeight) _
                                                Or (oWindow.glass.Item(1).DOStartY > (oWindow.glass.Item(0).DOStartY + oWindow.glass.Item(0).DOHeight))) Then
                                        oWindowtoStep = oWindow
                                        dLengthOfLowestGlass = dCurLengthOfLowestGlass
                                        Exit For
                                    Else
                                        If dLengthOfLowestGlass > dCurLengthOfLowestGlass Or oWindowtoStep Is Nothing Then
                                            oWindowtoStep = oWindow
                                            dLengthOfLowestGlass = dCurLengthOfLowestGlass
                                        End If
                                    End If

                                End If

                            End If
                        Next oWindow
                        If oWindowtoStep Is Nothing = False Then
                            '08/13/2018 - Ticket #4418 - we were adding windows that have null grillapps 
                            oSelectedList.Add(oWindowtoStep)
                            ' Sub-unit mode steps the chosen window's glass-type sub-units, sorted
                            ' by IMulledStartYXComparer, instead of the window itself. A window
                            ' with no such sub-units adds no step.
                            If SubUnitSteps = True Then
                                Dim WDList As WindowList
                                WDList = GetFlatWindowList(oWindowtoStep.SubUnits)
                                '7/27/11 for sub units == sort based on mullion windows as well
                                WDList.Sort(New IMulledStartYXComparer)
                                For Each oWD As AWindow In WDList
                                    oStep = New [Step]
                                    oStep.window = oWD
                                    ' StepNumber is taken from the list count, so numbers stay
                                    ' consecutive from 0 across rows and sub-units.
                                    oStep.StepNumber = oSteps.Count
                                    oSteps.Add(oStep)
                                Next
                            Else
                                oStep = New [Step]
                                oStep.window = oWindowtoStep
                                oStep.StepNumber = oSteps.Count
                                oSteps.Add(oStep)
                            End If
                        End If
                    Next

                Next win1
            Next RowLoc
        End If

        SetupStepsSideBySide = oSteps
    End Function
    ''' <summary>
    ''' Returns the windows of oWindowlist that belong to the row at RowYLoc and can hold grilles. A
    ''' window belongs when its StartY lies within 1/64 of the row or the window spans across it. It
    ''' is dropped if it also meets any row with a larger Y in RowYLocs, so each window lands in
    ''' exactly one row.
    ''' </summary>
    Private Function GetWindowsInRow(ByVal oWindowlist As WindowList, ByVal RowYLoc As Double, ByVal RowYLocs As Double()) As WindowList
        ' 1/64 is 0.015625 in the same units as StartY and EndY, and absorbs small round-off in
        ' window positions.
        Dim ToleranceValue As Single = 1 / 64
        Dim WindowsInOneRow As WindowList = New WindowList
        Dim bCorrectRow As Boolean
        Dim oTempWindow As AWindow
        Dim dTempLoc As Double
        If oWindowlist Is Nothing = False Then
            For Each oTempWindow In oWindowlist
                bCorrectRow = False
                ' Example with rows 0 and 40: a window with StartY 0 and EndY 80 matches row 0 by
                ' its start, but it also spans 40, so the loop below removes it from row 0 and it
                ' is returned for row 40 instead.
                If Math.Abs(oTempWindow.StartY - RowYLoc) <= ToleranceValue OrElse (oTempWindow.EndY > RowYLoc AndAlso oTempWindow.StartY < RowYLoc) Then
                    ' 5/21/10 - If window is touching another row higher up, don't let it be in this row
                    ' 5/26/10 - small roundoff issues happening here - test for intersection instead of touching
                    ' - Logic needs to be the same as in FixBrandTDL.CheckRowColumnBarsAndWindows
                    bCorrectRow = True
                    ' Only rows with a larger Y than the current one can take a window away, which
                    ' keeps the same rule as row and column bar checks elsewhere.
                    For Each dTempLoc In RowYLocs
                        If dTempLoc > RowYLoc Then
                            If Math.Abs(oTempWindow.StartY - dTempLoc) <= ToleranceValue OrElse (oTempWindow.EndY > dTempLoc AndAlso oTempWindow.StartY < dTempLoc) Then
                                bCorrectRow = False
                            End If
                        End If
                    Next
                    ' Eligibility matches SetupSteps: application and pattern present, neither
                    ' none, and glass present after an optional DrawMe.
                    If bCorrectRow = True AndAlso oTempWindow.Grilleapp Is Nothing = False AndAlso oTempWindow.Grillepattern Is Nothing = False Then
                        'Don't want to add windows that we do not put grilles in
                        'Grilleapp will not be null if user skips to Sash step.
                        '     added check for GrillePatternIsNone
                        If GrilleAppIsNone(oTempWindow.Grilleapp) = False And GrillePatternIsNone(oTempWindow.Grillepattern) = False Then
                            If WindowHasGlass(oTempWindow) = True Then
                                WindowsInOneRow.Add(oTempWindow)
                            End If
                        End If
                    End If
                End If
            Next
        End If

        GetWindowsInRow = WindowsInOneRow
    End Function
    ''' <summary>
    ''' Collects the distinct StartY and StartX values of the windows into two ascending arrays
    ''' returned through the ByRef parameters. A Nothing list leaves both arrays untouched.
    ''' </summary>
    Public Sub GetWindowLocations(ByVal oWindowList As WindowList, ByRef ColumnXLoc() As Double, ByRef RowYLoc() As Double)
        Dim nTotalWindows As Integer
        Dim nNumberColumns As Integer
        Dim NumberRows As Integer
        Dim oTempWindow As AWindow
        Dim UniqueYLocs As Hashtable = New Hashtable
        Dim UniqueXLocs As Hashtable = New Hashtable
        Dim RowsAlreadyChecked As ArrayList = New ArrayList
        Dim dRowLoc As Single, dColumnLoc As Single
        Dim nCount As Integer
        Dim oUnitLogicWindow As AWindow
        If IsNothing(oWindowList) = False Then
            For Each oTempWindow In oWindowList
                ' The Hashtable keys drop only exact duplicates, so start Y values of 10 and
                ' 10.001 become two separate rows.
                If UniqueYLocs.ContainsKey(oTempWindow.StartY) = False Then
                    UniqueYLocs.Add(oTempWindow.StartY, oTempWindow.StartY)
                End If
                If oTempWindow.StartX = 0 And oTempWindow.StartY = 0 Then oUnitLogicWindow = oTempWindow
                nTotalWindows = nTotalWindows + 1
                If UniqueXLocs.ContainsKey(oTempWindow.StartX) = False Then
                    UniqueXLocs.Add(oTempWindow.StartX, oTempWindow.StartX)
                End If
            Next

            'loop through each spot in the unit and find the windows there that need to me checked
            '5/21/10 - replacing NumOfRowsOrColumns method with direct counting
            NumberRows = UniqueYLocs.Count
            nNumberColumns = UniqueXLocs.Count

            If Not IsNothing(UniqueYLocs) AndAlso Not IsNothing(UniqueXLocs) Then
                ' Arrays are sized from the distinct-value counts. An empty list gives a bound of
                ' -1, which yields zero-length arrays, so callers loop over nothing instead of
                ' seeing Nothing.
                ReDim Preserve RowYLoc(UniqueYLocs.Keys.Count - 1)
                ReDim Preserve ColumnXLoc(UniqueXLocs.Keys.Count - 1)
                nCount = 0
                ' Hashtable key order is arbitrary, which is why both arrays are sorted after
                ' being filled.
                For Each dRowLoc In UniqueYLocs.Keys
                    RowYLoc(nCount) = dRowLoc
                    nCount = nCount + 1
                Next
                Array.Sort(RowYLoc)
                nCount = 0
                For Each dColumnLoc In UniqueXLocs.Keys
                    ColumnXLoc(nCount) = dColumnLoc
                    nCount = nCount + 1
                Next
                Array.Sort(ColumnXLoc)
            End If
        End If
    End Sub
    ' Added because we now work with virtual glass objects rather than window objects
    Public Function WindowHasGlass(ByVal ow As AWindow) As Boolean
        ' Returns True when the window already has glass or gets glass after DrawMe is called on
        ' it; False for Nothing or a window still without glass after drawing.
        WindowHasGlass = False
        If Not ow Is Nothing Then
            If ow.glass.Count > 0 Then
                Return True
            Else
                ow.DrawMe()
                If ow.glass.Count > 0 Then
                    Return True
                End If
            End If
        End If
    End Function

    'Purpose: Used for setting up the steps in US
    Public Function SetupSubUnitSteps() As StepList
        ' Builds steps for glass-type sub-unit windows and returns them as a new list, leaving the
        ' engine's Steps untouched. ApplyGrilles uses the result only for its per-window library
        ' hook. The ordering rules copy SetupSteps, but candidates come from GetFlatWindowList of
        ' each set.
        SetupSubUnitSteps = New StepList
        Dim nStepNumber As Integer
        Dim oStep As [Step]

        Dim oWindowList As WindowList
        Dim oWindowset As AWindowset
        Dim oWindow As AWindow
        Dim bNeedsSideBySide As Boolean
        Dim nI As Integer
        Dim oTempWindow As AWindow

        'We need to validate grilles before we perform the logic that follows
        ' or we get duplicate steps
        Dim bValidated As Boolean = True
        ' Shares the validation flag with SetupSteps, so whichever of the two runs first does the
        ' single validation pass.
        If Not Me.QChangeLogicRan Then
            ValidateGrilles()
            FilterPatternsPerShape(Me)
            Me.QChangeLogicRan = True
        End If

        SetupSubUnitSteps.Clear()
        If WindowSets(0).CustomMulling = False Then
            For Each oWindowset In WindowSets
                oWindowList = New WindowList
                ' Flattening replaces each set's windows with their glass-type sub-units at any
                ' depth; a top-level window that is not glass-type is not a candidate itself.
                For Each oTempWindow In GetFlatWindowList(oWindowset.Windows)
                    If oTempWindow.Grilleapp Is Nothing = False And oTempWindow.Grillepattern Is Nothing = False Then
                        If GrilleAppIsNone(oTempWindow.Grilleapp) = False And GrillePatternIsNone(oTempWindow.Grillepattern) = False Then
                            ' Same glass test as WindowHasGlass, written inline: a window without
                            ' glass is drawn once and kept only if glass appears.
                            If oTempWindow.glass.Count > 0 Then
                                oWindowList.Add(oTempWindow)
                            Else
                                oTempWindow.DrawMe()
                                If oTempWindow.glass.Count > 0 Then
                                    oWindowList.Add(oTempWindow)
                                End If
                            End If
                        End If
                    End If
                Next
                If oWindowList.Count > 0 Then
                    Dim bSash As Boolean = False
                    For Each oWin As AWindow In oWindowList
                        If oWin.glass.Count = 2 AndAlso (oWin.glass.Item(0).DOStartY > (oWin.glass.Item(1).DOStartY + oWin.glass.Item(1).DOHeight) _
                            Or (oWin.glass.Item(1).DOStartY > (oWin.glass.Item(0).DOStartY + oWin.glass.Item(0).DOHeight))) Then
                            bSash = True
                        End If
                    Next

                    'Default to bottom to top
                    bNeedsSideBySide = True
                    For Each oWindow In oWindowList
                        If oWindow.WindowType = WindowTypes.CustomCombo Then
                            bNeedsSideBySide = False
                            Exit For
                        End If
                    Next
                    For nI = 0 To oWindowList.Count - 1
                        Dim dLengthOfLowestGlass As Single = 0
                        Dim oWindowtoStep As AWindow = Nothing
                        For Each oWindow In oWindowList
                            Dim bAlreadyDone As Boolean
                            Dim dCurLengthOfLowestGlass As Single
                            bAlreadyDone = False
                            'make sure window hasnt already been stepped 
                            For Each oStep In SetupSubUnitSteps
                                If oWindow Is oStep.window Then
                                    bAlreadyDone = True
                                End If
                            Next

                            If bAlreadyDone = False Then
                                'figure the distance from the top glass to bottom glass
                                dCurLengthOfLowestGlass = (oWindow.glass(oWindow.glass.Count - 1).StartY + oWindow.glass(oWindow.glass.Count - 1).Height) - oWindow.glass(0).StartY
                                '09/20/2017 - Ticket #3681 - we were bringing back the incorrect window. 
                                ' For example, if a complex part did not get an answer on the answer here end up in the first step (SideBySide)
                                ' and the rest were Custom, we were bringing the widest one back first. This allows the custom window that is not
                                ' answered to come back first.
                                If bNeedsSideBySide = True Then
                                    If dLengthOfLowestGlass < dCurLengthOfLowestGlass Or oWindowtoStep Is Nothing Then
                                        oWindowtoStep = oWindow
                                        dLengthOfLowestGlass = dCurLengthOfLowestGlass
                                    End If
                                Else
                                    'this line added 2/8/2013 to handle sash windows
                                    If bSash = True AndAlso oWindow.glass.Count = 2 AndAlso (oWindow.glass.Item(0).DOStartY > (oWindow.glass.Item(1).DOStartY + oWindow.glass.Item(1).DOHeight) _
                                        Or (oWindow.glass.Item(1).DOStartY > (oWindow.glass.Item(0).DOStartY + oWindow.glass.Item(0).DOHeight))) Then
                                        oWindowtoStep = oWindow
                                        dLengthOfLowestGlass = dCurLengthOfLowestGlass
                                        Exit For
                                    Else
                                        '$48415                                        
                                        If dLengthOfLowestGlass > dCurLengthOfLowestGlass Or oWindowtoStep Is Nothing Then
                                            oWindowtoStep = oWindow
                                            dLengthOfLowestGlass = dCurLengthOfLowestGlass
                                        End If
                                    End If

                                End If

                            End If
                        Next oWindow
                        ' Numbering restarts at 0 for this list and, as in SetupSteps, continues
                        ' across window sets.
                        If oWindowtoStep Is Nothing = False Then

                            oStep = New [Step]
                            oStep.window = oWindowtoStep
                            oStep.StepNumber = nStepNumber
                            SetupSubUnitSteps.Add(oStep)
                            nStepNumber = nStepNumber + 1
                        End If

                    Next
                End If
            Next
        Else
            ' 03/10/2010 - Fixing Grille order for sub units in bay
            SetupSubUnitSteps = SetupStepsSideBySide(Me, True)
        End If
        ' Hides pattern questions on top-level windows with a pattern and glass, as SetupSteps
        ' does.
        For Each ow As AWindow In Windows
            If Not ow.GrillePattern Is Nothing And ow.glass.Count > 0 Then
                For Each q As Question In ow.Grillepattern.Questions
                    q.Visible = False
                Next
            End If
        Next
    End Function
    ''' <summary>
    ''' True when the window has real (non-none) grilles, its pattern's "Bring Vertical Bars
    ''' Through" question offers "Custom Aligned", and at least one connection point can be found.
    ''' The per-glass questions are checked again inside GetConnectionPointsWindow.
    ''' </summary>
    Public Overrides Function HasConnectionPointsWindow(ByVal window As AWindow) As Boolean
        If window.Grilleapp Is Nothing = False And window.Grillepattern Is Nothing = False Then
            If GrilleAppIsNone(window.Grilleapp) = False And GrillePatternIsNone(window.Grillepattern) = False Then
                Dim oQ As Question, oPL As PointList
                oQ = window.Grillepattern.Questions.Item("Bring Vertical Bars Through")
                If oQ Is Nothing = False Then
                    If oQ.Answers.Item("Custom Aligned") Is Nothing = False Then
                        oPL = GetConnectionPointsWindow(window)
                        If oPL.Count > 0 Then Return True
                    End If
                End If
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Stops at the first window with points; when none has any, the function ends without a Return
    ''' and yields False.
    ''' </summary>
    Public Overrides Function HasConnectionPointsWindowSet(ByVal windowset As AWindowset) As Boolean
        For Each ow As AWindow In windowset.Windows
            If HasConnectionPointsWindow(ow) = True Then Return True
        Next
    End Function
    ''' <summary>
    ''' Builds one point per distinct vertical bar X reaching this window from earlier steps. It
    ''' only looks at lites whose own copy of "Bring Vertical Bars Through" offers "Custom Aligned".
    ''' Every point takes the window's StartY as its Y, and the result is sorted by X.
    ''' </summary>
    Public Overrides Function GetConnectionPointsWindow(ByVal window As AWindow) As PointList
        GetConnectionPointsWindow = New PointList
        Dim bMatchesOther As Boolean
        If window.Grilleapp Is Nothing = False And window.Grillepattern Is Nothing = False Then
            If GrilleAppIsNone(window.Grilleapp) = False And GrillePatternIsNone(window.Grillepattern) = False Then
                For Each oG As Glass In window.glass
                    Dim oQ As Question, oPL As GrilleBarList, oGB As GrilleBar
                    oQ = oG.Questions.Item("Bring Vertical Bars Through")
                    If oQ Is Nothing = False Then
                        If oQ.Answers.Item("Custom Aligned") Is Nothing = False Then
                            ' Bars come from windows stepped before this lite, plus synthetic bars
                            ' placed in gaps between lites and between adjacent windows.
                            oPL = GetPreviousVerticalGrilleBars(oG)
                            For Each oGB In oPL
                                bMatchesOther = False
                                ' A bar within BarThickness of an existing point reuses it.
                                ' Example: with a thickness of 0.75, a point at X 10 absorbs a bar
                                ' at X 10.5 and no second point is added.
                                For Each oP As Point In GetConnectionPointsWindow
                                    If Math.Abs(oP.X - oGB.DrawStartX) <= window.Grilleapp.BarThickness Then
                                        bMatchesOther = True
                                        Exit For
                                    End If
                                Next
                                If bMatchesOther = False Then
                                    Dim oP As Point
                                    oP = New Point
                                    oP.X = oGB.DrawStartX
                                    oP.Y = window.StartY
                                    GetConnectionPointsWindow.Add(oP)
                                End If
                            Next
                        End If
                    End If
                Next
            End If
        End If
        ' Sorting also drops points with equal X, because SortPoints only accepts X values
        ' strictly above the last one taken.
        GetConnectionPointsWindow = SortPoints(GetConnectionPointsWindow)
    End Function
    ''' <summary>
    ''' Concatenates every window's points, then sorts once. Points from different windows with
    ''' exactly equal X collapse in SortPoints, but near-equal ones are kept separately.
    ''' </summary>
    Public Overrides Function GetConnectionPointsWindowSet(ByVal windowset As AWindowset) As PointList
        GetConnectionPointsWindowSet = New PointList
        Dim oPL1 As PointList
        oPL1 = New PointList
        For Each oW As AWindow In windowset.Windows
            oPL1 = GetConnectionPointsWindow(oW)
            For Each oP As Point In oPL1
                GetConnectionPointsWindowSet.Add(oP)
            Next
        Next
        GetConnectionPointsWindowSet = SortPoints(GetConnectionPointsWindowSet)
    End Function
    ''' <summary>
    ''' Selection sort by X. Each outer pass scans the whole list for the smallest X strictly
    ''' greater than the last X taken. Example: X values 5, 2, 8 give passes picking 2, then 5, then
    ''' 8. Repeated X values are taken once, so the result can be shorter than the input.
    ''' </summary>
    Public Function SortPoints(ByVal oPList As PointList) As PointList
        Dim PointListSorted As New PointList
        Dim PointLowestX As Point = Nothing
        Dim FloatLowXDone As Single
        For Each oPoint As Point In oPList
            For Each oPointToCompare As Point In oPList
                ' The strict comparison with FloatLowXDone is what moves each pass past the value
                ' taken by the previous one.
                If oPointToCompare.X > FloatLowXDone Then
                    If PointLowestX Is Nothing Then
                        PointLowestX = oPointToCompare
                    ElseIf oPointToCompare.X < PointLowestX.X Then
                        PointLowestX = oPointToCompare
                    End If
                End If
            Next
            If PointLowestX Is Nothing = False Then
                PointListSorted.Add(PointLowestX)
                FloatLowXDone = PointLowestX.X
            End If
            PointLowestX = Nothing
        Next
        Return PointListSorted
    End Function
    ''' <summary>
    ''' Stores user-chosen connection points on the window's pattern and forces "Custom Aligned" on
    ''' every lite. A full ApplyGrilles follows so the layout uses them. An empty point list,
    ''' missing grilles or a pattern without that answer changes nothing and skips the rebuild.
    ''' </summary>
    Public Overrides Sub ApplyConnectionPointsToWindow(ByVal window As AWindow, ByVal points As PointList)
        Dim bNeedsGrilleChange As Boolean
        If points.Count > 0 Then
            If window.Grilleapp Is Nothing = False And window.Grillepattern Is Nothing = False Then
                If GrilleAppIsNone(window.Grilleapp) = False And GrillePatternIsNone(window.Grillepattern) = False Then
                    Dim gp As AGrillePattern
                    gp = window.Grillepattern
                    Dim q As Question
                    q = gp.Questions.Item("Bring Vertical Bars Through")
                    If Not q Is Nothing Then
                        Dim a As Answer
                        a = q.Answers.Item("Custom Aligned")
                        If Not a Is Nothing Then
                            For Each og As Glass In window.glass
                                ' The lite's own question list is assumed to hold the same
                                ' question and answer as the pattern, as the per-lite clones made
                                ' in ApplyGrillePatternToWindow do.
                                og.Questions.Item("Bring Vertical Bars Through").Answers.Item("Custom Aligned").Visible = True
                                og.Questions.Item("Bring Vertical Bars Through").CurrentAnswer = og.Questions.Item("Bring Vertical Bars Through").Answers.Item("Custom Aligned")
                            Next
                            ' The caller's list object is stored, not a copy.
                            window.Grillepattern.SelectedConnectionPoints = points
                            bNeedsGrilleChange = True
                        End If
                    End If
                End If
            End If
        End If
        ' ApplyGrilles reruns validation, step setup and layout for the whole engine, not only for
        ' this window.
        If bNeedsGrilleChange = True Then
            ApplyGrilles()
        End If
    End Sub
    ''' <summary>
    ''' Same rules as ApplyConnectionPointsToWindow for each window of the set, all sharing one
    ''' point list, with a single ApplyGrilles after the loop instead of one per window.
    ''' </summary>
    Public Overrides Sub ApplyConnectionPointsToWindowSet(ByVal windowset As AWindowset, ByVal points As PointList)
        Dim bNeedsGrilleChange As Boolean
        If points.Count > 0 Then
            For Each oW As AWindow In windowset.Windows
                If oW.Grilleapp Is Nothing = False And oW.Grillepattern Is Nothing = False Then
                    If GrilleAppIsNone(oW.Grilleapp) = False And GrillePatternIsNone(oW.Grillepattern) = False Then
                        Dim gp As AGrillePattern
                        gp = oW.Grillepattern
                        Dim q As Question
                        q = gp.Questions.Item("Bring Vertical Bars Through")
                        If Not q Is Nothing Then
                            Dim a As Answer
                            a = q.Answers.Item("Custom Aligned")
                            If Not a Is Nothing Then
                                For Each og As Glass In oW.glass
                                    og.Questions.Item("Bring Vertical Bars Through").Answers.Item("Custom Aligned").Visible = True
                                    og.Questions.Item("Bring Vertical Bars Through").CurrentAnswer = og.Questions.Item("Bring Vertical Bars Through").Answers.Item("Custom Aligned")
                                Next
                                oW.Grillepattern.SelectedConnectionPoints = points
                                bNeedsGrilleChange = True
                            End If
                        End If
                    End If
                End If
            Next
        End If
        If bNeedsGrilleChange = True Then
            ApplyGrilles()
        End If
    End Sub
    ''' <summary>
    ''' Collects vertical bar positions that a given lite should line up with, taken from windows
    ''' answered before it. It has three sources: real vertical bars of earlier-stepped windows
    ''' whose X falls inside the lite, midpoints of gaps between side-by-side lites of those
    ''' windows, and midpoints between horizontally adjacent windows. Positions closer than the
    ''' current tolerance to an already collected one are skipped.
    ''' </summary>
    Private Function GetPreviousVerticalGrilleBars(ByVal oGlass As Glass) As GrilleBarList
        GetPreviousVerticalGrilleBars = New GrilleBarList
        Dim dDrawStartX As Single, bAlreadyAdded As Boolean
        Dim ogb As GrilleBar
        Dim gb As GrilleBar
        Dim i As Integer, j As Integer, nn As Integer, bIsValid As Boolean
        Dim bOtherWindowChecked As Boolean
        Dim oG As Glass, ogStartX As Single, OGWidthX As Single
        Dim TempGB As New GrilleBarList
        Dim TempBarRight As Glass = Nothing
        Dim TempBarLeft As Glass = Nothing
        Dim OtherGlass As Glass = Nothing
        ' Starts at 0.5 and is replaced by the BarThickness of each window whose bars are scanned,
        ' so the gap and between-window tests use the last scanned window's thickness.
        Dim dTolerance As Single = 0.5
        Dim SelectedWindow As AWindow = Nothing
        ' Finds the window that owns oGlass. After the loops SelectedWindow holds that window, or
        ' the last one visited if the lite is not found.
        For Each SelectedWindow In Windows
            For Each OtherGlass In SelectedWindow.glass
                If OtherGlass Is oGlass Then Exit For
            Next
            If OtherGlass Is oGlass Then Exit For
        Next

        Dim OtherWindow As AWindow
        ' Walks the steps in order and stops at the selected window's own step, so only windows
        ' answered earlier contribute.
        For Each oStep As [Step] In Steps
            OtherWindow = oStep.window
            If SelectedWindow Is OtherWindow Then
                Exit For
            End If
            ' The scan of a window's lites stops at oGlass itself; the check after this loop then
            ' ends the step walk too.
            For Each OtherGlass In OtherWindow.glass
                If OtherGlass Is oGlass Then Exit For
                ogStartX = OtherWindow.StartX
                OGWidthX = ogStartX + OtherWindow.Width
                For Each gb In OtherWindow.Grillepattern.GrilleBars
                    dTolerance = OtherWindow.Grilleapp.BarThickness
                    bIsValid = True
                    ' A bar belongs to a lite when its midpoint lies strictly inside that lite's
                    ' DO rectangle. The X variable is reused for the midpoint Y check below.
                    dDrawStartX = gb.DrawStartX + (gb.DrawEndX - gb.DrawStartX) / 2
                    If Not (dDrawStartX > OtherGlass.DOStartX And dDrawStartX < OtherGlass.DOStartX + OtherGlass.DOWidth) Then
                        bIsValid = False
                    Else
                        dDrawStartX = gb.DrawStartY + (gb.DrawEndY - gb.DrawStartY) / 2
                        If Not (dDrawStartX > OtherGlass.DOStartY And dDrawStartX < OtherGlass.DOStartY + OtherGlass.DOHeight) Then
                            bIsValid = False
                        End If
                    End If
                    If bIsValid Then
                        ' A bar counts as vertical when its start and end X agree to two decimals.
                        ' It must also cross oGlass horizontally, e.g. a bar at X 12 counts for a
                        ' lite from DOStartX 10 with width 5.
                        If Math.Round(gb.DrawStartX, 2) = Math.Round(gb.DrawEndX, 2) AndAlso _
                            (oGlass.DOStartX < gb.DrawStartX And oGlass.DOStartX + oGlass.DOWidth > gb.DrawStartX) Then
                            bAlreadyAdded = False
                            ' Duplicates are checked against the result list within the bar
                            ' thickness; bars held in TempGB are appended only at the end.
                            For Each ogb_GrillePatternAddedList As GrilleBar In GetPreviousVerticalGrilleBars
                                If Math.Abs(ogb_GrillePatternAddedList.DrawStartX - gb.DrawStartX) <= OtherWindow.Grilleapp.BarThickness Then
                                    bAlreadyAdded = True
                                    Exit For
                                End If
                            Next
                            If bAlreadyAdded = False Then
                                TempGB.Add(gb)
                                If bOtherWindowChecked = False Then
                                    bOtherWindowChecked = True
                                    For Each oG In OtherWindow.glass
                                        If oG Is oGlass Then
                                            bOtherWindowChecked = False
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                Next gb
            Next OtherGlass
            If OtherGlass Is oGlass Then Exit For
            ' Gap bars are generated only for windows that also supplied at least one real bar.
            If TempGB.Count > 0 Then     'the if also checks for new gbs when joinging glass
                If OtherWindow.glass.Count > 1 Then
                    For i = 0 To OtherWindow.glass.Count - 1

                        For j = i + 1 To OtherWindow.glass.Count - 1
                            bIsValid = False
                            ' In this loop bIsValid True means skip the pair. That happens when
                            ' the two lites overlap horizontally, or when a lite of the selected
                            ' window sits wholly inside the gap between them.
                            If OtherWindow.glass(i).DOStartX + OtherWindow.glass(i).DOWidth < OtherWindow.glass(j).DOStartX Then

                                TempBarLeft = OtherWindow.glass(i)
                                TempBarRight = OtherWindow.glass(j)
                            ElseIf OtherWindow.glass(j).DOStartX + OtherWindow.glass(j).DOWidth < OtherWindow.glass(i).DOStartX Then

                                TempBarLeft = OtherWindow.glass(j)
                                TempBarRight = OtherWindow.glass(i)
                            Else
                                bIsValid = True
                            End If
                            '----------------------------------------------------------------- Bar cannot cross a glass 
                            If bIsValid = False Then
                                For nn = 0 To SelectedWindow.glass.Count - 1
                                    If TempBarLeft.DOStartX + TempBarLeft.DOWidth < SelectedWindow.glass(nn).DOStartX And _
                                        SelectedWindow.glass(nn).DOStartX + SelectedWindow.glass(nn).DOWidth < TempBarRight.DOStartX Then
                                        bIsValid = True
                                    End If
                                Next
                            End If
                            '-----------------------------------------------------------------
                            '01/24/17 - removing restriction on top and bottom windows - complex parts
                            If bIsValid = False Then

                                ' Bar X is the middle of the gap between the left lite's right
                                ' edge and the right lite's left edge. Example: left DOStartX 0
                                ' width 20 and right DOStartX 24 give 20 + (24 - 20) / 2 = 22.
                                dDrawStartX = TempBarLeft.DOStartX + TempBarLeft.DOWidth + (TempBarRight.DOStartX - (TempBarLeft.DOStartX + TempBarLeft.DOWidth)) / 2
                                If dDrawStartX > oGlass.DOStartX And dDrawStartX < oGlass.DOStartX + oGlass.DOWidth Then
                                    bAlreadyAdded = False
                                    For Each gb In GetPreviousVerticalGrilleBars
                                        If Math.Abs(gb.DrawStartX - dDrawStartX) <= dTolerance Then
                                            bAlreadyAdded = True
                                            Exit For
                                        End If
                                    Next
                                    If bAlreadyAdded = False Then
                                        'add bar
                                        ogb = New GrilleBar
                                        ogb.DrawStartX = dDrawStartX
                                        ogb.DrawEndX = dDrawStartX
                                        GetPreviousVerticalGrilleBars.Add(ogb)
                                    End If
                                End If
                            End If
                        Next j
                    Next i
                End If
            End If
        Next oStep

        'Adding Lines for all remaining Windows which were not processed yet
        For Each gb In TempGB
            ' Real bars from earlier windows are added only now, after the gap bars.
            GetPreviousVerticalGrilleBars.Add(gb)
        Next
        ' Bars between windows are looked for only when at least one bar was found above.
        If GetPreviousVerticalGrilleBars.Count > 0 Then 'checking for new bar in case of joined glass
            'Search for Bar in-between 2 Windows 
            i = 1
            For Each OtherWindow In Windows
                If i <= Windows.Count - 1 Then
                    ''check if this window and the next are in the same Grid row 
                    SelectedWindow = Windows.Item(i)
                    ' Each window is paired with the next one in the Windows list, and counts as
                    ' adjacent when its first grid position's column is exactly one less.
                    If OtherWindow.GridPositions.Item(0).Column + 1 = SelectedWindow.GridPositions.Item(0).Column Then
                        'Bar Should be in-between Windows 
                        dDrawStartX = OtherWindow.StartX + OtherWindow.Width + (SelectedWindow.StartX - OtherWindow.StartX - OtherWindow.Width) / 2
                        If oGlass.DOStartX < dDrawStartX And oGlass.DOStartX + oGlass.DOWidth > dDrawStartX Then
                            bAlreadyAdded = False
                            For Each gb In GetPreviousVerticalGrilleBars
                                ' This test uses a strict less-than, unlike the less-or-equal in
                                ' the gap test above, so a bar exactly one tolerance away is not
                                ' treated as a duplicate.
                                If Math.Abs(gb.DrawStartX - dDrawStartX) < dTolerance Then
                                    bAlreadyAdded = True
                                    Exit For
                                End If
                            Next
                            If bAlreadyAdded = False Then
                                'add bar
                                ogb = New GrilleBar
                                ogb.DrawStartX = dDrawStartX
                                ogb.DrawEndX = dDrawStartX
                                GetPreviousVerticalGrilleBars.Add(ogb)
                            End If
                        End If
                    End If
                End If
                i = i + 1
            Next
        End If
    End Function

    ''' <summary>
    ''' A clone of the old application is taken before the switch, so the library hook receives the
    ''' new application, the old state and the window. Returns False regardless.
    ''' </summary>
    Public Overrides Function ApplyGrilleAppToWindow(ByVal window As AWindow, ByVal grilleapp As AGrilleApp) As Boolean
        Dim oldga As AGrilleApp = Nothing
        If window.Grilleapp Is Nothing = False Then
            oldga = CType(window.Grilleapp.Clone, AGrilleApp)
        End If
        ' Answers are carried over by backend name, and a hidden target application leaves the
        ' window unchanged.
        ApplyAppAndQuestions(window, grilleapp.GAI)

        LibraryObject.RunPKLibraryClassFunction(210, "WindowQuestionFiltering", "AfterGrilleAppChangedLogic", New Object() {window.Grilleapp, oldga, window})
        Return False
    End Function
    ''' <summary>
    ''' Installs the window's own pattern with the given GPI, marks it user-chosen and gives every
    ''' lite a private copy of the pattern's questions. It then initializes the pattern, fires
    ''' GrillePatternChange and passes the new and old (cloned) patterns to the library hook.
    ''' Returns False regardless.
    ''' </summary>
    Public Overrides Function ApplyGrillePatternToWindow(ByVal window As AWindow, ByVal grillepattern As AGrillePattern) As Boolean
        Dim oldgp As AGrillePattern = Nothing
        If window.GrillePattern Is Nothing = False Then
            oldgp = CType(window.GrillePattern.Clone, AGrillePattern)
        End If
        window.GrillePattern = window.GetGrillePattern(grillepattern.GPI)
        window.GrillePatternAnsweredBy = AnsweredBy.User
        For Each og As Glass In window.glass
            ' Each lite gets its own clone, which lets per-lite answers such as "Custom Aligned"
            ' differ between lites of one window.
            og.Questions = CType(window.Grillepattern.Questions.Clone, QuestionList)
        Next
        window.GrillePattern.Initialize()
        window.GrillePatternChange()
        LibraryObject.RunPKLibraryClassFunction(210, "WindowQuestionFiltering", "AfterGrillePatternChangedLogic", New Object() {window.Grillepattern, oldgp, window})
        Return False
    End Function

    ''' <summary>
    ''' Depth-first flattening that keeps only windows whose SubUnitType is Glass but recurses into
    ''' every window. Example: a window that is not glass-type with two glass-type sub-units
    ''' contributes just those two.
    ''' </summary>
    Public Function GetFlatWindowList(ByVal SourceList As WindowList) As WindowList
        Dim NewList As New WindowList
        For Each W As AWindow In SourceList
            Select Case W.SubUnitType
                Case SubUnitTypes.Glass
                    NewList.Add(W)
            End Select
            NewList.AddRange(GetFlatWindowList(W.SubUnits))
        Next
        Return NewList
    End Function

    Public Sub New()
    End Sub


    ''' <summary>
    ''' Leftover patterns from the previous shape must be removed
    ''' </summary>
    ''' <param name="oGE">The grille engine to use to get application info for validity (beyond whether shape is correct)</param>
    ''' <remarks></remarks>
    Private Sub FilterPatternsPerShape(ByVal oGE As AGrilleEngine)
        ' Returns at once for a missing engine.
        If IsNothing(oGE) = True Then Exit Sub

        ' 12/10/14 - Ticket #2576
        If Me.m_bUseNewPatternFiltering Then
            ' The shape-only pass runs over all windows first, so the row check below sees the
            ' updated visibility of every window in a set.
            For Each oW As AWindow In oGE.Windows
                Me.FilterPatternsPerShapeOnly(oW)
            Next
            For Each oW As AWindow In oGE.Windows
                For Each gp As AGrillePattern In oW.AllGrillePatterns
                    Dim oBaseGP As New BaseGrillePatterns(gp)
                    Dim TempVisible As Boolean = gp.Visible
                    ' Gothic and Renaissance patterns need a visible pattern of the same name in
                    ' every window of the set; Sunburst patterns are limited by how many windows
                    ' wide the set is.
                    Select Case oBaseGP.BasePatternType
                        Case BaseGrillePatterns.BasePatterns.Gothic,
                            BaseGrillePatterns.BasePatterns.Renaissance
                            ' 09/20/2017 - Ticket #3724 - Adding Renaissance pattern to Gothic logic
                            Me.CheckEntireRow(gp, oW, TempVisible)
                        '03/15/18 - Ticket #4067 - #5 - Adding logic to handle sunburst P&C sizes
                        Case BaseGrillePatterns.BasePatterns.Sunburst
                            ' Example: a set three windows wide exceeds the limit of 2, so
                            ' Sunburst patterns are hidden in its windows.
                            Dim nMaxNumOfLines As Integer = 2
                            Me.CheckNumWide(gp, oW, TempVisible, nMaxNumOfLines)
                    End Select
                    ' These checks can only hide a pattern, never show one.
                    If TempVisible = False Then
                        gp.Visible = TempVisible
                    End If
                Next
            Next
        End If

        ' Library exclusions run before each window's selection is checked. ValidateGrilleApp may
        ' switch applications and call back into this method, which ends once every selected
        ' application is visible.
        For Each oW As AWindow In oGE.Windows
            Me.GetPatternExclusions(oW, oGE)

            ' 2/14/14 - Ticket #2051 - Moving the validation to after the call to GetPatternExclusions
            Me.ValidateGrilleApp(oW)
            Me.ValidateGrillePattern(oW)
        Next
    End Sub

    ''' <summary>
    ''' Hides each visible pattern that the shape rules reject for this window. The none pattern is
    ''' never hidden, and hidden patterns are never shown again here.
    ''' </summary>
    Private Sub FilterPatternsPerShapeOnly(ByVal oWindow As AWindow)
        Dim oNoneGP As AGrillePattern = Me.GetNonePattern(oWindow)
        For Each gp As AGrillePattern In oWindow.AllGrillePatterns
            If gp.Visible = True And Not gp Is oNoneGP AndAlso Not Me.IsGPIValid(gp, oWindow) Then
                gp.Visible = False
            End If
        Next
    End Sub

    ' Helper functions
    Private Sub CheckEntireRow(ByVal oGP As AGrillePattern, ByVal oWindow As AWindow, ByRef ValidGP As Boolean)
        ' Clears ValidGP when any window of the same set, this one included, lacks a visible
        ' pattern with the same DisplayName. A window without a parent set leaves ValidGP
        ' unchanged.
        Dim bIsGPVisible As Boolean
        Dim oOtherWindow As AWindow
        Dim oOtherGP As AGrillePattern
        If oWindow Is Nothing Then Exit Sub
        If Not oWindow.ParentWindowset Is Nothing Then
            For Each oOtherWindow In oWindow.ParentWindowset.Windows
                bIsGPVisible = False
                oOtherGP = oOtherWindow.AllGrillePatterns.Item(oGP.DisplayName)
                If Not oOtherGP Is Nothing Then
                    bIsGPVisible = oOtherGP.Visible
                End If
                If bIsGPVisible = False Then
                    ValidGP = False
                    Exit Sub
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Clears ValidGP when the parent set is more than MaxNumWide windows wide; equal to the limit
    ''' still passes.
    ''' </summary>
    Private Sub CheckNumWide(ByVal oGP As AGrillePattern, ByVal oWindow As AWindow, ByRef ValidGP As Boolean, ByVal MaxNumWide As Integer)
        Dim oWindowset As AWindowset
        oWindowset = oWindow.ParentWindowset
        If Not IsNothing(oWindowset) Then
            If oWindowset.NumberWide > MaxNumWide Then
                ValidGP = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Shape check for one window. For the general division product types with glass, every lite's
    ''' shape must accept the pattern. For any other product type, or when no glass exists, the
    ''' window's own shape decides.
    ''' </summary>
    Private Function IsGPIValid(ByVal oGP As AGrillePattern, ByVal oWindow As AWindow) As Boolean
        Dim bHasGlass As Boolean = False
        Select Case oWindow.ProductType
            Case ProductTypes.GeneralDivDotGrilles,
                ProductTypes.GeneralDivLineGrilles,
                ProductTypes.GeneralDivNoGrilles,
                ProductTypes.GeneralDivPatternGrilles,
                ProductTypes.GeneralDivWideBarGrilles
                bHasGlass = (oWindow.glass.Count > 0)
            Case Else
                Return Me.IsGPIValid(oGP, oWindow.Shape)
        End Select
        If bHasGlass Then
            Dim bValid As Boolean = True
            Dim oGlass As Glass
            For Each oGlass In oWindow.glass
                ' AndAlso stops calling the shape check after the first lite that fails.
                bValid = bValid AndAlso Me.IsGPIValid(oGP, oGlass.GlassShape)
            Next
            Return bValid
        Else
            Return Me.IsGPIValid(oGP, oWindow.Shape)
        End If
    End Function

    ''' <summary>
    ''' Maps the pattern to its base type and accepts or rejects it for one shape. Empty Case
    ''' branches leave bValid as set before the inner Select, which is how the listed shapes are
    ''' rejected.
    ''' </summary>
    Private Function IsGPIValid(ByVal oGP As AGrillePattern, ByVal TempSID As WindowTypes) As Boolean
        Dim bValid As Boolean = True
        Dim oBaseGP As New BaseGrillePatterns(oGP)
        Select Case oBaseGP.BasePatternType
            Case BaseGrillePatterns.BasePatterns.Rectangle    'Some of these may be removed so not all available for all shapes
                ' Rectangle patterns are rejected only on BasePrairieNone and accepted on every
                ' other shape.
                bValid = False
                Select Case TempSID
                    Case WindowTypes.BasePrairieNone

                    Case Else
                        bValid = True
                End Select
            Case BaseGrillePatterns.BasePatterns.Prairie  'Certain prairie patterns cant be used on Sash or Awning windows
                ' Prairie patterns are rejected on every shape listed in the empty branches below
                ' and accepted on all others.
                bValid = False
                Select Case TempSID
                    Case WindowTypes.BasePrairieAwningLowE,
                    WindowTypes.BasePrairieAwningLowE2,
                    WindowTypes.BasePrairieAwningNoneOn,
                    WindowTypes.BasePrairieAwningNoneOn2

                    Case WindowTypes.BasePrairieCasementLowE,
                    WindowTypes.BasePrairieCasementNone

                    Case WindowTypes.BasePrairieNone

                    Case WindowTypes.BasePrairieSashLowE,
                    WindowTypes.BasePrairieSashLowE2,
                    WindowTypes.BasePrairieSashNoneOn,
                    WindowTypes.BasePrairieSashNoneOn2

                    Case WindowTypes.BaseSquareFixedNone,
                    WindowTypes.BaseSquareFixedLowE

                    Case WindowTypes.BaseSquareNone

                    Case Else
                        bValid = True
                End Select
            Case BaseGrillePatterns.BasePatterns.DoublePrairie  'Certain prairie patterns cant be used on Sash or Awning windows
                ' Double prairie patterns are accepted only on CustomCombo shapes.
                Select Case TempSID
                    Case WindowTypes.CustomCombo
                        'these get the user to mull the window so that it can be a fixed over sash option
                    Case Else
                        bValid = False
                End Select
            ' Ladder patterns keep the True default on every shape.
            Case BaseGrillePatterns.BasePatterns.Ladder
                'Return true for all window types
            Case BaseGrillePatterns.BasePatterns.Sunburst  'Certain sunburst patterns cant be used on Sash or Awning windows
                ' Sunburst patterns are accepted only on the listed casement, section, fixed, sash
                ' and awning shapes; any other shape is rejected.
                Select Case TempSID
                    Case WindowTypes.BaseGothicCasementLowE,
                    WindowTypes.BaseSquareCasementLowE,
                    WindowTypes.BaseGothicCasementNone,
                    WindowTypes.BaseSquareCasementNone
                        'Sunbursts work on Casement and Fixed Windows and Rectangle windows.
                        bValid = True

                    Case WindowTypes.BaseSquareSectionHalfRndLowE,
                    WindowTypes.BaseSquareSectionHalfRndNone,
                    WindowTypes.BaseSquareSectionEyebrowLowE,
                    WindowTypes.BaseSquareSectionEyebrowNone
                        bValid = True

                    Case WindowTypes.BaseSquareFixedNone,
                    WindowTypes.BaseSquareFixedLowE
                        bValid = True

                    Case WindowTypes.BasePrairieSashLowE,
                    WindowTypes.BasePrairieSashLowE2,
                    WindowTypes.BasePrairieSashNoneOn,
                    WindowTypes.BasePrairieSashNoneOn2
                        ' 12/8/14 - Ticket #2535
                        ' New Prairie shapes that should be allowed for Sunbursts
                        bValid = True

                    Case WindowTypes.BaseSquareAwningLowE,
                    WindowTypes.BaseSquareAwningNone
                        bValid = True

                    Case Else
                        'No other windows can use Sunbursts
                        bValid = False
                End Select
            Case BaseGrillePatterns.BasePatterns.Renaissance 'Certain Renaissance Patterns cant be on the half round at bottom or above.
                ' Renaissance patterns are accepted only on the two half-round section shapes.
                Select Case TempSID
                    Case WindowTypes.BaseSquareSectionHalfRndLowE,
                    WindowTypes.BaseSquareSectionHalfRndNone

                    Case Else
                        bValid = False
                End Select
            Case BaseGrillePatterns.BasePatterns.Gothic
                ' Gothic patterns are accepted on gothic casements, the LowE half-round section
                ' and square awnings. The non-LowE half-round section is rejected.
                Select Case TempSID
                    Case WindowTypes.BaseGothicCasementLowE,
                    WindowTypes.BaseGothicCasementNone
                        bValid = True
                    Case WindowTypes.BaseSquareSectionHalfRndLowE
                        bValid = True

                    Case WindowTypes.BaseSquareAwningLowE,
                    WindowTypes.BaseSquareAwningNone
                        bValid = True
                    Case Else
                        bValid = False
                End Select
            ' None and Special base types keep the True default.
            Case Else 'treat all in a default by saying all windows tpyes can use this gp

        End Select
        Return bValid
    End Function

    Private Function WindowHasGrilles(ByVal oWindow As AWindow) As Boolean
        ' A window without an application reports no grilles, as does one whose application the
        ' library calls none.
        Dim HasGrilles As Boolean = False
        If Not oWindow.Grilleapp Is Nothing Then
            If GrilleAppIsNone(oWindow.Grilleapp) Then
                HasGrilles = False
            Else
                HasGrilles = True
            End If
        End If
        Return HasGrilles
    End Function

    ''' <summary>
    ''' Returns the window's first pattern that either has "None" anywhere in its display name,
    ''' ignoring case, or has the none GPI reported by the library. Returns Nothing when no pattern
    ''' matches.
    ''' </summary>
    Private Function GetNonePattern(ByVal oWindow As AWindow) As AGrillePattern
        Dim oNoneGP As AGrillePattern = Nothing
        ' 04/15/11 - Adding the following if clause to cover for metric
        ''Build in logic for metric:
        ''Maybe we get the Grille none pattern id, then we Loop thru the grilles in the window set to find the id

        For Each gp As AGrillePattern In oWindow.AllGrillePatterns
            ''this is just logic until they fix the GPI for grilles to work in metric
            If InStr(gp.DisplayName, "None", CompareMethod.Text) <> 0 Then
                oNoneGP = gp
                Exit For
            End If
            Select Case gp.GPI
                ' The library is asked for the none GPI again on each pattern checked. Without a
                ' library object, 0 is compared.
                Case GetNoneGrillePatternID()
                    oNoneGP = gp
                    Exit For
            End Select
        Next
        Return oNoneGP
    End Function
    ''' <summary>
    ''' Keeps the window's application usable. A missing application, or one that is present in the
    ''' list but hidden, is replaced by the first visible one, and filtering then runs again for the
    ''' whole engine. QuestionChangeLogic is finally fired on the first question of whatever
    ''' application remains.
    ''' </summary>
    Private Sub ValidateGrilleApp(ByVal oWindow As AWindow)
        Dim bRedoAA As Boolean = False
        Dim oNewAA As AGrilleApp
        'Validate Grille App
        'Get current one out of applicable for this window
        If IsNothing(oWindow.Grilleapp) = True Then
            bRedoAA = True
        Else
            ' Entries are matched by GAI. A current application whose GAI is not in the list at
            ' all is left in place.
            For Each oNewAA In oWindow.AllGrilleApps
                If oNewAA.GAI = oWindow.Grilleapp.GAI Then
                    If oNewAA.Visible Then
                        Exit For
                    Else
                        bRedoAA = True
                        Exit For
                    End If
                End If
            Next
        End If
        If bRedoAA Then
            ' When no application is visible the window keeps its hidden or missing one.
            For Each oNewAA In oWindow.AllGrilleApps
                If oNewAA.Visible Then
                    ApplyGrilleAppToWindow(oWindow, oNewAA)
                    FilterPatternsPerShape(Me)
                    Exit For
                End If
            Next
        End If
        If IsNothing(oWindow.Grilleapp) = False Then
            If oWindow.Grilleapp.Questions.Count > 0 Then
                ' Fires on every validation, not only after a switch, so dependent questions are
                ' refreshed each time.
                oWindow.Grilleapp.QuestionChangeLogic(oWindow.Grilleapp.Questions.Item(0), oWindow.Grilleapp.Questions.Item(0))
            End If
        End If
    End Sub
    ''' <summary>
    ''' Makes pattern visibility agree with the application and keeps a visible pattern selected.
    ''' With grilles only the none pattern is hidden; without grilles only the none pattern stays
    ''' visible. A missing or hidden current pattern is then replaced by the first visible one.
    ''' </summary>
    Private Sub ValidateGrillePattern(ByVal oWindow As AWindow)
        Dim bRedoGrillePattern As Boolean = False
        Dim hasGrilles As Boolean
        Dim oNonePattern As AGrillePattern
        Dim oNewgp As AGrillePattern
        hasGrilles = WindowHasGrilles(oWindow)
        oNonePattern = GetNonePattern(oWindow)
        'make sure the None pattern visibility is consistent with the selected grilleapp answer 
        If hasGrilles Then
            ' With grilles, only the none pattern is hidden and all other visibility is left as
            ' filtering set it.
            If IsNothing(oNonePattern) = False Then oNonePattern.Visible = Not hasGrilles   'do not show the none pattern if the appliction allows grilles
        Else

            ' Without grilles every pattern except the none pattern is hidden, so the repair below
            ' falls back to none.
            For Each oNewgp In oWindow.AllGrillePatterns
                If Not oNewgp Is oNonePattern Then
                    oNewgp.Visible = hasGrilles
                Else
                    oNewgp.Visible = Not hasGrilles  ' for half sash ... only the none pattern should show 
                End If
            Next
        End If

        If oWindow.GrillePattern Is Nothing Then
            bRedoGrillePattern = True
        Else
            ' Matched by GPI; a current pattern whose GPI is absent from the list is kept as it
            ' is.
            For Each oNewgp In oWindow.AllGrillePatterns
                If oNewgp.GPI = oWindow.GrillePattern.GPI Then
                    'This code is to tell us if the user selected a grillepattern and than later had the sill increased so that pattern is
                    'no longer available.  But they want to keep the same grille pattern.
                    'If this is the case we need to change the Snowman button on the step screen (user screen) because if the user were to
                    'one of the patterns that has a rotated gb with no appropriate other gb bar matched (as with the patterns making this
                    'case happen) they should not be able to click on just one of the two gbs they need to click on (because of a
                    'problem in CAD/CAM).  So we need to change the snowman by firing GrillePatternChange().
                    If oNewgp.Visible Then
                        Exit For
                    Else
                        bRedoGrillePattern = True
                        Exit For
                    End If
                End If
            Next
        End If
        If bRedoGrillePattern Then
            ' When nothing is visible the window keeps its current pattern.
            For Each oNewgp In oWindow.AllGrillePatterns
                If oNewgp.Visible Then
                    ApplyGrillePatternToWindow(oWindow, oNewgp)
                    Exit For
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Turns on the new filtering mode, makes every application visible and resets pattern
    ''' visibility for every window and sub-unit, then reapplies the shape-only filter.
    ''' FilterPatternsPerShape must follow to restore exclusions and repair selections.
    ''' </summary>
    Private Sub ValidateGrilles()
        ' NOTE: Added based on ticket #2429
        Me.m_bUseNewPatternFiltering = True
        For Each oSelectedWindow As AWindow In Me.Windows
            For Each oNewAA As AGrilleApp In oSelectedWindow.AllGrilleApps
                oNewAA.Visible = True
            Next
            oSelectedWindow.AllGrillePatterns.ResetVisible()
            ' NOTE: Windows Should be filtered for Pattern per Shape before next line of code happens
            Me.FilterPatternsPerShapeOnly(oSelectedWindow)
            ' Sub-units at every depth get the same reset.
            Me.ValidateGrilles(oSelectedWindow.SubUnits)
        Next
    End Sub

    ''' <summary>
    ''' Reset for sub-units at every depth. Unlike top-level windows, each sub-unit also receives
    ''' the library's application and pattern filtering here, since FilterPatternsPerShape only
    ''' visits top-level windows.
    ''' </summary>
    Private Sub ValidateGrilles(ByVal SourceSubUnits As SubUnitList)
        For Each Su As AWindow In SourceSubUnits
            For Each oNewAA As AGrilleApp In Su.AllGrilleApps
                oNewAA.Visible = True
            Next
            Su.AllGrillePatterns.ResetVisible()
            ' NOTE: Windows Should be filtered for Pattern per Shape before next line of code happens
            Me.FilterPatternsPerShapeOnly(Su)
            If Not IsNothing(Me.LibraryObject) Then
                Me.LibraryObject.RunPKLibraryClassFunction(210, "WindowQuestionFiltering", "RunGrilleAppAndPatternFiltering", New Object() {Su})
            End If
            ValidateGrilles(Su.SubUnits)
        Next
    End Sub

    ''' <summary>
    ''' Runs the library's application and pattern filtering on one window. The engine argument is
    ''' not used, and the function returns the default False.
    ''' </summary>
    Private Function GetPatternExclusions(ByVal oWindow As AWindow, ByVal oGE As AGrilleEngine) As Boolean
        'Example of the procedure calling a PK library
        If IsNothing(LibraryObject) = False Then
            LibraryObject.RunPKLibraryClassFunction(210, "WindowQuestionFiltering", "RunGrilleAppAndPatternFiltering", New Object() {oWindow})
        End If
    End Function
    Private Function GetSyncExceptionList(ByVal OriginalGA As AGrilleApp, ByVal NewGA As AGrilleApp) As String()
        Return Nothing
    End Function
    ''' <summary>
    ''' Returns the library's step order, or Nothing when there is no library or it returns
    ''' something other than a StepList.
    ''' </summary>
    Private Function SetupCustomSteps(ByVal oWG As AWindowGroup, ByVal DefaultSteps As StepList) As StepList
        If Not LibraryObject Is Nothing Then
            Return TryCast(LibraryObject.RunPKLibraryClassFunction(210, "WindowQuestionFiltering", "SetupCustomSteps", New Object() {oWG, DefaultSteps}), StepList)
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' The none pattern GPI comes from the library; without a library object the result is 0.
    ''' </summary>
    Private Function GetNoneGrillePatternID() As Integer
        'VSA SUpplied NoneFor Grills
        GetNoneGrillePatternID = 0
        If Not LibraryObject Is Nothing Then
            GetNoneGrillePatternID = Convert.ToInt32(LibraryObject.RunPKLibraryClassFunction(210, "WindowQuestionFiltering", "GetGrillePatternNoneID", New Object() {}))
        End If
    End Function
    Private Function GrillePatternIsNone(ByVal oGP As AGrillePattern) As Boolean
        ' Defaults to True, so a missing pattern or missing library counts as none and such
        ' windows are not stepped.
        GrillePatternIsNone = True
        If Not oGP Is Nothing AndAlso Not LibraryObject Is Nothing Then
            GrillePatternIsNone = Convert.ToBoolean(LibraryObject.RunPKLibraryClassFunction(210, "WindowQuestionFiltering", "GrillePatternIsNone", New Object() {oGP}))
        End If
    End Function
    Private Function GrilleAppIsNone(ByVal oGA As AGrilleApp) As Boolean
        ' Same default as GrillePatternIsNone: a missing application or missing library counts as
        ' none.
        GrilleAppIsNone = True
        If Not oGA Is Nothing AndAlso Not LibraryObject Is Nothing Then
            GrilleAppIsNone = Convert.ToBoolean(LibraryObject.RunPKLibraryClassFunction(210, "WindowQuestionFiltering", "GrilleAppIsNone", New Object() {oGA}))
        End If
    End Function

    Public Overrides Function CanCopyGrilles(ByVal SourceWindow As AWindow, ByVal TargetWindow As AWindow) As Boolean
        ' The base class check must pass first; the library result is then converted to Boolean
        ' under Option Strict Off. Without a library the answer is False even when the base class
        ' allows the copy.
        If MyBase.CanCopyGrilles(SourceWindow, TargetWindow) AndAlso (Not IsNothing(LibraryObject)) Then
            Return LibraryObject.RunPKLibraryClassFunction(210, "WindowQuestionFiltering", "CanCopyGrilles", New Object() {SourceWindow, TargetWindow})
        End If
        Return False
    End Function

    Public Overrides Function MirrorGrilles(ByVal SourceWindow As AWindow, ByVal TargetWindow As AWindow, ByVal MirrorOptions As MirrorGrilleOptions, ByVal MirrorDirection As MirrorGrilleDirections, ByVal ErrorMessages As System.Collections.Generic.IList(Of String)) As Boolean
        ' The base class mirror runs first. The library's MirrorGrilles runs only when that
        ' returns True and a library is loaded, and its result becomes the answer.
        If MyBase.MirrorGrilles(SourceWindow, TargetWindow, MirrorOptions, MirrorDirection, ErrorMessages) AndAlso (Not IsNothing(LibraryObject)) Then
            Return LibraryObject.RunPKLibraryClassFunction(210, "WindowQuestionFiltering", "MirrorGrilles", New Object() {SourceWindow, TargetWindow, MirrorOptions, MirrorDirection, ErrorMessages})
        End If
        Return False
    End Function

    Public Overrides Function CanMirrorGrilles(ByVal SourceWindow As AWindow, ByVal TargetWindow As AWindow) As Boolean
        ' Requires both the base class check and a loaded library; the library's answer is
        ' returned as is.
        If MyBase.CanMirrorGrilles(SourceWindow, TargetWindow) AndAlso (IsNothing(LibraryObject) = False) Then
            Return LibraryObject.RunPKLibraryClassFunction(210, "WindowQuestionFiltering", "CanMirrorGrilles", New Object() {SourceWindow, TargetWindow})
        End If
        Return False
    End Function

    Public Overrides Function CopyGrilles(ByVal SourceWindow As AWindow, ByVal TargetWindow As AWindow, ByVal CopyOptions As CopyGrilleOptions, ByVal ErrorMessages As System.Collections.Generic.IList(Of String)) As Boolean
        ' The library copy runs only after a successful base class copy. With no library object
        ' the result is False even though the base class copy has already happened.
        If MyBase.CopyGrilles(SourceWindow, TargetWindow, CopyOptions, ErrorMessages) AndAlso (IsNothing(LibraryObject) = False) Then
            Return LibraryObject.RunPKLibraryClassFunction(210, "WindowQuestionFiltering", "CopyGrilles", New Object() {SourceWindow, TargetWindow, CopyOptions, ErrorMessages})
        End If
        Return False
    End Function

    ''' <summary> Represents grille patterns at the base shape level (if shape and pattern apply to same base shape) </summary>
    Private Class BaseGrillePatterns
        ''' <summary>
        ''' Base type worked out once in the constructor from the pattern's GPI.
        ''' </summary>
        Private m_eBasePattern As BasePatterns

        ''' <summary> Represents grille patterns at the base shape level (if shape and pattern apply to same base shape) </summary>
        Public Enum BasePatterns
            ''' <summary>
            ''' Base types used by the shape rules; the values are not consecutive, and the shown
            ''' code uses them only through the enum names.
            ''' </summary>
            None = 0
            Rectangle = 1
            Prairie = 2
            DoublePrairie = 3
            Ladder = 5
            Sunburst = 10
            Renaissance = 12
            Gothic = 13
            Special = 20
        End Enum

        ''' <summary>
        ''' Read by FilterPatternsPerShape and IsGPIValid to choose their rule.
        ''' </summary>
        Public Property BasePatternType() As BasePatterns
            Get
                Return Me.m_eBasePattern
            End Get
            Set(ByVal Value As BasePatterns)
                Me.m_eBasePattern = Value
            End Set
        End Property

        ''' <summary> Determines the base shape pattern based on pattern type for a given GP object </summary>
        ''' <param name="oGP">The grille pattern object to check</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal oGP As AGrillePattern)
            ' Maps fixed GPI numbers to a base type. Example: GPI 26 gives Prairie and GPI 61
            ' gives Ladder. Any GPI not listed, such as 9, becomes Special, which the shape rules
            ' accept on every shape.
            Select Case oGP.GPI
                Case 0
                    Me.m_eBasePattern = BasePatterns.None
                Case 1, 25, 27, 30
                    Me.m_eBasePattern = BasePatterns.Rectangle
                Case 2, 4, 26, 28, 29
                    Me.m_eBasePattern = BasePatterns.Prairie
                Case 3
                    Me.m_eBasePattern = BasePatterns.DoublePrairie
                Case 5, 6, 7, 8, 17, 61, 62
                    Me.m_eBasePattern = BasePatterns.Ladder
                Case 10, 11, 14, 15, 16
                    Me.m_eBasePattern = BasePatterns.Sunburst
                Case 12
                    Me.m_eBasePattern = BasePatterns.Renaissance
                Case 13
                    Me.m_eBasePattern = BasePatterns.Gothic
                Case Else
                    Me.m_eBasePattern = BasePatterns.Special
            End Select
        End Sub
    End Class

End Class
