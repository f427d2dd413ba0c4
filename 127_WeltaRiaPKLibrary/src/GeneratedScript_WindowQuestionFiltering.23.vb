' Applies a fixed set of visibility rules to the moulding questions on one window's sidelite and
' door panels. It reads the current answers held on the window's property object and changes which
' questions and answer options the user can see. Each rule is an independent If block: it tests
' one or more answer strings, checks that the target question object exists on this window,
' applies a Visible, Locked or SetVisible change and then, when the app configuration allows it,
' records the action in the QA script history. No block writes any answer value that a condition
' tests, so every condition sees the answers as they were on entry, and reordering blocks only
' changes the order of history entries. Nothing here re-shows a hidden answer or hides a whole
' question, so this routine only widens question visibility and only narrows answer visibility.
Imports WeltaRia
Public Partial Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

#Region "Generated Script"

    ''' <summary>
    ''' Evaluates every rule once, top to bottom, for the window described by winProps, with no
    ''' early exit. The formula comment above each If mirrors its condition and should be kept in
    ''' step when a condition is edited.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub WindowQuestionFiltering_R73195(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        'If(OR( VAR165_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 36 XE", VAR165_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 36 XE Slab", VAR165_SidelitePanel_SteelSideliteStyleAnswer = "3-Panel XE Slab", VAR165_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 48 XE", VAR165_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 48 XE Slab"),TRUE,FALSE)
        If (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 36 XE" OrElse
            winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 36 XE Slab" OrElse
            winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "3-Panel XE Slab" OrElse
            winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 48 XE" OrElse
            winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 48 XE Slab") Then
            ''Question SidelitePanel.SidelitePrestigeMouldingStyle
            ''Action Visible
            If winProps.Q167_SidelitePanel_SidelitePrestigeMouldingStyle IsNot Nothing Then
                ' Shown only for the five listed steel sidelite styles; for any other style,
                ' including an unanswered one, this block does nothing and leaves the question's
                ' prior state. The question is also unlocked here, so it becomes visible and
                ' editable in the same step.
                winProps.Q167_SidelitePanel_SidelitePrestigeMouldingStyle.Visible = True
                ''Action Locked
                winProps.Q167_SidelitePanel_SidelitePrestigeMouldingStyle.Locked = False
                ' History is written only after the change is applied and only when the
                ' configuration flag is on. The fourth argument is empty because the action
                ' targets the whole question, whereas the answer-hiding rules below pass the
                ' answer code there.
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(73194, "Sidelite Panel", "Sidelite Prestige Moulding Style", "", SharedLibrary.QAHistoryActions.MakeVisible, "", winProps.oWindow)
            End If
        End If
        'If(AND( NOT( VAR168_SidelitePanel_SidelitePrestigeMouldingStyleAnswer = "Unanswered"), NOT( VAR168_SidelitePanel_SidelitePrestigeMouldingStyleAnswer = "None")),TRUE,FALSE)
        If (Not (winProps.QV168_SidelitePanel_SidelitePrestigeMouldingStyleAnswer = "Unanswered") AndAlso
            Not (winProps.QV168_SidelitePanel_SidelitePrestigeMouldingStyleAnswer = "None")) Then
            ''Question SidelitePanel.SidelitePrestigeMouldingInstallation
            ''Action Visible
            If winProps.Q169_SidelitePanel_SidelitePrestigeMouldingInstallation IsNot Nothing Then
                ' Both exclusions are needed: "None" or "Unanswered" leaves the installation
                ' question as it was, while any other style answer shows it. Only Visible is set,
                ' so the question's locked state is not changed.
                winProps.Q169_SidelitePanel_SidelitePrestigeMouldingInstallation.Visible = True
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(73198, "Sidelite Panel", "Sidelite Prestige Moulding Installation", "", SharedLibrary.QAHistoryActions.MakeVisible, "", winProps.oWindow)
            End If
        End If
        'If(AND( NOT( VAR165_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 48 XE Slab")),TRUE,FALSE)
        If (Not (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 48 XE Slab")) Then
            ''Question SidelitePanel.SidelitePrestigeMouldingStyle
            ''Action Invisible
            If winProps.Q167_SidelitePanel_SidelitePrestigeMouldingStyle IsNot Nothing Then
                ' P14 escapes this rule only when the sidelite style is "2-Panel 48 XE Slab"; for
                ' example, style "1-Panel 36 XE" hides P14 here whatever the glass family.
                winProps.Q167_SidelitePanel_SidelitePrestigeMouldingStyle.Answers.SetVisible(False, "P14")
                ' Each hidden answer gets its own history entry, so P14 can be logged twice in one
                ' call when both of its conditions hold, once under each rule number.
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(73199, "Sidelite Panel", "Sidelite Prestige Moulding Style", "P14", SharedLibrary.QAHistoryActions.MakeInvisible, "", winProps.oWindow)
            End If
        End If
        'If(AND( NOT( VAR66_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass")),TRUE,FALSE)
        If (Not (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass")) Then
            ''Question SidelitePanel.SidelitePrestigeMouldingStyle
            ''Action Invisible
            If winProps.Q167_SidelitePanel_SidelitePrestigeMouldingStyle IsNot Nothing Then
                ' This is a second, independent condition on the same P14 option: any glass family
                ' other than "No Glass" hides it, even for the 2-Panel 48 XE Slab style. Taken
                ' with the rule above, P14 stays offered only for that style together with "No
                ' Glass".
                winProps.Q167_SidelitePanel_SidelitePrestigeMouldingStyle.Answers.SetVisible(False, "P14")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(73215, "Sidelite Panel", "Sidelite Prestige Moulding Style", "P14", SharedLibrary.QAHistoryActions.MakeInvisible, "", winProps.oWindow)
            End If
        End If
        'If(AND( NOT( VAR165_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 48 XE Slab")),TRUE,FALSE)
        If (Not (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 48 XE Slab")) Then
            ''Question SidelitePanel.SidelitePrestigeMouldingStyle
            ''Action Invisible
            If winProps.Q167_SidelitePanel_SidelitePrestigeMouldingStyle IsNot Nothing Then
                ' P3 has a single rule, so it stays offered whenever the style is "2-Panel 48 XE
                ' Slab", whatever the glass family; that style with any glass other than "No
                ' Glass" keeps P3 but loses P14.
                winProps.Q167_SidelitePanel_SidelitePrestigeMouldingStyle.Answers.SetVisible(False, "P3")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(73200, "Sidelite Panel", "Sidelite Prestige Moulding Style", "P3", SharedLibrary.QAHistoryActions.MakeInvisible, "", winProps.oWindow)
            End If
        End If
        'If(AND( NOT( VAR165_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 36 XE Slab")),TRUE,FALSE)
        If (Not (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 36 XE Slab")) Then
            ''Question SidelitePanel.SidelitePrestigeMouldingStyle
            ''Action Invisible
            If winProps.Q167_SidelitePanel_SidelitePrestigeMouldingStyle IsNot Nothing Then
                ' P17 escapes this rule only for "2-Panel 36 XE Slab"; the glass rule below can
                ' still hide it for that style.
                winProps.Q167_SidelitePanel_SidelitePrestigeMouldingStyle.Answers.SetVisible(False, "P17")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(73216, "Sidelite Panel", "Sidelite Prestige Moulding Style", "P17", SharedLibrary.QAHistoryActions.MakeInvisible, "", winProps.oWindow)
            End If
        End If
        'If(AND( NOT( VAR66_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass")),TRUE,FALSE)
        If (Not (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass")) Then
            ''Question SidelitePanel.SidelitePrestigeMouldingStyle
            ''Action Invisible
            If winProps.Q167_SidelitePanel_SidelitePrestigeMouldingStyle IsNot Nothing Then
                ' Taken with the rule above, P17 stays offered only for "2-Panel 36 XE Slab" with
                ' "No Glass".
                winProps.Q167_SidelitePanel_SidelitePrestigeMouldingStyle.Answers.SetVisible(False, "P17")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(73203, "Sidelite Panel", "Sidelite Prestige Moulding Style", "P17", SharedLibrary.QAHistoryActions.MakeInvisible, "", winProps.oWindow)
            End If
        End If
        'If(AND( NOT( VAR165_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 36 XE Slab")),TRUE,FALSE)
        If (Not (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 36 XE Slab")) Then
            ''Question SidelitePanel.SidelitePrestigeMouldingStyle
            ''Action Invisible
            If winProps.Q167_SidelitePanel_SidelitePrestigeMouldingStyle IsNot Nothing Then
                ' P5 depends only on the style, so "2-Panel 36 XE Slab" keeps P5 with any glass
                ' family.
                winProps.Q167_SidelitePanel_SidelitePrestigeMouldingStyle.Answers.SetVisible(False, "P5")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(73202, "Sidelite Panel", "Sidelite Prestige Moulding Style", "P5", SharedLibrary.QAHistoryActions.MakeInvisible, "", winProps.oWindow)
            End If
        End If
        'If(AND( NOT( VAR165_SidelitePanel_SteelSideliteStyleAnswer = "3-Panel XE Slab")),TRUE,FALSE)
        If (Not (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "3-Panel XE Slab")) Then
            ''Question SidelitePanel.SidelitePrestigeMouldingStyle
            ''Action Invisible
            If winProps.Q167_SidelitePanel_SidelitePrestigeMouldingStyle IsNot Nothing Then
                ' P19 stays offered only for "3-Panel XE Slab"; for that style P14, P3, P17 and P5
                ' are all hidden by the rules above.
                winProps.Q167_SidelitePanel_SidelitePrestigeMouldingStyle.Answers.SetVisible(False, "P19")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(73204, "Sidelite Panel", "Sidelite Prestige Moulding Style", "P19", SharedLibrary.QAHistoryActions.MakeInvisible, "", winProps.oWindow)
            End If
        End If
        'If(AND( NOT( VAR165_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 48 XE")),TRUE,FALSE)
        If (Not (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 48 XE")) Then
            ''Question SidelitePanel.SidelitePrestigeMouldingStyle
            ''Action Invisible
            If winProps.Q167_SidelitePanel_SidelitePrestigeMouldingStyle IsNot Nothing Then
                ' PS2 stays offered only for "1-Panel 48 XE". For that style, this block set,
                ' taken together, hides P14, P3, P17, P5, P19 and PS3, leaving PS2 as the only one
                ' of these codes on offer.
                winProps.Q167_SidelitePanel_SidelitePrestigeMouldingStyle.Answers.SetVisible(False, "PS2")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(73211, "Sidelite Panel", "Sidelite Prestige Moulding Style", "PS2", SharedLibrary.QAHistoryActions.MakeInvisible, "", winProps.oWindow)
            End If
        End If
        'If(AND( NOT( VAR165_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 36 XE")),TRUE,FALSE)
        If (Not (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 36 XE")) Then
            ''Question SidelitePanel.SidelitePrestigeMouldingStyle
            ''Action Invisible
            If winProps.Q167_SidelitePanel_SidelitePrestigeMouldingStyle IsNot Nothing Then
                ' PS3 stays offered only for "1-Panel 36 XE"; for a style outside all listed
                ' values, every code from P14 to PS3 is hidden while the question itself stays in
                ' its prior state.
                winProps.Q167_SidelitePanel_SidelitePrestigeMouldingStyle.Answers.SetVisible(False, "PS3")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(73212, "Sidelite Panel", "Sidelite Prestige Moulding Style", "PS3", SharedLibrary.QAHistoryActions.MakeInvisible, "", winProps.oWindow)
            End If
        End If
        'If(OR( VAR160_DoorPanel_SteelSlabStyleAnswer = "2-Panel 36 XE Slab", VAR160_DoorPanel_SteelSlabStyleAnswer = "2-Panel 48 XE Slab", VAR160_DoorPanel_SteelSlabStyleAnswer = "3-Panel XE Slab"),TRUE,FALSE)
        If (winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "2-Panel 36 XE Slab" OrElse
            winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "2-Panel 48 XE Slab" OrElse
            winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "3-Panel XE Slab") Then
            ''Question DoorPanel.PrestigeMouldingStyle
            ''Action Visible
            If winProps.Q170_DoorPanel_PrestigeMouldingStyle IsNot Nothing Then
                ' The door question is shown for three slab styles, fewer than the sidelite rule
                ' uses, and its Locked state is not changed here.
                winProps.Q170_DoorPanel_PrestigeMouldingStyle.Visible = True
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(73196, "Door Panel", "Prestige Moulding Style", "", SharedLibrary.QAHistoryActions.MakeVisible, "", winProps.oWindow)
            End If
        End If
        'If(AND( NOT( VAR171_DoorPanel_PrestigeMouldingStyleAnswer = "None"), NOT( VAR171_DoorPanel_PrestigeMouldingStyleAnswer = "Unanswered")),TRUE,FALSE)
        If (Not (winProps.QV171_DoorPanel_PrestigeMouldingStyleAnswer = "None") AndAlso
            Not (winProps.QV171_DoorPanel_PrestigeMouldingStyleAnswer = "Unanswered")) Then
            ''Question DoorPanel.PrestigeMouldingInstallation
            ''Action Visible
            If winProps.Q172_DoorPanel_PrestigeMouldingInstallation IsNot Nothing Then
                ' The same two exclusions as the sidelite installation rule, tested in the other
                ' order; AndAlso makes the outcome the same either way.
                winProps.Q172_DoorPanel_PrestigeMouldingInstallation.Visible = True
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(73197, "Door Panel", "Prestige Moulding Installation", "", SharedLibrary.QAHistoryActions.MakeVisible, "", winProps.oWindow)
            End If
        End If
        'If(AND( NOT( VAR160_DoorPanel_SteelSlabStyleAnswer = "2-Panel 48 XE Slab")),TRUE,FALSE)
        If (Not (winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "2-Panel 48 XE Slab")) Then
            ''Question DoorPanel.PrestigeMouldingStyle
            ''Action Invisible
            If winProps.Q170_DoorPanel_PrestigeMouldingStyle IsNot Nothing Then
                ' Door P14 escapes this rule only for slab style "2-Panel 48 XE Slab"; the door
                ' glass rule below is the second condition on it.
                winProps.Q170_DoorPanel_PrestigeMouldingStyle.Answers.SetVisible(False, "P14")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(73210, "Door Panel", "Prestige Moulding Style", "P14", SharedLibrary.QAHistoryActions.MakeInvisible, "", winProps.oWindow)
            End If
        End If
        'If(AND( NOT( VAR123_DoorPanel_DoorGlassFamilyAnswer = "No Glass")),TRUE,FALSE)
        If (Not (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "No Glass")) Then
            ''Question DoorPanel.PrestigeMouldingStyle
            ''Action Invisible
            If winProps.Q170_DoorPanel_PrestigeMouldingStyle IsNot Nothing Then
                ' Tests the door's own glass family, not the sidelite's. Together with the rule
                ' above, door P14 stays offered only for "2-Panel 48 XE Slab" with "No Glass".
                winProps.Q170_DoorPanel_PrestigeMouldingStyle.Answers.SetVisible(False, "P14")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(73213, "Door Panel", "Prestige Moulding Style", "P14", SharedLibrary.QAHistoryActions.MakeInvisible, "", winProps.oWindow)
            End If
        End If
        'If(AND( NOT( VAR160_DoorPanel_SteelSlabStyleAnswer = "2-Panel 36 XE Slab")),TRUE,FALSE)
        If (Not (winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "2-Panel 36 XE Slab")) Then
            ''Question DoorPanel.PrestigeMouldingStyle
            ''Action Invisible
            If winProps.Q170_DoorPanel_PrestigeMouldingStyle IsNot Nothing Then
                ' Door P17 escapes this rule only for "2-Panel 36 XE Slab".
                winProps.Q170_DoorPanel_PrestigeMouldingStyle.Answers.SetVisible(False, "P17")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(73209, "Door Panel", "Prestige Moulding Style", "P17", SharedLibrary.QAHistoryActions.MakeInvisible, "", winProps.oWindow)
            End If
        End If
        'If(AND( NOT( VAR123_DoorPanel_DoorGlassFamilyAnswer = "No Glass")),TRUE,FALSE)
        If (Not (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "No Glass")) Then
            ''Question DoorPanel.PrestigeMouldingStyle
            ''Action Invisible
            If winProps.Q170_DoorPanel_PrestigeMouldingStyle IsNot Nothing Then
                ' Taken with the rule above, door P17 stays offered only for "2-Panel 36 XE Slab"
                ' with door glass "No Glass".
                winProps.Q170_DoorPanel_PrestigeMouldingStyle.Answers.SetVisible(False, "P17")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(73214, "Door Panel", "Prestige Moulding Style", "P17", SharedLibrary.QAHistoryActions.MakeInvisible, "", winProps.oWindow)
            End If
        End If
        'If(AND( NOT( VAR160_DoorPanel_SteelSlabStyleAnswer = "2-Panel 48 XE Slab")),TRUE,FALSE)
        If (Not (winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "2-Panel 48 XE Slab")) Then
            ''Question DoorPanel.PrestigeMouldingStyle
            ''Action Invisible
            If winProps.Q170_DoorPanel_PrestigeMouldingStyle IsNot Nothing Then
                ' Door P3 depends only on the slab style and stays offered for "2-Panel 48 XE
                ' Slab" with any glass family.
                winProps.Q170_DoorPanel_PrestigeMouldingStyle.Answers.SetVisible(False, "P3")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(73208, "Door Panel", "Prestige Moulding Style", "P3", SharedLibrary.QAHistoryActions.MakeInvisible, "", winProps.oWindow)
            End If
        End If
        'If(AND( NOT( VAR160_DoorPanel_SteelSlabStyleAnswer = "2-Panel 36 XE Slab")),TRUE,FALSE)
        If (Not (winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "2-Panel 36 XE Slab")) Then
            ''Question DoorPanel.PrestigeMouldingStyle
            ''Action Invisible
            If winProps.Q170_DoorPanel_PrestigeMouldingStyle IsNot Nothing Then
                ' Door P5 depends only on the slab style and stays offered for "2-Panel 36 XE
                ' Slab" with any glass family.
                winProps.Q170_DoorPanel_PrestigeMouldingStyle.Answers.SetVisible(False, "P5")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(73207, "Door Panel", "Prestige Moulding Style", "P5", SharedLibrary.QAHistoryActions.MakeInvisible, "", winProps.oWindow)
            End If
        End If
        'If(AND( NOT( VAR160_DoorPanel_SteelSlabStyleAnswer = "3-Panel XE Slab")),TRUE,FALSE)
        If (Not (winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "3-Panel XE Slab")) Then
            ''Question DoorPanel.PrestigeMouldingStyle
            ''Action Invisible
            If winProps.Q170_DoorPanel_PrestigeMouldingStyle IsNot Nothing Then
                ' Door P19 stays offered only for "3-Panel XE Slab". For example, that style with
                ' "No Glass" hides P14, P17, P3 and P5 and keeps P19. No door rule here touches
                ' PS2 or PS3, so those codes keep whatever state they had.
                winProps.Q170_DoorPanel_PrestigeMouldingStyle.Answers.SetVisible(False, "P19")
                ' The history entry is attached to the same window object held by winProps,
                ' matching the window whose question was just changed.
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(73206, "Door Panel", "Prestige Moulding Style", "P19", SharedLibrary.QAHistoryActions.MakeInvisible, "", winProps.oWindow)
            End If
        End If
    End Sub

#End Region

End Class
