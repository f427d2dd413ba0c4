' Applies per-window rules that filter configuration questions. Some rules remove answer choices
' from the Brickmould or Nail Fin question, and others show or hide the storm door prep questions,
' based on answers already held in winProps. Every change first checks that the target question
' object exists. When ParadigmPlusAppConfig.CanViewQAScriptHistory is on, each change is also
' logged through AddQAScriptHistory with its own numeric id, the question's group and name, the
' answer text and the action. Inside a rule, later steps can override earlier ones, so a hide that
' follows a show wins. A custom condition result is cached on winProps through a CFNotSet_/CF_
' flag pair, so it is worked out only once per winProps.
Imports ZALDETIA.Debug.PerformanceProfiling
Imports WeltaRia.RulesLibrary
Imports WeltaRia.VSAPKLibrary
Imports CommonLib = ZALDETIA.Tools
Imports ZALDETIA.DataLayer

Imports WeltaRia
Imports WeltaRia.RulesLibrary.WindowGroupSynchronization
Partial Public Class GeneratedScript_WindowQuestionFiltering
   Inherits NonCS_WindowQuestionFiltering
#Region "Window Scope Filtering"

#Region "RULE: WindowQuestionFiltering"


    ''' <summary>
    ''' Hides ten fixed answer choices of the Brickmould or Nail Fin question on every window. It
    ''' also hides "Special BM for Shapes" when the window has no non-rectangular shape.
    ''' SourceWindow is used only to build the custom condition parameter.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub WindowQuestionFiltering_R65602(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' The condition is the literal True, so this block always runs. Each answer has its own
        ' null check, so every hide stands alone and does not depend on the ones before it.
        If True Then
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Nail Fin Only")
                ' The history flag controls only logging. The answer is hidden whether or not the
                ' flag is set.
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(65601, "Frame", "Brickmould or Nail Fin", "Nail Fin Only", QAHistoryActions.SetVisible, "", winProps.oWindow)
                End If
            End If
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Brickmould, Ext Sill 1 1/4""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(65603, "Frame", "Brickmould or Nail Fin", "PVC Brickmould, Ext Sill 1 1/4""", QAHistoryActions.SetVisible, "", winProps.oWindow)
                End If
            End If
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(65604, "Frame", "Brickmould or Nail Fin", "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""", QAHistoryActions.SetVisible, "", winProps.oWindow)
                End If
            End If
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(65605, "Frame", "Brickmould or Nail Fin", "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""", QAHistoryActions.SetVisible, "", winProps.oWindow)
                End If
            End If
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Capped Wood Brickmould, 1 1/2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(65789, "Frame", "Brickmould or Nail Fin", "PVC Capped Wood Brickmould, 1 1/2""", QAHistoryActions.SetVisible, "", winProps.oWindow)
                End If
            End If
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Contour PVC Capped Wood Brickmould 2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(75490, "Frame", "Brickmould or Nail Fin", "Contour PVC Capped Wood Brickmould 2""", QAHistoryActions.SetVisible, "", winProps.oWindow)
                End If
            End If
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Contour Wood Brickmould 2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(75491, "Frame", "Brickmould or Nail Fin", "Contour Wood Brickmould 2""", QAHistoryActions.SetVisible, "", winProps.oWindow)
                End If
            End If
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Capped Wood Brickmould, Ext Sill 2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(65607, "Frame", "Brickmould or Nail Fin", "PVC Capped Wood Brickmould, Ext Sill 2""", QAHistoryActions.SetVisible, "", winProps.oWindow)
                End If
            End If
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Wood Brickmould, 1 1/2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(65790, "Frame", "Brickmould or Nail Fin", "Wood Brickmould, 1 1/2""", QAHistoryActions.SetVisible, "", winProps.oWindow)
                End If
            End If
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "2"" Wood Brickmould")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(65609, "Frame", "Brickmould or Nail Fin", "2"" Wood Brickmould", QAHistoryActions.SetVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' Lazily evaluates the HasNonRectangle custom condition once and caches the result on
        ' winProps, so other rules that read CF_HasNonRectangle reuse it. The not-set flag is
        ' cleared only after CustomCondition returns. If the call throws, the flag stays set and
        ' the condition is tried again on the next read.
        If winProps.CFNotSet_HasNonRectangle Then
            winProps.CF_HasNonRectangle = CustomCondition("HasNonRectangle", New NonCS_WindowQuestionFiltering.CustomWindowQuestionFilterConditionParam(SourceWindow))
            winProps.CFNotSet_HasNonRectangle = False
        End If
        ' Only windows without a non-rectangular shape lose "Special BM for Shapes". Shaped
        ' windows keep that choice unless another rule removes it.
        If (Not winProps.CF_HasNonRectangle) Then
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Special BM for Shapes")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(65807, "Frame", "Brickmould or Nail Fin", "Special BM for Shapes", QAHistoryActions.SetVisible, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Unconditionally hides seven Brickmould or Nail Fin answers. The set differs from the rule
    ''' above. It includes "PVC Capped Wood Brickmould, Ext Sill 1 1/4"", which the earlier rule
    ''' does not touch. It leaves out "Nail Fin Only", both plain wood brickmoulds, "Contour Wood
    ''' Brickmould 2"" and "Special BM for Shapes".
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub WindowQuestionFiltering_R66429(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        If True Then
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Brickmould, Ext Sill 1 1/4""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(66428, "Frame", "Brickmould or Nail Fin", "PVC Brickmould, Ext Sill 1 1/4""", QAHistoryActions.SetVisible, "", winProps.oWindow)
                End If
            End If
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(66430, "Frame", "Brickmould or Nail Fin", "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""", QAHistoryActions.SetVisible, "", winProps.oWindow)
                End If
            End If
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(66431, "Frame", "Brickmould or Nail Fin", "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""", QAHistoryActions.SetVisible, "", winProps.oWindow)
                End If
            End If
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Capped Wood Brickmould, 1 1/2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(66432, "Frame", "Brickmould or Nail Fin", "PVC Capped Wood Brickmould, 1 1/2""", QAHistoryActions.SetVisible, "", winProps.oWindow)
                End If
            End If
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Capped Wood Brickmould, Ext Sill 1 1/4""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(66433, "Frame", "Brickmould or Nail Fin", "PVC Capped Wood Brickmould, Ext Sill 1 1/4""", QAHistoryActions.SetVisible, "", winProps.oWindow)
                End If
            End If
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Contour PVC Capped Wood Brickmould 2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(75493, "Frame", "Brickmould or Nail Fin", "Contour PVC Capped Wood Brickmould 2""", QAHistoryActions.SetVisible, "", winProps.oWindow)
                End If
            End If
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Capped Wood Brickmould, Ext Sill 2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(66434, "Frame", "Brickmould or Nail Fin", "PVC Capped Wood Brickmould, Ext Sill 2""", QAHistoryActions.SetVisible, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Decides whether Prep Frame for Storm Door is visible. The question is first shown for the
    ''' patio door base type, then hidden by two later checks. Because the hides run after the show,
    ''' any hide condition wins. For example, a patio door whose Prep Groove Frame for Brick answer
    ''' is "Yes" ends up hidden.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub WindowQuestionFiltering_R65855(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        If winProps.iBasePType = ProductTypes.JWindowPatioDoor Then
            If winProps.Q96_Frame_PrepFrameforStormDoor IsNot Nothing Then
                winProps.Q96_Frame_PrepFrameforStormDoor.Visible = True
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' Showing is logged with QAHistoryActions.Visible. The hides below are logged
                    ' with QAHistoryActions.SetVisible.
                    AddQAScriptHistory(22091, "Frame", "Prep Frame for Storm Door", "", QAHistoryActions.Visible, "", winProps.oWindow)
                End If
            End If
        End If
        ' The answer is compared as an exact string, so only the text "Yes" triggers this hide.
        If winProps.QV86_Frame_PrepGrooveFrameforBrickAnswer = "Yes" Then
            If winProps.Q96_Frame_PrepFrameforStormDoor IsNot Nothing Then
                winProps.Q96_Frame_PrepFrameforStormDoor.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(43713, "Frame", "Prep Frame for Storm Door", "", QAHistoryActions.SetVisible, "", winProps.oWindow)
                End If
            End If
        End If
        ' Any single true clause hides the question. The custom jamb width hides it only when
        ' strictly between 0 and 6.5625; a width of 6.0 hides, while 0 and 7.0 do not. An assigned
        ' configuration hides it when the brickmould answer is anything but "Unanswered", "None"
        ' or "Nail Fin Only". It also hides when the configuration is neither patio vinyl transom
        ' nor side lite and the base type is not a patio door. The last clause hides it for every
        ' mulling method except "Box to Box - Modular".
        If winProps.QV76_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" OrElse _
                winProps.QV76_Frame_JambWidthAnswer = "5 1/2"" (Standard Jamb Width - No Extension)" OrElse _
                (winProps.QV88_Frame_CustomJambOverallWidthFloatValue < 6.5625F AndAlso _
                winProps.QV88_Frame_CustomJambOverallWidthFloatValue > 0) OrElse _
                (winProps.iPConf <> ProductConfigurations.Unassigned AndAlso _
                winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso _
                winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso _
                winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only") OrElse _
                winProps.QV51_UnitType_SwingOrientationAnswer = "Outswing" OrElse _
                (winProps.iPConf <> ProductConfigurations.Unassigned AndAlso _
                winProps.iPConf <> ProductConfigurations.PatioVinylTransom AndAlso _
                winProps.iBasePType <> ProductTypes.JWindowPatioDoor AndAlso _
                winProps.iPConf <> ProductConfigurations.PatioVinylSideLite) OrElse _
                winProps.QV47_UnitType_MullingConstructionMethodAnswer <> "Box to Box - Modular" Then
            If winProps.Q96_Frame_PrepFrameforStormDoor IsNot Nothing Then
                winProps.Q96_Frame_PrepFrameforStormDoor.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    AddQAScriptHistory(44941, "Frame", "Prep Frame for Storm Door", "", QAHistoryActions.SetVisible, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub


    <JitInPKCachingAttribute()> _
    Private Sub WindowQuestionFiltering_R80213(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' Shows Prep Brickmould for Storm Door only for Double-Jamb Continuous mulling with an
        ' Inswing orientation and a brickmould answer outside the seven excluded values. For
        ' example, "Wood Brickmould, 1 1/2"" passes, while "Nail Fin Only" does not. When the
        ' condition is false, this rule neither hides nor relocks the question, so its state is
        ' left as other code set it.
        If winProps.QV47_UnitType_MullingConstructionMethodAnswer = "Double-Jamb Continuous" AndAlso _
                winProps.QV51_UnitType_SwingOrientationAnswer = "Inswing" AndAlso _
                winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso _
                winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""" AndAlso _
                winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "Special BM for Shapes" AndAlso _
                winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "PVC Brickmould, Ext Sill 1 1/4""" AndAlso _
                winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only" AndAlso _
                winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""" AndAlso _
                winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "None" Then
            If winProps.Q102_Frame_PrepBrickmouldforStormDoor IsNot Nothing Then
                winProps.Q102_Frame_PrepBrickmouldforStormDoor.Visible = True
                ' Unlocking as well as showing lets the user change the answer, not just see it.
                winProps.Q102_Frame_PrepBrickmouldforStormDoor.Locked = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' Only the Visible action is logged. The unlock on the line above leaves no
                    ' history entry.
                    AddQAScriptHistory(61146, "Frame", "Prep Brickmould for Storm Door", "", QAHistoryActions.Visible, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub


#End Region 'RULE: WindowQuestionFiltering

#End Region 'Window Scope Filtering

End Class
