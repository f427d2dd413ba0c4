' Applies window question-filtering rules that hide particular answer choices or reveal and unlock
' questions, based on the window's series and the answers already chosen. Every rule method takes
' the same four arguments, reads only winProps to make its decisions, and changes the question
' objects held in winProps directly. A rule either acts unconditionally, tests a compound
' condition, or acts as a gate that passes all four arguments on to another rule, as R84594 does
' for R84595 and R87398 does for R87407 and R87408. Each change first checks that the question
' object is not Nothing. When ParadigmPlusAppConfig.CanViewQAScriptHistory is set, the change is
' also recorded through SharedLibrary.AddQAScriptHistory with its category, question caption,
' answer and action kind.
Imports WeltaRia.CoreUI.Library
Imports ZALDETIA.PKLibrary.VSAHelpers

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

#Region "Window Question Filtering"

    ''' <summary>
    ''' Hides thirteen answers of the Brickmould or Nail Fin question and the "No Sill Extension"
    ''' answer of the Anodized Sill Extension question, for every window this rule is run on.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub WindowQuestionFiltering_R84055(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As GeneratedScript_WindowQuestionFiltering.WrapInfo_WNF, ByVal winProps As GeneratedScript_WindowQuestionFiltering.WindowInfo_WNF, ByVal wsProps As GeneratedScript_WindowQuestionFiltering.WindowSetInfo_WNF)

        ' The condition is the constant True, so the body always runs; the rule keeps the same
        ' shape as the conditional rules below.
        If True Then

            ' Disable Answer(s)

            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                ' Answers are matched by their exact text. Inside a VB string "" is an escaped
                ' quote, so this text ends in a single inch mark, as in 1 1/4". Any change to the
                ' spelling or spacing of an answer means it will no longer match.
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Aluminum Extruded Brickmould - 1 1/4""")
                ' Only the history entry depends on this setting; the answer is already hidden
                ' whether or not it is set.
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' Arguments are the history entry number, category, question caption, the
                    ' answer just hidden, the action kind, an empty string and the window being
                    ' filtered.
                    SharedLibrary.AddQAScriptHistory(84054, "Frame", "Brickmould or Nail Fin", "Aluminum Extruded Brickmould - 1 1/4""", SharedLibrary.QAHistoryActions.HiddenQuestionAnswer, "", winProps.oWindow)
                End If
            End If

            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Contour PVC Capped Wood Brickmould 2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(84056, "Frame", "Brickmould or Nail Fin", "Contour PVC Capped Wood Brickmould 2""", SharedLibrary.QAHistoryActions.HiddenQuestionAnswer, "", winProps.oWindow)
                End If
            End If

            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Contour Wood Brickmould 2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(84057, "Frame", "Brickmould or Nail Fin", "Contour Wood Brickmould 2""", SharedLibrary.QAHistoryActions.HiddenQuestionAnswer, "", winProps.oWindow)
                End If
            End If

            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Nail Fin Only")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(84058, "Frame", "Brickmould or Nail Fin", "Nail Fin Only", SharedLibrary.QAHistoryActions.HiddenQuestionAnswer, "", winProps.oWindow)
                End If
            End If

            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Brickmould, Ext Sill 1 1/4""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(84059, "Frame", "Brickmould or Nail Fin", "PVC Brickmould, Ext Sill 1 1/4""", SharedLibrary.QAHistoryActions.HiddenQuestionAnswer, "", winProps.oWindow)
                End If
            End If

            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(84060, "Frame", "Brickmould or Nail Fin", "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""", SharedLibrary.QAHistoryActions.HiddenQuestionAnswer, "", winProps.oWindow)
                End If
            End If

            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(84061, "Frame", "Brickmould or Nail Fin", "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""", SharedLibrary.QAHistoryActions.HiddenQuestionAnswer, "", winProps.oWindow)
                End If
            End If

            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Capped Wood Brickmould, 1 1/2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(84062, "Frame", "Brickmould or Nail Fin", "PVC Capped Wood Brickmould, 1 1/2""", SharedLibrary.QAHistoryActions.HiddenQuestionAnswer, "", winProps.oWindow)
                End If
            End If

            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Capped Wood Brickmould, Ext Sill 1 1/4""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(84063, "Frame", "Brickmould or Nail Fin", "PVC Capped Wood Brickmould, Ext Sill 1 1/4""", SharedLibrary.QAHistoryActions.HiddenQuestionAnswer, "", winProps.oWindow)
                End If
            End If

            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Capped Wood Brickmould, Ext Sill 2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(84064, "Frame", "Brickmould or Nail Fin", "PVC Capped Wood Brickmould, Ext Sill 2""", SharedLibrary.QAHistoryActions.HiddenQuestionAnswer, "", winProps.oWindow)
                End If
            End If

            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Wood Brickmould, 1 1/2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(84065, "Frame", "Brickmould or Nail Fin", "Wood Brickmould, 1 1/2""", SharedLibrary.QAHistoryActions.HiddenQuestionAnswer, "", winProps.oWindow)
                End If
            End If

            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Wood Brickmould, Ext Sill 1 1/4""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(84066, "Frame", "Brickmould or Nail Fin", "Wood Brickmould, Ext Sill 1 1/4""", SharedLibrary.QAHistoryActions.HiddenQuestionAnswer, "", winProps.oWindow)
                End If
            End If

            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                ' The doubled quote makes the matched text begin with a 2 followed by an inch
                ' mark: 2" Wood Brickmould.
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "2"" Wood Brickmould")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(84067, "Frame", "Brickmould or Nail Fin", "2"" Wood Brickmould", SharedLibrary.QAHistoryActions.HiddenQuestionAnswer, "", winProps.oWindow)
                End If
            End If

            ' This block guards a different question (Q315), so a missing Q94 object does not stop
            ' this answer from being hidden, and the reverse is also true.
            If winProps.Q315_Frame_AnodizedSillExtension IsNot Nothing Then
                winProps.Q315_Frame_AnodizedSillExtension.Answers.SetVisible(False, "No Sill Extension")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(85260, "Frame", "Anodized Sill Extension", "No Sill Extension", SharedLibrary.QAHistoryActions.HiddenQuestionAnswer, "", winProps.oWindow)
                End If
            End If

        End If
    End Sub

    <JitInPKCaching()>
    Private Sub WindowQuestionFiltering_R86334(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As GeneratedScript_WindowQuestionFiltering.WrapInfo_WNF, ByVal winProps As GeneratedScript_WindowQuestionFiltering.WindowInfo_WNF, ByVal wsProps As GeneratedScript_WindowQuestionFiltering.WindowSetInfo_WNF)

        ' AndAlso binds tighter than OrElse, so this is four alternatives, each a series ID with a
        ' frame height and door model. Example: series 23, height 81.0 and model "Eclispe" meet
        ' the fourth alternative. Series 6 with "Eclispe" meets none, because series 6 only pairs
        ' with "Select". Heights are Single literals compared with exact equality, so 81.1875
        ' matches only that stored value and not a nearby one.
        If winProps.iSeriesID = 2 AndAlso winProps.DV16_FrameHeightValue = 81.1875F AndAlso winProps.QV258_Garden_DoorModelAnswer = "Eclispe" OrElse winProps.iSeriesID = 6 AndAlso winProps.DV16_FrameHeightValue = 81.1875F AndAlso winProps.QV258_Garden_DoorModelAnswer = "Select" OrElse winProps.iSeriesID = 23 AndAlso winProps.DV16_FrameHeightValue = 81.5F AndAlso winProps.QV258_Garden_DoorModelAnswer = "Eclispe" OrElse winProps.iSeriesID = 23 AndAlso winProps.DV16_FrameHeightValue = 81.0F AndAlso winProps.QV258_Garden_DoorModelAnswer = "Eclispe" Then

            ' Disable Answer(s)

            If winProps.Q319_BaseColor_BaseColor IsNot Nothing Then
                ' When any of the four alternatives holds, this is the only answer that is hidden.
                winProps.Q319_BaseColor_BaseColor.Answers.SetVisible(False, "Cream White #137")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(86333, "Base Color", "Base Color", "Cream White #137", SharedLibrary.QAHistoryActions.HiddenQuestionAnswer, "", winProps.oWindow)
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Acts as a gate: R84595 runs only when the exterior aluminum base color answer is exactly
    ''' "Slate (A33)" or "Clear Anodized". Any other answer, including an unanswered one, leaves the
    ''' window unchanged.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub WindowQuestionFiltering_R84594(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As GeneratedScript_WindowQuestionFiltering.WrapInfo_WNF, ByVal winProps As GeneratedScript_WindowQuestionFiltering.WindowInfo_WNF, ByVal wsProps As GeneratedScript_WindowQuestionFiltering.WindowSetInfo_WNF)

        ' Call WindowQuestionFiltering
        If winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Slate (A33)" OrElse winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer = "Clear Anodized" Then
            ' Passes all four arguments through unchanged, so R84595 works on the same winProps
            ' objects.
            Call WindowQuestionFiltering_R84595(SourceWindow, wrapProps, winProps, wsProps)
        End If

    End Sub

    ''' <summary>
    ''' Within the shown code this is reached only through R84594, so the base-color condition
    ''' already holds when it runs. Here the lock color must also be one of the two white lock
    ''' answers.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub WindowQuestionFiltering_R84595(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As GeneratedScript_WindowQuestionFiltering.WrapInfo_WNF, ByVal winProps As GeneratedScript_WindowQuestionFiltering.WindowInfo_WNF, ByVal wsProps As GeneratedScript_WindowQuestionFiltering.WindowSetInfo_WNF)

        If winProps.QV328_Hardware_LockColorAnswer = "Euro White Ext White Int" OrElse winProps.QV328_Hardware_LockColorAnswer = "Contemporary White Ext White Int" Then

            If winProps.Q326_ColorFinish_PaintMortiseHandle IsNot Nothing Then
                ' Setting Visible to True and then Locked to False makes the question both shown
                ' and editable. The history entry records this as a Freelock action rather than a
                ' hidden answer.
                winProps.Q326_ColorFinish_PaintMortiseHandle.Visible = True
                winProps.Q326_ColorFinish_PaintMortiseHandle.Locked = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(84593, "Color / Finish", "Paint Mortise Handle", "", SharedLibrary.QAHistoryActions.Freelock, "", winProps.oWindow)
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Runs two independent conditional blocks in order: the first reveals and unlocks the Paint
    ''' Bellevue Mobile Sash Exterior question, and the second hides its "No" answer.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub WindowQuestionFiltering_R72311(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As GeneratedScript_WindowQuestionFiltering.WrapInfo_WNF, ByVal winProps As GeneratedScript_WindowQuestionFiltering.WindowInfo_WNF, ByVal wsProps As GeneratedScript_WindowQuestionFiltering.WindowSetInfo_WNF)


        ' This is four alternatives for series 19 or 24. Each requires either a paint answer other
        ' than "Unanswered", "No" or "Interior", or an exterior base color that is answered and
        ' not "White #141". Example: series 24, paint "No" and base color "Slate (A33)" fail the
        ' third alternative but meet the fourth, so the question is unlocked.
        If winProps.iSeriesID = 19 AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "Unanswered" AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "No" AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "Interior" OrElse winProps.iSeriesID = 19 AndAlso winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer <> "Unanswered" AndAlso winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer <> "White #141" OrElse winProps.iSeriesID = 24 AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "Unanswered" AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "No" AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "Interior" OrElse winProps.iSeriesID = 24 AndAlso winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer <> "Unanswered" AndAlso winProps.QV327_BaseColor_ExteriorAluminumBaseColorAnswer <> "White #141" Then


            ' Unlock Question(s) 

            If winProps.Q332_ColorFinish_PaintBellevueMobileSashExterior IsNot Nothing Then
                winProps.Q332_ColorFinish_PaintBellevueMobileSashExterior.Visible = True
                winProps.Q332_ColorFinish_PaintBellevueMobileSashExterior.Locked = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(65671, "Color / Finish", "Paint Bellevue Mobile Sash Exterior", "", SharedLibrary.QAHistoryActions.Freelock, "", winProps.oWindow)
                End If
            End If

        End If

        ' This keeps only the paint alternatives of the first condition, so whenever "No" is
        ' hidden the question was also unlocked just above. In the example of series 24 with paint
        ' "No" and base color "Slate (A33)", the question is unlocked but "No" stays visible.
        If winProps.iSeriesID = 19 AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "Unanswered" AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "No" AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "Interior" OrElse winProps.iSeriesID = 24 AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "Unanswered" AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "No" AndAlso winProps.QV325_ColorFinish_PaintAnswer <> "Interior" Then

            ' Disable Answer(s)

            If winProps.Q332_ColorFinish_PaintBellevueMobileSashExterior IsNot Nothing Then
                ' Hiding "No" here leaves the other answers to this question untouched.
                winProps.Q332_ColorFinish_PaintBellevueMobileSashExterior.Answers.SetVisible(False, "No")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(72673, "Color / Finish", "Paint Bellevue Mobile Sash Exterior", "No", SharedLibrary.QAHistoryActions.HiddenQuestionAnswer, "", winProps.oWindow)
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Hides the three Luma lock color answers on every run, because the condition below is the
    ''' constant True.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub WindowQuestionFiltering_R87410(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As GeneratedScript_WindowQuestionFiltering.WrapInfo_WNF, ByVal winProps As GeneratedScript_WindowQuestionFiltering.WindowInfo_WNF, ByVal wsProps As GeneratedScript_WindowQuestionFiltering.WindowSetInfo_WNF)

        If True Then

            ' Disable Answer(s)

            If winProps.Q328_Hardware_LockColor IsNot Nothing Then
                ' Each of the three answers has its own Nothing check and its own history entry,
                ' so any one block can be removed without affecting the others.
                winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Luma White")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(87409, "Hardware", "Lock Color", "Luma White", SharedLibrary.QAHistoryActions.HiddenQuestionAnswer, "", winProps.oWindow)
                End If
            End If

            If winProps.Q328_Hardware_LockColor IsNot Nothing Then
                winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Luma Brown")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(87411, "Hardware", "Lock Color", "Luma Brown", SharedLibrary.QAHistoryActions.HiddenQuestionAnswer, "", winProps.oWindow)
                End If
            End If

            If winProps.Q328_Hardware_LockColor IsNot Nothing Then
                winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Luma Black")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(87412, "Hardware", "Lock Color", "Luma Black", SharedLibrary.QAHistoryActions.HiddenQuestionAnswer, "", winProps.oWindow)
                End If
            End If

        End If
    End Sub

    ''' <summary>
    ''' Dispatches on the Complete Door answer. The two compared strings differ, so at most one of
    ''' R87407 and R87408 runs. Any other answer, including "Unanswered", calls neither.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub WindowQuestionFiltering_R87398(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As GeneratedScript_WindowQuestionFiltering.WrapInfo_WNF, ByVal winProps As GeneratedScript_WindowQuestionFiltering.WindowInfo_WNF, ByVal wsProps As GeneratedScript_WindowQuestionFiltering.WindowSetInfo_WNF)

        ' Call WindowQuestionFiltering
        If winProps.QV265_Frame_CompleteDoorAnswer = "Complete Door (2 Sets of Panel)" Then
            ' All four arguments are passed through unchanged, so the called rule reads and
            ' changes the same winProps.
            Call WindowQuestionFiltering_R87407(SourceWindow, wrapProps, winProps, wsProps)
        End If

        ' Call WindowQuestionFiltering
        If winProps.QV265_Frame_CompleteDoorAnswer = "Half Door (1 Set of Panel)" Then
            Call WindowQuestionFiltering_R87408(SourceWindow, wrapProps, winProps, wsProps)
        End If

    End Sub

#End Region

End Class
