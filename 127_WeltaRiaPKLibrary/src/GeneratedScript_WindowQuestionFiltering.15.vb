' Hides sill-related answers and questions in a window's Frame section, based on the chosen sill
' type, and can log each hide to a QA script history. Both rule methods follow one pattern: test a
' condition, check that the target question exists on winProps, hide either one answer label or
' the whole question, then write a history entry if the app config allows it. The three blocks in
' the first rule all read the same sill type value, so together they decide which Sill Extension
' answers stay offered. The second rule's condition is the constant True, so it always hides the
' whole sill group and Thermal Break Color. Neither method sets anything back to visible, so both
' only add to what is hidden.
Imports WeltaRia.PKLibrary.GeneratedScript_WindowQuestionFiltering
Imports System.Diagnostics.CodeAnalysis
Imports ZALDETIA.ClientLibrary
Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

#Region "Scripted Question Activities"

#Region "Filter Windows"

    ''' <summary>
    ''' Rule ID for this Rule is 79922
    ''' </summary>
    ''' <param name="SourceWindow"></param>
    ''' <param name="wrapProps"></param>
    ''' <param name="winProps"></param>
    ''' <param name="wsProps"></param>
    ''' <remarks></remarks>
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R79922(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)

        ' The blocks here and the two below test the same QV92_Frame_SillTypeAnswer value. For
        ' example, with "Standard" this block hides 1 5/16", the next block is skipped and the
        ' last block is skipped. That leaves 1 1/4", 2 1/2", 2" and 4" on offer.
        If (winProps.QV92_Frame_SillTypeAnswer <> "Outswing Butt Sill") Then
            If winProps.Q114_Frame_SillExtension IsNot Nothing Then
                ' The doubled quote is Visual Basic's escape for a quote inside a string, so the
                ' label passed is 1 5/16 followed by an inch mark. Answers are found by this label
                ' text, so it must match the answer's text exactly.
                winProps.Q114_Frame_SillExtension.Answers.SetVisible(False, "1 5/16""")
                ' Only the history entry depends on this flag. The hide above has already been
                ' applied either way.
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    ' The arguments are a numeric id, the section, the question label, the answer
                    ' label, the history action, an empty string and the window the entry belongs
                    ' to.
                    SharedLibrary.AddQAScriptHistory(79921, "Frame", "Sill Extension", "1 5/16""", SharedLibrary.QAHistoryActions.FilteredAnswerList, "", winProps.oWindow)
                End If
            End If
        End If
#Region "Notes"
        '**********************************************************************************************
        '    Original Rule Expression
        '    If Sill Extension is not Outswing Butt Sill, do not show "1 5/16"""
        'Show or Hide Expression: VariableQuestionValue
        'VariableQuestionWindowType: 1
        'VariableQuestionName: Q92_Frame_SillTypeAnswer
        'VariableName: QV92_Frame_SillTypeAnswer
        'SubjectQuestionWindowType: 1
        'SubjectQuestionName: Q114_Frame_SillExtension
        '**********************************************************************************************
        '**********************************************************************************************
        '   Rule Condition Tables
        'option, QuestionLabel, AnswerLabel, isDateQ, isNumeric, min, max, def, convMult, convOff, unit, answerId
        '0, Sill Extension, 1 5/16",False,False,0,0,0,1,0,0,,2172
        '**********************************************************************************************
#End Region
        ' With "Outswing Butt Sill", this block runs and hides four labels, while the first block
        ' is skipped, so only 1 5/16" stays. Any value other than "Standard" or "Outswing Butt
        ' Sill" passes both this test and the first one, so all five listed labels are hidden.
        If (winProps.QV92_Frame_SillTypeAnswer <> "Standard") Then
            If winProps.Q114_Frame_SillExtension IsNot Nothing Then
                winProps.Q114_Frame_SillExtension.Answers.SetVisible(False, "1 1/4""")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(79923, "Frame", "Sill Extension", "1 1/4""", SharedLibrary.QAHistoryActions.FilteredAnswerList, "", winProps.oWindow)
                End If
            End If
            ' Each answer has its own Nothing check and history call, so every block stands alone
            ' and can be moved or removed without affecting the others.
            If winProps.Q114_Frame_SillExtension IsNot Nothing Then
                winProps.Q114_Frame_SillExtension.Answers.SetVisible(False, "2 1/2""")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(79924, "Frame", "Sill Extension", "2 1/2""", SharedLibrary.QAHistoryActions.FilteredAnswerList, "", winProps.oWindow)
                End If
            End If
            ' This repeats the "1 1/4" label from the first block in this group. SetVisible is
            ' called again with the same label and, when logging is on, a second history entry is
            ' written under 79925.
            If winProps.Q114_Frame_SillExtension IsNot Nothing Then
                winProps.Q114_Frame_SillExtension.Answers.SetVisible(False, "1 1/4""")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(79925, "Frame", "Sill Extension", "1 1/4""", SharedLibrary.QAHistoryActions.FilteredAnswerList, "", winProps.oWindow)
                End If
            End If
            ' The label is 2 followed by an inch mark, written with the escaped quote.
            If winProps.Q114_Frame_SillExtension IsNot Nothing Then
                winProps.Q114_Frame_SillExtension.Answers.SetVisible(False, "2""")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(79926, "Frame", "Sill Extension", "2""", SharedLibrary.QAHistoryActions.FilteredAnswerList, "", winProps.oWindow)
                End If
            End If
            ' This is the last answer hidden when the sill type is not "Standard". It is logged
            ' under 79927.
            If winProps.Q114_Frame_SillExtension IsNot Nothing Then
                winProps.Q114_Frame_SillExtension.Answers.SetVisible(False, "4""")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(79927, "Frame", "Sill Extension", "4""", SharedLibrary.QAHistoryActions.FilteredAnswerList, "", winProps.oWindow)
                End If
            End If
        End If
