' Narrows the answers a window configurator offers by hiding specific answers on a window's
' questions. A fixed sequence of rule blocks runs in order. Blocks wrapped in If True apply to
' every window. The rest apply only when winProps.QV10_UnitType_CommodityDoorAnswer is "Economy"
' or "Commodity Stock Program QC", or when it is not the latter. Each rule checks that its
' question object exists on winProps, calls SetVisible on that question's Answers with an exact
' answer caption, and, when SeldaVexAppConfig.CanViewQAScriptHistory is set, logs the change
' through SharedLibrary.AddQAScriptHistory against winProps.oWindow. Its effects are changes made
' in place on the question objects held by winProps, plus any history entries.
Imports WeltaRia.Interface

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

#Region "Internal Filter Functions"

#Region "Generated Question Filter Functions"


    ' JIT CACHING
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_S2(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)


        ' If True blocks hold rules with no condition, so they run on every call whatever the
        ' window's answers are. The four rules here hide one swing orientation, the Yes answer of
        ' the fire rated door question, and two shipping methods.
        If True Then
            'QuestionMapAction (29) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q51_UnitType_SwingOrientation Is Nothing Then
                ' The caption string is the only link between this rule and the answer it targets.
                ' If an answer's text changes elsewhere, the literal here and the matching literal
                ' in the history call must both change with it.
                winProps.Q51_UnitType_SwingOrientation.Answers.SetVisible(False, "Outswing")
                ' Only the history entry depends on this flag. The visibility change above happens
                ' either way, so switching history off never changes which answers are hidden.
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    ' The arguments are a number that differs in every call in this method, the
                    ' question's group and caption, the affected answer, the kind of change
                    ' (Hidden here) and the window. Keep the answer text identical to the
                    ' SetVisible caption above when editing either one.
                    SharedLibrary.AddQAScriptHistory(75318, "Unit Type", "Swing Orientation", "Outswing", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            ' Each rule repeats its own Nothing check. A window whose properties lack this
            ' question skips only this rule, and every later rule still runs.
            If Not winProps.Q54_UnitType_FireRatedDoor Is Nothing Then
                winProps.Q54_UnitType_FireRatedDoor.Answers.SetVisible(False, "Yes")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    ' The group and question names passed here are plain strings. They are not
                    ' read from the question object, so renaming the question elsewhere leaves
                    ' these literals unchanged unless they are edited by hand.
                    SharedLibrary.AddQAScriptHistory(75407, "Unit Type", "Fire Rated Door", "Yes", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            ' Shipping Method is handled by two separate rules, one per hidden answer, and each
            ' one re-checks for Nothing on its own.
            If Not winProps.Q254_UnitType_ShippingMethod Is Nothing Then
                winProps.Q254_UnitType_ShippingMethod.Answers.SetVisible(False, "Chep Pallet")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75434, "Unit Type", "Shipping Method", "Chep Pallet", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            ' This second Shipping Method rule is independent of the one above. Deleting either
            ' rule leaves the other answer hidden.
            If Not winProps.Q254_UnitType_ShippingMethod Is Nothing Then
                winProps.Q254_UnitType_ShippingMethod.Answers.SetVisible(False, "Loose")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75435, "Unit Type", "Shipping Method", "Loose", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
        End If

        ' This test and the one on the next block are exact opposites, so on each call one of the
        ' two jamb-width branches runs. Example: an answer of "Economy" lands here and hides the 7
        ' 1/4 jamb width, while "Commodity Stock Program QC" skips this block and takes the next
        ' one instead.
        If winProps.QV10_UnitType_CommodityDoorAnswer <> "Commodity Stock Program QC" Then
            'QuestionMapAction (176) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q76_Frame_JambWidth Is Nothing Then
                ' Inside a VB string literal a doubled quote stands for one inch mark. The caption
                ' compared is therefore 7 1/4 followed by an inch mark and the text in
                ' parentheses.
                winProps.Q76_Frame_JambWidth.Answers.SetVisible(False, "7 1/4"" (Standard Jamb Width - No Extension)")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    ' The history call logs the same escaped caption as SetVisible, so the two
                    ' literals must stay character-for-character identical.
                    SharedLibrary.AddQAScriptHistory(75297, "Frame", "Jamb Width", "7 1/4"" (Standard Jamb Width - No Extension)", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
        End If

        ' Together with the unconditional block that follows, the jamb widths left visible depend
        ' on the answer. For "Commodity Stock Program QC" the method hides 6 5/8, 4 5/8, 5 1/2 and
        ' Other, leaving 7 1/4 among those named here. For any other value it hides 7 1/4, 5 1/2
        ' and Other instead.
        If winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Stock Program QC" Then
            'QuestionMapAction (29) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q76_Frame_JambWidth Is Nothing Then
                ' Two separate rules act on the same Jamb Width question in this block. Each is
                ' guarded on its own, so either can be removed without touching the other.
                winProps.Q76_Frame_JambWidth.Answers.SetVisible(False, "6 5/8"" (Standard Jamb Width - No Extension)")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76171, "Frame", "Jamb Width", "6 5/8"" (Standard Jamb Width - No Extension)", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (177) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q76_Frame_JambWidth Is Nothing Then
                ' This is the second QC-only jamb width hide. It is kept as its own rule even
                ' though it shares both the condition and the question with the one above.
                winProps.Q76_Frame_JambWidth.Answers.SetVisible(False, "4 5/8"" (Standard Jamb Width - No Extension)")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76172, "Frame", "Jamb Width", "4 5/8"" (Standard Jamb Width - No Extension)", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
        End If

        ' This block runs for every window. The 5 1/2 and Other jamb widths, the aluminum capped
        ' exterior material and the aluminum capping clip are hidden whatever the commodity answer
        ' is. No later rule in this method makes them visible again.
        If True Then
            'QuestionMapAction (29) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q76_Frame_JambWidth Is Nothing Then
                ' Because this hide is unconditional, 5 1/2 is never left visible by this method
                ' for any commodity answer. This holds whichever jamb-width branch ran above.
                winProps.Q76_Frame_JambWidth.Answers.SetVisible(False, "5 1/2"" (Standard Jamb Width - No Extension)")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75315, "Frame", "Jamb Width", "5 1/2"" (Standard Jamb Width - No Extension)", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            If Not winProps.Q76_Frame_JambWidth Is Nothing Then
                winProps.Q76_Frame_JambWidth.Answers.SetVisible(False, "Other (Jamb Extension Included)")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75299, "Frame", "Jamb Width", "Other (Jamb Extension Included)", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            ' Exterior Frame Material is filtered in three places. This line always hides Aluminum
            ' Capped Outside, the Economy block hides PVC, and the QC block hides Wood. Example:
            ' an Economy window ends with Aluminum Capped Outside and PVC hidden, a QC window with
            ' Aluminum Capped Outside and Wood hidden, and any other window with only Aluminum
            ' Capped Outside hidden.
            If Not winProps.Q31_Frame_ExteriorFrameMaterial Is Nothing Then
                winProps.Q31_Frame_ExteriorFrameMaterial.Answers.SetVisible(False, "Aluminum Capped Outside")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75307, "Frame", "Exterior Frame Material", "Aluminum Capped Outside", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            ' This hides the capping clip answer of PVC Multipurpose moulding. The later
            ' unconditional block hides three more answers of the same question, for four in
            ' total.
            If Not winProps.Q85_Frame_PVCMultipurposemoulding Is Nothing Then
                winProps.Q85_Frame_PVCMultipurposemoulding.Answers.SetVisible(False, "Aluminum Capping Clip")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(85628, "Frame", "PVC Multipurpose moulding", "Aluminum Capping Clip", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
        End If

        ' This applies only when the answer equals "Economy". The QC value takes its own separate
        ' block below, so one window never goes through both material rules.
        If winProps.QV10_UnitType_CommodityDoorAnswer = "Economy" Then
            'QuestionMapAction (83) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q31_Frame_ExteriorFrameMaterial Is Nothing Then
                ' PVC is hidden only for Economy windows. QC and other windows keep PVC as far as
                ' this method is concerned.
                winProps.Q31_Frame_ExteriorFrameMaterial.Answers.SetVisible(False, "PVC")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75338, "Frame", "Exterior Frame Material", "PVC", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
        End If

        ' The answer can equal at most one of the two literals, so this QC rule and the Economy
        ' rule above never both fire on one call.
        If winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Stock Program QC" Then
            'QuestionMapAction (82) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q31_Frame_ExteriorFrameMaterial Is Nothing Then
                ' Wood is hidden only for QC windows. Economy windows keep Wood while losing PVC.
                winProps.Q31_Frame_ExteriorFrameMaterial.Answers.SetVisible(False, "Wood")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76170, "Frame", "Exterior Frame Material", "Wood", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
        End If

        ' This is the largest unconditional block. For every window it hides one interior
        ' material, magnetic weatherstrip, three weatherstrip colors, three moulding answers, a
        ' thermal break color and a sill finish.
        If True Then
            'QuestionMapAction (187) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q97_Frame_InteriorFrameMaterial Is Nothing Then
                ' The interior material rule is independent of the exterior material rules above.
                ' Only this one answer of Interior Frame Material is hidden in this method.
                winProps.Q97_Frame_InteriorFrameMaterial.Answers.SetVisible(False, "PVC Capped Inside")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75316, "Frame", "Interior Frame Material", "PVC Capped Inside", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (43) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q73_Frame_Weatherstrip Is Nothing Then
                ' Weatherstrip loses only its magnetic answer here. The color question below is
                ' filtered separately, with no condition linking the two.
                winProps.Q73_Frame_Weatherstrip.Answers.SetVisible(False, "Magnetic Weatherstrip")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75310, "Frame", "Weatherstrip", "Magnetic Weatherstrip", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (256) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q253_Frame_WeatherstripColor Is Nothing Then
                ' Each color gets its own rule even though all three share the question. The list
                ' of hidden colors can therefore be changed one entry at a time.
                winProps.Q253_Frame_WeatherstripColor.Answers.SetVisible(False, "Commercial Brown")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75311, "Frame", "Weatherstrip Color", "Commercial Brown", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (256) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q253_Frame_WeatherstripColor Is Nothing Then
                ' The Nothing check is repeated for every color. A window without the color
                ' question skips all three color rules silently.
                winProps.Q253_Frame_WeatherstripColor.Answers.SetVisible(False, "Black")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75312, "Frame", "Weatherstrip Color", "Black", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (256) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q253_Frame_WeatherstripColor Is Nothing Then
                winProps.Q253_Frame_WeatherstripColor.Answers.SetVisible(False, "Beige")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75313, "Frame", "Weatherstrip Color", "Beige", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (159) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q85_Frame_PVCMultipurposemoulding Is Nothing Then
                ' This is the first of three consecutive hides on PVC Multipurpose moulding.
                ' Together with the capping clip rule earlier, it leaves four of that question's
                ' answers hidden for every window.
                winProps.Q85_Frame_PVCMultipurposemoulding.Answers.SetVisible(False, "Two Steps PVC Installation moulding with WS guard")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75348, "Frame", "PVC Multipurpose moulding", "Two Steps PVC Installation moulding with WS guard", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (159) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q85_Frame_PVCMultipurposemoulding Is Nothing Then
                winProps.Q85_Frame_PVCMultipurposemoulding.Answers.SetVisible(False, "PVC Multipurpose moulding")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75349, "Frame", "PVC Multipurpose moulding", "PVC Multipurpose moulding", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (159) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q85_Frame_PVCMultipurposemoulding Is Nothing Then
                ' Even the No Multipurpose Moulding answer is hidden unconditionally, so which
                ' answers of this question remain depends on whatever is not named in this method.
                winProps.Q85_Frame_PVCMultipurposemoulding.Answers.SetVisible(False, "No Multipurpose Moulding")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75350, "Frame", "PVC Multipurpose moulding", "No Multipurpose Moulding", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (89) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q93_Frame_ThermalBreakColor Is Nothing Then
                ' The black thermal break color is hidden for every window. No other rule here
                ' touches Thermal Break Color.
                winProps.Q93_Frame_ThermalBreakColor.Answers.SetVisible(False, "Black Thermal Break")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75339, "Frame", "Thermal Break Color", "Black Thermal Break", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (126) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q107_Frame_SillFinish Is Nothing Then
                ' Black Anodized is hidden for all windows. The Economy block below then adjusts
                ' other answers of the same Sill Finish question.
                winProps.Q107_Frame_SillFinish.Answers.SetVisible(False, "Black Anodized")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75340, "Frame", "Sill Finish", "Black Anodized", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
        End If

        ' Economy windows get mixed actions on Sill Finish: Mill Finish is made visible and Clear
        ' Annodized is hidden. Example: after this block an Economy window has Black Anodized and
        ' Clear Annodized hidden and Mill Finish shown, while any other window only loses Black
        ' Anodized here.
        If winProps.QV10_UnitType_CommodityDoorAnswer = "Economy" Then
            'QuestionMapAction (126) ActionType - ROP_ShowDefault
            If Not winProps.Q107_Frame_SillFinish Is Nothing Then
                ' Because it passes True, this is the one call in the method that makes an answer
                ' visible. No rule here hides Mill Finish, so this show and the hides never act on
                ' the same answer.
                winProps.Q107_Frame_SillFinish.Answers.SetVisible(True, "Mill Finish")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    ' This is logged with ShownDefault rather than Hidden, so the history can tell
                    ' this action apart from the hides around it.
                    SharedLibrary.AddQAScriptHistory(75341, "Frame", "Sill Finish", "Mill Finish", SharedLibrary.QAHistoryActions.ShownDefault, "", winProps.oWindow)
                End If
            End If
            If Not winProps.Q107_Frame_SillFinish Is Nothing Then
                ' The caption is spelled exactly as in this literal, and the history call below
                ' repeats the same text, so edit both together.
                winProps.Q107_Frame_SillFinish.Answers.SetVisible(False, "Clear Annodized")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75433, "Frame", "Sill Finish", "Clear Annodized", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
        End If

        ' This unconditional block covers sill type, sill horn length and frame thickness. Every
        ' window loses these six answers.
        If True Then
            'QuestionMapAction (31) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q14_Frame_SillType Is Nothing Then
                ' Three Sill Type answers are hidden by three consecutive rules, each with its own
                ' Nothing check.
                winProps.Q14_Frame_SillType.Answers.SetVisible(False, "Handicapped")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75353, "Frame", "Sill Type", "Handicapped", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (31) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q14_Frame_SillType Is Nothing Then
                winProps.Q14_Frame_SillType.Answers.SetVisible(False, "Low Profile Sill")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75354, "Frame", "Sill Type", "Low Profile Sill", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (31) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q14_Frame_SillType Is Nothing Then
                winProps.Q14_Frame_SillType.Answers.SetVisible(False, "Plywood Sill")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75355, "Frame", "Sill Type", "Plywood Sill", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (324) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q108_Frame_SillHornLength Is Nothing Then
                ' Only the Custom answer of Sill Horn Length is hidden. Any fixed lengths the
                ' question offers are untouched by this method.
                winProps.Q108_Frame_SillHornLength.Answers.SetVisible(False, "Custom")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75415, "Frame", "Sill Horn Length", "Custom", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (107) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q82_Frame_FrameThickness Is Nothing Then
                ' The literal ends with a doubled quote, so the caption is 1 1/2 followed by an
                ' inch mark.
                winProps.Q82_Frame_FrameThickness.Answers.SetVisible(False, "1 1/2""")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75342, "Frame", "Frame Thickness", "1 1/2""", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (107) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q82_Frame_FrameThickness Is Nothing Then
                ' This is the second frame thickness hidden for every window. Its caption uses the
                ' same escaped inch mark as the one above.
                winProps.Q82_Frame_FrameThickness.Answers.SetVisible(False, "1 5/8""")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75343, "Frame", "Frame Thickness", "1 5/8""", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
        End If

        ' OrElse skips the second comparison when the answer is "Economy", and the block applies
        ' to Economy and QC windows alike. Brickmould or Nail Fin is filtered across seven blocks
        ' with different conditions. An Economy window loses 11 of its answers, a QC window loses
        ' 7 (the three here, Nail Fin Only, and the three unconditional ones), and any other
        ' window loses 3.
        If winProps.QV10_UnitType_CommodityDoorAnswer = "Economy" OrElse winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Stock Program QC" Then
            'QuestionMapAction (75) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q94_Frame_BrickmouldorNailFin Is Nothing Then
                ' This is the first of three Ext Sill 1 1/4 PVC brickmould variants hidden for
                ' Economy and QC windows. Windows with any other commodity answer keep all three.
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Brickmould, Ext Sill 1 1/4""")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75300, "Frame", "Brickmould or Nail Fin", "PVC Brickmould, Ext Sill 1 1/4""", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (75) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q94_Frame_BrickmouldorNailFin Is Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75301, "Frame", "Brickmould or Nail Fin", "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (75) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q94_Frame_BrickmouldorNailFin Is Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75302, "Frame", "Brickmould or Nail Fin", "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
        End If

        ' This block is Economy only, so QC windows keep the PVC capped wood brickmould 1 1/2
        ' answer while Economy windows do not.
        If winProps.QV10_UnitType_CommodityDoorAnswer = "Economy" Then
            'QuestionMapAction (163) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q94_Frame_BrickmouldorNailFin Is Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Capped Wood Brickmould, 1 1/2""")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75304, "Frame", "Brickmould or Nail Fin", "PVC Capped Wood Brickmould, 1 1/2""", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
        End If

        ' Unlike the 1 1/2 variant just above, the Ext Sill 1 1/4 capped wood brickmould is hidden
        ' for every window.
        If True Then
            'QuestionMapAction (75) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q94_Frame_BrickmouldorNailFin Is Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Capped Wood Brickmould, Ext Sill 1 1/4""")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75305, "Frame", "Brickmould or Nail Fin", "PVC Capped Wood Brickmould, Ext Sill 1 1/4""", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
        End If

        ' The blocks follow one another by answer rather than being grouped by condition, so the
        ' Economy test appears several times. Here Economy windows lose the 2 inch wood brickmould
        ' and the wood brickmould with the 1 1/4 ext sill.
        If winProps.QV10_UnitType_CommodityDoorAnswer = "Economy" Then
            'QuestionMapAction (164) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q94_Frame_BrickmouldorNailFin Is Nothing Then
                ' The caption starts with an escaped inch mark after the 2, so the compared text
                ' begins 2 followed by an inch mark and a space.
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "2"" Wood Brickmould")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75306, "Frame", "Brickmould or Nail Fin", "2"" Wood Brickmould", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (245) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q94_Frame_BrickmouldorNailFin Is Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Wood Brickmould, Ext Sill 1 1/4""")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75344, "Frame", "Brickmould or Nail Fin", "Wood Brickmould, Ext Sill 1 1/4""", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
        End If

        ' Both contour brickmould answers are hidden for every window, whatever the commodity
        ' answer is.
        If True Then
            'QuestionMapAction (326) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q94_Frame_BrickmouldorNailFin Is Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Contour Wood Brickmould 2""")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76123, "Frame", "Brickmould or Nail Fin", "Contour Wood Brickmould 2""", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (326) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q94_Frame_BrickmouldorNailFin Is Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Contour PVC Capped Wood Brickmould 2""")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76184, "Frame", "Brickmould or Nail Fin", "Contour PVC Capped Wood Brickmould 2""", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
        End If

        ' None of the Brickmould or Nail Fin rules shows an answer. Reordering these blocks
        ' therefore cannot make one rule undo another within this method.
        If winProps.QV10_UnitType_CommodityDoorAnswer = "Economy" Then
            'QuestionMapAction (164) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q94_Frame_BrickmouldorNailFin Is Nothing Then
                ' This is the Economy-only wood brickmould 1 1/2 answer. It joins the 2 inch and
                ' Ext Sill 1 1/4 wood variants hidden in the earlier Economy block.
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Wood Brickmould, 1 1/2""")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75345, "Frame", "Brickmould or Nail Fin", "Wood Brickmould, 1 1/2""", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
        End If

        ' Economy and QC windows both lose Nail Fin Only, while any other commodity answer keeps
        ' it.
        If winProps.QV10_UnitType_CommodityDoorAnswer = "Economy" OrElse winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Stock Program QC" Then
            'QuestionMapAction (165) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q94_Frame_BrickmouldorNailFin Is Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Nail Fin Only")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75352, "Frame", "Brickmould or Nail Fin", "Nail Fin Only", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
        End If

        ' This is the final unconditional block. It hides one answer each on sill extension
        ' length, brickmould installation, brickmould size and sill extended to sit brickmould,
        ' then thirteen answers of Door Glass Family.
        If True Then
            'QuestionMapAction (330) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q116_Frame_SillExtensionLength Is Nothing Then
                winProps.Q116_Frame_SillExtensionLength.Answers.SetVisible(False, "Flush w/Frame (tip to tip)")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76187, "Frame", "Sill Extension Length", "Flush w/Frame (tip to tip)", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (331) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q99_Frame_BrickmouldInstallation Is Nothing Then
                ' Loose Brickmould is hidden for every window. This question is distinct from
                ' Brickmould or Nail Fin, which is filtered in the blocks above.
                winProps.Q99_Frame_BrickmouldInstallation.Answers.SetVisible(False, "Loose Brickmould")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76186, "Frame", "Brickmould Installation", "Loose Brickmould", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (336) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q255_Frame_BrickmouldSize Is Nothing Then
                ' Only the custom size is hidden, so the brickmould size choices narrow to the
                ' non-custom answers.
                winProps.Q255_Frame_BrickmouldSize.Answers.SetVisible(False, "Custom Brickmould Size")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76185, "Frame", "Brickmould Size", "Custom Brickmould Size", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (332) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q112_Frame_SillExtendedtositbrickmould Is Nothing Then
                ' The question and group strings in the history call spell out the full question
                ' title. They are separate from the winProps member name and must be kept in step
                ' by hand.
                winProps.Q112_Frame_SillExtendedtositbrickmould.Answers.SetVisible(False, "Brickmould flush with the ground")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(76191, "Frame", "Sill Extended to sit brickmould", "Brickmould flush with the ground", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (55) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                ' Door Glass Family gets thirteen separate unconditional rules in a row. Each
                ' repeats the Nothing check, so if the question is absent all thirteen are
                ' skipped.
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Cut Out - No Glass, With Glass Moulding")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75414, "Door Panel", "Door Glass Family", "Cut Out - No Glass, With Glass Moulding", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (55) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                ' Like every rule in this run, this one hides a single glass family by its exact
                ' caption. The history call passes the identical caption.
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Novatech Complete Line Glass")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75325, "Door Panel", "Door Glass Family", "Novatech Complete Line Glass", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (55) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Specialty Complete Line Glass")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75326, "Door Panel", "Door Glass Family", "Specialty Complete Line Glass", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (55) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "ODL Complete Line Glass")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75327, "Door Panel", "Door Glass Family", "ODL Complete Line Glass", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (55) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Specialty Quick Ship Glass")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75328, "Door Panel", "Door Glass Family", "Specialty Quick Ship Glass", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (55) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Novatech Quick Ship Glass")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75329, "Door Panel", "Door Glass Family", "Novatech Quick Ship Glass", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (55) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                ' This caption is shorter than its neighbours and lacks the trailing word used by
                ' most of them. Copy it exactly when editing, because the string is the only
                ' reference to the answer.
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Standard Quick Ship")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75330, "Door Panel", "Door Glass Family", "Standard Quick Ship", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (55) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Trimlite Quick Ship Glass")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75331, "Door Panel", "Door Glass Family", "Trimlite Quick Ship Glass", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (55) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Verre Quick Ship Select")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75332, "Door Panel", "Door Glass Family", "Verre Quick Ship Select", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (55) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Vitre-Art Quick Ship Glass")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75333, "Door Panel", "Door Glass Family", "Vitre-Art Quick Ship Glass", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (55) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                ' The complete line and quick ship captions differ only in their wording. Hiding
                ' one leaves the other visible unless it has its own rule, as each does here.
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Trimlite Complete Line Glass")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75334, "Door Panel", "Door Glass Family", "Trimlite Complete Line Glass", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (55) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Verre Complete Line Select")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75335, "Door Panel", "Door Glass Family", "Verre Complete Line Select", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            'QuestionMapAction (55) ActionType - ROP_HideDisAllowed
            'Push action down to the Answers Component (Question)
            If Not winProps.Q56_DoorPanel_DoorGlassFamily Is Nothing Then
                ' This is the last rule of the method. The visible answers on each question are
                ' whatever the rules above did not hide, plus Mill Finish for Economy windows.
                winProps.Q56_DoorPanel_DoorGlassFamily.Answers.SetVisible(False, "Vitre-Art Complete Line Glass")
                If SeldaVexAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75336, "Door Panel", "Door Glass Family", "Vitre-Art Complete Line Glass", SharedLibrary.QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub

#End Region

#End Region

End Class
