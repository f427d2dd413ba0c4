' Applies sales-book presentation rules to a door unit's configuration questions, hiding whole
' questions or single answer choices when the unit's current answers match. Both methods read the
' answers and question objects from the WindowInfo_WNF passed as winProps and change visibility on
' those objects in place. Each rule checks its question for Nothing before touching it. When QA
' script history viewing is enabled, each rule also logs every hide through AddQAScriptHistory
' with a numeric id, group, question name, answer text and winProps.oWindow. The rules only ever
' set visibility to False, so none of them undoes another. The second method also stores a custom
' condition result on winProps, and later reads on the same winProps reuse it.
Imports WeltaRia
Imports WeltaRia.BI
Imports WeltaRia.Constants
Imports WeltaRia.DataAccess
Imports WeltaRia.Helpers
Imports WeltaRia.Tools
Imports WeltaRia.UnitObjects
Imports System.Threading
Imports WeltaRia.UnitHelpers

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

#Region "----- Constants -----"


#End Region

#Region "----- Internal WindowQuestionFiltering Constructs -----"

#End Region

    ''' <summary>
    ''' Frame rules: hides the Prep/Groove and Storm Door prep questions plus specific frame
    ''' thickness, jamb width, sill type, sill finish and brickmould choices, depending on the
    ''' commodity door, product type, internal-options, swing and sill answers in winProps. The
    ''' blocks are independent and read only winProps, so reordering them does not change which
    ''' items end up hidden.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub WindowQuestionFiltering_R56912(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' ===== Hide Prep/Groove Frame for Brick
        If winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Door" Then
            ' The question object is Nothing when this unit has no such question, so the check
            ' keeps the rule from throwing and also skips the history entry, since nothing was
            ' hidden.
            If winProps.Q86_Frame_PrepGrooveFrameforBrick IsNot Nothing Then
                winProps.Q86_Frame_PrepGrooveFrameforBrick.Visible = False
                ' History is written only when the QA script history flag is on. The empty answer
                ' argument marks that the whole question was hidden rather than one choice, and
                ' each hidden item in these methods is logged with its own distinct leading
                ' number.
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(33394, "Frame", "Prep/Groove Frame for Brick", "", QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
        End If
        ' ===== Sales Book Presentation Restriction
        If (winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Door" AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No") Then
            If winProps.Q82_Frame_FrameThickness IsNot Nothing Then
                ' SetVisible hides a single choice by its display text, so the string must match
                ' the answer text exactly, including inch marks written as doubled quotes. The
                ' question itself stays visible with its other choices.
                winProps.Q82_Frame_FrameThickness.Answers.SetVisible(False, "1 5/8""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(65555, "Frame", "Frame Thickness", "1 5/8""", QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            ' Together with the next rule, an Active commodity door with internal options set to
            ' "No" loses both the "Other" and the standard 5 1/2" jamb width choices, because both
            ' conditions hold for it.
            If winProps.Q76_Frame_JambWidth IsNot Nothing Then
                winProps.Q76_Frame_JambWidth.Answers.SetVisible(False, "Other (Jamb Extension Included)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(65554, "Frame", "Jamb Width", "Other (Jamb Extension Included)", QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
        End If
        ' ===== Sales Book Presentation Restriction
        If (winProps.iPType = ProductTypes.Active And winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Door" AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No") Then
            If winProps.Q76_Frame_JambWidth IsNot Nothing Then
                winProps.Q76_Frame_JambWidth.Answers.SetVisible(False, "5 1/2"" (Standard Jamb Width - No Extension)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(65553, "Frame", "Jamb Width", "5 1/2"" (Standard Jamb Width - No Extension)", QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
        End If
        ' ===== Hide Prep Frame for Storm Door
        If winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Door" Then
            If winProps.Q96_Frame_PrepFrameforStormDoor IsNot Nothing Then
                winProps.Q96_Frame_PrepFrameforStormDoor.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(33395, "Frame", "Prep Frame for Storm Door", "", QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
        End If
        ' ===== SALES BOOK PRESENTATION RESTRICTION
        If winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Door" OrElse winProps.QV10_UnitType_CommodityDoorAnswer = "Promo Plus" Then
            ' Applies to both Commodity Door and Promo Plus units. The sill type question is
            ' tested twice because each hidden choice gets its own null-checked block and history
            ' entry.
            If winProps.Q14_Frame_SillType IsNot Nothing Then
                winProps.Q14_Frame_SillType.Answers.SetVisible(False, "Handicapped")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(33396, "Frame", "Sill Type", "Handicapped", QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            If winProps.Q14_Frame_SillType IsNot Nothing Then
                winProps.Q14_Frame_SillType.Answers.SetVisible(False, "Granite (7 1/4"" only)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(33397, "Frame", "Sill Type", "Granite (7 1/4"" only)", QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            If winProps.Q107_Frame_SillFinish IsNot Nothing Then
                winProps.Q107_Frame_SillFinish.Answers.SetVisible(False, "Champagne Anodized")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(33399, "Frame", "Sill Finish", "Champagne Anodized", QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
        End If
        ' ===== SALES BOOK PRESENTATION RESTRICTION
        If (winProps.QV51_UnitType_SwingOrientationAnswer = "Outswing" AndAlso winProps.QV92_Frame_SillTypeAnswer = "Outswing Butt Sill") Then
            ' Keyed on swing and sill type answers instead of the commodity door answer, so it
            ' also fires for units that are neither Commodity Door nor Promo Plus.
            If winProps.Q107_Frame_SillFinish IsNot Nothing Then
                winProps.Q107_Frame_SillFinish.Answers.SetVisible(False, "Clear Annodized")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(79804, "Frame", "Sill Finish", "Clear Annodized", QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
        End If
        ' ===== Hide Brickmould or Nail Fin
        If winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Door" Then
            ' Only the "Nail Fin Only" choice is hidden; the brickmould question itself stays
            ' visible for commodity doors.
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Nail Fin Only")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(65582, "Frame", "Brickmould or Nail Fin", "Nail Fin Only", QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Hardware rules: for Commodity Door and Promo Plus units it hides the installed multipoint
    ''' lock choice and several add-on hardware questions. It then hides two multipoint hardware
    ''' type choices based on product type, slab material and a custom condition. The custom
    ''' condition is evaluated lazily and stored on winProps, so it runs at most once while its
    ''' not-set flag stays False.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub WindowQuestionFiltering_R56913(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' ===== SALES BOOK PRESENTATION RESTRICTION
        If winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Door" OrElse winProps.QV10_UnitType_CommodityDoorAnswer = "Promo Plus" Then
            ' Hides "Multipoint Lock Installed"; the later rules hide differently worded
            ' multipoint choices of the same question, each matched by its own exact text.
            If winProps.Q163_Hardware_HardwareType IsNot Nothing Then
                winProps.Q163_Hardware_HardwareType.Answers.SetVisible(False, "Multipoint Lock Installed")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(33398, "Hardware", "Hardware Type", "Multipoint Lock Installed", QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            ' These add-on questions are hidden outright with Visible = False, unlike the choices
            ' hidden through Answers.SetVisible.
            If winProps.Q60_Hardware_DoorKnocker IsNot Nothing Then
                winProps.Q60_Hardware_DoorKnocker.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(33400, "Hardware", "Door Knocker", "", QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            If winProps.Q41_Hardware_SlabPrepforDoorCloserPanicBar IsNot Nothing Then
                winProps.Q41_Hardware_SlabPrepforDoorCloserPanicBar.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(65586, "Hardware", "Slab Prep for Door Closer/Panic Bar", "", QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            If winProps.Q59_Hardware_MailSlot IsNot Nothing Then
                winProps.Q59_Hardware_MailSlot.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(33401, "Hardware", "Mail Slot", "", QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            If winProps.Q58_Hardware_PeepSite IsNot Nothing Then
                winProps.Q58_Hardware_PeepSite.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(65568, "Hardware", "Peep Site", "", QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            If winProps.Q70_Hardware_Level40SecurityPackage IsNot Nothing Then
                winProps.Q70_Hardware_Level40SecurityPackage.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(65565, "Hardware", "Level 40 Security Package", "", QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
        End If
        ' ===== SALES BOOK PRESENTATION RESTRICTION
        Dim conditionMet As Boolean = ((winProps.iPType = ProductTypes.Flush And winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Door") OrElse
            (winProps.iPType = ProductTypes.Classic And winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Door") OrElse
            (winProps.iPType = ProductTypes.Inspire And winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Door"))
        ' conditionMet is built in three stages, each tried only when the earlier ones failed. The
        ' first is a commodity door with Flush, Classic or Inspire. The second is a fiberglass
        ' slab that is not multipoint ready. The third is Promo Plus with the same three types.
        If Not conditionMet Then
            ' Reassigning here means a non-fiberglass slab leaves conditionMet False and skips the
            ' custom condition entirely.
            conditionMet = winProps.QV22_UnitType_SlabMaterialAnswer = "Fiberglass"
            If conditionMet Then
                ' The custom condition is evaluated only on first need. Its result goes to
                ' CF_IsFiberglassSlabMultipointReady and the not-set flag is cleared, so later
                ' reads on the same winProps reuse the stored value.
                If winProps.CFNotSet_IsFiberglassSlabMultipointReady Then
                    ' SourceWindow is handed to the named custom condition through the parameter
                    ' object; this is the only place either method uses it.
                    winProps.CF_IsFiberglassSlabMultipointReady = CustomCondition("IsFiberglassSlabMultipointReady", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsFiberglassSlabMultipointReady = False
                End If
                ' Negated, so a fiberglass slab that is multipoint ready fails this stage.
                ' Example: an Active unit with a Fiberglass slab and the condition True gets False
                ' here, then fails the Promo Plus stage, so the MP Active / Dummy choice stays
                ' visible. With the condition False, the choice is hidden.
                conditionMet = Not winProps.CF_IsFiberglassSlabMultipointReady
            End If
        End If
        If Not conditionMet Then
            ' Also runs when stage two set conditionMet False for a ready fiberglass slab, so a
            ' Promo Plus Flush unit with such a slab still has the choice hidden.
            conditionMet = ((winProps.iPType = ProductTypes.Flush And winProps.QV10_UnitType_CommodityDoorAnswer = "Promo Plus") OrElse
                (winProps.iPType = ProductTypes.Classic And winProps.QV10_UnitType_CommodityDoorAnswer = "Promo Plus") OrElse
                (winProps.iPType = ProductTypes.Inspire And winProps.QV10_UnitType_CommodityDoorAnswer = "Promo Plus"))
        End If
        ' Whichever stage succeeded, the same single choice is hidden and logged.
        If conditionMet Then
            If winProps.Q163_Hardware_HardwareType IsNot Nothing Then
                winProps.Q163_Hardware_HardwareType.Answers.SetVisible(False, "MP Active / Dummy Handleset Semi-Active")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(33958, "Hardware", "Hardware Type", "MP Active / Dummy Handleset Semi-Active", QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
        End If
        ' ===== SALES BOOK PRESENTATION RESTRICTION
        If ((winProps.iPType = ProductTypes.Flush And winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Door") OrElse
            (winProps.iPType = ProductTypes.Classic And winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Door") OrElse
            (winProps.iPType = ProductTypes.Inspire And winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Door") OrElse
            (winProps.iPType = ProductTypes.Flush And winProps.QV10_UnitType_CommodityDoorAnswer = "Promo Plus") OrElse
            (winProps.iPType = ProductTypes.Classic And winProps.QV10_UnitType_CommodityDoorAnswer = "Promo Plus") OrElse
            (winProps.iPType = ProductTypes.Inspire And winProps.QV10_UnitType_CommodityDoorAnswer = "Promo Plus")) Then
            ' The six pairs amount to a product type of Flush, Classic or Inspire combined with a
            ' commodity door answer of Commodity Door or Promo Plus. Slab material and the custom
            ' condition play no part here.
            If winProps.Q163_Hardware_HardwareType IsNot Nothing Then
                winProps.Q163_Hardware_HardwareType.Answers.SetVisible(False, "Multipoint Lock Installed (Active Only)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(33961, "Hardware", "Hardware Type", "Multipoint Lock Installed (Active Only)", QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub
End Class