#Region "Notes"
        '**********************************************************************************************
        '    Original Rule Expression
        '    If Sill Extension is not Standard do not show  1 1/4" "2 1/2" "1 1/4" "2" "4"
        'Show or Hide Expression: VariableQuestionValue
        'VariableQuestionWindowType: 1
        'VariableQuestionName: Q92_Frame_SillTypeAnswer
        'VariableName: QV92_Frame_SillTypeAnswer
        'SubjectQuestionWindowType: 1
        'SubjectQuestionName: Q114_Frame_SillExtension
        '**********************************************************************************************
        '**********************************************************************************************
        '   Rule Condition Tables
        'option, QuestionLabel, AnswerLabel, isDateQ, isNumeric, min, max, def, convMult, convOff, unit, answerId
        '0, Sill Extension, 1 1/4",False,False,0,0,0,1,0,0,,1805
        '1, Sill Extension, 2 1/2",False,False,0,0,0,1,0,0,,1806
        '2, Sill Extension, 1 1/4",False,False,0,0,0,1,0,0,,2170
        '3, Sill Extension, 2",False,False,0,0,0,1,0,0,,2171
        '4, Sill Extension, 4",False,False,0,0,0,1,0,0,,2173
        '**********************************************************************************************
#End Region
        ' Unlike the two blocks above, this is an exact positive match, so it runs only for
        ' "Outswing Butt Sill". Here it filters a different question, Q112, and hides the horn
        ' length question.
        If (winProps.QV92_Frame_SillTypeAnswer = "Outswing Butt Sill") Then
            If winProps.Q112_Frame_SillExtendedtositbrickmould IsNot Nothing Then
                ' Only this one answer is removed from Q112. The question and its other answers
                ' stay visible.
                winProps.Q112_Frame_SillExtendedtositbrickmould.Answers.SetVisible(False, "Brickmould flush with the ground")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(79944, "Frame", "Sill Extended to sit brickmould", "Brickmould flush with the ground", SharedLibrary.QAHistoryActions.FilteredAnswerList, "", winProps.oWindow)
                End If
            End If
            If winProps.Q108_Frame_SillHornLength IsNot Nothing Then
                ' The whole question is hidden through its Visible property, not through its
                ' answer list. Its history entry still uses the FilteredAnswerList action, with an
                ' empty answer label.
                winProps.Q108_Frame_SillHornLength.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(79945, "Frame", "Sill Horn Length", "", SharedLibrary.QAHistoryActions.FilteredAnswerList, "", winProps.oWindow)
                End If
            End If
        End If
#Region "Notes"
        '**********************************************************************************************
        '    Original Rule Expression
        '    If Sill Extension is Outswing Butt Sill, 
        '    Do not show 
        '    Sill Extended to sit flush with the Brickmould = Brickmould flush with the ground 
        '    and Sill Horn Length question
        'Show or Hide Expression: VariableQuestionValue
        'VariableQuestionWindowType: 1
        'VariableQuestionName: Q92_Frame_SillTypeAnswer
        'VariableName: QV92_Frame_SillTypeAnswer
        'SubjectQuestionWindowType: 1
        'SubjectQuestionName: Q112_Frame_SillExtendedtositbrickmould
        '**********************************************************************************************
        '**********************************************************************************************
        '   Rule Condition Tables
        'option, QuestionLabel, AnswerLabel, isDateQ, isNumeric, min, max, def, convMult, convOff, unit, answerId
        '0, Sill Extended to sit brickmould, Brickmould flush with the ground,False,False,0,0,0,1,0,0,,2203
        '**********************************************************************************************
