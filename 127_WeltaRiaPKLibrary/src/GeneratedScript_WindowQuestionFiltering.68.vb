' Hides or re-shows whole questions and single answer choices for a door or window unit, based on
' product type, shape and answers already stored on winProps. The one routine first hands off to
' WindowQuestionFiltering_S3 and then applies a fixed series of rules in order. Because of that
' order, a later rule can undo an earlier one for the same answer choice. Each rule checks that
' its question object exists before changing it, and writes a QA script history entry only when
' ParadigmPlusAppConfig.CanViewQAScriptHistory is set. Custom conditions from the base class are
' evaluated lazily and cached on winProps through paired CF_ and CFNotSet_ fields, so each one is
' computed at most once in this routine.
Imports System
Imports WeltaRia.Interface
Imports WeltaRia.ProductCatalogLibrary
Imports System.Web.UI.WebControls
Imports System.Web
Imports WeltaRia.BusinessObjects
Imports WeltaRia.CommonLibrary
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.LegacySharedLibrary
Imports WeltaRia.GlobalLookupsDataAccess

Partial Public Class GeneratedScript_WindowQuestionFiltering
	Inherits WeltaRia.PKLibrary.NonCS_WindowQuestionFiltering

#Region "Window Question Filtering"

    ''' <summary>
    ''' Applies the rules for one window. SourceWindow is used only to build the parameter for each
    ''' CustomCondition call. wrapProps and wsProps are only passed on to
    ''' WindowQuestionFiltering_S3. winProps is both read, for the QV answer values, and modified,
    ''' through the Q question objects and the cached custom-condition fields. Nothing is returned;
    ''' every effect is a change to question visibility, answer visibility or the history log.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
	Private Sub WindowQuestionFiltering_R56116(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
	
		' The test is constant True, so the S3 step always runs, and always before the rules
		' below. Anything S3 sets on the questions touched here can be overridden by those later
		' rules.
		If(True)Then

            ' Runs first. The rules that follow read winProps after this call has returned.
            WindowQuestionFiltering_S3(SourceWindow, wrapProps, winProps, wsProps)

		End If

' Door frames whose glass family answer contains "Trimlite" or "Specialty" anywhere, ignoring
' case, lose the "Low E/Argon" choice. For example, "trimlite fiberglass" matches. The
' IsNullOrEmpty check comes before each IndexOf, so an unset answer just fails the test instead of
' calling IndexOf on Nothing.
If((winProps.iPType = ProductTypes.DoorFrame) AndAlso (Not String.IsNullOrEmpty(winProps.QV123_DoorPanel_DoorGlassFamilyAnswer) AndAlso (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer.IndexOf("Trimlite", StringComparison.InvariantCultureIgnoreCase) >= 0)) OrElse ((winProps.iPType = ProductTypes.DoorFrame) AndAlso (Not String.IsNullOrEmpty(winProps.QV123_DoorPanel_DoorGlassFamilyAnswer) AndAlso (winProps.QV123_DoorPanel_DoorGlassFamilyAnswer.IndexOf("Specialty", StringComparison.InvariantCultureIgnoreCase) >= 0))))Then
' This null guard repeats in every rule. When a question object is absent for this product, the
' rule does nothing and logs nothing.
If Not(winProps.Q156_DoorPanel_EnergeticGlass Is Nothing)Then
winProps.Q156_DoorPanel_EnergeticGlass.Answers.SetVisible(False, "Low E/Argon")
If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
' The history entry is written only after the change has been made and only when the config flag
' allows it. Leaving the entry out has no effect on visibility.
SharedLibrary.AddQAScriptHistory(57176, "Door Panel", "Energetic Glass", "Low E/Argon", SharedLibrary.QAHistoryActions.SetHidden, "", winProps.oWindow)
End If
End If
End If

' Every door frame loses the "Low E" choice on Energetic Glass, whatever its glass family. This is
' broader than the rule above, which hides a different choice.
If(winProps.iPType = ProductTypes.DoorFrame)Then
If Not(winProps.Q156_DoorPanel_EnergeticGlass Is Nothing)Then
winProps.Q156_DoorPanel_EnergeticGlass.Answers.SetVisible(False, "Low E")
If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
SharedLibrary.AddQAScriptHistory(57175, "Door Panel", "Energetic Glass", "Low E", SharedLibrary.QAHistoryActions.SetHidden, "", winProps.oWindow)
End If
End If
End If

' This runs after the door-frame rule, so it wins. For a door frame with "Custom Door Glass", "Low
' E" is first hidden and then shown again. VB's = treats a Nothing string as empty, so an unset
' answer is simply not equal and raises no error.
If(winProps.QV145_DoorPanel_StandardGlazingTypeAnswer = "Custom Door Glass")Then
If Not(winProps.Q156_DoorPanel_EnergeticGlass Is Nothing)Then
winProps.Q156_DoorPanel_EnergeticGlass.Answers.SetVisible(True, "Low E")
If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
SharedLibrary.AddQAScriptHistory(57329, "Door Panel", "Energetic Glass", "Low E", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
End If
End If
End If

' "Low E" on the sidelite question is made visible whenever it is the current sidelite answer. A
' choice that is already selected therefore stays shown even if earlier filtering hid it.
If(winProps.QV358_SidelitePanel_SideliteEnergeticGlassAnswer = "Low E")Then
If Not(winProps.Q157_SidelitePanel_SideliteEnergeticGlass Is Nothing)Then
winProps.Q157_SidelitePanel_SideliteEnergeticGlass.Answers.SetVisible(True, "Low E")
If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
SharedLibrary.AddQAScriptHistory(57330, "Sidelite Panel", "Sidelite Energetic Glass", "Low E", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
End If
End If
End If

' Door frames have the whole latch-plate prep question hidden, rather than a single answer choice.
If(winProps.iPType = ProductTypes.DoorFrame)Then
If Not(winProps.Q236_Hardware_PrepSlabforLatchPlate Is Nothing)Then
winProps.Q236_Hardware_PrepSlabforLatchPlate.Visible = False
If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
SharedLibrary.AddQAScriptHistory(44638, "Hardware", "Prep Slab for Latch Plate", "", SharedLibrary.QAHistoryActions.SetHidden, "", winProps.oWindow)
End If
End If
End If

' The toplite brickmould question is hidden for any non-rectangular shape or any transom material
' other than "Welded PVC". It is also hidden when internal-only options are not shown and the
' brickmould/nail fin answer is "Unanswered" or "None". Example: a rectangle with Welded PVC,
' options flag "No" and answer "None" is hidden; the same unit with options flag "Yes" keeps it.
If((Not(winProps.iShape = WindowTypes.Rectangle) OrElse (Not(winProps.QV27_Frame_TransomFrameMaterialAnswer = "Welded PVC"))) OrElse ((Not(winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") AndAlso (winProps.QV98_Frame_BrickmouldorNailFinAnswer = "Unanswered"))) OrElse ((Not(winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") AndAlso (winProps.QV98_Frame_BrickmouldorNailFinAnswer = "None"))))Then
If Not(winProps.Q359_Frame_PrepTopliteforBrickmould Is Nothing)Then
winProps.Q359_Frame_PrepTopliteforBrickmould.Visible = False
If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
SharedLibrary.AddQAScriptHistory(66463, "Frame", "Prep Toplite for Brickmould", "", SharedLibrary.QAHistoryActions.SetHidden, "", winProps.oWindow)
End If
End If
End If

' Once any real brickmould/nail fin answer exists, the "No" choice is removed. This can act on a
' question that was already hidden above; both changes stay in place.
If((Not(winProps.QV98_Frame_BrickmouldorNailFinAnswer = "Unanswered") AndAlso (Not(winProps.QV98_Frame_BrickmouldorNailFinAnswer = "None"))))Then
If Not(winProps.Q359_Frame_PrepTopliteforBrickmould Is Nothing)Then
winProps.Q359_Frame_PrepTopliteforBrickmould.Answers.SetVisible(False, "No")
If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
SharedLibrary.AddQAScriptHistory(66487, "Frame", "Prep Toplite for Brickmould", "No", SharedLibrary.QAHistoryActions.SetHidden, "", winProps.oWindow)
End If
End If
End If

' This rule tests iBasePType, not iPType. With "Nail Fin Only", the rule above has already hidden
' "No", so this one also hides "Yes", leaving neither choice visible. Non-door base products with
' no brickmould answer and internal options off also lose "Yes".
If(((Not(winProps.iBasePType = ProductTypes.DoorFrame) AndAlso (Not(winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes"))) AndAlso (winProps.QV98_Frame_BrickmouldorNailFinAnswer = "Unanswered")) OrElse ((Not(winProps.iBasePType = ProductTypes.DoorFrame) AndAlso (Not(winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes"))) AndAlso (winProps.QV98_Frame_BrickmouldorNailFinAnswer = "None")) OrElse (winProps.QV98_Frame_BrickmouldorNailFinAnswer = "Nail Fin Only"))Then
If Not(winProps.Q359_Frame_PrepTopliteforBrickmould Is Nothing)Then
winProps.Q359_Frame_PrepTopliteforBrickmould.Answers.SetVisible(False, "Yes")
If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
SharedLibrary.AddQAScriptHistory(66488, "Frame", "Prep Toplite for Brickmould", "Yes", SharedLibrary.QAHistoryActions.SetHidden, "", winProps.oWindow)
End If
End If
End If

' The bottom brickmould prep question is hidden unless the toplite prep answer is exactly "Yes".
' An unset answer compares as empty here, so the question is hidden.
If(Not(winProps.QV360_Frame_PrepTopliteforBrickmouldAnswer = "Yes"))Then
If Not(winProps.Q361_Frame_PrepforBMBottom Is Nothing)Then
winProps.Q361_Frame_PrepforBMBottom.Visible = False
If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
SharedLibrary.AddQAScriptHistory(66475, "Frame", "Prep for BM (Bottom)", "", SharedLibrary.QAHistoryActions.SetHidden, "", winProps.oWindow)
End If
End If
End If

' Builds the test for hiding "No" on the bottom question. The result is (A and hinge door and not
' mulled on bottom) or (A and sliding door and not mulled on bottom). A means internal-only
' options are off and a real brickmould/nail fin answer is present. The chain short-circuits, so a
' custom condition is only computed when a branch actually needs it.
Dim bCondition As Boolean = (Not(winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") AndAlso (Not(winProps.QV98_Frame_BrickmouldorNailFinAnswer = "Unanswered")) AndAlso (Not(winProps.QV98_Frame_BrickmouldorNailFinAnswer = "None")))
If bCondition Then
' This is the lazy cache: compute only while the CFNotSet flag is still True, store the result in
' CF_, then clear the flag. Every later block that checks the same flag reuses the stored value
' instead of calling CustomCondition again.
If winProps.CFNotSet_IsBaseProductHingeDoor Then
winProps.CF_IsBaseProductHingeDoor = CustomCondition("IsBaseProductHingeDoor", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
winProps.CFNotSet_IsBaseProductHingeDoor = False
End If
' This overwrites bCondition instead of combining with it. That is correct only because this line
' runs solely when A was True.
bCondition = winProps.CF_IsBaseProductHingeDoor
End If
If bCondition Then
If winProps.CFNotSet_IsDirectSetMulledOnBottom Then
winProps.CF_IsDirectSetMulledOnBottom = CustomCondition("IsDirectSetMulledOnBottom", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
winProps.CFNotSet_IsDirectSetMulledOnBottom = False
End If
' The mulled result is negated here, so "No" is hidden only for hinge doors that are not directly
' mulled on the bottom.
bCondition = Not winProps.CF_IsDirectSetMulledOnBottom
End If
' The sliding-door branch is tried only when the hinge-door branch failed. A is recomputed because
' bCondition no longer holds it.
If Not bCondition Then
bCondition = (Not(winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") AndAlso (Not(winProps.QV98_Frame_BrickmouldorNailFinAnswer = "Unanswered")) AndAlso (Not(winProps.QV98_Frame_BrickmouldorNailFinAnswer = "None")))
If bCondition Then
If winProps.CFNotSet_IsBaseProductSlidingDoor Then
winProps.CF_IsBaseProductSlidingDoor = CustomCondition("IsBaseProductSlidingDoor", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
winProps.CFNotSet_IsBaseProductSlidingDoor = False
End If
bCondition = winProps.CF_IsBaseProductSlidingDoor
End If
If bCondition Then
If winProps.CFNotSet_IsDirectSetMulledOnBottom Then
winProps.CF_IsDirectSetMulledOnBottom = CustomCondition("IsDirectSetMulledOnBottom", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
winProps.CFNotSet_IsDirectSetMulledOnBottom = False
End If
bCondition = Not winProps.CF_IsDirectSetMulledOnBottom
End If
End If
' If either branch passes, "No" is hidden.
If bCondition Then
If Not(winProps.Q361_Frame_PrepforBMBottom Is Nothing)Then
winProps.Q361_Frame_PrepforBMBottom.Answers.SetVisible(False, "No")
If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
SharedLibrary.AddQAScriptHistory(66483, "Frame", "Prep for BM (Bottom)", "No", SharedLibrary.QAHistoryActions.SetHidden, "", winProps.oWindow)
End If
End If
End If

' The "Yes" test does not check A. It is (hinge door and mulled on bottom) or (sliding door and
' mulled on bottom) or "Nail Fin Only". Example: a hinge door mulled on the bottom with answer
' "Brickmould" and options off fails the "No" test, because it is mulled. It passes this test, so
' only "No" stays visible.
If winProps.CFNotSet_IsBaseProductHingeDoor Then
winProps.CF_IsBaseProductHingeDoor = CustomCondition("IsBaseProductHingeDoor", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
winProps.CFNotSet_IsBaseProductHingeDoor = False
End If
' The hinge-door flag may already be cached from the block above. If it is, CustomCondition is not
' called again.
bCondition = winProps.CF_IsBaseProductHingeDoor
If bCondition Then
If winProps.CFNotSet_IsDirectSetMulledOnBottom Then
winProps.CF_IsDirectSetMulledOnBottom = CustomCondition("IsDirectSetMulledOnBottom", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
winProps.CFNotSet_IsDirectSetMulledOnBottom = False
End If
' The mulled result is not negated here, which is the reverse of the "No" test above.
bCondition = winProps.CF_IsDirectSetMulledOnBottom
End If
' The sliding-door pair is checked only when the hinge-door pair failed.
If Not bCondition Then
If winProps.CFNotSet_IsBaseProductSlidingDoor Then
winProps.CF_IsBaseProductSlidingDoor = CustomCondition("IsBaseProductSlidingDoor", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
winProps.CFNotSet_IsBaseProductSlidingDoor = False
End If
bCondition = winProps.CF_IsBaseProductSlidingDoor
If bCondition Then
If winProps.CFNotSet_IsDirectSetMulledOnBottom Then
winProps.CF_IsDirectSetMulledOnBottom = CustomCondition("IsDirectSetMulledOnBottom", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
winProps.CFNotSet_IsDirectSetMulledOnBottom = False
End If
bCondition = winProps.CF_IsDirectSetMulledOnBottom
End If
End If
' "Nail Fin Only" is the fallback that hides "Yes" whatever the product or mulling state.
If Not bCondition Then
bCondition = (winProps.QV98_Frame_BrickmouldorNailFinAnswer = "Nail Fin Only")
End If
If bCondition Then
If Not(winProps.Q361_Frame_PrepforBMBottom Is Nothing)Then
winProps.Q361_Frame_PrepforBMBottom.Answers.SetVisible(False, "Yes")
If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
SharedLibrary.AddQAScriptHistory(66492, "Frame", "Prep for BM (Bottom)", "Yes", SharedLibrary.QAHistoryActions.SetHidden, "", winProps.oWindow)
End If
End If
End If

' The left, right and top prep questions below follow the same three steps as bottom. First, hide
' the question unless toplite prep is "Yes". Then hide "No" for unmulled hinge or sliding doors.
' Finally, hide "Yes" for mulled ones or for "Nail Fin Only".
If(Not(winProps.QV360_Frame_PrepTopliteforBrickmouldAnswer = "Yes"))Then
If Not(winProps.Q362_Frame_PrepforBMLeft Is Nothing)Then
winProps.Q362_Frame_PrepforBMLeft.Visible = False
If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
SharedLibrary.AddQAScriptHistory(66476, "Frame", "Prep for BM (Left)", "", SharedLibrary.QAHistoryActions.SetHidden, "", winProps.oWindow)
End If
End If
End If

' A fresh assignment, not a carry-over. The value left from the bottom rules must not leak into
' this test.
bCondition = (Not(winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") AndAlso (Not(winProps.QV98_Frame_BrickmouldorNailFinAnswer = "Unanswered")) AndAlso (Not(winProps.QV98_Frame_BrickmouldorNailFinAnswer = "None")))
If bCondition Then
If winProps.CFNotSet_IsBaseProductHingeDoor Then
winProps.CF_IsBaseProductHingeDoor = CustomCondition("IsBaseProductHingeDoor", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
winProps.CFNotSet_IsBaseProductHingeDoor = False
End If
bCondition = winProps.CF_IsBaseProductHingeDoor
End If
If bCondition Then
' The left side uses its own mulled condition and cache pair. The bottom result has no effect
' here.
If winProps.CFNotSet_IsDirectSetMulledOnLeft Then
winProps.CF_IsDirectSetMulledOnLeft = CustomCondition("IsDirectSetMulledOnLeft", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
winProps.CFNotSet_IsDirectSetMulledOnLeft = False
End If
bCondition = Not winProps.CF_IsDirectSetMulledOnLeft
End If
' The same fallback to sliding doors as on the bottom side, with A recomputed.
If Not bCondition Then
bCondition = (Not(winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") AndAlso (Not(winProps.QV98_Frame_BrickmouldorNailFinAnswer = "Unanswered")) AndAlso (Not(winProps.QV98_Frame_BrickmouldorNailFinAnswer = "None")))
If bCondition Then
If winProps.CFNotSet_IsBaseProductSlidingDoor Then
winProps.CF_IsBaseProductSlidingDoor = CustomCondition("IsBaseProductSlidingDoor", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
winProps.CFNotSet_IsBaseProductSlidingDoor = False
End If
bCondition = winProps.CF_IsBaseProductSlidingDoor
End If
If bCondition Then
If winProps.CFNotSet_IsDirectSetMulledOnLeft Then
winProps.CF_IsDirectSetMulledOnLeft = CustomCondition("IsDirectSetMulledOnLeft", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
winProps.CFNotSet_IsDirectSetMulledOnLeft = False
End If
bCondition = Not winProps.CF_IsDirectSetMulledOnLeft
End If
End If
' Hides "No" on the left question. The question object may be present but already hidden by the
' step above; the choice is changed anyway.
If bCondition Then
If Not(winProps.Q362_Frame_PrepforBMLeft Is Nothing)Then
winProps.Q362_Frame_PrepforBMLeft.Answers.SetVisible(False, "No")
If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
SharedLibrary.AddQAScriptHistory(66493, "Frame", "Prep for BM (Left)", "No", SharedLibrary.QAHistoryActions.SetHidden, "", winProps.oWindow)
End If
End If
End If

' By this point the hinge-door value is almost always cached, so this block usually reads winProps
' without calling CustomCondition.
If winProps.CFNotSet_IsBaseProductHingeDoor Then
winProps.CF_IsBaseProductHingeDoor = CustomCondition("IsBaseProductHingeDoor", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
winProps.CFNotSet_IsBaseProductHingeDoor = False
End If
bCondition = winProps.CF_IsBaseProductHingeDoor
If bCondition Then
If winProps.CFNotSet_IsDirectSetMulledOnLeft Then
winProps.CF_IsDirectSetMulledOnLeft = CustomCondition("IsDirectSetMulledOnLeft", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
winProps.CFNotSet_IsDirectSetMulledOnLeft = False
End If
' Not negated. A hinge door mulled on the left loses "Yes" on the left question.
bCondition = winProps.CF_IsDirectSetMulledOnLeft
End If
If Not bCondition Then
If winProps.CFNotSet_IsBaseProductSlidingDoor Then
winProps.CF_IsBaseProductSlidingDoor = CustomCondition("IsBaseProductSlidingDoor", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
winProps.CFNotSet_IsBaseProductSlidingDoor = False
End If
bCondition = winProps.CF_IsBaseProductSlidingDoor
If bCondition Then
If winProps.CFNotSet_IsDirectSetMulledOnLeft Then
winProps.CF_IsDirectSetMulledOnLeft = CustomCondition("IsDirectSetMulledOnLeft", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
winProps.CFNotSet_IsDirectSetMulledOnLeft = False
End If
bCondition = winProps.CF_IsDirectSetMulledOnLeft
End If
End If
' "Nail Fin Only" again hides "Yes" whatever the mulling state.
If Not bCondition Then
bCondition = (winProps.QV98_Frame_BrickmouldorNailFinAnswer = "Nail Fin Only")
End If
If bCondition Then
If Not(winProps.Q362_Frame_PrepforBMLeft Is Nothing)Then
winProps.Q362_Frame_PrepforBMLeft.Answers.SetVisible(False, "Yes")
If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
SharedLibrary.AddQAScriptHistory(66494, "Frame", "Prep for BM (Left)", "Yes", SharedLibrary.QAHistoryActions.SetHidden, "", winProps.oWindow)
End If
End If
End If

' The right side repeats the left pattern with IsDirectSetMulledOnRight and the Q363 question.
If(Not(winProps.QV360_Frame_PrepTopliteforBrickmouldAnswer = "Yes"))Then
If Not(winProps.Q363_Frame_PrepforBMRight Is Nothing)Then
winProps.Q363_Frame_PrepforBMRight.Visible = False
If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
SharedLibrary.AddQAScriptHistory(66477, "Frame", "Prep for BM (Right)", "", SharedLibrary.QAHistoryActions.SetHidden, "", winProps.oWindow)
End If
End If
End If

' Reset bCondition from scratch so that the result from the left side does not affect this test.
bCondition = (Not(winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") AndAlso (Not(winProps.QV98_Frame_BrickmouldorNailFinAnswer = "Unanswered")) AndAlso (Not(winProps.QV98_Frame_BrickmouldorNailFinAnswer = "None")))
If bCondition Then
If winProps.CFNotSet_IsBaseProductHingeDoor Then
winProps.CF_IsBaseProductHingeDoor = CustomCondition("IsBaseProductHingeDoor", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
winProps.CFNotSet_IsBaseProductHingeDoor = False
End If
bCondition = winProps.CF_IsBaseProductHingeDoor
End If
If bCondition Then
' The right-side mulled condition is cached on its own, separate from bottom and left.
If winProps.CFNotSet_IsDirectSetMulledOnRight Then
winProps.CF_IsDirectSetMulledOnRight = CustomCondition("IsDirectSetMulledOnRight", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
winProps.CFNotSet_IsDirectSetMulledOnRight = False
End If
bCondition = Not winProps.CF_IsDirectSetMulledOnRight
End If
' Sliding doors are tried only when the hinge-door branch did not pass.
If Not bCondition Then
bCondition = (Not(winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") AndAlso (Not(winProps.QV98_Frame_BrickmouldorNailFinAnswer = "Unanswered")) AndAlso (Not(winProps.QV98_Frame_BrickmouldorNailFinAnswer = "None")))
If bCondition Then
If winProps.CFNotSet_IsBaseProductSlidingDoor Then
winProps.CF_IsBaseProductSlidingDoor = CustomCondition("IsBaseProductSlidingDoor", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
winProps.CFNotSet_IsBaseProductSlidingDoor = False
End If
bCondition = winProps.CF_IsBaseProductSlidingDoor
End If
If bCondition Then
If winProps.CFNotSet_IsDirectSetMulledOnRight Then
winProps.CF_IsDirectSetMulledOnRight = CustomCondition("IsDirectSetMulledOnRight", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
winProps.CFNotSet_IsDirectSetMulledOnRight = False
End If
bCondition = Not winProps.CF_IsDirectSetMulledOnRight
End If
End If
' Hides "No" on the right question when either unmulled door branch passed.
If bCondition Then
If Not(winProps.Q363_Frame_PrepforBMRight Is Nothing)Then
winProps.Q363_Frame_PrepforBMRight.Answers.SetVisible(False, "No")
If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
SharedLibrary.AddQAScriptHistory(66495, "Frame", "Prep for BM (Right)", "No", SharedLibrary.QAHistoryActions.SetHidden, "", winProps.oWindow)
End If
End If
End If

' This "Yes" test has no "Nail Fin Only" fallback, unlike the bottom and left tests. Here "Yes" is
' hidden only for hinge or sliding doors mulled on the right.
If winProps.CFNotSet_IsBaseProductHingeDoor Then
winProps.CF_IsBaseProductHingeDoor = CustomCondition("IsBaseProductHingeDoor", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
winProps.CFNotSet_IsBaseProductHingeDoor = False
End If
bCondition = winProps.CF_IsBaseProductHingeDoor
If bCondition Then
If winProps.CFNotSet_IsDirectSetMulledOnRight Then
winProps.CF_IsDirectSetMulledOnRight = CustomCondition("IsDirectSetMulledOnRight", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
winProps.CFNotSet_IsDirectSetMulledOnRight = False
End If
bCondition = winProps.CF_IsDirectSetMulledOnRight
End If
' The sliding-door branch is reached only after the hinge-door branch failed.
If Not bCondition Then
If winProps.CFNotSet_IsBaseProductSlidingDoor Then
winProps.CF_IsBaseProductSlidingDoor = CustomCondition("IsBaseProductSlidingDoor", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
winProps.CFNotSet_IsBaseProductSlidingDoor = False
End If
bCondition = winProps.CF_IsBaseProductSlidingDoor
If bCondition Then
If winProps.CFNotSet_IsDirectSetMulledOnRight Then
winProps.CF_IsDirectSetMulledOnRight = CustomCondition("IsDirectSetMulledOnRight", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
winProps.CFNotSet_IsDirectSetMulledOnRight = False
End If
bCondition = winProps.CF_IsDirectSetMulledOnRight
End If
End If
' For a "Nail Fin Only" unit that is not mulled on the right, the right question keeps "Yes"
' visible.
If bCondition Then
If Not(winProps.Q363_Frame_PrepforBMRight Is Nothing)Then
winProps.Q363_Frame_PrepforBMRight.Answers.SetVisible(False, "Yes")
If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
SharedLibrary.AddQAScriptHistory(66496, "Frame", "Prep for BM (Right)", "Yes", SharedLibrary.QAHistoryActions.SetHidden, "", winProps.oWindow)
End If
End If
End If

' The top side repeats the pattern with IsDirectSetMulledOnTop and the Q364 question.
If(Not(winProps.QV360_Frame_PrepTopliteforBrickmouldAnswer = "Yes"))Then
If Not(winProps.Q364_Frame_PrepforBMTop Is Nothing)Then
winProps.Q364_Frame_PrepforBMTop.Visible = False
If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
SharedLibrary.AddQAScriptHistory(66478, "Frame", "Prep for BM (Top)", "", SharedLibrary.QAHistoryActions.SetHidden, "", winProps.oWindow)
End If
End If
End If

' Recompute A because bCondition still holds the right-side result.
bCondition = (Not(winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") AndAlso (Not(winProps.QV98_Frame_BrickmouldorNailFinAnswer = "Unanswered")) AndAlso (Not(winProps.QV98_Frame_BrickmouldorNailFinAnswer = "None")))
If bCondition Then
If winProps.CFNotSet_IsBaseProductHingeDoor Then
winProps.CF_IsBaseProductHingeDoor = CustomCondition("IsBaseProductHingeDoor", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
winProps.CFNotSet_IsBaseProductHingeDoor = False
End If
bCondition = winProps.CF_IsBaseProductHingeDoor
End If
If bCondition Then
' The top mulled condition is cached separately. For a unit where none of the earlier branches
' needed it, it is computed here for the first time.
If winProps.CFNotSet_IsDirectSetMulledOnTop Then
winProps.CF_IsDirectSetMulledOnTop = CustomCondition("IsDirectSetMulledOnTop", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
winProps.CFNotSet_IsDirectSetMulledOnTop = False
End If
bCondition = Not winProps.CF_IsDirectSetMulledOnTop
End If
' Fall back to sliding doors when the hinge-door branch failed.
If Not bCondition Then
bCondition = (Not(winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes") AndAlso (Not(winProps.QV98_Frame_BrickmouldorNailFinAnswer = "Unanswered")) AndAlso (Not(winProps.QV98_Frame_BrickmouldorNailFinAnswer = "None")))
If bCondition Then
If winProps.CFNotSet_IsBaseProductSlidingDoor Then
winProps.CF_IsBaseProductSlidingDoor = CustomCondition("IsBaseProductSlidingDoor", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
winProps.CFNotSet_IsBaseProductSlidingDoor = False
End If
bCondition = winProps.CF_IsBaseProductSlidingDoor
End If
If bCondition Then
If winProps.CFNotSet_IsDirectSetMulledOnTop Then
winProps.CF_IsDirectSetMulledOnTop = CustomCondition("IsDirectSetMulledOnTop", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
winProps.CFNotSet_IsDirectSetMulledOnTop = False
End If
bCondition = Not winProps.CF_IsDirectSetMulledOnTop
End If
End If
' Hides "No" on the top question when either unmulled door branch passed.
If bCondition Then
If Not(winProps.Q364_Frame_PrepforBMTop Is Nothing)Then
winProps.Q364_Frame_PrepforBMTop.Answers.SetVisible(False, "No")
If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
SharedLibrary.AddQAScriptHistory(66497, "Frame", "Prep for BM (Top)", "No", SharedLibrary.QAHistoryActions.SetHidden, "", winProps.oWindow)
End If
End If
End If

' Like the right side, the top "Yes" test has no "Nail Fin Only" fallback. It depends only on door
' type and mulling on top.
If winProps.CFNotSet_IsBaseProductHingeDoor Then
winProps.CF_IsBaseProductHingeDoor = CustomCondition("IsBaseProductHingeDoor", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
winProps.CFNotSet_IsBaseProductHingeDoor = False
End If
bCondition = winProps.CF_IsBaseProductHingeDoor
If bCondition Then
If winProps.CFNotSet_IsDirectSetMulledOnTop Then
winProps.CF_IsDirectSetMulledOnTop = CustomCondition("IsDirectSetMulledOnTop", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
winProps.CFNotSet_IsDirectSetMulledOnTop = False
End If
bCondition = winProps.CF_IsDirectSetMulledOnTop
End If
' Sliding doors are checked only when the hinge-door branch failed.
If Not bCondition Then
If winProps.CFNotSet_IsBaseProductSlidingDoor Then
winProps.CF_IsBaseProductSlidingDoor = CustomCondition("IsBaseProductSlidingDoor", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
winProps.CFNotSet_IsBaseProductSlidingDoor = False
End If
bCondition = winProps.CF_IsBaseProductSlidingDoor
If bCondition Then
If winProps.CFNotSet_IsDirectSetMulledOnTop Then
winProps.CF_IsDirectSetMulledOnTop = CustomCondition("IsDirectSetMulledOnTop", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
winProps.CFNotSet_IsDirectSetMulledOnTop = False
End If
bCondition = winProps.CF_IsDirectSetMulledOnTop
End If
End If
' This is the last rule. Whatever visibility it leaves on the top question is the final state this
' routine produces.
If bCondition Then
If Not(winProps.Q364_Frame_PrepforBMTop Is Nothing)Then
winProps.Q364_Frame_PrepforBMTop.Answers.SetVisible(False, "Yes")
If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
SharedLibrary.AddQAScriptHistory(66498, "Frame", "Prep for BM (Top)", "Yes", SharedLibrary.QAHistoryActions.SetHidden, "", winProps.oWindow)
End If
End If
End If

    End Sub

#End Region

End Class
