' Narrows the frame questions offered for a window: each rule reads answers already held on
' winProps and hides single answers (Answers.SetVisible False) or whole questions (Visible =
' False) of the multipurpose moulding, brickmould-or-nail-fin and brickmould installation
' questions. Every hide is skipped when that question object is Nothing, and when
' ParadigmPlusAppConfig.CanViewQAScriptHistory is on it is also logged through
' SharedLibrary.AddQAScriptHistory with a numeric ID, group, question and answer text. Custom
' conditions come from the base class's CustomCondition and are cached on winProps through paired
' CFNotSet_/CF_ fields, so each is computed at most once per winProps. R56120 hides its own
' brickmould answers first and then hands off to R65613, R65602 and R66429.
Imports WeltaRia.BaseClasses
Imports WeltaRia.Interface
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.BusinessLayer
Imports ZALDETIA.Utility
Imports WeltaRia.CommonLibrary
Imports WeltaRia.Operators


Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

#Region "Update QA Filters"

#Region " Rule 61951: Vinyl - Filter out Wood Extension "

''' <summary>
''' Rules on the exterior frame material and the internal-options flag; all three checks are
''' independent, so more than one can hide answers on the same call.
''' </summary>
<JitInPKCaching()> _
Private Sub WindowQuestionFiltering_R61951(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)

    ' Only an exact match on "Aluminum Capped Outside" hides "No Door Stopper"; any other material
    ' leaves it visible.
    If winProps.QV68_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside" Then
        If Not winProps.Q85_Frame_PVCMultipurposemoulding Is Nothing Then
            winProps.Q85_Frame_PVCMultipurposemoulding.Answers.SetVisible(False, "No Door Stopper")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(61952, "Frame", "PVC Multipurpose moulding", "No Door Stopper", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
    End If

    ' For "PVC" or the fibreglass skin material, both "No Multipurpose Moulding" and "Aluminum
    ' Capping Clip" are hidden; each is logged with its own ID.
    If winProps.QV68_Frame_ExteriorFrameMaterialAnswer = "PVC" OrElse winProps.QV68_Frame_ExteriorFrameMaterialAnswer = "Mastergrain Fiberglass Skin" Then
        If Not winProps.Q85_Frame_PVCMultipurposemoulding Is Nothing Then
            winProps.Q85_Frame_PVCMultipurposemoulding.Answers.SetVisible(False, "No Multipurpose Moulding")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(62199, "Frame", "PVC Multipurpose moulding", "No Multipurpose Moulding", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If

        If Not winProps.Q85_Frame_PVCMultipurposemoulding Is Nothing Then
            winProps.Q85_Frame_PVCMultipurposemoulding.Answers.SetVisible(False, "Aluminum Capping Clip")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(86220, "Frame", "PVC Multipurpose moulding", "Aluminum Capping Clip", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
    End If

    ' Uses "<> Yes", so an "Unanswered" or "No" value for the internal-only options question also
    ' hides the two-step installation moulding.
    If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" Then
        If Not winProps.Q85_Frame_PVCMultipurposemoulding Is Nothing Then
            winProps.Q85_Frame_PVCMultipurposemoulding.Answers.SetVisible(False, "Two Steps PVC Installation moulding with WS guard")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(88172, "Frame", "PVC Multipurpose moulding", "Two Steps PVC Installation moulding with WS guard", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
    End If

End Sub

#End Region 'IDS_RULE_61951

#Region " Rule 61954: Vinyl - Filter out Vertical Snap-Lock stop"
''' <summary>
''' Repeats the material checks of R61951 with different history IDs, then always hides two more
''' moulding answers.
''' </summary>
<JitInPKCaching()> _
Private Sub WindowQuestionFiltering_R61954(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)

    If winProps.QV68_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside" Then
        If Not winProps.Q85_Frame_PVCMultipurposemoulding Is Nothing Then
            winProps.Q85_Frame_PVCMultipurposemoulding.Answers.SetVisible(False, "No Door Stopper")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(62201, "Frame", "PVC Multipurpose moulding", "No Door Stopper", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
    End If

    If winProps.QV68_Frame_ExteriorFrameMaterialAnswer = "PVC" OrElse winProps.QV68_Frame_ExteriorFrameMaterialAnswer = "Mastergrain Fiberglass Skin" Then
        If Not winProps.Q85_Frame_PVCMultipurposemoulding Is Nothing Then
            winProps.Q85_Frame_PVCMultipurposemoulding.Answers.SetVisible(False, "No Multipurpose Moulding")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(62189, "Frame", "PVC Multipurpose moulding", "No Multipurpose Moulding", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If

        If Not winProps.Q85_Frame_PVCMultipurposemoulding Is Nothing Then
            winProps.Q85_Frame_PVCMultipurposemoulding.Answers.SetVisible(False, "Aluminum Capping Clip")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(86221, "Frame", "PVC Multipurpose moulding", "Aluminum Capping Clip", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
    End If

    ' The constant is True, so this block runs on every call whatever the window's answers are.
    Const CF2038_PVCWINDOW = True
    If CF2038_PVCWINDOW Then

        If Not winProps.Q85_Frame_PVCMultipurposemoulding Is Nothing Then
            winProps.Q85_Frame_PVCMultipurposemoulding.Answers.SetVisible(False, "PVC Multipurpose moulding")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(41483, "Frame", "PVC Multipurpose moulding", "PVC Multipurpose moulding", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If

        If Not winProps.Q85_Frame_PVCMultipurposemoulding Is Nothing Then
            winProps.Q85_Frame_PVCMultipurposemoulding.Answers.SetVisible(False, "Two Steps PVC Installation moulding with WS guard")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(41482, "Frame", "PVC Multipurpose moulding", "Two Steps PVC Installation moulding with WS guard", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
    End If

End Sub

#End Region 'IDS_RULE_61954

#Region " Rule 56120: Filtering out self adhesive in Vinyl  "
''' <summary>
''' Hides two 1 1/4" brickmould answers unconditionally, dispatches to R65613 or R65602 on the
''' welded-PVC condition, to R66429 on wood frame and swing combinations, then filters the
''' brickmould installation question.
''' </summary>
<JitInPKCaching()> _
Private Sub WindowQuestionFiltering_R56120(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)

    ' Constant True, so the two brickmould answers below are hidden on every call before any
    ' nested rule runs.
    Const CF565_ING21INSTALL = True


    If CF565_ING21INSTALL Then
        If Not winProps.Q94_Frame_BrickmouldorNailFin Is Nothing Then
            winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Capped Wood Brickmould, Ext Sill 1 1/4""")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(65606, "Frame", "Brickmould or Nail Fin", "PVC Capped Wood Brickmould, Ext Sill 1 1/4""", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If

        If Not winProps.Q94_Frame_BrickmouldorNailFin Is Nothing Then
            winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Wood Brickmould, Ext Sill 1 1/4""")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(65608, "Frame", "Brickmould or Nail Fin", "Wood Brickmould, Ext Sill 1 1/4""", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
    End If


    ' Lazy evaluation: HasWeldedPVCUnits is asked of CustomCondition only while its CFNotSet_ flag
    ' is True, then the flag is cleared so later checks in this and other rules reuse
    ' CF_HasWeldedPVCUnits.
    If winProps.CFNotSet_HasWeldedPVCUnits Then
        winProps.CF_HasWeldedPVCUnits = Me.CustomCondition("HasWeldedPVCUnits", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
        winProps.CFNotSet_HasWeldedPVCUnits = False
    End If

    ' Not-welded path; IsAssociatedWithCommon is computed lazily only here, so it is not evaluated
    ' at all when neither branch needs it.
    If Not winProps.CF_HasWeldedPVCUnits Then

        If winProps.CFNotSet_IsAssociatedWithCommon Then
            winProps.CF_IsAssociatedWithCommon = Me.CustomCondition("IsAssociatedWithCommon", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
            winProps.CFNotSet_IsAssociatedWithCommon = False
        End If

        ' R65613 runs only for windows that are not welded PVC yet are associated with common.
        If winProps.CF_IsAssociatedWithCommon Then _
                    WindowQuestionFiltering_R65613(SourceWindow, wrapProps, winProps, wsProps)

    End If

    If winProps.CFNotSet_HasWeldedPVCUnits Then
        winProps.CF_HasWeldedPVCUnits = Me.CustomCondition("HasWeldedPVCUnits", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
        winProps.CFNotSet_HasWeldedPVCUnits = False
    End If

    If winProps.CF_HasWeldedPVCUnits Then

        If winProps.CFNotSet_IsAssociatedWithCommon Then
            winProps.CF_IsAssociatedWithCommon = Me.CustomCondition("IsAssociatedWithCommon", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
            winProps.CFNotSet_IsAssociatedWithCommon = False
        End If

        If winProps.CF_IsAssociatedWithCommon Then _
                    WindowQuestionFiltering_R65602(SourceWindow, wrapProps, winProps, wsProps)

    End If


    '			//: QV68.Answers("Wood") of Owner Is Selected
    '			AND
    '			//: QV51.Answers("Inswing") of Grandparent Is Selected
    '		
    '			//: QV97.Answers("Wood Inside") of Owner Is Selected
    '			AND
    '			//: QV51.Answers("Outswing") of Grandparent Is Selected
    If (winProps.QV68_Frame_ExteriorFrameMaterialAnswer = "Wood" AndAlso winProps.QV51_UnitType_SwingOrientationAnswer = "Inswing") _
            OrElse (winProps.QV97_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso winProps.QV51_UnitType_SwingOrientationAnswer = "Outswing") Then
        ' Example: exterior "Wood" with "Inswing" calls R66429; exterior "Wood" with "Outswing"
        ' calls it only when the interior material is "Wood Inside".
        WindowQuestionFiltering_R66429(SourceWindow, wrapProps, winProps, wsProps)
    End If

    ' Hides the whole Brickmould Installation question, not one answer, when no brickmould is
    ' chosen: unanswered, nail fin only, or none.
    If winProps.QV98_Frame_BrickmouldorNailFinAnswer = "Unanswered" OrElse winProps.QV98_Frame_BrickmouldorNailFinAnswer = "Nail Fin Only" OrElse winProps.QV98_Frame_BrickmouldorNailFinAnswer = "None" Then
        If Not winProps.Q99_Frame_BrickmouldInstallation Is Nothing Then
            winProps.Q99_Frame_BrickmouldInstallation.Visible = False
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(34299, "Frame", "Brickmould Installation", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
    End If

    ' A wood extension to be capped removes the "Installed Brickmould" choice.
    If winProps.QV100_Frame_WoodExtensionTypeAnswer = "To Be Capped" Then
        If Not winProps.Q99_Frame_BrickmouldInstallation Is Nothing Then
            winProps.Q99_Frame_BrickmouldInstallation.Answers.SetVisible(False, "Installed Brickmould")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(57031, "Frame", "Brickmould Installation", "Installed Brickmould", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
    End If

    ' Both parts must hold: options not shown as internal-only and the shape-specific brickmould
    ' selected; then "Loose Brickmould" is hidden.
    If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes" AndAlso winProps.QV98_Frame_BrickmouldorNailFinAnswer = "Special BM for Shapes" Then
        If Not winProps.Q99_Frame_BrickmouldInstallation Is Nothing Then
            winProps.Q99_Frame_BrickmouldInstallation.Answers.SetVisible(False, "Loose Brickmould")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(66266, "Frame", "Brickmould Installation", "Loose Brickmould", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
    End If


End Sub


#End Region 'IDS_RULE_56120


#Region "Rule 65613: Filter answers based on Brickmould and nail fin - field rule"

''' <summary>
''' Reached from R56120 only for non-welded windows associated with common; filters the
''' brickmould-or-nail-fin question by brick prep, width and sill, shape, storm-door prep and
''' product type.
''' </summary>
<JitInPKCaching()> _
Private Sub WindowQuestionFiltering_R65613(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)

    ' Hides the whole question when the frame is prepped for brick, or when the width is strictly
    ' above 138 and the sill is "Handicapped"; a width of exactly 138 does not qualify.
    If winProps.QV86_Frame_PrepGrooveFrameforBrickAnswer = "Yes" OrElse (winProps.DV95_FrameWidthValue > 138 AndAlso winProps.QV92_Frame_SillTypeAnswer = "Handicapped") Then
        If Not winProps.Q94_Frame_BrickmouldorNailFin Is Nothing Then
            winProps.Q94_Frame_BrickmouldorNailFin.Visible = False
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(34366, "Frame", "Brickmould or Nail Fin", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
    End If


    ' Constant True, so only the shape test below decides whether the 2" answers are hidden.
    Const CF60739_CONDITIONFILTEROUTRECTANGULARSHAPE = True

    If CF60739_CONDITIONFILTEROUTRECTANGULARSHAPE Then

        ' Not applies to the whole comparison, so every shape except Arch loses the two 2"
        ' brickmould answers; arches keep them.
        If Not winProps.iShape = WindowTypes.Arch Then

            If Not winProps.Q94_Frame_BrickmouldorNailFin Is Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Capped Wood Brickmould, Ext Sill 2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(60746, "Frame", "Brickmould or Nail Fin", "PVC Capped Wood Brickmould, Ext Sill 2""", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If

            If Not winProps.Q94_Frame_BrickmouldorNailFin Is Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "2"" Wood Brickmould")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(60747, "Frame", "Brickmould or Nail Fin", "2"" Wood Brickmould", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If

        End If

    End If


    ' Storm-door prep hides four answers: nail fin only and three PVC brickmould 1 1/4" variants.
    If winProps.QV96_Frame_PrepFrameforStormDoorAnswer = "Yes" Then

        If Not winProps.Q94_Frame_BrickmouldorNailFin Is Nothing Then
            winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Nail Fin Only")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(41793, "Frame", "Brickmould or Nail Fin", "Nail Fin Only", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If

        If Not winProps.Q94_Frame_BrickmouldorNailFin Is Nothing Then
            winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Brickmould, Ext Sill 1 1/4""")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(62753, "Frame", "Brickmould or Nail Fin", "PVC Brickmould, Ext Sill 1 1/4""", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If

        If Not winProps.Q94_Frame_BrickmouldorNailFin Is Nothing Then
            winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(62754, "Frame", "Brickmould or Nail Fin", "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If

        If Not winProps.Q94_Frame_BrickmouldorNailFin Is Nothing Then
            winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(62755, "Frame", "Brickmould or Nail Fin", "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If

    End If


    ' Same storm-door condition as above, split out so IsNumberWide1 is evaluated and cached only
    ' when storm-door prep is "Yes".
    If winProps.QV96_Frame_PrepFrameforStormDoorAnswer = "Yes" Then
        If winProps.CFNotSet_IsNumberWide1 Then
            winProps.CF_IsNumberWide1 = Me.CustomCondition("IsNumberWide1", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
            winProps.CFNotSet_IsNumberWide1 = False
        End If

        ' When the unit is not number-wide-1, the wood and PVC-capped wood 1 1/4" answers are also
        ' hidden; when it is, they stay visible.
        If Not winProps.CF_IsNumberWide1 Then

            If Not winProps.Q94_Frame_BrickmouldorNailFin Is Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Capped Wood Brickmould, Ext Sill 1 1/4""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(62756, "Frame", "Brickmould or Nail Fin", "PVC Capped Wood Brickmould, Ext Sill 1 1/4""", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If

            If Not winProps.Q94_Frame_BrickmouldorNailFin Is Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Wood Brickmould, Ext Sill 1 1/4""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(62757, "Frame", "Brickmould or Nail Fin", "Wood Brickmould, Ext Sill 1 1/4""", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If

        End If

    End If


    ' Reads the product type from the window set rather than the window, so every window in a
    ' PVC_ESP set loses the PVC-capped wood 1 1/4" answer.
    If wsProps.iWSPType = ProductTypes.PVC_ESP Then
        If Not winProps.Q94_Frame_BrickmouldorNailFin Is Nothing Then
            winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Capped Wood Brickmould, Ext Sill 1 1/4""")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(60606, "Frame", "Brickmould or Nail Fin", "PVC Capped Wood Brickmould, Ext Sill 1 1/4""", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
    End If

    ' Constant True, so "Special BM for Shapes" is hidden every time this rule runs.
    Const CF64935_PVCBRICKMOULDINVALID = True
    If CF64935_PVCBRICKMOULDINVALID Then
        If Not winProps.Q94_Frame_BrickmouldorNailFin Is Nothing Then
            winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Special BM for Shapes")
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(65610, "Frame", "Brickmould or Nail Fin", "Special BM for Shapes", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
        End If
    End If


End Sub


#End Region 'IDS_RULE_65613

#End Region 'Update QA Filters


End Class
