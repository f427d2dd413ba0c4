Imports WeltaRia.CommonLibrary
Imports WeltaRia.CoreLibrary
Imports System.Data.OleDb

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

#Region " Jitted in PK Caching Subs for Window Question Filtering "

#Region " Start of Jitted in PK Caching Subs "

#Region " Start of Filtering group: Window "
    ''' <summary>
    ''' This rule hides a fixed list of 28 answers on the Hardware - Lock Color question of one
    ''' window. Each answer is hidden by text in its own block, followed by an optional QA history
    ''' entry for that answer.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub WindowQuestionFiltering_R69732(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' The flag starts True and nothing in this method changes it, so every action below runs
        ' on each call. Each block tests the flag on its own, so code that cleared it partway
        ' through would skip only the blocks after that point.
        Dim CriteriaMet_69732 As Boolean = True
        'Begin Rule - Brushed Chrome Lock Color Option
        If CriteriaMet_69732 Then
            'Never filter off the current answer or the core question
            'Begin Action - Hide Brushed Chrome for Hardware - Lock Color
            If Not winProps.Q328_Hardware_LockColor Is Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Brushed Chrome")
            ' The history call is guarded only by the setting, not by the null check above. An
            ' entry is therefore written even when the window has no lock colour question and
            ' nothing was hidden.
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then AddQAScriptHistory(13098, "Hardware", "Lock Color", "Brushed Chrome", QAHistoryActions.Hide, "", winProps.oWindow)
            'End Action - Hide Brushed Chrome for Hardware - Lock Color
        End If
        'End Rule - Brushed Chrome Lock Color Option

        If CriteriaMet_69732 Then
            'Never filter off the current answer or the core question
            'Begin Action - Hide Brass for Hardware - Lock Color
            If Not winProps.Q328_Hardware_LockColor Is Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Brass")
            ' Each action passes its own number as the first argument. No two actions in this file
            ' share a number, even where the answer text repeats. Reusing a number would make
            ' history entries from different actions look alike.
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then AddQAScriptHistory(13090, "Hardware", "Lock Color", "Brass", QAHistoryActions.Hide, "", winProps.oWindow)
            'End Action - Hide Brass for Hardware - Lock Color
        End If

        ' The answer is picked by its text, and the same text is passed again to the history call.
        ' If an answer's text changes in the question's answer list, both strings in that block
        ' have to change with it.
        If CriteriaMet_69732 Then
            'Never filter off the current answer or the core question
            'Begin Action - Hide Oil Rubbed Bronze for Hardware - Lock Color
            If Not winProps.Q328_Hardware_LockColor Is Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Oil Rubbed Bronze")
            ' Each entry records the group and question labels, the answer text and the Hide
            ' action against winProps.oWindow. History is therefore kept per window, not per
            ' question object.
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then AddQAScriptHistory(65704, "Hardware", "Lock Color", "Oil Rubbed Bronze", QAHistoryActions.Hide, "", winProps.oWindow)
            'End Action - Hide Oil Rubbed Bronze for Hardware - Lock Color
        End If

        ' The setting is converted and tested again for every action rather than once per method.
        ' All blocks therefore follow its value as read at each call.
        If CriteriaMet_69732 Then
            'Never filter off the current answer or the core question
            'Begin Action - Hide Satin Nickel for Hardware - Lock Color
            If Not winProps.Q328_Hardware_LockColor Is Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Satin Nickel")
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then AddQAScriptHistory(65705, "Hardware", "Lock Color", "Satin Nickel", QAHistoryActions.Hide, "", winProps.oWindow)
            'End Action - Hide Satin Nickel for Hardware - Lock Color
        End If

        ' The answer text carries both an exterior and an interior part. It is matched as one
        ' whole string, not as two separate choices.
        If CriteriaMet_69732 Then
            'Never filter off the current answer or the core question
            'Begin Action - Hide Door Exterior Color / Brushed Chrome Interior for Hardware - Lock Color
            If Not winProps.Q328_Hardware_LockColor Is Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Door Exterior Color / Brushed Chrome Interior")
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then AddQAScriptHistory(13094, "Hardware", "Lock Color", "Door Exterior Color / Brushed Chrome Interior", QAHistoryActions.Hide, "", winProps.oWindow)
            'End Action - Hide Door Exterior Color / Brushed Chrome Interior for Hardware - Lock Color
        End If

        If CriteriaMet_69732 Then
            'Never filter off the current answer or the core question
            'Begin Action - Hide Door Exterior Color / Brass Plated Interior for Hardware - Lock Color
            If Not winProps.Q328_Hardware_LockColor Is Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Door Exterior Color / Brass Plated Interior")
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then AddQAScriptHistory(14004, "Hardware", "Lock Color", "Door Exterior Color / Brass Plated Interior", QAHistoryActions.Hide, "", winProps.oWindow)
            'End Action - Hide Door Exterior Color / Brass Plated Interior for Hardware - Lock Color
        End If

        If CriteriaMet_69732 Then
            'Never filter off the current answer or the core question
            'Begin Action - Hide Brass PVD Finish for Hardware - Lock Color
            If Not winProps.Q328_Hardware_LockColor Is Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Brass PVD Finish")
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then AddQAScriptHistory(13132, "Hardware", "Lock Color", "Brass PVD Finish", QAHistoryActions.Hide, "", winProps.oWindow)
            'End Action - Hide Brass PVD Finish for Hardware - Lock Color
        End If

        If CriteriaMet_69732 Then
            'Never filter off the current answer or the core question
            'Begin Action - Hide Contemporary Black Ext White Int for Hardware - Lock Color
            If Not winProps.Q328_Hardware_LockColor Is Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Contemporary Black Ext White Int")
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then AddQAScriptHistory(81347, "Hardware", "Lock Color", "Contemporary Black Ext White Int", QAHistoryActions.Hide, "", winProps.oWindow)
            'End Action - Hide Contemporary Black Ext White Int for Hardware - Lock Color
        End If

        If CriteriaMet_69732 Then
            'Never filter off the current answer or the core question
            'Begin Action - Hide Contemporary Brown Ext White Int for Hardware - Lock Color
            If Not winProps.Q328_Hardware_LockColor Is Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Contemporary Brown Ext White Int")
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then AddQAScriptHistory(81348, "Hardware", "Lock Color", "Contemporary Brown Ext White Int", QAHistoryActions.Hide, "", winProps.oWindow)
            'End Action - Hide Contemporary Brown Ext White Int for Hardware - Lock Color
        End If

        If CriteriaMet_69732 Then
            'Never filter off the current answer or the core question
            'Begin Action - Hide Contemporary Black Ext Black Int for Hardware - Lock Color
            If Not winProps.Q328_Hardware_LockColor Is Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Contemporary Black Ext Black Int")
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then AddQAScriptHistory(89233, "Hardware", "Lock Color", "Contemporary Black Ext Black Int", QAHistoryActions.Hide, "", winProps.oWindow)
            'End Action - Hide Contemporary Black Ext Black Int for Hardware - Lock Color
        End If

        If CriteriaMet_69732 Then
            'Never filter off the current answer or the core question
            'Begin Action - Hide Contemporary Oil Rubbed Bronze for Hardware - Lock Color
            If Not winProps.Q328_Hardware_LockColor Is Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Contemporary Oil Rubbed Bronze")
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then AddQAScriptHistory(81349, "Hardware", "Lock Color", "Contemporary Oil Rubbed Bronze", QAHistoryActions.Hide, "", winProps.oWindow)
            'End Action - Hide Contemporary Oil Rubbed Bronze for Hardware - Lock Color
        End If

        If CriteriaMet_69732 Then
            'Never filter off the current answer or the core question
            'Begin Action - Hide Contemporary Satin Nickle for Hardware - Lock Color
            If Not winProps.Q328_Hardware_LockColor Is Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Contemporary Satin Nickle")
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then AddQAScriptHistory(81350, "Hardware", "Lock Color", "Contemporary Satin Nickle", QAHistoryActions.Hide, "", winProps.oWindow)
            'End Action - Hide Contemporary Satin Nickle for Hardware - Lock Color
        End If

        If CriteriaMet_69732 Then
            'Never filter off the current answer or the core question
            'Begin Action - Hide Contemporary White Ext White Int for Hardware - Lock Color
            If Not winProps.Q328_Hardware_LockColor Is Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Contemporary White Ext White Int")
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then AddQAScriptHistory(81351, "Hardware", "Lock Color", "Contemporary White Ext White Int", QAHistoryActions.Hide, "", winProps.oWindow)
            'End Action - Hide Contemporary White Ext White Int for Hardware - Lock Color
        End If

        If CriteriaMet_69732 Then
            'Never filter off the current answer or the core question
            'Begin Action - Hide Euro Black Ext White Int for Hardware - Lock Color
            If Not winProps.Q328_Hardware_LockColor Is Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Euro Black Ext White Int")
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then AddQAScriptHistory(82005, "Hardware", "Lock Color", "Euro Black Ext White Int", QAHistoryActions.Hide, "", winProps.oWindow)
            'End Action - Hide Euro Black Ext White Int for Hardware - Lock Color
        End If

        If CriteriaMet_69732 Then
            'Never filter off the current answer or the core question
            'Begin Action - Hide Euro Black Ext Black Int for Hardware - Lock Color
            If Not winProps.Q328_Hardware_LockColor Is Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Euro Black Ext Black Int")
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then AddQAScriptHistory(83417, "Hardware", "Lock Color", "Euro Black Ext Black Int", QAHistoryActions.Hide, "", winProps.oWindow)
            'End Action - Hide Euro Black Ext Black Int for Hardware - Lock Color
        End If

        If CriteriaMet_69732 Then
            'Never filter off the current answer or the core question
            'Begin Action - Hide Euro Brass Plated for Hardware - Lock Color
            If Not winProps.Q328_Hardware_LockColor Is Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Euro Brass Plated")
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then AddQAScriptHistory(82006, "Hardware", "Lock Color", "Euro Brass Plated", QAHistoryActions.Hide, "", winProps.oWindow)
            'End Action - Hide Euro Brass Plated for Hardware - Lock Color
        End If

        If CriteriaMet_69732 Then
            'Never filter off the current answer or the core question
            'Begin Action - Hide Euro Brushed Chrome for Hardware - Lock Color
            If Not winProps.Q328_Hardware_LockColor Is Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Euro Brushed Chrome")
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then AddQAScriptHistory(82044, "Hardware", "Lock Color", "Euro Brushed Chrome", QAHistoryActions.Hide, "", winProps.oWindow)
            'End Action - Hide Euro Brushed Chrome for Hardware - Lock Color
        End If

        If CriteriaMet_69732 Then
            'Never filter off the current answer or the core question
            'Begin Action - Hide Euro Brown Ext White Int for Hardware - Lock Color
            If Not winProps.Q328_Hardware_LockColor Is Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Euro Brown Ext White Int")
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then AddQAScriptHistory(82007, "Hardware", "Lock Color", "Euro Brown Ext White Int", QAHistoryActions.Hide, "", winProps.oWindow)
            'End Action - Hide Euro Brown Ext White Int for Hardware - Lock Color
        End If

        If CriteriaMet_69732 Then
            'Never filter off the current answer or the core question
            'Begin Action - Hide Euro Oil Rubbed Bronze for Hardware - Lock Color
            If Not winProps.Q328_Hardware_LockColor Is Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Euro Oil Rubbed Bronze")
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then AddQAScriptHistory(82008, "Hardware", "Lock Color", "Euro Oil Rubbed Bronze", QAHistoryActions.Hide, "", winProps.oWindow)
            'End Action - Hide Euro Oil Rubbed Bronze for Hardware - Lock Color
        End If

        If CriteriaMet_69732 Then
            'Never filter off the current answer or the core question
            'Begin Action - Hide Euro Satin Nickle for Hardware - Lock Color
            If Not winProps.Q328_Hardware_LockColor Is Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Euro Satin Nickle")
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then AddQAScriptHistory(82009, "Hardware", "Lock Color", "Euro Satin Nickle", QAHistoryActions.Hide, "", winProps.oWindow)
            'End Action - Hide Euro Satin Nickle for Hardware - Lock Color
        End If

        If CriteriaMet_69732 Then
            'Never filter off the current answer or the core question
            'Begin Action - Hide Euro White Ext White Int for Hardware - Lock Color
            If Not winProps.Q328_Hardware_LockColor Is Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Euro White Ext White Int")
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then AddQAScriptHistory(82010, "Hardware", "Lock Color", "Euro White Ext White Int", QAHistoryActions.Hide, "", winProps.oWindow)
            'End Action - Hide Euro White Ext White Int for Hardware - Lock Color
        End If

        If CriteriaMet_69732 Then
            'Never filter off the current answer or the core question
            'Begin Action - Hide Euro Cream Ext Cream Int for Hardware - Lock Color
            If Not winProps.Q328_Hardware_LockColor Is Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Euro Cream Ext Cream Int")
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then AddQAScriptHistory(83419, "Hardware", "Lock Color", "Euro Cream Ext Cream Int", QAHistoryActions.Hide, "", winProps.oWindow)
            'End Action - Hide Euro Cream Ext Cream Int for Hardware - Lock Color
        End If

        If CriteriaMet_69732 Then
            'Never filter off the current answer or the core question
            'Begin Action - Hide Black Ext White Int for Hardware - Lock Color
            If Not winProps.Q328_Hardware_LockColor Is Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Black Ext White Int")
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then AddQAScriptHistory(81352, "Hardware", "Lock Color", "Black Ext White Int", QAHistoryActions.Hide, "", winProps.oWindow)
            'End Action - Hide Black Ext White Int for Hardware - Lock Color
        End If

        If CriteriaMet_69732 Then
            'Never filter off the current answer or the core question
            'Begin Action - Hide Brown Ext White Int for Hardware - Lock Color
            If Not winProps.Q328_Hardware_LockColor Is Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Brown Ext White Int")
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then AddQAScriptHistory(81353, "Hardware", "Lock Color", "Brown Ext White Int", QAHistoryActions.Hide, "", winProps.oWindow)
            'End Action - Hide Brown Ext White Int for Hardware - Lock Color
        End If

        If CriteriaMet_69732 Then
            'Never filter off the current answer or the core question
            'Begin Action - Hide White ext White Int for Hardware - Lock Color
            If Not winProps.Q328_Hardware_LockColor Is Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "White ext White Int")
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then AddQAScriptHistory(81354, "Hardware", "Lock Color", "White ext White Int", QAHistoryActions.Hide, "", winProps.oWindow)
            'End Action - Hide White ext White Int for Hardware - Lock Color
        End If

        If CriteriaMet_69732 Then
            'Never filter off the current answer or the core question
            'Begin Action - Hide Black Ext Black Int for Hardware - Lock Color
            If Not winProps.Q328_Hardware_LockColor Is Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Black Ext Black Int")
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then AddQAScriptHistory(89231, "Hardware", "Lock Color", "Black Ext Black Int", QAHistoryActions.Hide, "", winProps.oWindow)
            'End Action - Hide Black Ext Black Int for Hardware - Lock Color
        End If

        ' This answer and the next one are also hidden by WindowQuestionFiltering_R90248, with
        ' different history numbers: 90246 and 90247 there, 90243 and 90244 here. If both rules
        ' run, each adds an entry for the same answer, so keep the two lists in step when one of
        ' them changes.
        If CriteriaMet_69732 Then
            'Never filter off the current answer or the core question
            'Begin Action - Hide Lift and Slide Black for Hardware - Lock Color
            If Not winProps.Q328_Hardware_LockColor Is Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Lift and Slide Black")
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then AddQAScriptHistory(90243, "Hardware", "Lock Color", "Lift and Slide Black", QAHistoryActions.Hide, "", winProps.oWindow)
            'End Action - Hide Lift and Slide Black for Hardware - Lock Color
        End If

        If CriteriaMet_69732 Then
            'Never filter off the current answer or the core question
            'Begin Action - Hide Lift and Slide Brushed Chrome for Hardware - Lock Color
            If Not winProps.Q328_Hardware_LockColor Is Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Lift and Slide Brushed Chrome")
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then AddQAScriptHistory(90244, "Hardware", "Lock Color", "Lift and Slide Brushed Chrome", QAHistoryActions.Hide, "", winProps.oWindow)
            'End Action - Hide Lift and Slide Brushed Chrome for Hardware - Lock Color
        End If

    End Sub
    ''' <summary>
    ''' This rule hides only the two Lift and Slide lock colours, and WindowQuestionFiltering_R69732
    ''' hides the same two. Both rules only ever pass False to SetVisible, so running one after the
    ''' other leaves the same answers hidden. Each rule still writes its own history entries.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub WindowQuestionFiltering_R90248(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' This flag is set the same way as in WindowQuestionFiltering_R69732: it is True from the
        ' start and never cleared, so both blocks always run.
        Dim CriteriaMet_90248 As Boolean = True
        ' The null check inside this block covers only the hide. The history line after it runs
        ' whenever the setting allows, as it does in the other rule.
        If CriteriaMet_90248 Then
            'Never filter off the current answer or the core question
            'Begin Action - Hide Lift and Slide Black for Hardware - Lock Color
            If Not winProps.Q328_Hardware_LockColor Is Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Lift and Slide Black")
            ' The history number here differs from the one R69732 uses for the same answer. This
            ' lets the history show which rule hid it.
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then AddQAScriptHistory(90246, "Hardware", "Lock Color", "Lift and Slide Black", QAHistoryActions.Hide, "", winProps.oWindow)
            'End Action - Hide Lift and Slide Black for Hardware - Lock Color
        End If

        If CriteriaMet_90248 Then
            'Never filter off the current answer or the core question
            'Begin Action - Hide Lift and Slide Brushed Chrome for Hardware - Lock Color
            If Not winProps.Q328_Hardware_LockColor Is Nothing Then winProps.Q328_Hardware_LockColor.Answers.SetVisible(False, "Lift and Slide Brushed Chrome")
            ' This is the last action of the rule. Any further lock colour added to this rule
            ' needs its own history number, distinct from the numbers R69732 uses for the same
            ' text.
            If CBool(ParadigmPlusAppConfig.CanViewQAScriptHistory) Then AddQAScriptHistory(90247, "Hardware", "Lock Color", "Lift and Slide Brushed Chrome", QAHistoryActions.Hide, "", winProps.oWindow)
            'End Action - Hide Lift and Slide Brushed Chrome for Hardware - Lock Color
        End If

    End Sub

#End Region

#End Region

#End Region


End Class
