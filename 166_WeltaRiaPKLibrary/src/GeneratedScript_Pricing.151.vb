' Prices picture-style windows under price book 7 by walking a tree of rule methods, each testing
' one window property and handing off to the next. Routers split first on product type, then on
' frame width band, then on frame height with a cutoff that depends on the sill. Leaf methods
' write a fixed "Base Price" into the window's PriceModContainer, chosen by the base jamb depth
' answer, and log it through AddPricingHistory. The IsAllPVCSill custom condition is computed
' lazily and cached on the WindowInfo_PB7 through the CF_IsAllPVCSill / CFNotSet_IsAllPVCSill
' pair, so every height router after the first reuses the answer. Each method takes the same five
' arguments and passes them through unchanged; wsProps and gaProps are only forwarded.
Partial Public Class GeneratedScript_Pricing
  Inherits NonCS_Pricing

#Region "PC7 Model - Pricing Rules"

#Region "Price Book 7 Rules"

  ''' <summary>
  ''' Picks between two base-price tables by frame height, with a cutoff that depends on the sill:
  ''' 81.1875 when IsAllPVCSill is false and 81.5 when it is true. The two tests are complements, so
  ''' for a visible height exactly one of R75166 and R75167 runs. If the height field is not
  ''' visible, neither runs. Example: height 81.3 with an all-PVC sill fails the 81.1875 test,
  ''' passes the 81.5 test and goes to R75166; the same height without that sill goes to R75167.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB7_R65357(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    ' bResult is reused for both band tests and is reassigned at the start of the second test, so
    ' the lower band's outcome never leaks into the upper band's decision.
    Dim bResult As Boolean
    'If ([Frame_Height_Value] <= '81.1875' 	AND    ...
    bResult = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
    ' The sill condition is consulted only after the height test has passed, so a hidden height
    ' field never causes a CustomCondition call.
    If bResult Then
      ' Lazy cache: the first router that needs the sill answer computes it and clears the not-set
      ' flag on winProps. Later checks here and in the other height routers then read
      ' CF_IsAllPVCSill without calling CustomCondition again.
      If winProps.CFNotSet_IsAllPVCSill Then
        winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
        ' The flag is cleared only after the assignment succeeds, so if CustomCondition throws,
        ' the flag stays True and the next check tries again.
        winProps.CFNotSet_IsAllPVCSill = False
      End If
      ' On this first pass only non-PVC sills qualify at or below 81.1875; PVC sills are decided
      ' by the wider 81.5 limit below.
      bResult = Not winProps.CF_IsAllPVCSill
    End If
    ' Second chance for the lower band: any height up to 81.5, including the gap (81.1875, 81.5],
    ' qualifies when the sill is all PVC.
    If Not bResult Then
      bResult = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
      If bResult Then
        If winProps.CFNotSet_IsAllPVCSill Then
          winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
          winProps.CFNotSet_IsAllPVCSill = False
        End If
        bResult = winProps.CF_IsAllPVCSill
      End If
    End If
    If bResult Then
      'Begin Price Path 75166
      GeneratePriceMods_PB7_R75166(wsProps, winProps, gaProps, winPMC, iUnit)
      'End Price Path 75166
    End If
    'If ([Frame_Height_Value] > '81.1875' 	AND    ...
    bResult = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
    ' Mirror of the lower-band test: above 81.1875 qualifies for non-PVC sills, while PVC sills
    ' must exceed 81.5. A PVC sill at exactly 81.5 therefore stays in the lower band.
    If bResult Then
      If winProps.CFNotSet_IsAllPVCSill Then
        winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
        winProps.CFNotSet_IsAllPVCSill = False
      End If
      bResult = Not winProps.CF_IsAllPVCSill
    End If
    If Not bResult Then
      bResult = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
      If bResult Then
        If winProps.CFNotSet_IsAllPVCSill Then
          winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
          winProps.CFNotSet_IsAllPVCSill = False
        End If
        bResult = winProps.CF_IsAllPVCSill
      End If
    End If
    ' Reached only when the lower-band call above was skipped, as long as the height is visible.
    If bResult Then
      'Begin Price Path 75167
      GeneratePriceMods_PB7_R75167(wsProps, winProps, gaProps, winPMC, iUnit)
      'End Price Path 75167
    End If
  End Sub

  ''' <summary>
  ''' Leaf table for the lower height band: "Base Price" becomes 11125 for a 5 1/2 or 5 3/8 inch
  ''' base jamb and 11299 for 7 1/4 or 6 5/8. Answers are compared as exact strings including the
  ''' trailing inch mark, so other text, an empty answer or Nothing matches neither group and leaves
  ''' the base price as it was. The groups share no value, so at most one branch writes.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB7_R75166(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim dPriceAdder As Single
    Dim dBaseValue As Single
    'If ([Frame_Base_Jamb_Depth_Answer] == '5 1/2"' OR  ...
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then
      'Set Price Adder(Dim Variable) to exactly 11125
      dPriceAdder = 0
      ' Zeroing and then adding yields exactly the constant. 11125 lies well inside Single's
      ' exact-integer range, so it is stored without rounding.
      dPriceAdder += 11125
      ' The same figure is passed to the history as both the adder and the base value.
      dBaseValue = dPriceAdder
      winPMC.SetPriceModValue("Base Price", dPriceAdder)
      ' Each branch logs with the "=" operator and its own number (75165 here, 75164 below), so
      ' the history shows which jamb group set the price.
      AddPricingHistory("Base Price", dPriceAdder, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 75165, dBaseValue, False)
    End If
    'If ([Frame_Base_Jamb_Depth_Answer] == '7 1/4"' OR  ...
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") Then
      'Set Price Adder(Dim Variable) to exactly 11299
      dPriceAdder = 0
      dPriceAdder += 11299
      dBaseValue = dPriceAdder
      ' The container is updated before the history entry is written, so the logged value matches
      ' what was just set.
      winPMC.SetPriceModValue("Base Price", dPriceAdder)
      AddPricingHistory("Base Price", dPriceAdder, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 75164, dBaseValue, False)
    End If
  End Sub

  ''' <summary>
  ''' Leaf table for the upper height band, using the same jamb groups as R75166 but priced at 17459
  ''' and 17633. For example, a 6 5/8 inch jamb above the cutoff gets 17633, which is 6334 more than
  ''' the lower band's 11299.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB7_R75167(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim dPriceAdder As Single
    Dim dBaseValue As Single
    'If ([Frame_Base_Jamb_Depth_Answer] == '5 1/2"' OR  ...
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then
      'Set Price Adder(Dim Variable) to exactly 17459
      dPriceAdder = 0
      dPriceAdder += 17459
      dBaseValue = dPriceAdder
      winPMC.SetPriceModValue("Base Price", dPriceAdder)
      ' The history numbers here (65356, 65355) differ from R75166's, so the two height bands stay
      ' distinguishable in the log even for the same jamb.
      AddPricingHistory("Base Price", dPriceAdder, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65356, dBaseValue, False)
    End If
    'If ([Frame_Base_Jamb_Depth_Answer] == '7 1/4"' OR  ...
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") Then
      'Set Price Adder(Dim Variable) to exactly 17633
      dPriceAdder = 0
      dPriceAdder += 17633
      dBaseValue = dPriceAdder
      winPMC.SetPriceModValue("Base Price", dPriceAdder)
      AddPricingHistory("Base Price", dPriceAdder, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65355, dBaseValue, False)
    End If
  End Sub

  ''' <summary>
  ''' Entry point for picture-window pricing; it routes on winProps.iPType to one subtree per
  ''' picture-window kind. The checks are separate If blocks, not ElseIf, so with distinct enum
  ''' values at most one runs. Any other product type gets no price mods from this method.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB7_R63083(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    'If (Product_Type_Window == Picture_Window) Then
    If (winProps.iPType = ProductTypes.PictureWindow) Then
      'Begin Price Path 65150
      GeneratePriceMods_PB7_R65150(wsProps, winProps, gaProps, winPMC, iUnit)
      'End Price Path 65150
    End If
    'If (Product_Type_Window == Direct_Set_Picture_Window) Then
    If (winProps.iPType = ProductTypes.DirectSetPictureWindow) Then
      'Begin Price Path 65152
      GeneratePriceMods_PB7_R65152(wsProps, winProps, gaProps, winPMC, iUnit)
      'End Price Path 65152
    End If
    'If (Product_Type_Window == Insert_Picture_Window) Then
    If (winProps.iPType = ProductTypes.InsertPictureWindow) Then
      'Begin Price Path 65189
      GeneratePriceMods_PB7_R65189(wsProps, winProps, gaProps, winPMC, iUnit)
      'End Price Path 65189
    End If
  End Sub

  ''' <summary>
  ''' Routes a picture window by frame width into four bands, each open at the bottom and closed at
  ''' the top: (0, 59.375], (59.375, 70.375], (70.375, 83.375] and (83.375, 94.25]. A width of
  ''' exactly 70.375 lands in the second band. A width of zero or less, above 94.25, or with a
  ''' hidden width field matches no band and gets no base price here.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB7_R65150(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    'If ([Frame_Width_Value] > 0 	AND    ...
    If (winProps.DV5_FrameWidthValue > 0 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso _
        winProps.DV5_FrameWidthValue <= 59.375 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
      'Begin Price Path 63176
      GeneratePriceMods_PB7_R63176(wsProps, winProps, gaProps, winPMC, iUnit)
      'End Price Path 63176
    End If
    'If ([Frame_Width_Value] <= '70.375' 	AND    ...
    If (winProps.DV5_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso _
        winProps.DV5_FrameWidthValue > 59.375 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
      'Begin Price Path 63178
      GeneratePriceMods_PB7_R63178(wsProps, winProps, gaProps, winPMC, iUnit)
      'End Price Path 63178
    End If
    'If ([Frame_Width_Value] > '70.375' 	AND    ...
    If (winProps.DV5_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso _
        winProps.DV5_FrameWidthValue <= 83.375 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
      'Begin Price Path 65145
      GeneratePriceMods_PB7_R65145(wsProps, winProps, gaProps, winPMC, iUnit)
      'End Price Path 65145
    End If
    'If ([Frame_Width_Value] > '83.375' 	AND    ...
    If (winProps.DV5_FrameWidthValue > 83.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso _
        winProps.DV5_FrameWidthValue <= 94.25 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
      'GOTO Price Path 66719
      GeneratePriceMods_PB7_R66719(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
  End Sub

  ''' <summary>
  ''' Height router for the narrowest width band. It applies the same sill-dependent 81.1875 / 81.5
  ''' cutoff as R65357, sending the lower band to R79638 and the upper band to R79644.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB7_R63176(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim bResult As Boolean
    'If ([Frame_Height_Value] <= '81.1875' 	AND    ...
    bResult = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
    If bResult Then
      If winProps.CFNotSet_IsAllPVCSill Then
        ' Shares the cached answer with every other router for this window, so R65357 and this
        ' method together call CustomCondition at most once while the flag stays False.
        winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
        winProps.CFNotSet_IsAllPVCSill = False
      End If
      bResult = Not winProps.CF_IsAllPVCSill
    End If
    If Not bResult Then
      bResult = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
      If bResult Then
        If winProps.CFNotSet_IsAllPVCSill Then
          winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
          winProps.CFNotSet_IsAllPVCSill = False
        End If
        bResult = winProps.CF_IsAllPVCSill
      End If
    End If
    ' For a visible height, exactly one of this call and the one below fires, because the two
    ' tests cover complementary ranges for each sill type.
    If bResult Then
      'Begin Price Path 79638
      GeneratePriceMods_PB7_R79638(wsProps, winProps, gaProps, winPMC, iUnit)
      'End Price Path 79638
    End If
    'If ([Frame_Height_Value] > '81.1875' 	AND    ...
    bResult = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
    If bResult Then
      If winProps.CFNotSet_IsAllPVCSill Then
        winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
        winProps.CFNotSet_IsAllPVCSill = False
      End If
      bResult = Not winProps.CF_IsAllPVCSill
    End If
    If Not bResult Then
      bResult = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
      If bResult Then
        If winProps.CFNotSet_IsAllPVCSill Then
          winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
          winProps.CFNotSet_IsAllPVCSill = False
        End If
        bResult = winProps.CF_IsAllPVCSill
      End If
    End If
    ' Example: height 82 without a PVC sill fails the lower test because it exceeds 81.1875, and
    ' arrives here through the not-PVC branch.
    If bResult Then
      'Begin Price Path 79644
      GeneratePriceMods_PB7_R79644(wsProps, winProps, gaProps, winPMC, iUnit)
      'End Price Path 79644
    End If
  End Sub

  ''' <summary>
  ''' Base prices for widths up to 59.375 in the lower height band: 2965 for a 5 3/8 or 5 1/2 inch
  ''' jamb and 3070 for 7 1/4 or 6 5/8. Unmatched answers write nothing.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB7_R79638(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim dPriceAdder As Single
    Dim dBaseValue As Single
    'If ([Frame_Base_Jamb_Depth_Answer] == '5 3/8"' OR  ...
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
      'Set Price Adder(Dim Variable) to exactly 2965
      dPriceAdder = 0
      dPriceAdder += 2965
      dBaseValue = dPriceAdder
      winPMC.SetPriceModValue("Base Price", dPriceAdder)
      ' Logged with the "=" operator and the adder repeated as the base value, like every leaf in
      ' this tree.
      AddPricingHistory("Base Price", dPriceAdder, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 63959, dBaseValue, False)
    End If
    'If ([Frame_Base_Jamb_Depth_Answer] == '7 1/4"' OR  ...
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") Then
      'Set Price Adder(Dim Variable) to exactly 3070
      dPriceAdder = 0
      dPriceAdder += 3070
      dBaseValue = dPriceAdder
      winPMC.SetPriceModValue("Base Price", dPriceAdder)
      AddPricingHistory("Base Price", dPriceAdder, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65142, dBaseValue, False)
    End If
  End Sub

  ''' <summary>
  ''' Upper-height counterpart of R79638 for the same width band: 4153 for the narrower jamb group
  ''' and 4288 for the wider one. Crossing the height cutoff at a 5 1/2 inch jamb therefore raises
  ''' the price by 4153 − 2965 = 1188.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB7_R79644(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim dPriceAdder As Single
    Dim dBaseValue As Single
    'If ([Frame_Base_Jamb_Depth_Answer] == '5 3/8"' OR  ...
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
      'Set Price Adder(Dim Variable) to exactly 4153
      dPriceAdder = 0
      dPriceAdder += 4153
      dBaseValue = dPriceAdder
      winPMC.SetPriceModValue("Base Price", dPriceAdder)
      ' The history numbers 65182 and 65183 are distinct from the lower-band table's 63959 and
      ' 65142.
      AddPricingHistory("Base Price", dPriceAdder, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65182, dBaseValue, False)
    End If
    'If ([Frame_Base_Jamb_Depth_Answer] == '7 1/4"' OR  ...
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") Then
      'Set Price Adder(Dim Variable) to exactly 4288
      dPriceAdder = 0
      dPriceAdder += 4288
      dBaseValue = dPriceAdder
      winPMC.SetPriceModValue("Base Price", dPriceAdder)
      AddPricingHistory("Base Price", dPriceAdder, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65183, dBaseValue, False)
    End If
  End Sub

  ''' <summary>
  ''' Height router for widths in (59.375, 70.375], with the same sill-dependent cutoff. Worked
  ''' case: width 65, height 81.3, all-PVC sill passes the 81.5 test and reaches R79646; without the
  ''' PVC sill it reaches R79647.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB7_R63178(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim bResult As Boolean
    'If ([Frame_Height_Value] <= '81.1875' 	AND    ...
    bResult = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
    If bResult Then
      If winProps.CFNotSet_IsAllPVCSill Then
        winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
        winProps.CFNotSet_IsAllPVCSill = False
      End If
      bResult = Not winProps.CF_IsAllPVCSill
    End If
    If Not bResult Then
      bResult = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
      If bResult Then
        If winProps.CFNotSet_IsAllPVCSill Then
          winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
          winProps.CFNotSet_IsAllPVCSill = False
        End If
        bResult = winProps.CF_IsAllPVCSill
      End If
    End If
    ' Only this lower-band branch can apply to a PVC-sill window between 81.1875 and 81.5, because
    ' the upper test below requires such windows to exceed 81.5.
    If bResult Then
      'Begin Price Path 79646
      GeneratePriceMods_PB7_R79646(wsProps, winProps, gaProps, winPMC, iUnit)
      'End Price Path 79646
    End If
    'If ([Frame_Height_Value] > '81.1875' 	AND    ...
    bResult = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
    If bResult Then
      If winProps.CFNotSet_IsAllPVCSill Then
        winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
        winProps.CFNotSet_IsAllPVCSill = False
      End If
      bResult = Not winProps.CF_IsAllPVCSill
    End If
    If Not bResult Then
      bResult = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
      If bResult Then
        If winProps.CFNotSet_IsAllPVCSill Then
          winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
          winProps.CFNotSet_IsAllPVCSill = False
        End If
        bResult = winProps.CF_IsAllPVCSill
      End If
    End If
    ' Upper band for this width: above 81.1875 for non-PVC sills and above 81.5 for PVC sills.
    If bResult Then
      'Begin Price Path 79647
      GeneratePriceMods_PB7_R79647(wsProps, winProps, gaProps, winPMC, iUnit)
      'End Price Path 79647
    End If
  End Sub

  ''' <summary>
  ''' Lower-band prices for widths in (59.375, 70.375]: 3136 for a 5 3/8 or 5 1/2 inch jamb and 3256
  ''' for 6 5/8 or 7 1/4. The earlier trace with a 6 5/8 jamb ends here at 3256.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB7_R79646(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim dPriceAdder As Single
    Dim dBaseValue As Single
    'If ([Frame_Base_Jamb_Depth_Answer] == '5 3/8"' OR  ...
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
      'Set Price Adder(Dim Variable) to exactly 3136
      dPriceAdder = 0
      dPriceAdder += 3136
      dBaseValue = dPriceAdder
      winPMC.SetPriceModValue("Base Price", dPriceAdder)
      ' The branch-specific history number (63960) records which jamb group applied.
      AddPricingHistory("Base Price", dPriceAdder, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 63960, dBaseValue, False)
    End If
    'If ([Frame_Base_Jamb_Depth_Answer] == '6 5/8"' OR  ...
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
      'Set Price Adder(Dim Variable) to exactly 3256
      dPriceAdder = 0
      dPriceAdder += 3256
      dBaseValue = dPriceAdder
      winPMC.SetPriceModValue("Base Price", dPriceAdder)
      AddPricingHistory("Base Price", dPriceAdder, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65143, dBaseValue, False)
    End If
  End Sub

  ''' <summary>
  ''' Upper-band prices for widths in (59.375, 70.375]: 4444 and 4579. The same 65-inch non-PVC
  ''' window at height 81.3 with a 6 5/8 jamb gets 4579.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB7_R79647(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim dPriceAdder As Single
    Dim dBaseValue As Single
    'If ([Frame_Base_Jamb_Depth_Answer] == '5 3/8"' OR  ...
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
      'Set Price Adder(Dim Variable) to exactly 4444
      dPriceAdder = 0
      dPriceAdder += 4444
      dBaseValue = dPriceAdder
      winPMC.SetPriceModValue("Base Price", dPriceAdder)
      ' As in the other leaves, the base price is set, not accumulated, since dPriceAdder starts
      ' from zero.
      AddPricingHistory("Base Price", dPriceAdder, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65184, dBaseValue, False)
    End If
    'If ([Frame_Base_Jamb_Depth_Answer] == '6 5/8"' OR  ...
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
      'Set Price Adder(Dim Variable) to exactly 4579
      dPriceAdder = 0
      dPriceAdder += 4579
      dBaseValue = dPriceAdder
      winPMC.SetPriceModValue("Base Price", dPriceAdder)
      AddPricingHistory("Base Price", dPriceAdder, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65185, dBaseValue, False)
    End If
  End Sub

  ''' <summary>
  ''' Height router for widths in (70.375, 83.375], sending the lower height band to R79648 and the
  ''' upper to R79649. A width of exactly 83.375 still lands here, not in the fourth band.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB7_R65145(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim bResult As Boolean
    'If ([Frame_Height_Value] <= '81.1875' 	AND    ...
    bResult = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
    If bResult Then
      If winProps.CFNotSet_IsAllPVCSill Then
        winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
        winProps.CFNotSet_IsAllPVCSill = False
      End If
      bResult = Not winProps.CF_IsAllPVCSill
    End If
    If Not bResult Then
      bResult = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
      If bResult Then
        If winProps.CFNotSet_IsAllPVCSill Then
          winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
          winProps.CFNotSet_IsAllPVCSill = False
        End If
        bResult = winProps.CF_IsAllPVCSill
      End If
    End If
    ' Like the other height routers, a hidden height field makes both tests false and leaves this
    ' width band without a base price.
    If bResult Then
      'Begin Price Path 79648
      GeneratePriceMods_PB7_R79648(wsProps, winProps, gaProps, winPMC, iUnit)
      'End Price Path 79648
    End If
    'If ([Frame_Height_Value] > '81.1875' 	AND    ...
    bResult = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
    If bResult Then
      If winProps.CFNotSet_IsAllPVCSill Then
        winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
        winProps.CFNotSet_IsAllPVCSill = False
      End If
      bResult = Not winProps.CF_IsAllPVCSill
    End If
    If Not bResult Then
      bResult = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
      If bResult Then
        If winProps.CFNotSet_IsAllPVCSill Then
          winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
          winProps.CFNotSet_IsAllPVCSill = False
        End If
        bResult = winProps.CF_IsAllPVCSill
      End If
    End If
    ' Example: height 81.6 with a PVC sill exceeds 81.5 and is priced from R79649.
    If bResult Then
      'Begin Price Path 79649
      GeneratePriceMods_PB7_R79649(wsProps, winProps, gaProps, winPMC, iUnit)
      'End Price Path 79649
    End If
  End Sub

  ''' <summary>
  ''' Lower-band prices for widths in (70.375, 83.375]: 3976 for the 5 3/8 or 5 1/2 inch jamb and
  ''' 4111 for 6 5/8 or 7 1/4.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB7_R79648(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim dPriceAdder As Single
    Dim dBaseValue As Single
    'If ([Frame_Base_Jamb_Depth_Answer] == '5 3/8"' OR  ...
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
      'Set Price Adder(Dim Variable) to exactly 3976
      dPriceAdder = 0
      dPriceAdder += 3976
      dBaseValue = dPriceAdder
      winPMC.SetPriceModValue("Base Price", dPriceAdder)
      AddPricingHistory("Base Price", dPriceAdder, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65146, dBaseValue, False)
    End If
    'If ([Frame_Base_Jamb_Depth_Answer] == '6 5/8"' OR  ...
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
      'Set Price Adder(Dim Variable) to exactly 4111
      dPriceAdder = 0
      dPriceAdder += 4111
      dBaseValue = dPriceAdder
      winPMC.SetPriceModValue("Base Price", dPriceAdder)
      ' The history number 75084 separates this entry from the narrower-jamb branch's 65146.
      AddPricingHistory("Base Price", dPriceAdder, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 75084, dBaseValue, False)
    End If
  End Sub

  ''' <summary>
  ''' Upper-band prices for widths in (70.375, 83.375]: 5299 and 5446, the highest pair among the
  ''' width-banded leaves in this region.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB7_R79649(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim dPriceAdder As Single
    Dim dBaseValue As Single
    'If ([Frame_Base_Jamb_Depth_Answer] == '5 3/8"' OR  ...
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
      'Set Price Adder(Dim Variable) to exactly 5299
      dPriceAdder = 0
      dPriceAdder += 5299
      dBaseValue = dPriceAdder
      winPMC.SetPriceModValue("Base Price", dPriceAdder)
      AddPricingHistory("Base Price", dPriceAdder, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 75085, dBaseValue, False)
    End If
    'If ([Frame_Base_Jamb_Depth_Answer] == '6 5/8"' OR  ...
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
      'Set Price Adder(Dim Variable) to exactly 5446
      dPriceAdder = 0
      dPriceAdder += 5446
      dBaseValue = dPriceAdder
      winPMC.SetPriceModValue("Base Price", dPriceAdder)
      ' Any answer outside the four listed jamb depths falls through both branches and leaves the
      ' container's base price as it was.
      AddPricingHistory("Base Price", dPriceAdder, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65144, dBaseValue, False)
    End If
  End Sub

#End Region 'Price Book 7 Rules

#End Region 'PC7 Model - Pricing Rules

End Class
