' Hides a fixed set of answer choices on one window's questions and, when the app configuration
' allows it, records each hide in the QA script history. The single rule method reads question
' objects from the winProps bundle, which is of a type nested in this partial class. For each
' answer it checks that the question is present, calls Answers.SetVisible(False, text), and then
' logs the same category, question and answer text through SharedLibrary.AddQAScriptHistory.
' Nothing is stored on the instance, so every call reapplies the same hides.
Partial Public Class GeneratedScript_WindowQuestionFiltering
Inherits NonCS_WindowQuestionFiltering

    ''' <summary>
    ''' Rule method marked with the WeltaRia.JitInPKCaching attribute. Its result is the side effect
    ''' on winProps: 27 answers of Q328_Hardware_LockColor are hidden, plus one answer each on the
    ''' Keyed Option, Footlock and Base Color questions. No value is returned, and no hidden answer
    ''' is made visible again here.
    ''' </summary>
    <WeltaRia.JitInPKCaching>
    Private Sub WindowQuestionFiltering_R79931(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As GeneratedScript_WindowQuestionFiltering.WrapInfo_WNF, ByVal winProps As GeneratedScript_WindowQuestionFiltering.WindowInfo_WNF, ByVal wsProps As GeneratedScript_WindowQuestionFiltering.WindowSetInfo_WNF)
        ' Because condition is assigned True right here, the If below is taken on every call and
        ' every line in the block is reached.
        Dim condition As Boolean = True
        If condition Then
            ' In a single-line If, the statements after the colon belong to the Then part. The
            ' history call therefore runs only when the question exists, and only when
            ' CanViewQAScriptHistory is also true. Example: with Q328 present and history viewing
            ' on, this line hides "Color Match" and logs ID 79930 with "Hardware", "Lock Color",
            ' "Color Match", Answer_Visibility_Changed, an empty string and winProps.oWindow. With
            ' Q328 Nothing, neither step happens and no error is raised.
            If winProps.Q328_Hardware_LockColor IsNot Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Color Match") : If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(79930, "Hardware", "Lock Color", "Color Match", SharedLibrary.QAHistoryActions.Answer_Visibility_Changed, "", winProps.oWindow)
            If winProps.Q328_Hardware_LockColor IsNot Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Brass") : If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(79932, "Hardware", "Lock Color", "Brass", SharedLibrary.QAHistoryActions.Answer_Visibility_Changed, "", winProps.oWindow)
            If winProps.Q328_Hardware_LockColor IsNot Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Oil Rubbed Bronze") : If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(79933, "Hardware", "Lock Color", "Oil Rubbed Bronze", SharedLibrary.QAHistoryActions.Answer_Visibility_Changed, "", winProps.oWindow)
            ' The history ID is a literal written on each line. It is not derived from the answer
            ' text or the line's position: 81356 follows 79933 on the line above.
            If winProps.Q328_Hardware_LockColor IsNot Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Contemporary Black Ext White Int") : If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(81356, "Hardware", "Lock Color", "Contemporary Black Ext White Int", SharedLibrary.QAHistoryActions.Answer_Visibility_Changed, "", winProps.oWindow)
            If winProps.Q328_Hardware_LockColor IsNot Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Contemporary Brown Ext White Int") : If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(81357, "Hardware", "Lock Color", "Contemporary Brown Ext White Int", SharedLibrary.QAHistoryActions.Answer_Visibility_Changed, "", winProps.oWindow)
            ' The ID order jumps again here, with 89234 placed between 81357 and 81358. Keep each
            ' ID paired with its own answer text when reordering or copying lines.
            If winProps.Q328_Hardware_LockColor IsNot Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Contemporary Black Ext Black Int") : If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(89234, "Hardware", "Lock Color", "Contemporary Black Ext Black Int", SharedLibrary.QAHistoryActions.Answer_Visibility_Changed, "", winProps.oWindow)
            If winProps.Q328_Hardware_LockColor IsNot Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Contemporary Oil Rubbed Bronze") : If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(81358, "Hardware", "Lock Color", "Contemporary Oil Rubbed Bronze", SharedLibrary.QAHistoryActions.Answer_Visibility_Changed, "", winProps.oWindow)
            ' The answer text is passed exactly as written, "Nickle" included. It is a different
            ' string from "Satin Nickel" further down.
            If winProps.Q328_Hardware_LockColor IsNot Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Contemporary Satin Nickle") : If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(81359, "Hardware", "Lock Color", "Contemporary Satin Nickle", SharedLibrary.QAHistoryActions.Answer_Visibility_Changed, "", winProps.oWindow)
            If winProps.Q328_Hardware_LockColor IsNot Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Contemporary White Ext White Int") : If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(81360, "Hardware", "Lock Color", "Contemporary White Ext White Int", SharedLibrary.QAHistoryActions.Answer_Visibility_Changed, "", winProps.oWindow)
            If winProps.Q328_Hardware_LockColor IsNot Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Black Ext White Int") : If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(81361, "Hardware", "Lock Color", "Black Ext White Int", SharedLibrary.QAHistoryActions.Answer_Visibility_Changed, "", winProps.oWindow)
            If winProps.Q328_Hardware_LockColor IsNot Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Brown Ext White Int") : If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(81362, "Hardware", "Lock Color", "Brown Ext White Int", SharedLibrary.QAHistoryActions.Answer_Visibility_Changed, "", winProps.oWindow)
            ' The lowercase "ext" in this text differs from the "Ext" used elsewhere, and the
            ' string is passed to both calls unchanged.
            If winProps.Q328_Hardware_LockColor IsNot Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "White ext White Int") : If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(81363, "Hardware", "Lock Color", "White ext White Int", SharedLibrary.QAHistoryActions.Answer_Visibility_Changed, "", winProps.oWindow)
            If winProps.Q328_Hardware_LockColor IsNot Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Black Ext Black Int") : If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(89232, "Hardware", "Lock Color", "Black Ext Black Int", SharedLibrary.QAHistoryActions.Answer_Visibility_Changed, "", winProps.oWindow)
            If winProps.Q328_Hardware_LockColor IsNot Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Cream Ext Cream Int") : If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(83473, "Hardware", "Lock Color", "Cream Ext Cream Int", SharedLibrary.QAHistoryActions.Answer_Visibility_Changed, "", winProps.oWindow)
            If winProps.Q328_Hardware_LockColor IsNot Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Brushed Chrome") : If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(90245, "Hardware", "Lock Color", "Brushed Chrome", SharedLibrary.QAHistoryActions.Answer_Visibility_Changed, "", winProps.oWindow)
            ' This hides "Satin Nickel" with ID 79934, separate from the "Nickle" spellings in the
            ' Contemporary and Euro groups.
            If winProps.Q328_Hardware_LockColor IsNot Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Satin Nickel") : If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(79934, "Hardware", "Lock Color", "Satin Nickel", SharedLibrary.QAHistoryActions.Answer_Visibility_Changed, "", winProps.oWindow)
            ' The text contains a slash and is passed whole to both SetVisible and the history
            ' call. Nothing splits it into parts.
            If winProps.Q328_Hardware_LockColor IsNot Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Door Exterior Color / Brass Plated Interior") : If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(79937, "Hardware", "Lock Color", "Door Exterior Color / Brass Plated Interior", SharedLibrary.QAHistoryActions.Answer_Visibility_Changed, "", winProps.oWindow)
            If winProps.Q328_Hardware_LockColor IsNot Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Door Exterior Color / Brushed Chrome Interior") : If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(79938, "Hardware", "Lock Color", "Door Exterior Color / Brushed Chrome Interior", SharedLibrary.QAHistoryActions.Answer_Visibility_Changed, "", winProps.oWindow)
            'euro-locks
            If winProps.Q328_Hardware_LockColor IsNot Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Euro Brushed Chrome") : If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(82045, "Hardware", "Lock Color", "Euro Brushed Chrome", SharedLibrary.QAHistoryActions.Answer_Visibility_Changed, "", winProps.oWindow)
            ' Each line repeats the null test instead of relying on an earlier one. Any single
            ' line can be removed or moved without affecting the others.
            If winProps.Q328_Hardware_LockColor IsNot Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Euro Black Ext White Int") : If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(81999, "Hardware", "Lock Color", "Euro Black Ext White Int", SharedLibrary.QAHistoryActions.Answer_Visibility_Changed, "", winProps.oWindow)
            If winProps.Q328_Hardware_LockColor IsNot Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Euro Black Ext Black Int") : If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(83416, "Hardware", "Lock Color", "Euro Black Ext Black Int", SharedLibrary.QAHistoryActions.Answer_Visibility_Changed, "", winProps.oWindow)
            If winProps.Q328_Hardware_LockColor IsNot Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Euro Brass Plated") : If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(82000, "Hardware", "Lock Color", "Euro Brass Plated", SharedLibrary.QAHistoryActions.Answer_Visibility_Changed, "", winProps.oWindow)
            If winProps.Q328_Hardware_LockColor IsNot Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Euro Brown Ext White Int") : If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(82001, "Hardware", "Lock Color", "Euro Brown Ext White Int", SharedLibrary.QAHistoryActions.Answer_Visibility_Changed, "", winProps.oWindow)
            If winProps.Q328_Hardware_LockColor IsNot Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Euro Oil Rubbed Bronze") : If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(82002, "Hardware", "Lock Color", "Euro Oil Rubbed Bronze", SharedLibrary.QAHistoryActions.Answer_Visibility_Changed, "", winProps.oWindow)
            If winProps.Q328_Hardware_LockColor IsNot Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Euro Satin Nickle") : If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(82003, "Hardware", "Lock Color", "Euro Satin Nickle", SharedLibrary.QAHistoryActions.Answer_Visibility_Changed, "", winProps.oWindow)
            If winProps.Q328_Hardware_LockColor IsNot Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Euro White Ext White Int") : If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(82004, "Hardware", "Lock Color", "Euro White Ext White Int", SharedLibrary.QAHistoryActions.Answer_Visibility_Changed, "", winProps.oWindow)

            ' This is the last Lock Color hide. The lines below work on other questions.
            If winProps.Q328_Hardware_LockColor IsNot Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Euro Cream Ext Cream Int") : If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(83420, "Hardware", "Lock Color", "Euro Cream Ext Cream Int", SharedLibrary.QAHistoryActions.Answer_Visibility_Changed, "", winProps.oWindow)


            ' Q341 has its own null test, so this hide still runs when Q328 is Nothing, and the
            ' reverse also holds.
            If winProps.Q341_Hardware_KeyedOption IsNot Nothing Then winProps.Q341_Hardware_KeyedOption.Answers.SetVisible(False, "With Keylock") : If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(80846, "Hardware", "Keyed Option", "With Keylock", SharedLibrary.QAHistoryActions.Answer_Visibility_Changed, "", winProps.oWindow)
            ' The answer text "Footlock" matches the question name. The history record passes
            ' "Footlock" both as the question and as the answer.
            If winProps.Q342_Hardware_Footlock IsNot Nothing Then winProps.Q342_Hardware_Footlock.Answers.SetVisible(False, "Footlock") : If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(79936, "Hardware", "Footlock", "Footlock", SharedLibrary.QAHistoryActions.Answer_Visibility_Changed, "", winProps.oWindow)
            ' This line logs under category "Base Color" rather than "Hardware". The history
            ' category is a literal on each line and follows no shared value.
            If winProps.Q319_BaseColor_BaseColor IsNot Nothing Then winProps.Q319_BaseColor_BaseColor.Answers.SetVisible(False, "Cream White #137") : If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(81822, "Base Color", "Base Color", "Cream White #137", SharedLibrary.QAHistoryActions.Answer_Visibility_Changed, "", winProps.oWindow)

        End If
    End Sub


#Region "Function Specific Information"


#End Region

End Class
