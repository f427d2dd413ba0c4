' Adds paint-related price modifiers for one unit by checking answers stored on winProps and
' writing amounts into the winPMC container. Dispatcher routines test question answers, each
' paired with IsVisible on its question, and hand off to rule routines that take the same five
' parameters; wsProps and gaProps are passed along but not read in the routines here. Each rule
' routine writes a named modifier with SetPriceModValue and logs the step with AddPricingHistory,
' passing the unit, an operator symbol and a rule number. Fixed paint charges overwrite their
' modifier, while the handle charge is added up and then scaled, so its order of steps matters.
Imports WeltaRia.DAL
Imports WeltaRia.CommonLibrary

Partial Public Class  GeneratedScript_Pricing
  Inherits  NonCS_Pricing

  
  ''' <summary>
  ''' Chooses which panel paint charges apply to the unit, then, for series 18 only, evaluates the
  ''' handle paint charge.
  ''' </summary>
  <JitInPKCachingAttribute()>  _
  Private Sub GeneratePriceMods_PB7_R65112(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
    ' Picks the one-side paint charge: paint on only the exterior or only the interior, or a half
    ' door painted the same on both sides. Every answer test also requires its question to be
    ' visible, so an answer left on a hidden question adds nothing.
    If (winProps.QV48_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) OrElse (winProps.QV48_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) OrElse (winProps.QV2_Frame_CompleteDoorAnswer = "Half Door (1 Set of Panel)" AndAlso IsVisible(winProps.Q2_Frame_CompleteDoor) AndAlso winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) Then
      Call GeneratePriceMods_PB7_R65120(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
    ' The different-colors charge needs both panel sets painted (a complete door, or slider panel
    ' sets covering exterior and interior). The next check has the same shape but needs the 'Same'
    ' paint answer, so these two never both fire for one unit.
    If (winProps.QV2_Frame_CompleteDoorAnswer = "Complete Door (2 Sets of Panel)" AndAlso IsVisible(winProps.Q2_Frame_CompleteDoor) AndAlso winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) OrElse (winProps.QV53_UnitType_SliderPanelSetsAnswer = "Exterior and Interior" AndAlso IsVisible(winProps.Q53_UnitType_SliderPanelSets) AndAlso winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) Then
      Call GeneratePriceMods_PB7_R65113(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
    If (winProps.QV2_Frame_CompleteDoorAnswer = "Complete Door (2 Sets of Panel)" AndAlso IsVisible(winProps.Q2_Frame_CompleteDoor) AndAlso winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) OrElse (winProps.QV53_UnitType_SliderPanelSetsAnswer = "Exterior and Interior" AndAlso IsVisible(winProps.Q53_UnitType_SliderPanelSets) AndAlso winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) Then
      Call GeneratePriceMods_PB7_R65117(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
    ' Handle paint is priced after the panel paint charges, and its rule routine adds to an
    ' existing value rather than overwriting it.
    If (winProps.iSeriesID = 18) Then
      Call GeneratePriceMods_PB7_R87596(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
  End Sub

  ''' <summary>
  ''' Sets the one-side paint charge from the product type: 24 gives 1813, 25 gives 2720, 26 gives
  ''' 3626. The type tests exclude each other, so at most one runs, and any other type leaves 'Paint
  ''' - 1 Side' untouched.
  ''' </summary>
  <JitInPKCachingAttribute()>  _
  Private Sub GeneratePriceMods_PB7_R65120(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
    If (winProps.iPType = 24) Then
      Dim tempPriceModAmt As Single = 0
      tempPriceModAmt = tempPriceModAmt + 1813
      Dim oldModAmt As Single = tempPriceModAmt
      ' The value is assigned with '=', so any earlier 'Paint - 1 Side' amount is replaced rather
      ' than added to; oldModAmt equals the new amount and is what the history records as the
      ' operand.
      winPMC.SetPriceModValue("Paint - 1 Side", tempPriceModAmt)
      ' Each product-type branch passes its own rule number to the history.
      AddPricingHistory("Paint - 1 Side", tempPriceModAmt, iUnit, -1, -1, -1, "=", 65119, oldModAmt, False)
    End If
    If (winProps.iPType = 25) Then
      Dim tempPriceModAmt As Single = 0
      tempPriceModAmt = tempPriceModAmt + 2720
      Dim oldModAmt As Single = tempPriceModAmt
      winPMC.SetPriceModValue("Paint - 1 Side", tempPriceModAmt)
      AddPricingHistory("Paint - 1 Side", tempPriceModAmt, iUnit, -1, -1, -1, "=", 65118, oldModAmt, False)
    End If
    If (winProps.iPType = 26) Then
      Dim tempPriceModAmt As Single = 0
      tempPriceModAmt = tempPriceModAmt + 3626
      Dim oldModAmt As Single = tempPriceModAmt
      winPMC.SetPriceModValue("Paint - 1 Side", tempPriceModAmt)
      AddPricingHistory("Paint - 1 Side", tempPriceModAmt, iUnit, -1, -1, -1, "=", 66213, oldModAmt, False)
    End If
  End Sub

  ''' <summary>
  ''' Same pattern as the one-side charge, writing 'Paint - 2 Different Colors' with 3626, 5439 or
  ''' 7252 for product types 24, 25 and 26.
  ''' </summary>
  <JitInPKCachingAttribute()>  _
  Private Sub GeneratePriceMods_PB7_R65113(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
    If (winProps.iPType = 24) Then
      Dim tempPriceModAmt As Single = 0
      tempPriceModAmt = tempPriceModAmt + 3626
      Dim oldModAmt As Single = tempPriceModAmt
      winPMC.SetPriceModValue("Paint - 2 Different Colors", tempPriceModAmt)
      AddPricingHistory("Paint - 2 Different Colors", tempPriceModAmt, iUnit, -1, -1, -1, "=", 65111, oldModAmt, False)
    End If
    If (winProps.iPType = 25) Then
      Dim tempPriceModAmt As Single = 0
      tempPriceModAmt = tempPriceModAmt + 5439
      Dim oldModAmt As Single = tempPriceModAmt
      winPMC.SetPriceModValue("Paint - 2 Different Colors", tempPriceModAmt)
      AddPricingHistory("Paint - 2 Different Colors", tempPriceModAmt, iUnit, -1, -1, -1, "=", 65114, oldModAmt, False)
    End If
    If (winProps.iPType = 26) Then
      Dim tempPriceModAmt As Single = 0
      tempPriceModAmt = tempPriceModAmt + 7252
      Dim oldModAmt As Single = tempPriceModAmt
      winPMC.SetPriceModValue("Paint - 2 Different Colors", tempPriceModAmt)
      AddPricingHistory("Paint - 2 Different Colors", tempPriceModAmt, iUnit, -1, -1, -1, "=", 66212, oldModAmt, False)
    End If
  End Sub

  ''' <summary>
  ''' Writes 'Paint - 2 Sides' with the same three amounts as the different-colors charge; only the
  ''' modifier name and the history rule numbers set the two apart.
  ''' </summary>
  <JitInPKCachingAttribute()>  _
  Private Sub GeneratePriceMods_PB7_R65117(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
    If (winProps.iPType = 24) Then
      Dim tempPriceModAmt As Single = 0
      tempPriceModAmt = tempPriceModAmt + 3626
      Dim oldModAmt As Single = tempPriceModAmt
      winPMC.SetPriceModValue("Paint - 2 Sides", tempPriceModAmt)
      AddPricingHistory("Paint - 2 Sides", tempPriceModAmt, iUnit, -1, -1, -1, "=", 65116, oldModAmt, False)
    End If
    If (winProps.iPType = 25) Then
      Dim tempPriceModAmt As Single = 0
      tempPriceModAmt = tempPriceModAmt + 5439
      Dim oldModAmt As Single = tempPriceModAmt
      winPMC.SetPriceModValue("Paint - 2 Sides", tempPriceModAmt)
      AddPricingHistory("Paint - 2 Sides", tempPriceModAmt, iUnit, -1, -1, -1, "=", 65115, oldModAmt, False)
    End If
    If (winProps.iPType = 26) Then
      Dim tempPriceModAmt As Single = 0
      tempPriceModAmt = tempPriceModAmt + 7252
      Dim oldModAmt As Single = tempPriceModAmt
      winPMC.SetPriceModValue("Paint - 2 Sides", tempPriceModAmt)
      AddPricingHistory("Paint - 2 Sides", tempPriceModAmt, iUnit, -1, -1, -1, "=", 66211, oldModAmt, False)
    End If
  End Sub

  ''' <summary>
  ''' Builds the 'Paint - Handle' charge in two stages: up to three additions of 110 (exterior
  ''' handle, interior handle, lock), each added to whatever the container already holds, then a
  ''' doubling for two operating panels. Example: if the container starts at 0 and both handles and
  ''' the lock qualify, the value goes 110, 220, 330, and the doubling makes it 660. Moving the
  ''' doubling above the additions would double only the earlier value and change the total.
  ''' </summary>
  <JitInPKCachingAttribute()>  _
  Private Sub GeneratePriceMods_PB7_R87596(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
    ' The exterior handle qualifies when painting covers the exterior (paint answer neither
    ' Unanswered, No nor Interior) and neither the paint color nor the exterior color is one of
    ' the two listed gentek colors. Those color comparisons are exact and case-sensitive, and they
    ' do not check visibility.
    If (winProps.QV54_Hardware_LumaExteriorHandleColorAnswer = "Color Match" AndAlso IsVisible(winProps.Q54_Hardware_LumaExteriorHandleColor)) AndAlso (winProps.QV48_ColorFinish_PaintAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) AndAlso (winProps.QV48_ColorFinish_PaintAnswer <> "No" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) AndAlso (winProps.QV48_ColorFinish_PaintAnswer <> "Interior" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) AndAlso (winProps.QV52_ColorFinish_PaintColorAnswer <> "A-19 gentek commercial brown") AndAlso (winProps.QV52_ColorFinish_PaintColorAnswer <> "A-23 gentek black") AndAlso (winProps.QV50_ColorFinish_ExteriorColorAnswer <> "A-19 gentek commercial brown") AndAlso (winProps.QV50_ColorFinish_ExteriorColorAnswer <> "A-23 gentek black") Then
      Dim tempPriceModAmt As Single = 0
      tempPriceModAmt = tempPriceModAmt + 110
      Dim oldModAmt As Single = tempPriceModAmt
      ' Reads the current modifier so qualifying blocks add up. oldModAmt was captured before
      ' this, so the history logs the 110 operand, not the running total.
      tempPriceModAmt = tempPriceModAmt + winPMC.GetPriceModValue("Paint - Handle")
      winPMC.SetPriceModValue("Paint - Handle", tempPriceModAmt)
      AddPricingHistory("Paint - Handle", tempPriceModAmt, iUnit, -1, -1, -1, "+", 87595, oldModAmt, False)
    End If
    ' The interior handle mirrors the exterior test, excluding an Exterior-only paint answer and
    ' checking the interior color instead of the exterior one.
    If (winProps.QV55_Hardware_LumaInteriorHandleColorAnswer = "Color Match" AndAlso IsVisible(winProps.Q55_Hardware_LumaInteriorHandleColor)) AndAlso (winProps.QV48_ColorFinish_PaintAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) AndAlso (winProps.QV48_ColorFinish_PaintAnswer <> "No" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) AndAlso (winProps.QV48_ColorFinish_PaintAnswer <> "Exterior" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) AndAlso (winProps.QV52_ColorFinish_PaintColorAnswer <> "A-19 gentek commercial brown") AndAlso (winProps.QV52_ColorFinish_PaintColorAnswer <> "A-23 gentek black") AndAlso (winProps.QV49_ColorFinish_InteriorColorAnswer <> "A-19 gentek commercial brown") AndAlso (winProps.QV49_ColorFinish_InteriorColorAnswer <> "A-23 gentek black") Then
      Dim tempPriceModAmt As Single = 0
      tempPriceModAmt = tempPriceModAmt + 110
      Dim oldModAmt As Single = tempPriceModAmt
      tempPriceModAmt = tempPriceModAmt + winPMC.GetPriceModValue("Paint - Handle")
      winPMC.SetPriceModValue("Paint - Handle", tempPriceModAmt)
      AddPricingHistory("Paint - Handle", tempPriceModAmt, iUnit, -1, -1, -1, "+", 87597, oldModAmt, False)
    End If
    ' The lock charge only needs paint to have been chosen, whichever side it covers. Its
    ' paint-color exclusions also require the paint color question to be visible.
    If (winProps.QV46_Hardware_LockColorAnswer = "Color Match" AndAlso IsVisible(winProps.Q46_Hardware_LockColor)) AndAlso (winProps.QV48_ColorFinish_PaintAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) AndAlso (winProps.QV48_ColorFinish_PaintAnswer <> "No" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) AndAlso (winProps.QV52_ColorFinish_PaintColorAnswer <> "A-19 gentek commercial brown" AndAlso IsVisible(winProps.Q52_ColorFinish_PaintColor)) AndAlso (winProps.QV52_ColorFinish_PaintColorAnswer <> "A-23 gentek black" AndAlso IsVisible(winProps.Q52_ColorFinish_PaintColor)) Then
      Dim tempPriceModAmt As Single = 0
      tempPriceModAmt = tempPriceModAmt + 110
      Dim oldModAmt As Single = tempPriceModAmt
      tempPriceModAmt = tempPriceModAmt + winPMC.GetPriceModValue("Paint - Handle")
      winPMC.SetPriceModValue("Paint - Handle", tempPriceModAmt)
      AddPricingHistory("Paint - Handle", tempPriceModAmt, iUnit, -1, -1, -1, "+", 87600, oldModAmt, False)
    End If
    ' Doubles the handle charge for left-and-right operating panels or base product type 26. If
    ' none of the additions ran, it doubles whatever value the container already held for 'Paint -
    ' Handle'.
    If (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) OrElse (winProps.iBasePType = 26) Then
      Dim tempPriceModAmt As Single = 0
      tempPriceModAmt = tempPriceModAmt + 2
      Dim oldModAmt As Single = tempPriceModAmt
      ' Multiplies rather than adds; the history entry uses 'x' with operand 2.
      tempPriceModAmt = tempPriceModAmt * winPMC.GetPriceModValue("Paint - Handle")
      winPMC.SetPriceModValue("Paint - Handle", tempPriceModAmt)
      AddPricingHistory("Paint - Handle", tempPriceModAmt, iUnit, -1, -1, -1, "x", 87598, oldModAmt, False)
    End If
  End Sub

  ''' <summary>
  ''' Dispatches frame-related paint rules: a brickmould check that leads to R64852 and a jamb
  ''' extension check that leads to R64856.
  ''' </summary>
  <JitInPKCachingAttribute()>  _
  Private Sub GeneratePriceMods_PB7_R62988(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
    ' AndAlso binds tighter than OrElse, so this is two groups. The first needs a brickmould
    ' answer that is answered and is neither None nor Nail Fin Only, with paint not Interior-only.
    ' The second needs series 19 with the same brickmould exclusions and an answered exterior
    ' aluminum base color other than the three listed whites. The second group does not look at
    ' the paint answer.
    If (winProps.QV12_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q12_Frame_BrickmouldorNailFin)) AndAlso (winProps.QV12_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso IsVisible(winProps.Q12_Frame_BrickmouldorNailFin)) AndAlso (winProps.QV12_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only" AndAlso IsVisible(winProps.Q12_Frame_BrickmouldorNailFin)) AndAlso (winProps.QV48_ColorFinish_PaintAnswer <> "Interior" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) OrElse (winProps.iSeriesID = 19 AndAlso winProps.QV12_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso IsVisible(winProps.Q12_Frame_BrickmouldorNailFin)) AndAlso (winProps.QV12_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q12_Frame_BrickmouldorNailFin)) AndAlso (winProps.QV12_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only" AndAlso IsVisible(winProps.Q12_Frame_BrickmouldorNailFin)) AndAlso (winProps.QV7_BaseColor_ExteriorAluminumBaseColorAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q7_BaseColor_ExteriorAluminumBaseColor)) AndAlso (winProps.QV7_BaseColor_ExteriorAluminumBaseColorAnswer <> "White #141" AndAlso IsVisible(winProps.Q7_BaseColor_ExteriorAluminumBaseColor)) AndAlso (winProps.QV7_BaseColor_ExteriorAluminumBaseColorAnswer <> "White #137 (Cream)" AndAlso IsVisible(winProps.Q7_BaseColor_ExteriorAluminumBaseColor)) AndAlso (winProps.QV7_BaseColor_ExteriorAluminumBaseColorAnswer <> "White (K-1285)" AndAlso IsVisible(winProps.Q7_BaseColor_ExteriorAluminumBaseColor)) Then
      Call GeneratePriceMods_PB7_R64852(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
    ' Jamb extension pricing runs only for the 'Other (Jamb Extension Included)' jamb width when
    ' the paint answer is not Exterior-only.
    If (winProps.QV25_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso IsVisible(winProps.Q25_Frame_JambWidth)) AndAlso (winProps.QV48_ColorFinish_PaintAnswer <> "Exterior" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) Then
      Call GeneratePriceMods_PB7_R64856(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
  End Sub

  ''' <summary>
  ''' Splits painted brickmould units by whether the chosen color answer starts with 'ST-', compared
  ''' case-insensitively with the invariant culture. Non-ST colors go to R72382 and ST colors go to
  ''' R72384.
  ''' </summary>
  <JitInPKCachingAttribute()>  _
  Private Sub GeneratePriceMods_PB7_R64852(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
    ' Three alternatives joined by OrElse: 'Same' reads the paint color answer, while
    ' Exterior-only and 'Different' read the exterior color answer. A null or empty color counts
    ' as non-ST, and IsNullOrEmpty is tested first so StartsWith is never called on Nothing. The
    ' matching color question must be visible, or that alternative fails.
    If (winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) AndAlso (String.IsNullOrEmpty(winProps.QV52_ColorFinish_PaintColorAnswer) OrElse Not winProps.QV52_ColorFinish_PaintColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) AndAlso IsVisible(winProps.Q52_ColorFinish_PaintColor) OrElse (winProps.QV48_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) AndAlso (String.IsNullOrEmpty(winProps.QV50_ColorFinish_ExteriorColorAnswer) OrElse Not winProps.QV50_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) AndAlso IsVisible(winProps.Q50_ColorFinish_ExteriorColor) OrElse (winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) AndAlso (String.IsNullOrEmpty(winProps.QV50_ColorFinish_ExteriorColorAnswer) OrElse Not winProps.QV50_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) AndAlso IsVisible(winProps.Q50_ColorFinish_ExteriorColor) Then
      Call GeneratePriceMods_PB7_R72382(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
    ' This is the exact complement of the previous test for each paint answer: the color must be
    ' non-empty and start with 'ST-'. For one of these three paint answers with its color question
    ' visible, exactly one of the two calls runs; when that question is hidden, neither runs.
    If (winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) AndAlso (Not String.IsNullOrEmpty(winProps.QV50_ColorFinish_ExteriorColorAnswer)) AndAlso (winProps.QV50_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) AndAlso IsVisible(winProps.Q50_ColorFinish_ExteriorColor) OrElse (winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) AndAlso (Not String.IsNullOrEmpty(winProps.QV52_ColorFinish_PaintColorAnswer)) AndAlso (winProps.QV52_ColorFinish_PaintColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) AndAlso IsVisible(winProps.Q52_ColorFinish_PaintColor) OrElse (winProps.QV48_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) AndAlso (Not String.IsNullOrEmpty(winProps.QV50_ColorFinish_ExteriorColorAnswer)) AndAlso (winProps.QV50_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) AndAlso IsVisible(winProps.Q50_ColorFinish_ExteriorColor) Then
      Call GeneratePriceMods_PB7_R72384(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
  End Sub

End Class
