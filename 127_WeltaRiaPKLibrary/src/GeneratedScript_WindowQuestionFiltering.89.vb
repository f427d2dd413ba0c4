' Two rule routines hide grille applications and grille patterns on the window held in winProps,
' recording a QA script history entry after each hide. Each step checks winProps.oWindow for
' Nothing, then calls SetVisible(False, n) on AllGrilleApps or AllGrillePatterns. When
' ParadigmPlusAppConfig.CanViewQAScriptHistory returns True, it then calls
' SharedLibrary.AddQAScriptHistory with strings that repeat that same n. Only the SetVisible calls
' are guarded by the Nothing check, so history calls still run and receive winProps.oWindow when
' it is Nothing. SourceWindow and gaProps are accepted by both routines but never read.
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.moProjects
Imports WeltaRia.StandardLibrary
Imports WeltaRia.CommonLibrary

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

#Region "GrilleAppAndPatternFiltering_R73408 (Public)"
    ''' <summary>
    ''' Hides grille application types 3 and then 2. The If True block means both steps run on every
    ''' call, and each log entry follows its own hide, so the history order matches the order of
    ''' changes.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GrilleAppAndPatternFiltering_R73408(ByVal SourceWindow As WeltaRia.AWindow, _
            ByVal gaProps As GeneratedScript_WindowQuestionFiltering.GrilleAppInfo_GAPF, _
            ByVal winProps As GeneratedScript_WindowQuestionFiltering.WindowInfo_GAPF)


        '[18183]	(NOT - QT) Grille 
        If True Then
            '[18185]	(QT) Set Grille Applications Visible = No for:
            If Not winProps.oWindow Is Nothing Then winProps.oWindow.AllGrilleApps.SetVisible(False, 3)

            'Section 31
            If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                ' The first argument is a per-step entry id, while both "3" strings repeat the
                ' number passed to SetVisible just above. If that number changes, change these
                ' strings too, or the log will describe a different grille type than the one
                ' hidden.
                SharedLibrary.AddQAScriptHistory(73407, "Grilles", "Grille Type", "3", SharedLibrary.QAHistoryActions.Modified, "3", winProps.oWindow)
            End If
            '[18187]	(QT) Set Grille Applications Visible = No for:
            If Not winProps.oWindow Is Nothing Then winProps.oWindow.AllGrilleApps.SetVisible(False, 2)

            'Section 32
            If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                ' The permission check is repeated for every step rather than read once, so each
                ' entry is written or skipped on its own.
                SharedLibrary.AddQAScriptHistory(73409, "Grilles", "Grille Type", "2", SharedLibrary.QAHistoryActions.Modified, "2", winProps.oWindow)
            End If
        End If

    End Sub

