' Applies one ordered batch of filtering rules to the frame and sill questions of a single window.
' Depending on answers already given, it shows or hides whole questions or single answers. Every
' rule reads answer values and question objects from winProps and writes visibility back into
' those same objects. That question set is the state the rules share, so a later rule can undo
' what an earlier one set. Some rules hand work off by name through CustomAction, passing only the
' source window, and two rules call sibling rule methods with all four info objects.
Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

    ''' <summary>
    ''' Runs the rules strictly top to bottom with no early exit, so reordering blocks changes the
    ''' outcome wherever two rules touch the same question or answer. Q111 is one such case: it is
    ''' hidden for any non-Handicapped sill and revealed for Handicapped. wrapProps and wsProps are
    ''' not read here; they are only forwarded to WindowQuestionFiltering_R79922 and
    ''' WindowQuestionFiltering_R62774. The product-type gates count a window as sliding when sPType
    ''' contains "Sliding" in any letter case, so "sliding patio" matches. A null or empty sPType
    ''' counts as not sliding, which lets FilterSillSize and FilterSillWithHorn run when the type is
    ''' not Door.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub WindowQuestionFiltering_S8(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)

        '~~> Process Rules.

        '~~> IF ANSWER(Q76@L3) IS ANY IN ['Handicapped']
        If winProps.QV92_Frame_SillTypeAnswer = "Handicapped" Then
            ' Every question property is checked for Nothing before use because a window need not
            ' carry every question; when one is missing, the rule and its history entry are
            ' skipped without error. This rule touches only the "Mill Finish" answer of Q107 and
            ' leaves the question's own visibility alone.
            If winProps.Q107_Frame_SillFinish IsNot Nothing Then
                winProps.Q107_Frame_SillFinish.Answers.SetVisible(True, "Mill Finish")
                ' History is written only when CanViewQAScriptHistory is true, so turning it off
                ' changes no visibility. Each call in this method passes a different number as its
                ' first argument, and reveals are logged with the Unlocked action.
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(22204, "Frame", "Sill Finish", "Mill Finish", SharedLibrary.QAHistoryActions.Unlocked, "", winProps.oWindow)
            End If
        End If

        '~~> IF ANSWER(Q108@L3) IS ANY IN ['Custom']
        If winProps.QV108_Frame_SillHornLengthAnswer = "Custom" Then
            '~~> THEN REVEAL(Q109@L3)
            If winProps.Q109_Frame_SillwHornLengthtiptotip IsNot Nothing Then
                ' Revealing this question sets both Visible and Locked; the sill extension reveals
                ' further down set only Visible and leave Locked as it was.
                winProps.Q109_Frame_SillwHornLengthtiptotip.Visible = True
                winProps.Q109_Frame_SillwHornLengthtiptotip.Locked = False
                ' The answer-text argument is empty because the whole question changed, not one
                ' answer; answer-level calls pass the answer text instead.
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(21931, "Frame", "Sill w/Horn Length (tip to tip)", "", SharedLibrary.QAHistoryActions.Unlocked, "", winProps.oWindow)
            End If

        End If

        '~~> IF ANSWER(Q76@L3) IS ANY IN ['Handicapped']
        If winProps.QV92_Frame_SillTypeAnswer = "Handicapped" Then
            '~~> THEN HIDE(Q110@L3)
            If winProps.Q110_Frame_SillDepth IsNot Nothing Then
                ' For a Handicapped sill the plain Sill Depth question is hidden here, while
                ' Handicapped Sill Depth is revealed a few rules later, so only the Handicapped
                ' depth question remains.
                winProps.Q110_Frame_SillDepth.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(34325, "Frame", "Sill Depth", "", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
        End If

        '~~> IF ANSWER(Q76@L3) IS NOT IN ['Handicapped']
        If winProps.QV92_Frame_SillTypeAnswer <> "Handicapped" Then
            '~~> THEN HIDE(Q111@L3)
            If winProps.Q111_Frame_HandicappedSillDepth IsNot Nothing Then
                ' VB string inequality treats a Nothing answer like an empty string, so a window
                ' whose sill type has no answer also falls into this branch and gets Q111 hidden.
                winProps.Q111_Frame_HandicappedSillDepth.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(74914, "Frame", "Handicapped Sill Depth", "", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
        End If

        '~~> IF ANSWER(Q47@L3) IS NOT IN ['Outswing'] OR IF ANSWER(Q47@L3) IS ANY IN ['Outswing'] AND ANSWER(Q102@L3) IS NOT ANY IN ['4 5/8" (Standard Jamb Width - No Extension)', '6 5/8" (Standard Jamb Width - No Extension)'] OR IF NOT Q3 IS ANY IN ['Yes']
        If winProps.QV51_UnitType_SwingOrientationAnswer <> "Outswing" OrElse (winProps.QV51_UnitType_SwingOrientationAnswer = "Outswing" AndAlso winProps.QV76_Frame_JambWidthAnswer <> "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso winProps.QV76_Frame_JambWidthAnswer <> "6 5/8"" (Standard Jamb Width - No Extension)") OrElse winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
            '~~> THEN HIDE(Q14@L3, kAnsOutswingButtSill)
            If winProps.Q14_Frame_SillType IsNot Nothing Then
                ' The answer stays visible only when every part of the condition fails: swing is
                ' "Outswing", jamb width is one of the two standard widths, and internal-only
                ' options is "Yes". For example, Outswing with "6 5/8"" (Standard Jamb Width - No
                ' Extension)" and "Yes" keeps "Outswing Butt Sill". Changing the jamb to any other
                ' width, or the options answer to "No", hides it.
                winProps.Q14_Frame_SillType.Answers.SetVisible(False, "Outswing Butt Sill")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(79803, "Frame", "Sill Type", "Outswing Butt Sill", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
        End If

        '~~> IF ANSWER(Q76@L3) IS ANY IN ['Handicapped'] 
        If winProps.QV92_Frame_SillTypeAnswer = "Handicapped" Then
            '~~> THEN REVEAL(Q111@L3)
            If winProps.Q111_Frame_HandicappedSillDepth IsNot Nothing Then
                ' This reveal must stay after the Q111 hide above. The two conditions are exact
                ' opposites, so for any sill type exactly one of them runs, and Q111 ends either
                ' hidden or shown and unlocked.
                winProps.Q111_Frame_HandicappedSillDepth.Visible = True
                ' Clearing Locked along with Visible means a Handicapped window can edit Q111 even
                ' if an earlier step had locked it.
                winProps.Q111_Frame_HandicappedSillDepth.Locked = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(22319, "Frame", "Handicapped Sill Depth", "", SharedLibrary.QAHistoryActions.Unlocked, "", winProps.oWindow)
            End If
        End If

        '~~> IF PRODUCT.owner.type IS NOT [Door] AND PRODUCT.owner.type IS NOT [Sliding]
        If winProps.iPType <> ProductTypes.Door AndAlso Not (Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then

            '~~> THEN CUSTOMACTION(FilterSillSize)
            CustomAction("FilterSillSize", New CustomWindowQuestionFilterActionParam(SourceWindow))

        End If

        '~~> IF ANSWER(Q76@L3) IS ANY IN ['Granite (7 1/4" only)']
        If winProps.QV92_Frame_SillTypeAnswer = "Granite (7 1/4"" only)" Then
            '~~> THEN HIDEALLANSWERS(Q110@L3)
            CustomAction("HideAllAnswersSillDepth", New CustomWindowQuestionFilterActionParam(SourceWindow))
            ' The HideAllAnswersSillDepth custom action runs just before this, so whatever that
            ' action sets on Q110, "7 1/4"" ends visible for a Granite sill. Moving this above the
            ' custom action would let the action's change win. The later Low Profile rule that
            ' hides "7 1/4"" cannot fire for the same window, because the sill type cannot be
            ' both.
            If winProps.Q110_Frame_SillDepth IsNot Nothing Then
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(True, "7 1/4""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(34327, "Frame", "Sill Depth", "7 1/4""", SharedLibrary.QAHistoryActions.Unlocked, "", winProps.oWindow)
            End If
        End If

        '~~> IF ANSWER(Q98@L3) IS ANY IN ['Unanswered', 'None', 'Nail Fin Only']
        If winProps.QV98_Frame_BrickmouldorNailFinAnswer = "Unanswered" OrElse winProps.QV98_Frame_BrickmouldorNailFinAnswer = "None" OrElse winProps.QV98_Frame_BrickmouldorNailFinAnswer = "Nail Fin Only" Then
            '~~> THEN HIDE(Q113@L3)
            If winProps.Q112_Frame_SillExtendedtositbrickmould IsNot Nothing Then
                ' The three listed brickmould/nail fin answers are matched by exact text. A
                ' Nothing answer equals none of them and so leaves Q112 visible.
                winProps.Q112_Frame_SillExtendedtositbrickmould.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(34330, "Frame", "Sill Extended to sit brickmould", "", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
        End If

        '~~> IF ANSWER(Q76@L3) IS ANY IN ['Handicapped']
        If winProps.QV92_Frame_SillTypeAnswer = "Handicapped" Then
            '~~> THEN HIDE(Q113@L3, kAnsBrickmouldflushwithTheGround)
            If winProps.Q112_Frame_SillExtendedtositbrickmould IsNot Nothing Then
                ' A Handicapped sill removes the flush-with-ground choice from Q112, while the
                ' Granite rule below removes the extended-sill choice instead, so each sill type
                ' narrows Q112 differently.
                winProps.Q112_Frame_SillExtendedtositbrickmould.Answers.SetVisible(False, "Brickmould flush with the ground")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(34354, "Frame", "Sill Extended to sit brickmould", "Brickmould flush with the ground", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
        End If

        '~~> IF ANSWER(Q76@L3) IS ANY IN ['Granite (7 1/4" only)']
        If winProps.QV92_Frame_SillTypeAnswer = "Granite (7 1/4"" only)" Then
            '~~> THEN HIDE(Q113@L3, kAnsSillextendedtositbrickmould)
            If winProps.Q112_Frame_SillExtendedtositbrickmould IsNot Nothing Then
                ' Granite and the jamb-size rule below both hide this same answer, each with its
                ' own condition, so either one alone is enough to remove it.
                winProps.Q112_Frame_SillExtendedtositbrickmould.Answers.SetVisible(False, "Sill extended to sit brickmould")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(34356, "Frame", "Sill Extended to sit brickmould", "Sill extended to sit brickmould", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
        End If

        ' AndAlso binds tighter than OrElse, so this reads as two groups joined by OrElse. The
        ' groups differ only in which jamb value is compared: base jamb depth or custom jamb
        ' overall width. Take a Low Profile sill whose brickmould answer is none of the three
        ' listed: a base jamb depth of 6.625 hides the answer, but exactly 6.5625 does not, unless
        ' the custom overall width exceeds it.
        If winProps.QV106_Frame_BaseJambDepthFloatValue > 6.5625 AndAlso winProps.QV92_Frame_SillTypeAnswer = "Low Profile Sill" AndAlso winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only" OrElse (winProps.QV88_Frame_CustomJambOverallWidthFloatValue > 6.5625 AndAlso winProps.QV92_Frame_SillTypeAnswer = "Low Profile Sill" AndAlso winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only") Then
            '~~> THEN HIDE(Q113@L3, kAnsSillextendedtositbrickmould)
            If winProps.Q112_Frame_SillExtendedtositbrickmould IsNot Nothing Then
                ' This entry has its own history number, separate from the Granite rule's, so the
                ' history shows which condition removed the answer.
                winProps.Q112_Frame_SillExtendedtositbrickmould.Answers.SetVisible(False, "Sill extended to sit brickmould")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(34418, "Frame", "Sill Extended to sit brickmould", "Sill extended to sit brickmould", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
        End If

        '~~> IF PRODUCT.owner.series IS NOT [Garage Door] AND IF ANSWER(Q114@L3) IS ANY IN ['Brickmould flush with the ground']
        If winProps.iSeriesID <> 18 AndAlso winProps.iSeriesID <> 19 AndAlso winProps.QV113_Frame_SillExtendedtositbrickmouldAnswer = "Brickmould flush with the ground" Then
            '~~> THEN HIDE(Q115@L3)
            If winProps.Q114_Frame_SillExtension IsNot Nothing Then
                ' Series IDs 18 and 19 are exempt, so those windows keep Q114 visible under this
                ' rule even with the flush-with-ground answer. The Outswing rule two blocks down
                ' can still hide it.
                winProps.Q114_Frame_SillExtension.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(57213, "Frame", "Sill Extension", "", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
        End If

        '~~> IF ANSWER(Q114@L3) IS ANY IN ['Sill extended to sit brickmould']
        If winProps.QV113_Frame_SillExtendedtositbrickmouldAnswer = "Sill extended to sit brickmould" Then
            '~~> THEN HIDE(Q115@L3, kAnsNone)
            If winProps.Q114_Frame_SillExtension IsNot Nothing Then
                ' Only the "None" answer is removed here, so the other extension sizes stay
                ' selectable; the whole question may still be hidden by the next rule.
                winProps.Q114_Frame_SillExtension.Answers.SetVisible(False, "None")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(57214, "Frame", "Sill Extension", "None", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
        End If

        '~~> IF ANSWER(Q47@L3) IS NOT IN ['Outswing'] OR IF NOT ANSWER(Q76@L3) IS ANY IN ['Standard', 'Outswing Butt Sill']
        If winProps.QV51_UnitType_SwingOrientationAnswer <> "Outswing" OrElse winProps.QV92_Frame_SillTypeAnswer <> "Standard" AndAlso winProps.QV92_Frame_SillTypeAnswer <> "Outswing Butt Sill" Then
            '~~> THEN HIDE(Q115@L3)
            If winProps.Q114_Frame_SillExtension IsNot Nothing Then
                ' AndAlso binds tighter than OrElse, so Q114 is hidden for any swing other than
                ' Outswing, or for a sill type other than "Standard" and "Outswing Butt Sill". For
                ' example, Outswing with "Standard" keeps it, while Outswing with "Handicapped"
                ' hides it.
                winProps.Q114_Frame_SillExtension.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(57061, "Frame", "Sill Extension", "", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
        End If

        '~~> IF ANSWER(Q115@L3) IS ANY IN ['1 1/4" ', '2"', '2 1/2"', '4"', '1 5/16" ']
        If winProps.QV115_Frame_SillExtensionAnswer = "1 1/4""" OrElse winProps.QV115_Frame_SillExtensionAnswer = "2""" OrElse winProps.QV115_Frame_SillExtensionAnswer = "2 1/2""" OrElse winProps.QV115_Frame_SillExtensionAnswer = "4""" OrElse winProps.QV115_Frame_SillExtensionAnswer = "1 5/16""" Then
            '~~> THEN REVEAL(Q116@L3)
            If winProps.Q116_Frame_SillExtensionLength IsNot Nothing Then
                ' The listed extension sizes are compared by exact text, including the inch mark,
                ' so an answer spelled any other way reveals nothing. Only Visible is set here, so
                ' Q116 keeps whatever Locked state it already had.
                winProps.Q116_Frame_SillExtensionLength.Visible = True
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(57062, "Frame", "Sill Extension Length", "", SharedLibrary.QAHistoryActions.Unlocked, "", winProps.oWindow)
            End If
        End If

        '~~> IF ANSWER(Q117@L3) IS ANY IN ['Custom']
        If winProps.QV117_Frame_SillExtensionLengthAnswer = "Custom" Then
            '~~> THEN REVEAL(Q118@L3)
            If winProps.Q118_Frame_CustomSillExtensionLength IsNot Nothing Then
                ' Q118 is revealed only for the "Custom" length answer; as above, Locked is not
                ' changed.
                winProps.Q118_Frame_CustomSillExtensionLength.Visible = True
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(57063, "Frame", "Custom Sill Extension Length", "", SharedLibrary.QAHistoryActions.Unlocked, "", winProps.oWindow)
            End If
        End If

        '~~> IF ANSWER(Q98@L3) IS NOT ANY IN ['Unanswered', 'None', 'Nail Fin Only']
        If winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only" Then
            '~~> THEN HIDE(Q116@L3, kAnsFlushwFrametiptotip)
            If winProps.Q116_Frame_SillExtensionLength IsNot Nothing Then
                ' This rule and the next use complementary conditions on the same answer, so on
                ' each pass exactly one of the two Q116 answers is hidden. A Nothing brickmould
                ' answer lands here and hides "Flush w/Frame (tip to tip)".
                winProps.Q116_Frame_SillExtensionLength.Answers.SetVisible(False, "Flush w/Frame (tip to tip)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(57356, "Frame", "Sill Extension Length", "Flush w/Frame (tip to tip)", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
        End If

        '~~> IF ANSWER(Q98@L3) IS ANY IN ['Unanswered', 'None', 'Nail Fin Only']
        If winProps.QV98_Frame_BrickmouldorNailFinAnswer = "Unanswered" OrElse winProps.QV98_Frame_BrickmouldorNailFinAnswer = "None" OrElse winProps.QV98_Frame_BrickmouldorNailFinAnswer = "Nail Fin Only" Then
            '~~> THEN HIDE(Q116@L3, kAnsFlushWithTheBrickmould)
            If winProps.Q116_Frame_SillExtensionLength IsNot Nothing Then
                ' For "Unanswered", "None" or "Nail Fin Only", the flush-with-brickmould length is
                ' removed instead of the tip-to-tip one.
                winProps.Q116_Frame_SillExtensionLength.Answers.SetVisible(False, "Flush With Brickmould")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(57357, "Frame", "Sill Extension Length", "Flush With Brickmould", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
        End If

        '~~> IF ANSWER(Q47@L3) IS ANY IN ['Outswing']
        If winProps.QV51_UnitType_SwingOrientationAnswer = "Outswing" Then
            '~~> THEN CUSTOMSUBMACROACTION(InteriorFilter.vbs::OS@IF_7)
            WindowQuestionFiltering_R79922(SourceWindow, wrapProps, winProps, wsProps)
        End If

        '~~> IF ANSWER(Q76@L3) IS ANY IN ['Granite (7 1/4" only)']
        If winProps.QV92_Frame_SillTypeAnswer = "Granite (7 1/4"" only)" Then
            '~~> THEN HIDE(Q108@L3)
            If winProps.Q108_Frame_SillHornLength IsNot Nothing Then
                ' Runs after the Outswing sub-rule call, so for a Granite sill the whole horn
                ' length question ends hidden here, whatever that sub-rule did to it.
                winProps.Q108_Frame_SillHornLength.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(34364, "Frame", "Sill Horn Length", "", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
        End If

        '~~> IF ANSWER(Q98@L3) IS ANY IN ['Unanswered', 'None', 'Nail Fin Only'] OR IF ANSWER(Q47@L3) IS ANY IN ['Outswing'] 
        If winProps.QV98_Frame_BrickmouldorNailFinAnswer = "Unanswered" OrElse winProps.QV98_Frame_BrickmouldorNailFinAnswer = "None" OrElse winProps.QV98_Frame_BrickmouldorNailFinAnswer = "Nail Fin Only" OrElse winProps.QV51_UnitType_SwingOrientationAnswer = "Outswing" Then
            '~~> THEN HIDE(Q108@L3, kAnsFlushwithbrickmould)
            If winProps.Q108_Frame_SillHornLength IsNot Nothing Then
                ' Outswing alone is enough to remove "Flush with brickmould", whatever the
                ' brickmould answer is.
                winProps.Q108_Frame_SillHornLength.Answers.SetVisible(False, "Flush with brickmould")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(57354, "Frame", "Sill Horn Length", "Flush with brickmould", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
        End If

        '~~> IF ANSWER(Q114@L3) IS ANY IN ['Brickmould flush with the ground']
        If winProps.QV113_Frame_SillExtendedtositbrickmouldAnswer = "Brickmould flush with the ground" Then
            '~~> THEN HIDE(Q108@L3, kAnsFlushwithbrickmould)
            If winProps.Q108_Frame_SillHornLength IsNot Nothing Then
                ' Hides the same answer as the rule above under a separate condition and history
                ' number, so either condition alone removes it.
                winProps.Q108_Frame_SillHornLength.Answers.SetVisible(False, "Flush with brickmould")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(80737, "Frame", "Sill Horn Length", "Flush with brickmould", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
        End If

        '~~> IF ANSWER(Q114@L3) IS ANY IN ['Sill extended to sit brickmould']
        If winProps.QV113_Frame_SillExtendedtositbrickmouldAnswer = "Sill extended to sit brickmould" Then
            '~~> THEN HIDE(Q108@L3, kAnsFlushwithJamb)
            If winProps.Q108_Frame_SillHornLength IsNot Nothing Then
                ' The two Q113-based rules test different exact answers, so at most one of them
                ' runs for a given window.
                winProps.Q108_Frame_SillHornLength.Answers.SetVisible(False, "Flush with Jamb")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(80738, "Frame", "Sill Horn Length", "Flush with Jamb", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
        End If

        '~~> IF PRODUCT.owner.type IS NOT [Door] AND PRODUCT.owner.type IS NOT [Sliding] AND IF ANSWER(Q57@L3) IS ANY IN ['Box to Box - Modular'] 
        If winProps.iPType <> ProductTypes.Door AndAlso Not (Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso winProps.QV47_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular" Then

            '~~> THEN CUSTOMACTION(FilterSillWithHorn)
            CustomAction("FilterSillWithHorn", New CustomWindowQuestionFilterActionParam(SourceWindow))

        End If

        '~~> IF ANSWER(Q76@L3) IS ANY IN ['Plywood Sill']
        If winProps.QV92_Frame_SillTypeAnswer = "Plywood Sill" Then
            '~~> THEN CUSTOMSUBMACROACTION(InteriorFilter.vbs::Plywood_Sill@IF_4)
            WindowQuestionFiltering_R62774(SourceWindow, wrapProps, winProps, wsProps)
        End If

        '~~> IF ANSWER(Q76@L3) IS ANY IN ['Low Profile Sill']
        If winProps.QV92_Frame_SillTypeAnswer = "Low Profile Sill" Then
            '~~> THEN HIDE(Q110@L3, kAns5IN)
            If winProps.Q110_Frame_SillDepth IsNot Nothing Then
                ' Low Profile sill depth filtering starts here, after the FilterSillWithHorn
                ' custom action and the Plywood sub-rule have run. A non-Low-Profile sill skips
                ' these hides but has the LP-only answers hidden by the NOT blocks placed between
                ' them below.
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "5 1/2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(34345, "Frame", "Sill Depth", "5 1/2""", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
        End If

        '~~> IF NOT Q3 IS ANY IN ['Yes'] AND IF ANSWER(Q76@L3) IS ANY IN ['Low Profile Sill']
        If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" AndAlso winProps.QV92_Frame_SillTypeAnswer = "Low Profile Sill" Then
            '~~> THEN HIDE(Q110@L3, kAns4916IN) AND HIDE(Q110@L3, kAns513LP) AND HIDE(Q110@L3, kAns811LP)
            If winProps.Q110_Frame_SillDepth IsNot Nothing Then
                ' These three answers are hidden only when internal-only options is not "Yes".
                ' With "Yes", a Low Profile sill keeps them; the other Low Profile blocks hide
                ' their answers unconditionally.
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "4 9/16""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(89278, "Frame", "Sill Depth", "4 9/16""", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
            If winProps.Q110_Frame_SillDepth IsNot Nothing Then
                ' Combined with the non-Low-Profile rule below, "5 13/16"" (w/ 1 1/4"" Extended
                ' Sill)" is hidden in every case except Low Profile with internal-only "Yes". A
                ' Standard sill hides it below, and Low Profile with "No" hides it here.
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "5 13/16"" (w/ 1 1/4"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(89280, "Frame", "Sill Depth", "5 13/16"" (w/ 1 1/4"" Extended Sill)", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
            If winProps.Q110_Frame_SillDepth IsNot Nothing Then
                ' This answer follows the same pattern and is hidden for other sill types by a
                ' later block, so it too survives only for Low Profile with "Yes".
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "8 1/16"" (w/ 3 1/2"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(89281, "Frame", "Sill Depth", "8 1/16"" (w/ 3 1/2"" Extended Sill)", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
        End If

        '~~> IF NOT ANSWER(Q76@L3) IS ANY IN ['Low Profile Sill']
        If winProps.QV92_Frame_SillTypeAnswer <> "Low Profile Sill" Then
            '~~> THEN HIDE(Q110@L3, kAns513LP)
            If winProps.Q110_Frame_SillDepth IsNot Nothing Then
                ' Hides this answer for every other sill type, including a Nothing sill answer,
                ' which is unequal to "Low Profile Sill".
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "5 13/16"" (w/ 1 1/4"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(79928, "Frame", "Sill Depth", "5 13/16"" (w/ 1 1/4"" Extended Sill)", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
        End If

        '~~> IF ANSWER(Q76@L3) IS ANY IN ['Low Profile Sill']
        If winProps.QV92_Frame_SillTypeAnswer = "Low Profile Sill" Then
            '~~> THEN HIDE(Q110@L3, kAns69216LP) AND HIDE(Q110@L3, kAns7LP) AND HIDE(Q110@L3, kAns7116LP) AND HIDE(Q110@L3, kAns7LP_3)
            If winProps.Q110_Frame_SillDepth IsNot Nothing Then
                ' Each answer gets its own Nothing check and history call, so every hide is logged
                ' as a separate entry.
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "6 9/16"" (w/ 2"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(62447, "Frame", "Sill Depth", "6 9/16"" (w/ 2"" Extended Sill)", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
            If winProps.Q110_Frame_SillDepth IsNot Nothing Then
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "6 3/4"" (w/ 1 1/4"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(34346, "Frame", "Sill Depth", "6 3/4"" (w/ 1 1/4"" Extended Sill)", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
            If winProps.Q110_Frame_SillDepth IsNot Nothing Then
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "7"" (w/ 1 1/2"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(62453, "Frame", "Sill Depth", "7"" (w/ 1 1/2"" Extended Sill)", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
            If winProps.Q110_Frame_SillDepth IsNot Nothing Then
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "7 1/16"" (w/ 2 1/2"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(73175, "Frame", "Sill Depth", "7 1/16"" (w/ 2 1/2"" Extended Sill)", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
            If winProps.Q110_Frame_SillDepth IsNot Nothing Then
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "7 1/2"" (w/ 2"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(34347, "Frame", "Sill Depth", "7 1/2"" (w/ 2"" Extended Sill)", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
            ' "7 1/4"" is hidden for Low Profile here, while a Granite sill re-shows the same
            ' answer earlier; the two sill types exclude each other, so these never clash.
            If winProps.Q110_Frame_SillDepth IsNot Nothing Then
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "7 1/4""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(34348, "Frame", "Sill Depth", "7 1/4""", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
            If winProps.Q110_Frame_SillDepth IsNot Nothing Then
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "7 13/16"" (w/ 1 1/4"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(62458, "Frame", "Sill Depth", "7 13/16"" (w/ 1 1/4"" Extended Sill)", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
        End If

        '~~> IF NOT ANSWER(Q76@L3) IS ANY IN ['Low Profile Sill']
        If winProps.QV92_Frame_SillTypeAnswer <> "Low Profile Sill" Then
            '~~> THEN HIDE(Q110@L3, kAns813LP)
            If winProps.Q110_Frame_SillDepth IsNot Nothing Then
                ' This LP-labelled answer is hidden only for other sill types. No block hides it
                ' for Low Profile, so Low Profile windows keep it.
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "7 13/16"" LP (w/ 3 1/4"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(62460, "Frame", "Sill Depth", "7 13/16"" LP (w/ 3 1/4"" Extended Sill)", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
        End If

        '~~> IF ANSWER(Q76@L3) IS ANY IN ['Low Profile Sill']
        If winProps.QV92_Frame_SillTypeAnswer = "Low Profile Sill" Then
            '~~> THEN HIDE(Q110@L3, kAns8LP) AND HIDE(Q110@L3, kAns8116LP_2)
            If winProps.Q110_Frame_SillDepth IsNot Nothing Then
                ' These hides alternate with the non-LP blocks. Every one of these blocks only
                ' hides answers and tests the same sill answer with = or <>, so their order among
                ' themselves does not change which answers end hidden.
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "8"" (w/ 2 1/2"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(70727, "Frame", "Sill Depth", "8"" (w/ 2 1/2"" Extended Sill)", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
            If winProps.Q110_Frame_SillDepth IsNot Nothing Then
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "8 1/16"" (w/ 1 1/2"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(73178, "Frame", "Sill Depth", "8 1/16"" (w/ 1 1/2"" Extended Sill)", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
        End If

        '~~> IF NOT ANSWER(Q76@L3) IS ANY IN ['Low Profile Sill']
        If winProps.QV92_Frame_SillTypeAnswer <> "Low Profile Sill" Then
            If winProps.Q110_Frame_SillDepth IsNot Nothing Then
                ' Counterpart to the Low Profile hide of the same text: for non-Low-Profile sills,
                ' "8 1/16"" (w/ 3 1/2"" Extended Sill)" is hidden regardless of internal-only
                ' options.
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "8 1/16"" (w/ 3 1/2"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(73177, "Frame", "Sill Depth", "8 1/16"" (w/ 3 1/2"" Extended Sill)", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
        End If

        '~~> IF ANSWER(Q76@L3) IS ANY IN ['Low Profile Sill']
        If winProps.QV92_Frame_SillTypeAnswer = "Low Profile Sill" Then
            '~~> THEN HIDE(Q110@L3, kAns8LP_2) AND HIDE(Q110@L3, kAns8916LP) AND HIDE(Q110@L3, kAns912LP) AND HIDE(Q110@L3, kAns934LP)
            If winProps.Q110_Frame_SillDepth IsNot Nothing Then
                ' Last Low Profile block. Every answer it names is hidden with no further
                ' condition, and nothing later in the method shows any Q110 answer again.
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "8 1/2"" (w/ 1 1/4"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(34349, "Frame", "Sill Depth", "8 1/2"" (w/ 1 1/4"" Extended Sill)", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
            If winProps.Q110_Frame_SillDepth IsNot Nothing Then
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "8 3/4"" (w/ 1 1/2"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(62455, "Frame", "Sill Depth", "8 3/4"" (w/ 1 1/2"" Extended Sill)", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
            If winProps.Q110_Frame_SillDepth IsNot Nothing Then
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "8 9/16"" (w/ 2"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(34350, "Frame", "Sill Depth", "8 9/16"" (w/ 2"" Extended Sill)", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
            If winProps.Q110_Frame_SillDepth IsNot Nothing Then
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "8 9/16"" (w/ 4"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(73176, "Frame", "Sill Depth", "8 9/16"" (w/ 4"" Extended Sill)", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
            If winProps.Q110_Frame_SillDepth IsNot Nothing Then
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "9 1/16"" (w/ 2 1/2"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(70744, "Frame", "Sill Depth", "9 1/16"" (w/ 2 1/2"" Extended Sill)", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
            If winProps.Q110_Frame_SillDepth IsNot Nothing Then
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "9 1/4"" (w/ 2"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(34351, "Frame", "Sill Depth", "9 1/4"" (w/ 2"" Extended Sill)", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
            If winProps.Q110_Frame_SillDepth IsNot Nothing Then
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "9 1/2"" (w/ 4"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(70728, "Frame", "Sill Depth", "9 1/2"" (w/ 4"" Extended Sill)", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
            If winProps.Q110_Frame_SillDepth IsNot Nothing Then
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "9 3/4"" (w/ 2 1/2"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(66146, "Frame", "Sill Depth", "9 3/4"" (w/ 2 1/2"" Extended Sill)", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
            If winProps.Q110_Frame_SillDepth IsNot Nothing Then
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "6 1/16"" (w/ 1 1/2 Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(62452, "Frame", "Sill Depth", "6 1/16"" (w/ 1 1/2 Extended Sill)", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
            If winProps.Q110_Frame_SillDepth IsNot Nothing Then
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "8 3/4"" (w/ 1 1/2"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(62454, "Frame", "Sill Depth", "8 3/4"" (w/ 1 1/2"" Extended Sill)", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
            If winProps.Q110_Frame_SillDepth IsNot Nothing Then
                ' This hide is the method's final step. No value is returned, so callers see the
                ' result only through the changed question and answer visibility on winProps.
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "10 9/16"" (w/ 4"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(70745, "Frame", "Sill Depth", "10 9/16"" (w/ 4"" Extended Sill)", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
        End If

    End Sub

End Class
