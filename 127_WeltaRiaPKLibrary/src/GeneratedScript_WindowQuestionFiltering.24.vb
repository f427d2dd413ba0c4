Imports WeltaRia.AppConstants
Imports WeltaRia.SharedLibrary
Imports WeltaRia.ZALDETIALogging.ExceptionHandling

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits WeltaRia.PKLibrary.NonCS_WindowQuestionFiltering

#Region " Generated Code - e(QuestionFiltering) - S13 "

    ''' <summary>
    ''' Runs the rules of this segment from top to bottom on one window. Each rule only hides or
    ''' shows, so when two rules touch the same question or answer, the later one decides. Moving a
    ''' block can change what the user sees. The local a is reused: every rule assigns it before its
    ''' first test.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_S13(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)

        'BEGIN RULE:         Frame_75
        'Version:            1
        'EncapsulatedScript: CommercialDoor, KENT
        'Action: Hide Answer 'Woodgrain Finish Resin Glass Moulding' in question 'Door Panel - Glass Moulding' -- ShapeID: 73768
        'In this action a question and answer que entry implemented
        Dim a As Boolean = True
        ' If the question object is Nothing for this window, the rule does nothing at all and no
        ' history entry is written. Every action below follows this pattern.
        If a AndAlso winProps.Q32_DoorPanel_GlassMoulding IsNot Nothing Then
            ' Answers.SetVisible hides one named choice and leaves the question shown. The text
            ' must match the answer exactly as stored.
            winProps.Q32_DoorPanel_GlassMoulding.Answers.SetVisible(False, "Woodgrain Finish Resin Glass Moulding")
            ' History is written only after the action has run, and only when the config flag
            ' converts to True. DirectCast throws InvalidCastException if this object is not a
            ' VSAPKLibrary.
            If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                ' The first argument is the ShapeID of the action, and each action passes its own.
                ' The answer argument is the hidden answer text here, and "" for whole-question
                ' actions.
                SharedLibrary.AddQAScriptHistory(73768, "Door Panel", "Glass Moulding", "Woodgrain Finish Resin Glass Moulding", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If

        'END RULE:          Frame_75

        'BEGIN RULE:         Frame_77
        'Version:            1
        'EncapsulatedScript: IsClientGroupKENT, CommercialDoor
        'IF EncapsulatedScript 'IsClientGroupKENT' returns FALSE OR Glass Size selection in question Door Panel - Glass Size is not 22 x 36
        'Action: Hide Answer 'Woodgrain Finish Resin Glass Moulding' in question 'Door Panel - Glass Moulding' -- ShapeID: 34160
        'In this action a question and answer que entry implemented
        If winProps.CFNotSet_IsClientGroupKENT Then
            ' The condition is computed at most once per winProps. The result is stored in
            ' CF_IsClientGroupKENT and the CFNotSet flag is cleared, so later rules and R56252
            ' reuse the stored value. Nothing in this method sets the flag back to True.
            winProps.CF_IsClientGroupKENT = CustomCondition("IsClientGroupKENT", New CustomWindowQuestionFilterConditionParam(SourceWindow))
            winProps.CFNotSet_IsClientGroupKENT = False
        End If
        ' The OR is built by short-circuit. The glass size is only read when the client group test
        ' is True, and with one true term the answer is hidden either way.
        a = Not winProps.CF_IsClientGroupKENT
        If Not a Then
            ' VB string = treats Nothing like "". An unanswered glass size is therefore simply not
            ' "22 x 36", and the answer is hidden. The comparison is case-sensitive under the
            ' default Option Compare Binary.
            a = Not (winProps.QV149_DoorPanel_GlassSizeAnswer = "22 x 36")
        End If
        If a AndAlso winProps.Q32_DoorPanel_GlassMoulding IsNot Nothing Then
            winProps.Q32_DoorPanel_GlassMoulding.Answers.SetVisible(False, "Woodgrain Finish Resin Glass Moulding")
            If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                SharedLibrary.AddQAScriptHistory(34160, "Door Panel", "Glass Moulding", "Woodgrain Finish Resin Glass Moulding", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If

        'END RULE:          Frame_77

        'BEGIN RULE:         Frame_78
        'Version:            1
        'EncapsulatedScript: CommercialDoor
        'IF Glass Size selection in question Door Panel - Glass Size is 21 5/16 x 15 15/16
        'AND Door Panel Steel Slab Style selection in question Door Panel - Slab Style is Crafstman Slab
        'Or Glass Size selection in question Door Panel - Glass Size is 21 5/16 x 15 15/16
        'AND Door Panel Fiberglass Slab Style selection in question Door Panel - Fiberglass Slab Style is Craftsman
        'Action: Hide Answer 'Woodgrain Finish Resin Glass Moulding' in question 'Door Panel - Glass Moulding' -- ShapeID: 65049
        'In this action a question and answer que entry implemented
        a = winProps.QV149_DoorPanel_GlassSizeAnswer = "21 5/16 x 15 15/16"
        ' AndAlso skips the slab style check when the glass size differs. A style that only
        ' differs in spelling or case does not match.
        a = a AndAlso winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "Crafstman Slab"
        ' The fiberglass alternative is tried only when the steel pair failed. Both pairs require
        ' the same glass size.
        If Not a Then
            a = winProps.QV149_DoorPanel_GlassSizeAnswer = "21 5/16 x 15 15/16"
            a = a AndAlso winProps.QV36_DoorPanel_FiberglassSlabStyleAnswer = "Craftsman"
        End If
        If a AndAlso winProps.Q32_DoorPanel_GlassMoulding IsNot Nothing Then
            winProps.Q32_DoorPanel_GlassMoulding.Answers.SetVisible(False, "Woodgrain Finish Resin Glass Moulding")
            If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                SharedLibrary.AddQAScriptHistory(65049, "Door Panel", "Glass Moulding", "Woodgrain Finish Resin Glass Moulding", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If

        'END RULE:          Frame_78

        'BEGIN RULE:         Frame_88
        'Version:            2
        'EncapsulatedScript: CommercialDoor
        '1) If Glass Size selection in question Door Panel - Glass Size is 21 5/16 x 15 15/16
        'AND Door Panel Steel Slab Style selection in question Door Panel - Slab Style is Crafstman Slab
        'Or Glass Size selection in question Door Panel - Glass Size contains word oval at the begining of the text OR anywhere in the text OR at the end of the text
        'Or Glass Size selection in question Door Panel - Glass Size contains word half moon at the begining of the text OR anywhere in the text OR at the end of the text
        'Or Glass Size selection in question Door Panel - Glass Size contains word top at the begining of the text OR anywhere in the text OR at the end of the text
        'Or Glass Size selection in question Door Panel - Glass Size contains word arch at the begining of the text OR anywhere in the text OR at the end of the text
        'Or Slab Material selection in question Unit Type - Slab Material is not Fiberglass Then
        'Action: Hide Answer 'Woodgrain PVC' in question 'Door Panel - Glass Moulding' -- ShapeID: 66140
        'In this action a question and answer que entry implemented
        a = winProps.QV149_DoorPanel_GlassSizeAnswer = "21 5/16 x 15 15/16"
        a = a AndAlso winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "Crafstman Slab"
        If Not a Then
            ' The IsNullOrEmpty guard must stay ahead of IndexOf, because IndexOf on Nothing
            ' throws NullReferenceException. The match is a case-insensitive substring, not a
            ' whole word: "Oval 22 x 36", "OVAL" and "Tabletop" all hit this chain ("Tabletop"
            ' through "top").
            a = Not String.IsNullOrEmpty(winProps.QV149_DoorPanel_GlassSizeAnswer) AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer.IndexOf("oval", StringComparison.InvariantCultureIgnoreCase) >= 0
        End If
        If Not a Then
            a = Not String.IsNullOrEmpty(winProps.QV149_DoorPanel_GlassSizeAnswer) AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer.IndexOf("half moon", StringComparison.InvariantCultureIgnoreCase) >= 0
        End If
        If Not a Then
            a = Not String.IsNullOrEmpty(winProps.QV149_DoorPanel_GlassSizeAnswer) AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer.IndexOf("top", StringComparison.InvariantCultureIgnoreCase) >= 0
        End If
        If Not a Then
            a = Not String.IsNullOrEmpty(winProps.QV149_DoorPanel_GlassSizeAnswer) AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer.IndexOf("arch", StringComparison.InvariantCultureIgnoreCase) >= 0
        End If
        If Not a Then
            ' An unanswered slab material (Nothing) also counts as "not Fiberglass". So Woodgrain
            ' PVC is hidden until Fiberglass is chosen.
            a = Not (winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass")
        End If
        If a AndAlso winProps.Q32_DoorPanel_GlassMoulding IsNot Nothing Then
            winProps.Q32_DoorPanel_GlassMoulding.Answers.SetVisible(False, "Woodgrain PVC")
            If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                SharedLibrary.AddQAScriptHistory(66140, "Door Panel", "Glass Moulding", "Woodgrain PVC", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If

        '2) End If

        'END RULE:          Frame_88

        'BEGIN RULE:         Frame_315
        'Version:            2
        'EncapsulatedScript: CommercialDoor
        '1) If Sidelite Panel Sidelite Glass Size selection in question Sidelite Panel - Sidelite Glass Size is 8 x 16
        'And Sidelite Panel Fiberglass Sidelite Style selection in question Sidelite Panel - Fiberglass Sidelite Style is Craftsman Sidelite
        'Or Sidelite Panel Sidelite Glass Size selection in question Sidelite Panel - Sidelite Glass Size contains word oval at the begining of the text OR anywhere in the text OR at the end of the text
        'Or Sidelite Panel Sidelite Glass Size selection in question Sidelite Panel - Sidelite Glass Size contains word half moon at the begining of the text OR anywhere in the text OR at the end of the text
        'Or Sidelite Panel Sidelite Glass Size selection in question Sidelite Panel - Sidelite Glass Size contains word top at the begining of the text OR anywhere in the text OR at the end of the text
        'Or Sidelite Panel Sidelite Glass Size selection in question Sidelite Panel - Sidelite Glass Size contains word arch at the begining of the text OR anywhere in the text OR at the end of the text
        'Or Slab Material selection in question Unit Type - Slab Material is not Fiberglass Then
        'Action: Hide Answer 'Woodgrain PVC' in question 'Sidelite Panel - Sidelite Glass Moulding' -- ShapeID: 66141
        'In this action a question and answer que entry implemented
        a = winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer = "8 x 16"
        a = a AndAlso winProps.QV38_SidelitePanel_FiberglassSideliteStyleAnswer = "Craftsman Sidelite"
        If Not a Then
            ' Same substring chain as Frame_88, but read from the sidelite glass size. The null
            ' guard is needed for the same reason.
            a = Not String.IsNullOrEmpty(winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer) AndAlso winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("oval", StringComparison.InvariantCultureIgnoreCase) >= 0
        End If
        If Not a Then
            a = Not String.IsNullOrEmpty(winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer) AndAlso winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("half moon", StringComparison.InvariantCultureIgnoreCase) >= 0
        End If
        If Not a Then
            a = Not String.IsNullOrEmpty(winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer) AndAlso winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("top", StringComparison.InvariantCultureIgnoreCase) >= 0
        End If
        If Not a Then
            a = Not String.IsNullOrEmpty(winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer) AndAlso winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("arch", StringComparison.InvariantCultureIgnoreCase) >= 0
        End If
        If Not a Then
            ' As in Frame_88, any slab material other than Fiberglass, including none, hides the
            ' sidelite choice.
            a = Not (winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass")
        End If
        If a AndAlso winProps.Q33_SidelitePanel_SideliteGlassMoulding IsNot Nothing Then
            winProps.Q33_SidelitePanel_SideliteGlassMoulding.Answers.SetVisible(False, "Woodgrain PVC")
            If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                SharedLibrary.AddQAScriptHistory(66141, "Sidelite Panel", "Sidelite Glass Moulding", "Woodgrain PVC", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If

        '2) End If

        'END RULE:          Frame_315

        'BEGIN RULE:         Frame_316
        'Version:            1
        'EncapsulatedScript: CommercialDoor, KENT
        '1) If Door Glass Family selection in question Door Panel - Door Glass Family is No Glass OR Door Glass Family selection in question Door Panel - Door Glass Family is Unanswered Then
        'Action: Hide the question 'Door Panel - Custom Glass Cut-Out Location' -- ShapeID: 20750
        'In this action a question and answer que entry implemented
        a = winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "No Glass"
        If Not a Then
            ' Only the literal text "Unanswered" matches here. A Nothing or "" answer matches
            ' neither value, so the question stays as it was.
            a = winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "Unanswered"
        End If
        If a AndAlso winProps.Q181_DoorPanel_CustomGlassCutOutLocation IsNot Nothing Then
            ' Setting Visible = False hides the whole question, unlike Answers.SetVisible, which
            ' hides a single choice.
            winProps.Q181_DoorPanel_CustomGlassCutOutLocation.Visible = False
            If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                SharedLibrary.AddQAScriptHistory(20750, "Door Panel", "Custom Glass Cut-Out Location", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If

        '2) End If

        'END RULE:          Frame_316

        'BEGIN RULE:         Frame_317
        'Version:            1
        'EncapsulatedScript: CommercialDoor, KENT
        '1) If Sidelite Glass Family selection in question Sidelite Panel - Sidelite Glass Family is No Glass OR Sidelite Glass Family selection in question Sidelite Panel - Sidelite Glass Family is Unanswered Then
        'Action: Hide the question 'Sidelite Panel - Sidelite Custom Glass Cut-Out Location' -- ShapeID: 54271
        'In this action a question and answer que entry implemented
        a = winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass"
        If Not a Then
            ' Mirrors Frame_316 for the sidelite. The same literal "Unanswered" rule applies.
            a = winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered"
        End If
        If a AndAlso winProps.Q67_SidelitePanel_SideliteCustomGlassCutOutLocation IsNot Nothing Then
            winProps.Q67_SidelitePanel_SideliteCustomGlassCutOutLocation.Visible = False
            If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                SharedLibrary.AddQAScriptHistory(54271, "Sidelite Panel", "Sidelite Custom Glass Cut-Out Location", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If

        '2) End If

        'END RULE:          Frame_317

        'BEGIN RULE:         Frame_319
        'Version:            1
        'EncapsulatedScript: KENT
        '1) If Door Glass Family Custom Glass Cut-Out Location selection in question Door Panel - Custom Glass Cut-Out Location is Custom Glass Cut-Out Location Then
        'Action: Show the question 'Door Panel - Cut-Out Location from left edge of slab' -- ShapeID: 17625
        a = winProps.QV182_DoorPanel_CustomGlassCutOutLocationAnswer = "Custom Glass Cut-Out Location"
        If a AndAlso winProps.Q183_DoorPanel_CutOutLocationfromleftedgeofslab IsNot Nothing Then
            ' Showing the question also unlocks it. Visible alone would leave the Locked state
            ' unchanged.
            winProps.Q183_DoorPanel_CutOutLocationfromleftedgeofslab.Visible = True
            winProps.Q183_DoorPanel_CutOutLocationfromleftedgeofslab.Locked = False
            If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                SharedLibrary.AddQAScriptHistory(17625, "Door Panel", "Cut-Out Location from left edge of slab", "", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
            End If
        End If
        '2) End If

        'END RULE:          Frame_319

        'BEGIN RULE:         Frame_320
        'Version:            1
        'EncapsulatedScript: KENT
        '1) If Sidelite Glass Family Custom Glass Cut-Out Location selection in question Sidelite Panel - Sidelite Custom Glass Cut-Out Location is Custom Glass Cut-Out Location Then
        'Action: Show the question 'Sidelite Panel - Sidelite Cut-Out Location from Top edge of slab' -- ShapeID: 17627
        a = winProps.QV184_SidelitePanel_SideliteCustomGlassCutOutLocationAnswer = "Custom Glass Cut-Out Location"
        If a AndAlso winProps.Q185_SidelitePanel_SideliteCutOutLocationfromTopedgeofslab IsNot Nothing Then
            ' Only Visible is set here. Locked keeps whatever value it had before this rule.
            winProps.Q185_SidelitePanel_SideliteCutOutLocationfromTopedgeofslab.Visible = True
            If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                SharedLibrary.AddQAScriptHistory(17627, "Sidelite Panel", "Sidelite Cut-Out Location from Top edge of slab", "", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
            End If
        End If
        '2) End If

        'END RULE:          Frame_320

        'BEGIN RULE:         Frame_321
        'Version:            1
        'EncapsulatedScript: KENT
        '1) If Door Glass Family Custom Glass Cut-Out Location selection in question Door Panel - Custom Glass Cut-Out Location is Custom Glass Cut-Out Location Then
        'Action: Show the question 'Door Panel - Cut-Out Location from Top edge of slab' -- ShapeID: 17626
        a = winProps.QV182_DoorPanel_CustomGlassCutOutLocationAnswer = "Custom Glass Cut-Out Location"
        If a AndAlso winProps.Q186_DoorPanel_CutOutLocationfromTopedgeofslab IsNot Nothing Then
            ' Pairs with Frame_319. Both questions are keyed to the same cut-out answer and are
            ' shown and unlocked together.
            winProps.Q186_DoorPanel_CutOutLocationfromTopedgeofslab.Visible = True
            winProps.Q186_DoorPanel_CutOutLocationfromTopedgeofslab.Locked = False
            If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                SharedLibrary.AddQAScriptHistory(17626, "Door Panel", "Cut-Out Location from Top edge of slab", "", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
            End If
        End If
        '2) End If

        'END RULE:          Frame_321

        'BEGIN RULE:         Frame_286
        'Version:            3
        'EncapsulatedScript: CommercialDoor, KENT
        '1) If Exterior Door Cut-Out selection in question Door Panel - Door Glass Family is Bore No Glass
        'OR Exterior Door Cut-Out selection in question Door Panel - Door Glass Family is Cut Out - No Glass, With Glass Moulding Then
        'Action: Show the question 'Door Panel - Glass Size' -- ShapeID: 22432
        a = winProps.iPType <> ProductTypes.InteriorDoor AndAlso winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass"
        ' The interior door check is repeated in the second alternative, so interior doors never
        ' show the glass size through this rule.
        If Not a Then
            a = winProps.iPType <> ProductTypes.InteriorDoor AndAlso winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding"
        End If
        If a AndAlso winProps.Q57_DoorPanel_GlassSize IsNot Nothing Then
            winProps.Q57_DoorPanel_GlassSize.Visible = True
            If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                SharedLibrary.AddQAScriptHistory(22432, "Door Panel", "Glass Size", "", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
            End If
        End If

        '2) End If

        'END RULE:          Frame_286

        'BEGIN RULE:         Frame_385
        'Version:            1
        'EncapsulatedScript: CommercialDoor, KENT
        'IF EncapsulatedScript 'IsAssociatedWithCommon' returns TRUE
        'Action: Call rule 56252 from the Common knowledgebase
        If winProps.CFNotSet_IsAssociatedWithCommon Then
            ' The result is cached like the other custom conditions. It is only evaluated once per
            ' winProps.
            winProps.CF_IsAssociatedWithCommon = CustomCondition("IsAssociatedWithCommon", New CustomWindowQuestionFilterConditionParam(SourceWindow))
            winProps.CFNotSet_IsAssociatedWithCommon = False
        End If
        a = winProps.CF_IsAssociatedWithCommon
        If a Then
            ' R56252 runs at this point in the sequence with the same arguments. Rules below it
            ' see, and can override, whatever it hid or showed. It also shares the CF_ caches on
            ' winProps.
            WindowQuestionFiltering_R56252(SourceWindow, wrapProps, winProps, wsProps)
        End If

        'END RULE:          Frame_385

        'BEGIN RULE:         Frame_395
        'Version:            1
        'EncapsulatedScript: CommercialDoor, KENT
        '1) If Slab Material selection in question Unit Type - Slab Material is Fiberglass Then
        'Action: Hide the question 'Color / Finish - Color' -- ShapeID: 60660
        'In this action a question and answer que entry implemented
        a = winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass"
        ' Only the Color question is hidden for Fiberglass. No rule in this method shows it again.
        If a AndAlso winProps.Q162_ColorFinish_Color IsNot Nothing Then
            winProps.Q162_ColorFinish_Color.Visible = False
            If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                SharedLibrary.AddQAScriptHistory(60660, "Color / Finish", "Color", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If

        '2) End If

        'END RULE:          Frame_395

        'BEGIN RULE:         Frame_424
        'Version:            1
        'EncapsulatedScript: IsSlabCallWidth29, IsSlabCallWidth35, IsSlabCallWidth42, IsSlabCallWidth28, CommercialDoor, KENT
        '1) If EncapsulatedScript 'IsSlabCallWidth29' returns TRUE OR EncapsulatedScript 'IsSlabCallWidth35' returns TRUE OR Show Additional Options (Internal Only) selection in question Unit Type - Show Additional Options (Internal Only) is not Yes AND EncapsulatedScript 'IsSlabCallWidth42' returns TRUE OR EncapsulatedScript 'IsSlabCallWidth28' returns TRUE OR [WrappingCode]='PTDR' OR Call Width value [DV43_CallWidthValue] is < -2 OR Unit Height - Call Height is not 79"82.625 AND Unit Height - Call Height value [DV45_CallHeightValue] is > 0 OR Slab Material selection in question Unit Type - Slab Material is Fiberglass AND Fiberglass Door Manufacturer selection in question Unit Type - Fiberglass Door Manufacturer is Masonite AND Show Additional Options (Internal Only) selection in question Unit Type - Show Additional Options (Internal Only) is Yes AND EncapsulatedScript 'IsSlabCallWidth42' returns TRUE OR Slab Material selection in question Unit Type - Slab Material is Fiberglass AND Fiberglass Door Manufacturer selection in question Unit Type - Fiberglass Door Manufacturer is Verre-Select AND Show Additional Options (Internal Only) selection in question Unit Type - Show Additional Options (Internal Only) is Yes AND EncapsulatedScript 'IsSlabCallWidth42' returns TRUE OR Show Additional Options (Internal Only) selection in question Unit Type - Show Additional Options (Internal Only) is not Yes AND EncapsulatedScript 'IsSlabCallWidth24' returns TRUE Then
        'Action: Hide Answer 'Fiberglass' in question 'Unit Type - Slab Material' -- ShapeID: 60428
        'In this action a question and answer que entry implemented
        If winProps.CFNotSet_IsSlabCallWidth29 Then
            ' Frame_424 is one long OR of AND groups. Each custom condition is only evaluated if
            ' the chain reaches it, so some CF_ values may stay unset after this rule. The value
            ' is cached for every rule that runs after this one.
            winProps.CF_IsSlabCallWidth29 = CustomCondition("IsSlabCallWidth29", New CustomWindowQuestionFilterConditionParam(SourceWindow))
            winProps.CFNotSet_IsSlabCallWidth29 = False
        End If
        a = winProps.CF_IsSlabCallWidth29
        If Not a Then
            If winProps.CFNotSet_IsSlabCallWidth35 Then
                winProps.CF_IsSlabCallWidth35 = CustomCondition("IsSlabCallWidth35", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsSlabCallWidth35 = False
            End If
            a = winProps.CF_IsSlabCallWidth35
        End If
        If Not a Then
            ' This group is "internal options not Yes AND IsSlabCallWidth42". IsSlabCallWidth42 is
            ' only computed when the first half holds.
            a = Not (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes")
            If a Then
                ' IsSlabCallWidth42 may be computed here or in either group below, whichever is
                ' reached first. The others reuse the cached value.
                If winProps.CFNotSet_IsSlabCallWidth42 Then
                    winProps.CF_IsSlabCallWidth42 = CustomCondition("IsSlabCallWidth42", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsSlabCallWidth42 = False
                End If
                a = winProps.CF_IsSlabCallWidth42
            End If
        End If
        If Not a Then
            If winProps.CFNotSet_IsSlabCallWidth28 Then
                winProps.CF_IsSlabCallWidth28 = CustomCondition("IsSlabCallWidth28", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsSlabCallWidth28 = False
            End If
            a = winProps.CF_IsSlabCallWidth28
        End If
        If Not a Then
            ' This term reads the product type of the window set (wsProps), not of this window.
            a = wsProps.iWSPType = ProductTypes.PatioDoor
        End If
        If Not a Then
            ' This is a strict single-precision comparison. -2.5 triggers the hide, while exactly
            ' -2.0 and 0 do not.
            a = winProps.DV43_CallWidthValue < -2.0F
        End If
        If Not a Then
            ' The doubled quote escapes a quote character, so the text compared is 79"82.625. An
            ' empty or Nothing answer also counts as "not equal" here. The AND with the next line
            ' then rests on the height value alone.
            a = Not (winProps.DV46_CallHeightAnswer = "79""82.625")
            ' A call height of 0 or below never triggers this term. Example: answer "80" with
            ' value 80.0 gives True; an unanswered height with value 0 gives False.
            a = a AndAlso winProps.DV45_CallHeightValue > 0.0F
        End If
        If Not a Then
            ' This AND group runs only when every earlier term is False. All three answers must
            ' match before IsSlabCallWidth42 is consulted.
            a = winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass"
            a = a AndAlso winProps.QV29_UnitType_FiberglassDoorManufacturerAnswer = "Masonite"
            a = a AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes"
            If a Then
                If winProps.CFNotSet_IsSlabCallWidth42 Then
                    winProps.CF_IsSlabCallWidth42 = CustomCondition("IsSlabCallWidth42", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsSlabCallWidth42 = False
                End If
                a = winProps.CF_IsSlabCallWidth42
            End If
        End If
        If Not a Then
            a = winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass"
            a = a AndAlso winProps.QV29_UnitType_FiberglassDoorManufacturerAnswer = "Verre-Select"
            a = a AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes"
            If a Then
                If winProps.CFNotSet_IsSlabCallWidth42 Then
                    winProps.CF_IsSlabCallWidth42 = CustomCondition("IsSlabCallWidth42", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsSlabCallWidth42 = False
                End If
                a = winProps.CF_IsSlabCallWidth42
            End If
        End If
        If Not a Then
            ' Same shape as the first internal-options group, but tested against
            ' IsSlabCallWidth24. That cache is shared with Frame_1157 below.
            a = Not (winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes")
            If a Then
                If winProps.CFNotSet_IsSlabCallWidth24 Then
                    winProps.CF_IsSlabCallWidth24 = CustomCondition("IsSlabCallWidth24", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsSlabCallWidth24 = False
                End If
                a = winProps.CF_IsSlabCallWidth24
            End If
        End If
        ' Only the Fiberglass choice is hidden. The Slab Material question itself stays visible.
        If a AndAlso winProps.Q15_UnitType_SlabMaterial IsNot Nothing Then
            winProps.Q15_UnitType_SlabMaterial.Answers.SetVisible(False, "Fiberglass")
            If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                SharedLibrary.AddQAScriptHistory(60428, "Unit Type", "Slab Material", "Fiberglass", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If

        '2) End If

        'END RULE:          Frame_424

        'BEGIN RULE:         Frame_1149
        'Version:            1
        'EncapsulatedScript: CommercialDoor, KENT
        '1) If Slab Material selection in question Unit Type - Slab Material is Fiberglass Then
        a = winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass"
        ' Several actions share one condition. Each checks its own question for Nothing, so a
        ' missing question skips only that action.
        If a Then
            'Action: Hide Answer 'Commodity Door' in question 'Unit Type - Commodity Door' -- ShapeID: 60544
            'In this action a question and answer que entry implemented
            If winProps.Q10_UnitType_CommodityDoor IsNot Nothing Then
                winProps.Q10_UnitType_CommodityDoor.Answers.SetVisible(False, "Commodity Door")
                If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(60544, "Unit Type", "Commodity Door", "Commodity Door", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If

            'Action: Hide Answer 'Promo Plus' in question 'Unit Type - Commodity Door' -- ShapeID: 66097
            'In this action a question and answer que entry implemented
            If winProps.Q10_UnitType_CommodityDoor IsNot Nothing Then
                winProps.Q10_UnitType_CommodityDoor.Answers.SetVisible(False, "Promo Plus")
                If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(66097, "Unit Type", "Commodity Door", "Promo Plus", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If

            'Action: Show the question 'Unit Type - Fiberglass Door Texture' -- ShapeID: 60438
            If winProps.Q30_UnitType_FiberglassDoorTexture IsNot Nothing Then
                ' Showing Fiberglass Door Texture also unlocks it, the same as the cut-out
                ' location questions.
                winProps.Q30_UnitType_FiberglassDoorTexture.Visible = True
                winProps.Q30_UnitType_FiberglassDoorTexture.Locked = False
                If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(60438, "Unit Type", "Fiberglass Door Texture", "", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
            'Action: Hide Answer 'Commodity Door' in question 'Unit Type - Commodity Door' -- ShapeID: 60429
            'In this action a question and answer que entry implemented
            If winProps.Q10_UnitType_CommodityDoor IsNot Nothing Then
                winProps.Q10_UnitType_CommodityDoor.Answers.SetVisible(False, "Commodity Door")
                If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(60429, "Unit Type", "Commodity Door", "Commodity Door", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If

            'Action: Hide the question 'Door Panel - Steel Slab Style' -- ShapeID: 60430
            If winProps.Q160_DoorPanel_SteelSlabStyle IsNot Nothing Then
                winProps.Q160_DoorPanel_SteelSlabStyle.Visible = False
                If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(60430, "Door Panel", "Steel Slab Style", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'Action: Hide the question 'Sidelite Panel - Steel Sidelite Style' -- ShapeID: 60436
            If winProps.Q165_SidelitePanel_SteelSideliteStyle IsNot Nothing Then
                winProps.Q165_SidelitePanel_SteelSideliteStyle.Visible = False
                If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(60436, "Sidelite Panel", "Steel Sidelite Style", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        '2) End If

        'END RULE:          Frame_1149

        'BEGIN RULE:         Frame_1150
        'Version:            1
        'EncapsulatedScript: CommercialDoor, KENT
        '1) If Slab Material selection in question Unit Type - Slab Material is not Fiberglass OR Slab Material selection in question Unit Type - Slab Material is Fiberglass AND Direct Set Sidelite Options selection in question Unit Type - Direct-Set Sidelite Option is not Steel Sidelite Then
        'Action: Hide the question 'Sidelite Panel - Fiberglass Sidelite Style' -- ShapeID: 60431
        a = Not (winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass")
        ' This branch is reached only when the material is Fiberglass. From there, the result
        ' rests on the direct-set sidelite option alone.
        If Not a Then
            a = winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass"
            ' A Nothing or unanswered sidelite option counts as "not Steel Sidelite", so the style
            ' question is hidden.
            a = a AndAlso Not (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "Steel Sidelite")
        End If
        If a AndAlso winProps.Q38_SidelitePanel_FiberglassSideliteStyle IsNot Nothing Then
            ' Frame_1151 below can hide the same question again under a non-Fiberglass material.
            ' Either rule being True leaves it hidden.
            winProps.Q38_SidelitePanel_FiberglassSideliteStyle.Visible = False
            If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                SharedLibrary.AddQAScriptHistory(60431, "Sidelite Panel", "Fiberglass Sidelite Style", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If

        '2) End If

        'END RULE:          Frame_1150

        'BEGIN RULE:         Frame_1151
        'Version:            1
        'EncapsulatedScript: CommercialDoor, KENT
        '1) If Slab Material selection in question Unit Type - Slab Material is not Fiberglass Then
        a = Not (winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass")
        ' A non-Fiberglass material, including none, hides all three fiberglass-only questions.
        ' Each question is null-checked separately.
        If a Then
            'Action: Hide the question 'Door Panel - Fiberglass Slab Style' -- ShapeID: 60432
            If winProps.Q36_DoorPanel_FiberglassSlabStyle IsNot Nothing Then
                winProps.Q36_DoorPanel_FiberglassSlabStyle.Visible = False
                If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(60432, "Door Panel", "Fiberglass Slab Style", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If

            'Action: Hide the question 'Door Panel - Fiberglass Slab Texture' -- ShapeID: 60433
            If winProps.Q37_DoorPanel_FiberglassSlabTexture IsNot Nothing Then
                winProps.Q37_DoorPanel_FiberglassSlabTexture.Visible = False
                If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(60433, "Door Panel", "Fiberglass Slab Texture", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'Action: Hide the question 'Sidelite Panel - Fiberglass Sidelite Style' -- ShapeID: 60434
            If winProps.Q38_SidelitePanel_FiberglassSideliteStyle IsNot Nothing Then
                winProps.Q38_SidelitePanel_FiberglassSideliteStyle.Visible = False
                If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(60434, "Sidelite Panel", "Fiberglass Sidelite Style", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        '2) End If

        'END RULE:          Frame_1151

        'BEGIN RULE:         Frame_1152
        'Version:            1
        'EncapsulatedScript: CommercialDoor, KENT
        '1) If Slab Material selection in question Unit Type - Slab Material is not Fiberglass OR Slab Material selection in question Unit Type - Slab Material is Fiberglass AND Direct Set Sidelite Options selection in question Unit Type - Direct-Set Sidelite Option is not Steel Sidelite Then
        'Action: Hide the question 'Sidelite Panel - Fiberglass Sidelite Texture' -- ShapeID: 60435
        a = Not (winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass")
        If Not a Then
            ' This line is reached only for Fiberglass. The texture is hidden unless the
            ' direct-set option is exactly Steel Sidelite.
            a = Not (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "Steel Sidelite")
        End If
        If a AndAlso winProps.Q39_SidelitePanel_FiberglassSideliteTexture IsNot Nothing Then
            winProps.Q39_SidelitePanel_FiberglassSideliteTexture.Visible = False
            If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                SharedLibrary.AddQAScriptHistory(60435, "Sidelite Panel", "Fiberglass Sidelite Texture", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If

        '2) End If

        'END RULE:          Frame_1152

        'BEGIN RULE:         Frame_1153
        'Version:            1
        'EncapsulatedScript: CommercialDoor, KENT
        '1) If Slab Material selection in question Unit Type - Slab Material is Fiberglass Then
        a = winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass"
        If a Then
            'Action: Hide Answer 'Magnetic Weatherstrip' in question 'Frame - Weatherstrip' -- ShapeID: 60437
            'In this action a question and answer que entry implemented
            If winProps.Q73_Frame_Weatherstrip IsNot Nothing Then
                ' Only the Magnetic choice is hidden. Other weatherstrip answers are left as they
                ' are.
                winProps.Q73_Frame_Weatherstrip.Answers.SetVisible(False, "Magnetic Weatherstrip")
                If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(60437, "Frame", "Weatherstrip", "Magnetic Weatherstrip", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If

            'Action: Hide the question 'Door Panel - Edge Cap and 18" lock block' -- ShapeID: 60439
            If winProps.Q42_DoorPanel_EdgeCapand18lockblock IsNot Nothing Then
                winProps.Q42_DoorPanel_EdgeCapand18lockblock.Visible = False
                If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                    ' The doubled quote writes a literal quote into the history text, giving 18"
                    ' lock block.
                    SharedLibrary.AddQAScriptHistory(60439, "Door Panel", "Edge Cap and 18"" lock block", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        '2) End If

        'END RULE:          Frame_1153

        'BEGIN RULE:         Frame_1154
        'Version:            1
        'EncapsulatedScript: CommercialDoor, KENT
        '1) If Slab Material selection in question Unit Type - Slab Material is Fiberglass AND Fiberglass Slab Texture selection in question Door Panel - Fiberglass Slab Texture is not Smooth Then
        a = winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass"
        ' A Nothing texture compares as "not Smooth", so both PVC mouldings are hidden until
        ' Smooth is picked.
        a = a AndAlso Not (winProps.QV37_DoorPanel_FiberglassSlabTextureAnswer = "Smooth")
        If a Then
            'Action: Hide Answer 'PVC Interior / Aluminum Ext' in question 'Door Panel - Glass Moulding' -- ShapeID: 60441
            'In this action a question and answer que entry implemented
            If winProps.Q32_DoorPanel_GlassMoulding IsNot Nothing Then
                winProps.Q32_DoorPanel_GlassMoulding.Answers.SetVisible(False, "PVC Interior / Aluminum Ext")
                If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(60441, "Door Panel", "Glass Moulding", "PVC Interior / Aluminum Ext", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If

            'Action: Hide Answer 'PVC Interior / PVC Exterior' in question 'Door Panel - Glass Moulding' -- ShapeID: 60442
            'In this action a question and answer que entry implemented
            If winProps.Q32_DoorPanel_GlassMoulding IsNot Nothing Then
                winProps.Q32_DoorPanel_GlassMoulding.Answers.SetVisible(False, "PVC Interior / PVC Exterior")
                If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(60442, "Door Panel", "Glass Moulding", "PVC Interior / PVC Exterior", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        '2) End If

        'END RULE:          Frame_1154

        'BEGIN RULE:         Frame_1155
        'Version:            1
        'EncapsulatedScript: CommercialDoor, KENT
        '1) If Slab Material selection in question Unit Type - Slab Material is Fiberglass AND Fiberglass Slab Texture selection in question Door Panel - Fiberglass Slab Texture is Smooth Then
        'Action: Hide Answer 'Woodgrain Finish Resin Glass Moulding' in question 'Door Panel - Glass Moulding' -- ShapeID: 60443
        'In this action a question and answer que entry implemented
        a = winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass"
        ' Frames 1154 and 1155 split on the same texture answer. For Fiberglass, either the PVC
        ' pair or the Woodgrain resin choice is hidden, never both by these two rules.
        a = a AndAlso winProps.QV37_DoorPanel_FiberglassSlabTextureAnswer = "Smooth"
        If a AndAlso winProps.Q32_DoorPanel_GlassMoulding IsNot Nothing Then
            winProps.Q32_DoorPanel_GlassMoulding.Answers.SetVisible(False, "Woodgrain Finish Resin Glass Moulding")
            If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                SharedLibrary.AddQAScriptHistory(60443, "Door Panel", "Glass Moulding", "Woodgrain Finish Resin Glass Moulding", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If

        '2) End If

        'END RULE:          Frame_1155

        'BEGIN RULE:         Frame_1156
        'Version:            1
        'EncapsulatedScript: CommercialDoor, KENT
        '1) If Slab Material selection in question Unit Type - Slab Material is Fiberglass AND Fiberglass Sidelite Texture selection in question Sidelite Panel - Fiberglass Sidelite Texture is not Smooth Then
        a = winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass"
        ' Sidelite counterpart of Frame_1154. It reads the sidelite texture, not the door slab
        ' texture.
        a = a AndAlso Not (winProps.QV39_SidelitePanel_FiberglassSideliteTextureAnswer = "Smooth")
        If a Then
            'Action: Hide Answer 'PVC Interior / Aluminum Ext' in question 'Sidelite Panel - Sidelite Glass Moulding' -- ShapeID: 60545
            'In this action a question and answer que entry implemented
            If winProps.Q33_SidelitePanel_SideliteGlassMoulding IsNot Nothing Then
                winProps.Q33_SidelitePanel_SideliteGlassMoulding.Answers.SetVisible(False, "PVC Interior / Aluminum Ext")
                If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(60545, "Sidelite Panel", "Sidelite Glass Moulding", "PVC Interior / Aluminum Ext", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If

            'Action: Hide Answer 'PVC Interior / PVC Exterior' in question 'Sidelite Panel - Sidelite Glass Moulding' -- ShapeID: 64896
            'In this action a question and answer que entry implemented
            If winProps.Q33_SidelitePanel_SideliteGlassMoulding IsNot Nothing Then
                winProps.Q33_SidelitePanel_SideliteGlassMoulding.Answers.SetVisible(False, "PVC Interior / PVC Exterior")
                If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(64896, "Sidelite Panel", "Sidelite Glass Moulding", "PVC Interior / PVC Exterior", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        '2) End If

        'END RULE:          Frame_1156

        'BEGIN RULE:         Frame_1157
        'Version:            1
        'EncapsulatedScript: CommercialDoor, KENT
        '1) If EncapsulatedScript 'IsSlabCallWidth24' returns TRUE OR EncapsulatedScript 'IsSlabCallWidth24' returns TRUE Then
        If winProps.CFNotSet_IsSlabCallWidth24 Then
            ' The value may already be cached from Frame_424. If so, CustomCondition is not called
            ' again.
            winProps.CF_IsSlabCallWidth24 = CustomCondition("IsSlabCallWidth24", New CustomWindowQuestionFilterConditionParam(SourceWindow))
            winProps.CFNotSet_IsSlabCallWidth24 = False
        End If
        a = winProps.CF_IsSlabCallWidth24
        If Not a Then
            If winProps.CFNotSet_IsSlabCallWidth24 Then
                winProps.CF_IsSlabCallWidth24 = CustomCondition("IsSlabCallWidth24", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsSlabCallWidth24 = False
            End If
            a = winProps.CF_IsSlabCallWidth24
        End If
        If a Then
            'Action: Hide Answer 'Woodgrain Mahogany' in question 'Unit Type - Fiberglass Door Texture' -- ShapeID: 60472
            'In this action a question and answer que entry implemented
            If winProps.Q30_UnitType_FiberglassDoorTexture IsNot Nothing Then
                ' These two woodgrain textures are hidden only as answers. The Fiberglass Door
                ' Texture question keeps its visibility from Frame_1149.
                winProps.Q30_UnitType_FiberglassDoorTexture.Answers.SetVisible(False, "Woodgrain Mahogany")
                If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(60472, "Unit Type", "Fiberglass Door Texture", "Woodgrain Mahogany", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If

            'Action: Hide Answer 'Woodgrain Fir' in question 'Unit Type - Fiberglass Door Texture' -- ShapeID: 60473
            'In this action a question and answer que entry implemented
            If winProps.Q30_UnitType_FiberglassDoorTexture IsNot Nothing Then
                winProps.Q30_UnitType_FiberglassDoorTexture.Answers.SetVisible(False, "Woodgrain Fir")
                If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(60473, "Unit Type", "Fiberglass Door Texture", "Woodgrain Fir", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        '2) End If

        'END RULE:          Frame_1157

        'BEGIN RULE:         Frame_1158
        'Version:            1
        'EncapsulatedScript: CommercialDoor, KENT
        '1) If Slab Material selection in question Unit Type - Slab Material is not Fiberglass Then
        'Action: Hide the question 'Door Panel - Fiberglass Slab Manufacturer' -- ShapeID: 60474
        a = Not (winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass")
        ' This only hides the question. It never shows it for Fiberglass, so the question's
        ' visibility then depends on other rules.
        If a AndAlso winProps.Q26_DoorPanel_FiberglassSlabManufacturer IsNot Nothing Then
            winProps.Q26_DoorPanel_FiberglassSlabManufacturer.Visible = False
            If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                SharedLibrary.AddQAScriptHistory(60474, "Door Panel", "Fiberglass Slab Manufacturer", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If
        '2) End If
        '3) If Slab Material selection in question Unit Type - Slab Material is not Fiberglass OR Direct Set Sidelite Options selection in question Unit Type - Direct-Set Sidelite Option is not Steel Sidelite Then
        'Action: Hide the question 'Sidelite Panel - Fiberglass Sidelite Manufacturer' -- ShapeID: 60475
        a = Not (winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass")
        If Not a Then
            ' This line is reached only for Fiberglass. The manufacturer question stays visible
            ' only with the Steel Sidelite option.
            a = Not (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "Steel Sidelite")
        End If
        If a AndAlso winProps.Q24_SidelitePanel_FiberglassSideliteManufacturer IsNot Nothing Then
            winProps.Q24_SidelitePanel_FiberglassSideliteManufacturer.Visible = False
            If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                SharedLibrary.AddQAScriptHistory(60475, "Sidelite Panel", "Fiberglass Sidelite Manufacturer", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If

        '4) End If

        'END RULE:          Frame_1158

        'BEGIN RULE:         Frame_1164
        'Version:            1
        'EncapsulatedScript: CommercialDoor, KENT
        'Action: Hide the question 'Door Panel - ReinforcementBar' -- ShapeID: 74010
        a = True
        ' a is forced True, so the question is hidden on every run, whenever it exists.
        If a AndAlso winProps.Q189_DoorPanel_ReinforcementBar IsNot Nothing Then
            winProps.Q189_DoorPanel_ReinforcementBar.Visible = False
            If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                SharedLibrary.AddQAScriptHistory(74010, "Door Panel", "ReinforcementBar", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If

        'END RULE:          Frame_1164

        'BEGIN RULE:         Frame_1181
        'Version:            3
        'EncapsulatedScript: CommercialDoor, KENT
        '1) If Slab Material selection in question Unit Type - Slab Material is not Fiberglass
        'Or Slab Material selection in question Unit Type - Slab Material is Fiberglass AND EncapsulatedScript 'IsSlabCallWidth32' returns FALSE AND EncapsulatedScript 'IsSlabCallWidth34' returns FALSE
        'AND EncapsulatedScript 'IsSlabCallWidth36' returns FALSE Then
        'Action: Hide the question 'Door Panel - ReinforcementBar' -- ShapeID: 60479
        a = Not (winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass")
        ' Either a non-Fiberglass material hides the bar, or Fiberglass with none of the widths
        ' 32, 34 or 36.
        If Not a Then
            a = winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass"
            ' The AND chain stops at the first width condition that is True. Later width
            ' conditions are then not evaluated or cached.
            If a Then
                If winProps.CFNotSet_IsSlabCallWidth32 Then
                    winProps.CF_IsSlabCallWidth32 = CustomCondition("IsSlabCallWidth32", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsSlabCallWidth32 = False
                End If
                a = Not winProps.CF_IsSlabCallWidth32
            End If
            If a Then
                If winProps.CFNotSet_IsSlabCallWidth34 Then
                    winProps.CF_IsSlabCallWidth34 = CustomCondition("IsSlabCallWidth34", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsSlabCallWidth34 = False
                End If
                a = Not winProps.CF_IsSlabCallWidth34
            End If
            If a Then
                If winProps.CFNotSet_IsSlabCallWidth36 Then
                    winProps.CF_IsSlabCallWidth36 = CustomCondition("IsSlabCallWidth36", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsSlabCallWidth36 = False
                End If
                a = Not winProps.CF_IsSlabCallWidth36
            End If
        End If
        ' When a is True, the question is hidden under ShapeID 60479. This is logged as a separate
        ' history entry from Frame_1164.
        If a AndAlso winProps.Q189_DoorPanel_ReinforcementBar IsNot Nothing Then
            winProps.Q189_DoorPanel_ReinforcementBar.Visible = False
            If CBool(DirectCast(Me, VSAPKLibrary).SeldaVexAppConfig.CanViewQAScriptHistory) Then
                SharedLibrary.AddQAScriptHistory(60479, "Door Panel", "ReinforcementBar", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If
        '2) End If

        'END RULE:          Frame_1181

    End Sub

#End Region

End Class
