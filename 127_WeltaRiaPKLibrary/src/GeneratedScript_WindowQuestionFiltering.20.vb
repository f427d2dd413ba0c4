' Applies one ordered pass of rules that show or hide door and sidelite glass questions, hide
' single answers, and lock or unlock custom-size entries for a configured window or door. Each
' rule reads answer strings, product type, configuration and base product type from winProps, then
' changes the question objects held on that same winProps. When CanViewQAScriptHistory is set,
' each change to a question object that is present is also logged through
' SharedLibrary.AddQAScriptHistory. Custom conditions are computed on first need through
' CustomCondition and cached on winProps behind a CFNotSet flag, so later rules reuse the stored
' result. Rules run top to bottom with no early exit, so when two rules touch the same question
' the later one decides.
Imports WeltaRia.Core
Imports WeltaRia.DataAccess.LINQHelper
Imports WeltaRia.Generics
Imports WeltaRia.Interface
Imports WeltaRia.Common

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

    ''' <summary>
    ''' Every block below is a separate If with no Else, so the order of the blocks is part of the
    ''' behaviour. For example, with venting "Direct Set Sidelite", the decorative-glass condition
    ''' true and sidelite family "Unanswered", the sidelite glass size question is first made
    ''' visible and then hidden again further down, and it ends hidden.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_S10(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As GeneratedScript_WindowQuestionFiltering.WrapInfo_WNF, ByVal winProps As GeneratedScript_WindowQuestionFiltering.WindowInfo_WNF, ByVal wsProps As GeneratedScript_WindowQuestionFiltering.WindowSetInfo_WNF)

        ' VB string "=" treats Nothing as an empty string, so an unset answer simply fails to
        ' match a non-empty literal and never throws. Every answer comparison in this method
        ' relies on this.
        If ((winProps.QV145_DoorPanel_StandardGlazingTypeAnswer = ("Custom Door Glass")) = True) Then
            ' Each change is guarded by a Nothing check, so a question this product does not carry
            ' is skipped quietly and nothing is logged for it.
            If (winProps.Q146_DoorPanel_CustomGlassDescription Is Nothing) = False Then
                winProps.Q146_DoorPanel_CustomGlassDescription.Visible = True

                ' History is written only when the app setting allows it. Each call passes its own
                ' numeric id, the panel caption, the question caption, the answer text (empty when
                ' the whole question is affected), the action kind and the window.
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(14781, "Door Panel", "Custom Glass Description", "", SharedLibrary.QAHistoryActions.Visible, "", winProps.oWindow)
                End If
            End If
        End If
        ' The third alternative already accepts any door whose glass family is neither
        ' "Unanswered" nor "No Glass", whatever the glazing method. For doors, the other three
        ' alternatives therefore add nothing new; they matter for non-door products. Example: a
        ' non-door with "Standard Complete Line" and "Triple Sealed Unit" shows the question,
        ' while "Standard Quick Ship" with "Triple Sealed Unit" does not.
        If ((winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = ("Standard Complete Line")) AndAlso (winProps.QV139_DoorPanel_StandardGlazingMethodAnswer = ("Double Sealed Unit"))) _
        OrElse ((winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = ("Standard Complete Line")) AndAlso (winProps.QV139_DoorPanel_StandardGlazingMethodAnswer = ("Triple Sealed Unit"))) _
        OrElse (((winProps.iPType = ProductTypes.Door) AndAlso (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer <> ("Unanswered"))) AndAlso (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer <> ("No Glass"))) _
        OrElse ((winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = ("Standard Quick Ship")) AndAlso (winProps.QV139_DoorPanel_StandardGlazingMethodAnswer = ("Double Sealed Unit"))) Then
            If (winProps.Q147_DoorPanel_StandardGlassStrength Is Nothing) = False Then
                winProps.Q147_DoorPanel_StandardGlassStrength.Visible = True

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(8990, "Door Panel", "Standard Glass Strength", "", SharedLibrary.QAHistoryActions.Visible, "", winProps.oWindow)
                End If
            End If
        End If
        ' This hides only the "Annealed" answer for every non-door product, whether or not the
        ' block above made the question itself visible.
        If ((winProps.iPType <> ProductTypes.Door) = True) Then
            If (winProps.Q147_DoorPanel_StandardGlassStrength Is Nothing) = False Then
                winProps.Q147_DoorPanel_StandardGlassStrength.Answers.SetVisible(False, "Annealed")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(68191, "Door Panel", "Standard Glass Strength", "Annealed", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' This follows the same four-way test as the door strength rule, applied to the sidelite
        ' family and glazing method. The product-type alternative still checks for a door product.
        If ((winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = ("Standard Complete Line")) AndAlso (winProps.QV141_SidelitePanel_SideliteStandardGlazingMethodAnswer = ("Double Sealed Unit"))) _
        OrElse ((winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = ("Standard Complete Line")) AndAlso (winProps.QV141_SidelitePanel_SideliteStandardGlazingMethodAnswer = ("Triple Sealed Unit"))) _
        OrElse (((winProps.iPType = ProductTypes.Door) AndAlso (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer <> ("Unanswered"))) AndAlso (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer <> ("No Glass"))) _
        OrElse ((winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = ("Standard Quick Ship")) AndAlso (winProps.QV141_SidelitePanel_SideliteStandardGlazingMethodAnswer = ("Double Sealed Unit"))) Then
            If (winProps.Q148_SidelitePanel_SideliteStandardGlassStrength Is Nothing) = False Then
                winProps.Q148_SidelitePanel_SideliteStandardGlassStrength.Visible = True

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(8490, "Sidelite Panel", "Sidelite Standard Glass Strength", "", SharedLibrary.QAHistoryActions.Visible, "", winProps.oWindow)
                End If
            End If
        End If
        ' An unset or empty direct-set option is not equal to "Unanswered", so it passes this test
        ' and also hides "Laminated". Only the two listed strings exclude it.
        If ((winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> ("Unanswered")) AndAlso (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> ("Steel Sidelite"))) = True Then
            If (winProps.Q148_SidelitePanel_SideliteStandardGlassStrength Is Nothing) = False Then
                winProps.Q148_SidelitePanel_SideliteStandardGlassStrength.Answers.SetVisible(False, "Laminated")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(51825, "Sidelite Panel", "Sidelite Standard Glass Strength", "Laminated", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' The two alternatives differ only in the product configuration they accept. The
        ' IsNullOrEmpty check keeps IndexOf from being called on Nothing. The match on "Sliding"
        ' ignores case, so a base type such as "Patio SLIDING Door" is excluded.
        If (((((winProps.iPConf = ProductConfigurations.Window_SIDE_STILE) AndAlso (String.IsNullOrEmpty(winProps.sBasePType) OrElse winProps.sBasePType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) = -1)) AndAlso (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> ("Steel Sidelite"))) AndAlso (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> ("Unanswered"))) AndAlso (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = ("Standard Complete Line"))) _
        OrElse (((((winProps.iPConf = ProductConfigurations.Window_SIDELITE) AndAlso (String.IsNullOrEmpty(winProps.sBasePType) OrElse winProps.sBasePType.IndexOf("Sliding", System.StringComparison.InvariantCultureIgnoreCase) = -1)) AndAlso (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> ("Steel Sidelite"))) AndAlso (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> ("Unanswered"))) AndAlso (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = ("Standard Complete Line"))) Then
            If (winProps.Q148_SidelitePanel_SideliteStandardGlassStrength Is Nothing) = False Then
                winProps.Q148_SidelitePanel_SideliteStandardGlassStrength.Answers.SetVisible(False, "Non-Tempered")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(76994, "Sidelite Panel", "Sidelite Standard Glass Strength", "Non-Tempered", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' The door glass size question is hidden here for an unanswered family and again further
        ' down for "No Glass". These are two separate rules with separate history ids.
        If ((winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = ("Unanswered")) = True) Then
            If (winProps.Q57_DoorPanel_GlassSize Is Nothing) = False Then
                winProps.Q57_DoorPanel_GlassSize.Visible = False

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(5661, "Door Panel", "Glass Size", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' Lazy evaluation: the CFNotSet flag is true until the custom condition has been computed,
        ' and clearing it makes the later evaluation points skip the call. It is computed here
        ' only for direct-set-sidelite venting. Otherwise the first chance comes in the
        ' direct-set-option rules further down.
        If ((winProps.QV53_UnitType_OperationVentingAnswer = ("Direct Set Sidelite")) = True) Then
            If winProps.CFNotSet_IsSideliteIsNonCustomDecorativeGlass = True Then
                winProps.CF_IsSideliteIsNonCustomDecorativeGlass = CustomCondition("IsSideliteIsNonCustomDecorativeGlass", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsSideliteIsNonCustomDecorativeGlass = False
            End If
        End If
        ' AndAlso reads the cached condition only when the venting test passes, which is exactly
        ' when the block above has filled it in. The field is therefore never read before it is
        ' computed on this path.
        If ((winProps.QV53_UnitType_OperationVentingAnswer = ("Direct Set Sidelite")) AndAlso (winProps.CF_IsSideliteIsNonCustomDecorativeGlass)) = True Then
            If (winProps.Q65_SidelitePanel_SideliteGlassSize Is Nothing) = False Then
                winProps.Q65_SidelitePanel_SideliteGlassSize.Visible = True

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(18157, "Sidelite Panel", "Sidelite Glass Size", "", SharedLibrary.QAHistoryActions.Visible, "", winProps.oWindow)
                End If
            End If
        End If
        ' This runs after the decorative-glass rule. For "No Glass" it hides the door glass size
        ' question whatever earlier rules did to it.
        If ((winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = ("No Glass")) = True) Then
            If (winProps.Q57_DoorPanel_GlassSize Is Nothing) = False Then
                winProps.Q57_DoorPanel_GlassSize.Visible = False

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(5659, "Door Panel", "Glass Size", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' This shows the "Full Width Glass" answer before the custom action below runs. Whatever
        ' that action does to the answer list is applied after this.
        If ((winProps.QV53_UnitType_OperationVentingAnswer = ("Direct Set Sidelite")) = True) Then
            If (winProps.Q65_SidelitePanel_SideliteGlassSize Is Nothing) = False Then
                winProps.Q65_SidelitePanel_SideliteGlassSize.Answers.SetVisible(True, "Full Width Glass")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(41476, "Sidelite Panel", "Sidelite Glass Size", "Full Width Glass", SharedLibrary.QAHistoryActions.Visible, "", winProps.oWindow)
                End If
            End If
        End If
        ' This can undo the visibility granted two rules above. A sidelite family of "No Glass"
        ' hides the whole sidelite glass size question.
        If ((winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = ("No Glass")) = True) Then
            If (winProps.Q65_SidelitePanel_SideliteGlassSize Is Nothing) = False Then
                winProps.Q65_SidelitePanel_SideliteGlassSize.Visible = False

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(5755, "Sidelite Panel", "Sidelite Glass Size", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' The action is looked up by name in the base class and given the source window. Its
        ' position between the "Full Width Glass" and "Unanswered" rules fixes which of those
        ' answer changes it follows.
        If ((winProps.QV53_UnitType_OperationVentingAnswer = ("Direct Set Sidelite")) = True) Then
            Call CustomAction("HideAllAnswersSideliteGlassSize", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterActionParam(SourceWindow))
        End If
        ' This is the same hide as the "No Glass" rule above, but for an unanswered sidelite
        ' family, with its own history id.
        If ((winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = ("Unanswered")) = True) Then
            If (winProps.Q65_SidelitePanel_SideliteGlassSize Is Nothing) = False Then
                winProps.Q65_SidelitePanel_SideliteGlassSize.Visible = False

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(5756, "Sidelite Panel", "Sidelite Glass Size", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' This runs after the named custom action, so the "Unanswered" answer is made visible
        ' again after that action has had its effect on the list.
        If ((winProps.QV53_UnitType_OperationVentingAnswer = ("Direct Set Sidelite")) = True) Then
            If (winProps.Q65_SidelitePanel_SideliteGlassSize Is Nothing) = False Then
                winProps.Q65_SidelitePanel_SideliteGlassSize.Answers.SetVisible(True, "Unanswered")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(41478, "Sidelite Panel", "Sidelite Glass Size", "Unanswered", SharedLibrary.QAHistoryActions.Visible, "", winProps.oWindow)
                End If
            End If
        End If
        ' Choosing a custom door glass size shows and unlocks both the custom size and custom
        ' height entries. Each has its own Nothing guard, so a missing one does not stop the other
        ' from being updated.
        If ((winProps.QV149_DoorPanel_GlassSizeAnswer = ("Custom")) = True) Then
            If (winProps.Q150_DoorPanel_CustomDoorGlassSize Is Nothing) = False Then
                winProps.Q150_DoorPanel_CustomDoorGlassSize.Visible = True
                winProps.Q150_DoorPanel_CustomDoorGlassSize.Locked = False

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(49903, "Door Panel", "Custom Door Glass Size", "", SharedLibrary.QAHistoryActions.Visible, "", winProps.oWindow)
                End If
            End If
            If (winProps.Q151_DoorPanel_CustomDoorGlassHeight Is Nothing) = False Then
                winProps.Q151_DoorPanel_CustomDoorGlassHeight.Visible = True
                winProps.Q151_DoorPanel_CustomDoorGlassHeight.Locked = False

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(50004, "Door Panel", "Custom Door Glass Height", "", SharedLibrary.QAHistoryActions.Visible, "", winProps.oWindow)
                End If
            End If
        End If
        ' This makes the entry visible but does not touch Locked. The lock state comes from the
        ' direct-set-option rule that follows.
        If ((winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer = ("Custom")) = True) Then
            If (winProps.Q152_SidelitePanel_SideliteCustomGlassSize Is Nothing) = False Then
                winProps.Q152_SidelitePanel_SideliteCustomGlassSize.Visible = True

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(49905, "Sidelite Panel", "Sidelite Custom Glass Size", "", SharedLibrary.QAHistoryActions.Visible, "", winProps.oWindow)
                End If
            End If
        End If
        ' The gate is the same direct-set-option test used in the rules below. If the
        ' decorative-glass condition was already computed for direct-set-sidelite venting, the
        ' flag is already clear and the call is skipped.
        If ((winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> ("Unanswered")) AndAlso (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> ("Steel Sidelite"))) = True Then
            If winProps.CFNotSet_IsSideliteIsNonCustomDecorativeGlass = True Then
                winProps.CF_IsSideliteIsNonCustomDecorativeGlass = CustomCondition("IsSideliteIsNonCustomDecorativeGlass", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsSideliteIsNonCustomDecorativeGlass = False
            End If
        End If
        ' The condition was computed just above whenever this gate passes, so the value read here
        ' is current. Since this rule runs after the "Custom" size rule, it leaves the entry
        ' visible and locked. Example: size "Custom", option "Wood", condition false ends visible
        ' and locked.
        If (((winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> ("Unanswered")) AndAlso (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> ("Steel Sidelite"))) AndAlso (winProps.CF_IsSideliteIsNonCustomDecorativeGlass = False)) = True Then
            If (winProps.Q152_SidelitePanel_SideliteCustomGlassSize Is Nothing) = False Then
                winProps.Q152_SidelitePanel_SideliteCustomGlassSize.Visible = True
                winProps.Q152_SidelitePanel_SideliteCustomGlassSize.Locked = True

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(65579, "Sidelite Panel", "Sidelite Custom Glass Size", "", SharedLibrary.QAHistoryActions.Visible, "", winProps.oWindow)
                End If
            End If
        End If
        ' As with the custom width, this makes the sidelite custom height visible without changing
        ' its lock state. The next rules may lock it.
        If ((winProps.QV65_SidelitePanel_SideliteGlassSizeAnswer = ("Custom")) = True) Then
            If (winProps.Q153_SidelitePanel_SideliteCustomGlassHeight Is Nothing) = False Then
                winProps.Q153_SidelitePanel_SideliteCustomGlassHeight.Visible = True

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(50005, "Sidelite Panel", "Sidelite Custom Glass Height", "", SharedLibrary.QAHistoryActions.Visible, "", winProps.oWindow)
                End If
            End If
        End If
        ' This has the same gate as the earlier evaluation point, so once that point has run, the
        ' flag is clear here and the cached result is reused.
        If ((winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> ("Unanswered")) AndAlso (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> ("Steel Sidelite"))) = True Then
            If winProps.CFNotSet_IsSideliteIsNonCustomDecorativeGlass = True Then
                winProps.CF_IsSideliteIsNonCustomDecorativeGlass = CustomCondition("IsSideliteIsNonCustomDecorativeGlass", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsSideliteIsNonCustomDecorativeGlass = False
            End If
        End If
        ' This mirrors the custom-width locking rule. It leaves the custom height visible and
        ' locked when the sidelite is not steel, the option is answered, and the decorative-glass
        ' condition is false.
        If (((winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> ("Unanswered")) AndAlso (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> ("Steel Sidelite"))) AndAlso (winProps.CF_IsSideliteIsNonCustomDecorativeGlass = False)) = True Then
            If (winProps.Q153_SidelitePanel_SideliteCustomGlassHeight Is Nothing) = False Then
                winProps.Q153_SidelitePanel_SideliteCustomGlassHeight.Visible = True
                winProps.Q153_SidelitePanel_SideliteCustomGlassHeight.Locked = True

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(65580, "Sidelite Panel", "Sidelite Custom Glass Height", "", SharedLibrary.QAHistoryActions.Visible, "", winProps.oWindow)
                End If
            End If
        End If
        ' The slab width checks form a cascade. The 32 check always runs, 34 runs only if 32 is
        ' false, and 36 runs only if both are false, so evaluation stops at the first width that
        ' holds.
        If winProps.CFNotSet_IsSlabCallWidth32 = True Then
            winProps.CF_IsSlabCallWidth32 = CustomCondition("IsSlabCallWidth32", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
            winProps.CFNotSet_IsSlabCallWidth32 = False
        End If
        ' AndAlso in the later tests reads a width flag only after every earlier width has been
        ' found false, so an uncomputed width flag is never consulted.
        If (winProps.CF_IsSlabCallWidth32 = False) = True Then
            If winProps.CFNotSet_IsSlabCallWidth34 = True Then
                winProps.CF_IsSlabCallWidth34 = CustomCondition("IsSlabCallWidth34", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsSlabCallWidth34 = False
            End If
        End If
        If ((winProps.CF_IsSlabCallWidth32 = False) AndAlso (winProps.CF_IsSlabCallWidth34 = False)) = True Then
            If winProps.CFNotSet_IsSlabCallWidth36 = True Then
                winProps.CF_IsSlabCallWidth36 = CustomCondition("IsSlabCallWidth36", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsSlabCallWidth36 = False
            End If
        End If
        ' The "= False" turns the all-widths-false test into "at least one width matched". The
        ' height check is computed only in that case.
        If ((winProps.CF_IsSlabCallWidth32 = False) AndAlso (winProps.CF_IsSlabCallWidth34 = False) AndAlso (winProps.CF_IsSlabCallWidth36 = False)) = False Then
            If winProps.CFNotSet_IsSlabCallHeight79 = True Then
                winProps.CF_IsSlabCallHeight79 = CustomCondition("IsSlabCallHeight79", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsSlabCallHeight79 = False
            End If
        End If
        ' The OrElse reads the height flag only when some width matched, which is exactly when it
        ' was computed. Example: width 34 true and height 79 false hides the answer, while width
        ' 34 with height 79 true keeps it. No width matching hides it without checking height.
        If (((winProps.CF_IsSlabCallWidth32 = False) AndAlso (winProps.CF_IsSlabCallWidth34 = False) AndAlso (winProps.CF_IsSlabCallWidth36 = False)) OrElse (winProps.CF_IsSlabCallHeight79 = False)) = True Then
            If (winProps.Q57_DoorPanel_GlassSize Is Nothing) = False Then
                winProps.Q57_DoorPanel_GlassSize.Answers.SetVisible(False, "21 5/16 x 15 15/16")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(69739, "Door Panel", "Glass Size", "21 5/16 x 15 15/16", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            ' The same size answer is hidden on the sidelite list under the same condition. Its
            ' own Nothing guard lets the door-side hide proceed even if the sidelite question is
            ' absent.
            If (winProps.Q65_SidelitePanel_SideliteGlassSize Is Nothing) = False Then
                winProps.Q65_SidelitePanel_SideliteGlassSize.Answers.SetVisible(False, "21 5/16 x 15 15/16")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(69748, "Sidelite Panel", "Sidelite Glass Size", "21 5/16 x 15 15/16", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' The same two family values appear again in the broader caming rule below. This earlier
        ' rule still logs its own history entry when both apply.
        If ((winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = ("Bore No Glass")) OrElse (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = ("No Glass"))) = True Then
            If (winProps.Q154_SidelitePanel_SideliteCamingOptions Is Nothing) = False Then
                winProps.Q154_SidelitePanel_SideliteCamingOptions.Visible = False

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(5757, "Sidelite Panel", "Sidelite Caming Options", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' An unanswered door glass family hides the caming options. The next rule does the same
        ' for "No Glass", with a separate history id.
        If ((winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = ("Unanswered")) = True) Then
            If (winProps.Q155_DoorPanel_CamingOptions Is Nothing) = False Then
                winProps.Q155_DoorPanel_CamingOptions.Visible = False

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(5664, "Door Panel", "Caming Options", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' This is the second of the door caming hide rules, covering "No Glass".
        If ((winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = ("No Glass")) = True) Then
            If (winProps.Q155_DoorPanel_CamingOptions Is Nothing) = False Then
                winProps.Q155_DoorPanel_CamingOptions.Visible = False

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(5663, "Door Panel", "Caming Options", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' This is the widest sidelite caming hide rule. Unanswered, both no-glass forms and the
        ' cut-out family all hide the question.
        If (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = ("Unanswered")) _
        OrElse (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = ("No Glass")) _
        OrElse (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = ("Cut Out - No Glass, With Glass Moulding")) _
        OrElse (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = ("Bore No Glass")) Then
            If (winProps.Q154_SidelitePanel_SideliteCamingOptions Is Nothing) = False Then
                winProps.Q154_SidelitePanel_SideliteCamingOptions.Visible = False

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(5758, "Sidelite Panel", "Sidelite Caming Options", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' Together with the two rules above, six door family values hide caming. Only families
        ' outside those strings leave the question as earlier code set it.
        If (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = ("Standard Complete Line")) _
        OrElse (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = ("Bore No Glass")) _
        OrElse (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = ("Cut Out - No Glass, With Glass Moulding")) _
        OrElse (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = ("Standard Quick Ship")) Then
            If (winProps.Q155_DoorPanel_CamingOptions Is Nothing) = False Then
                winProps.Q155_DoorPanel_CamingOptions.Visible = False

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(33727, "Door Panel", "Caming Options", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' This hides sidelite caming for the standard and quick-ship lines as well as the cut-out
        ' and bore families. It is the same list as the door rule, applied to the sidelite family.
        If (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = ("Standard Complete Line")) _
        OrElse (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = ("Cut Out - No Glass, With Glass Moulding")) _
        OrElse (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = ("Bore No Glass")) _
        OrElse (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = ("Standard Quick Ship")) Then
            If (winProps.Q154_SidelitePanel_SideliteCamingOptions Is Nothing) = False Then
                winProps.Q154_SidelitePanel_SideliteCamingOptions.Visible = False

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(33728, "Sidelite Panel", "Sidelite Caming Options", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' The glazing-method tests match "Vent" or "Blind" anywhere in the text, ignoring case,
        ' and the IsNullOrEmpty check guards the IndexOf calls. Example: a method containing
        ' "vent" in lower case still hides the question.
        If (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = ("No Glass")) _
        OrElse (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = ("Unanswered")) _
        OrElse (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = ("Bore No Glass")) _
        OrElse (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = ("Cut Out - No Glass, With Glass Moulding")) _
        OrElse ((String.IsNullOrEmpty(winProps.QV139_DoorPanel_StandardGlazingMethodAnswer) = False) AndAlso (winProps.QV139_DoorPanel_StandardGlazingMethodAnswer.IndexOf("Vent", System.StringComparison.InvariantCultureIgnoreCase) >= 0)) _
        OrElse ((String.IsNullOrEmpty(winProps.QV139_DoorPanel_StandardGlazingMethodAnswer) = False) AndAlso (winProps.QV139_DoorPanel_StandardGlazingMethodAnswer.IndexOf("Blind", System.StringComparison.InvariantCultureIgnoreCase) >= 0)) Then
            If (winProps.Q156_DoorPanel_EnergeticGlass Is Nothing) = False Then
                winProps.Q156_DoorPanel_EnergeticGlass.Visible = False

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(23265, "Door Panel", "Energetic Glass", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' This list is broader than the whole-question rule above. It also hides "Clear" for
        ' "Esta" and "Delta" glazing types, for triple sealed units, and for the half-moon size on
        ' the standard line. The direct triple-sealed comparison needs no null guard because "="
        ' handles Nothing.
        If (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = ("No Glass")) _
        OrElse (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = ("Unanswered")) _
        OrElse (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = ("Bore No Glass")) _
        OrElse (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = ("Cut Out - No Glass, With Glass Moulding")) _
        OrElse ((String.IsNullOrEmpty(winProps.QV139_DoorPanel_StandardGlazingMethodAnswer) = False) AndAlso (winProps.QV139_DoorPanel_StandardGlazingMethodAnswer.IndexOf("Vent", System.StringComparison.InvariantCultureIgnoreCase) >= 0)) _
        OrElse (winProps.QV145_DoorPanel_StandardGlazingTypeAnswer = ("Esta")) _
        OrElse (winProps.QV145_DoorPanel_StandardGlazingTypeAnswer = ("Delta")) _
        OrElse (winProps.QV139_DoorPanel_StandardGlazingMethodAnswer = ("Triple Sealed Unit")) _
        OrElse ((winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = ("Standard Complete Line")) AndAlso (winProps.QV149_DoorPanel_GlassSizeAnswer = ("21 5/8 x 9 3/4 Half Moon"))) Then
            If (winProps.Q156_DoorPanel_EnergeticGlass Is Nothing) = False Then
                winProps.Q156_DoorPanel_EnergeticGlass.Answers.SetVisible(False, "Clear")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(55112, "Door Panel", "Energetic Glass", "Clear", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' The conditions for hiding "Low E/Argon" are a subset of those for "Clear". A "Blind"
        ' glazing method hides the whole question above but is not listed here.
        If (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = ("No Glass")) _
        OrElse (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = ("Unanswered")) _
        OrElse (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = ("Bore No Glass")) _
        OrElse (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = ("Cut Out - No Glass, With Glass Moulding")) _
        OrElse ((String.IsNullOrEmpty(winProps.QV139_DoorPanel_StandardGlazingMethodAnswer) = False) AndAlso (winProps.QV139_DoorPanel_StandardGlazingMethodAnswer.IndexOf("Vent", System.StringComparison.InvariantCultureIgnoreCase) >= 0)) Then
            If (winProps.Q156_DoorPanel_EnergeticGlass Is Nothing) = False Then
                winProps.Q156_DoorPanel_EnergeticGlass.Answers.SetVisible(False, "Low E/Argon")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(55117, "Door Panel", "Energetic Glass", "Low E/Argon", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' The sidelite energetic glass question is hidden for the same four family values used by
        ' the two answer rules below.
        If (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = ("No Glass")) _
        OrElse (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = ("Cut Out - No Glass, With Glass Moulding")) _
        OrElse (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = ("Bore No Glass")) _
        OrElse (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = ("Unanswered")) Then
            If (winProps.Q157_SidelitePanel_SideliteEnergeticGlass Is Nothing) = False Then
                winProps.Q157_SidelitePanel_SideliteEnergeticGlass.Visible = False

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(23269, "Sidelite Panel", "Sidelite Energetic Glass", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' This adds triple sealed sidelite glazing to the family list, so "Clear" can be hidden
        ' even when the whole question stays visible.
        If (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = ("No Glass")) _
        OrElse (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = ("Cut Out - No Glass, With Glass Moulding")) _
        OrElse (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = ("Bore No Glass")) _
        OrElse (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = ("Unanswered")) _
        OrElse (winProps.QV141_SidelitePanel_SideliteStandardGlazingMethodAnswer = ("Triple Sealed Unit")) Then
            If (winProps.Q157_SidelitePanel_SideliteEnergeticGlass Is Nothing) = False Then
                winProps.Q157_SidelitePanel_SideliteEnergeticGlass.Answers.SetVisible(False, "Clear")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(55121, "Sidelite Panel", "Sidelite Energetic Glass", "Clear", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' "Low E/Argon" is hidden only for the four family values, not for triple sealed glazing.
        ' For that method "Clear" is hidden and this answer remains.
        If (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = ("No Glass")) _
        OrElse (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = ("Cut Out - No Glass, With Glass Moulding")) _
        OrElse (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = ("Bore No Glass")) _
        OrElse (winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = ("Unanswered")) Then
            If (winProps.Q157_SidelitePanel_SideliteEnergeticGlass Is Nothing) = False Then
                winProps.Q157_SidelitePanel_SideliteEnergeticGlass.Answers.SetVisible(False, "Low E/Argon")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(55125, "Sidelite Panel", "Sidelite Energetic Glass", "Low E/Argon", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' Glass quantity is hidden only when the door family is unanswered or "No Glass". All
        ' other families leave its visibility untouched in this pass.
        If ((winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = ("Unanswered")) OrElse (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = ("No Glass"))) = True Then
            If (winProps.Q158_DoorPanel_GlassQuantity Is Nothing) = False Then
                winProps.Q158_DoorPanel_GlassQuantity.Visible = False

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    Call SharedLibrary.AddQAScriptHistory(39991, "Door Panel", "Glass Quantity", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub

End Class
