#Region "Usings"
Imports WeltaRia.Framework.QuestionAware
Imports WeltaRia.Framework
Imports WeltaRia.Framework.Helper
Imports WeltaRia.Framework.Direct
#End Region

Partial Public Class GeneratedScript_WindowQuestionFiltering
  Inherits NonCS_WindowQuestionFiltering
  ''' <summary>
  ''' Applies the frame and unit-type rules for one window in a fixed order. Later rules can undo
  ''' earlier ones on the same question or answer, so moving a block can change what the user
  ''' sees. wrapProps and wsProps are only read here or passed on to the delegated rule methods.
  ''' </summary>
  <JitInPKCaching()>
  Private Sub WindowQuestionFiltering_S7(ByVal SourceWindow As AWindow, ByVal wrapProps As WrapInfo_WNF, ByVal winProps As WindowInfo_WNF, ByVal wsProps As WindowSetInfo_WNF)
    ' Only units whose product type is Door lose "Loose 3 Sides".
    If winProps.iPType = ProductTypes.Door Then

      'rule775 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the VISIBILITY of Q80's answer "Loose 3 Sides" to "false" 
      If winProps.Q80_Frame_InteriorJambExtensionApplicationMethod IsNot Nothing Then
        winProps.Q80_Frame_InteriorJambExtensionApplicationMethod.Answers.SetVisible(False, "Loose 3 Sides")
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          ' History is written only after the change is made, and only when the viewer may see
          ' it. The answer caption is empty when the whole question is shown or hidden. Turning
          ' history off never changes what is shown.
          AddQAScriptHistory(CType(54624, Nullable(Of Integer)), CType("Frame", String), CType("Interior Jamb Extension Application Method", String), CType("Loose 3 Sides", String), QAHistoryActions.Hide, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    ' Q83 is shown and unlocked only for "Custom". Nothing in this method hides it again if the
    ' answer changes.
    If winProps.QV81_Frame_CustomExteriorJambExtensionWidthAnswer = "Custom" Then

      'rule1199 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Show Q83 (Y5143)
      If winProps.Q83_Frame_CustomExteriorJambExtensionDepth IsNot Nothing Then
        ' Setting Locked = False here makes the question editable as well as visible.
        winProps.Q83_Frame_CustomExteriorJambExtensionDepth.Visible = True
        winProps.Q83_Frame_CustomExteriorJambExtensionDepth.Locked = False
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(25622, Nullable(Of Integer)), CType("Frame", String), CType("Custom Exterior Jamb Extension Depth", String), CType("", String), QAHistoryActions.Show, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    ' "None" and "Unanswered" are both excluded, so Q84 stays visible until a real extension
    ' width is picked. A "Wood" exterior material or an "Other" jamb also keeps it.
    If winProps.QV81_Frame_CustomExteriorJambExtensionWidthAnswer <> "None" AndAlso winProps.QV81_Frame_CustomExteriorJambExtensionWidthAnswer <> "Unanswered" AndAlso winProps.QV68_Frame_ExteriorFrameMaterialAnswer <> "Wood" AndAlso winProps.QV76_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)" Then

      'rule1180 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the Visible property of Q84 (Wood Extension Type) to False. 
      '  No need for this question unless answer to Q81 is none. 
      '  If a user answers any other response, this must be Wood. 
      '  If Q81=none, then q77=Other (we don't need this question because Q77 will be used in Q81 instead) 
      If winProps.Q84_Frame_WoodExtensionType IsNot Nothing Then
        winProps.Q84_Frame_WoodExtensionType.Visible = False
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(25626, Nullable(Of Integer)), CType("Frame", String), CType("Wood Extension Type", String), CType("", String), QAHistoryActions.Hide, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    ' Excluding "Unanswered" keeps "To Be Painted" offered until Q85 has an answer.
    If winProps.QV85_Frame_PVCMultipurposemouldingAnswer <> "No Door Stopper" AndAlso winProps.QV85_Frame_PVCMultipurposemouldingAnswer <> "Unanswered" Then

      'rule1167 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the VisibilityAnswers(Y5146) property of Q84(Wood Extension Type(Y5146)) answer "To Be Painted" to "false" 
      'when answer from Q85 is anything other than No Door Stopper (PVC Multipurpose moulding? (Y10057)) 
      '85, no Door Stop, needs wood ext. 
      If winProps.Q84_Frame_WoodExtensionType IsNot Nothing Then
        winProps.Q84_Frame_WoodExtensionType.Answers.SetVisible(False, "To Be Painted")
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(25632, Nullable(Of Integer)), CType("Frame", String), CType("Wood Extension Type", String), CType("To Be Painted", String), QAHistoryActions.Hide, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    ' PVC is hidden unless one of three cases holds: the brick groove answer is "Yes"; or the
    ' jamb is "Other (Jamb Extension Included)" with custom depth over 2.75 and base depth 7
    ' 1/4"; or thickness is 1 5/8" with overall width over 9.25 and some extension chosen. For
    ' example, depth 2.75 hides PVC and depth 2.76 keeps it when the other two match. The
    ' doubled quote in "7 1/4""" stands for one inch mark in the answer text.
    If winProps.QV86_Frame_PrepGrooveFrameforBrickAnswer <> "Yes" AndAlso (winProps.QV76_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)" OrElse winProps.QV87_Frame_CustomExteriorJambExtensionDepthFloatValue <= 2.75F OrElse winProps.QV79_Frame_BaseJambDepthAnswer <> "7 1/4""") AndAlso (winProps.QV82_Frame_FrameThicknessAnswer <> "1 5/8""" OrElse winProps.QV88_Frame_CustomJambOverallWidthFloatValue <= 9.25F OrElse winProps.QV81_Frame_CustomExteriorJambExtensionWidthAnswer = "None") Then

      'rule1239 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the VISIBILITY of Q31's answer "PVC" to "false" 
      If winProps.Q31_Frame_ExteriorFrameMaterial IsNot Nothing Then
        winProps.Q31_Frame_ExteriorFrameMaterial.Answers.SetVisible(False, "PVC")
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(11253, Nullable(Of Integer)), CType("Frame", String), CType("Exterior Frame Material", String), CType("PVC", String), QAHistoryActions.Hide, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    ' This runs after the rule above, so a 1 5/8" frame loses PVC even when the last case above
    ' had kept it. No rule in this method shows PVC again, so any one of these hide rules is
    ' enough.
    If winProps.QV82_Frame_FrameThicknessAnswer = "1 5/8""" Then

      'rule1305 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the VISIBILITY of the answer "PVC" in list Q31 to "false"
      If winProps.Q31_Frame_ExteriorFrameMaterial IsNot Nothing Then
        winProps.Q31_Frame_ExteriorFrameMaterial.Answers.SetVisible(False, "PVC")
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(23519, Nullable(Of Integer)), CType("Frame", String), CType("Exterior Frame Material", String), CType("PVC", String), QAHistoryActions.Hide, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    ' Widths over 75.5 hide PVC, so 75.5 keeps it and 75.6 does not. The type test spares only
    ' doors whose base type contains "sliding", in any case. The empty check comes before
    ' IndexOf so that a missing base type counts as not sliding.
    If wsProps.DV89_OverallFrameWidthValue > 75.5F AndAlso (winProps.iPType <> ProductTypes.Door OrElse String.IsNullOrEmpty(winProps.sBasePType) OrElse winProps.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0) Then

      'rule1122 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the VISIBILITY of Q31's answer "PVC" to "false"
      If winProps.Q31_Frame_ExteriorFrameMaterial IsNot Nothing Then
        winProps.Q31_Frame_ExteriorFrameMaterial.Answers.SetVisible(False, "PVC")
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(27169, Nullable(Of Integer)), CType("Frame", String), CType("Exterior Frame Material", String), CType("PVC", String), QAHistoryActions.Hide, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    ' PVC is hidden for an "Other" jamb unless its extension is the extended 9 1/4" answer or
    ' "Custom". Sliding doors are exempt.
    If winProps.QV76_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso winProps.QV75_Frame_OtherJambExtensionWidthAnswer <> "9 1/4"" (Extended to Exterior)" AndAlso winProps.QV75_Frame_OtherJambExtensionWidthAnswer <> "Custom" AndAlso (winProps.iPType <> ProductTypes.Door OrElse String.IsNullOrEmpty(winProps.sBasePType) OrElse winProps.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0) Then

      'rule1127 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the VISIBILITY of Q31's answer "PVC" to "false"
      If winProps.Q31_Frame_ExteriorFrameMaterial IsNot Nothing Then
        winProps.Q31_Frame_ExteriorFrameMaterial.Answers.SetVisible(False, "PVC")
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(27171, Nullable(Of Integer)), CType("Frame", String), CType("Exterior Frame Material", String), CType("PVC", String), QAHistoryActions.Hide, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    ' Aluminum Capped Outside is hidden on outswing units that are not sliding doors. The
    ' exception is a jamb of "Other" with "Custom" extension and overall width over 9.25. For
    ' example, 9.25 hides it and 9.5 keeps it.
    If (winProps.QV76_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)" OrElse winProps.QV75_Frame_OtherJambExtensionWidthAnswer <> "Custom" OrElse winProps.QV88_Frame_CustomJambOverallWidthFloatValue <= 9.25F) AndAlso (winProps.iPType <> ProductTypes.Door OrElse String.IsNullOrEmpty(winProps.sBasePType) OrElse winProps.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso winProps.QV51_UnitType_SwingOrientationAnswer = "Outswing" Then

      'rule1292 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the Visible property of the Answer "Aluminum Capped Outside" to "False" 
      If winProps.Q31_Frame_ExteriorFrameMaterial IsNot Nothing Then
        winProps.Q31_Frame_ExteriorFrameMaterial.Answers.SetVisible(False, "Aluminum Capped Outside")
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(27202, Nullable(Of Integer)), CType("Frame", String), CType("Exterior Frame Material", String), CType("Aluminum Capped Outside", String), QAHistoryActions.Hide, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    ' This branch is for units with no product type, or whose base type contains "sliding". The
    ' null check keeps IndexOf from running on a missing base type.
    If winProps.iPType = ProductTypes.NoType OrElse (Not String.IsNullOrEmpty(winProps.sBasePType) AndAlso winProps.sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) >= 0) Then

      'rule1240 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the Visible property of the Answer "Aluminum Capped Outside" to "False" 
      If winProps.iShape <> WindowTypes.Special AndAlso winProps.QV27_Frame_TransomFrameMaterialAnswer = "Welded PVC" Then
        ' IsDev is evaluated at most once per winProps, and only when this branch is reached.
        ' The result is stored, and the NotSet flag is cleared, so later reads use the stored
        ' value.
        If winProps.CFNotSet_IsDev Then
          winProps.CF_IsDev = CustomCondition("IsDev", New CustomWindowQuestionFilterConditionParam(SourceWindow)) : winProps.CFNotSet_IsDev = False
        End If
        ' Dev units keep "Aluminum Capped Outside". All others with a Welded PVC transom on a
        ' non-special shape lose it.
        If Not winProps.CF_IsDev Then
          If winProps.Q31_Frame_ExteriorFrameMaterial IsNot Nothing Then
            winProps.Q31_Frame_ExteriorFrameMaterial.Answers.SetVisible(False, "Aluminum Capped Outside")
            If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
              AddQAScriptHistory(CType(11049, Nullable(Of Integer)), CType("Frame", String), CType("Exterior Frame Material", String), CType("Aluminum Capped Outside", String), QAHistoryActions.Hide, CType("", String), winProps.oWindow)
            End If
          End If
        End If
      End If

    End If

    ' This rule always runs and hides Q90 for every unit.
    If True Then

      'rule43 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the Visibility of Q90 to false
      If winProps.Q90_Frame_InteriorPostMaterial IsNot Nothing Then
        winProps.Q90_Frame_InteriorPostMaterial.Visible = False
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(25151, Nullable(Of Integer)), CType("Frame", String), CType("Interior Post Material", String), CType("", String), QAHistoryActions.Hide, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    ' The rule's effect for this weatherstrip is delegated, and it runs only for this exact
    ' answer text.
    If winProps.QV91_Frame_WeatherstripAnswer = "Double Action Compression Weatherstrip" Then

      'rule1917 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Answer "Double Action Compression Weatherstrip" is not intended for Basic - Full Frame or Frame only units
      WindowQuestionFiltering_R61951(SourceWindow, wrapProps, winProps, wsProps)

    End If
    If winProps.QV91_Frame_WeatherstripAnswer = "Magnetic Weatherstrip" Then

      'rule1920 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Answer "Magnetic Weatherstrip" is not intended for Basic - Full Frame or Frame only units
      WindowQuestionFiltering_R61954(SourceWindow, wrapProps, winProps, wsProps)

    End If
    ' This hides Black Thermal Break only for outswing units whose sill is not "Outswing Butt
    ' Sill" and whose unit type is none of the three listed.
    If winProps.QV51_UnitType_SwingOrientationAnswer = "Outswing" AndAlso winProps.QV92_Frame_SillTypeAnswer <> "Outswing Butt Sill" AndAlso (winProps.QV92_Frame_SillTypeAnswer <> "Standard" AndAlso winProps.QV92_Frame_SillTypeAnswer <> "Unanswered" AndAlso winProps.QV92_Frame_SillTypeAnswer <> "Low Profile Sill" OrElse winProps.QV92_Frame_SillTypeAnswer <> "Outswing Butt Sill") AndAlso (winProps.QV5_UnitType_UnitTypeAnswer <> "Complete Unit" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Frame Only" AndAlso winProps.QV5_UnitType_UnitTypeAnswer <> "Sill") Then

      'rule1272 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the q93 VISIBILITY of answer "Black Thermal Break" to false 
      If winProps.Q93_Frame_ThermalBreakColor IsNot Nothing Then
        winProps.Q93_Frame_ThermalBreakColor.Answers.SetVisible(False, "Black Thermal Break")
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(23580, Nullable(Of Integer)), CType("Frame", String), CType("Thermal Break Color", String), CType("Black Thermal Break", String), QAHistoryActions.Hide, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    ' The Outswing Butt Sill case loses "Standard Grey" instead of "Black Thermal Break".
    If winProps.QV51_UnitType_SwingOrientationAnswer = "Outswing" AndAlso winProps.QV92_Frame_SillTypeAnswer = "Outswing Butt Sill" Then

      'rule1321 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the q93 VISIBILITY of answer "Standard Grey" to false 
      'Remove "Standard Grey" from Q93 with the OSB OUTSWING SILL options. 
      If winProps.Q93_Frame_ThermalBreakColor IsNot Nothing Then
        winProps.Q93_Frame_ThermalBreakColor.Answers.SetVisible(False, "Standard Grey")
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(74607, Nullable(Of Integer)), CType("Frame", String), CType("Thermal Break Color", String), CType("Standard Grey", String), QAHistoryActions.Hide, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    ' The condition is computed and stored before the test below. It is therefore cached even
    ' when the product-type or series test alone would have been enough.
    If winProps.CFNotSet_IsBaseProductHingeDoor Then
      winProps.CF_IsBaseProductHingeDoor = CustomCondition("IsBaseProductHingeDoor", New CustomWindowQuestionFilterConditionParam(SourceWindow)) : winProps.CFNotSet_IsBaseProductHingeDoor = False
    End If
    ' Any one of the three tests runs the delegated rule.
    If winProps.CF_IsBaseProductHingeDoor OrElse winProps.iPType = ProductTypes.NoType OrElse winProps.iSeriesID = 16 Then

      'rule1899 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Sliders and Post Base units can not be multiple of 16 inches
      WindowQuestionFiltering_R56120(SourceWindow, wrapProps, winProps, wsProps)

    End If
    ' Only non-door units with Box to Box mulling get the Assembled Sidelite question shown and
    ' unlocked.
    If winProps.iPType <> ProductTypes.Door AndAlso winProps.QV47_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular" Then

      'rule104 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the Visible property of Q101 to true.
      If winProps.Q101_UnitType_AssembledSidelite IsNot Nothing Then
        winProps.Q101_UnitType_AssembledSidelite.Visible = True
        winProps.Q101_UnitType_AssembledSidelite.Locked = False
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(10247, Nullable(Of Integer)), CType("Unit Type", String), CType("Assembled Sidelite", String), CType("", String), QAHistoryActions.Show, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    ' This rule always runs and hides Q96 for every unit.
    If True Then

      'rule136 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the Visibility of Q96(Prep Frame for Storm Door) to false 
      'if Prep for Storm Door was not completed.
      If winProps.Q96_Frame_PrepFrameforStormDoor IsNot Nothing Then
        winProps.Q96_Frame_PrepFrameforStormDoor.Visible = False
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(26717, Nullable(Of Integer)), CType("Frame", String), CType("Prep Frame for Storm Door", String), CType("", String), QAHistoryActions.Hide, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    ' The placement-dimension rule is delegated and runs only when additional options are "Yes".
    If winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer = "Yes" Then

      'rule1860 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: If Show Additional Options (Internal users only) (Y5208) is answered as "Yes", the Placement Dimension [33] Direction(Y5201) 
      'will show user option (Top) or (Bottom) for placement dimension question [33], only if existing PD is Top or Bottom. 
      'If the values answered are Right or Left, it will not be showing neither Top or Bottom for placement dimension question [33]. 
      'If Show Additional Options (Internal users only) (Y5208) is answer as "No", the Placements Dimension [33] Direction (Y5201) question will not be showing Top nor Bottom options
      WindowQuestionFiltering_R65855(SourceWindow, wrapProps, winProps, wsProps)

    End If
    ' Each pair links a base product type to one configuration. Door-only units have two
    ' qualifying configurations, while hinged and storm doors have the same four. A new
    ' configuration needs its own pair here.
    If (winProps.iBasePType = ProductTypes.DoorOnlyUnit AndAlso winProps.iPConf = ProductConfigurations.BR_BL_BFBFIX) OrElse (winProps.iBasePType = ProductTypes.DoorOnlyUnit AndAlso winProps.iPConf = ProductConfigurations.BR_BFBL_FIX) OrElse (winProps.iBasePType = ProductTypes.HingedDoorUnit AndAlso winProps.iPConf = ProductConfigurations.BR_BL) OrElse (winProps.iBasePType = ProductTypes.HingedDoorUnit AndAlso winProps.iPConf = ProductConfigurations.BR_BFBL_FIX) OrElse (winProps.iBasePType = ProductTypes.HingedDoorUnit AndAlso winProps.iPConf = ProductConfigurations.BR_BFBL_SLD) OrElse (winProps.iBasePType = ProductTypes.HingedDoorUnit AndAlso winProps.iPConf = ProductConfigurations.BR_BFBL_OPR) OrElse (winProps.iBasePType = ProductTypes.StormDoor AndAlso winProps.iPConf = ProductConfigurations.BR_BL) OrElse (winProps.iBasePType = ProductTypes.StormDoor AndAlso winProps.iPConf = ProductConfigurations.BR_BFBL_FIX) OrElse (winProps.iBasePType = ProductTypes.StormDoor AndAlso winProps.iPConf = ProductConfigurations.BR_BFBL_SLD) OrElse (winProps.iBasePType = ProductTypes.StormDoor AndAlso winProps.iPConf = ProductConfigurations.BR_BFBL_OPR) Then

      'rule1214 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the VISIBILITY of q13 to false for doors and storm doors with configurations of double doors and fixed doors
      WindowQuestionFiltering_R80213(SourceWindow, wrapProps, winProps, wsProps)

    End If
    ' The Picture test here and in the next rule are opposites. Q103 is never both shown and
    ' hidden in the same pass.
    If winProps.iBasePType <> ProductTypes.Picture AndAlso winProps.QV47_UnitType_MullingConstructionMethodAnswer = "Continuous-Structural" Then

      'rule95 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the Visible property of Q103 to true.
      If winProps.Q103_UnitType_AluminiumPostShape IsNot Nothing Then
        winProps.Q103_UnitType_AluminiumPostShape.Visible = True
        winProps.Q103_UnitType_AluminiumPostShape.Locked = False
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(25648, Nullable(Of Integer)), CType("Unit Type", String), CType("Aluminium Post Shape", String), CType("", String), QAHistoryActions.Show, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    If winProps.iBasePType = ProductTypes.Picture AndAlso winProps.iPConf = ProductConfigurations.VWIN Then

      'rule17 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the Visible property of Q103 to false.
      If winProps.Q103_UnitType_AluminiumPostShape IsNot Nothing Then
        winProps.Q103_UnitType_AluminiumPostShape.Visible = False
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(25646, Nullable(Of Integer)), CType("Unit Type", String), CType("Aluminium Post Shape", String), CType("", String), QAHistoryActions.Hide, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    ' AndAlso binds tighter than OrElse. This reads as Continuous-Structural together with
    ' either the Nuance or the Omega branding.
    If winProps.QV47_UnitType_MullingConstructionMethodAnswer = "Continuous-Structural" AndAlso winProps.QV104_UnitType_ProductBrandingAnswer = "Nuance" OrElse winProps.QV47_UnitType_MullingConstructionMethodAnswer = "Continuous-Structural" AndAlso winProps.QV104_UnitType_ProductBrandingAnswer = "Omega" Then

      'rule1660 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the Visible property of Q103's answer "Contour" to false.
      If winProps.Q103_UnitType_AluminiumPostShape IsNot Nothing Then
        winProps.Q103_UnitType_AluminiumPostShape.Answers.SetVisible(False, "Contour")
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(25649, Nullable(Of Integer)), CType("Unit Type", String), CType("Aluminium Post Shape", String), CType("Contour", String), QAHistoryActions.Hide, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    ' This uses the stored Q86 answer, even though Q86 itself is hidden further down for
    ' outswing units.
    If winProps.QV86_Frame_PrepGrooveFrameforBrickAnswer = "Yes" Then

      'rule42 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the Visible property of Q105 to visible
      If winProps.Q105_Frame_Prepforbrickdimension IsNot Nothing Then
        ' Unlike the other show rules, this one sets only Visible. Q105 keeps whatever Locked
        ' state it already had.
        winProps.Q105_Frame_Prepforbrickdimension.Visible = True
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(34033, Nullable(Of Integer)), CType("Frame", String), CType("Prep for brick dimension", String), CType("", String), QAHistoryActions.Show, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    If winProps.QV51_UnitType_SwingOrientationAnswer = "Outswing" Then

      'rule1332 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the visible property of Q086 to false
      If winProps.Q86_Frame_PrepGrooveFrameforBrick IsNot Nothing Then
        ' Hiding Q86 does not clear its answer. Rules that read QV86 still see it.
        winProps.Q86_Frame_PrepGrooveFrameforBrick.Visible = False
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(34408, Nullable(Of Integer)), CType("Frame", String), CType("Prep/Groove Frame for Brick", String), CType("", String), QAHistoryActions.Hide, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    If winProps.QV76_Frame_JambWidthAnswer = "7 1/4"" (Standard Jamb Width - No Extension)" Then

      'rule3500 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the Visibility of an Answer of Question 14 to true
      If winProps.Q14_Frame_SillType IsNot Nothing Then
        ' This makes "Unanswered" selectable for Sill Type when the jamb is the standard 7 1/4"
        ' width.
        winProps.Q14_Frame_SillType.Answers.SetVisible(True, "Unanswered")
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(7654, Nullable(Of Integer)), CType("Frame", String), CType("Sill Type", String), CType("Unanswered", String), QAHistoryActions.Show, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    ' This keeps "Unanswered" selectable for Sill Type while the jamb width itself is still
    ' unanswered.
    If winProps.QV76_Frame_JambWidthAnswer = "Unanswered" Then

      'rule3501 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the Visibility of an Answer of Question 14 to true
      If winProps.Q14_Frame_SillType IsNot Nothing Then
        winProps.Q14_Frame_SillType.Answers.SetVisible(True, "Unanswered")
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(7655, Nullable(Of Integer)), CType("Frame", String), CType("Sill Type", String), CType("Unanswered", String), QAHistoryActions.Show, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    ' The test is inclusive, so a base depth of exactly 7.25 shows Granite.
    If winProps.QV106_Frame_BaseJambDepthFloatValue >= 7.25F Then

      'rule3502 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the Visibility of an Answer of Question 14 to true
      If winProps.Q14_Frame_SillType IsNot Nothing Then
        winProps.Q14_Frame_SillType.Answers.SetVisible(True, "Granite (7 1/4"" only)")
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(5798, Nullable(Of Integer)), CType("Frame", String), CType("Sill Type", String), CType("Granite (7 1/4"" only)", String), QAHistoryActions.Show, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    ' This hides the whole Sill Type question for doors. The answer-level shows and hides before
    ' and after this still change its answer list.
    If winProps.iPType = ProductTypes.Door Then

      'rule3549 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the Visibility of Q14 to false
      If winProps.Q14_Frame_SillType IsNot Nothing Then
        winProps.Q14_Frame_SillType.Visible = False
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(9229, Nullable(Of Integer)), CType("Frame", String), CType("Sill Type", String), CType("", String), QAHistoryActions.Hide, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    ' Steel and vinyl extension jambs qualify in any configuration. Wood jambs, door-only units
    ' and hinged doors qualify only when a configuration is set.
    If (winProps.iBasePType = ProductTypes.WoodExtensionJamb AndAlso winProps.iPConf <> ProductConfigurations.NO_CONFIG) OrElse (winProps.iBasePType = ProductTypes.DoorOnlyUnit AndAlso winProps.iPConf <> ProductConfigurations.NO_CONFIG) OrElse (winProps.iBasePType = ProductTypes.HingedDoorUnit AndAlso winProps.iPConf <> ProductConfigurations.NO_CONFIG) OrElse (winProps.iBasePType = ProductTypes.SteelExtensionJambs) OrElse (winProps.iBasePType = ProductTypes.VinylExtensionJambs) Then

      'rule562 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the Visibility of the answer "Granite (7 1/4'' only) for question Q39 to false for Extension Jambs, Hinged doors and door only units.
      If winProps.Q14_Frame_SillType IsNot Nothing Then
        ' This runs after the Granite show rule, so for these products a base depth of 7.25 or
        ' more still ends with Granite hidden.
        winProps.Q14_Frame_SillType.Answers.SetVisible(False, "Granite (7 1/4"" only)")
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(45954, Nullable(Of Integer)), CType("Frame", String), CType("Sill Type", String), CType("Granite (7 1/4"" only)", String), QAHistoryActions.Hide, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    ' The four clauses cover two configurations, each with a venting answer containing "Fixed"
    ' or "SLD". The match is a case-insensitive substring. The empty check comes first so
    ' IndexOf never runs on a missing answer.
    If (winProps.iPConf = ProductConfigurations.TR_SLDBL_BLFIX AndAlso Not (String.IsNullOrEmpty(winProps.QV52_UnitType_ConfigurationOperationVentingAnswer)) AndAlso winProps.QV52_UnitType_ConfigurationOperationVentingAnswer.IndexOf("Fixed", StringComparison.InvariantCultureIgnoreCase) >= 0) OrElse (winProps.iPConf = ProductConfigurations.Sgl_SGD_BLTR AndAlso Not (String.IsNullOrEmpty(winProps.QV52_UnitType_ConfigurationOperationVentingAnswer)) AndAlso winProps.QV52_UnitType_ConfigurationOperationVentingAnswer.IndexOf("Fixed", StringComparison.InvariantCultureIgnoreCase) >= 0) OrElse (winProps.iPConf = ProductConfigurations.Sgl_SGD_BLTR AndAlso Not (String.IsNullOrEmpty(winProps.QV52_UnitType_ConfigurationOperationVentingAnswer)) AndAlso winProps.QV52_UnitType_ConfigurationOperationVentingAnswer.IndexOf("SLD", StringComparison.InvariantCultureIgnoreCase) >= 0) OrElse (winProps.iPConf = ProductConfigurations.TR_SLDBL_BLFIX AndAlso Not (String.IsNullOrEmpty(winProps.QV52_UnitType_ConfigurationOperationVentingAnswer)) AndAlso winProps.QV52_UnitType_ConfigurationOperationVentingAnswer.IndexOf("SLD", StringComparison.InvariantCultureIgnoreCase) >= 0) Then

      'rule5169 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the Visibility of Q14's answer "Plywood Sill" to false when config type answer is Fixed for a Sgl/SGD/BL_TR or TR/SL_DBL_BL/FIX|Vent contains SLD
      If winProps.Q14_Frame_SillType IsNot Nothing Then
        winProps.Q14_Frame_SillType.Answers.SetVisible(False, "Plywood Sill")
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(76861, Nullable(Of Integer)), CType("Frame", String), CType("Sill Type", String), CType("Plywood Sill", String), QAHistoryActions.Hide, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    ' With AndAlso binding first, any one of four tests hides the answer. They are "Full Lite",
    ' frame width over 142 (142.0 itself keeps it), a sidelite answer outside the three listed,
    ' or Continuous-Structural.
    If winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer = "Full Lite" OrElse winProps.DV95_FrameWidthValue > 142.0F OrElse winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> "PVC Direct Set" AndAlso winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> "Steel Sidelite" AndAlso winProps.QV35_UnitType_DirectSetSideliteOptionsAnswer <> "Unanswered" OrElse winProps.QV47_UnitType_MullingConstructionMethodAnswer = "Continuous-Structural" Then

      'rule62 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the Visibility of Q14's answer "Hadicapped" to false.
      If winProps.Q14_Frame_SillType IsNot Nothing Then
        winProps.Q14_Frame_SillType.Answers.SetVisible(False, "Handicapped")
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(59921, Nullable(Of Integer)), CType("Frame", String), CType("Sill Type", String), CType("Handicapped", String), QAHistoryActions.Hide, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    ' Four separate rules can hide Low Profile Sill. Any one that fires is enough, and none in
    ' this method shows it again.
    If winProps.QV51_UnitType_SwingOrientationAnswer = "Outswing" Then

      'rule92 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the Visivility of Q14's answer "Low Profile Sill"()to false.
      If winProps.Q14_Frame_SillType IsNot Nothing Then
        winProps.Q14_Frame_SillType.Answers.SetVisible(False, "Low Profile Sill")
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(34352, Nullable(Of Integer)), CType("Frame", String), CType("Sill Type", String), CType("Low Profile Sill", String), QAHistoryActions.Hide, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    ' Box to Box with any base depth other than 4 9/16" or 6 9/16" hides Low Profile Sill,
    ' including when the depth is unanswered.
    If winProps.QV47_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular" AndAlso winProps.QV79_Frame_BaseJambDepthAnswer <> "4 9/16""" AndAlso winProps.QV79_Frame_BaseJambDepthAnswer <> "6 9/16""" Then

      'rule3731 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the Visivility of low profile sill an opton for Answer of Question 14 to false
      If winProps.Q14_Frame_SillType IsNot Nothing Then
        winProps.Q14_Frame_SillType.Answers.SetVisible(False, "Low Profile Sill")
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(58538, Nullable(Of Integer)), CType("Frame", String), CType("Sill Type", String), CType("Low Profile Sill", String), QAHistoryActions.Hide, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    ' This means Box to Box together with either of the two standard jamb widths. The jamb texts
    ' must match exactly, including the inch mark and the bracketed note.
    If winProps.QV47_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular" AndAlso winProps.QV76_Frame_JambWidthAnswer = "7 1/4"" (Standard Jamb Width - No Extension)" OrElse winProps.QV47_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular" AndAlso winProps.QV76_Frame_JambWidthAnswer = "5 1/2"" (Standard Jamb Width - No Extension)" Then

      'rule3942 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the Visivility of low profile sill an opton for Answer of Question 14 to false
      If winProps.Q14_Frame_SillType IsNot Nothing Then
        winProps.Q14_Frame_SillType.Answers.SetVisible(False, "Low Profile Sill")
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(62373, Nullable(Of Integer)), CType("Frame", String), CType("Sill Type", String), CType("Low Profile Sill", String), QAHistoryActions.Hide, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    If winProps.QV79_Frame_BaseJambDepthAnswer = "7 1/4""" Then

      'rule3498 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the Visivility of low profile sill an opton for Answer of Question 14 to false
      If winProps.Q14_Frame_SillType IsNot Nothing Then
        winProps.Q14_Frame_SillType.Answers.SetVisible(False, "Low Profile Sill")
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(73179, Nullable(Of Integer)), CType("Frame", String), CType("Sill Type", String), CType("Low Profile Sill", String), QAHistoryActions.Hide, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    ' This hides the whole Sill Finish question. The answer rules below still run against it.
    If winProps.QV92_Frame_SillTypeAnswer = "Handicapped" Then

      'rule2476 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the Visiblity of Q107 to false
      If winProps.Q107_Frame_SillFinish IsNot Nothing Then
        winProps.Q107_Frame_SillFinish.Visible = False
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(5799, Nullable(Of Integer)), CType("Frame", String), CType("Sill Finish", String), CType("", String), QAHistoryActions.Hide, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    ' Users who have not chosen "Yes" for additional options always lose "Bronze Annodized",
    ' whatever the door or sill.
    If (winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Door" OrElse winProps.QV10_UnitType_CommodityDoorAnswer = "Promo Plus" OrElse winProps.QV92_Frame_SillTypeAnswer = "Low Profile Sill" OrElse winProps.QV92_Frame_SillTypeAnswer = "Granite (7 1/4"" only)" OrElse winProps.QV92_Frame_SillTypeAnswer = "Handicapped" OrElse winProps.QV3_UnitType_ShowAdditionalOptionsInternalOnlyAnswer <> "Yes") AndAlso winProps.Q107_Frame_SillFinish IsNot Nothing Then

      'rule2489 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the q107 Vilibility of answer "Bronze Annodized" to false
      If winProps.Q107_Frame_SillFinish IsNot Nothing Then
        winProps.Q107_Frame_SillFinish.Answers.SetVisible(False, "Bronze Annodized")
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(5800, Nullable(Of Integer)), CType("Frame", String), CType("Sill Finish", String), CType("Bronze Annodized", String), QAHistoryActions.Hide, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    If winProps.QV10_UnitType_CommodityDoorAnswer = "Commodity Door" OrElse winProps.QV10_UnitType_CommodityDoorAnswer = "Promo Plus" OrElse winProps.QV92_Frame_SillTypeAnswer = "Granite (7 1/4"" only)" OrElse winProps.QV92_Frame_SillTypeAnswer = "Handicapped" OrElse winProps.QV92_Frame_SillTypeAnswer = "Outswing Butt Sill" Then

      'rule2490 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the q107 Vilibility of answer "Black Anodized" (Y5310 to false 
      If winProps.Q107_Frame_SillFinish IsNot Nothing Then
        winProps.Q107_Frame_SillFinish.Answers.SetVisible(False, "Black Anodized")
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(72025, Nullable(Of Integer)), CType("Frame", String), CType("Sill Finish", String), CType("Black Anodized", String), QAHistoryActions.Hide, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    If winProps.QV92_Frame_SillTypeAnswer = "Granite (7 1/4"" only)" OrElse winProps.QV92_Frame_SillTypeAnswer = "Handicapped" OrElse winProps.QV92_Frame_SillTypeAnswer = "Outswing Butt Sill" Then

      'rule2492 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the q107 Vilibility of answer "Clear Annodized" (Y864) to false
      If winProps.Q107_Frame_SillFinish IsNot Nothing Then
        winProps.Q107_Frame_SillFinish.Answers.SetVisible(False, "Clear Annodized")
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(5801, Nullable(Of Integer)), CType("Frame", String), CType("Sill Finish", String), CType("Clear Annodized", String), QAHistoryActions.Hide, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    If winProps.QV92_Frame_SillTypeAnswer = "Granite (7 1/4"" only)" OrElse winProps.QV92_Frame_SillTypeAnswer = "Handicapped" OrElse winProps.QV92_Frame_SillTypeAnswer = "Low Profile Sill" Then

      'rule2493 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the q107 Vilibility of answer "Champagne Anodized" to false
      If winProps.Q107_Frame_SillFinish IsNot Nothing Then
        winProps.Q107_Frame_SillFinish.Answers.SetVisible(False, "Champagne Anodized")
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(7549, Nullable(Of Integer)), CType("Frame", String), CType("Sill Finish", String), CType("Champagne Anodized", String), QAHistoryActions.Hide, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    ' These are the only rules here that show Sill Finish answers, and both need a Granite sill.
    If winProps.QV92_Frame_SillTypeAnswer = "Granite (7 1/4"" only)" Then

      'rule618 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the Visibility of Impala Black as an Answer for Question 107 to be shown
      If winProps.Q107_Frame_SillFinish IsNot Nothing Then
        winProps.Q107_Frame_SillFinish.Answers.SetVisible(True, "Impala Black")
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(5804, Nullable(Of Integer)), CType("Frame", String), CType("Sill Finish", String), CType("Impala Black", String), QAHistoryActions.Show, CType("", String), winProps.oWindow)
        End If
      End If

      'rule620 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the Visibility of Caledonia as an Answer for Question 107 to be shown
      If winProps.Q107_Frame_SillFinish IsNot Nothing Then
        winProps.Q107_Frame_SillFinish.Answers.SetVisible(True, "Caledonia")
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(5805, Nullable(Of Integer)), CType("Frame", String), CType("Sill Finish", String), CType("Caledonia", String), QAHistoryActions.Show, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    ' This runs after the Granite shows, so doors keep Sill Finish hidden even when its answers
    ' were just shown.
    If winProps.iPType = ProductTypes.Door Then

      'rule3550 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the Visibility of Q107 to false
      If winProps.Q107_Frame_SillFinish IsNot Nothing Then
        winProps.Q107_Frame_SillFinish.Visible = False
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(9230, Nullable(Of Integer)), CType("Frame", String), CType("Sill Finish", String), CType("", String), QAHistoryActions.Hide, CType("", String), winProps.oWindow)
        End If
      End If

    End If
    ' Any answer other than exactly "Economy", including "Unanswered", hides Mill Finish.
    If winProps.QV10_UnitType_CommodityDoorAnswer <> "Economy" Then

      'rule2603 - 04/27/10 - this is a rule added from DesignManager (old rule)
      'rule: Set the Visibility of Q107's answer "Mill Finish" (Y874) to false
      If winProps.Q107_Frame_SillFinish IsNot Nothing Then
        winProps.Q107_Frame_SillFinish.Answers.SetVisible(False, "Mill Finish")
        If Me.ParadigmPlusAppConfig.CanViewQAScriptHistory Then
          AddQAScriptHistory(CType(50640, Nullable(Of Integer)), CType("Frame", String), CType("Sill Finish", String), CType("Mill Finish", String), QAHistoryActions.Hide, CType("", String), winProps.oWindow)
        End If
      End If

    End If
  End Sub

End Class
