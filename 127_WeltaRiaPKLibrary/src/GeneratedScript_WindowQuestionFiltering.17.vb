' Hides Sill Depth answers on a window's Frame questions when they do not fit the chosen jamb.
' R64308 reads the Brickmould or Nail Fin answer and the Sill Extended to sit brickmould answer,
' then passes its four arguments on to at most one follow-on rule, because the three tests exclude
' each other. R64355 and R64363 then run independent threshold checks. Each check hides one or two
' answers on winProps.Q110_Frame_SillDepth and, when ParadigmPlusAppConfig.CanViewQAScriptHistory
' is set, logs a FilteredAnswer entry against winProps.oWindow. Answers are only ever hidden here,
' so the order of the blocks does not change which answers end up hidden.
Imports System.Math
Imports WeltaRia.PK
Imports WeltaRia.Interface
Imports WeltaRia.VSA.CommonFeature
Imports WeltaRia.VSA.EngineeringFeature
Imports WeltaRia.User
Imports WeltaRia.CommonLibrary
Imports WeltaRiaConveyor
Imports System.Data.OleDb

Imports WeltaRia.DataAccessInterface
Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering



    ''' <summary>
    ''' Routes on the Brickmould or Nail Fin answer. "Unanswered", "None" and "Nail Fin Only" go to
    ''' R64355. Any other answer lets the Sill Extended answer pick R64363 or R64357.
    ''' </summary>
    <JitInPKCaching()> Private Sub WindowQuestionFiltering_R64308(ByVal SourceWindow As AWindow, _
                                    ByVal wrapProps As WrapInfo_WNF, _
                                    ByVal winProps As WindowInfo_WNF, _
                                    ByVal wsProps As WindowSetInfo_WNF)



        'Triggered by:Brickmould or Nail Fin Answer

        If winProps.QV98_Frame_BrickmouldorNailFinAnswer = "Unanswered" _
           OrElse winProps.QV98_Frame_BrickmouldorNailFinAnswer = "None" _
           OrElse winProps.QV98_Frame_BrickmouldorNailFinAnswer = "Nail Fin Only" Then
            WindowQuestionFiltering_R64355(SourceWindow, wrapProps, winProps, wsProps)
        End If


        ' These three inequalities are the exact negation of the test above, so this branch and
        ' the next run only when R64355 did not.
        If winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso _
          winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso _
          winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only" AndAlso _
          winProps.QV113_Frame_SillExtendedtositbrickmouldAnswer = "Brickmould flush with the ground" Then
            WindowQuestionFiltering_R64363(SourceWindow, wrapProps, winProps, wsProps)
        End If


        If winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso _
           winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso _
           winProps.QV98_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only" AndAlso _
           winProps.QV113_Frame_SillExtendedtositbrickmouldAnswer = "Sill extended to sit brickmould" Then
            ' Differs from the block above only in the Sill Extended answer, so at most one of
            ' R64363 and R64357 runs. A brickmould answer with any other Sill Extended answer
            ' calls nothing.
            WindowQuestionFiltering_R64357(SourceWindow, wrapProps, winProps, wsProps)
        End If

    End Sub

    ''' <summary>
    ''' Runs when there is no brickmould. AndAlso binds tighter than OrElse, so each condition reads
    ''' as (custom jamb AndAlso width limit) OrElse depth limit. In every block, the depth or
    ''' jamb-width limit equals the answer's own depth, for example 4 9/16 is 4.5625.
    ''' </summary>
    <JitInPKCaching()> Private Sub WindowQuestionFiltering_R64355(ByVal SourceWindow As AWindow, _
                              ByVal wrapProps As WrapInfo_WNF, _
                              ByVal winProps As WindowInfo_WNF, _
                              ByVal wsProps As WindowSetInfo_WNF)



        'Triggered by: Jamb Width Answer or Career
        'Filters out unavaliable Sill Depths 


        If winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV88_Frame_CustomJambOverallWidthFloatValue > 9.5625 _
     OrElse winProps.QV106_Frame_BaseJambDepthFloatValue > 4.5625 Then
            ' Example: a base jamb depth of 5.0 exceeds 4.5625 and hides 4 9/16 whatever the Jamb
            ' Width answer is. A custom overall width of 10.0 also hides it, while exactly 9.5625
            ' keeps it. A null Sill Depth question skips both the hide and the history entry.
            If Not winProps.Q110_Frame_SillDepth Is Nothing Then
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "4 9/16""")

                ' History is written only when this flag is set; the hide above happens either
                ' way.
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then

                    AddQAScriptHistory(ruleID:=64307, QuestionGroup:="Frame", Question:="Sill Depth", Answer:="4 9/16""", Action:=QAHistoryActions.FilteredAnswer, Value:="", context:=winProps.oWindow)


                End If
            End If
        End If



        ' The first and third clauses together cover iPConf both zero and nonzero. So any custom
        ' overall width under 4.5625 hides this answer whatever the product type. The upper tests
        ' use custom width over 9.5625 and jamb width QV119 over 5.8125 (5 13/16), not base jamb
        ' depth.
        If Not winProps.iPConf = 0 AndAlso winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV88_Frame_CustomJambOverallWidthFloatValue < 4.5625 _
OrElse winProps.iBasePType <> ProductTypes.U_Series AndAlso winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV88_Frame_CustomJambOverallWidthFloatValue < 4.5625 _
OrElse winProps.iPConf = 0 AndAlso winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV88_Frame_CustomJambOverallWidthFloatValue < 4.5625 _
OrElse winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV88_Frame_CustomJambOverallWidthFloatValue > 9.5625 _
OrElse winProps.QV119_Frame_JambWidthFloatValue > 5.8125 Then
            If Not winProps.Q110_Frame_SillDepth Is Nothing Then
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "5 13/16"" (w/ 1 1/4"" Extended Sill)")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then

                    AddQAScriptHistory(ruleID:=64309, QuestionGroup:="Frame", Question:="Sill Depth", Answer:="5 13/16"" (w/ 1 1/4"" Extended Sill)", Action:=QAHistoryActions.FilteredAnswer, Value:="", context:=winProps.oWindow)


                End If
                End If
            End If




        ' Same shape as the 4 9/16 block, moved to 6 1/16: a custom width over 11.0625 (6.0625 +
        ' 5) or a base jamb depth over 6.0625 hides it.
        If winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV88_Frame_CustomJambOverallWidthFloatValue > 11.0625 _
OrElse winProps.QV106_Frame_BaseJambDepthFloatValue > 6.0625 Then
            If Not winProps.Q110_Frame_SillDepth Is Nothing Then
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "6 1/16"" (w/ 1 1/2"" Extended Sill)")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then

                    AddQAScriptHistory(ruleID:=72901, QuestionGroup:="Frame", Question:="Sill Depth", Answer:="6 1/16"" (w/ 1 1/2"" Extended Sill)", Action:=QAHistoryActions.FilteredAnswer, Value:="", context:=winProps.oWindow)


                End If
            End If
        End If


        ' 6 9/16 is 6.5625, and the custom limit 11.5625 keeps the same gap of 5. A base depth of
        ' 6.5 keeps this answer, but 6.6 hides it.
        If winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV88_Frame_CustomJambOverallWidthFloatValue > 11.5625 _
            OrElse winProps.QV106_Frame_BaseJambDepthFloatValue > 6.5625 Then
            If Not winProps.Q110_Frame_SillDepth Is Nothing Then
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "6 9/16""")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then

                    AddQAScriptHistory(ruleID:=64310, QuestionGroup:="Frame", Question:="Sill Depth", Answer:="6 9/16""", Action:=QAHistoryActions.FilteredAnswer, Value:="", context:=winProps.oWindow)


                End If
            End If
        End If


        ' A non-U_Series unit, or any unit with iPConf of 0, hides this answer below 4.5625, which
        ' already covers the U_Series/iPConf 0 clause at 3.5625. So only a U_Series unit with
        ' nonzero iPConf keeps it at, for example, a custom width of 4.0. It is also hidden above
        ' 12.25, for a jamb width over 7.8125, or for Box to Box - Modular mulling.
        If winProps.iBasePType = ProductTypes.U_Series AndAlso winProps.iPConf = 0 AndAlso winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV88_Frame_CustomJambOverallWidthFloatValue < 3.5625 _
 OrElse winProps.iBasePType <> ProductTypes.U_Series AndAlso winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV88_Frame_CustomJambOverallWidthFloatValue < 4.5625 _
 OrElse winProps.iPConf = 0 AndAlso winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV88_Frame_CustomJambOverallWidthFloatValue < 4.5625 _
OrElse winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV88_Frame_CustomJambOverallWidthFloatValue > 12.25 _
OrElse winProps.QV119_Frame_JambWidthFloatValue > 7.8125 _
OrElse winProps.QV47_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular" Then
            If Not winProps.Q110_Frame_SillDepth Is Nothing Then
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "7 13/16"" LP (w/ 3 1/4"" Extended Sill)")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then

                    AddQAScriptHistory(ruleID:=64311, QuestionGroup:="Frame", Question:="Sill Depth", Answer:="7 13/16"" LP (w/ 3 1/4"" Extended Sill)", Action:=QAHistoryActions.FilteredAnswer, Value:="", context:=winProps.oWindow)


                End If
            End If
        End If


        ' 8 1/16 is 8.0625, hidden for a custom width over 13.0625 or a base jamb depth over
        ' 8.0625. R64363 has no such check, so with brickmould flush with the ground this answer
        ' is left as it is.
        If winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV88_Frame_CustomJambOverallWidthFloatValue > 13.0625 _
            OrElse winProps.QV106_Frame_BaseJambDepthFloatValue > 8.0625 Then
            If Not winProps.Q110_Frame_SillDepth Is Nothing Then
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "8 1/16"" (w/ 3 1/2"" Extended Sill)")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then

                    AddQAScriptHistory(ruleID:=73180, QuestionGroup:="Frame", Question:="Sill Depth", Answer:="8 1/16"" (w/ 3 1/2"" Extended Sill)", Action:=QAHistoryActions.FilteredAnswer, Value:="", context:=winProps.oWindow)


                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs when a brickmould sits flush with the ground. Unlike R64355, every custom lower bound
    ''' is 4.5625 regardless of product type or iPConf, and the depth tests use jamb width QV119
    ''' rather than base jamb depth.
    ''' </summary>
    <JitInPKCaching()> Private Sub WindowQuestionFiltering_R64363(ByVal SourceWindow As AWindow, _
                                ByVal wrapProps As WrapInfo_WNF, _
                                ByVal winProps As WindowInfo_WNF, _
                                ByVal wsProps As WindowSetInfo_WNF)

        'Triggered by:Brickmould or Nail Fin Answer,Jamb Width Answer or Career, Sill Extended to sit answer



        If winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV88_Frame_CustomJambOverallWidthFloatValue < 4.5625 _
         OrElse winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV88_Frame_CustomJambOverallWidthFloatValue > 9.5625 _
        OrElse winProps.QV119_Frame_JambWidthFloatValue > 4.5625 _
      Then

            ' One condition hides both 4 9/16 and 5 13/16. It triggers for a custom width outside
            ' 4.5625 to 9.5625, or a jamb width over 4.5625. For example, a jamb width of 5.0
            ' removes both answers, even though 5.0 is under 5 13/16.
            If Not winProps.Q110_Frame_SillDepth Is Nothing Then
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "4 9/16""")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then

                    AddQAScriptHistory(ruleID:=64362, QuestionGroup:="Frame", Question:="Sill Depth", Answer:="4 9/16""", Action:=QAHistoryActions.FilteredAnswer, Value:="", context:=winProps.oWindow)
                End If
            End If

            ' A second, separate hide under the same condition, logged with its own rule ID 64364.
            If Not winProps.Q110_Frame_SillDepth Is Nothing Then
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "5 13/16"" (w/ 1 1/4"" Extended Sill)")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then

                    AddQAScriptHistory(ruleID:=64364, QuestionGroup:="Frame", Question:="Sill Depth", Answer:="5 13/16"" (w/ 1 1/4"" Extended Sill)", Action:=QAHistoryActions.FilteredAnswer, Value:="", context:=winProps.oWindow)


                End If
            End If
        End If


        ' This upper custom limit is 11.0625, as in R64355, while the nearby blocks use their own limits. Each
        ' block stands alone, so changing one limit changes one answer only.
        If winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV88_Frame_CustomJambOverallWidthFloatValue < 4.5625 _
            OrElse winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV88_Frame_CustomJambOverallWidthFloatValue > 11.0625 _
         OrElse winProps.QV119_Frame_JambWidthFloatValue > 6.0625 Then
            If Not winProps.Q110_Frame_SillDepth Is Nothing Then
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "6 1/16"" (w/ 1 1/2"" Extended Sill)")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then

                    AddQAScriptHistory(ruleID:=72902, QuestionGroup:="Frame", Question:="Sill Depth", Answer:="6 1/16"" (w/ 1 1/2"" Extended Sill)", Action:=QAHistoryActions.FilteredAnswer, Value:="", context:=winProps.oWindow)


                End If
            End If
        End If


        ' To keep 6 9/16, a custom width must lie within 4.5625 to 11.5625 and the jamb width must
        ' be at most 6.5625. A value exactly on a limit keeps the answer, because every test is
        ' strict.
        If winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV88_Frame_CustomJambOverallWidthFloatValue < 4.5625 _
                 OrElse winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV88_Frame_CustomJambOverallWidthFloatValue > 11.5625 _
                 OrElse winProps.QV119_Frame_JambWidthFloatValue > 6.5625 _
                Then

            If Not winProps.Q110_Frame_SillDepth Is Nothing Then
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "6 9/16""")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then

                    AddQAScriptHistory(ruleID:=64365, QuestionGroup:="Frame", Question:="Sill Depth", Answer:="6 9/16""", Action:=QAHistoryActions.FilteredAnswer, Value:="", context:=winProps.oWindow)


                End If
            End If
        End If


        ' Same as the last block of R64355, except the custom lower bound is 4.5625 for every
        ' product. So a U_Series unit with nonzero iPConf and a custom width of 4.0 loses this
        ' answer here.
        If winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV88_Frame_CustomJambOverallWidthFloatValue < 4.5625 _
       OrElse winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV88_Frame_CustomJambOverallWidthFloatValue > 12.25 _
      OrElse winProps.QV119_Frame_JambWidthFloatValue > 7.8125 _
      OrElse winProps.QV47_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular" Then
            If Not winProps.Q110_Frame_SillDepth Is Nothing Then
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, "7 13/16"" LP (w/ 3 1/4"" Extended Sill)")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then

                    AddQAScriptHistory(ruleID:=64366, QuestionGroup:="Frame", Question:="Sill Depth", Answer:="7 13/16"" LP (w/ 3 1/4"" Extended Sill)", Action:=QAHistoryActions.FilteredAnswer, Value:="", context:=winProps.oWindow)


                End If
            End If
        End If

    End Sub


End Class
