Imports VB = Microsoft.VisualBasic
Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
   Inherits WeltaRia.PKLibrary.NonCS_Pricing

#Region "     Script Generation Code"

   ''' <summary>
   ''' Prices one unit by routing it to series and product-type rule sets and applying fixed
   ''' modifiers. Order matters: "=" steps overwrite a modifier and "x" steps multiply whatever
   ''' value it holds at that point.
   ''' </summary>
   <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB7_R62915(ByVal wsProps As WindowSetInfo_PB7, _
      ByVal winProps As WindowInfo_PB7, _
      ByVal gaProps As GrilleAppInfo_PB7, _
      ByVal winPMC As PriceModContainer, _
      ByVal iUnit As Integer)

      Dim iReturnCode As PricingReturnCodes
      Dim fDimPrice As Single
      Dim fPrice As Single
      Dim fMargin As Single

      ' This test and the next one are complements. Series 21 to 24 go to R88765 and every
      ' other series goes to R62972, so exactly one of the two runs.
      If winProps.iSeriesID <> 21 AndAlso _
         winProps.iSeriesID <> 22 AndAlso _
         winProps.iSeriesID <> 23 AndAlso _
         winProps.iSeriesID <> 24 Then
         GeneratePriceMods_PB7_R62972(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      If winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 24 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 22 Then
         GeneratePriceMods_PB7_R88765(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      If winProps.iSeriesID = 5 OrElse _
         winProps.iSeriesID = 6 Then
         GeneratePriceMods_PB7_R62973(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      If winProps.iSeriesID = 21 Then
         GeneratePriceMods_PB7_R88410(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      If winProps.iSeriesID = 23 Then
         GeneratePriceMods_PB7_R88614(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      If winProps.iSeriesID = 24 Then
         GeneratePriceMods_PB7_R88644(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      If winProps.iSeriesID = 22 Then
         GeneratePriceMods_PB7_R88413(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      If winProps.iSeriesID = 2 OrElse _
         winProps.iSeriesID = 19 Then
         GeneratePriceMods_PB7_R62974(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      If winProps.iSeriesID = 4 Then
         GeneratePriceMods_PB7_R62983(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      If winProps.QV42_Hardware_SecurityBarAnswer = "Security Bar" OrElse _
         winProps.QV42_Hardware_SecurityBarAnswer = "Adjustable Security Bar White" OrElse _
         winProps.QV42_Hardware_SecurityBarAnswer = "Adjustable Security Bar Black" Then
         'Create the PriceModifier
         fPrice = 0
         ' Sets a flat 108 for any of the three security bar answers. The "x" step below
         ' depends on this value already being in place.
         fPrice += 108
         'Set a temporary variable to hold the value of the modifier
         fMargin = fPrice
         'Add this to the price mod object
         winPMC.SetPriceModValue("Security Bar", fPrice)
         'Add this to the pricing history
         AddPricingHistory("Security Bar", fPrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 63312, fMargin)
      End If
      If winProps.iPType = 26 Then
         'Create the PriceModifier
         fPrice = 0
         ' The 2 is a multiplier, not an amount. It doubles the Security Bar value already
         ' stored, for example 108 becomes 216, so this must stay after the step that sets it.
         ' fMargin records the 2, not the product.
         fPrice += 2
         'Set a temporary variable to hold the value of the modifier
         fMargin = fPrice
         'Multiply the price mod by the value of the modifier
         fPrice *= winPMC.GetPriceModValue("Security Bar")
         'Add this to the price mod object
         winPMC.SetPriceModValue("Security Bar", fPrice)
         'Add this to the pricing history
         AddPricingHistory("Security Bar", fPrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "x", 64847, fMargin)
      End If
      ' AndAlso binds tighter than OrElse, so this reads as (Footlock and visible) or (Footlock
      ' Black and visible).
      If winProps.QV43_Hardware_FootlockAnswer = "Footlock" AndAlso _
         IsVisible(winProps.Q43_Hardware_Footlock) OrElse _
         winProps.QV43_Hardware_FootlockAnswer = "Footlock Black" AndAlso _
         IsVisible(winProps.Q43_Hardware_Footlock) Then
         'Create the PriceModifier
         fPrice = 0
         fPrice += 108
         'Set a temporary variable to hold the value of the modifier
         fMargin = fPrice
         'Add this to the price mod object
         winPMC.SetPriceModValue("Footlock", fPrice)
         'Add this to the pricing history
         AddPricingHistory("Footlock", fPrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 63313, fMargin)
      End If
      ' By precedence, product type 26 doubles the footlock on its own. Product type 25 doubles
      ' it only when the visible operating panel is neither center-left nor center-right. For
      ' example, 108 becomes 216.
      If winProps.iPType = 25 AndAlso _
         winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso _
         IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) AndAlso _
         winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso _
         IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) OrElse _
         winProps.iPType = 26 Then
         'Create the PriceModifier
         fPrice = 0
         fPrice += 2
         'Set a temporary variable to hold the value of the modifier
         fMargin = fPrice
         'Multiply the price mod by the value of the modifier
         fPrice *= winPMC.GetPriceModValue("Footlock")
         'Add this to the price mod object
         winPMC.SetPriceModValue("Footlock", fPrice)
         'Add this to the pricing history
         AddPricingHistory("Footlock", fPrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "x", 63314, fMargin)
      End If
      ' Each product-type 27 pair here is complementary, so exactly one rule set of each pair
      ' runs.
      If winProps.iPType <> 27 Then
         GeneratePriceMods_PB7_R62964(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      If winProps.iPType = 27 Then
         GeneratePriceMods_PB7_R62965(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      ' Only series 19 or 24 with this sill answer qualify. The answer is compared exactly as
      ' spelled.
      If winProps.iSeriesID = 19 AndAlso _
         winProps.QV45_Frame_SillFinishAnswer = "Clear Annodized" OrElse _
         winProps.iSeriesID = 24 AndAlso _
         winProps.QV45_Frame_SillFinishAnswer = "Clear Annodized" Then
         'Get the unit width for the lookup
         fMargin = winPMC.ContainingUnit.Width
         'Lookup the Measure
         fDimPrice = DataAccess.LookupPricingDim("Slider PVC Sill Clear Anodized", "0", fMargin, 0.0F, iReturnCode, m_iPriceBookID)
         'Set a temporary variable to hold the value of the modifier
         fMargin = fDimPrice
         'Back it out of the old price mod and put it in the new one.
         fPrice = winPMC.GetPriceModValue("Sill Finish") - fDimPrice
         ' Subtracts the width-based lookup from whatever Sill Finish holds now. For example,
         ' 120 minus a 40 lookup stores 80. fMargin first holds the width, then the looked-up
         ' amount for the history.
         winPMC.SetPriceModValue("Sill Finish", fPrice)
         ' The "-" operator records a subtraction, so the history shows fMargin as the amount
         ' removed rather than the new total.
         AddPricingHistory("Sill Finish", fPrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "-", 63866, fMargin)
      End If
      If winProps.iPType <> 27 Then
         GeneratePriceMods_PB7_R62962(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      If winProps.iPType = 27 Then
         GeneratePriceMods_PB7_R62963(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      If winProps.iPType <> 27 Then
         GeneratePriceMods_PB7_R62966(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      If winProps.iPType = 27 Then
         GeneratePriceMods_PB7_R62967(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      If winProps.QV25_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso _
         IsVisible(winProps.Q25_Frame_JambWidth) Then
         GeneratePriceMods_PB7_R62979(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      If winProps.iPType <> 27 Then
         GeneratePriceMods_PB7_R62970(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      If winProps.iPType = 27 Then
         GeneratePriceMods_PB7_R62971(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      If winProps.iPType <> 27 Then
         GeneratePriceMods_PB7_R62995(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      If winProps.iPType = 27 Then
         GeneratePriceMods_PB7_R62996(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      If winProps.QV40_Hardware_LockTypeAnswer = "Lift & Slide Handle" AndAlso _
         IsVisible(winProps.Q40_Hardware_LockType) Then
         'Create the PriceModifier
         fPrice = 0
         ' The four Lift and Slide blocks all assign with "=", so the last matching block wins.
         ' Keep them ordered from most general to most specific.
         fPrice += 2920
         'Set a temporary variable to hold the value of the modifier
         fMargin = fPrice
         'Add this to the price mod object
         winPMC.SetPriceModValue("Lift and Slide Handle", fPrice)
         'Add this to the pricing history
         AddPricingHistory("Lift and Slide Handle", fPrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 79939, fMargin)
      End If
      If winProps.iSeriesID = 19 AndAlso _
         winProps.QV40_Hardware_LockTypeAnswer = "Lift & Slide Handle" AndAlso _
         IsVisible(winProps.Q40_Hardware_LockType) Then
         'Create the PriceModifier
         fPrice = 0
         ' Series 19 replaces the 2920 base with 3100.
         fPrice += 3100
         'Set a temporary variable to hold the value of the modifier
         fMargin = fPrice
         'Add this to the price mod object
         winPMC.SetPriceModValue("Lift and Slide Handle", fPrice)
         'Add this to the pricing history
         AddPricingHistory("Lift and Slide Handle", fPrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 88139, fMargin)
      End If
      ' The height must be strictly over 87, so exactly 87 keeps the lower price. This replaces
      ' 2920 or 3100 with 3250, even for series 19 until the next block runs.
      If winProps.DV24_FrameHeightValue > 87 AndAlso _
         IsVisible(winProps.D24_FrameHeightFree) AndAlso _
         winProps.QV40_Hardware_LockTypeAnswer = "Lift & Slide Handle" AndAlso _
         IsVisible(winProps.Q40_Hardware_LockType) Then
         'Create the PriceModifier
         fPrice = 0
         fPrice += 3250
         'Set a temporary variable to hold the value of the modifier
         fMargin = fPrice
         'Add this to the price mod object
         winPMC.SetPriceModValue("Lift and Slide Handle", fPrice)
         'Add this to the pricing history
         AddPricingHistory("Lift and Slide Handle", fPrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 80344, fMargin)
      End If
      If winProps.iSeriesID = 19 AndAlso _
         winProps.DV24_FrameHeightValue > 87 AndAlso _
         IsVisible(winProps.D24_FrameHeightFree) AndAlso _
         winProps.QV40_Hardware_LockTypeAnswer = "Lift & Slide Handle" AndAlso _
         IsVisible(winProps.Q40_Hardware_LockType) Then
         'Create the PriceModifier
         fPrice = 0
         ' Series 19 over 87 high is the most specific case and ends at 3450.
         fPrice += 3450
         'Set a temporary variable to hold the value of the modifier
         fMargin = fPrice
         'Add this to the price mod object
         winPMC.SetPriceModValue("Lift and Slide Handle", fPrice)
         'Add this to the pricing history
         AddPricingHistory("Lift and Slide Handle", fPrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 88138, fMargin)
      End If
      ' The doubled quote in the literal stands for one quote character, so the answer being
      ' matched is Level 40 Handle w/ "D" Backplate.
      If winProps.QV40_Hardware_LockTypeAnswer = "Level 40 Handle w/ ""D"" Backplate" AndAlso _
         IsVisible(winProps.Q40_Hardware_LockType) AndAlso _
         winProps.QV20_Hardware_KeyedOptionAnswer = "With Keylock" AndAlso _
         IsVisible(winProps.Q20_Hardware_KeyedOption) Then
         'Create the PriceModifier
         fPrice = 0
         fPrice += 201
         'Set a temporary variable to hold the value of the modifier
         fMargin = fPrice
         'Add this to the price mod object
         winPMC.SetPriceModValue("D With Keylock", fPrice)
         'Add this to the pricing history
         AddPricingHistory("D With Keylock", fPrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 63307, fMargin)
      End If
      ' The null check must come before IndexOf, or a missing answer would throw. Any lock type
      ' containing "Mortise", in any letter case, qualifies.
      If String.IsNullOrEmpty(winProps.QV40_Hardware_LockTypeAnswer) = False AndAlso _
         winProps.QV40_Hardware_LockTypeAnswer.IndexOf("Mortise",StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso _
         IsVisible(winProps.Q40_Hardware_LockType) Then
         GeneratePriceMods_PB7_R81903(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      If winProps.QV21_Hardware_KeyedAlikeAnswer = "Keyed Alike" AndAlso _
         IsVisible(winProps.Q21_Hardware_KeyedAlike) Then
         'Create the PriceModifier
         fPrice = 0
         fPrice += 51
         'Set a temporary variable to hold the value of the modifier
         fMargin = fPrice
         'Add this to the price mod object
         winPMC.SetPriceModValue("Keyed Alike Price", fPrice)
         'Add this to the pricing history
         AddPricingHistory("Keyed Alike Price", fPrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 66122, fMargin)
      End If
      ' Doubles whichever Lift and Slide amount won above, for example 3450 becomes 6900.
      ' Product type 26 qualifies regardless of panel answer. This must run after all four "="
      ' blocks.
      If winProps.iPType = 25 AndAlso _
         winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" AndAlso _
         IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) OrElse _
         winProps.iPType = 26 Then
         'Create the PriceModifier
         fPrice = 0
         fPrice += 2
         'Set a temporary variable to hold the value of the modifier
         fMargin = fPrice
         'Multiply the price mod by the value of the modifier
         fPrice *= winPMC.GetPriceModValue("Lift and Slide Handle")
         'Add this to the price mod object
         winPMC.SetPriceModValue("Lift and Slide Handle", fPrice)
         'Add this to the pricing history
         AddPricingHistory("Lift and Slide Handle", fPrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "x", 79940, fMargin)
      End If
      ' These two tests are complements. Series 21 to 24 use R89634 and every other series uses
      ' R64924.
      If winProps.iSeriesID <> 24 AndAlso _
         winProps.iSeriesID <> 21 AndAlso _
         winProps.iSeriesID <> 23 AndAlso _
         winProps.iSeriesID <> 22 Then
         GeneratePriceMods_PB7_R64924(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      If winProps.iSeriesID = 24 OrElse _
         winProps.iSeriesID = 23 OrElse _
         winProps.iSeriesID = 21 OrElse _
         winProps.iSeriesID = 22 Then
         GeneratePriceMods_PB7_R89634(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      ' Because AndAlso binds tighter than OrElse, the screen-option test applies only to the
      ' Left & Right Operating Panels answer. The two 3LITE answers qualify on visibility
      ' alone. The "one" test is a case-insensitive substring match, so it also matches "None".
      ' Product type 24 qualifies on a "None" or "No Screen" answer with no visibility check.
      If winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)" AndAlso _
         IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) OrElse _
         winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)" AndAlso _
         IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) OrElse _
         winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" AndAlso _
         IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) AndAlso _
         String.IsNullOrEmpty(winProps.QV23_Screen_ScreenOptionAnswer) = False AndAlso _
         winProps.QV23_Screen_ScreenOptionAnswer.IndexOf("one",StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso _
         IsVisible(winProps.Q23_Screen_ScreenOption) OrElse _
         winProps.iPType = 24 AndAlso _
         winProps.QV23_Screen_ScreenOptionAnswer = "None" OrElse _
         winProps.iPType = 24 AndAlso _
         winProps.QV23_Screen_ScreenOptionAnswer = "No Screen" Then
         'Create the PriceModifier
         fPrice = 0
         ' This is a flat credit of -145. It is set, not added.
         fPrice += -145
         'Set a temporary variable to hold the value of the modifier
         fMargin = fPrice
         'Add this to the price mod object
         winPMC.SetPriceModValue("Screen", fPrice)
         'Add this to the pricing history
         AddPricingHistory("Screen", fPrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 73405, fMargin)
      End If
      If winProps.QV28_Frame_LumaExteriorFrameExtensionAnswer = "1 3/8 Aluminum Extension" AndAlso _
         IsVisible(winProps.Q28_Frame_LumaExteriorFrameExtension) Then
         GeneratePriceMods_PB7_R84356(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      ' This block tests iBasePType, while the earlier screen block tests iPType.
      If winProps.iBasePType = 25 AndAlso _
         winProps.QV23_Screen_ScreenOptionAnswer = "None" AndAlso _
         IsVisible(winProps.Q23_Screen_ScreenOption) OrElse _
         winProps.iBasePType = 26 AndAlso _
         winProps.QV23_Screen_ScreenOptionAnswer = "None" AndAlso _
         IsVisible(winProps.Q23_Screen_ScreenOption) Then
         'Create the PriceModifier
         fPrice = 0
         ' This assigns with "=", so when both screen blocks match, -289 replaces the -145 set
         ' above rather than adding to it.
         fPrice += -289
         'Set a temporary variable to hold the value of the modifier
         fMargin = fPrice
         'Add this to the price mod object
         winPMC.SetPriceModValue("Screen", fPrice)
         'Add this to the pricing history
         AddPricingHistory("Screen", fPrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 73406, fMargin)
      End If
      ' By precedence, series 21 with Nuance qualifies without any visibility check. Series 21
      ' with Standard needs a visible branding question and one of the two client checks.
      ' Series 23 qualifies on either client check or Nuance.
      If winProps.iSeriesID = 21 AndAlso _
         winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance" OrElse _
         winProps.iSeriesID = 21 AndAlso _
         winProps.QV35_UnitType_ProductBrandingAnswer = "Standard" AndAlso _
         IsVisible(winProps.Q35_UnitType_ProductBranding) AndAlso _
         CustomCondition("IsClientIDR1478", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) OrElse _
         winProps.iSeriesID = 21 AndAlso _
         winProps.QV35_UnitType_ProductBrandingAnswer = "Standard" AndAlso _
         IsVisible(winProps.Q35_UnitType_ProductBranding) AndAlso _
         CustomCondition("IsClientIDR1618", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) OrElse _
         winProps.iSeriesID = 23 AndAlso _
         CustomCondition("IsClientIDR1478", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) OrElse _
         winProps.iSeriesID = 23 AndAlso _
         CustomCondition("IsClientIDR1618", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) OrElse _
         winProps.iSeriesID = 23 AndAlso _
         winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance" Then
         GeneratePriceMods_PB7_R89075(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
   End Sub

   ''' <summary>
   ''' Runs only for series other than 21 to 24 and picks a rule set by product type.
   ''' </summary>
   <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB7_R62972(ByVal wsProps As WindowSetInfo_PB7, _
      ByVal winProps As WindowInfo_PB7, _
      ByVal gaProps As GrilleAppInfo_PB7, _
      ByVal winPMC As PriceModContainer, _
      ByVal iUnit As Integer)

      If winProps.iPType <> 27 Then
         GeneratePriceMods_PB7_R62956(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
      If winProps.iPType = 27 Then
         GeneratePriceMods_PB7_R62957(wsProps, winProps, gaProps, winPMC, iUnit)
      End If
   End Sub

#End Region

End Class
