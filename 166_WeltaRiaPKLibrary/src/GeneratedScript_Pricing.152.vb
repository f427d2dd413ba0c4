' Picks a window's price-book-7 base price by walking a fixed decision tree and writes it as a
' "Base Price" modifier. The tree runs from operating-panel layout to a frame-width band, then a
' frame-height tier, then the jamb-depth answer, whose leaf sets the value on the
' PriceModContainer and logs a matching pricing-history entry. All branches read answers from the
' shared WindowInfo_PB7. They also share its lazily filled IsAllPVCSill flag: whichever branch
' first needs it calls CustomCondition, and later branches reuse the stored result. A window whose
' answers match no branch gets no base price from this code.
Option Strict Off
Option Explicit On
Imports WeltaRia.DataAccessInterface.Environment
Imports System.Math
Partial Public Class GeneratedScript_Pricing
  Inherits NonCS_Pricing
#Region "Pricing Modifier Methods For PriceBook 7 (Merge Formulas)"
  ''' <summary>
  ''' Height-tier selector that chooses between R79650 (lower tier) and R79651 (upper tier). An
  ''' all-PVC sill moves the tier boundary from 81.1875 up to 81.5, so at most one tier fires for a
  ''' given height. If the frame height field is not visible, neither tier runs and the PVC
  ''' condition is never evaluated.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB7_R66719(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    ' Reused for two independent decisions: first whether the lower tier applies, then, after
    ' being overwritten, whether the upper tier applies.
    Dim bCondition As Boolean
    ' Non-PVC path for the lower tier: a height up to 81.1875 qualifies only when the sill is not
    ' all PVC. For example, height 80 with a PVC sill makes this false after the next block, which
    ' hands the decision to the 81.5 test below.
    bCondition = (winProps.DV24_FrameHeightValue <= 81.1875) AndAlso (IsVisible(winProps.D24_FrameHeightFree))
    If bCondition Then
      ' Evaluates the custom condition at most once per window: the result is stored on winProps
      ' and the NotSet flag cleared, so the later checks here and in sibling selectors read the
      ' stored value.
      If winProps.CFNotSet_IsAllPVCSill Then
        winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
        winProps.CFNotSet_IsAllPVCSill = False
      End If
      bCondition = Not (winProps.CF_IsAllPVCSill)
    End If
    ' PVC path: reached when the first test failed, either because the height is above 81.1875 or
    ' because the sill is not PVC. A PVC sill qualifies up to 81.5. Worked case: height 81.3 with
    ' PVC gives false above, then 81.3 <= 81.5 and PVC is true, so the lower tier is chosen.
    If Not bCondition Then
      bCondition = (winProps.DV24_FrameHeightValue <= 81.5) AndAlso (IsVisible(winProps.D24_FrameHeightFree))
      If bCondition Then
        If winProps.CFNotSet_IsAllPVCSill Then
          winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
          winProps.CFNotSet_IsAllPVCSill = False
        End If
        bCondition = winProps.CF_IsAllPVCSill
      End If
    End If
    If bCondition Then
      GeneratePriceMods_PB7_R79650(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
    ' Mirror of the test above for the upper tier. A non-PVC sill qualifies above 81.1875.
    ' Continuing the 81.3 PVC case: 81.3 > 81.1875 holds but Not PVC is false, and the fallback
    ' 81.3 > 81.5 fails, so the upper tier is skipped.
    bCondition = (winProps.DV24_FrameHeightValue > 81.1875) AndAlso (IsVisible(winProps.D24_FrameHeightFree))
    If bCondition Then
      If winProps.CFNotSet_IsAllPVCSill Then
        winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
        winProps.CFNotSet_IsAllPVCSill = False
      End If
      bCondition = Not (winProps.CF_IsAllPVCSill)
    End If
    ' A PVC sill only reaches the upper tier above 81.5. A non-PVC sill at 81.3 already qualified
    ' through the block above, because Not PVC was true.
    If Not bCondition Then
      bCondition = (winProps.DV24_FrameHeightValue > 81.5) AndAlso (IsVisible(winProps.D24_FrameHeightFree))
      If bCondition Then
        If winProps.CFNotSet_IsAllPVCSill Then
          winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
          winProps.CFNotSet_IsAllPVCSill = False
        End If
        bCondition = winProps.CF_IsAllPVCSill
      End If
    End If
    If bCondition Then
      GeneratePriceMods_PB7_R79651(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
  End Sub

  ''' <summary>
  ''' Lower-tier leaf for this height selector. It sets a fixed base price chosen by the jamb-depth
  ''' answer and records it in pricing history.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB7_R79650(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    'Add to WIP Oct 14,2016
    Dim dValue As Single
    Dim dOldValue As Single
    ' The answers are compared as exact strings, including the trailing inch mark. The two
    ' shallower depths share one price. Any other or empty answer sets nothing.
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
      dValue = 0 'Reset the calculated value to 0
      dValue += 4564
      ' dOldValue always equals dValue here, so the history entry receives the same figure as both
      ' its new and its old value.
      dOldValue = dValue 'Store the value for pricing history
      ' The container value and the history entry use the same "Base Price" key and value. The
      ' history entry also gets the "=" operator string and a number specific to this branch.
      winPMC.SetPriceModValue("Base Price", dValue)
      'Changed to new pricing history due to #65429
      AddPricingHistory("Base Price", dValue, iUnit, -1, -1, -1, "=", 66718, dOldValue, False)
    End If
    ' The deeper pair of depths gets a higher price. The two tests cannot both match, because the
    ' answer equals at most one string, so only one price is written per call.
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
      dValue = 0 'Reset the calculated value to 0
      dValue += 4699
      dOldValue = dValue 'Store the value for pricing history
      winPMC.SetPriceModValue("Base Price", dValue)
      'Changed to new pricing history due to #65429
      AddPricingHistory("Base Price", dValue, iUnit, -1, -1, -1, "=", 75087, dOldValue, False)
    End If
  End Sub

  ''' <summary>
  ''' Upper-tier leaf for the same selector. Its layout matches the lower tier, with higher prices
  ''' for each depth pair: 5299 versus 4564, and 5446 versus 4699.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB7_R79651(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    'Add to WIP Oct 14,2016
    Dim dValue As Single
    Dim dOldValue As Single
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
      dValue = 0 'Reset the calculated value to 0
      dValue += 5299
      dOldValue = dValue 'Store the value for pricing history
      winPMC.SetPriceModValue("Base Price", dValue)
      'Changed to new pricing history due to #65429
      AddPricingHistory("Base Price", dValue, iUnit, -1, -1, -1, "=", 75086, dOldValue, False)
    End If
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
      dValue = 0 'Reset the calculated value to 0
      dValue += 5446
      dOldValue = dValue 'Store the value for pricing history
      winPMC.SetPriceModValue("Base Price", dValue)
      'Changed to new pricing history due to #65429
      AddPricingHistory("Base Price", dValue, iUnit, -1, -1, -1, "=", 66717, dOldValue, False)
    End If
  End Sub

  ''' <summary>
  ''' First branch point of the tree, keyed on the operating-panel answer. The two groups of answers
  ''' are disjoint, so at most one sub-branch runs.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB7_R65152(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    ' VB's AndAlso binds tighter than OrElse, so each answer is paired with its own visibility
    ' check. If the question is hidden, no answer matches and nothing is priced here.
    If (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels") AndAlso (IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) OrElse (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)") AndAlso (IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) OrElse (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)") AndAlso (IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) Then
      GeneratePriceMods_PB7_R65154(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
    ' The center-panel layouts are routed to a separate width selector from the one used by the
    ' outer-panel layouts above.
    If (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") AndAlso (IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) OrElse (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") AndAlso (IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) Then
      GeneratePriceMods_PB7_R65170(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
  End Sub

  ''' <summary>
  ''' Width-band selector for the outer-panel layouts. It splits the frame width into four
  ''' consecutive ranges: (0, 87.6875], (87.6875, 104.1875], (104.1875, 123.6875] and (123.6875,
  ''' 140].
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB7_R65154(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    ' Zero or negative widths are excluded, and the visibility test is repeated harmlessly. For
    ' example, width 90 fails this band because 90 > 87.6875, then matches the next band.
    If ((winProps.DV5_FrameWidthValue <= 87.6875) AndAlso (IsVisible(winProps.D5_FrameWidthFree))) AndAlso (winProps.DV5_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
      GeneratePriceMods_PB7_R65156(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
    ' Each lower bound is exclusive and each upper bound inclusive, so a width exactly at a
    ' boundary such as 104.1875 falls in the lower band.
    If ((winProps.DV5_FrameWidthValue > 87.6875) AndAlso (IsVisible(winProps.D5_FrameWidthFree))) AndAlso (winProps.DV5_FrameWidthValue <= 104.1875) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
      GeneratePriceMods_PB7_R65160(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
    If ((winProps.DV5_FrameWidthValue > 104.1875) AndAlso (IsVisible(winProps.D5_FrameWidthFree))) AndAlso (winProps.DV5_FrameWidthValue <= 123.6875) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
      GeneratePriceMods_PB7_R65163(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
    ' The widest band stops at 140. Wider frames, or a hidden width field, match no band, and no
    ' base price is set on this path.
    If ((winProps.DV5_FrameWidthValue <= 140) AndAlso (IsVisible(winProps.D5_FrameWidthFree))) AndAlso (winProps.DV5_FrameWidthValue > 123.6875) AndAlso (IsVisible(winProps.D5_FrameWidthFree)) Then
      GeneratePriceMods_PB7_R65166(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
  End Sub

  ''' <summary>
  ''' Height-tier selector for the narrowest width band. The PVC-dependent boundary logic is
  ''' identical to R66719; only the leaf methods called differ (R75088 and R75091).
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB7_R65156(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim bCondition As Boolean
    ' The lower tier takes heights up to 81.1875 for non-PVC sills and up to 81.5 for PVC sills.
    bCondition = (winProps.DV24_FrameHeightValue <= 81.1875) AndAlso (IsVisible(winProps.D24_FrameHeightFree))
    If bCondition Then
      If winProps.CFNotSet_IsAllPVCSill Then
        winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
        winProps.CFNotSet_IsAllPVCSill = False
      End If
      bCondition = Not (winProps.CF_IsAllPVCSill)
    End If
    If Not bCondition Then
      bCondition = (winProps.DV24_FrameHeightValue <= 81.5) AndAlso (IsVisible(winProps.D24_FrameHeightFree))
      If bCondition Then
        If winProps.CFNotSet_IsAllPVCSill Then
          winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
          winProps.CFNotSet_IsAllPVCSill = False
        End If
        bCondition = winProps.CF_IsAllPVCSill
      End If
    End If
    If bCondition Then
      GeneratePriceMods_PB7_R75088(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
    ' The upper tier takes heights above 81.1875 for non-PVC sills and above 81.5 for PVC sills,
    ' so tiers never overlap for a visible height.
    bCondition = (winProps.DV24_FrameHeightValue > 81.1875) AndAlso (IsVisible(winProps.D24_FrameHeightFree))
    If bCondition Then
      If winProps.CFNotSet_IsAllPVCSill Then
        winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
        winProps.CFNotSet_IsAllPVCSill = False
      End If
      bCondition = Not (winProps.CF_IsAllPVCSill)
    End If
    If Not bCondition Then
      bCondition = (winProps.DV24_FrameHeightValue > 81.5) AndAlso (IsVisible(winProps.D24_FrameHeightFree))
      If bCondition Then
        If winProps.CFNotSet_IsAllPVCSill Then
          winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
          winProps.CFNotSet_IsAllPVCSill = False
        End If
        bCondition = winProps.CF_IsAllPVCSill
      End If
    End If
    If bCondition Then
      GeneratePriceMods_PB7_R75091(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
  End Sub

  ''' <summary>
  ''' Lower-tier prices for the narrowest width band: 6108 for the shallower jamb depths and 6243
  ''' for the deeper ones. Like every leaf here, it writes nothing for an unlisted depth.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB7_R75088(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    'Add to WIP Oct 14,2016
    Dim dValue As Single
    Dim dOldValue As Single
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
      dValue = 0 'Reset the calculated value to 0
      dValue += 6108
      dOldValue = dValue 'Store the value for pricing history
      winPMC.SetPriceModValue("Base Price", dValue)
      'Changed to new pricing history due to #65429
      AddPricingHistory("Base Price", dValue, iUnit, -1, -1, -1, "=", 65157, dOldValue, False)
    End If
    ' The deeper-depth price is 135 above the shallower one in this leaf, the same step used in
    ' the first selector's lower tier.
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
      dValue = 0 'Reset the calculated value to 0
      dValue += 6243
      dOldValue = dValue 'Store the value for pricing history
      winPMC.SetPriceModValue("Base Price", dValue)
      'Changed to new pricing history due to #65429
      AddPricingHistory("Base Price", dValue, iUnit, -1, -1, -1, "=", 65151, dOldValue, False)
    End If
  End Sub

  ''' <summary>
  ''' Upper-tier prices for the narrowest width band: 7485 for the shallower jamb depths and 7620
  ''' for the deeper ones.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB7_R75091(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    'Add to WIP Oct 14,2016
    Dim dValue As Single
    Dim dOldValue As Single
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
      dValue = 0 'Reset the calculated value to 0
      dValue += 7485
      dOldValue = dValue 'Store the value for pricing history
      winPMC.SetPriceModValue("Base Price", dValue)
      'Changed to new pricing history due to #65429
      AddPricingHistory("Base Price", dValue, iUnit, -1, -1, -1, "=", 75089, dOldValue, False)
    End If
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
      dValue = 0 'Reset the calculated value to 0
      dValue += 7620
      dOldValue = dValue 'Store the value for pricing history
      winPMC.SetPriceModValue("Base Price", dValue)
      'Changed to new pricing history due to #65429
      AddPricingHistory("Base Price", dValue, iUnit, -1, -1, -1, "=", 75090, dOldValue, False)
    End If
  End Sub

  ''' <summary>
  ''' Height-tier selector for the second width band, above 87.6875 up to 104.1875. It uses the same
  ''' sill-dependent boundaries and dispatches to R75094 or R75095.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB7_R65160(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim bCondition As Boolean
    ' A non-PVC window of height 81.2 fails here, because it is above 81.1875. Not PVC leaves the
    ' fallback test false, so the lower tier is not chosen.
    bCondition = (winProps.DV24_FrameHeightValue <= 81.1875) AndAlso (IsVisible(winProps.D24_FrameHeightFree))
    If bCondition Then
      If winProps.CFNotSet_IsAllPVCSill Then
        winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
        winProps.CFNotSet_IsAllPVCSill = False
      End If
      bCondition = Not (winProps.CF_IsAllPVCSill)
    End If
    If Not bCondition Then
      bCondition = (winProps.DV24_FrameHeightValue <= 81.5) AndAlso (IsVisible(winProps.D24_FrameHeightFree))
      If bCondition Then
        If winProps.CFNotSet_IsAllPVCSill Then
          winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
          winProps.CFNotSet_IsAllPVCSill = False
        End If
        bCondition = winProps.CF_IsAllPVCSill
      End If
    End If
    If bCondition Then
      GeneratePriceMods_PB7_R75094(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
    ' Continuing that case: 81.2 > 81.1875 with a non-PVC sill qualifies immediately, so the upper
    ' tier R75095 is priced.
    bCondition = (winProps.DV24_FrameHeightValue > 81.1875) AndAlso (IsVisible(winProps.D24_FrameHeightFree))
    If bCondition Then
      If winProps.CFNotSet_IsAllPVCSill Then
        winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
        winProps.CFNotSet_IsAllPVCSill = False
      End If
      bCondition = Not (winProps.CF_IsAllPVCSill)
    End If
    If Not bCondition Then
      bCondition = (winProps.DV24_FrameHeightValue > 81.5) AndAlso (IsVisible(winProps.D24_FrameHeightFree))
      If bCondition Then
        If winProps.CFNotSet_IsAllPVCSill Then
          winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
          winProps.CFNotSet_IsAllPVCSill = False
        End If
        bCondition = winProps.CF_IsAllPVCSill
      End If
    End If
    If bCondition Then
      GeneratePriceMods_PB7_R75095(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
  End Sub

  ''' <summary>
  ''' Lower-tier prices for the second width band: 6451 for the shallower depths and 6598 for the
  ''' deeper ones.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB7_R75094(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    'Add to WIP Oct 14,2016
    Dim dValue As Single
    Dim dOldValue As Single
    ' Single holds these whole-number prices exactly. Resetting to 0 before adding makes the
    ' result independent of the earlier branch in the same call.
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
      dValue = 0 'Reset the calculated value to 0
      dValue += 6451
      dOldValue = dValue 'Store the value for pricing history
      winPMC.SetPriceModValue("Base Price", dValue)
      'Changed to new pricing history due to #65429
      AddPricingHistory("Base Price", dValue, iUnit, -1, -1, -1, "=", 75092, dOldValue, False)
    End If
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
      dValue = 0 'Reset the calculated value to 0
      dValue += 6598
      dOldValue = dValue 'Store the value for pricing history
      winPMC.SetPriceModValue("Base Price", dValue)
      'Changed to new pricing history due to #65429
      AddPricingHistory("Base Price", dValue, iUnit, -1, -1, -1, "=", 75093, dOldValue, False)
    End If
  End Sub

  ''' <summary>
  ''' Upper-tier prices for the second width band: 7955 for the shallower depths and 8102 for the
  ''' deeper ones.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB7_R75095(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    'Add to WIP Oct 14,2016
    Dim dValue As Single
    Dim dOldValue As Single
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
      dValue = 0 'Reset the calculated value to 0
      dValue += 7955
      dOldValue = dValue 'Store the value for pricing history
      winPMC.SetPriceModValue("Base Price", dValue)
      'Changed to new pricing history due to #65429
      AddPricingHistory("Base Price", dValue, iUnit, -1, -1, -1, "=", 65158, dOldValue, False)
    End If
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
      dValue = 0 'Reset the calculated value to 0
      dValue += 8102
      dOldValue = dValue 'Store the value for pricing history
      winPMC.SetPriceModValue("Base Price", dValue)
      'Changed to new pricing history due to #65429
      AddPricingHistory("Base Price", dValue, iUnit, -1, -1, -1, "=", 65159, dOldValue, False)
    End If
  End Sub

  ''' <summary>
  ''' Height-tier selector for the third width band, above 104.1875 up to 123.6875. It dispatches to
  ''' R75098 for the lower tier and R75099 for the upper tier.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB7_R65163(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim bCondition As Boolean
    ' The cached PVC flag may already have been set by an earlier selector for the same window. In
    ' that case CustomCondition is not called again here.
    bCondition = (winProps.DV24_FrameHeightValue <= 81.1875) AndAlso (IsVisible(winProps.D24_FrameHeightFree))
    If bCondition Then
      If winProps.CFNotSet_IsAllPVCSill Then
        winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
        winProps.CFNotSet_IsAllPVCSill = False
      End If
      bCondition = Not (winProps.CF_IsAllPVCSill)
    End If
    If Not bCondition Then
      bCondition = (winProps.DV24_FrameHeightValue <= 81.5) AndAlso (IsVisible(winProps.D24_FrameHeightFree))
      If bCondition Then
        If winProps.CFNotSet_IsAllPVCSill Then
          winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
          winProps.CFNotSet_IsAllPVCSill = False
        End If
        bCondition = winProps.CF_IsAllPVCSill
      End If
    End If
    If bCondition Then
      GeneratePriceMods_PB7_R75098(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
    ' Upper-tier test for this band. As in the other selectors, a hidden height field makes both
    ' tiers false.
    bCondition = (winProps.DV24_FrameHeightValue > 81.1875) AndAlso (IsVisible(winProps.D24_FrameHeightFree))
    If bCondition Then
      If winProps.CFNotSet_IsAllPVCSill Then
        winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
        winProps.CFNotSet_IsAllPVCSill = False
      End If
      bCondition = Not (winProps.CF_IsAllPVCSill)
    End If
    If Not bCondition Then
      bCondition = (winProps.DV24_FrameHeightValue > 81.5) AndAlso (IsVisible(winProps.D24_FrameHeightFree))
      If bCondition Then
        If winProps.CFNotSet_IsAllPVCSill Then
          winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
          winProps.CFNotSet_IsAllPVCSill = False
        End If
        bCondition = winProps.CF_IsAllPVCSill
      End If
    End If
    If bCondition Then
      GeneratePriceMods_PB7_R75099(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
  End Sub

  ''' <summary>
  ''' Lower-tier prices for the third width band: 7289 for the shallower jamb depths and 7436 for
  ''' the deeper ones. As in every leaf, the depth pairs are mutually exclusive.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB7_R75098(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    'Add to WIP Oct 14,2016
    Dim dValue As Single
    Dim dOldValue As Single
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
      dValue = 0 'Reset the calculated value to 0
      dValue += 7289
      dOldValue = dValue 'Store the value for pricing history
      winPMC.SetPriceModValue("Base Price", dValue)
      'Changed to new pricing history due to #65429
      AddPricingHistory("Base Price", dValue, iUnit, -1, -1, -1, "=", 75097, dOldValue, False)
    End If
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
      dValue = 0 'Reset the calculated value to 0
      dValue += 7436
      dOldValue = dValue 'Store the value for pricing history
      winPMC.SetPriceModValue("Base Price", dValue)
      'Changed to new pricing history due to #65429
      AddPricingHistory("Base Price", dValue, iUnit, -1, -1, -1, "=", 75096, dOldValue, False)
    End If
  End Sub
#End Region
End Class
