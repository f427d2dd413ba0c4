' Hides questions and answer choices for a window according to answers and sizes already held in
' winProps. Each rule reads values such as the glass size answer or the width and height values,
' then hides a whole question, a single answer choice, or a whole group. Every question object is
' checked for Nothing before use, since it may be absent. After each hide, a history entry is
' recorded when the app configuration allows viewing QA script history. The rules only hide, so
' running them leaves every item any rule hid out of view. Neither method reads SourceWindow,
' wrapProps or wsProps.
Imports WeltaRia.PKLibrary.SharedLibrary

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering


#Region " WindowQuestionFiltering Scripts "
    ''' <summary>
    ''' Applies the shipping method, door panel glass and moulding paint rules. Each block tests
    ''' winProps on its own and none depends on an earlier block's outcome.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub WindowQuestionFiltering_R66395(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        'type: WindowQuestion
        'Group 19: Unit Type:  Remove Chep Pallet and Palletized from shipping method.
        'Remarks: Chenged on 5_10_12 for DWS 104

        If (True) Then
            ' Both shipping method answers are removed unconditionally. Each removal has its own
            ' null check and history entry, so the two entries keep separate identifiers.
            If (winProps.Q254_UnitType_ShippingMethod IsNot Nothing) Then
                winProps.Q254_UnitType_ShippingMethod.Answers.SetVisible(False, "Chep Pallet")
                If (Me.SeldaVexAppConfig.CanViewQAScriptHistory) Then
                    ' History is recorded only after the hide and only when the configuration flag
                    ' is set. Each call passes its own numeric identifier, distinct across the
                    ' file, with group, question and answer labels, the action kind, an empty
                    ' string and the window held in winProps.
                    AddQAScriptHistory(66396, "Unit Type", "Shipping Method", "Chep Pallet", SharedLibrary.QAHistoryActions.Change, "", winProps.oWindow)
                End If
            End If
            If (winProps.Q254_UnitType_ShippingMethod IsNot Nothing) Then
                winProps.Q254_UnitType_ShippingMethod.Answers.SetVisible(False, "Palletized")
                If (Me.SeldaVexAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(66397, "Unit Type", "Shipping Method", "Palletized", SharedLibrary.QAHistoryActions.Change, "", winProps.oWindow)
                End If
            End If
        End If

        ''type: WindowQuestion
        ''Group 9: Door Panel:  Why is Q150' "custom available" in this script?
        ''Remarks: Chenged on 10-09-2012 for Parent/Child Acknowledgement issue(INC-4191)


        If (winProps.DV43_CallWidthValue > 0.0F AndAlso winProps.DV45_CallHeightValue > 0.0F) Then
            ' Q150 is hidden as soon as both width and height values are positive. A zero or
            ' negative value in either one skips this block, but Q150 can still be hidden by the
            ' glass size rule below, so either condition alone hides it.
            If (winProps.Q150_DoorPanel_CustomDoorGlassSize IsNot Nothing) Then
                winProps.Q150_DoorPanel_CustomDoorGlassSize.Visible = False
                If (Me.SeldaVexAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(66416, "Door Panel", "Custom Door Glass Size", "", SharedLibrary.QAHistoryActions.Change, "", winProps.oWindow)
                End If
            End If
        End If

        'Group 19: Door Panel:  Remove Q151.
        'Remarks: Chenged on 5_10_12 for DWS 104

        If (winProps.QV149_DoorPanel_GlassSizeAnswer <> "Custom") Then
            ' VB string comparison treats Nothing as equal to an empty string, so an unanswered
            ' glass size also counts as not Custom. Both custom size questions are then hidden,
            ' and only the answer Custom keeps them.
            If (winProps.Q151_DoorPanel_CustomDoorGlassHeight IsNot Nothing) Then
                winProps.Q151_DoorPanel_CustomDoorGlassHeight.Visible = False
                If (Me.SeldaVexAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(76862, "Door Panel", "Custom Door Glass Height", "", SharedLibrary.QAHistoryActions.Change, "", winProps.oWindow)
                End If
            End If

            ' Q150 is hidden here again under the glass size rule. This is independent of the
            ' width and height rule above and is logged with its own identifier.
            If (winProps.Q150_DoorPanel_CustomDoorGlassSize IsNot Nothing) Then
                winProps.Q150_DoorPanel_CustomDoorGlassSize.Visible = False
                If (Me.SeldaVexAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(76863, "Door Panel", "Custom Door Glass Size", "", SharedLibrary.QAHistoryActions.Change, "", winProps.oWindow)
                End If
            End If
        End If

        'Group 19: 
        'Door Panel: always remove Q146
        'Remarks: Chenged on 5_10_12 for DWS 104

        If (True) Then
            ' The custom glass description question is hidden on every call, whatever the answers.
            If (winProps.Q146_DoorPanel_CustomGlassDescription IsNot Nothing) Then
                winProps.Q146_DoorPanel_CustomGlassDescription.Visible = False
                If (Me.SeldaVexAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(66406, "Door Panel", "Custom Glass Description", "", SharedLibrary.QAHistoryActions.Change, "", winProps.oWindow)
                End If
            End If
        End If

        ' Group 19: Door Panel:  Filter Q32.
        'Remarks: Chenged on 5_10_12 for DWS 104

        ' Both: Door Panel:  Filter Q32.
        If (String.IsNullOrEmpty(winProps.QV149_DoorPanel_GlassSizeAnswer) OrElse winProps.QV149_DoorPanel_GlassSizeAnswer.IndexOf("half", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso _
            (String.IsNullOrEmpty(winProps.QV149_DoorPanel_GlassSizeAnswer) OrElse winProps.QV149_DoorPanel_GlassSizeAnswer.IndexOf("arch", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso _
            (String.IsNullOrEmpty(winProps.QV149_DoorPanel_GlassSizeAnswer) OrElse winProps.QV149_DoorPanel_GlassSizeAnswer.IndexOf("oval", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso _
            (String.IsNullOrEmpty(winProps.QV149_DoorPanel_GlassSizeAnswer) OrElse winProps.QV149_DoorPanel_GlassSizeAnswer.IndexOf("scroll", StringComparison.InvariantCultureIgnoreCase) < 0) Then

            ' The condition holds when the glass size is empty or contains none of half, arch,
            ' oval or scroll, ignoring case. For example, 22 x 36 hides No Glass Moulding, while
            ' an answer containing Oval keeps it. This entry is logged with the Hide action, where
            ' the other rules pass Change.
            If (winProps.Q32_DoorPanel_GlassMoulding IsNot Nothing) Then
                winProps.Q32_DoorPanel_GlassMoulding.Answers.SetVisible(False, "No Glass Moulding")
                If (Me.SeldaVexAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(66458, "Door Panel", "Glass Moulding", "No Glass Moulding", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If

        End If


        ' Both: Door Panel:  Filters descriptor of Q137.

        If (True) Then

            ' Both vent answers of the standard glazing method are removed unconditionally. Each
            ' has its own null check and identifier.
            If (winProps.Q137_DoorPanel_StandardGlazingMethod IsNot Nothing) Then
                winProps.Q137_DoorPanel_StandardGlazingMethod.Answers.SetVisible(False, "Clear Vent")
                If (Me.SeldaVexAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(66521, "Door Panel", "Standard Glazing Method", "Clear Vent", SharedLibrary.QAHistoryActions.Change, "", winProps.oWindow)
                End If
            End If
            If (winProps.Q137_DoorPanel_StandardGlazingMethod IsNot Nothing) Then
                winProps.Q137_DoorPanel_StandardGlazingMethod.Answers.SetVisible(False, "Low E/Argon Vent")
                If (Me.SeldaVexAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(73165, "Door Panel", "Standard Glazing Method", "Low E/Argon Vent", SharedLibrary.QAHistoryActions.Change, "", winProps.oWindow)
                End If
            End If

        End If

        ' This condition is the exact complement of the No Glass Moulding condition above: a
        ' non-empty size containing any of the four words, ignoring case. So whenever Q32 exists,
        ' each window loses exactly one of No Glass Moulding or PVC Interior / PVC Exterior.
        If (Not String.IsNullOrEmpty(winProps.QV149_DoorPanel_GlassSizeAnswer) AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer.IndexOf("half", StringComparison.InvariantCultureIgnoreCase) >= 0) OrElse _
            (Not String.IsNullOrEmpty(winProps.QV149_DoorPanel_GlassSizeAnswer) AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer.IndexOf("scroll", StringComparison.InvariantCultureIgnoreCase) >= 0) OrElse _
            (Not String.IsNullOrEmpty(winProps.QV149_DoorPanel_GlassSizeAnswer) AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer.IndexOf("oval", StringComparison.InvariantCultureIgnoreCase) >= 0) OrElse _
            (Not String.IsNullOrEmpty(winProps.QV149_DoorPanel_GlassSizeAnswer) AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer.IndexOf("arch", StringComparison.InvariantCultureIgnoreCase) >= 0) Then


            ' Only the PVC Interior / PVC Exterior choice is removed. The other Q32 answers are
            ' left to the surrounding rules.
            If (winProps.Q32_DoorPanel_GlassMoulding IsNot Nothing) Then
                winProps.Q32_DoorPanel_GlassMoulding.Answers.SetVisible(False, "PVC Interior / PVC Exterior")
                If (Me.SeldaVexAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(66512, "Door Panel", "Glass Moulding", "PVC Interior / PVC Exterior", SharedLibrary.QAHistoryActions.Change, "", winProps.oWindow)
                End If
            End If
        End If

        ' Group 19:
        'Door Panel:  Filters descriptor of Q32 (multiple choice filtering).
        'Remarks: Chenged on 5_10_12 for DWS 104

        If (winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 x 53" AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer <> "8 1/2 x 53") AndAlso _
            (winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 x 53") AndAlso _
            (winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 x 48") AndAlso _
            (winProps.QV149_DoorPanel_GlassSizeAnswer <> "8 x 36") AndAlso _
            (winProps.QV149_DoorPanel_GlassSizeAnswer <> "8 x 48") AndAlso _
            (winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 x 36") AndAlso _
            (winProps.QV149_DoorPanel_GlassSizeAnswer <> "20 x 64") AndAlso _
            (winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 x 64") AndAlso _
            (winProps.QV149_DoorPanel_GlassSizeAnswer <> "7 x 64") AndAlso _
            (winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 x 8 1/2") AndAlso _
            (winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 x 17") AndAlso _
            (winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 x 14 7/16") AndAlso _
            (winProps.QV149_DoorPanel_GlassSizeAnswer <> "7 1/2 x 18 1/2") Then

            ' PVC Interior / Aluminum Ext survives only when the glass size exactly equals one of
            ' the listed sizes. For example, 22 x 64 keeps it, while Custom, an empty answer or
            ' Nothing hides it.
            If (winProps.Q32_DoorPanel_GlassMoulding IsNot Nothing) Then
                winProps.Q32_DoorPanel_GlassMoulding.Answers.SetVisible(False, "PVC Interior / Aluminum Ext")
                If (Me.SeldaVexAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(66513, "Door Panel", "Glass Moulding", "PVC Interior / Aluminum Ext", SharedLibrary.QAHistoryActions.Change, "", winProps.oWindow)
                End If
            End If
        End If

        ' Group 19:
        'Door Panel:  Remove Delta from standard glazing type.
        'Remarks: Chenged on 5_10_12 for DWS 104
        If (winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 x 36") OrElse _
           (winProps.QV139_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit") OrElse _
           ((winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer = "22 x 36") Then
            ' Delta is kept only when the size is exactly 22 x 36, the glazing method is not
            ' Triple Sealed Unit, and the internal additional options answer is Yes. For example,
            ' 22 x 36 with method Triple Sealed Unit hides it, and any other size hides it
            ' regardless of the other answers.
            If (winProps.Q140_DoorPanel_StandardGlazingType IsNot Nothing) Then
                winProps.Q140_DoorPanel_StandardGlazingType.Answers.SetVisible(False, "Delta")
                If (Me.SeldaVexAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(66515, "Door Panel", "Standard Glazing Type", "Delta", SharedLibrary.QAHistoryActions.Change, "", winProps.oWindow)
                End If
            End If
        End If

        'Door Panel:  Filters standard glazing options.  Remove Mini-Blinds option.
        '(Separated one part from the above script-email says remove two options from the script separately)

        If (True) Then
            ' The Mini-Blinds glazing method answer is removed on every call. It has a separate
            ' null check and history entry from the vent answers removed earlier.
            If (winProps.Q137_DoorPanel_StandardGlazingMethod IsNot Nothing) Then
                winProps.Q137_DoorPanel_StandardGlazingMethod.Answers.SetVisible(False, "Mini-Blinds, Raise/Lower and Tilt, Low E")
                If (Me.SeldaVexAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(66517, "Door Panel", "Standard Glazing Method", "Mini-Blinds, Raise/Lower and Tilt, Low E", SharedLibrary.QAHistoryActions.Change, "", winProps.oWindow)
                End If
            End If
        End If

        'Group 19:
        'Door Panel:  Remove Esta from standard glazing type.
        'Remarks: Chenged on 5_10_12 for DWS 104
        If (winProps.QV139_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit") OrElse _
           (winProps.QV149_DoorPanel_GlassSizeAnswer <> "22 x 36") OrElse _
           ((winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") AndAlso winProps.QV149_DoorPanel_GlassSizeAnswer = "22 x 36") Then
            ' This uses the same three-part condition as the Delta rule, only reordered. Delta and
            ' Esta are therefore always hidden together or kept together.
            If (winProps.Q140_DoorPanel_StandardGlazingType IsNot Nothing) Then
                winProps.Q140_DoorPanel_StandardGlazingType.Answers.SetVisible(False, "Esta")
                If (Me.SeldaVexAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(66516, "Door Panel", "Standard Glazing Type", "Esta", SharedLibrary.QAHistoryActions.Change, "", winProps.oWindow)
                End If
            End If
        End If

        'Group 19: Paint:
        'Remove Q252 when there is no glass moulding.
        'Remarks: Chenged on 5_10_12 for DWS 104

        If (winProps.QV425_DoorPanel_GlassMouldingAnswer = "No Glass Moulding") Then
            ' In a single-line If, everything after Then on the line belongs to it, so the history
            ' call runs only when Q252 exists. Paint is hidden only when the recorded glass
            ' moulding answer equals No Glass Moulding.
            If (winProps.Q252_ColorFinish_Paint IsNot Nothing) Then winProps.Q252_ColorFinish_Paint.Visible = False : If (Me.SeldaVexAppConfig.CanViewQAScriptHistory) Then : AddQAScriptHistory(66452, "Color / Finish", "Paint", "", SharedLibrary.QAHistoryActions.Change, "", winProps.oWindow) : End If
        End If

        'Remove Q250 and Q391 when Q325 is Not Painted. (Group 19: Colors / Finishes)
        'Remarks: Chenged on 5_10_12 for DWS 104

        If (winProps.QV325_ColorFinish_PaintAnswer = "Unanswered") Then
            ' QV325 is compared with the literal text Unanswered. Nothing or an empty answer does
            ' not match, so both moulding paint color questions are hidden only for that exact
            ' value.
            If (winProps.Q250_ColorFinish_ExteriorGlassMouldingPaintColors IsNot Nothing) Then winProps.Q250_ColorFinish_ExteriorGlassMouldingPaintColors.Visible = False : If (Me.SeldaVexAppConfig.CanViewQAScriptHistory) Then : AddQAScriptHistory(66454, "Color / Finish", "Exterior Glass Moulding Paint Colors", "", SharedLibrary.QAHistoryActions.Change, "", winProps.oWindow) : End If
            ' The interior moulding paint question has its own null check, so hiding it does not
            ' depend on the exterior question being present.
            If (winProps.Q391_ColorFinish_InteriorGlassMouldingPaintColors IsNot Nothing) Then winProps.Q391_ColorFinish_InteriorGlassMouldingPaintColors.Visible = False : If (Me.SeldaVexAppConfig.CanViewQAScriptHistory) Then : AddQAScriptHistory(66455, "Color / Finish", "Interior Glass Moulding Paint Colors", "", SharedLibrary.QAHistoryActions.Change, "", winProps.oWindow) : End If
        End If

    End Sub
    ''' <summary>
    ''' Applies a fixed rule set with no conditions. Every listed question, answer choice and group
    ''' is hidden on each call, as long as it exists on winProps, so the result does not depend on
    ''' any answer.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub WindowQuestionFiltering_R66536(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        'type: WindowQuestion
        'Group 19: Unit Type:  Initial script-not Promo product.  Filter Q47 and Q10 (remove Commodity Door and Promo Commodity Door answers in Q10)
        'Remarks: Chenged on 5_10_12 for DWS 104

        If (True) Then
            ' Q47 is hidden as a whole, while for Q10 only the Commodity Door choice is removed
            ' and the question stays visible.
            If (winProps.Q47_UnitType_MullingConstructionMethod IsNot Nothing) Then winProps.Q47_UnitType_MullingConstructionMethod.Visible = False : If (Me.SeldaVexAppConfig.CanViewQAScriptHistory) Then : AddQAScriptHistory(66535, "Unit Type", "Mulling Construction Method", "", SharedLibrary.QAHistoryActions.Change, "", winProps.oWindow) : End If
            If (winProps.Q10_UnitType_CommodityDoor IsNot Nothing) Then winProps.Q10_UnitType_CommodityDoor.Answers.SetVisible(False, "Commodity Door") : If (Me.SeldaVexAppConfig.CanViewQAScriptHistory) Then : AddQAScriptHistory(66537, "Unit Type", "Commodity Door", "Commodity Door", SharedLibrary.QAHistoryActions.Change, "", winProps.oWindow) : End If

            'Group 25: Hardware:  Remove Q192, Q210 and Q211.
            'Remarks: Chenged on 5_10_12 for DWS 104
            If (winProps.Q192_Hardware_HingeType IsNot Nothing) Then winProps.Q192_Hardware_HingeType.Visible = False : If (Me.SeldaVexAppConfig.CanViewQAScriptHistory) Then : AddQAScriptHistory(66542, "Hardware", "Hinge Type", "", SharedLibrary.QAHistoryActions.Change, "", winProps.oWindow) : End If
            ' The two multi-point handle questions are hidden independently of the hinge type
            ' question. Each carries its own null check on the same line.
            If (winProps.Q210_Hardware_MultiPointHandleType IsNot Nothing) Then winProps.Q210_Hardware_MultiPointHandleType.Visible = False : If (Me.SeldaVexAppConfig.CanViewQAScriptHistory) Then : AddQAScriptHistory(66543, "Hardware", "Multi-Point Handle Type", "", SharedLibrary.QAHistoryActions.Change, "", winProps.oWindow) : End If
            If (winProps.Q211_Hardware_MultiPointHandleFinish IsNot Nothing) Then winProps.Q211_Hardware_MultiPointHandleFinish.Visible = False : If (Me.SeldaVexAppConfig.CanViewQAScriptHistory) Then : AddQAScriptHistory(66544, "Hardware", "Multi-Point Handle Finish", "", SharedLibrary.QAHistoryActions.Change, "", winProps.oWindow) : End If

            'Group 19:
            'Unit Type:  Remove Promo.
            'Remarks: Chenged on 5_10_12 for DWS 104

            If (winProps.Q10_UnitType_CommodityDoor IsNot Nothing) Then winProps.Q10_UnitType_CommodityDoor.Answers.SetVisible(False, "Promo Plus") : If (Me.SeldaVexAppConfig.CanViewQAScriptHistory) Then : AddQAScriptHistory(66538, "Unit Type", "Commodity Door", "Promo Plus", SharedLibrary.QAHistoryActions.Change, "", winProps.oWindow) : End If

            'Group 8: 
            'Color / Paint:  Entire group is already removed from default script of this product.  
            'Must remain that way.
            'Remarks: Chenged on 5_10_12 for DWS 104

            If (winProps.Q256_ColorFinish_FrameOptionsColor IsNot Nothing) Then winProps.Q256_ColorFinish_FrameOptionsColor.Visible = False : If (Me.SeldaVexAppConfig.CanViewQAScriptHistory) Then : AddQAScriptHistory(66540, "Color / Finish", "Frame Options Color", "", SharedLibrary.QAHistoryActions.Change, "", winProps.oWindow) : End If
            ' HideAllQuestions clears the whole Frame group in one call. The history entry is
            ' logged once, with empty question and answer labels, rather than once per question.
            If (winProps.Group13_Frame IsNot Nothing) Then winProps.Group13_Frame.Questions.HideAllQuestions() : If (Me.SeldaVexAppConfig.CanViewQAScriptHistory) Then : AddQAScriptHistory(66539, "Frame", "", "", SharedLibrary.QAHistoryActions.Change, "", winProps.oWindow) : End If
        End If

    End Sub
#End Region

End Class
