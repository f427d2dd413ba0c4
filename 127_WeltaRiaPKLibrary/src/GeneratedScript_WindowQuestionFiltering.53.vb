' These methods narrow the answers offered by a window's "Brickmould or Nail Fin" frame question,
' held in winProps.Q94_Frame_BrickmouldorNailFin, by hiding answers picked by their display text;
' one method hides the whole question instead. Each rule block does nothing when that question
' object is Nothing, and it writes a QA script history entry only when
' ParadigmPlusAppConfig.CanViewQAScriptHistory is set. That entry carries the rule number, the
' "Frame" and question labels, the answer text and a VisibleFalse action against winProps.oWindow.
' The state the methods share is winProps: besides the question, it holds the HasNonRectangle
' result and its CFNotSet flag, which R65811 fills on first use and then reuses. R65811 is the
' only method here that calls another: for non-rectangular windows it runs R65830 first, then its
' own unconditional hides, then a hide that applies only to windows that are not non-rectangular.
Imports ZALDETIA.Language
Imports WeltaRia.PK10.Rules
Imports PK10Window = WeltaRia.PK10.ProjectObjects.AWindow
Imports PK10WindowSet = WeltaRia.PK10.ProjectObjects.WindowSet
Imports PK10Question = WeltaRia.PK10.ProjectObjects.Question
Imports PK10Answer = WeltaRia.PK10.ProjectObjects.Answer
Imports PKEnums = WeltaRia.CommonLibrary.PKEnumerations

Imports PK3Window = WeltaRia.PK3.ProjectObjects.AWindow
Imports PK3WindowSet = WeltaRia.PK3.ProjectObjects.WindowSet
Imports PK3Question = WeltaRia.PK3.ProjectObjects.Question
Imports PK3Answer = WeltaRia.PK3.ProjectObjects.Answer


Partial Public Class GeneratedScript_WindowQuestionFiltering
Inherits WeltaRia.PKLibrary.NonCS_WindowQuestionFiltering


#Region "Window Question Fitlering"


    ''' <summary>
    ''' Hides eleven answers of the Brickmould or Nail Fin question with no condition on the window.
    ''' Of the answer texts used in this file, it leaves only "Nail Fin Only" and "Special BM for
    ''' Shapes" untouched.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub WindowQuestionFiltering_R87368(SourceWindow As WeltaRia.AWindow, wrapProps As WrapInfo_WNF, winProps As WindowInfo_WNF, wsProps As WindowSetInfo_WNF)
        ' runRule starts as True and is never changed in this method, so every block below runs;
        ' because all blocks share this guard, setting it to False would skip them all at once.
        Dim runRule As Boolean = True
