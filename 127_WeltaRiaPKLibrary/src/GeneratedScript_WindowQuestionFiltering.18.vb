' Narrows the Sill Depth question's answer list for one window by hiding answers that do not fit
' the frame's jamb width, product type, configuration, series, sill, trim and mulling choices.
' Both rule methods only read values already gathered on winProps and act through
' Q110_Frame_SillDepth.Answers.SetVisible(False, text), naming each answer by its exact display
' text. Each block rebuilds a Boolean from scratch, ORs its scenarios by testing the next one only
' while the result is still False, then hides its answers when the result is True. Neither method
' ever calls SetVisible with True, so each call can only narrow the list. Every hide is also
' written to the QA script history when the app configuration allows it.
Imports WeltaRia
Imports System
Imports WeltaRia.PKLibrary.SCRIPT.SharedLibrary

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

#Region "Rules"
    ''' <summary>
    ''' Hides up to five Sill Depth answers: the first unconditionally, the other four when any of
    ''' five scenarios holds. The scenarios repeat in every block and only the final width threshold
    ''' changes (4.5625, 5.8125, 5.3125, 6.5625). The last block also tests for modular box-to-box
    ''' mulling. Example: an unconfigured casement with jamb answer "Other (Jamb Extension
    ''' Included)" and custom overall width 3.0 meets the first scenario in every block, so all five
    ''' answers are hidden.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R64357(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        Dim RuleResult As Boolean
        ' The pre-evaluation is fixed at True, so "4 9/16"" is hidden for every window that has
        ' the Sill Depth question.
        RuleResult = True 'PreEvaluationProcess

        If (RuleResult = True) Then
            ' A missing Sill Depth question turns the block into a no-op, history entry included.
            If (winProps.Q110_Frame_SillDepth IsNot Nothing) Then
                'SetVisible
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "4 9/16""")
                ' History is recorded only when the app configuration allows viewing it, and it
                ' logs the same answer text that was just hidden.
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(64356, "Frame", "Sill Depth", "4 9/16""", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If

        ' First scenario: an unconfigured casement with the extension jamb answer and a custom
        ' overall width under 3.5625. Because AndAlso short-circuits, the width is read only when
        ' the earlier tests pass.
        RuleResult = (winProps.iBasePType = ProductTypes.Casement) AndAlso (winProps.iPConf = ProductConfigurations.None) AndAlso (winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") 'EvaluateScenarios
        RuleResult = RuleResult AndAlso (winProps.QV88_Frame_CustomJambOverallWidthFloatValue < 3.5625F) 'EvaluateScenarios

        ' Each later scenario runs only while no earlier one matched, which makes the chain an OR.
        ' An unconfigured casement fails the next two scenarios, so with a custom width of, say,
        ' 4.0 it falls through to the last two tests.
        If (RuleResult = False) Then
            RuleResult = (winProps.iBasePType <> ProductTypes.Casement) AndAlso (winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") 'EvaluateScenarios
            RuleResult = RuleResult AndAlso (winProps.QV88_Frame_CustomJambOverallWidthFloatValue < 4.5625F) 'EvaluateScenarios
        End If

        If (RuleResult = False) Then
            RuleResult = (winProps.iPConf <> ProductConfigurations.None) AndAlso (winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") 'EvaluateScenarios
            RuleResult = RuleResult AndAlso (winProps.QV88_Frame_CustomJambOverallWidthFloatValue < 4.5625F) 'EvaluateScenarios
        End If

        If (RuleResult = False) Then
            ' Custom widths above the threshold also hide the answer. A width of exactly 4.5625
            ' passes neither this test nor the under-4.5625 tests, so at that value only the final
            ' jamb-width test can hide the answer.
            RuleResult = (winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") 'EvaluateScenarios
            RuleResult = RuleResult AndAlso (winProps.QV88_Frame_CustomJambOverallWidthFloatValue > 4.5625F) 'EvaluateScenarios
        End If

        If (RuleResult = False) Then
            ' The last fallback uses the numeric jamb width QV119 instead of the custom overall
            ' width, with the same threshold as the test above. It applies whatever the jamb
            ' answer is.
            RuleResult = (winProps.QV119_Frame_JambWidthFloatValue > 4.5625F) 'EvaluateScenarios
        End If

        ' Example: a non-casement with the extension jamb answer and custom width 5.0 fails
        ' scenario two, since 5.0 is not under 4.5625. It passes scenario four, since 5.0 is above
        ' 4.5625, so "5 13/16"" (w/ 1 1/4"" Extended Sill)" is hidden.
        If (RuleResult = True) Then
            If (winProps.Q110_Frame_SillDepth IsNot Nothing) Then
                'SetVisible
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "5 13/16"" (w/ 1 1/4"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(64358, "Frame", "Sill Depth", "5 13/16"" (w/ 1 1/4"" Extended Sill)", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If

        ' The result is rebuilt from scratch so the previous block's outcome does not carry over.
        ' The first three scenarios repeat the block above unchanged.
        RuleResult = (winProps.iBasePType = ProductTypes.Casement) AndAlso (winProps.iPConf = ProductConfigurations.None) AndAlso (winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") 'EvaluateScenarios
        RuleResult = RuleResult AndAlso (winProps.QV88_Frame_CustomJambOverallWidthFloatValue < 3.5625F) 'EvaluateScenarios

        If (RuleResult = False) Then
            RuleResult = (winProps.iBasePType <> ProductTypes.Casement) AndAlso (winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") 'EvaluateScenarios
            RuleResult = RuleResult AndAlso (winProps.QV88_Frame_CustomJambOverallWidthFloatValue < 4.5625F) 'EvaluateScenarios
        End If

        If (RuleResult = False) Then
            RuleResult = (winProps.iPConf <> ProductConfigurations.None) AndAlso (winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") 'EvaluateScenarios
            RuleResult = RuleResult AndAlso (winProps.QV88_Frame_CustomJambOverallWidthFloatValue < 4.5625F) 'EvaluateScenarios
        End If

        If (RuleResult = False) Then
            RuleResult = (winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") 'EvaluateScenarios
            ' Only this upper threshold differs. With the custom width 5.0 example, 5.0 > 5.8125
            ' fails, so this answer stays visible unless an earlier scenario matched or QV119
            ' exceeds 5.8125.
            RuleResult = RuleResult AndAlso (winProps.QV88_Frame_CustomJambOverallWidthFloatValue > 5.8125F) 'EvaluateScenarios
        End If

        If (RuleResult = False) Then
            RuleResult = (winProps.QV119_Frame_JambWidthFloatValue > 5.8125F) 'EvaluateScenarios
        End If

        If (RuleResult = True) Then
            If (winProps.Q110_Frame_SillDepth IsNot Nothing) Then
                'SetVisible
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "6 1/16"" (w/ 1 1/2 Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(72903, "Frame", "Sill Depth", "6 1/16"" (w/ 1 1/2 Extended Sill)", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If

        ' Same scenarios with upper threshold 5.3125, which lies between the two previous
        ' thresholds. The width 5.0 example therefore keeps "6 9/16"" visible unless QV119 exceeds
        ' 5.3125.
        RuleResult = (winProps.iBasePType = ProductTypes.Casement) AndAlso (winProps.iPConf = ProductConfigurations.None) AndAlso (winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") 'EvaluateScenarios
        RuleResult = RuleResult AndAlso (winProps.QV88_Frame_CustomJambOverallWidthFloatValue < 3.5625F) 'EvaluateScenarios

        If (RuleResult = False) Then
            RuleResult = (winProps.iBasePType <> ProductTypes.Casement) AndAlso (winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") 'EvaluateScenarios
            RuleResult = RuleResult AndAlso (winProps.QV88_Frame_CustomJambOverallWidthFloatValue < 4.5625F) 'EvaluateScenarios
        End If

        If (RuleResult = False) Then
            RuleResult = (winProps.iPConf <> ProductConfigurations.None) AndAlso (winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") 'EvaluateScenarios
            RuleResult = RuleResult AndAlso (winProps.QV88_Frame_CustomJambOverallWidthFloatValue < 4.5625F) 'EvaluateScenarios
        End If

        If (RuleResult = False) Then
            RuleResult = (winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") 'EvaluateScenarios
            RuleResult = RuleResult AndAlso (winProps.QV88_Frame_CustomJambOverallWidthFloatValue > 5.3125F) 'EvaluateScenarios
        End If

        If (RuleResult = False) Then
            RuleResult = (winProps.QV119_Frame_JambWidthFloatValue > 5.3125F) 'EvaluateScenarios
        End If

        If (RuleResult = True) Then
            If (winProps.Q110_Frame_SillDepth IsNot Nothing) Then
                'SetVisible
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "6 9/16""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(64359, "Frame", "Sill Depth", "6 9/16""", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If

        ' The final block uses the highest threshold, 6.5625, and adds one more fallback after the
        ' width tests.
        RuleResult = (winProps.iBasePType = ProductTypes.Casement) AndAlso (winProps.iPConf = ProductConfigurations.None) AndAlso (winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") 'EvaluateScenarios
        RuleResult = RuleResult AndAlso (winProps.QV88_Frame_CustomJambOverallWidthFloatValue < 3.5625F) 'EvaluateScenarios

        If (RuleResult = False) Then
            RuleResult = (winProps.iBasePType <> ProductTypes.Casement) AndAlso (winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") 'EvaluateScenarios
            RuleResult = RuleResult AndAlso (winProps.QV88_Frame_CustomJambOverallWidthFloatValue < 4.5625F) 'EvaluateScenarios
        End If

        If (RuleResult = False) Then
            RuleResult = (winProps.iPConf <> ProductConfigurations.None) AndAlso (winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") 'EvaluateScenarios
            RuleResult = RuleResult AndAlso (winProps.QV88_Frame_CustomJambOverallWidthFloatValue < 4.5625F) 'EvaluateScenarios
        End If

        If (RuleResult = False) Then
            RuleResult = (winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") 'EvaluateScenarios
            RuleResult = RuleResult AndAlso (winProps.QV88_Frame_CustomJambOverallWidthFloatValue > 6.5625F) 'EvaluateScenarios
        End If

        If (RuleResult = False) Then
            RuleResult = (winProps.QV119_Frame_JambWidthFloatValue > 6.5625F) 'EvaluateScenarios
        End If

        If (RuleResult = False) Then
            ' Only this block hides its answer for "Box to Box - Modular" mulling. That test
            ' applies whatever the jamb values are, once no width scenario has matched.
            RuleResult = (winProps.QV47_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular") 'EvaluateScenarios
        End If

        If (RuleResult = True) Then
            If (winProps.Q110_Frame_SillDepth IsNot Nothing) Then
                'SetVisible
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "7 13/16"" LP (w/ 3 1/4"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(64360, "Frame", "Sill Depth", "7 13/16"" LP (w/ 3 1/4"" Extended Sill)", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If

    End Sub
    ''' <summary>
    ''' Ties each Sill Depth answer to one standard jamb width. Most blocks hide their answers
    ''' whenever the jamb width answer is not one particular "Standard Jamb Width - No Extension"
    ''' choice, so an answer stays offered only with its matching jamb. Several jamb texts key more
    ''' than one block, each paired with different sill depths. Example: with jamb "5 1/2""
    ''' (Standard Jamb Width - No Extension)", every block except the three keyed to that text hides
    ''' its answers. That leaves "5 1/2"", "6 3/4"" (w/ 1 1/4"" Extended Sill)" and "7 1/2"" (w/ 2""
    ''' Extended Sill)". With "Other (Jamb Extension Included)", every answer named here is hidden.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R62350(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        Dim RuleResult As Boolean

        ' Comparison is on the full display text. A doubled quote inside the literal is one quote
        ' character, so the stored answer must hold the inch mark and the whole parenthetical to
        ' match.
        RuleResult = Not ((winProps.QV76_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)"))  'PreEvaluationProcess
        If (RuleResult = True) Then
            If (winProps.Q110_Frame_SillDepth IsNot Nothing) Then
                'SetVisible
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "4 9/16""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(62349, "Frame", "Sill Depth", "4 9/16""", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If

        ' Keyed to the 5 1/2"" jamb, like the blocks at 194 and 212.
        RuleResult = Not ((winProps.QV76_Frame_JambWidthAnswer = "5 1/2"" (Standard Jamb Width - No Extension)"))  'PreEvaluationProcess
        If (RuleResult = True) Then
            If (winProps.Q110_Frame_SillDepth IsNot Nothing) Then
                'SetVisible
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "5 1/2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(62352, "Frame", "Sill Depth", "5 1/2""", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If

        ' Keyed to the 4 5/8"" jamb again. This block hides two answers under one result, and each
        ' answer has its own null check and history entry.
        RuleResult = Not ((winProps.QV76_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)"))  'PreEvaluationProcess
        If (RuleResult = True) Then
            If (winProps.Q110_Frame_SillDepth IsNot Nothing) Then
                'SetVisible
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "5 13/16"" (w/ 1 1/4"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(62351, "Frame", "Sill Depth", "5 13/16"" (w/ 1 1/4"" Extended Sill)", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If

            If (winProps.Q110_Frame_SillDepth IsNot Nothing) Then
                'SetVisible
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "6 9/16"" (w/ 2"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(62448, "Frame", "Sill Depth", "6 9/16"" (w/ 2"" Extended Sill)", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If

        ' Keyed to the 6 5/8"" jamb. The plain "6 9/16"" answer hidden here is also one R64357 can
        ' hide by custom width, so either condition removes it.
        RuleResult = Not ((winProps.QV76_Frame_JambWidthAnswer = "6 5/8"" (Standard Jamb Width - No Extension)"))  'PreEvaluationProcess
        If (RuleResult = True) Then
            If (winProps.Q110_Frame_SillDepth IsNot Nothing) Then
                'SetVisible
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "6 9/16""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(62353, "Frame", "Sill Depth", "6 9/16""", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If

        RuleResult = Not ((winProps.QV76_Frame_JambWidthAnswer = "5 1/2"" (Standard Jamb Width - No Extension)"))  'PreEvaluationProcess
        If (RuleResult = True) Then
            If (winProps.Q110_Frame_SillDepth IsNot Nothing) Then
                'SetVisible
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "6 3/4"" (w/ 1 1/4"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(62354, "Frame", "Sill Depth", "6 3/4"" (w/ 1 1/4"" Extended Sill)", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If

        ' Keyed to the 7 1/4"" jamb, as are the blocks at 251 and 269.
        RuleResult = Not ((winProps.QV76_Frame_JambWidthAnswer = "7 1/4"" (Standard Jamb Width - No Extension)"))  'PreEvaluationProcess
        If (RuleResult = True) Then
            If (winProps.Q110_Frame_SillDepth IsNot Nothing) Then
                'SetVisible
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "7 1/4""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(62355, "Frame", "Sill Depth", "7 1/4""", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If

        RuleResult = Not ((winProps.QV76_Frame_JambWidthAnswer = "5 1/2"" (Standard Jamb Width - No Extension)"))  'PreEvaluationProcess
        If (RuleResult = True) Then
            If (winProps.Q110_Frame_SillDepth IsNot Nothing) Then
                'SetVisible
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "7 1/2"" (w/ 2"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(62356, "Frame", "Sill Depth", "7 1/2"" (w/ 2"" Extended Sill)", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If

        ' Unlike the other blocks, a False result here runs fallback scenarios instead of ending
        ' the block. The fallbacks are tried only when the jamb answer equals the 6 5/8"" text,
        ' and they are ORed in order.
        RuleResult = Not ((winProps.QV76_Frame_JambWidthAnswer = "6 5/8"" (Standard Jamb Width - No Extension)"))  'PreEvaluationProcess
        If (RuleResult = False) Then
            ' Both fallbacks require series 1, the 4 5/8"" jamb text and a low profile sill. They
            ' differ only in the brickmould or nail fin answer: "None" in the first, "Nail Fin
            ' Only" in the second.
            RuleResult = (winProps.iSeriesID = 1) AndAlso (winProps.QV76_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)") 'EvaluateScenarios
            RuleResult = RuleResult AndAlso (winProps.QV92_Frame_SillTypeAnswer = "Low Profile Sill") 'EvaluateScenarios
            RuleResult = RuleResult AndAlso (winProps.QV98_Frame_BrickmouldorNailFinAnswer = "None") 'EvaluateScenarios
        End If

        If (RuleResult = False) Then
            RuleResult = (winProps.iSeriesID = 1) AndAlso (winProps.QV76_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)") 'EvaluateScenarios
            RuleResult = RuleResult AndAlso (winProps.QV92_Frame_SillTypeAnswer = "Low Profile Sill") 'EvaluateScenarios
            RuleResult = RuleResult AndAlso (winProps.QV98_Frame_BrickmouldorNailFinAnswer = "Nail Fin Only") 'EvaluateScenarios
        End If

        ' "7 13/16"" (w/ 1 1/4"" Extended Sill)" is hidden whenever the jamb answer is not the 6
        ' 5/8"" text, and also whenever a fallback matched.
        If (RuleResult = True) Then
            If (winProps.Q110_Frame_SillDepth IsNot Nothing) Then
                'SetVisible
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "7 13/16"" (w/ 1 1/4"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(62357, "Frame", "Sill Depth", "7 13/16"" (w/ 1 1/4"" Extended Sill)", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If

        ' The LP answer hidden here can also be hidden by R64357's last block. Since neither
        ' method re-shows answers, either condition is enough to hide it.
        RuleResult = Not ((winProps.QV76_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)"))  'PreEvaluationProcess
        If (RuleResult = True) Then
            If (winProps.Q110_Frame_SillDepth IsNot Nothing) Then
                'SetVisible
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "7 13/16"" LP (w/ 3 1/4"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(62461, "Frame", "Sill Depth", "7 13/16"" LP (w/ 3 1/4"" Extended Sill)", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If

        RuleResult = Not ((winProps.QV76_Frame_JambWidthAnswer = "7 1/4"" (Standard Jamb Width - No Extension)"))  'PreEvaluationProcess
        If (RuleResult = True) Then
            If (winProps.Q110_Frame_SillDepth IsNot Nothing) Then
                'SetVisible
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "8 1/2"" (w/ 1 1/4"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(62358, "Frame", "Sill Depth", "8 1/2"" (w/ 1 1/4"" Extended Sill)", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If

        ' Keyed to the 6 5/8"" jamb, pairing it with the 2"" extended sill depth.
        RuleResult = Not ((winProps.QV76_Frame_JambWidthAnswer = "6 5/8"" (Standard Jamb Width - No Extension)"))  'PreEvaluationProcess
        If (RuleResult = True) Then
            If (winProps.Q110_Frame_SillDepth IsNot Nothing) Then
                'SetVisible
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "8 9/16"" (w/ 2"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(62359, "Frame", "Sill Depth", "8 9/16"" (w/ 2"" Extended Sill)", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If

        ' Keyed to the 7 1/4"" jamb. Like the block at 170, one result hides two answers, each
        ' with its own null check and history entry.
        RuleResult = Not ((winProps.QV76_Frame_JambWidthAnswer = "7 1/4"" (Standard Jamb Width - No Extension)"))  'PreEvaluationProcess
        If (RuleResult = True) Then
            If (winProps.Q110_Frame_SillDepth IsNot Nothing) Then
                'SetVisible
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "9 1/4"" (w/ 2"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(62360, "Frame", "Sill Depth", "9 1/4"" (w/ 2"" Extended Sill)", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If

            If (winProps.Q110_Frame_SillDepth IsNot Nothing) Then
                'SetVisible
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "11 1/4"" (w/ 4"" Extended Sill)")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(62361, "Frame", "Sill Depth", "11 1/4"" (w/ 4"" Extended Sill)", SharedLibrary.QAHistoryActions.SetVisible, "", winProps.oWindow)
            End If
        End If

    End Sub
#End Region

End Class
