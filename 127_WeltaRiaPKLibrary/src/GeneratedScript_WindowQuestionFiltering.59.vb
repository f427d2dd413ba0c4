' Adds three filtering routines to the partial class, each hiding chosen answers of a window's
' hardware questions. Every routine reads its question objects from winProps, checks that the
' question exists, then calls Answers.SetVisible(False, text) with the exact answer text. When
' ParadigmPlusAppConfig.CanViewQAScriptHistory is set, each hide is followed by a
' SharedLibrary.AddQAScriptHistory entry with a numeric id, the category, question and answer
' texts, the Hide action and winProps.oWindow. R82869 and R82870 act on the Lock Color question
' and R81874 on Lock Type. R82870 also hides one more Lock Color answer, depending on the current
' Lock Type answer.
Imports WeltaRia.Library
Imports WeltaRia.Interface

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering
    ''' <summary>
    ''' Hides three cream-interior Lock Color answers on every call. It returns nothing; its only
    ''' effect is on the answer list of the question object held in winProps, plus optional history
    ''' entries.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R82869(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As GeneratedScript_WindowQuestionFiltering.WrapInfo_WNF, ByVal winProps As GeneratedScript_WindowQuestionFiltering.WindowInfo_WNF, ByVal wsProps As GeneratedScript_WindowQuestionFiltering.WindowSetInfo_WNF)
        ' The condition is the constant True, so the hides inside run on every call without
        ' testing any answer.
        If (True) Then
            'Lock Color.Answers = Contemporary Cream Ext Cream Int.Hide
            If (Not winProps.Q328_Hardware_LockColor Is Nothing) Then
                ' The Nothing check is repeated before each hide because the question may be
                ' absent for this window; in that case both the hide and its history entry are
                ' skipped without raising an error.
                winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Contemporary Cream Ext Cream Int")
                ' History is written only after the hide has been applied, and only when the
                ' config flag is on. With the flag off, the answer is still hidden but no entry is
                ' recorded.
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    ' The answer text here must match the SetVisible text so that the entry names
                    ' the choice that was actually hidden; each block passes its own id.
                    SharedLibrary.AddQAScriptHistory(82857, "Hardware", "Lock Color", "Contemporary Cream Ext Cream Int", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'Lock Color.Answers = Euro Cream Ext Cream Int.Hide
            If (Not winProps.Q328_Hardware_LockColor Is Nothing) Then
                ' Like the other blocks, this hide depends only on the question existing, not on
                ' any earlier block having succeeded.
                winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Euro Cream Ext Cream Int")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(82861, "Hardware", "Lock Color", "Euro Cream Ext Cream Int", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'Lock Color.Answers = Cream Ext Cream Int.Hide
            If (Not winProps.Q328_Hardware_LockColor Is Nothing) Then
                winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Cream Ext Cream Int")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(82864, "Hardware", "Lock Color", "Cream Ext Cream Int", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hides nine white-interior Lock Color answers and Black Ext Black Int on every call. It then
    ''' hides Cream Ext Cream Int only when the Lock Type answer is not one of the two mortise
    ''' values.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R82870(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As GeneratedScript_WindowQuestionFiltering.WrapInfo_WNF, ByVal winProps As GeneratedScript_WindowQuestionFiltering.WindowInfo_WNF, ByVal wsProps As GeneratedScript_WindowQuestionFiltering.WindowSetInfo_WNF)
        ' Always true, so the ten hides below run regardless of any current answers.
        If (True) Then
            'Lock Color.Answers = Contemporary White Ext White Int.Hide
            If (Not winProps.Q328_Hardware_LockColor Is Nothing) Then
                winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Contemporary White Ext White Int")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(82867, "Hardware", "Lock Color", "Contemporary White Ext White Int", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'Lock Color.Answers = Contemporary Black Ext White Int.Hide
            If (Not winProps.Q328_Hardware_LockColor Is Nothing) Then
                winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Contemporary Black Ext White Int")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(82868, "Hardware", "Lock Color", "Contemporary Black Ext White Int", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'Lock Color.Answers = Contemporary Brown Ext White Int.Hide
            If (Not winProps.Q328_Hardware_LockColor Is Nothing) Then
                winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Contemporary Brown Ext White Int")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(82871, "Hardware", "Lock Color", "Contemporary Brown Ext White Int", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'Lock Color.Answers = Euro White Ext White Int.Hide
            If (Not winProps.Q328_Hardware_LockColor Is Nothing) Then
                ' This block and the later ones follow the same pattern, so a new answer can be
                ' hidden by copying one block and changing the answer text and history id
                ' together.
                winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Euro White Ext White Int")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(82872, "Hardware", "Lock Color", "Euro White Ext White Int", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'Lock Color.Answers = Euro Black Ext White Int.Hide
            If (Not winProps.Q328_Hardware_LockColor Is Nothing) Then
                winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Euro Black Ext White Int")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(82873, "Hardware", "Lock Color", "Euro Black Ext White Int", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'Lock Color.Answers = Euro Brown Ext White Int.Hide
            If (Not winProps.Q328_Hardware_LockColor Is Nothing) Then
                winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Euro Brown Ext White Int")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(82874, "Hardware", "Lock Color", "Euro Brown Ext White Int", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'Lock Color.Answers = White ext White Int.Hide
            If (Not winProps.Q328_Hardware_LockColor Is Nothing) Then
                ' The lower-case "ext" in this text is passed to SetVisible exactly as written, so
                ' it must match the answer's stored text.
                winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "White ext White Int")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(82875, "Hardware", "Lock Color", "White ext White Int", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'Lock Color.Answers = Black Ext White Int.Hide
            If (Not winProps.Q328_Hardware_LockColor Is Nothing) Then
                winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Black Ext White Int")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(82876, "Hardware", "Lock Color", "Black Ext White Int", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'Lock Color.Answers = Brown Ext White Int.Hide
            If (Not winProps.Q328_Hardware_LockColor Is Nothing) Then
                winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Brown Ext White Int")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(82877, "Hardware", "Lock Color", "Brown Ext White Int", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'Lock Color.Answers = Black Ext Black Int.Hide
            If (Not winProps.Q328_Hardware_LockColor Is Nothing) Then
                ' This entry's history id is outside the run used by the blocks above it. Ids are
                ' only passed through, so each one just needs to stay distinct within the routine.
                winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Black Ext Black Int")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(89230, "Hardware", "Lock Color", "Black Ext Black Int", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If

        ' The condition needs both inequalities to hold. For example, "Mortise Two Point" fails
        ' the second test, so Cream Ext Cream Int stays as it was. Any other Lock Type answer
        ' passes both tests and hides it.
        If (winProps.QV324_Hardware_LockTypeAnswer <> "Mortise One Point" AndAlso winProps.QV324_Hardware_LockTypeAnswer <> "Mortise Two Point") Then
            If (Not winProps.Q328_Hardware_LockColor Is Nothing) Then
                ' R82869 hides this same answer unconditionally. Both routines only ever set it
                ' hidden, so the order in which they run doesn't change the result for this
                ' answer.
                winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Cream Ext Cream Int")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    ' This entry uses a different id from R82869's entry for the same answer, so
                    ' the log shows which rule hid it.
                    SharedLibrary.AddQAScriptHistory(83474, "Hardware", "Lock Color", "Cream Ext Cream Int", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hides three Lock Type answers on every call. It reads the Lock Type question through
    ''' Q20_Hardware_LockType, while R82870 tests the current answer through
    ''' QV324_Hardware_LockTypeAnswer.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R81874(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As GeneratedScript_WindowQuestionFiltering.WrapInfo_WNF, ByVal winProps As GeneratedScript_WindowQuestionFiltering.WindowInfo_WNF, ByVal wsProps As GeneratedScript_WindowQuestionFiltering.WindowSetInfo_WNF)
        ' Constant True, so these hides also run unconditionally.
        If (True) Then
            'Lock Type.Answers = Mortise Two Point.Hide
            If (Not winProps.Q20_Hardware_LockType Is Nothing) Then
                ' Once this routine has run, Mortise Two Point is no longer offered as a Lock Type
                ' choice. It stays hidden unless something else sets it visible again.
                winProps.Q20_Hardware_LockType.Answers.SetVisible(False, "Mortise Two Point")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(81873, "Hardware", "Lock Type", "Mortise Two Point", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'Lock Type.Answers = Level 40 Handle w/ Regular Backplate.Hide
            If (Not winProps.Q20_Hardware_LockType Is Nothing) Then
                ' Each Lock Type block re-checks the question for Nothing, the same way as the
                ' Lock Color blocks.
                winProps.Q20_Hardware_LockType.Answers.SetVisible(False, "Level 40 Handle w/ Regular Backplate")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    SharedLibrary.AddQAScriptHistory(81875, "Hardware", "Lock Type", "Level 40 Handle w/ Regular Backplate", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
            'Lock Type.Answers = Level 40 Handle w/ "D" Backplate.Hide
            If (Not winProps.Q20_Hardware_LockType Is Nothing) Then
                ' A doubled quote in a Visual Basic string is a single literal quote, so the
                ' matched answer text contains "D" inside quotation marks.
                winProps.Q20_Hardware_LockType.Answers.SetVisible(False, "Level 40 Handle w/ ""D"" Backplate")
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    ' The history text uses the same escaped literal, so the logged answer reads
                    ' exactly like the hidden one.
                    SharedLibrary.AddQAScriptHistory(81876, "Hardware", "Lock Type", "Level 40 Handle w/ ""D"" Backplate", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
                End If
            End If
        End If
    End Sub

End Class
