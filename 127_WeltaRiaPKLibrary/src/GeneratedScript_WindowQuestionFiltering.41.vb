' Holds window-filtering rules that each read the window's series, product type, frame width and
' height, and earlier answers from winProps. When a rule's test passes and the target question
' object exists, the rule changes that question or one of its answers. If CanViewQAScriptHistory
' is set, it then logs a QA history entry with a fixed id, category, question and action. One rule
' unhides and unlocks the required-panel questions; the others only hide the "Triple - Sealed
' Unit" glazing answer. The SourceWindow, wrapProps and wsProps parameters are not read by any of
' these rules.
Imports ZALDETIA.Components
Imports WeltaRia
Imports ZALDETIA.PKComponents
Imports SharedLibrary

Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits WeltaRia.PKLibrary.NonCS_WindowQuestionFiltering

    ''' <summary>
    ''' Makes the interior-row required-panel questions visible and editable for series 1 and 18.
    ''' Left and right always go together, while the center questions depend on the base product
    ''' type.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub WindowQuestionFiltering_R69319(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)

         ' Series 1 and 18 share every rule below, so any other series leaves all five panel
         ' questions as they were.
         If (winProps.iSeriesID = 18 OrElse winProps.iSeriesID = 1) Then

            ' The question object can be Nothing for a window that lacks it, and this guard skips
            ' both the change and the log entry in that case.
            If (winProps.Q272_RequiredPanels_LeftPanelInteriorRow IsNot Nothing) Then
                winProps.Q272_RequiredPanels_LeftPanelInteriorRow.Visible = True
                winProps.Q272_RequiredPanels_LeftPanelInteriorRow.Locked = False

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then AddQAScriptHistory(69318, "Required Panels", "Left Panel (Interior Row)", "", SharedLibrary.QAHistoryActions.Unhiding, , winProps.oWindow)

            End If

        End If

         ' This is the same series test with its operands swapped, so the right panel is shown
         ' exactly when the left one is.
         If (winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18) Then

            If (winProps.Q273_RequiredPanels_RightPanelInteriorRow IsNot Nothing) Then
                winProps.Q273_RequiredPanels_RightPanelInteriorRow.Visible = True
                winProps.Q273_RequiredPanels_RightPanelInteriorRow.Locked = False

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then AddQAScriptHistory(69309, "Required Panels", "Right Panel (Interior Row)", "", SharedLibrary.QAHistoryActions.Unhiding, , winProps.oWindow)

            End If

        End If

         ' This is equivalent to base type TLCAC with series 1 or 18. It tests iBasePType, while
         ' the glazing rules below test iPType.
         If ((winProps.iBasePType = WeltaRia.ProductTypes.TLCAC AndAlso winProps.iSeriesID = 1) OrElse (winProps.iBasePType = WeltaRia.ProductTypes.TLCAC AndAlso winProps.iSeriesID = 18)) Then

            If (winProps.Q274_RequiredPanels_CenterPanelInteriorRow IsNot Nothing) Then
                winProps.Q274_RequiredPanels_CenterPanelInteriorRow.Visible = True
                winProps.Q274_RequiredPanels_CenterPanelInteriorRow.Locked = False

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then AddQAScriptHistory(69311, "Required Panels", "Center Panel (Interior Row)", "", SharedLibrary.QAHistoryActions.Unhiding, , winProps.oWindow)

            End If

        End If

         ' The series-1 branch reads the window's series. The series-18 branch also reads
         ' the window's own series.
         If ((winProps.iBasePType = WeltaRia.ProductTypes.FLCAC AndAlso winProps.iSeriesID = 1) OrElse (winProps.iBasePType = WeltaRia.ProductTypes.FLCAC AndAlso winProps.iSeriesID = 18)) Then

            ' This is the FLCAC branch, which exposes a center-left and a center-right question
            ' instead of one center question. For example, FLCAC with series 18 shows left, right,
            ' center-left and center-right, but not center.
            If (winProps.Q275_RequiredPanels_CenterLeftPanelInteriorRow IsNot Nothing) Then
                winProps.Q275_RequiredPanels_CenterLeftPanelInteriorRow.Visible = True
                winProps.Q275_RequiredPanels_CenterLeftPanelInteriorRow.Locked = False

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then AddQAScriptHistory(69312, "Required Panels", "Center Left Panel (Interior Row)", "", SharedLibrary.QAHistoryActions.Unhiding, , winProps.oWindow)

            End If

        End If

         ' This uses the same condition as the center-left block, so the center-left and
         ' center-right questions are always unhidden together.
         If ((winProps.iBasePType = WeltaRia.ProductTypes.FLCAC AndAlso winProps.iSeriesID = 1) OrElse (winProps.iBasePType = WeltaRia.ProductTypes.FLCAC AndAlso winProps.iSeriesID = 18)) Then

            If (winProps.Q276_RequiredPanels_CenterRightPanelInteriorRow IsNot Nothing) Then
                winProps.Q276_RequiredPanels_CenterRightPanelInteriorRow.Visible = True
                winProps.Q276_RequiredPanels_CenterRightPanelInteriorRow.Locked = False

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then AddQAScriptHistory(69313, "Required Panels", "Center Right Panel (Interior Row)", "", SharedLibrary.QAHistoryActions.Unhiding, , winProps.oWindow)

            End If

        End If

    End Sub
    ''' <summary>
    ''' Hides the triple sealed-unit glazing answer on wide SLCAC or TLCAC frames.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub WindowQuestionFiltering_R88418(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)

         ' Parentheses form two alternatives. SLCAC needs only width above 83.125, with no
         ' unit-type check. TLCAC needs width above 123.5625 and an operating-panel answer other
         ' than the two center-operating values. For example, SLCAC at 83.25 hides the answer.
         ' TLCAC at 124 with "Center Panel Operating Left" does not, and a width of exactly 83.125
         ' also keeps it visible.
         If (((winProps.iPType = WeltaRia.ProductTypes.SLCAC AndAlso winProps.DV95_FrameWidthValue > 83.125) OrElse ((winProps.iPType = WeltaRia.ProductTypes.TLCAC AndAlso winProps.DV95_FrameWidthValue > 123.5625) AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right"))) Then

            If (winProps.Q277_Glass_GlazingMethod IsNot Nothing) Then
                ' Only this one answer is hidden, and the question and its other answers keep
                ' their state.
                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(False, "Triple - Sealed Unit")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then AddQAScriptHistory(88417, "Glass", "Glazing Method", "Triple - Sealed Unit", SharedLibrary.QAHistoryActions.Hiding, , winProps.oWindow)

            End If

        End If

    End Sub
    ''' <summary>
    ''' Has the same shape as R88418 but with higher thresholds of 83.375 and 123.6875. An SLCAC
    ''' width of 83.25 triggers R88418 but not this rule.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub WindowQuestionFiltering_R70066(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)

         ' If both rules run, a frame above both thresholds calls SetVisible(False) twice and logs
         ' under both ids.
         If (((winProps.iPType = WeltaRia.ProductTypes.SLCAC AndAlso winProps.DV95_FrameWidthValue > 83.375) OrElse ((winProps.iPType = WeltaRia.ProductTypes.TLCAC AndAlso winProps.DV95_FrameWidthValue > 123.6875) AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right"))) Then

            If (winProps.Q277_Glass_GlazingMethod IsNot Nothing) Then
                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(False, "Triple - Sealed Unit")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then AddQAScriptHistory(70065, "Glass", "Glazing Method", "Triple - Sealed Unit", SharedLibrary.QAHistoryActions.Hiding, , winProps.oWindow)

            End If

        End If

    End Sub
    ''' <summary>
    ''' Hides the triple sealed-unit answer by width alone, or by width with height, for any product
    ''' type.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub WindowQuestionFiltering_R70068(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)

        ' With no parentheses, AndAlso binds tighter than OrElse, so this reads as three
        ' alternatives. Non-center units need width above 122, and either center-operating answer
        ' needs width above 126. For example, width 124 with "Center Panel Operating Right" fails
        ' all three, while 124 with any other answer hides.
        If winProps.DV95_FrameWidthValue > 122 AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" OrElse winProps.DV95_FrameWidthValue > 126 AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" OrElse winProps.DV95_FrameWidthValue > 126 AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" Then

            If (winProps.Q277_Glass_GlazingMethod IsNot Nothing) Then
                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(False, "Triple - Sealed Unit")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then AddQAScriptHistory(70067, "Glass", "Glazing Method", "Triple - Sealed Unit", SharedLibrary.QAHistoryActions.Hiding, , winProps.oWindow)

            End If

        End If

        ' This is a second, independent test that adds height above 81.5. Here the width limits
        ' are 102.375 for non-center and 106.5 for center-operating units. Both blocks can fire on
        ' one window, each logging its own id.
        If winProps.DV95_FrameWidthValue > 102.375 AndAlso winProps.DV16_FrameHeightValue > 81.5 AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" OrElse winProps.DV95_FrameWidthValue > 106.5 AndAlso winProps.DV16_FrameHeightValue > 81.5 AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" OrElse winProps.DV95_FrameWidthValue > 106.5 AndAlso winProps.DV16_FrameHeightValue > 81.5 AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" Then

            If (winProps.Q277_Glass_GlazingMethod IsNot Nothing) Then
                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(False, "Triple - Sealed Unit")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then AddQAScriptHistory(88487, "Glass", "Glazing Method", "Triple - Sealed Unit", SharedLibrary.QAHistoryActions.Hiding, , winProps.oWindow)

            End If

        End If

    End Sub
    ''' <summary>
    ''' Follows the same pattern as R70068 with slightly shifted thresholds, and adds a sill-type
    ''' split to the width-and-height test.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub WindowQuestionFiltering_R88489(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)

        ' The width limits are 122.125 for non-center units and 126.125 for the two
        ' center-operating answers.
        If winProps.DV95_FrameWidthValue > 122.125 AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" OrElse winProps.DV95_FrameWidthValue > 126.125 AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" OrElse winProps.DV95_FrameWidthValue > 126.125 AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" Then

            If (winProps.Q277_Glass_GlazingMethod IsNot Nothing) Then
                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(False, "Triple - Sealed Unit")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then AddQAScriptHistory(88488, "Glass", "Glazing Method", "Triple - Sealed Unit", SharedLibrary.QAHistoryActions.Hiding, , winProps.oWindow)

            End If

        End If

        ' This reads as six alternatives grouped in pairs by sill type. The width limits are
        ' 102.4375 for non-center units and 106.625 for center-operating ones. Height must exceed
        ' 81.1875 unless the sill is "All PVC Sill", which needs above 81.5 instead. For example,
        ' width 103 and height 81.3 on a non-center unit hides the answer with another sill but
        ' not with "All PVC Sill".
        If winProps.DV95_FrameWidthValue > 102.4375 AndAlso winProps.DV16_FrameHeightValue > 81.1875 AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso winProps.QV92_Frame_SillTypeAnswer <> "All PVC Sill" OrElse winProps.DV95_FrameWidthValue > 106.625 AndAlso winProps.DV16_FrameHeightValue > 81.1875 AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso winProps.QV92_Frame_SillTypeAnswer <> "All PVC Sill" OrElse winProps.DV95_FrameWidthValue > 106.625 AndAlso winProps.DV16_FrameHeightValue > 81.1875 AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso winProps.QV92_Frame_SillTypeAnswer <> "All PVC Sill" OrElse winProps.DV95_FrameWidthValue > 102.4375 AndAlso winProps.DV16_FrameHeightValue > 81.5 AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso winProps.QV92_Frame_SillTypeAnswer = "All PVC Sill" OrElse winProps.DV95_FrameWidthValue > 106.625 AndAlso winProps.DV16_FrameHeightValue > 81.5 AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso winProps.QV92_Frame_SillTypeAnswer = "All PVC Sill" OrElse winProps.DV95_FrameWidthValue > 106.625 AndAlso winProps.DV16_FrameHeightValue > 81.5 AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso winProps.QV92_Frame_SillTypeAnswer = "All PVC Sill" Then

            ' The null guard matches the other rules, so a window without a glazing question is
            ' left unchanged and nothing is logged.
            If (winProps.Q277_Glass_GlazingMethod IsNot Nothing) Then
                winProps.Q277_Glass_GlazingMethod.Answers.SetVisible(False, "Triple - Sealed Unit")

                If ParadigmPlusAppConfig.CanViewQAScriptHistory Then AddQAScriptHistory(83478, "Glass", "Glazing Method", "Triple - Sealed Unit", SharedLibrary.QAHistoryActions.Hiding, , winProps.oWindow)

            End If

        End If

    End Sub
End Class
