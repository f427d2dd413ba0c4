' Narrows which door and sidelite questions, and which answers within them, are offered for one
' unit. The decisions are based on frame height, unit type, product type, slab style and glass
' choices already stored on the WindowInfo_WNF argument. A single private routine reads those
' stored answers and writes visibility directly onto the question objects held by the same
' argument. Each change is recorded through SharedLibrary.AddQAScriptHistory only when the app
' configuration allows viewing script history. Other filtering is handed off by name through
' CustomAction, CustomCondition and WindowQuestionFiltering_R73195, and their results are cached
' on winProps. Statements run strictly top to bottom, and each block only hides or shows, so a
' later block can change what an earlier one set.
Imports WeltaRia.Interface
Imports ZALDETIA.UserLibrary

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

    ''' <summary>
    ''' Applies a fixed sequence of visibility rules to one window's questions. Each rule checks its
    ''' condition, then checks that the target question object exists, then hides or shows it. Only
    ''' winProps is read for answers and modified, SourceWindow is passed on to custom actions and
    ''' conditions, and wrapProps and wsProps are passed on only to WindowQuestionFiltering_R73195.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub WindowQuestionFiltering_S12(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' The comparison is strict, so the answers in this group are hidden only below 75.625. For
        ' example, a frame height of 75.0 hides them, while a height of 76.0 skips this group but
        ' still falls below 76.625 and hides the 6-Panel group further down. At exactly 76.625
        ' neither height group hides anything.
        If winProps.DV16_FrameHeightValue < 75.625 Then
            ' The null check comes before every access because the question object may be absent
            ' for this unit. When it is absent the rule and its history entry are both skipped,
            ' with no error.
            If (Not winProps.Q160_DoorPanel_SteelSlabStyle Is Nothing) Then
                ' SetVisible(False, text) hides the one answer whose text is given and leaves the
                ' question and its other answers untouched, so the text must match the answer as
                ' it is defined.
                winProps.Q160_DoorPanel_SteelSlabStyle.Answers.SetVisible(False, "Victoria Slab")
                ' History is written only after the change has been made and only when the
                ' configuration flag allows it. With the flag off, visibility still changes but
                ' nothing is logged.
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' The arguments are a numeric rule identifier, the section and question
                    ' captions, the affected answer, the kind of change, an empty string and the
                    ' window object. The identifier is unique to each rule here, so each change
                    ' can be traced back to the rule that made it.
                    SharedLibrary.AddQAScriptHistory(33885, "Door Panel", "Steel Slab Style", "Victoria Slab", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
            ' Each sidelite style answer gets its own null check and history call, even though the
            ' question is the same. Merging these checks would still need to keep one history
            ' entry per hidden answer, with its own identifier.
            If (Not winProps.Q165_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "2-Panel 36 XE Slab")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57138, "Sidelite Panel", "Steel Sidelite Style", "2-Panel 36 XE Slab", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
            ' This repeats the same pattern for the next sidelite style answer under the same
            ' height limit, and it is independent of the previous block.
            If (Not winProps.Q165_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "2-Panel 48 XE Slab")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57141, "Sidelite Panel", "Steel Sidelite Style", "2-Panel 48 XE Slab", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q165_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "2-Panel Blank Top")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57142, "Sidelite Panel", "Steel Sidelite Style", "2-Panel Blank Top", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q165_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "95 in 2PBT")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57143, "Sidelite Panel", "Steel Sidelite Style", "95 in 2PBT", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q165_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "2-Panel Camber Top")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57144, "Sidelite Panel", "Steel Sidelite Style", "2-Panel Camber Top", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q165_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "2-Panel Planked Camber Top")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57145, "Sidelite Panel", "Steel Sidelite Style", "2-Panel Planked Camber Top", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
            ' The answer text here is compared as written, including its spacing, so it has to
            ' match the stored answer exactly for the hide to take effect.
            If (Not winProps.Q165_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "95in 3-Panel")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57146, "Sidelite Panel", "Steel Sidelite Style", "95in 3-Panel", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q165_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "1-Panel 36")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57147, "Sidelite Panel", "Steel Sidelite Style", "1-Panel 36", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q165_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "1-Panel 36 XE")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57148, "Sidelite Panel", "Steel Sidelite Style", "1-Panel 36 XE", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q165_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "1-Panel 48")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57149, "Sidelite Panel", "Steel Sidelite Style", "1-Panel 48", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q165_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "95 in 1-Panel 48")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57150, "Sidelite Panel", "Steel Sidelite Style", "95 in 1-Panel 48", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q165_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "1-Panel 48 XE")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57151, "Sidelite Panel", "Steel Sidelite Style", "1-Panel 48 XE", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q165_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "3-Panel Scroll Top")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57152, "Sidelite Panel", "Steel Sidelite Style", "3-Panel Scroll Top", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q165_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "3-Panel XE Slab")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57153, "Sidelite Panel", "Steel Sidelite Style", "3-Panel XE Slab", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q165_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "4-Panel Blank Top")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57154, "Sidelite Panel", "Steel Sidelite Style", "4-Panel Blank Top", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' The threshold here is 76.625, one inch above the first group, so the 6-Panel styles
        ' disappear for a wider range of heights than the other styles.
        If winProps.DV16_FrameHeightValue < 76.625 Then
            If (Not winProps.Q165_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                ' Within this group the history identifiers do not follow the order of the
                ' answers, so each one must be kept with its own answer when the blocks are
                ' edited.
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "6-Panel")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57155, "Sidelite Panel", "Steel Sidelite Style", "6-Panel", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q165_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "6-Panel Narrow")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57158, "Sidelite Panel", "Steel Sidelite Style", "6-Panel Narrow", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q165_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "95 in 6P")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57157, "Sidelite Panel", "Steel Sidelite Style", "95 in 6P", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' This uses the same 75.625 threshold as the first group, but it is a separate block, so
        ' changing one threshold does not change the other.
        If winProps.DV16_FrameHeightValue < 75.625 Then
            If (Not winProps.Q165_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "9-Panel")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57156, "Sidelite Panel", "Steel Sidelite Style", "9-Panel", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q165_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "8-Panel Parliament")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57159, "Sidelite Panel", "Steel Sidelite Style", "8-Panel Parliament", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q165_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                ' This answer text is spelled the same way in the decorative shelf rule further
                ' down, where it is compared against the door slab style. Both places must use the
                ' same spelling for the two rules to agree.
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "Crafstman Slab")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57160, "Sidelite Panel", "Steel Sidelite Style", "Crafstman Slab", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q165_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "Craftsman Sidelite")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57161, "Sidelite Panel", "Steel Sidelite Style", "Craftsman Sidelite", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' Only 5-Panel Linea uses the 76.625 threshold in this block. For example, a height of
        ' 76.0 hides it here, along with the styles in the 75.625 groups.
        If winProps.DV16_FrameHeightValue < 76.625 Then
            If (Not winProps.Q165_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "5-Panel Linea")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57162, "Sidelite Panel", "Steel Sidelite Style", "5-Panel Linea", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' The condition is the literal True, so this answer is hidden on every call, whatever the
        ' frame height.
        If True Then
            If (Not winProps.Q165_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "4-Panel New England")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57163, "Sidelite Panel", "Steel Sidelite Style", "4-Panel New England", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' This is the last height-based group. After it, every sidelite style answer hidden so far
        ' stays hidden for the rest of this method, because no later statement shows an answer
        ' again.
        If winProps.DV16_FrameHeightValue < 75.625 Then
            If (Not winProps.Q165_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "Mundo Slab")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57164, "Sidelite Panel", "Steel Sidelite Style", "Mundo Slab", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q165_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "Oso Slab")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57165, "Sidelite Panel", "Steel Sidelite Style", "Oso Slab", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q165_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "Urbano")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57166, "Sidelite Panel", "Steel Sidelite Style", "Urbano", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q165_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                ' The same answer text is hidden on the door slab question in the first group, so
                ' below 75.625 it disappears from both the door and the sidelite style questions.
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Answers.SetVisible(False, "Victoria Slab")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57167, "Sidelite Panel", "Steel Sidelite Style", "Victoria Slab", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' In VB, AndAlso binds more tightly than OrElse, so this reads (Complete Unit and Special
        ' Order) or (Slab Only and Special Order). In effect, a Special Order commodity answer
        ' combined with either of these two unit types triggers the routine below.
        If winProps.QV5_UnitType_UnitTypeAnswer = "Complete Unit" AndAlso winProps.QV10_UnitType_CommodityDoorAnswer = "Special Order" OrElse winProps.QV5_UnitType_UnitTypeAnswer = "Slab Only" AndAlso winProps.QV10_UnitType_CommodityDoorAnswer = "Special Order" Then
            ' The call receives all four arguments unchanged. Because it runs in the middle of the
            ' sequence, it sees the visibility set by the height rules above, and its own changes
            ' can be overridden by the rules that follow.
            WindowQuestionFiltering_R73195(SourceWindow, wrapProps, winProps, wsProps)
        End If
        ' This runs only for non-Custom products whose commodity answer is anything other than
        ' Commodity Door. An empty or Unanswered value also passes this test, because only that
        ' one exact text is excluded.
        If winProps.iPType <> ProductTypes.Custom AndAlso winProps.QV10_UnitType_CommodityDoorAnswer <> "Commodity Door" Then
            ' The action is looked up by its string name. The parameter wraps SourceWindow, not
            ' winProps, so the action works from the window object itself.
            Me.CustomAction("ExecutivePatternFiltering", New CustomWindowQuestionFilterActionParam(SourceWindow))
        End If
        ' Either Executive Panel or Dynastie Moulding Pattern shows the door Executive Panel
        ' question. Dynastie also shows the installation question in the rule below, so it turns
        ' on two questions.
        If winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "Executive Panel" OrElse winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern" Then
            If (Not winProps.Q173_DoorPanel_ExecutivePanel Is Nothing) Then
                ' This method only ever sets this question to visible. It never hides it, so its
                ' hidden state must have been set before this method runs.
                winProps.Q173_DoorPanel_ExecutivePanel.Visible = True
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' QuestionVisible is logged with an empty answer, because the whole question
                    ' is being shown rather than a single answer.
                    SharedLibrary.AddQAScriptHistory(56894, "Door Panel", "Executive Panel", "", SharedLibrary.QAHistoryActions.QuestionVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' This mirrors the door rule above, but reads the sidelite style answer and shows the
        ' sidelite Executive Panel question.
        If winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "Executive Panel" OrElse winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern" Then
            If (Not winProps.Q174_SidelitePanel_SideliteExecutivePanel Is Nothing) Then
                winProps.Q174_SidelitePanel_SideliteExecutivePanel.Visible = True
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(56895, "Sidelite Panel", "Sidelite Executive Panel", "", SharedLibrary.QAHistoryActions.QuestionVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' This shows the door installation question only for the Dynastie pattern. An Executive
        ' Panel slab shows the Executive Panel question above but not this one.
        If winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern" Then
            If (Not winProps.Q175_DoorPanel_DynastieMouldingInstallation Is Nothing) Then
                winProps.Q175_DoorPanel_DynastieMouldingInstallation.Visible = True
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(56896, "Door Panel", "Dynastie Moulding Installation", "", SharedLibrary.QAHistoryActions.QuestionVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' This is the sidelite counterpart of the Dynastie installation rule, and it is driven
        ' only by the sidelite style answer.
        If winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern" Then
            If (Not winProps.Q176_SidelitePanel_SideliteDynastieMouldingInstallationOption Is Nothing) Then
                winProps.Q176_SidelitePanel_SideliteDynastieMouldingInstallationOption.Visible = True
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(56897, "Sidelite Panel", "Sidelite Dynastie Moulding Installation Option", "", SharedLibrary.QAHistoryActions.QuestionVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' The custom executive panel question appears only once the sidelite executive panel has
        ' been answered as Custom Pattern. It depends on an answer to a question that the earlier
        ' rule made visible.
        If winProps.QV177_SidelitePanel_SideliteExecutivePanelAnswer = "Custom Pattern" Then
            If (Not winProps.Q178_SidelitePanel_SideliteCustomExecutivePanel Is Nothing) Then
                winProps.Q178_SidelitePanel_SideliteCustomExecutivePanel.Visible = True
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(56899, "Sidelite Panel", "Sidelite Custom Executive Panel", "", SharedLibrary.QAHistoryActions.QuestionVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' This is the door counterpart of the sidelite rule above: Custom Pattern on the door
        ' executive panel shows the door custom question.
        If winProps.QV179_DoorPanel_ExecutivePanelAnswer = "Custom Pattern" Then
            If (Not winProps.Q180_DoorPanel_CustomExecutivePanel Is Nothing) Then
                winProps.Q180_DoorPanel_CustomExecutivePanel.Visible = True
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(56900, "Door Panel", "Custom Executive Panel", "", SharedLibrary.QAHistoryActions.QuestionVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' This rule hides the whole sidelite style question, not individual answers, so the
        ' per-answer hiding above has no visible effect for this venting choice.
        If winProps.QV53_UnitType_OperationVentingAnswer = "Direct Set Sidelite" Then
            If (Not winProps.Q165_SidelitePanel_SteelSideliteStyle Is Nothing) Then
                ' It is logged as AnswerNotVisible with an empty answer, which is different from
                ' the QuestionVisible action used when questions are shown.
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(18152, "Sidelite Panel", "Steel Sidelite Style", "", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' The literal True condition means this named action runs on every call. It runs after all
        ' the sidelite style changes above, so it sees their results.
        If True Then
            Me.CustomAction("FilterXeEmbossSidelite", New CustomWindowQuestionFilterActionParam(SourceWindow))
        End If
        ' Because AndAlso binds more tightly than OrElse, the shelf is hidden either when the
        ' steel slab is neither of the two listed styles and the fiberglass slab is neither of the
        ' two listed styles, or whenever the product is Entry. For example, a Victoria Slab on a
        ' non-Entry product keeps the shelf as it was, while the same slab on an Entry product
        ' hides it.
        If winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "Crafstman Slab" AndAlso winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "Victoria Slab" AndAlso winProps.QV36_DoorPanel_FiberglassSlabStyleAnswer <> "Craftsman" AndAlso winProps.QV36_DoorPanel_FiberglassSlabStyleAnswer <> "Craftsman MG" OrElse winProps.iPType = ProductTypes.Entry Then
            If (Not winProps.Q40_DoorPanel_DecorativeShelf Is Nothing) Then
                winProps.Q40_DoorPanel_DecorativeShelf.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(57654, "Door Panel", "Decorative Shelf", "", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' Door glass moulding can be hidden by any of the five rules from here down. Each rule has
        ' its own history identifier, and none of them shows the question again, so a single match
        ' is enough.
        If winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "Unanswered" Then
            If (Not winProps.Q32_DoorPanel_GlassMoulding Is Nothing) Then
                winProps.Q32_DoorPanel_GlassMoulding.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(5662, "Door Panel", "Glass Moulding", "", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' No Glass or Bore No Glass hides the moulding unless the steel slab is Executive Panel.
        ' For example, No Glass with Executive Panel leaves it as it was, while No Glass with any
        ' other slab hides it.
        If winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "No Glass" AndAlso (winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel") OrElse winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" AndAlso (winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel") Then
            If (Not winProps.Q32_DoorPanel_GlassMoulding Is Nothing) Then
                winProps.Q32_DoorPanel_GlassMoulding.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(5660, "Door Panel", "Glass Moulding", "", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' Every Entry product hides door glass moulding, whatever the glass answers are.
        If winProps.iPType = ProductTypes.Entry Then
            If (Not winProps.Q32_DoorPanel_GlassMoulding Is Nothing) Then
                winProps.Q32_DoorPanel_GlassMoulding.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(9202, "Door Panel", "Glass Moulding", "", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' Each StartsWith is guarded by IsNullOrEmpty, because calling it on Nothing would throw.
        ' Prefixes are matched with the invariant culture and case-insensitively, so a name
        ' starting with q470 also matches. The last two alternatives instead need an exact glass
        ' family together with an exact glazing method.
        If Not String.IsNullOrEmpty(winProps.QV124_DoorPanel_NovatechGlassNameAnswer) AndAlso winProps.QV124_DoorPanel_NovatechGlassNameAnswer.StartsWith("Q470", StringComparison.InvariantCultureIgnoreCase) OrElse Not String.IsNullOrEmpty(winProps.QV124_DoorPanel_NovatechGlassNameAnswer) AndAlso winProps.QV124_DoorPanel_NovatechGlassNameAnswer.StartsWith("Q550", StringComparison.InvariantCultureIgnoreCase) OrElse Not String.IsNullOrEmpty(winProps.QV124_DoorPanel_NovatechGlassNameAnswer) AndAlso winProps.QV124_DoorPanel_NovatechGlassNameAnswer.StartsWith("Elevation", StringComparison.InvariantCultureIgnoreCase) OrElse Not String.IsNullOrEmpty(winProps.QV126_DoorPanel_SpecialtyGlassNameAnswer) AndAlso winProps.QV126_DoorPanel_SpecialtyGlassNameAnswer.StartsWith("Venting", StringComparison.InvariantCultureIgnoreCase) OrElse winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso winProps.QV139_DoorPanel_StandardGlazingMethodAnswer = "Mini-Blinds, Raise/Lower and Tilt, Low E" OrElse winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso winProps.QV139_DoorPanel_StandardGlazingMethodAnswer = "Half Moon With Georgian Grills" Then
            If (Not winProps.Q32_DoorPanel_GlassMoulding Is Nothing) Then
                winProps.Q32_DoorPanel_GlassMoulding.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(32932, "Door Panel", "Glass Moulding", "", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' These five vent glazing methods are matched as exact strings, so a similar text that
        ' differs from them does not hide the moulding.
        If winProps.QV139_DoorPanel_StandardGlazingMethodAnswer = "Clear Vent" OrElse winProps.QV139_DoorPanel_StandardGlazingMethodAnswer = "Low E/Argon Vent" OrElse winProps.QV139_DoorPanel_StandardGlazingMethodAnswer = "Elevation Vent" OrElse winProps.QV139_DoorPanel_StandardGlazingMethodAnswer = "Elevation Vent With Georgian Grills" OrElse winProps.QV139_DoorPanel_StandardGlazingMethodAnswer = "Elevation Vent With Rectangular Grills" Then
            If (Not winProps.Q32_DoorPanel_GlassMoulding Is Nothing) Then
                winProps.Q32_DoorPanel_GlassMoulding.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(65035, "Door Panel", "Glass Moulding", "", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' This is the sidelite counterpart of the Unanswered door glass rule, and it is keyed on
        ' the sidelite glass family.
        If winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered" Then
            If (Not winProps.Q33_SidelitePanel_SideliteGlassMoulding Is Nothing) Then
                winProps.Q33_SidelitePanel_SideliteGlassMoulding.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(5760, "Sidelite Panel", "Sidelite Glass Moulding", "", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' These are the same prefix tests as the door rule, applied to the sidelite glass names,
        ' but without the Standard Complete Line combinations.
        If Not String.IsNullOrEmpty(winProps.QV131_SidelitePanel_SideliteNovatechGlassNameAnswer) AndAlso winProps.QV131_SidelitePanel_SideliteNovatechGlassNameAnswer.StartsWith("Q470", StringComparison.InvariantCultureIgnoreCase) OrElse Not String.IsNullOrEmpty(winProps.QV131_SidelitePanel_SideliteNovatechGlassNameAnswer) AndAlso winProps.QV131_SidelitePanel_SideliteNovatechGlassNameAnswer.StartsWith("Q550", StringComparison.InvariantCultureIgnoreCase) OrElse Not String.IsNullOrEmpty(winProps.QV131_SidelitePanel_SideliteNovatechGlassNameAnswer) AndAlso winProps.QV131_SidelitePanel_SideliteNovatechGlassNameAnswer.StartsWith("Elevation", StringComparison.InvariantCultureIgnoreCase) OrElse Not String.IsNullOrEmpty(winProps.QV133_SidelitePanel_SideliteSpecialtyGlassNameAnswer) AndAlso winProps.QV133_SidelitePanel_SideliteSpecialtyGlassNameAnswer.StartsWith("Venting", StringComparison.InvariantCultureIgnoreCase) Then
            If (Not winProps.Q33_SidelitePanel_SideliteGlassMoulding Is Nothing) Then
                winProps.Q33_SidelitePanel_SideliteGlassMoulding.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(32962, "Sidelite Panel", "Sidelite Glass Moulding", "", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' The sidelite glass family and sidelite style are tested here. An Executive Panel
        ' sidelite keeps its moulding even with No Glass or Bore No Glass.
        If winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass" AndAlso (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel") OrElse winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass" AndAlso (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel") Then
            If (Not winProps.Q33_SidelitePanel_SideliteGlassMoulding Is Nothing) Then
                winProps.Q33_SidelitePanel_SideliteGlassMoulding.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(5759, "Sidelite Panel", "Sidelite Glass Moulding", "", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' The sidelite moulding is hidden based on the door glazing method, and only the two vent
        ' values listed here count, not the five used in the door rule.
        If winProps.QV139_DoorPanel_StandardGlazingMethodAnswer = "Clear Vent" OrElse winProps.QV139_DoorPanel_StandardGlazingMethodAnswer = "Low E/Argon Vent" Then
            If (Not winProps.Q33_SidelitePanel_SideliteGlassMoulding Is Nothing) Then
                winProps.Q33_SidelitePanel_SideliteGlassMoulding.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(21710, "Sidelite Panel", "Sidelite Glass Moulding", "", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' The flag pair caches the custom condition on winProps. The condition is evaluated only
        ' while the NotSet flag is True, and then the flag is cleared, so later calls reuse the
        ' stored result until something else sets the flag again.
        If winProps.CFNotSet_IsAnyGlassDecorative Then
            winProps.CF_IsAnyGlassDecorative = CustomCondition("IsAnyGlassDecorative", New CustomWindowQuestionFilterConditionParam(SourceWindow))
            winProps.CFNotSet_IsAnyGlassDecorative = False
        End If
        ' The noble-slab condition is evaluated only when no glass is decorative. When glass is
        ' decorative, CF_IsAnySlabNoble keeps whatever value it held before, but the OrElse below
        ' never reads it in that case.
        If Not winProps.CF_IsAnyGlassDecorative Then
            If winProps.CFNotSet_IsAnySlabNoble Then
                winProps.CF_IsAnySlabNoble = CustomCondition("IsAnySlabNoble", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsAnySlabNoble = False
            End If
        End If
        ' A true result from either cached condition hides only the Flat Resin answer and leaves
        ' the rest of the sidelite moulding answers available.
        If winProps.CF_IsAnyGlassDecorative OrElse winProps.CF_IsAnySlabNoble Then
            If (Not winProps.Q33_SidelitePanel_SideliteGlassMoulding Is Nothing) Then
                winProps.Q33_SidelitePanel_SideliteGlassMoulding.Answers.SetVisible(False, "Flat Resin Glass Moulding")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(50713, "Sidelite Panel", "Sidelite Glass Moulding", "Flat Resin Glass Moulding", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' The Stainable Woodgrain answer stays only when the texture is one of the four woodgrain
        ' values and the material is not Steel. For example, Woodgrain Oak on a non-steel slab
        ' keeps it, while the same texture with Steel hides it, because the OrElse makes Steel
        ' sufficient on its own.
        If winProps.QV30_UnitType_FiberglassDoorTextureAnswer <> "Woodgrain Oak" AndAlso winProps.QV30_UnitType_FiberglassDoorTextureAnswer <> "Woodgrain Mahogany" AndAlso winProps.QV30_UnitType_FiberglassDoorTextureAnswer <> "Woodgrain Fir" AndAlso winProps.QV30_UnitType_FiberglassDoorTextureAnswer <> "Climatec (Woodgrain)" OrElse winProps.QV22_UnitType_SlabMaterialAnswer = "Steel" Then
            If (Not winProps.Q33_SidelitePanel_SideliteGlassMoulding Is Nothing) Then
                winProps.Q33_SidelitePanel_SideliteGlassMoulding.Answers.SetVisible(False, "Stainable Woodgrain Glass Moulding")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(60557, "Sidelite Panel", "Sidelite Glass Moulding", "Stainable Woodgrain Glass Moulding", SharedLibrary.QAHistoryActions.AnswerNotVisible, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub

End Class
