' Hides individual answers, or whole questions, about custom made-to-order slabs for the door
' panel and the sidelite panel. The decision uses the window's product type, frame height, panel
' width, call size, fire rating and chosen slab style. R56252 checks a fixed series of independent
' rules against the WindowInfo_WNF it receives. Each rule first checks that its question exists,
' and it can record the hide in QA script history. Nothing here sets anything visible again, so an
' earlier rule is never undone. Control then goes to R73391 and, for some sidelite styles, on to
' R73414; SourceWindow, wrapProps and wsProps are only passed along.
Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

    ''' <summary>
    ''' Because AndAlso binds tighter than OrElse, the first rule hides "Cut Slab" in three cases.
    ''' The first is a product that is neither a window nor a direct-set sidelite, with a frame
    ''' height under 76.625 and a style outside the listed seven. The second is height under 72.625
    ''' with "3-Panel XE Slab". The third is any fire-rated door. Example: "3-Panel XE Slab" at
    ''' height 74 escapes the first branch because the style is listed, and it fails the 72.625
    ''' test, so "Cut Slab" stays unless the door is fire-rated; at height 70 it is hidden.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub WindowQuestionFiltering_R56252(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        'Panel Style
        If winProps.iPType <> ProductTypes.DirectSetSidelite AndAlso winProps.iPType <> ProductTypes.Window AndAlso (winProps.DV16_FrameHeightValue < 76.625F) AndAlso winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "Unanswered" AndAlso winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "Flush" AndAlso winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "95 in Flush" AndAlso winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "3-Panel XE Slab" AndAlso winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel" AndAlso winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "Dynastie Moulding Pattern" AndAlso winProps.QV160_DoorPanel_SteelSlabStyleAnswer <> "6-Panel" OrElse (winProps.DV16_FrameHeightValue < 72.625F) AndAlso (winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "3-Panel XE Slab") OrElse (winProps.QV54_UnitType_FireRatedDoorAnswer = "Yes") Then
            ' The question object can be Nothing for this window, so the guard skips both the hide
            ' and the history entry.
            If winProps.Q187_DoorPanel_CustomSlabMadeToOrder IsNot Nothing Then
                'Question Name: Custom Slab Made To Order
                winProps.Q187_DoorPanel_CustomSlabMadeToOrder.Answers.SetVisible(False, "Cut Slab")
                ' History is written only when the configuration allows viewing it; the entry
                ' records the panel group, question, answer, the Hide action and the window.
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(57168, "Door Panel", "Custom Slab Made To Order", "Cut Slab", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If
        ' Four styles use the 78.625 limit and the two flush styles use 73.625. Example: at height
        ' 75, "6-Panel" loses "Custom Made Slab" but "Flush" keeps it.
        If (winProps.DV16_FrameHeightValue < 78.625F) AndAlso (winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "6-Panel") OrElse (winProps.DV16_FrameHeightValue < 78.625F) AndAlso (winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "95 in 6P") OrElse (winProps.DV16_FrameHeightValue < 78.625F) AndAlso (winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "6-Panel Narrow") OrElse (winProps.DV16_FrameHeightValue < 78.625F) AndAlso (winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "5-Panel Linea") OrElse (winProps.DV16_FrameHeightValue < 73.625F) AndAlso (winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "Flush") OrElse (winProps.DV16_FrameHeightValue < 73.625F) AndAlso (winProps.QV160_DoorPanel_SteelSlabStyleAnswer = "95 in Flush") Then
            If winProps.Q187_DoorPanel_CustomSlabMadeToOrder IsNot Nothing Then
                'Question Name: Custom Slab Made To Order
                winProps.Q187_DoorPanel_CustomSlabMadeToOrder.Answers.SetVisible(False, "Custom Made Slab")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(57169, "Door Panel", "Custom Slab Made To Order", "Custom Made Slab", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If
        ' Hides the whole question when both call dimensions are positive or the product is a
        ' window. It runs after the answer-level hides above, so in those cases those hides no
        ' longer matter to the user.
        If (winProps.DV43_CallWidthValue > 0.0F) AndAlso (winProps.DV45_CallHeightValue > 0.0F) OrElse (winProps.iPType = ProductTypes.Window) Then
            If winProps.Q187_DoorPanel_CustomSlabMadeToOrder IsNot Nothing Then
                'Question Name: Custom Slab Made To Order
                winProps.Q187_DoorPanel_CustomSlabMadeToOrder.Visible = False
                ' The answer argument is empty because the whole question is hidden, not a single
                ' answer.
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(56249, "Door Panel", "Custom Slab Made To Order", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If
        ' Mirrors the door-panel rule above for the sidelite style. It adds "Flush Sidelite 95in"
        ' under the 73.625 limit and hides only the "Custom Made Slab" answer.
        If (winProps.DV16_FrameHeightValue < 78.625F) AndAlso (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "6-Panel") OrElse (winProps.DV16_FrameHeightValue < 78.625F) AndAlso (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "95 in 6P") OrElse (winProps.DV16_FrameHeightValue < 78.625F) AndAlso (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "6-Panel Narrow") OrElse (winProps.DV16_FrameHeightValue < 78.625F) AndAlso (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "5-Panel Linea") OrElse (winProps.DV16_FrameHeightValue < 73.625F) AndAlso (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "Flush") OrElse (winProps.DV16_FrameHeightValue < 73.625F) AndAlso (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "Flush Sidelite 95in") OrElse (winProps.DV16_FrameHeightValue < 73.625F) AndAlso (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "95 in Flush") Then
            If winProps.Q188_SidelitePanel_SideliteCustomSlabMadeToOrder IsNot Nothing Then
                'Question Name: Sidelite Custom Slab Made To Order
                winProps.Q188_SidelitePanel_SideliteCustomSlabMadeToOrder.Answers.SetVisible(False, "Custom Made Slab")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(57171, "Sidelite Panel", "Sidelite Custom Slab Made To Order", "Custom Made Slab", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If
        ' Every branch requires the current product type to be a direct-set sidelite, combined
        ' with one of five direct-set options; a match hides the whole sidelite question.
        If (winProps.iPType = ProductTypes.DirectSetSidelite) AndAlso (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "1/2 Lite") OrElse (winProps.iPType = ProductTypes.DirectSetSidelite) AndAlso (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "3/4 Lite") OrElse (winProps.iPType = ProductTypes.DirectSetSidelite) AndAlso (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "53") OrElse (winProps.iPType = ProductTypes.DirectSetSidelite) AndAlso (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "64") OrElse (winProps.iPType = ProductTypes.DirectSetSidelite) AndAlso (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "Other") Then
            If winProps.Q188_SidelitePanel_SideliteCustomSlabMadeToOrder IsNot Nothing Then
                'Question Name: Sidelite Custom Slab Made To Order
                winProps.Q188_SidelitePanel_SideliteCustomSlabMadeToOrder.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(87068, "Sidelite Panel", "Sidelite Custom Slab Made To Order", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If
        ' The nine style branches need a panel width above 16. "PVC Direct Set" and "Full Lite"
        ' hide the answer at any width and for any product type. Example: width 16 exactly with
        ' "3-Panel" does not qualify, while 16.5 does.
        If (winProps.DV63_PanelWidthValue > 16.0F) AndAlso (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 36") OrElse (winProps.DV63_PanelWidthValue > 16.0F) AndAlso (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 48") OrElse (winProps.DV63_PanelWidthValue > 16.0F) AndAlso (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "95 in 1-Panel 48") OrElse (winProps.DV63_PanelWidthValue > 16.0F) AndAlso (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 36 XE") OrElse (winProps.DV63_PanelWidthValue > 16.0F) AndAlso (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 48 XE") OrElse (winProps.DV63_PanelWidthValue > 16.0F) AndAlso (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "3-Panel") OrElse (winProps.DV63_PanelWidthValue > 16.0F) AndAlso (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "95in 3-Panel") OrElse (winProps.DV63_PanelWidthValue > 16.0F) AndAlso (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 36 XE Slab") OrElse (winProps.DV63_PanelWidthValue > 16.0F) AndAlso (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 48 XE Slab") OrElse (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "PVC Direct Set") OrElse (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "Full Lite") Then
            If winProps.Q188_SidelitePanel_SideliteCustomSlabMadeToOrder IsNot Nothing Then
                'Question Name: Sidelite Custom Slab Made To Order
                winProps.Q188_SidelitePanel_SideliteCustomSlabMadeToOrder.Answers.SetVisible(False, "Custom Made Slab")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(66394, "Sidelite Panel", "Sidelite Custom Slab Made To Order", "Custom Made Slab", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If
        ' Same 72.625 limit for "3-Panel XE Slab" as the door-panel rule, applied here to the
        ' sidelite style.
        If (winProps.DV16_FrameHeightValue < 72.625F) AndAlso (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "3-Panel XE Slab") Then
            If winProps.Q188_SidelitePanel_SideliteCustomSlabMadeToOrder IsNot Nothing Then
                'Question Name: Sidelite Custom Slab Made To Order
                winProps.Q188_SidelitePanel_SideliteCustomSlabMadeToOrder.Answers.SetVisible(False, "Cut Slab")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(66390, "Sidelite Panel", "Sidelite Custom Slab Made To Order", "Cut Slab", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If
        ' "Unanswered" is one of the matched styles, so below height 76.625 "Cut Slab" is hidden
        ' even before a sidelite style is chosen.
        If (winProps.DV16_FrameHeightValue < 76.625F) AndAlso (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "Unanswered") OrElse (winProps.DV16_FrameHeightValue < 76.625F) AndAlso (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "Flush Sidelite 95in") OrElse (winProps.DV16_FrameHeightValue < 76.625F) AndAlso (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "Flush") OrElse (winProps.DV16_FrameHeightValue < 76.625F) AndAlso (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "95 in Flush") OrElse (winProps.DV16_FrameHeightValue < 76.625F) AndAlso (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "Executive Panel") OrElse (winProps.DV16_FrameHeightValue < 76.625F) AndAlso (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern") Then
            If winProps.Q188_SidelitePanel_SideliteCustomSlabMadeToOrder IsNot Nothing Then
                'Question Name: Sidelite Custom Slab Made To Order
                winProps.Q188_SidelitePanel_SideliteCustomSlabMadeToOrder.Answers.SetVisible(False, "Cut Slab")
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(66385, "Sidelite Panel", "Sidelite Custom Slab Made To Order", "Cut Slab", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If
        ' The first two branches together hide the question whenever both call dimensions are
        ' positive, whatever the base type. The remaining branches hide it for a direct-set base
        ' type with any of seven options. This rule tests iBasePType, while the direct-set rule
        ' above tests iPType.
        If (winProps.iBasePType <> ProductTypes.DirectSetSidelite) AndAlso (winProps.DV43_CallWidthValue > 0.0F) AndAlso (winProps.DV45_CallHeightValue > 0.0F) OrElse (winProps.iBasePType = ProductTypes.DirectSetSidelite) AndAlso (winProps.DV43_CallWidthValue > 0.0F) AndAlso (winProps.DV45_CallHeightValue > 0.0F) OrElse (winProps.iBasePType = ProductTypes.DirectSetSidelite) AndAlso (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "1/2 Lite") OrElse (winProps.iBasePType = ProductTypes.DirectSetSidelite) AndAlso (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "3/4 Lite") OrElse (winProps.iBasePType = ProductTypes.DirectSetSidelite) AndAlso (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "53") OrElse (winProps.iBasePType = ProductTypes.DirectSetSidelite) AndAlso (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "64") OrElse (winProps.iBasePType = ProductTypes.DirectSetSidelite) AndAlso (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "Other") OrElse (winProps.iBasePType = ProductTypes.DirectSetSidelite) AndAlso (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "Full Lite") OrElse (winProps.iBasePType = ProductTypes.DirectSetSidelite) AndAlso (winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "PVC Direct Set") Then
            If winProps.Q188_SidelitePanel_SideliteCustomSlabMadeToOrder IsNot Nothing Then
                'Question Name: Sidelite Custom Slab Made To Order
                winProps.Q188_SidelitePanel_SideliteCustomSlabMadeToOrder.Visible = False
                If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then SharedLibrary.AddQAScriptHistory(56246, "Sidelite Panel", "Sidelite Custom Slab Made To Order", "", SharedLibrary.QAHistoryActions.Hide, "", winProps.oWindow)
            End If
        End If
        ' Runs last, after every hide in this method, and only for a panel width strictly above
        ' 13.875.
        If (winProps.DV63_PanelWidthValue > 13.875F) Then
            Call WindowQuestionFiltering_R73391(SourceWindow, wrapProps, winProps, wsProps)
        End If
    End Sub

    ''' <summary>
    ''' Reached only from R56252 when the panel width exceeds 13.875. It forwards all four arguments
    ''' unchanged to R73414 when the sidelite style matches one of ten values; otherwise it does
    ''' nothing.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub WindowQuestionFiltering_R73391(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
        ' Matching is exact, case-sensitive string equality, so each spelling must match the
        ' answer text as stored, including "Crafstman Slab".
        If (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 36") OrElse (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 48") OrElse (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "95 in 1-Panel 48") OrElse (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 36 XE") OrElse (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 48 XE") OrElse (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 36 XE Slab") OrElse (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 48 XE Slab") OrElse (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "3-Panel Scroll Top") OrElse (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "Crafstman Slab") OrElse (winProps.QV165_SidelitePanel_SteelSideliteStyleAnswer = "3-Panel") Then
            Call WindowQuestionFiltering_R73414(SourceWindow, wrapProps, winProps, wsProps)
        End If
    End Sub

End Class
