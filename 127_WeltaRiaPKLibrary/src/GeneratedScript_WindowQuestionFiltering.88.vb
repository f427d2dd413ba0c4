' Decides which grille apps and grille patterns stay visible on a window by running a fixed series
' of rules over the answers in winProps and the iGAI value in gaProps. Every app and pattern is
' first set visible, and the blocks written in this method after that reset only ever set entries
' to not visible. One rule hands off to GrilleAppAndPatternFiltering_R73408 with the same three
' arguments, and the last two rules call CustomAction with "ForceGrillReset" for SourceWindow.
' Each change to winProps.oWindow is skipped when it is Nothing, but the matching history entry is
' still written whenever CanViewQAScriptHistory is set.
Imports WeltaRia.CommonLibrary

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

    ' Generated Script support for Grille(s), Grille Apps, Grille Mtrls and Grille Patterns filtering
    <JitInPKCaching()> _
Private Sub GrilleAppAndPatternFiltering_S1(ByVal SourceWindow As AWindow, ByVal gaProps As GrilleAppInfo_GAPF, ByVal winProps As WindowInfo_GAPF)
    'IF 1 THEN
    'Line #1
    Dim LineResult1 As Boolean = True

    ' First Perform a Reset
    'Set Grille Visible for every GrApp
    'Line #2
    If LineResult1 Then
    ' The guard covers only the mutation, so a Nothing window turns the reset into a no-op instead
    ' of a NullReferenceException.
    If (winProps.oWindow IsNot Nothing) Then
        ' On an empty collection the upper bound is Count - 1 = -1, so the loop body never runs.
        For I As Integer = 0 To winProps.oWindow.AllGrilleApps.Count - 1
            ' The blocks below only assign False. Without this reset, an app hidden by an earlier
            ' call could never be shown again through this method, so the reset has to stay ahead
            ' of every rule.
            winProps.oWindow.AllGrilleApps(I).Visible = True
        Next
    End If
    ' The history write depends on a separate switch and not on the null check above, so an entry
    ' can be logged with a Nothing window. The value "-1" goes with the text "All Grille Answers"
    ' whenever a step affects the whole collection and not one value.
    If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
        SharedLibrary.AddQAScriptHistory(7791, "Grilles", "Grille Type", "All Grille Answers", SharedLibrary.QAHistoryActions.Visible, "-1", winProps.oWindow)
    End If
    'Line #3
    If (winProps.oWindow IsNot Nothing) Then
        ' Patterns get the same reset as apps, so both collections start fully visible before the
        ' pattern rules further down hide specific values.
        For y As Integer = 0 To winProps.oWindow.AllGrillePatterns.Count - 1
            winProps.oWindow.AllGrillePatterns(y).Visible = True
        Next
    End If
    If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
        SharedLibrary.AddQAScriptHistory(59880, "Grilles", "Grille Pattern", "All Grille Answers", SharedLibrary.QAHistoryActions.Visible, "-1", winProps.oWindow)
    End If
    'END IF Line #4
    End If

    'IF 2 THEN
    'Line #5
    Dim LineResult2 As Boolean = (winProps.iPType <> ProductTypes.Entry AndAlso winProps.QV12_DoorPanel_StandardGlazingMethodAnswer <> "Double Sealed Unit")
    ' The fallback runs only when the first test failed. Non-Entry products are judged by the door
    ' panel glazing answer and Entry products by the sidelite glazing answer. Example: with iPType
    ' = Entry and a sidelite answer of "Triple Sealed Unit", the first test fails on product type
    ' and this test passes. With VB string comparison, a Nothing answer compares equal to "", so
    ' it also counts as different from "Double Sealed Unit".
    If LineResult2 = False Then
        'Line #6
        LineResult2 = (winProps.iPType = ProductTypes.Entry AndAlso winProps.QV14_SidelitePanel_SideliteStandardGlazingMethodAnswer <> "Double Sealed Unit")
        'END IF Line #6
    End If
    If LineResult2 Then
        'Line #7
        If (winProps.oWindow IsNot Nothing) Then
            ' SetVisible gets False and one value per call. The same value is written as both the
            ' answer text and the value of the history entry that follows, which keeps the log and
            ' the hidden entry matched.
            winProps.oWindow.AllGrilleApps.SetVisible(False, 3)
        End If
        ' The history id passed first differs for every step, so each log entry points back to
        ' exactly one step of this rule set.
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(21465, "Grilles", "Grille Type", "3", SharedLibrary.QAHistoryActions.NotVisible, "3", winProps.oWindow)
        End If
        'Line #8
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrilleApps.SetVisible(False, 4)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(60334, "Grilles", "Grille Type", "4", SharedLibrary.QAHistoryActions.NotVisible, "4", winProps.oWindow)
        End If
        'Line #9
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrilleApps.SetVisible(False, 1)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(60333, "Grilles", "Grille Type", "1", SharedLibrary.QAHistoryActions.NotVisible, "1", winProps.oWindow)
        End If
        'Line #10
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrilleApps.SetVisible(False, 2)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(60332, "Grilles", "Grille Type", "2", SharedLibrary.QAHistoryActions.NotVisible, "2", winProps.oWindow)
        End If
        'Line #11
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrilleApps.SetVisible(False, 8)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(60335, "Grilles", "Grille Type", "8", SharedLibrary.QAHistoryActions.NotVisible, "8", winProps.oWindow)
        End If
        'Line #12
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrilleApps.SetVisible(False, 10)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(60336, "Grilles", "Grille Type", "10", SharedLibrary.QAHistoryActions.NotVisible, "10", winProps.oWindow)
        End If
        'END IF Line #12
    End If
    'Line #13
    Dim LineResult13 As Boolean = (winProps.iPType <> ProductTypes.Entry AndAlso Not String.IsNullOrEmpty(winProps.QV12_DoorPanel_StandardGlazingMethodAnswer) AndAlso winProps.QV12_DoorPanel_StandardGlazingMethodAnswer.IndexOf("vent", StringComparison.InvariantCultureIgnoreCase) >= 0)
    ' The IsNullOrEmpty check must come before IndexOf so that a missing answer short-circuits
    ' instead of throwing. The match is a case-insensitive substring test, so "Vented" or "VENT"
    ' anywhere in the answer also counts.
    If LineResult13 = False Then
        'Line #14
        LineResult13 = (winProps.iPType = ProductTypes.Entry AndAlso Not String.IsNullOrEmpty(winProps.QV14_SidelitePanel_SideliteStandardGlazingMethodAnswer) AndAlso winProps.QV14_SidelitePanel_SideliteStandardGlazingMethodAnswer.IndexOf("vent", StringComparison.InvariantCultureIgnoreCase) >= 0)
        'END IF Line #14
    End If
    'Line #15
    If LineResult13 = False Then
        ' Unlike the "vent" tests, this is an exact equality with the full answer text, so a
        ' longer or reworded answer does not match.
        LineResult13 = (winProps.iPType <> ProductTypes.Entry AndAlso winProps.QV12_DoorPanel_StandardGlazingMethodAnswer = "Mini-Blinds, Raise/Lower and Tilt, Low E")
    End If
    'Line #16
    If LineResult13 = False Then
        ' This is the only alternative here that checks a Window product. Example: iPType =
        ' Window, iShape not OtherNonDim and an operation answer of "Transom" makes the result
        ' True, and apps 7 and 6 are hidden even though no glazing answer matched.
        LineResult13 = (winProps.iPType = ProductTypes.Window AndAlso winProps.iShape <> WindowTypes.OtherNonDim AndAlso winProps.QV15_UnitType_OperationVentingAnswer = "Transom")
    End If
    ' Any one of the four alternatives above is enough, because each later test runs only while
    ' the result is still False.
    If LineResult13 Then
        'Line #17
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrilleApps.SetVisible(False, 7)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(60338, "Grilles", "Grille Type", "7", SharedLibrary.QAHistoryActions.NotVisible, "7", winProps.oWindow)
        End If
        'Line #18
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrilleApps.SetVisible(False, 6)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(60339, "Grilles", "Grille Type", "6", SharedLibrary.QAHistoryActions.NotVisible, "6", winProps.oWindow)
        End If
    End If
    'Line #20
    Dim LineResult20 As Boolean = (winProps.iPType <> ProductTypes.Entry AndAlso Not String.IsNullOrEmpty(winProps.QV12_DoorPanel_StandardGlazingMethodAnswer) AndAlso winProps.QV12_DoorPanel_StandardGlazingMethodAnswer.IndexOf("vent", StringComparison.InvariantCultureIgnoreCase) >= 0)
    ' The first three tests repeat those of the previous rule. The Window/Transom test is replaced
    ' by an "elevation" substring test on the door glazing answer, and a match here hides every
    ' app and every pattern, not just two apps.
    If LineResult20 = False Then
        'Line #21
        LineResult20 = (winProps.iPType = ProductTypes.Entry AndAlso Not String.IsNullOrEmpty(winProps.QV14_SidelitePanel_SideliteStandardGlazingMethodAnswer) AndAlso winProps.QV14_SidelitePanel_SideliteStandardGlazingMethodAnswer.IndexOf("vent", StringComparison.InvariantCultureIgnoreCase) >= 0)
        'END IF Line #21
    End If
    'Line #22
    If LineResult20 = False Then
        LineResult20 = (winProps.iPType <> ProductTypes.Entry AndAlso winProps.QV12_DoorPanel_StandardGlazingMethodAnswer = "Mini-Blinds, Raise/Lower and Tilt, Low E")
    End If
    'Line #23
    If LineResult20 = False Then
        ' Example: a non-Entry product whose door glazing answer contains "Elevation" in any
        ' letter case sets the result, because the test uses InvariantCultureIgnoreCase.
        LineResult20 = (winProps.iPType <> ProductTypes.Entry AndAlso Not String.IsNullOrEmpty(winProps.QV12_DoorPanel_StandardGlazingMethodAnswer) AndAlso winProps.QV12_DoorPanel_StandardGlazingMethodAnswer.IndexOf("elevation", StringComparison.InvariantCultureIgnoreCase) >= 0)
        'END IF Line #23
    End If
    If LineResult20 Then
        'Line #24
        If (winProps.oWindow IsNot Nothing) Then
            For Z As Integer = 0 To winProps.oWindow.AllGrilleApps.Count - 1
                winProps.oWindow.AllGrilleApps(Z).Visible = False
            Next
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(60341, "Grilles", "Grille Type", "All Grille Answers", SharedLibrary.QAHistoryActions.NotVisible, "-1", winProps.oWindow)
        End If
        'Line #25
        If (winProps.oWindow IsNot Nothing) Then
            ' Hiding every pattern as well as every app means no specific pattern rule below has
            ' any visible pattern left to affect for this window.
            For h As Integer = 0 To winProps.oWindow.AllGrillePatterns.Count - 1
                winProps.oWindow.AllGrillePatterns(h).Visible = False
            Next
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(74824, "Grilles", "Grille Pattern", "All Grille Answers", SharedLibrary.QAHistoryActions.NotVisible, "-1", winProps.oWindow)
        End If
    End If
    'UntilClause Line #27
    'Line #27
    Dim LineResult27 As Boolean = (winProps.iPType <> ProductTypes.Entry AndAlso winProps.QV12_DoorPanel_StandardGlazingMethodAnswer <> "Double Sealed Unit")
    ' This is the same condition as the first half of the second rule, but it hides every app. Any
    ' non-Entry product whose door glazing is not "Double Sealed Unit" therefore ends with all
    ' apps hidden at this point.
    If LineResult27 Then
        'IF 3 THEN
        'Line #28
        If (winProps.oWindow IsNot Nothing) Then
            For F As Integer = 0 To winProps.oWindow.AllGrilleApps.Count - 1
                winProps.oWindow.AllGrilleApps(F).Visible = False
            Next
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(60340, "Grilles", "Grille Type", "All Grille Answers", SharedLibrary.QAHistoryActions.NotVisible, "-1", winProps.oWindow)
        End If
        'END IF Line #29
    End If
    'UntilClause Line #30
    'Line #30
    Dim LineResult30 As Boolean = (winProps.iPType <> ProductTypes.Entry AndAlso winProps.QV16_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes")
    'Line #31
    LineResult30 = (LineResult30 AndAlso Not String.IsNullOrEmpty(winProps.QV17_DoorPanel_GlassSizeAnswer) AndAlso winProps.QV17_DoorPanel_GlassSizeAnswer.IndexOf("camber top", StringComparison.InvariantCultureIgnoreCase) >= 0)
    'Line #32
    If LineResult30 = False Then
        ' The non-Entry result is first narrowed with AndAlso by the door glass size. If it ends
        ' False, it is replaced here, not combined, by the Entry test, which is then narrowed by
        ' the sidelite glass size. Example: iPType = Entry, internal-options answer "No" and a
        ' sidelite size containing "Camber Top" give True, because the match ignores case.
        LineResult30 = (winProps.iPType = ProductTypes.Entry AndAlso winProps.QV16_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes")
        'Line #33
        LineResult30 = (LineResult30 AndAlso Not String.IsNullOrEmpty(winProps.QV18_SidelitePanel_SideliteGlassSizeAnswer) AndAlso winProps.QV18_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("camber top", StringComparison.InvariantCultureIgnoreCase) >= 0)
        'END IF Line #33
    End If
    ' The handoff runs after all hides above and before the rules below. Whatever it changes is
    ' then subject to every later rule in this method.
    If LineResult30 Then
        'Line #34
        GrilleAppAndPatternFiltering_R73408(SourceWindow, gaProps, winProps)
        'END IF Line #35
    End If
    'UntilClause Line #36
    'Line #36
    Dim LineResult36 As Boolean = (winProps.iPType <> ProductTypes.Entry AndAlso winProps.QV19_DoorPanel_DoorGlassFamilyAnswer <> "Standard Complete Line")
    ' Here the glass family is tested for inequality, so any family other than "Standard Complete
    ' Line" hides all apps. A Nothing answer also counts as different.
    If LineResult36 = False Then
        'Line #37
        LineResult36 = (winProps.iPType = ProductTypes.Entry AndAlso winProps.QV20_SidelitePanel_SideliteGlassFamilyAnswer <> "Standard Complete Line")
        'END IF Line #37
    End If
    If LineResult36 Then
        'Line #38
        If (winProps.oWindow IsNot Nothing) Then
            For G As Integer = 0 To winProps.oWindow.AllGrilleApps.Count - 1
                winProps.oWindow.AllGrilleApps(G).Visible = False
            Next
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(59877, "Grilles", "Grille Type", "All Grille Answers", SharedLibrary.QAHistoryActions.NotVisible, "-1", winProps.oWindow)
        End If
        'END IF Line #39
    End If
    'Line #40
    Dim LineResult40 As Boolean = (winProps.QV21_DoorPanel_StandardGlazingTypeAnswer = "Esta") OrElse (winProps.QV21_DoorPanel_StandardGlazingTypeAnswer = "Delta")
    ' There is no product-type test, so this applies to Entry and non-Entry products alike. The
    ' exact text "Esta" or "Delta" in the door glazing type answer hides every app.
    If LineResult40 Then
        'Line #41
        If (winProps.oWindow IsNot Nothing) Then
            For K As Integer = 0 To winProps.oWindow.AllGrilleApps.Count - 1
                winProps.oWindow.AllGrilleApps(K).Visible = False
            Next
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(57397, "Grilles", "Grille Type", "All Grille Answers", SharedLibrary.QAHistoryActions.NotVisible, "-1", winProps.oWindow)
        End If
        'END IF Line #42
    End If
    'Line #43
    Dim LineResult43 As Boolean = (Not String.IsNullOrEmpty(winProps.QV17_DoorPanel_GlassSizeAnswer) AndAlso winProps.QV17_DoorPanel_GlassSizeAnswer.IndexOf("Half Moon", StringComparison.InvariantCultureIgnoreCase) >= 0)
    ' Neither panel test checks the product type, so a "Half Moon" door glass size hides patterns
    ' 2 and 1 even on an Entry product, and the reverse holds for the sidelite. Example: a door
    ' size of "21 5/8 x 9 3/4 Half Moon" contains "half moon" ignoring case and matches.
    If LineResult43 = False Then
        LineResult43 = (Not String.IsNullOrEmpty(winProps.QV18_SidelitePanel_SideliteGlassSizeAnswer) AndAlso winProps.QV18_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("Half Moon", StringComparison.InvariantCultureIgnoreCase) >= 0)
        'END IF Line #45
    End If
    If LineResult43 Then
        'Line #46
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrillePatterns.SetVisible(False, 2)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(49108, "Grilles", "Grille Pattern", "2", SharedLibrary.QAHistoryActions.NotVisible, "2", winProps.oWindow)
        End If
        'Line #47
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrillePatterns.SetVisible(False, 1)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(49110, "Grilles", "Grille Pattern", "1", SharedLibrary.QAHistoryActions.NotVisible, "1", winProps.oWindow)
        End If
        'END IF Line #48
    End If
    'Line #49
    Dim LineResult49 As Boolean = (winProps.iPType <> ProductTypes.Entry AndAlso Not String.IsNullOrEmpty(winProps.QV17_DoorPanel_GlassSizeAnswer) AndAlso winProps.QV17_DoorPanel_GlassSizeAnswer.IndexOf("OVAL", StringComparison.InvariantCultureIgnoreCase) >= 0)
    ' The sidelite glass-size test applies only to Entry products. An Entry sidelite with
    ' "OVAL" therefore triggers it.
    If LineResult49 = False Then
        'Line #50
        LineResult49 = (winProps.iPType = ProductTypes.Entry AndAlso Not String.IsNullOrEmpty(winProps.QV18_SidelitePanel_SideliteGlassSizeAnswer) AndAlso winProps.QV18_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("OVAL", StringComparison.InvariantCultureIgnoreCase) >= 0)
        'END IF Line #50
    End If
    'Line #51
    If LineResult49 = False Then
        ' The last alternative looks for "vent" in the door glazing answer without any
        ' product-type condition, so it can match for Entry products too.
        LineResult49 = (Not String.IsNullOrEmpty(winProps.QV12_DoorPanel_StandardGlazingMethodAnswer) AndAlso winProps.QV12_DoorPanel_StandardGlazingMethodAnswer.IndexOf("vent", StringComparison.InvariantCultureIgnoreCase) >= 0)
        'END IF Line #52
    End If
    ' Only pattern 2 is hidden here. Pattern 2 may already have been hidden by the Half Moon rule
    ' above, and hiding it again has no effect on the outcome.
    If LineResult49 Then
        'Line #53
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrillePatterns.SetVisible(False, 2)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(56418, "Grilles", "Grille Pattern", "2", SharedLibrary.QAHistoryActions.NotVisible, "2", winProps.oWindow)
        End If
        'END IF Line #54
    End If
    'Line #55
    Dim LineResult55 As Boolean = (Not String.IsNullOrEmpty(winProps.QV17_DoorPanel_GlassSizeAnswer) AndAlso winProps.QV17_DoorPanel_GlassSizeAnswer.IndexOf("Half Moon", StringComparison.InvariantCultureIgnoreCase) >= 0)
    If LineResult55 = False Then
        LineResult55 = (Not String.IsNullOrEmpty(winProps.QV18_SidelitePanel_SideliteGlassSizeAnswer) AndAlso winProps.QV18_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("Half Moon", StringComparison.InvariantCultureIgnoreCase) >= 0)
    End If
    ' This combines the Half Moon tests on either panel with the unconditioned "vent" test. Any of
    ' them hides pattern 5.
    If LineResult55 = False Then
        LineResult55 = (Not String.IsNullOrEmpty(winProps.QV12_DoorPanel_StandardGlazingMethodAnswer) AndAlso winProps.QV12_DoorPanel_StandardGlazingMethodAnswer.IndexOf("vent", StringComparison.InvariantCultureIgnoreCase) >= 0)
        'END IF Line #58
    End If
    If LineResult55 Then
        'Line #59
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrillePatterns.SetVisible(False, 5)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(49112, "Grilles", "Grille Pattern", "5", SharedLibrary.QAHistoryActions.NotVisible, "5", winProps.oWindow)
        End If
        'END IF Line #60
    End If
    'Line #61
    Dim LineResult61 As Boolean = (winProps.QV22_UnitType_DirectSetSideliteOptionsAnswer = "PVC Direct Set")
    ' The exact answer "PVC Direct Set" hides apps 7 and 6 whatever the product type.
    If LineResult61 Then
        'Line #62
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrilleApps.SetVisible(False, 7)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(60267, "Grilles", "Grille Type", "7", SharedLibrary.QAHistoryActions.NotVisible, "7", winProps.oWindow)
        End If
        'Line #63
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrilleApps.SetVisible(False, 6)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(60268, "Grilles", "Grille Type", "6", SharedLibrary.QAHistoryActions.NotVisible, "6", winProps.oWindow)
        End If
        'END IF Line #64
    End If
    'Line #65
    Dim LineResult65 As Boolean = (gaProps.iGAI = 6)
    ' These iGAI checks are the only places where gaProps is read. Any value other than 6 or 7
    ' leaves pattern 10 alone.
    If LineResult65 = False Then
        LineResult65 = (gaProps.iGAI = 7)
    End If
    If LineResult65 Then
        'Line #66
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrillePatterns.SetVisible(False, 10)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(62908, "Grilles", "Grille Pattern", "10", SharedLibrary.QAHistoryActions.NotVisible, "10", winProps.oWindow)
        End If
        'END IF Line #67
    End If
    'UntilClause Line #68
    'Line #68
    Dim LineResult68 As Boolean = Not (winProps.iPType = ProductTypes.Window)
    'Line #69
    LineResult68 = (LineResult68 AndAlso winProps.iPType <> ProductTypes.Entry AndAlso winProps.QV19_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line")
    'Line #70
    LineResult68 = (LineResult68 AndAlso winProps.QV12_DoorPanel_StandardGlazingMethodAnswer <> "Double Sealed Unit")
    ' The first alternative needs a product that is neither Window nor Entry, with door glass
    ' family "Standard Complete Line" and glazing other than "Double Sealed Unit". The second
    ' alternative below covers the same product with a double sealed unit, but only when internal
    ' options are not "Yes" and the door glass size does not contain "Half". An empty or Nothing
    ' size passes that last test because of the negated null check.
    If LineResult68 = False Then
        'Line #71
        LineResult68 = (winProps.iPType <> ProductTypes.Window AndAlso winProps.QV16_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes")
        'Line #72
        LineResult68 = (LineResult68 AndAlso winProps.QV19_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line")
        'Line #73
        LineResult68 = (LineResult68 AndAlso winProps.QV12_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit")
        'Line #74
        LineResult68 = (LineResult68 AndAlso Not (Not String.IsNullOrEmpty(winProps.QV17_DoorPanel_GlassSizeAnswer) AndAlso winProps.QV17_DoorPanel_GlassSizeAnswer.IndexOf("Half", StringComparison.InvariantCultureIgnoreCase) >= 0))
        'END IF Line #75
    End If
    'Line #76
    If LineResult68 = False Then
        ' This alternative is reached only when the first two left the result False. Example: an
        ' Entry product with sidelite family "Standard Complete Line" and sidelite glazing "Triple
        ' Sealed Unit" gives True.
        LineResult68 = (winProps.iPType = ProductTypes.Entry AndAlso winProps.QV20_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Complete Line")
        'Line #77
        LineResult68 = (LineResult68 AndAlso winProps.QV14_SidelitePanel_SideliteStandardGlazingMethodAnswer <> "Double Sealed Unit")
        'END IF Line #78
    End If
    'Line #79
    If LineResult68 = False Then
        ' The last alternative also accepts Entry products by their direct-set sidelite answer, as
        ' long as it is neither "Steel Sidelite" nor "Unanswered" and the sidelite family is
        ' "Standard Complete Line". A Nothing answer counts as different from both texts.
        LineResult68 = (winProps.iPType = ProductTypes.Entry AndAlso winProps.QV22_UnitType_DirectSetSideliteOptionsAnswer <> "Steel Sidelite")
        'Line #80
        LineResult68 = (LineResult68 AndAlso winProps.QV22_UnitType_DirectSetSideliteOptionsAnswer <> "Unanswered")
        'Line #81
        LineResult68 = (LineResult68 AndAlso winProps.QV20_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Complete Line")
        'END IF Line #82
    End If
    ' A match on any of the four alternatives hides both patterns 10 and 11.
    If LineResult68 Then
        'Line #83
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrillePatterns.SetVisible(False, 10)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(74890, "Grilles", "Grille Pattern", "10", SharedLibrary.QAHistoryActions.NotVisible, "10", winProps.oWindow)
        End If
        'Line #84
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrillePatterns.SetVisible(False, 11)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(74891, "Grilles", "Grille Pattern", "11", SharedLibrary.QAHistoryActions.NotVisible, "11", winProps.oWindow)
        End If
        'END IF Line #85
    End If
    'Line #86
    Dim LineResult86 As Boolean = (gaProps.iGAI = 6)
    ' The same iGAI test as before is evaluated again here and hides pattern 11 instead of 10.
    If LineResult86 = False Then
        LineResult86 = (gaProps.iGAI = 7)
    End If
    If LineResult86 Then
        'Line #87
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrillePatterns.SetVisible(False, 11)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(62909, "Grilles", "Grille Pattern", "11", SharedLibrary.QAHistoryActions.NotVisible, "11", winProps.oWindow)
        End If
        'END IF Line #88
    End If
    'Line #89
    Dim LineResult89 As Boolean = (winProps.QV23_UnitType_CommodityDoorAnswer = "Commodity Door")
    ' A commodity door hides apps 7, 3, 6, 4 and 8 and patterns 25, 11 and 20 in one block,
    ' whatever the product type.
    If LineResult89 Then
        'Line #90
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrilleApps.SetVisible(False, 7)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(33647, "Grilles", "Grille Type", "7", SharedLibrary.QAHistoryActions.NotVisible, "7", winProps.oWindow)
        End If
        'Line #91
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrilleApps.SetVisible(False, 3)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(33648, "Grilles", "Grille Type", "3", SharedLibrary.QAHistoryActions.NotVisible, "3", winProps.oWindow)
        End If
        'Line #92
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrilleApps.SetVisible(False, 6)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(33649, "Grilles", "Grille Type", "6", SharedLibrary.QAHistoryActions.NotVisible, "6", winProps.oWindow)
        End If
        'Line #93
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrilleApps.SetVisible(False, 4)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(33650, "Grilles", "Grille Type", "4", SharedLibrary.QAHistoryActions.NotVisible, "4", winProps.oWindow)
        End If
        'Line #94
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrilleApps.SetVisible(False, 8)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(33651, "Grilles", "Grille Type", "8", SharedLibrary.QAHistoryActions.NotVisible, "8", winProps.oWindow)
        End If
        'Line #95
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrillePatterns.SetVisible(False, 25)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(33662, "Grilles", "Grille Pattern", "25", SharedLibrary.QAHistoryActions.NotVisible, "25", winProps.oWindow)
        End If
        'Line #96
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrillePatterns.SetVisible(False, 11)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(59881, "Grilles", "Grille Pattern", "11", SharedLibrary.QAHistoryActions.NotVisible, "11", winProps.oWindow)
        End If
        'Line #97
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrillePatterns.SetVisible(False, 20)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(33661, "Grilles", "Grille Pattern", "20", SharedLibrary.QAHistoryActions.NotVisible, "20", winProps.oWindow)
        End If
        'END IF Line #98
    End If
    'Line #99
    Dim LineResult99 As Boolean = (winProps.QV23_UnitType_CommodityDoorAnswer = "Commodity Door")
    ' The glass size is compared by exact equality with the full text, so a size that only
    ' contains "Half Moon" passes the earlier substring rules but not this one.
    If LineResult99 Then
        'Line #100
        LineResult99 = (winProps.QV17_DoorPanel_GlassSizeAnswer = "21 5/8 x 9 3/4 Half Moon")
        'END IF Line #101
    End If
    If LineResult99 Then
        'Line #102
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrillePatterns.SetVisible(False, 1)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(33665, "Grilles", "Grille Pattern", "1", SharedLibrary.QAHistoryActions.NotVisible, "1", winProps.oWindow)
        End If
        'Line #103
        If (winProps.oWindow IsNot Nothing) Then
            ' Value 0 is passed like any other value. It is hidden for both patterns and apps only
            ' in this exact commodity-door-and-size case.
            winProps.oWindow.AllGrillePatterns.SetVisible(False, 0)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(33721, "Grilles", "Grille Pattern", "0", SharedLibrary.QAHistoryActions.NotVisible, "0", winProps.oWindow)
        End If
        'Line #104
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrilleApps.SetVisible(False, 0)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(33759, "Grilles", "Grille Type", "0", SharedLibrary.QAHistoryActions.NotVisible, "0", winProps.oWindow)
        End If
        'END IF Line #105
    End If
    'Line #106
    Dim LineResult106 As Boolean = (winProps.QV23_UnitType_CommodityDoorAnswer = "Commodity Door")
    If LineResult106 Then
        'Line #107
        LineResult106 = (winProps.QV17_DoorPanel_GlassSizeAnswer = "21 5/8 x 9 3/4 Half Moon")
    End If
    If LineResult106 = False Then
        ' This line replaces the result only when the commodity-door test above failed. It then
        ' accepts "Promo Plus" with the same exact glass size. Example: "Promo Plus" with "21 5/8
        ' x 9 3/4 Half Moon" hides app 1, and "Promo Plus" with any other size does not.
        LineResult106 = (winProps.QV23_UnitType_CommodityDoorAnswer = "Promo Plus")
        If LineResult106 Then
            LineResult106 = (winProps.QV17_DoorPanel_GlassSizeAnswer = "21 5/8 x 9 3/4 Half Moon")
        End If
    End If
    If LineResult106 Then
        'Line #108
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrilleApps.SetVisible(False, 1)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(73767, "Grilles", "Grille Type", "1", SharedLibrary.QAHistoryActions.NotVisible, "1", winProps.oWindow)
        End If
        'END IF Line #109
    End If
    'Line #110
    Dim LineResult110 As Boolean = (winProps.QV23_UnitType_CommodityDoorAnswer = "Commodity Door")
    ' This is the complement of the exact-size rule above. Every "Commodity Door" answer meets
    ' exactly one of the two, so it either gets the small-size hides or has pattern 10 hidden.
    If LineResult110 Then
        'Line #111
        LineResult110 = (winProps.QV17_DoorPanel_GlassSizeAnswer <> "21 5/8 x 9 3/4 Half Moon")
        'END IF Line #112
    End If
    If LineResult110 Then
        'Line #113
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrillePatterns.SetVisible(False, 10)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(33668, "Grilles", "Grille Pattern", "10", SharedLibrary.QAHistoryActions.NotVisible, "10", winProps.oWindow)
        End If
        'END IF Line #114
    End If
    'Line #115
    Dim LineResult115 As Boolean = (winProps.QV23_UnitType_CommodityDoorAnswer = "Commodity Door")
    ' This hides the same five app values as the earlier commodity-door block. The final
    ' visibility of those apps is therefore set by whichever of the two blocks runs, and both run
    ' for the same answer.
    If LineResult115 Then
        'Line #116
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrilleApps.SetVisible(False, 3)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(35775, "Grilles", "Grille Type", "3", SharedLibrary.QAHistoryActions.NotVisible, "3", winProps.oWindow)
        End If
        'Line #117
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrilleApps.SetVisible(False, 6)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(35776, "Grilles", "Grille Type", "6", SharedLibrary.QAHistoryActions.NotVisible, "6", winProps.oWindow)
        End If
        'Line #118
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrilleApps.SetVisible(False, 4)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(35777, "Grilles", "Grille Type", "4", SharedLibrary.QAHistoryActions.NotVisible, "4", winProps.oWindow)
        End If
        'Line #119
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrilleApps.SetVisible(False, 8)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(35778, "Grilles", "Grille Type", "8", SharedLibrary.QAHistoryActions.NotVisible, "8", winProps.oWindow)
        End If
        'Line #120
        If (winProps.oWindow IsNot Nothing) Then
            winProps.oWindow.AllGrilleApps.SetVisible(False, 7)
        End If
        If (SeldaVexAppConfig.CanViewQAScriptHistory) Then
            SharedLibrary.AddQAScriptHistory(35779, "Grilles", "Grille Type", "7", SharedLibrary.QAHistoryActions.NotVisible, "7", winProps.oWindow)
        End If
        'END IF Line #121
    End If
    'Line #122
    Dim LineResult122 As Boolean = (winProps.QV19_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line")
    ' Here the door family is checked before the product type. A non-Entry product additionally
    ' needs the exact glazing answer "Triple Sealed Unit" to keep the result True.
    If LineResult122 = True Then
        LineResult122 = winProps.iPType <> ProductTypes.Entry
        'Line #123
        If LineResult122 = True Then
            LineResult122 = (winProps.QV12_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit")
            'END IF Line #124
        End If
    End If
    ' When the door path failed, the result is rebuilt from the Entry path, which needs sidelite
    ' family "Standard Complete Line" and sidelite glazing "Triple Sealed Unit".
    If LineResult122 = False Then
        'Line #125
        LineResult122 = (winProps.iPType = ProductTypes.Entry AndAlso winProps.QV20_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Complete Line")
        'Line #126
        If LineResult122 = True Then
            LineResult122 = (winProps.QV14_SidelitePanel_SideliteStandardGlazingMethodAnswer = "Triple Sealed Unit")
            'END IF Line #127
        End If
    End If
    ' CustomAction receives SourceWindow wrapped in a new CustomGrilleFilterActionParam, not
    ' winProps.oWindow. This call is not behind the null check used for the visibility changes.
    If LineResult122 Then
        'Line #128
        CustomAction("ForceGrillReset", New CustomGrilleFilterActionParam(SourceWindow))
        'END IF Line #129
    End If
    'Line #130
    Dim LineResult130 As Boolean = (winProps.iPType <> ProductTypes.Entry AndAlso winProps.QV19_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line")
    ' Each narrowing step runs only while the result is still True. The glazing answer must differ
    ' from both "Double Sealed Unit" and "Unanswered".
    If LineResult130 = True Then
        'Line #131
        LineResult130 = (winProps.QV12_DoorPanel_StandardGlazingMethodAnswer <> "Double Sealed Unit")
    End If
    'Line #132
    If LineResult130 = True Then
        LineResult130 = (winProps.QV12_DoorPanel_StandardGlazingMethodAnswer <> "Unanswered")
        'END IF Line #133
    End If
    ' Example: a non-Entry product with door family "Standard Complete Line" and glazing "Triple
    ' Sealed Unit" meets both this rule and the one above, so "ForceGrillReset" is called twice on
    ' one pass.
    If LineResult130 Then
        'Line #134
        CustomAction("ForceGrillReset", New CustomGrilleFilterActionParam(SourceWindow))
        'END IF Line #135
    End If
End Sub


End Class
