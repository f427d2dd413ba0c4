' Hides three answers of the frame sill depth question on a window. When the app configuration
' allows viewing QA script history, it also logs each hidden answer as a filtered action. Each
' answer has its own null-checked block, so the blocks do not depend on each other's order. If the
' question is absent from winProps, all three blocks are skipped.
Imports WeltaRia.VSA
Imports WeltaRia.VSA.Database
Imports WeltaRia.AcceptOrDeclineWindowQuestionFilteringLibrary.Qs

#Region "SubSystem"

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering
#Region "Window Lifecycle - FILTER"

#Region "Window - Generated from Existing Script"

    ''' <summary>
    ''' The outer If (True) guard is constant, so every block below runs on each call.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()>
    Private Sub WindowQuestionFiltering_R68468(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        'Generated from Existing - WindowQuestionFiltering_R68468
        If (True) Then
            '6 3/4" (w/ 1 1/4" Extended Sill)
            If (Not winProps.Q110_Frame_SillDepth Is Nothing) Then 'Frame - Sill Depth
                ' The answer is picked by the English text looked up from a resource key, so
                ' editing that resource entry changes which answer is hidden.
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, APGeneralFunctions.GetXMLResourcesKeyString("58ce650d-f050-4cfd-9a01-1f7c0b38f3da", Nothing, LANG_ENGLISH)) 'Frame - Sill Depth
                ' Logs the history id, group, question name and the same resolved text against
                ' winProps.oWindow; the empty argument leaves that optional parameter at its
                ' default.
                If (Me.ParadigmPlusAppConfig.CanViewQAScriptHistory()) Then SharedLibrary.AddQAScriptHistory(68469, "Frame", "Sill Depth", APGeneralFunctions.GetXMLResourcesKeyString("58ce650d-f050-4cfd-9a01-1f7c0b38f3da", Nothing, LANG_ENGLISH), SharedLibrary.QAHistoryActions.Filtered, , winProps.oWindow)
            End If
            '7 13/16" (w/ 1 1/4" Extended Sill)
            If (Not winProps.Q110_Frame_SillDepth Is Nothing) Then 'Frame - Sill Depth
                ' Follows the same pattern with its own resource key and history id 68470.
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, APGeneralFunctions.GetXMLResourcesKeyString("bb046af4-79f0-4bef-a94c-bd4f8d20a6ce", Nothing, LANG_ENGLISH)) 'Frame - Sill Depth
                If (Me.ParadigmPlusAppConfig.CanViewQAScriptHistory()) Then SharedLibrary.AddQAScriptHistory(68470, "Frame", "Sill Depth", APGeneralFunctions.GetXMLResourcesKeyString("bb046af4-79f0-4bef-a94c-bd4f8d20a6ce", Nothing, LANG_ENGLISH), SharedLibrary.QAHistoryActions.Filtered, , winProps.oWindow)
            End If
            '8 1/2" (w/ 1 1/4" Extended Sill)
            If (Not winProps.Q110_Frame_SillDepth Is Nothing) Then 'Frame - Sill Depth
                ' The last block uses history id 68471 for its log entry.
                winProps.Q110_Frame_SillDepth.Answers.SetVisible(False, APGeneralFunctions.GetXMLResourcesKeyString("de1becbd-b2c2-49b3-8b37-8ebe77f10309", Nothing, LANG_ENGLISH)) 'Frame - Sill Depth
                If (Me.ParadigmPlusAppConfig.CanViewQAScriptHistory()) Then SharedLibrary.AddQAScriptHistory(68471, "Frame", "Sill Depth", APGeneralFunctions.GetXMLResourcesKeyString("de1becbd-b2c2-49b3-8b37-8ebe77f10309", Nothing, LANG_ENGLISH), SharedLibrary.QAHistoryActions.Filtered, , winProps.oWindow)
            End If
        End If
    End Sub

#End Region

#End Region

End Class

#End Region