#End Region
#Region "GrilleAppAndPatternFiltering_R75419 (Public)"
    ''' <summary>
    ''' Unconditionally hides grille application types 7, 3, 8, 4, 6 and 2, then grille patterns 2,
    ''' 5, 11, 20 and 10. After that, it hides application type 0 only when the Q23 unit-type answer
    ''' is "Economy".
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GrilleAppAndPatternFiltering_R75419(ByVal SourceWindow As WeltaRia.AWindow, _
            ByVal gaProps As GeneratedScript_WindowQuestionFiltering.GrilleAppInfo_GAPF, _
            ByVal winProps As GeneratedScript_WindowQuestionFiltering.WindowInfo_GAPF)


        '[18189]	(NOT - QT) Grille 
        If True Then
            '[18191]	(QT) Set Grille Applications Visible = No for:
            If Not winProps.oWindow Is Nothing Then winProps.oWindow.AllGrilleApps.SetVisible(False, 7)

            'Section 34
            If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                ' The entry id 75418 is not tied to the hidden type. Here "7" is what links this
                ' entry to the SetVisible(False, 7) call above.
                SharedLibrary.AddQAScriptHistory(75418, "Grilles", "Grille Type", "7", SharedLibrary.QAHistoryActions.Modified, "7", winProps.oWindow)
            End If
            '[18192]	(QT) Set Grille Applications Visible = No for:
            If Not winProps.oWindow Is Nothing Then winProps.oWindow.AllGrilleApps.SetVisible(False, 3)

            'Section 35
            If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                ' Type 3 is hidden here as well as in R73408. The two routines log it under
                ' different ids, 75423 and 73407.
                SharedLibrary.AddQAScriptHistory(75423, "Grilles", "Grille Type", "3", SharedLibrary.QAHistoryActions.Modified, "3", winProps.oWindow)
            End If
            '[18195]	(QT) Set Grille Applications Visible = No for:
            If Not winProps.oWindow Is Nothing Then winProps.oWindow.AllGrilleApps.SetVisible(False, 8)

            'Section 36
            If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                ' Logs the hide of application type 8 under entry id 75422.
                SharedLibrary.AddQAScriptHistory(75422, "Grilles", "Grille Type", "8", SharedLibrary.QAHistoryActions.Modified, "8", winProps.oWindow)
            End If
            '[18196]	(QT) Set Grille Applications Visible = No for:
            If Not winProps.oWindow Is Nothing Then winProps.oWindow.AllGrilleApps.SetVisible(False, 4)

            'Section 37
            If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                ' Logs the hide of application type 4. The ids do not rise with step order, since
                ' 75421 follows 75422, so they cannot be used to sort the steps.
                SharedLibrary.AddQAScriptHistory(75421, "Grilles", "Grille Type", "4", SharedLibrary.QAHistoryActions.Modified, "4", winProps.oWindow)
            End If
            '[18197]	(QT) Set Grille Applications Visible = No for:
            If Not winProps.oWindow Is Nothing Then winProps.oWindow.AllGrilleApps.SetVisible(False, 6)

            'Section 38
            If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                ' Logs the hide of application type 6 under entry id 75420.
                SharedLibrary.AddQAScriptHistory(75420, "Grilles", "Grille Type", "6", SharedLibrary.QAHistoryActions.Modified, "6", winProps.oWindow)
            End If
            '[18199]	(QT) Set Grille Applications Visible = No for:
            If Not winProps.oWindow Is Nothing Then winProps.oWindow.AllGrilleApps.SetVisible(False, 2)

            'Section 39
            If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                ' Logs application type 2, the last grille application step before the routine
                ' switches to patterns.
                SharedLibrary.AddQAScriptHistory(75429, "Grilles", "Grille Type", "2", SharedLibrary.QAHistoryActions.Modified, "2", winProps.oWindow)
            End If
            '[18201]	(QT) Set Grille Patterns Visible = No for:
            If Not winProps.oWindow Is Nothing Then winProps.oWindow.AllGrillePatterns.SetVisible(False, 2)

            'Section 40
            If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                ' Uses the kind "Grille Pattern" to match AllGrillePatterns. Pattern 2 is
                ' therefore a separate entry from application type 2 logged just above, even
                ' though both pass "2".
                SharedLibrary.AddQAScriptHistory(75424, "Grilles", "Grille Pattern", "2", SharedLibrary.QAHistoryActions.Modified, "2", winProps.oWindow)
            End If
            '[18202]	(QT) Set Grille Patterns Visible = No for:
            If Not winProps.oWindow Is Nothing Then winProps.oWindow.AllGrillePatterns.SetVisible(False, 5)

            'Section 41
            If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                ' Logs the hide of pattern 5 under entry id 75425.
                SharedLibrary.AddQAScriptHistory(75425, "Grilles", "Grille Pattern", "5", SharedLibrary.QAHistoryActions.Modified, "5", winProps.oWindow)
            End If
            '[18203]	(QT) Set Grille Patterns Visible = No for:
            If Not winProps.oWindow Is Nothing Then winProps.oWindow.AllGrillePatterns.SetVisible(False, 11)

            'Section 42
            If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                ' Logs pattern 11. The number is passed as the string "11", not as an integer, in
                ' both value arguments.
                SharedLibrary.AddQAScriptHistory(75426, "Grilles", "Grille Pattern", "11", SharedLibrary.QAHistoryActions.Modified, "11", winProps.oWindow)
            End If
            '[18205]	(QT) Set Grille Patterns Visible = No for:
            If Not winProps.oWindow Is Nothing Then winProps.oWindow.AllGrillePatterns.SetVisible(False, 20)

            'Section 43
            If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                ' Logs the hide of pattern 20 under entry id 75428.
                SharedLibrary.AddQAScriptHistory(75428, "Grilles", "Grille Pattern", "20", SharedLibrary.QAHistoryActions.Modified, "20", winProps.oWindow)
            End If
            '[18206]	(QT) Set Grille Patterns Visible = No for:
            If Not winProps.oWindow Is Nothing Then winProps.oWindow.AllGrillePatterns.SetVisible(False, 10)

            'Section 44
            If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                ' This is the last unconditional step. Everything after the If True block depends
                ' on the window's answers.
                SharedLibrary.AddQAScriptHistory(75427, "Grilles", "Grille Pattern", "10", SharedLibrary.QAHistoryActions.Modified, "10", winProps.oWindow)
            End If
        End If

        '[18207]	(AV) Q23_UnitType_CommodityDoor = Economy
        If winProps.QV23_UnitType_CommodityDoorAnswer = "Economy" Then
            '[18209]	(QT) Set Grille Applications Visible = No for:
            If Not winProps.oWindow Is Nothing Then winProps.oWindow.AllGrilleApps.SetVisible(False, 0)

            'Section 45
            If ParadigmPlusAppConfig.CanViewQAScriptHistory() Then
                ' Reached only when QV23_UnitType_CommodityDoorAnswer equals "Economy". Any other
                ' answer, including an empty one, skips both the hide of application type 0 and
                ' this history entry.
                SharedLibrary.AddQAScriptHistory(76174, "Grilles", "Grille Type", "0", SharedLibrary.QAHistoryActions.Modified, "0", winProps.oWindow)
            End If
        End If


    End Sub

#End Region


End Class
