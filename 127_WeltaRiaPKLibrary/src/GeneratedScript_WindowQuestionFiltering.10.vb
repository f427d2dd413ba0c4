' Shows the interior jamb extension application method question on a window when its product type
' and exterior jamb extension width answer call for it. Each reveal is logged to QA script history
' when the configuration allows, with a rule number that tells which condition fired.
Partial Public Class GeneratedScript_WindowQuestionFiltering
  Inherits NonCS_WindowQuestionFiltering

#Region "Non-Hardwire Questions And Variables Only"
#Region "Window Question Filtering"

#Region "Window Routines"

    ''' <summary>
    ''' Runs one visibility rule per call and only ever sets the question to visible, never hides
    ''' it.
    ''' </summary>
    <JitInPKCaching()> _
        Private Sub WindowQuestionFiltering_R73552( _
            ByVal SourceWindow As AWindow, _
            ByVal wrapProps As WrapInfo_WNF, _
            ByVal winProps As WindowInfo_WNF, _
            ByVal wsProps As WindowSetInfo_WNF)

        ' First rule: any of the four arched or bowed product types shows the question, whatever
        ' the width answer. The null check keeps a missing question from being touched.
        If (winProps.iPType = ProductTypes.BayBow OrElse _
                winProps.iPType = ProductTypes.ArchTop OrElse _
                winProps.iPType = ProductTypes.GardenBow OrElse _
                winProps.iPType = ProductTypes.CircleTop) AndAlso _
                winProps.Q80_Frame_InteriorJambExtensionApplicationMethod IsNot Nothing Then
            winProps.Q80_Frame_InteriorJambExtensionApplicationMethod.Visible = True      ' Affects: Q80, Q81  
            ' PK QA Script History
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                ' Logs the reveal under rule 34284.
                SharedLibrary.AddQAScriptHistory(34284, "Frame", "Interior Jamb Extension Application Method", "", SharedLibrary.QAHistoryActions.ShowQuestion, "", winProps.oWindow)
            End If
        End If

        ' AndAlso binds tighter than OrElse, so this reads as: any other product type whose width
        ' answer is "Custom" or "None". The two rules never both fire, so at most one history
        ' entry is written per call.
        If (Not winProps.iPType = ProductTypes.BayBow AndAlso Not winProps.iPType = ProductTypes.CircleTop AndAlso
            Not winProps.iPType = ProductTypes.ArchTop AndAlso Not winProps.iPType = ProductTypes.GardenBow AndAlso
            winProps.QV81_Frame_CustomExteriorJambExtensionWidthAnswer = "Custom" OrElse
            Not winProps.iPType = ProductTypes.CircleTop AndAlso Not winProps.iPType = ProductTypes.BayBow AndAlso
            Not winProps.iPType = ProductTypes.ArchTop AndAlso Not winProps.iPType = ProductTypes.GardenBow AndAlso
            winProps.QV81_Frame_CustomExteriorJambExtensionWidthAnswer = "None") AndAlso
                winProps.Q80_Frame_InteriorJambExtensionApplicationMethod IsNot Nothing Then

            winProps.Q80_Frame_InteriorJambExtensionApplicationMethod.Visible = True      ' Affects: Q80, Q81  
            ' PK QA Script History
            If ParadigmPlusAppConfig.CanViewQAScriptHistory Then
                ' Logs the reveal under rule 73553, distinct from the first rule's 34284.
                SharedLibrary.AddQAScriptHistory(73553, "Frame", "Interior Jamb Extension Application Method", "", SharedLibrary.QAHistoryActions.ShowQuestion, "", winProps.oWindow)
            End If
        End If
    End Sub

#End Region

#End Region
#End Region

End Class
