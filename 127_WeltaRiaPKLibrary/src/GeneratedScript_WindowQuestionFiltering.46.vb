' Hides individual answer options of a window's glass type questions, with one rule method per
' tracked bug, using the window's series, frame and call sizes, unit type answers and client
' conditions. Each method builds one Boolean by trying alternative conditions in turn. A later
' condition is tried only while every earlier one is false, so the result works as an OR chain:
' the specific series and size checks come first, and the internal-only options answer usually
' comes last as a catch-all. When the result holds and the question object exists, the answer is
' hidden. If the app config allows, a QA history entry is also recorded for the window. Client
' conditions are evaluated through CustomCondition and cached on winProps behind a not-set flag.
Imports WeltaRia.JitInPKCachingAttribute
Imports Component = WeltaRia.Configuration.Component
Partial Public Class GeneratedScript_WindowQuestionFiltering
    Inherits NonCS_WindowQuestionFiltering

    ''' <summary>
    ''' Hides "V-Groove, Low-E/Argon" on Glass Type when any series, width or unit type test passes,
    ''' or when the internal-only options answer is not "Yes". The option therefore stays visible
    ''' only if every test fails and that answer is "Yes".
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R88493(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As GeneratedScript_WindowQuestionFiltering.WrapInfo_WNF, ByVal winProps As GeneratedScript_WindowQuestionFiltering.WindowInfo_WNF, ByVal wsProps As GeneratedScript_WindowQuestionFiltering.WindowSetInfo_WNF)
        'Encompass 87-09 + 88-01 Offset Jambs - XO (22) 104 1/16, 138 1/16, 59 1/4, 70 1/4, 105 1/2, 116 1/16: Remove Low-E V-Groove from Glass Type - Bug #88493
        Dim rslt As Boolean
        ' The widths are exact binary fractions (104.0625 is 104 1/16), so Single equality matches
        ' them reliably. Example: series 22 at 100 wide gives True at once, while series 22 at
        ' 104.0625 gives False and falls through.
        rslt = winProps.iSeriesID = 22 AndAlso winProps.DV95_FrameWidthValue <> 104.0625F
        rslt = rslt AndAlso winProps.DV95_FrameWidthValue <> 138.0625F
        rslt = rslt AndAlso winProps.DV95_FrameWidthValue <> 59.25F
        rslt = rslt AndAlso winProps.DV95_FrameWidthValue <> 70.25F
        rslt = rslt AndAlso winProps.DV95_FrameWidthValue <> 105.5F
        rslt = rslt AndAlso winProps.DV95_FrameWidthValue <> 116.0625F
        If (Not rslt) Then
            ' Series 21 windows other than 104 1/16 wide qualify here, unless the unit type is a
            ' center operating panel.
            rslt = winProps.iPType = WeltaRia.ProductTypes.Window AndAlso winProps.iSeriesID = 21 AndAlso winProps.DV95_FrameWidthValue <> 104.0625F
            rslt = rslt AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left"
            rslt = rslt AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right"
        End If
        If (Not rslt) Then
            ' Series 4 is tested twice, first with the 104 1/16 exclusions here and then with the
            ' 105 1/2 ones below. Example: width 104.0625 with "Center Panel Operating Left" fails
            ' here on width, but passes the later series 4 test, because 104.0625 is not 105.5 and
            ' that answer is not excluded there.
            rslt = winProps.iPType = WeltaRia.ProductTypes.Window AndAlso winProps.iSeriesID = 4 AndAlso winProps.DV95_FrameWidthValue <> 104.0625F
            rslt = rslt AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left"
            rslt = rslt AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right"
        End If
        If (Not rslt) Then
            ' Series 5 excludes the 105 1/2 width and the three-lite operating panel answers
            ' instead of the center panel ones.
            rslt = winProps.iPType = WeltaRia.ProductTypes.Window AndAlso winProps.iSeriesID = 5 AndAlso winProps.DV95_FrameWidthValue <> 105.5F
            rslt = rslt AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels"
            rslt = rslt AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View 3LITE)"
            rslt = rslt AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View 3LITE)"
        End If
        If (Not rslt) Then
            rslt = winProps.iPType = WeltaRia.ProductTypes.Window AndAlso winProps.iSeriesID = 4 AndAlso winProps.DV95_FrameWidthValue <> 105.5F
            rslt = rslt AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Left & Right Operating Panels"
            rslt = rslt AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View 3LITE)"
            rslt = rslt AndAlso winProps.QV278_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View 3LITE)"
        End If
        If (Not rslt) Then
            ' Catch-all: any answer other than "Yes" hides the option regardless of series or
            ' size.
            rslt = winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes"
        End If
        ' The question may be absent on this window, in which case the hide and the history entry
        ' are both skipped.
        If (rslt AndAlso winProps.Q18_Glass_GlassType IsNot Nothing) Then
            winProps.Q18_Glass_GlassType.Answers.SetVisible(False, "V-Groove, Low-E/Argon") 'Bug #88493
            ' Only the history entry depends on this setting; the hide above happens either way.
            If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                AddQAScriptHistory(88490, "Glass", "Glass Type", "V-Groove, Low-E/Argon", QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Hides "V-Groove, Low-E/Argon" on Glass Type when any of these holds: series 21 or 22 has a
    ''' width outside the six listed; series 21 is 71 1/4 high; series 21 or 23 is taller than 81
    ''' 1/2; or the internal-only options answer is not "Yes".
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R88491(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As GeneratedScript_WindowQuestionFiltering.WrapInfo_WNF, ByVal winProps As GeneratedScript_WindowQuestionFiltering.WindowInfo_WNF, ByVal wsProps As GeneratedScript_WindowQuestionFiltering.WindowSetInfo_WNF)
        'Encompass 87-09 + 88-01 Replace Jambs - XO (21) 70-1/4, 59 1/4, 116 1/16: Remove Low-E V-Groove from Glass Type - Bug #88491
        Dim rslt As Boolean
        ' Series 21 and 22 share the same six exempt widths. Example: series 21 at 59.25 wide
        ' fails here, but it can still qualify below through its height.
        rslt = winProps.iSeriesID = 21 AndAlso winProps.DV95_FrameWidthValue <> 70.25F
        rslt = rslt AndAlso winProps.DV95_FrameWidthValue <> 59.25F
        rslt = rslt AndAlso winProps.DV95_FrameWidthValue <> 116.0625F
        rslt = rslt AndAlso winProps.DV95_FrameWidthValue <> 105.5F
        rslt = rslt AndAlso winProps.DV95_FrameWidthValue <> 104.0625F
        rslt = rslt AndAlso winProps.DV95_FrameWidthValue <> 138.0625F
        If (Not rslt) Then
            ' Exact equality selects a single height, unlike the strict greater-than tests further
            ' down.
            rslt = winProps.iSeriesID = 21 AndAlso winProps.DV16_FrameHeightValue = 71.25F
        End If
        If (Not rslt) Then
            rslt = winProps.iSeriesID = 22 AndAlso winProps.DV95_FrameWidthValue <> 70.25F
            rslt = rslt AndAlso winProps.DV95_FrameWidthValue <> 116.0625F
            rslt = rslt AndAlso winProps.DV95_FrameWidthValue <> 105.5F
            rslt = rslt AndAlso winProps.DV95_FrameWidthValue <> 59.25F
            rslt = rslt AndAlso winProps.DV95_FrameWidthValue <> 104.0625F
            rslt = rslt AndAlso winProps.DV95_FrameWidthValue <> 138.0625F
        End If
        If (Not rslt) Then
            ' Strictly greater: a height of exactly 81.5 does not qualify.
            rslt = winProps.iSeriesID = 23 AndAlso winProps.DV16_FrameHeightValue > 81.5F
        End If
        If (Not rslt) Then
            rslt = winProps.iSeriesID = 21 AndAlso winProps.DV16_FrameHeightValue > 81.5F
        End If
        If (Not rslt) Then
            ' Same catch-all as the previous rule: any answer but "Yes" hides the option.
            rslt = winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes"
        End If
        If (rslt AndAlso winProps.Q18_Glass_GlassType IsNot Nothing) Then
            winProps.Q18_Glass_GlassType.Answers.SetVisible(False, "V-Groove, Low-E/Argon") 'Bug # 88491
            If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                AddQAScriptHistory(88492, "Glass", "Glass Type", "V-Groove, Low-E/Argon", QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Applies three independent rules, each one overwriting rslt. The first hides the exterior
    ''' panel option for series 1 or a negative call size. The second hides the interior panel
    ''' option for every series 1 or 18 window. The third hides the exterior panel option for series
    ''' 18, a negative call size, or a non-"Yes" internal-only answer.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R88495(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As GeneratedScript_WindowQuestionFiltering.WrapInfo_WNF, ByVal winProps As GeneratedScript_WindowQuestionFiltering.WindowInfo_WNF, ByVal wsProps As GeneratedScript_WindowQuestionFiltering.WindowSetInfo_WNF)
        'Non-Standard Sizing - Metro 2-1/2 Picture Window - Fixed Sash - Exterior panel Glass type remove V-groove - low-e/Argon and interior panel glass type remove V-groove low-e/Argon - Bug #88495
        Dim rslt As Boolean
        ' A negative call width or height qualifies on its own, before any series test.
        rslt = winProps.DV43_CallWidthValue < 0F
        If (Not rslt) Then
            rslt = winProps.DV45_CallHeightValue < 0F
        End If
        If (Not rslt) Then
            ' Series 1 at exactly 83.5 high qualifies at any width; otherwise series 1 needs a
            ' width outside the five listed.
            rslt = winProps.iSeriesID = 1 AndAlso winProps.DV16_FrameHeightValue = 83.5F
        End If
        If (Not rslt) Then
            rslt = winProps.iSeriesID = 1 AndAlso winProps.DV95_FrameWidthValue <> 102.625F
            rslt = rslt AndAlso winProps.DV95_FrameWidthValue <> 59.375F
            rslt = rslt AndAlso winProps.DV95_FrameWidthValue <> 70.375F
            rslt = rslt AndAlso winProps.DV95_FrameWidthValue <> 115.75F
            rslt = rslt AndAlso winProps.DV95_FrameWidthValue <> 137.75F
        End If
        ' This first rule has no internal-only catch-all, so a series 18 window with non-negative
        ' call sizes is left to the third rule.
        If (rslt AndAlso winProps.Q283_Glass_ExteriorPanelGlassType IsNot Nothing) Then
            winProps.Q283_Glass_ExteriorPanelGlassType.Answers.SetVisible(False, "V-Groove, Low-E/Argon") 'Bug #88495
            If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                AddQAScriptHistory(59305, "Glass", "Exterior Panel Glass Type", "V-Groove, Low-E/Argon", QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
        End If

        ' Discards the first rule's result. The interior panel option is hidden for series 1 and
        ' 18 with no size test at all.
        rslt = winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18
        If (rslt AndAlso winProps.Q288_Glass_InteriorPanelGlassType IsNot Nothing) Then
            winProps.Q288_Glass_InteriorPanelGlassType.Answers.SetVisible(False, "V-Groove, Low-E/Argon") 'Bug #88495
            If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                AddQAScriptHistory(59306, "Glass", "Interior Panel Glass Type", "V-Groove, Low-E/Argon", QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
        End If

        'Non-Standard Sizing - Metro 2-1/2 Replacement Window - Exterior panel Glass type remove V-groove - low-e/Argon - Bug #88496
        rslt = winProps.DV43_CallWidthValue < 0F
        ' The third rule restarts from the call sizes, so it can hide the exterior option even
        ' when the first rule did not. Example: series 18 at 80 wide qualifies below.
        If (Not rslt) Then
            rslt = winProps.DV45_CallHeightValue < 0F
        End If
        If (Not rslt) Then
            ' Series 18 has its own six exempt widths, separate from the series 1 list above.
            rslt = winProps.iSeriesID = 18 AndAlso winProps.DV95_FrameWidthValue <> 58.25F
            rslt = rslt AndAlso winProps.DV95_FrameWidthValue <> 94.0F
            rslt = rslt AndAlso winProps.DV95_FrameWidthValue <> 70.125F
            rslt = rslt AndAlso winProps.DV95_FrameWidthValue <> 116.5F
            rslt = rslt AndAlso winProps.DV95_FrameWidthValue <> 138.5F
            rslt = rslt AndAlso winProps.DV95_FrameWidthValue <> 122.125F
        End If
        If (Not rslt) Then
            ' Catch-all: any answer other than "Yes" hides the exterior option.
            rslt = winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes"
        End If
        If (rslt AndAlso winProps.Q283_Glass_ExteriorPanelGlassType IsNot Nothing) Then
            winProps.Q283_Glass_ExteriorPanelGlassType.Answers.SetVisible(False, "V-Groove, Low-E/Argon") 'Bug #88496
            If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                AddQAScriptHistory(59310, "Glass", "Exterior Panel Glass Type", "V-Groove, Low-E/Argon", QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs two separate rules. The first hides Grey and Bronze on Glass Type when the
    ''' internal-only answer is "No" and either a series 5 or 21 height limit is exceeded or the
    ''' window belongs to one of five client groups. The second hides Clear for either of two
    ''' clients, or for Standard branding when that answer is not "Yes".
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub WindowQuestionFiltering_R88496(ByVal SourceWindow As WeltaRia.AWindow, ByVal wrapProps As GeneratedScript_WindowQuestionFiltering.WrapInfo_WNF, ByVal winProps As GeneratedScript_WindowQuestionFiltering.WindowInfo_WNF, ByVal wsProps As GeneratedScript_WindowQuestionFiltering.WindowSetInfo_WNF)
        'Encompass 87-09 + 88-01 - Replace Jambs - XV (5) Additional Options - User selects No: Remove Grey, Bronze from Glass Type - Bug #88496
        Dim rslt As Boolean
        ' The series 5 threshold is 81 3/16, lower than the 81.5 used for series 21 further down.
        rslt = winProps.iSeriesID = 5 AndAlso winProps.DV16_FrameHeightValue > 81.1875F
        rslt = rslt AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No"
        If (Not rslt) Then
            ' Client groups count only when the answer is exactly "No"; with any other answer the
            ' custom condition is not called.
            If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No" Then
                ' The condition is computed once per winProps and stored, and its not-set flag is
                ' then cleared. Later rules and later calls with the same winProps reuse the
                ' stored value instead of calling CustomCondition again.
                If winProps.CFNotSet_IsClientGroupHOME Then
                    winProps.CF_IsClientGroupHOME = CustomCondition("IsClientGroupHOME", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsClientGroupHOME = False
                End If
                rslt = winProps.CF_IsClientGroupHOME
            End If
        End If
        If (Not rslt) Then
            If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No" Then
                If winProps.CFNotSet_IsClientGroupBMR Then
                    winProps.CF_IsClientGroupBMR = CustomCondition("IsClientGroupBMR", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsClientGroupBMR = False
                End If
                rslt = winProps.CF_IsClientGroupBMR
            End If
        End If
        If (Not rslt) Then
            If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No" Then
                If winProps.CFNotSet_IsClientGroupILDCO Then
                    ' CustomCondition looks the condition up by this string, not by the cached
                    ' field's name.
                    winProps.CF_IsClientGroupILDCO = CustomCondition("IsClientGroupILDC-O", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsClientGroupILDCO = False
                End If
                rslt = winProps.CF_IsClientGroupILDCO
            End If
        End If
        ' Once any group matches, the remaining group conditions are skipped, and their not-set
        ' flags stay set.
        If (Not rslt) Then
            If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No" Then
                If winProps.CFNotSet_IsClientGroupTIMBR Then
                    winProps.CF_IsClientGroupTIMBR = CustomCondition("IsClientGroupTIMBR", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsClientGroupTIMBR = False
                End If
                rslt = winProps.CF_IsClientGroupTIMBR
            End If
        End If
        If (Not rslt) Then
            If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No" Then
                If winProps.CFNotSet_IsClientGroupCASTLE Then
                    winProps.CF_IsClientGroupCASTLE = CustomCondition("IsClientGroupCASTLE", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                    winProps.CFNotSet_IsClientGroupCASTLE = False
                End If
                rslt = winProps.CF_IsClientGroupCASTLE
            End If
        End If
        If (Not rslt) Then
            ' This is the only group of tests that checks series 21, and it also requires the
            ' answer "No".
            rslt = winProps.iSeriesID = 21 AndAlso winProps.DV16_FrameHeightValue > 81.5F AndAlso winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "No"
        End If
        ' Grey and Bronze are each hidden separately, and each gets its own history entry.
        If (rslt) Then
            If winProps.Q18_Glass_GlassType IsNot Nothing Then
                winProps.Q18_Glass_GlassType.Answers.SetVisible(False, "Grey") 'Bug #88496
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(88497, "Glass", "Glass Type", "Grey", QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
            If winProps.Q18_Glass_GlassType IsNot Nothing Then
                winProps.Q18_Glass_GlassType.Answers.SetVisible(False, "Bronze") 'Bug #88496
                If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                    AddQAScriptHistory(88498, "Glass", "Glass Type", "Bronze", QAHistoryActions.Hidden, "", winProps.oWindow)
                End If
            End If
        End If
        'Encompass Gliders Jan 2012 XR (11) Polished Plate Gl: Remove "clear" Glass Type for Q1100 - Bug #66093 
        If (winProps.CFNotSet_IsClientIDD2660) Then
            ' This rule starts fresh: rslt is overwritten by the client condition, so Clear is
            ' decided independently of the Grey/Bronze outcome. Unlike the group checks above,
            ' this condition has no answer precondition.
            winProps.CF_IsClientIDD2660 = CustomCondition("IsClientIDD2660", New CustomWindowQuestionFilterConditionParam(SourceWindow))
            winProps.CFNotSet_IsClientIDD2660 = False
        End If
        rslt = winProps.CF_IsClientIDD2660

        If (Not rslt) Then
            If (winProps.CFNotSet_IsClientIDQ1100) Then
                winProps.CF_IsClientIDQ1100 = CustomCondition("IsClientIDQ1100", New CustomWindowQuestionFilterConditionParam(SourceWindow))
                winProps.CFNotSet_IsClientIDQ1100 = False
            End If
            rslt = winProps.CF_IsClientIDQ1100
        End If


        If (Not rslt) Then
            ' Reached only if neither client matches. Standard branding then hides Clear unless
            ' the internal-only answer is "Yes".
            rslt = winProps.QV104_UnitType_ProductBrandingAnswer = "Standard" AndAlso _
                winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes"
        End If

        ' For the two client IDs, Clear is hidden regardless of branding or answers.
        If (rslt AndAlso winProps.Q18_Glass_GlassType IsNot Nothing) Then
            winProps.Q18_Glass_GlassType.Answers.SetVisible(False, "Clear")
            If (ParadigmPlusAppConfig.CanViewQAScriptHistory) Then
                AddQAScriptHistory(66093, "Glass", "Glass Type", "Clear", QAHistoryActions.Hidden, "", winProps.oWindow)
            End If
        End If
    End Sub
End Class
