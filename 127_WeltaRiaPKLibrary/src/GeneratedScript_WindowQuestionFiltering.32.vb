' Applies one batch of question-filtering rules to a window's questions. Each rule tests the
' window's answers, product type, dimensions or custom conditions, and when the test is true it
' shows, hides or unlocks a question or one of its answer choices. The rules run in a fixed order
' and write straight into the question objects held by winProps, so a later rule overrides an
' earlier one on the same target, as with the post colour questions and the Promo Plus answer.
' Custom conditions are computed through CustomCondition at most once per winProps and cached in
' its CF_ fields, guarded by the CFNotSet_ flags. Each change that is applied is also recorded
' through AddQAScriptHistory when the configuration allows viewing script history.
Imports ZALDETIA.Shared.BuyerUI
Imports ZALDETIA.Shared.BuyerUI.BuyerInterface
Imports ZALDETIA.Shared.BuyerUI.CLEngine.WebClearance
Imports ZALDETIA.Shared.DataConversionInterface
Imports WeltaRia.DAL.DataAccessInterface
Imports WeltaRia.DAL.DatabaseOpExtenderInterface
Imports ZALDETIA.Shared.ImportExportData
Imports ZALDETIA.Shared.ImportExportData.ImportExportInterface
Imports WeltaRia.Interface
Imports PK3.User
Imports PK3.User.Directory
Imports PK3.Shared
Imports PK3.ScreenArtistXMLLib
Imports ZALDETIA.Shared.PDFConversionLibrary
Imports ZALDETIA.Shared
Imports System.Data.OleDb

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

    ''' <summary>
    ''' Runs every rule in sequence against winProps; SourceWindow only feeds the custom-condition
    ''' parameters, and wrapProps and wsProps are not read here. A false condition leaves its target
    ''' untouched, so visibility or answer state set before this call persists, because nothing here
    ''' resets a question to a default. Every action first checks that the question object is not
    ''' Nothing, so a window lacking that question skips both the change and its history entry
    ''' without error.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_S17(SourceWindow As WeltaRia.AWindow, wrapProps As WrapInfo_WNF, winProps As WindowInfo_WNF, wsProps As WindowSetInfo_WNF)

        ' Shared by all rules and overwritten by each one; it only accumulates across steps inside
        ' the OrElse-style chains further down, where each step runs while it is still False.
        Dim bDoAction As Boolean
        'Q247_ColorFinish_ExteriorPostColor Show
        'Q247_ExteriorPostColor Show
        bDoAction = winProps.QV246_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors"
        ' Shows the exterior post colour question only when the exterior paint answer is exactly
        ' that text; any other answer, including an unanswered one, leaves the question as it was.
        ' The hide rule further down can undo this for single glass doors.
        If (bDoAction) Then
            If (Not winProps.Q247_ColorFinish_ExteriorPostColor Is Nothing) Then
                winProps.Q247_ColorFinish_ExteriorPostColor.Visible = True

                ' History is written only after the change is made and only when the config flag
                ' allows it; the arguments are the rule's id, the section and question labels, an
                ' empty answer text, the action and the window.
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(14390, "Color / Finish", "Exterior Post Color", _
                                    "", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If
        'Q249_ColorFinish_InteriorPostColor Show
        'Q249_InteriorPostColor Show
        bDoAction = winProps.QV248_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors"
        ' Mirror of the exterior rule for the interior post colour question, keyed on the interior
        ' paint answer; it too can be reversed by the later hide rule on the same product test.
        If (bDoAction) Then
            If (Not winProps.Q249_ColorFinish_InteriorPostColor Is Nothing) Then
                winProps.Q249_ColorFinish_InteriorPostColor.Visible = True

                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(14391, "Color / Finish", "Interior Post Color", _
                                    "", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If
        'Q247_ColorFinish_ExteriorPostColor Hide
        'Q247_ExteriorPostColor Hide
        bDoAction = winProps.iBasePType = ProductTypes.GlassDoor AndAlso winProps.iPConf = ProductConfigurations.Single
        ' Runs after the show rule, so for a single glass door the exterior post colour question
        ' ends hidden even when the exterior is painted different colours; moving this rule above
        ' the show rule would flip that outcome.
        If (bDoAction) Then
            If (Not winProps.Q247_ColorFinish_ExteriorPostColor Is Nothing) Then
                winProps.Q247_ColorFinish_ExteriorPostColor.Visible = False

                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(22054, "Color / Finish", "Exterior Post Color", _
                                    "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        'Q250_ColorFinish_ExteriorGlassMouldingPaintColors Hide
        'Q250__ExteriorGlassMouldingPaintColors Hide
        bDoAction = (winProps.iPType <> ProductTypes.GlassFactorySash AndAlso winProps.QV123_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass") OrElse (winProps.iPType = ProductTypes.GlassFactorySash AndAlso winProps.QV66_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass")
        ' The product type picks which glass answer decides: for any type other than
        ' GlassFactorySash the door glass family is checked, for GlassFactorySash the sidelite
        ' glass family. For example, a GlassFactorySash whose door glass is "Bore No Glass" but
        ' whose sidelite glass is not keeps the moulding colour question visible.
        If (bDoAction) Then
            If (Not winProps.Q250_ColorFinish_ExteriorGlassMouldingPaintColors Is Nothing) Then
                winProps.Q250_ColorFinish_ExteriorGlassMouldingPaintColors.Visible = False

                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(28311, "Color / Finish", "Exterior Glass Moulding Paint Colors", _
                                    "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        'Q249_ColorFinish_InteriorPostColor Hide
        'Q249_InteriorPostColor Hide
        bDoAction = winProps.iBasePType = ProductTypes.GlassDoor AndAlso winProps.iPConf = ProductConfigurations.Single
        ' Same single glass door test as the exterior hide rule, and placed after the interior
        ' show rule for the same reason, so the hide wins whenever both conditions hold.
        If (bDoAction) Then
            If (Not winProps.Q249_ColorFinish_InteriorPostColor Is Nothing) Then
                winProps.Q249_ColorFinish_InteriorPostColor.Visible = False

                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(22052, "Color / Finish", "Interior Post Color", _
                                    "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        'Q251_ColorFinish_BrickmouldPaintColors Show
        'Q251_BrickmouldPaintColors Show
        bDoAction = winProps.QV51_UnitType_SwingOrientationAnswer = "Inswing" AndAlso (winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "Unanswered") AndAlso (winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "None") AndAlso (winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, Ext Sill 1 1/4""") AndAlso (winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only") AndAlso (winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "2"" Wood Brickmould") AndAlso (winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, 1 1/2""") AndAlso winProps.QV246_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" OrElse (winProps.QV51_UnitType_SwingOrientationAnswer = "Outswing" AndAlso (winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "Unanswered") AndAlso (winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only") AndAlso (winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, Ext Sill 1 1/4""") AndAlso (winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "None") AndAlso (winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "2"" Wood Brickmould") AndAlso (winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, 1 1/2""") AndAlso (winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "Contour Wood Brickmould 2""") AndAlso winProps.QV248_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors")
        ' AndAlso binds tighter than OrElse, so the condition above is two groups: Inswing with an
        ' allowed brickmould and the exterior painted different colours, or Outswing with an
        ' allowed brickmould and the interior painted different colours. Only the Outswing group
        ' also excludes the contour brickmould; with "Contour Wood Brickmould 2"" and matching
        ' paint answers, Inswing shows the question and Outswing does not. The doubled quotes in
        ' the literals stand for one inch-mark character.
        If (bDoAction) Then
            If (Not winProps.Q251_ColorFinish_BrickmouldPaintColors Is Nothing) Then
                winProps.Q251_ColorFinish_BrickmouldPaintColors.Visible = True
                ' Only this rule touches Locked; when shown the question is also unlocked so it
                ' can be answered, and no rule in this method locks it again.
                winProps.Q251_ColorFinish_BrickmouldPaintColors.Locked = False
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(34302, "Color / Finish", "Brickmould Paint Colors", _
                                    "", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If
        'Q251_ColorFinish_BrickmouldPaintColors HideAnswer
        'Q251_BrickmouldPaintColors HideAnswer
        'Q251_ColorFinish_BrickmouldPaintColors Answer.Invisible Primed 
        'Q251_BrickmouldPaintColors Answer.Invisible Primed 
        bDoAction = winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, Ext Sill 1 1/4""" AndAlso (winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "2"" Wood Brickmould")
        ' Primed is hidden for every brickmould answer except the two listed, so "Unanswered",
        ' "None" and "Nail Fin Only" all hide it, while "2"" Wood Brickmould" leaves Primed as it
        ' was. This is independent of whether the show rule above fired.
        If (bDoAction) Then
            If (Not winProps.Q251_ColorFinish_BrickmouldPaintColors Is Nothing) Then
                ' SetVisible works on the single named answer choice; the question itself keeps
                ' its current visibility.
                winProps.Q251_ColorFinish_BrickmouldPaintColors.Answers.SetVisible(False, "Primed")

                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(59007, "Color / Finish", "Brickmould Paint Colors", _
                                    "Primed", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' Lazy cache: the first time this condition is needed for this winProps it is evaluated
        ' through CustomCondition and stored, and clearing the flag makes every later use in this
        ' method, or in later calls with the same winProps, read the stored value instead of
        ' evaluating again.
        If (winProps.CFNotSet_IsDev) Then
            winProps.CF_IsDev = Me.CustomCondition("IsDev", New CustomWindowQuestionFilterConditionParam(SourceWindow))
            winProps.CFNotSet_IsDev = False
        End If
        ' Start of an OR chain: the dev condition or an internal-only options answer of "Yes"
        ' makes the chain true at once. Each block that follows runs only while bDoAction is still
        ' False, so once one client condition is true the remaining ones are never evaluated and
        ' their CFNotSet_ flags stay set for later rules. For example, with CF_IsDev False, a "No"
        ' answer and IsClientIDH1716 true, the chain stops after the second step.
        bDoAction = winProps.CF_IsDev OrElse winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes"
        If (bDoAction = False) Then
            ' Same cache-then-test pattern as above; every remaining block in this chain differs
            ' only in which condition name and cached field it uses.
            If (winProps.CFNotSet_IsClientIDH1716) Then
                winProps.CF_IsClientIDH1716 = Me.CustomCondition("IsClientIDH1716", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientIDH1716 = False
            End If
            bDoAction = winProps.CF_IsClientIDH1716
        End If
        If (bDoAction = False) Then
            If (winProps.CFNotSet_IsClientIDG1494) Then
                winProps.CF_IsClientIDG1494 = Me.CustomCondition("IsClientIDG1494", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientIDG1494 = False
            End If
            bDoAction = winProps.CF_IsClientIDG1494
        End If
        If (bDoAction = False) Then
            If (winProps.CFNotSet_IsClientIDM2525) Then
                winProps.CF_IsClientIDM2525 = Me.CustomCondition("IsClientIDM2525", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientIDM2525 = False
            End If
            bDoAction = winProps.CF_IsClientIDM2525
        End If
        If (bDoAction = False) Then
            If (winProps.CFNotSet_IsClientIDV1047) Then
                winProps.CF_IsClientIDV1047 = Me.CustomCondition("IsClientIDV1047", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientIDV1047 = False
            End If
            bDoAction = winProps.CF_IsClientIDV1047
        End If
        If (bDoAction = False) Then
            If (winProps.CFNotSet_IsClientIDL1509) Then
                winProps.CF_IsClientIDL1509 = Me.CustomCondition("IsClientIDL1509", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientIDL1509 = False
            End If
            bDoAction = winProps.CF_IsClientIDL1509
        End If
        If (bDoAction = False) Then
            If (winProps.CFNotSet_IsClientIDA2040) Then
                winProps.CF_IsClientIDA2040 = Me.CustomCondition("IsClientIDA2040", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientIDA2040 = False
            End If
            bDoAction = winProps.CF_IsClientIDA2040
        End If
        If (bDoAction = False) Then
            If (winProps.CFNotSet_IsClientIDS0000) Then
                winProps.CF_IsClientIDS0000 = Me.CustomCondition("IsClientIDS0000", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientIDS0000 = False
            End If
            bDoAction = winProps.CF_IsClientIDS0000
        End If
        If (bDoAction = False) Then
            If (winProps.CFNotSet_IsClientIDS0002) Then
                winProps.CF_IsClientIDS0002 = Me.CustomCondition("IsClientIDS0002", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientIDS0002 = False
            End If
            bDoAction = winProps.CF_IsClientIDS0002
        End If
        If (bDoAction = False) Then
            If (winProps.CFNotSet_IsClientIDC1450) Then
                winProps.CF_IsClientIDC1450 = Me.CustomCondition("IsClientIDC1450", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientIDC1450 = False
            End If
            bDoAction = winProps.CF_IsClientIDC1450
        End If
        If (bDoAction = False) Then
            If (winProps.CFNotSet_IsClientIDS1446) Then
                winProps.CF_IsClientIDS1446 = Me.CustomCondition("IsClientIDS1446", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientIDS1446 = False
            End If
            bDoAction = winProps.CF_IsClientIDS1446
        End If
        If (bDoAction = False) Then
            If (winProps.CFNotSet_IsClientIDS1447) Then
                winProps.CF_IsClientIDS1447 = Me.CustomCondition("IsClientIDS1447", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientIDS1447 = False
            End If
            bDoAction = winProps.CF_IsClientIDS1447
        End If
        If (bDoAction = False) Then
            If (winProps.CFNotSet_IsClientIDA1060) Then
                winProps.CF_IsClientIDA1060 = Me.CustomCondition("IsClientIDA1060", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientIDA1060 = False
            End If
            bDoAction = winProps.CF_IsClientIDA1060
        End If
        If (bDoAction = False) Then
            If (winProps.CFNotSet_IsClientIDW1212) Then
                winProps.CF_IsClientIDW1212 = Me.CustomCondition("IsClientIDW1212", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientIDW1212 = False
            End If
            bDoAction = winProps.CF_IsClientIDW1212
        End If
        If (bDoAction = False) Then
            If (winProps.CFNotSet_IsClientIDC4201) Then
                winProps.CF_IsClientIDC4201 = Me.CustomCondition("IsClientIDC4201", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientIDC4201 = False
            End If
            bDoAction = winProps.CF_IsClientIDC4201
        End If
        If (bDoAction = False) Then
            If (winProps.CFNotSet_IsClientIDB1075) Then
                winProps.CF_IsClientIDB1075 = Me.CustomCondition("IsClientIDB1075", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientIDB1075 = False
            End If
            bDoAction = winProps.CF_IsClientIDB1075
        End If
        If (bDoAction = False) Then
            If (winProps.CFNotSet_IsClientIDA3070) Then
                winProps.CF_IsClientIDA3070 = Me.CustomCondition("IsClientIDA3070", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientIDA3070 = False
            End If
            bDoAction = winProps.CF_IsClientIDA3070
        End If
        If (bDoAction = False) Then
            If (winProps.CFNotSet_IsClientIDA3071) Then
                winProps.CF_IsClientIDA3071 = Me.CustomCondition("IsClientIDA3071", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientIDA3071 = False
            End If
            bDoAction = winProps.CF_IsClientIDA3071
        End If
        If (bDoAction = False) Then
            If (winProps.CFNotSet_IsClientIDA3072) Then
                winProps.CF_IsClientIDA3072 = Me.CustomCondition("IsClientIDA3072", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientIDA3072 = False
            End If
            bDoAction = winProps.CF_IsClientIDA3072
        End If
        If (bDoAction = False) Then
            If (winProps.CFNotSet_IsClientIDA3073) Then
                winProps.CF_IsClientIDA3073 = Me.CustomCondition("IsClientIDA3073", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientIDA3073 = False
            End If
            bDoAction = winProps.CF_IsClientIDA3073
        End If
        If (bDoAction = False) Then
            If (winProps.CFNotSet_IsClientIDA3074) Then
                winProps.CF_IsClientIDA3074 = Me.CustomCondition("IsClientIDA3074", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientIDA3074 = False
            End If
            bDoAction = winProps.CF_IsClientIDA3074
        End If
        If (bDoAction = False) Then
            If (winProps.CFNotSet_IsClientIDA3075) Then
                winProps.CF_IsClientIDA3075 = Me.CustomCondition("IsClientIDA3075", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientIDA3075 = False
            End If
            bDoAction = winProps.CF_IsClientIDA3075
        End If
        If (bDoAction = False) Then
            If (winProps.CFNotSet_IsClientIDA3076) Then
                winProps.CF_IsClientIDA3076 = Me.CustomCondition("IsClientIDA3076", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientIDA3076 = False
            End If
            bDoAction = winProps.CF_IsClientIDA3076
        End If
        If (bDoAction = False) Then
            If (winProps.CFNotSet_IsClientIDN3390) Then
                winProps.CF_IsClientIDN3390 = Me.CustomCondition("IsClientIDN3390", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientIDN3390 = False
            End If
            bDoAction = winProps.CF_IsClientIDN3390
        End If
        ' Shows Promo Plus when any step in the chain above was true. Several later rules in this
        ' method can hide it again during the same call, so it stays visible only if none of them
        ' fire.
        If (bDoAction) Then
            If (Not winProps.Q10_UnitType_CommodityDoor Is Nothing) Then
                ' This is the only rule here that makes an answer choice visible; every later rule
                ' on this question only hides choices.
                winProps.Q10_UnitType_CommodityDoor.Answers.SetVisible(True, "Promo Plus")

                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(65751, "Unit Type", "Commodity Door", _
                                    "Promo Plus", SharedLibrary.QAHistoryActions.Show, "", winProps.oWindow)
                End If
            End If
        End If
        ' Second OR chain, built from slab call width conditions; if any one of them is true,
        ' Promo Plus is hidden, overriding the show just above.
        If (winProps.CFNotSet_IsSlabCallWidth28) Then
            winProps.CF_IsSlabCallWidth28 = Me.CustomCondition("IsSlabCallWidth28", New CustomWindowQuestionFilterConditionParam(SourceWindow))
            winProps.CFNotSet_IsSlabCallWidth28 = False
        End If
        bDoAction = winProps.CF_IsSlabCallWidth28
        If (bDoAction = False) Then
            If (winProps.CFNotSet_IsSlabCallWidth24) Then
                winProps.CF_IsSlabCallWidth24 = Me.CustomCondition("IsSlabCallWidth24", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsSlabCallWidth24 = False
            End If
            bDoAction = winProps.CF_IsSlabCallWidth24
        End If
        If (bDoAction = False) Then
            If (winProps.CFNotSet_IsSlabCallWidth42) Then
                winProps.CF_IsSlabCallWidth42 = Me.CustomCondition("IsSlabCallWidth42", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsSlabCallWidth42 = False
            End If
            bDoAction = winProps.CF_IsSlabCallWidth42
        End If
        If (bDoAction = False) Then
            If (winProps.CFNotSet_IsSlabCallWidth29) Then
                winProps.CF_IsSlabCallWidth29 = Me.CustomCondition("IsSlabCallWidth29", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsSlabCallWidth29 = False
            End If
            bDoAction = winProps.CF_IsSlabCallWidth29
        End If
        If (bDoAction = False) Then
            If (winProps.CFNotSet_IsSlabCallWidth35) Then
                winProps.CF_IsSlabCallWidth35 = Me.CustomCondition("IsSlabCallWidth35", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsSlabCallWidth35 = False
            End If
            bDoAction = winProps.CF_IsSlabCallWidth35
        End If
        ' Repeats the IsSlabCallWidth24 step; the flag was already cleared two steps earlier, so
        ' this reads the cached value without a second CustomCondition call.
        If (bDoAction = False) Then
            If (winProps.CFNotSet_IsSlabCallWidth24) Then
                winProps.CF_IsSlabCallWidth24 = Me.CustomCondition("IsSlabCallWidth24", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsSlabCallWidth24 = False
            End If
            bDoAction = winProps.CF_IsSlabCallWidth24
        End If
        If (bDoAction = False) Then
            If (winProps.CFNotSet_IsSlabCallWidth33) Then
                winProps.CF_IsSlabCallWidth33 = Me.CustomCondition("IsSlabCallWidth33", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsSlabCallWidth33 = False
            End If
            bDoAction = winProps.CF_IsSlabCallWidth33
        End If
        ' Reached with bDoAction True as soon as any width condition matched; conditions after the
        ' first match were skipped and remain uncached.
        If (bDoAction) Then
            If (Not winProps.Q10_UnitType_CommodityDoor Is Nothing) Then
                winProps.Q10_UnitType_CommodityDoor.Answers.SetVisible(False, "Promo Plus")

                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(65742, "Unit Type", "Commodity Door", _
                                    "Promo Plus", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' A single custom condition hides both the Commodity Door and Promo Plus answers; each
        ' hide has its own null check and its own history entry.
        If (winProps.CFNotSet_IsClientH2015) Then
            winProps.CF_IsClientH2015 = Me.CustomCondition("IsClientH2015", New CustomWindowQuestionFilterConditionParam(SourceWindow))
            winProps.CFNotSet_IsClientH2015 = False
        End If
        bDoAction = winProps.CF_IsClientH2015
        If (bDoAction) Then
            If (Not winProps.Q10_UnitType_CommodityDoor Is Nothing) Then
                winProps.Q10_UnitType_CommodityDoor.Answers.SetVisible(False, "Commodity Door")

                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(74740, "Unit Type", "Commodity Door", _
                                    "Commodity Door", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q10_UnitType_CommodityDoor Is Nothing) Then
                winProps.Q10_UnitType_CommodityDoor.Answers.SetVisible(False, "Promo Plus")

                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(74747, "Unit Type", "Commodity Door", _
                                    "Promo Plus", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' Casing and fixed window product types lose both answer choices, whatever the client or
        ' width chains decided earlier.
        bDoAction = winProps.iPType = ProductTypes.GlassCasing OrElse winProps.iPType = ProductTypes.GlassFixedWindow
        If (bDoAction) Then
            If (Not winProps.Q10_UnitType_CommodityDoor Is Nothing) Then
                winProps.Q10_UnitType_CommodityDoor.Answers.SetVisible(False, "Commodity Door")

                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(33966, "Unit Type", "Commodity Door", _
                                    "Commodity Door", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q10_UnitType_CommodityDoor Is Nothing) Then
                winProps.Q10_UnitType_CommodityDoor.Answers.SetVisible(False, "Promo Plus")

                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(66091, "Unit Type", "Commodity Door", _
                                    "Promo Plus", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' The test is strictly below -1, so a call height of -1 or 0 does not trigger it, while -2
        ' does. This rule hides only the Commodity Door choice; Promo Plus for the same case is
        ' handled by the next rule.
        bDoAction = winProps.DV45_CallHeightValue < -1
        If (bDoAction) Then
            If (Not winProps.Q10_UnitType_CommodityDoor Is Nothing) Then
                winProps.Q10_UnitType_CommodityDoor.Answers.SetVisible(False, "Commodity Door")

                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(60607, "Unit Type", "Commodity Door", _
                                    "Commodity Door", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' Parses as (call height below -1 and panel height above 0 and below 74.375) or (call
        ' height below -1 and panel height above 79). With call height -2, a panel height of 80 or
        ' 70 hides Promo Plus, while 76 or 0 leaves it alone. The F suffix makes 74.375 a Single
        ' literal.
        bDoAction = winProps.DV45_CallHeightValue < -1 AndAlso winProps.DV62_PanelHeightValue < 74.375F AndAlso winProps.DV62_PanelHeightValue > 0 OrElse winProps.DV45_CallHeightValue < -1 AndAlso winProps.DV62_PanelHeightValue > 79
        If (bDoAction) Then
            If (Not winProps.Q10_UnitType_CommodityDoor Is Nothing) Then
                winProps.Q10_UnitType_CommodityDoor.Answers.SetVisible(False, "Promo Plus")

                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(65749, "Unit Type", "Commodity Door", _
                                    "Promo Plus", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' Any slab material answer of exactly "Fiberglass" hides Promo Plus, overriding a show
        ' from the client chain.
        bDoAction = winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass"
        If (bDoAction) Then
            If (Not winProps.Q10_UnitType_CommodityDoor Is Nothing) Then
                winProps.Q10_UnitType_CommodityDoor.Answers.SetVisible(False, "Promo Plus")

                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(66098, "Unit Type", "Commodity Door", _
                                    "Promo Plus", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' Same strict below -1 test as the call height rule, applied to call width; unlike the
        ' height rule it hides both answer choices at once.
        bDoAction = winProps.DV43_CallWidthValue < -1
        If (bDoAction) Then
            If (Not winProps.Q10_UnitType_CommodityDoor Is Nothing) Then
                winProps.Q10_UnitType_CommodityDoor.Answers.SetVisible(False, "Commodity Door")

                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(60608, "Unit Type", "Commodity Door", _
                                    "Commodity Door", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q10_UnitType_CommodityDoor Is Nothing) Then
                winProps.Q10_UnitType_CommodityDoor.Answers.SetVisible(False, "Promo Plus")

                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(65750, "Unit Type", "Commodity Door", _
                                    "Promo Plus", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' All three tests must hold: the base product type must be GlassSlideWindow while the
        ' product type itself is neither of the two excluded types; only the Commodity Door choice
        ' is hidden.
        bDoAction = winProps.iPType <> ProductTypes.GlassOutletandLightSwitch AndAlso winProps.iPType <> ProductTypes.SnapGridDoor AndAlso winProps.iBasePType = ProductTypes.GlassSlideWindow
        If (bDoAction) Then
            If (Not winProps.Q10_UnitType_CommodityDoor Is Nothing) Then
                winProps.Q10_UnitType_CommodityDoor.Answers.SetVisible(False, "Commodity Door")

                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(65767, "Unit Type", "Commodity Door", _
                                    "Commodity Door", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
        ' The range is open at both ends, so a frame height of 77.5 hides both choices while
        ' exactly 78 or 0 leaves them untouched; the zero check keeps a frame height of 0 from
        ' triggering this rule.
        bDoAction = winProps.DV16_FrameHeightValue < 78 AndAlso winProps.DV16_FrameHeightValue > 0
        If (bDoAction) Then
            If (Not winProps.Q10_UnitType_CommodityDoor Is Nothing) Then
                winProps.Q10_UnitType_CommodityDoor.Answers.SetVisible(False, "Commodity Door")

                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(49772, "Unit Type", "Commodity Door", _
                                    "Commodity Door", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            If (Not winProps.Q10_UnitType_CommodityDoor Is Nothing) Then
                winProps.Q10_UnitType_CommodityDoor.Answers.SetVisible(False, "Promo Plus")

                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(66092, "Unit Type", "Commodity Door", _
                                    "Promo Plus", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub
End Class
