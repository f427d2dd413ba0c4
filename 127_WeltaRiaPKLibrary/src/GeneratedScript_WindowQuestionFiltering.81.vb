' Hides, shows or unlocks window-configuration questions, whole question groups and single answer
' choices, through two rule methods that each take the source window and the wrap, window and
' window-set property bags. Each step touches its target only if that object is non-null on
' winProps. When ParadigmPlusAppConfig.CanViewQAScriptHistory is set, each step also logs a
' numbered history entry with group, question, answer and action. R74281 runs its blanket hides
' first and then three conditional rules keyed on iPType 83 and the paint and parts answers. One
' of those rules stores a custom-condition result on winProps for reuse, and R85655 hides three
' glass-type answers.
Imports ZALDETIA.Basic
Imports ZALDETIA.BasicInterfaces
Imports ZALDETIA.Data
Imports ZALDETIA.Language
Imports WeltaRia
Imports WeltaRia.User

Partial Public Class GeneratedScript_WindowQuestionFiltering
	Inherits NonCS_WindowQuestionFiltering

    '''Base Color, Color / Finish, Frame Options Color, Color / Finish, Slab Casing Color, Color / Finish, Casing Color, Color / Finish, Sill Pan Color, Color / Finish, Jamb Extender Trim Color, Color / Finish, Pocket Frame Color, Color / Finish, Brickmold Color, Color / Finish, Frame Color, Frame, Panel Frame Color, Frame, Hardware Color, Hardware, Screen Frame Material, Screen, Glazing Vinyl Color, Color / Finish, Divided Lite Profile, Aluminum Color, Color / Finish, Simulated Wood Color, Color / Finish, Shutter Color, Color / Finish, Paint Bellevue Mobile Sash Exterior, Color / Finish, Paint Mortise Handle, Color / Finish
    <JitInPKCachingAttribute()> _
    Private Sub WindowQuestionFiltering_R74281(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' The If (True) wrapper makes every hide in this block unconditional. The only thing that
        ' can skip a step is its own null check on the group or question, and a skipped step
        ' writes no history entry.
        If (True) Then ' Override CompileOutIf for R74281
            ' HideAllQuestions acts on the group's Questions collection, whereas the
            ' single-question steps below set Visible on one question only.
            If (winProps.Group318_BaseColor IsNot Nothing) Then
                winProps.Group318_BaseColor.Questions.HideAllQuestions()
                ' The history id logged here (74280) differs from the rule number in the method
                ' name, so history entries cannot be matched to methods by that number.
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(74280, "Base Color", "", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            If (winProps.Q256_ColorFinish_FrameOptionsColor IsNot Nothing) Then
                winProps.Q256_ColorFinish_FrameOptionsColor.Visible = False
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(75439, "Color / Finish", "Frame Options Color", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            If (winProps.Q162_ColorFinish_Color IsNot Nothing) Then
                winProps.Q162_ColorFinish_Color.Visible = False
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(75440, "Color / Finish", "Color", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            If (winProps.Group13_Frame IsNot Nothing) Then
                winProps.Group13_Frame.Questions.HideAllQuestions()
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(74282, "Frame", "", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            If (winProps.Group19_Hardware IsNot Nothing) Then
                winProps.Group19_Hardware.Questions.HideAllQuestions()
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(74286, "Hardware", "", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            If (winProps.Group17_Glass IsNot Nothing) Then
                winProps.Group17_Glass.Questions.HideAllQuestions()
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(74287, "Glass", "", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            If (winProps.Group257_Garden IsNot Nothing) Then
                winProps.Group257_Garden.Questions.HideAllQuestions()
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(74290, "Garden", "", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            If (winProps.Group244_Screen IsNot Nothing) Then
                winProps.Group244_Screen.Questions.HideAllQuestions()
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(75453, "Screen", "", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            ' Q254 is tested twice because each answer is hidden and logged as its own step.
            ' SetVisible(False, text) hides only the named answer, and the question's other
            ' answers keep their current visibility.
            If (winProps.Q254_UnitType_ShippingMethod IsNot Nothing) Then
                winProps.Q254_UnitType_ShippingMethod.Answers.SetVisible(False, "Chep Pallet")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(75293, "Unit Type", "Shipping Method", "Chep Pallet", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            ' The second Q254 step hides "Palletized" under a separate history id from the "Chep
            ' Pallet" step above.
            If (winProps.Q254_UnitType_ShippingMethod IsNot Nothing) Then
                winProps.Q254_UnitType_ShippingMethod.Answers.SetVisible(False, "Palletized")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(75294, "Unit Type", "Shipping Method", "Palletized", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            ' Only this question is hidden here, not the Unit Type group that holds it.
            If (winProps.Q264_UnitType_SliderPanelSets IsNot Nothing) Then
                winProps.Q264_UnitType_SliderPanelSets.Visible = False
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(75456, "Unit Type", "Slider Panel Sets", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            If (winProps.Q336_ColorFinish_GlazingVinylColor IsNot Nothing) Then
                winProps.Q336_ColorFinish_GlazingVinylColor.Visible = False
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(75969, "Color / Finish", "Glazing Vinyl Color", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            If (winProps.Q332_ColorFinish_PaintBellevueMobileSashExterior IsNot Nothing) Then
                winProps.Q332_ColorFinish_PaintBellevueMobileSashExterior.Visible = False
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(76116, "Color / Finish", "Paint Bellevue Mobile Sash Exterior", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            If (winProps.Q326_ColorFinish_PaintMortiseHandle IsNot Nothing) Then
                winProps.Q326_ColorFinish_PaintMortiseHandle.Visible = False
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(81380, "Color / Finish", "Paint Mortise Handle", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If ' Override CompileOutIf for R74281

        'FRAMING & SUPPORTING MEMBER O
        'Group318_BaseColor
        'Q256_ColorFinish_FrameOptionsColor
        'Q162_ColorFinish_Color
        'Group13_Frame
        'Group19_Hardware
        'Group17_Glass
        'Group257_Garden
        'Group244_Screen
        'Q254_UnitType_ShippingMethod = Chep Pallet
        'Q254_UnitType_ShippingMethod = Palletized
        'Q264_UnitType_SliderPanelSets
        'Q336_ColorFinish_GlazingVinylColor
        'Q332_ColorFinish_PaintBellevueMobileSashExterior
        'Q326_ColorFinish_PaintMortiseHandle

        Dim bCondition As Boolean

        'Q331_ColorFinish_PaintColor
        'QV325_ColorFinish_PaintAnswer = Yes (Exterior and Interior Same)
        'PType = 83
        bCondition = (winProps.iPType = 83 AndAlso winProps.QV325_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)")
        ' Both terms must hold, and the answer must equal the whole string exactly. For example,
        ' iPType 83 with "Yes (Exterior and Interior Same)" shows and unlocks Paint Color. With
        ' "Yes (Exterior and Interior Different)", nothing is changed, because the question is
        ' neither hidden nor re-locked here.
        If (bCondition AndAlso winProps.Q331_ColorFinish_PaintColor IsNot Nothing) Then
            winProps.Q331_ColorFinish_PaintColor.Visible = True
            ' Locked is cleared along with Visible, so the question is editable as well as shown.
            winProps.Q331_ColorFinish_PaintColor.Locked = False
            If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(74630, "Color / Finish", "Paint Color", "", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
        End If

        'Q428_Parts_Part_PTODesc
        'QV427_Parts_SearchResultsAnswer contains "PTO"
        'PTYPE = 83
        'or PTYPE = 83 and ISSELECTEDPARTSERVICE
        bCondition = (winProps.iPType = 83 AndAlso Not String.IsNullOrEmpty(winProps.QV427_Parts_SearchResultsAnswer) AndAlso winProps.QV427_Parts_SearchResultsAnswer.IndexOf("PTO", StringComparison.InvariantCultureIgnoreCase) >= 0)
        ' The combined rule is iPType 83 AND (answer contains "PTO" OR ISSELECTEDPARTSERVICE). The
        ' text test is tried first, so "xpto-12" matches case-insensitively and the custom
        ' condition is never evaluated. For iPType 83 with "Sash Kit", control falls through to
        ' the custom condition. For iPType 80, both branches are false.
        If (Not bCondition) Then
            bCondition = (winProps.iPType = 83)
            If (bCondition) Then
                ' The custom condition is evaluated at most once per winProps, because the result
                ' is cached in CF_ISSELECTEDPARTSERVICE and CFNotSet is then cleared. Any other
                ' rule given the same winProps reads the cached value. Clearing the flag without
                ' storing the value would leave the default in place.
                If (winProps.CFNotSet_ISSELECTEDPARTSERVICE) Then
                    ' The wrapper passes SourceWindow as the parameter of the named custom
                    ' condition. Nothing is computed locally.
                    winProps.CF_ISSELECTEDPARTSERVICE = CustomCondition("ISSELECTEDPARTSERVICE", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_ISSELECTEDPARTSERVICE = False
                End If
                ' On this path the outcome depends entirely on the custom condition, because
                ' iPType 83 has already been confirmed.
                bCondition = winProps.CF_ISSELECTEDPARTSERVICE
            End If
        End If
        ' Only showing is done here, so when the condition is false the question keeps whatever
        ' visibility it already had.
        If (bCondition AndAlso winProps.Q428_Parts_Part_PTODesc IsNot Nothing) Then
            winProps.Q428_Parts_Part_PTODesc.Visible = True
            If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(87071, "Parts", "Part_PTODesc", "", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
        End If

        'Q330_ColorFinish_InteriorColor
        'QV325_ColorFinish_PaintAnswer <> Interior
        'QV325_ColorFinish_PaintAnswer <> Yes (Exterior and Interior Different)
        'PType = 83
        bCondition = (winProps.iPType = 83 AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "Interior")
        ' Interior Color is hidden for iPType 83 unless the paint answer is exactly "Interior" or
        ' "Yes (Exterior and Interior Different)". For example, "Exterior" hides it, and
        ' "Interior" leaves it unchanged. VB string <> treats Nothing as an empty string, so an
        ' unanswered value also hides it.
        bCondition = (bCondition AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "Yes (Exterior and Interior Different)")
        If (bCondition AndAlso winProps.Q330_ColorFinish_InteriorColor IsNot Nothing) Then
            ' A false condition does not re-show the question, so an earlier hide from another
            ' rule stays in effect.
            winProps.Q330_ColorFinish_InteriorColor.Visible = False
            If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(74631, "Color / Finish", "Interior Color", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
    End Sub


    '''Glass Type  - Visible = False @WF: Question MultiAnswer Question .AnswerKey Clear
    <JitInPKCachingAttribute()> _
    Private Sub WindowQuestionFiltering_R85655(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' Every step in R85655 is unconditional, with no iPType or answer test. The only condition
        ' is whether Q18 exists.
        If (True) Then ' Override CompileOutIf for R85655
            If (winProps.Q18_Glass_GlassType IsNot Nothing) Then
                ' Answers are matched by their display text, so "Clear" must match the answer text
                ' exactly for it to be hidden.
                winProps.Q18_Glass_GlassType.Answers.SetVisible(False, "Clear")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(85654, "Glass", "Glass Type", "Clear", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            ' Each colour is handled as a separate guarded step with its own history id, 85654,
            ' 85656 and 85657.
            If (winProps.Q18_Glass_GlassType IsNot Nothing) Then
                winProps.Q18_Glass_GlassType.Answers.SetVisible(False, "Grey")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(85656, "Glass", "Glass Type", "Grey", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
            ' After this step, the three listed colours are hidden, and any other Glass Type
            ' answers keep their visibility.
            If (winProps.Q18_Glass_GlassType IsNot Nothing) Then
                winProps.Q18_Glass_GlassType.Answers.SetVisible(False, "Bronze")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then SharedLibrary.AddQAScriptHistory(85657, "Glass", "Glass Type", "Bronze", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If ' Override CompileOutIf for R85655


    End Sub
End Class