#Region "Begin Rule, line # 87367"
        If runRule Then
            ' When the window has no such question, the whole block is skipped, and that includes
            ' the history entry, so the log records only hides that were actually attempted.
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                ' Answers are chosen by their text, so the literal must match the answer's text
                ' exactly; in Visual Basic the doubled quote in "Contour Wood Brickmould 2"""
                ' yields the text Contour Wood Brickmould 2" with a trailing inch mark.
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Contour Wood Brickmould 2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' The number logged is the rule's own region number (87367), not the 87368 in
                    ' the method name. The same answer literal is passed again, so the entry names
                    ' exactly the answer that SetVisible was given.
                    SharedLibrary.AddQAScriptHistory(87367, "Frame", "Brickmould or Nail Fin", "Contour Wood Brickmould 2""", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
#End Region
#Region "Begin Rule, line # 87369"
        ' Rule 87369 hides the other contour answer, the PVC capped one.
        If runRule Then
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Contour PVC Capped Wood Brickmould 2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(87369, "Frame", "Brickmould or Nail Fin", "Contour PVC Capped Wood Brickmould 2""", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
#End Region
#Region "Begin Rule, line # 87370"
        If runRule Then
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                ' The fraction is part of the text to match: this literal becomes PVC Brickmould,
                ' Ext Sill 1 1/4", so a variant that differs only in sill size, such as the Ext
                ' Sill 2" capped answer further down, needs its own rule.
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Brickmould, Ext Sill 1 1/4""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(87370, "Frame", "Brickmould or Nail Fin", "PVC Brickmould, Ext Sill 1 1/4""", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
#End Region
#Region "Begin Rule, line # 87371"
        If runRule Then
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(87371, "Frame", "Brickmould or Nail Fin", "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
#End Region
#Region "Begin Rule, line # 87372"
        If runRule Then
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(87372, "Frame", "Brickmould or Nail Fin", "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
#End Region
#Region "Begin Rule, line # 87373"
        If runRule Then
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                ' This capped answer ends in 1 1/2" with no "Ext Sill", which makes it a different
                ' answer from the two capped Ext Sill variants hidden in the next two blocks.
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Capped Wood Brickmould, 1 1/2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(87373, "Frame", "Brickmould or Nail Fin", "PVC Capped Wood Brickmould, 1 1/2""", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
#End Region
#Region "Begin Rule, line # 87374"
        If runRule Then
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Capped Wood Brickmould, Ext Sill 1 1/4""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(87374, "Frame", "Brickmould or Nail Fin", "PVC Capped Wood Brickmould, Ext Sill 1 1/4""", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
#End Region
#Region "Begin Rule, line # 87375"
        If runRule Then
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Capped Wood Brickmould, Ext Sill 2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(87375, "Frame", "Brickmould or Nail Fin", "PVC Capped Wood Brickmould, Ext Sill 2""", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
#End Region
#Region "Begin Rule, line # 87376"
        If runRule Then
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                ' The same text is also hidden by rule 65820 in R65811, so when both methods run
                ' for one window, this answer receives SetVisible(False) twice.
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Wood Brickmould, 1 1/2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(87376, "Frame", "Brickmould or Nail Fin", "Wood Brickmould, 1 1/2""", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
#End Region
#Region "Begin Rule, line # 87377"
        If runRule Then
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Wood Brickmould, Ext Sill 1 1/4""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(87377, "Frame", "Brickmould or Nail Fin", "Wood Brickmould, Ext Sill 1 1/4""", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
#End Region
#Region "Begin Rule, line # 87378"
        If runRule Then
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                ' Here the inch mark sits inside the text: "2"" Wood Brickmould" becomes 2" Wood
                ' Brickmould, which is a separate answer from the Wood Brickmould, 1 1/2" hidden
                ' above.
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "2"" Wood Brickmould")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(87378, "Frame", "Brickmould or Nail Fin", "2"" Wood Brickmould", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
#End Region
    End Sub
    ''' <summary>
    ''' Hides only "Special BM for Shapes", and does so for every window. R65811, by contrast, hides
    ''' that answer only when the HasNonRectangle condition is false.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub WindowQuestionFiltering_R65809(SourceWindow As WeltaRia.AWindow, wrapProps As WrapInfo_WNF, winProps As WindowInfo_WNF, wsProps As WindowSetInfo_WNF)
        Dim runRule As Boolean = True
#Region "Begin Rule, line # 65812"
        If runRule Then
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Special BM for Shapes")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(65812, "Frame", "Brickmould or Nail Fin", "Special BM for Shapes", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
#End Region
    End Sub
    ''' <summary>
    ''' Applies shape-dependent filtering. The custom condition is evaluated lazily into winProps;
    ''' non-rectangular windows then get R65830's extra hides, two wood answers are hidden for every
    ''' window, and "Special BM for Shapes" is hidden only for windows the condition does not report
    ''' as non-rectangular.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub WindowQuestionFiltering_R65811(SourceWindow As WeltaRia.AWindow, wrapProps As WrapInfo_WNF, winProps As WindowInfo_WNF, wsProps As WindowSetInfo_WNF)
        ' CFNotSet_HasNonRectangle marks that the cached result has not yet been computed, so
        ' CustomCondition is called only while this flag is True.
        If winProps.CFNotSet_HasNonRectangle Then
            ' The condition is looked up by the name "HasNonRectangle" with a parameter object
            ' built from SourceWindow, and its Boolean result is stored on winProps for the tests
            ' below.
            winProps.CF_HasNonRectangle = CustomCondition("HasNonRectangle", New CustomWindowQuestionFilterConditionParam(SourceWindow))
            ' Clearing the flag makes every later check, in this method or elsewhere on the same
            ' winProps, reuse the stored value instead of evaluating the condition again.
            winProps.CFNotSet_HasNonRectangle = False
        End If
#Region "Begin Rule, line # 65830"
        ' Runs the non-rectangle hides before this method's own rules and passes the same four
        ' arguments through unchanged.
        If winProps.CF_HasNonRectangle Then
            WindowQuestionFiltering_R65830(SourceWindow, wrapProps, winProps, wsProps)
        End If

#End Region
        ' runRule is declared only after the nested call; it guards the two wood-answer blocks
        ' below, while the final block is guarded by the condition instead.
        Dim runRule As Boolean = True
#Region "Begin Rule, line # 65820"
        If runRule Then
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                ' This hide and the next one happen regardless of shape, so for any window that
                ' reaches this method both wood answers are hidden, whatever R65830 did.
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Wood Brickmould, 1 1/2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(65820, "Frame", "Brickmould or Nail Fin", "Wood Brickmould, 1 1/2""", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
#End Region
#Region "Begin Rule, line # 65822"
        If runRule Then
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "2"" Wood Brickmould")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(65822, "Frame", "Brickmould or Nail Fin", "2"" Wood Brickmould", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
#End Region
        ' The flag was already cleared at the first check during this call, so on this path the
        ' block does nothing; it only ensures CF_HasNonRectangle is set before the test below.
        If winProps.CFNotSet_HasNonRectangle Then
            winProps.CF_HasNonRectangle = CustomCondition("HasNonRectangle", New CustomWindowQuestionFilterConditionParam(SourceWindow))
            winProps.CFNotSet_HasNonRectangle = False
        End If
#Region "Begin Rule, line # 65837"
        ' Worked cases: for a rectangular window the condition is False, so R65830 is skipped, the
        ' two wood answers are hidden, and Special BM for Shapes is hidden too. For a
        ' non-rectangular window R65830 hides its eight answers and the same two wood answers go,
        ' but this block leaves Special BM for Shapes alone.
        If Not winProps.CF_HasNonRectangle Then
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                ' This is the same answer text that R65809 hides unconditionally; here the hide is
                ' limited to windows that are not non-rectangular.
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Special BM for Shapes")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(65837, "Frame", "Brickmould or Nail Fin", "Special BM for Shapes", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If

#End Region
    End Sub
    ''' <summary>
    ''' In this file it is called only from R65811, and only when CF_HasNonRectangle is True. It
    ''' hides eight answers and leaves Special BM for Shapes visible as far as this method goes.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub WindowQuestionFiltering_R65830(SourceWindow As WeltaRia.AWindow, wrapProps As WrapInfo_WNF, winProps As WindowInfo_WNF, wsProps As WindowSetInfo_WNF)
        Dim runRule As Boolean = True
#Region "Begin Rule, line # 65813"
        If runRule Then
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                ' "Nail Fin Only" is hidden nowhere else in this file, so this rule is what
                ' removes it for non-rectangular windows.
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Nail Fin Only")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(65813, "Frame", "Brickmould or Nail Fin", "Nail Fin Only", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
#End Region
#Region "Begin Rule, line # 65814"
        If runRule Then
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Brickmould, Ext Sill 1 1/4""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(65814, "Frame", "Brickmould or Nail Fin", "PVC Brickmould, Ext Sill 1 1/4""", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
#End Region
#Region "Begin Rule, line # 65815"
        If runRule Then
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(65815, "Frame", "Brickmould or Nail Fin", "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
#End Region
#Region "Begin Rule, line # 65816"
        If runRule Then
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(65816, "Frame", "Brickmould or Nail Fin", "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
#End Region
#Region "Begin Rule, line # 65817"
        If runRule Then
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Capped Wood Brickmould, 1 1/2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(65817, "Frame", "Brickmould or Nail Fin", "PVC Capped Wood Brickmould, 1 1/2""", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
#End Region
#Region "Begin Rule, line # 75494"
        If runRule Then
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                ' Rule numbers 75494 and 75495 fall outside the 658xx range of this method's other
                ' blocks; the history entries carry them unchanged, and because each block hides
                ' its answer independently, the order of the blocks does not change the outcome.
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Contour PVC Capped Wood Brickmould 2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75494, "Frame", "Brickmould or Nail Fin", "Contour PVC Capped Wood Brickmould 2""", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
#End Region
#Region "Begin Rule, line # 75495"
        If runRule Then
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "Contour Wood Brickmould 2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(75495, "Frame", "Brickmould or Nail Fin", "Contour Wood Brickmould 2""", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
#End Region
#Region "Begin Rule, line # 65819"
        If runRule Then
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                ' This is the only capped Ext Sill answer hidden here; the Ext Sill 1 1/4" capped
                ' variant is not among this method's hides.
                winProps.Q94_Frame_BrickmouldorNailFin.Answers.SetVisible(False, "PVC Capped Wood Brickmould, Ext Sill 2""")
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(65819, "Frame", "Brickmould or Nail Fin", "PVC Capped Wood Brickmould, Ext Sill 2""", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
#End Region
    End Sub
    ''' <summary>
    ''' Hides the Brickmould or Nail Fin question itself instead of filtering its answers.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub WindowQuestionFiltering_R70821(SourceWindow As WeltaRia.AWindow, wrapProps As WrapInfo_WNF, winProps As WindowInfo_WNF, wsProps As WindowSetInfo_WNF)
        Dim runRule As Boolean = True
#Region "Begin Rule, line # 70820"
        If runRule Then
            If winProps.Q94_Frame_BrickmouldorNailFin IsNot Nothing Then
                ' This sets Visible on the question object, whereas the other methods call
                ' Answers.SetVisible to target one answer each.
                winProps.Q94_Frame_BrickmouldorNailFin.Visible = False
                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' The answer argument is empty because no single answer is targeted; the
                    ' action logged is still VisibleFalse, under rule number 70820.
                    SharedLibrary.AddQAScriptHistory(70820, "Frame", "Brickmould or Nail Fin", "", SharedLibrary.QAHistoryActions.VisibleFalse, "", winProps.oWindow)
                End If
            End If
        End If
#End Region
    End Sub


#End Region


End Class