#End Region

    End Sub

    ''' <summary>
    ''' Rule ID for this Rule is 62774
    ''' </summary>
    ''' <param name="SourceWindow"></param>
    ''' <param name="wrapProps"></param>
    ''' <param name="winProps"></param>
    ''' <param name="wsProps"></param>
    ''' <remarks></remarks>
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R62774(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)

        ' The condition is the constant True, so every call hides everything below, whatever the
        ' window's answers are.
        If (True) Then
            If winProps.Q112_Frame_SillExtendedtositbrickmould IsNot Nothing Then
                ' If the first rule also ran for an Outswing Butt Sill window, Q112 loses both
                ' this answer and "Brickmould flush with the ground".
                winProps.Q112_Frame_SillExtendedtositbrickmould.Answers.SetVisible(False, "Sill extended to sit brickmould")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(60311, "Frame", "Sill Extended to sit brickmould", "Sill extended to sit brickmould", SharedLibrary.QAHistoryActions.FilteredAnswerList, "", winProps.oWindow)
                End If
            End If
            ' This and the following blocks hide entire questions, each logged with an empty
            ' answer label.
            If winProps.Q110_Frame_SillDepth IsNot Nothing Then
                winProps.Q110_Frame_SillDepth.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(60312, "Frame", "Sill Depth", "", SharedLibrary.QAHistoryActions.FilteredAnswerList, "", winProps.oWindow)
                End If
            End If
            If winProps.Q116_Frame_SillExtensionLength IsNot Nothing Then
                winProps.Q116_Frame_SillExtensionLength.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(60313, "Frame", "Sill Extension Length", "", SharedLibrary.QAHistoryActions.FilteredAnswerList, "", winProps.oWindow)
                End If
            End If
            ' Here Q114 is hidden as a whole. Any answer filtering R79922 does on Q114 is applied
            ' to a question that is itself hidden.
            If winProps.Q114_Frame_SillExtension IsNot Nothing Then
                winProps.Q114_Frame_SillExtension.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(60314, "Frame", "Sill Extension", "", SharedLibrary.QAHistoryActions.FilteredAnswerList, "", winProps.oWindow)
                End If
            End If
            ' Each question is checked for Nothing on its own, so a window without one of these
            ' questions still runs the remaining blocks.
            If winProps.Q107_Frame_SillFinish IsNot Nothing Then
                winProps.Q107_Frame_SillFinish.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(60315, "Frame", "Sill Finish", "", SharedLibrary.QAHistoryActions.FilteredAnswerList, "", winProps.oWindow)
                End If
            End If
            ' The history ids are fixed per question, not a running sequence. This block logs
            ' 60317, and the next one logs 60316.
            If winProps.Q109_Frame_SillwHornLengthtiptotip IsNot Nothing Then
                winProps.Q109_Frame_SillwHornLengthtiptotip.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(60317, "Frame", "Sill w/Horn Length (tip to tip)", "", SharedLibrary.QAHistoryActions.FilteredAnswerList, "", winProps.oWindow)
                End If
            End If
            ' Sill Horn Length may also be hidden by R79922 for Outswing Butt Sill. Setting
            ' Visible to False again leaves the question hidden.
            If winProps.Q108_Frame_SillHornLength IsNot Nothing Then
                winProps.Q108_Frame_SillHornLength.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(60316, "Frame", "Sill Horn Length", "", SharedLibrary.QAHistoryActions.FilteredAnswerList, "", winProps.oWindow)
                End If
            End If
            ' Thermal Break Color is outside the sill group, and its history id 65708 comes from a
            ' different range, but it is hidden by the same unconditional block.
            If winProps.Q93_Frame_ThermalBreakColor IsNot Nothing Then
                winProps.Q93_Frame_ThermalBreakColor.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                    SharedLibrary.AddQAScriptHistory(65708, "Frame", "Thermal Break Color", "", SharedLibrary.QAHistoryActions.FilteredAnswerList, "", winProps.oWindow)
                End If
            End If
        End If
#Region "Notes"
        '**********************************************************************************************
        '    Original Rule Expression
        '    Hide Sill Extension in one window set as it 
        '    will confuse the unassisted user
        'Show or Hide Expression: Expression
        '**********************************************************************************************
        '**********************************************************************************************
        '   Rule Condition Tables
        'option, Expression
        '0, True
        '**********************************************************************************************
#End Region

    End Sub

#End Region

#End Region

End Class
