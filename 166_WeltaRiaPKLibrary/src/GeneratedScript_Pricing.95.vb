' Computes glass and branding price modifiers for one window unit by running a fixed sequence of
' pricing rules. Each rule tests the product type and questionnaire answers, usually together with
' a visibility check on the question. When a rule matches, it looks up a price for the unit's
' width in a named pricing table for the current price book. It writes that price into the unit's
' PriceModContainer and logs it through AddPricingHistory under the rule's number. Triple and
' laminated modifiers are added to what the container already holds, while blinds, bronze and grey
' modifiers overwrite it, and two other rule methods are called, one before the glass rules and
' one after.
Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
   Inherits NonCS_Pricing

#Region "Generated Methods"

   ''' <summary>
   ''' Runs the rules top to bottom against winPMC for unit iUnit. Within each modifier family
   ''' (Triple Thermo, Laminated Glass, Internal Blinds, Bronze Glass, Grey Glass) the blocks are
   ''' split by product type and, for three-panel sliders, by the operating-panel answer, so at most
   ''' one block per family fires for a given unit. Order still matters: additive rules build on
   ''' earlier values and overwrite rules discard them.
   ''' </summary>
   <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB7_R62956(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As System.Int32)
      ' The empty Then branch acts as a negation, so R64808 runs only when the branding answer is
      ' not "Standard" and Q35 is visible. For example, answer "Standard" skips it, and any other
      ' answer with Q35 hidden also skips it.
      If winProps.QV35_UnitType_ProductBrandingAnswer = "Standard" OrElse Not IsVisible(winProps.Q35_UnitType_ProductBranding) Then
      Else
         GeneratePriceMods_PB7_R64808(wsProps, winProps, gaProps, winPMC, iUnit) ' Call R64808
      End If

      ' AndAlso binds tighter than OrElse, so this reads as two alternatives: a Single unit with
      ' visible triple glazing, or a three-panel slider whose visible operating-panel answer is
      ' neither centre option, also with visible triple glazing. The centre-operating cases are
      ' priced separately in the next block from a different table.
      If winProps.iPType = ProductTypes.Single AndAlso winProps.QV4_Glass_GlazingMethodAnswer = "Triple - Sealed Unit" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.iPType = ProductTypes.Slider3Panel_1StationaryBetweenTwoOperatingPanels AndAlso winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV4_Glass_GlazingMethodAnswer = "Triple - Sealed Unit" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
         ' Rule 63834
         Dim tempSum As Single
         ' The unit's width is the only varying lookup key in every rule here; the other dimension
         ' arguments are passed as fixed "0" and 0.
         tempSum = winPMC.ContainingUnit.Width
         Dim tempVal1 As Single
         Dim tempRetCode As PricingReturnCodes

         ' Reads the price for this width from the named table in the price book held in
         ' m_iPriceBookID; tempRetCode receives the lookup's return code.
         tempVal1 = Me.DataAccess.LookupPricingDim("Slider Wide Sash Glass Option Triple", "0", tempSum, 0, tempRetCode, Me.m_iPriceBookID)
         ' The raw looked-up price is kept before accumulation so the history entry can show the
         ' base separately from the running total.
         Dim tempSavedBase As Single = tempVal1
         ' Adds to whatever the container already holds for "Triple Thermo". For example, with 40
         ' already stored and a lookup of 25, the stored value becomes 65, and the history records
         ' 65 with base 25.
         tempVal1 += winPMC.GetPriceModValue("Triple Thermo")
         winPMC.SetPriceModValue("Triple Thermo", tempVal1)
         ' The "+" marker matches the additive update above; the rule number and saved base let
         ' the history show which rule contributed how much.
         Me.AddPricingHistory("Triple Thermo", tempVal1, iUnit, -1, SubUnitTypes._Base_, -1, "+", 63834, tempSavedBase, False)
      End If

      ' Covers three-panel sliders whose visible operating-panel answer is "Center Panel Operating
      ' Left" or "Right" with visible triple glazing, using the OXO table and logging rule 72507.
      If winProps.iPType = ProductTypes.Slider3Panel_1StationaryBetweenTwoOperatingPanels AndAlso winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV4_Glass_GlazingMethodAnswer = "Triple - Sealed Unit" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.iPType = ProductTypes.Slider3Panel_1StationaryBetweenTwoOperatingPanels AndAlso winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV4_Glass_GlazingMethodAnswer = "Triple - Sealed Unit" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
         Dim tempSum As Single
         tempSum = winPMC.ContainingUnit.Width
         Dim tempVal1 As Single
         Dim tempRetCode As PricingReturnCodes

         tempVal1 = Me.DataAccess.LookupPricingDim("Slider Wide Sash Glass Option Triple OXO", "0", tempSum, 0, tempRetCode, Me.m_iPriceBookID)
         Dim tempSavedBase As Single = tempVal1
         tempVal1 += winPMC.GetPriceModValue("Triple Thermo")
         winPMC.SetPriceModValue("Triple Thermo", tempVal1)
         Me.AddPricingHistory("Triple Thermo", tempVal1, iUnit, -1, SubUnitTypes._Base_, -1, "+", 72507, tempSavedBase, False)
      End If

      ' Four-panel sliders with visible triple glazing use the Quad table. Together with the two
      ' blocks above, this gives one triple rule for each of Single, non-centre three-panel,
      ' centre three-panel and four-panel units.
      If winProps.iPType = ProductTypes.Slider4Panel AndAlso winProps.QV4_Glass_GlazingMethodAnswer = "Triple - Sealed Unit" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
         ' Rule 66215
         Dim tempSum As Single
         tempSum = winPMC.ContainingUnit.Width
         Dim tempVal1 As Single
         Dim tempRetCode As PricingReturnCodes

         tempVal1 = Me.DataAccess.LookupPricingDim("Slider Wide Sash Glass Option Triple Quad", "0", tempSum, 0, tempRetCode, Me.m_iPriceBookID)
         Dim tempSavedBase As Single = tempVal1
         tempVal1 += winPMC.GetPriceModValue("Triple Thermo")
         winPMC.SetPriceModValue("Triple Thermo", tempVal1)
         Me.AddPricingHistory("Triple Thermo", tempVal1, iUnit, -1, SubUnitTypes._Base_, -1, "+", 66215, tempSavedBase, False)
      End If

      ' Requires both visible laminated glazing and a visible "Low-E/Argon" glass type;
      ' three-panel sliders and Single units share the same table and rule number.
      If winProps.iPType = ProductTypes.Slider3Panel_1StationaryBetweenTwoOperatingPanels AndAlso winProps.QV4_Glass_GlazingMethodAnswer = "Laminated - Sealed Unit" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) AndAlso winProps.QV36_Glass_GlassTypeAnswer = "Low-E/Argon" AndAlso IsVisible(winProps.Q36_Glass_GlassType) OrElse winProps.iPType = ProductTypes.Single AndAlso winProps.QV4_Glass_GlazingMethodAnswer = "Laminated - Sealed Unit" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) AndAlso winProps.QV36_Glass_GlassTypeAnswer = "Low-E/Argon" AndAlso IsVisible(winProps.Q36_Glass_GlassType) Then
         Dim tempSum As Single
         tempSum = winPMC.ContainingUnit.Width
         Dim tempVal1 As Single
         Dim tempRetCode As PricingReturnCodes

         tempVal1 = Me.DataAccess.LookupPricingDim("Slider Wide Sash Glass Option Laminated", "0", tempSum, 0, tempRetCode, Me.m_iPriceBookID)
         Dim tempSavedBase As Single = tempVal1
         ' Like Triple Thermo, Laminated Glass accumulates onto any value already present rather
         ' than replacing it.
         tempVal1 += winPMC.GetPriceModValue("Laminated Glass")
         winPMC.SetPriceModValue("Laminated Glass", tempVal1)
         Me.AddPricingHistory("Laminated Glass", tempVal1, iUnit, -1, SubUnitTypes._Base_, -1, "+", 63835, tempSavedBase, False)

      End If

      ' Four-panel counterpart of the laminated rule, drawing from the Quad table and logged as
      ' rule 66216.
      If winProps.iPType = ProductTypes.Slider4Panel AndAlso winProps.QV4_Glass_GlazingMethodAnswer = "Laminated - Sealed Unit" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) AndAlso winProps.QV36_Glass_GlassTypeAnswer = "Low-E/Argon" AndAlso IsVisible(winProps.Q36_Glass_GlassType) Then
         Dim tempSum As Single
         tempSum = winPMC.ContainingUnit.Width
         Dim tempVal1 As Single
         Dim tempRetCode As PricingReturnCodes

         tempVal1 = Me.DataAccess.LookupPricingDim("Slider Wide Sash Glass Option Laminated Quad", "0", tempSum, 0, tempRetCode, Me.m_iPriceBookID)
         Dim tempSavedBase As Single = tempVal1
         tempVal1 += winPMC.GetPriceModValue("Laminated Glass")
         winPMC.SetPriceModValue("Laminated Glass", tempVal1)
         Me.AddPricingHistory("Laminated Glass", tempVal1, iUnit, -1, SubUnitTypes._Base_, -1, "+", 66216, tempSavedBase, False)
      End If

      ' Blinds rules test the glass-type answer without checking whether Q36 is visible.
      If winProps.iPType = ProductTypes.Single AndAlso winProps.QV36_Glass_GlassTypeAnswer = "Internal Blinds (Raise/Lower, TIlt)" Then
         Dim tempSum As Single
         tempSum = winPMC.ContainingUnit.Width
         Dim tempVal1 As Single
         Dim tempRetCode As PricingReturnCodes

         tempVal1 = Me.DataAccess.LookupPricingDim("Slider Wide Sash Glass Option Mini Blinds", "0", tempSum, 0, tempRetCode, Me.m_iPriceBookID)
         Dim tempSavedBase As Single = tempVal1
         ' Overwrites any existing "Internal Blinds" value instead of adding. For example, a
         ' previous 50 and a lookup of 30 leave 30, so the history's "=" entry shows the same
         ' value and base.
         winPMC.SetPriceModValue("Internal Blinds", tempVal1)
         Me.AddPricingHistory("Internal Blinds", tempVal1, iUnit, -1, SubUnitTypes._Base_, -1, "=", 63836, tempSavedBase, False)
      End If

      ' Three-panel sliders with a visible centre-operating answer of Left or Right take the 3L
      ' OXO blinds table.
      If winProps.iPType = ProductTypes.Slider3Panel_1StationaryBetweenTwoOperatingPanels AndAlso winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV36_Glass_GlassTypeAnswer = "Internal Blinds (Raise/Lower, TIlt)" OrElse winProps.iPType = ProductTypes.Slider3Panel_1StationaryBetweenTwoOperatingPanels AndAlso winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) AndAlso winProps.QV36_Glass_GlassTypeAnswer = "Internal Blinds (Raise/Lower, TIlt)" Then
         Dim tempSum As Single
         tempSum = winPMC.ContainingUnit.Width
         Dim tempVal1 As Single
         Dim tempRetCode As PricingReturnCodes

         tempVal1 = Me.DataAccess.LookupPricingDim("Slider Wide Sash Glass Option Mini Blinds 3L OXO", "0", tempSum, 0, tempRetCode, Me.m_iPriceBookID)
         Dim tempSavedBase As Single = tempVal1
         winPMC.SetPriceModValue("Internal Blinds", tempVal1)
         Me.AddPricingHistory("Internal Blinds", tempVal1, iUnit, -1, SubUnitTypes._Base_, -1, "=", 66709, tempSavedBase, False)
      End If

      ' The remaining three-panel sliders, whose operating-panel answer is neither centre option,
      ' take the XOOnOOX table. This test does not check Q32's visibility.
      If winProps.iPType = ProductTypes.Slider3Panel_1StationaryBetweenTwoOperatingPanels AndAlso winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso winProps.QV36_Glass_GlassTypeAnswer = "Internal Blinds (Raise/Lower, TIlt)" Then
         Dim tempSum As Single
         tempSum = winPMC.ContainingUnit.Width
         Dim tempVal1 As Single
         Dim tempRetCode As PricingReturnCodes

         tempVal1 = Me.DataAccess.LookupPricingDim("Slider Wide Sash Glass Mini Blinds 3L XOOnOOX", "0", tempSum, 0, tempRetCode, Me.m_iPriceBookID)
         Dim tempSavedBase As Single = tempVal1
         winPMC.SetPriceModValue("Internal Blinds", tempVal1)
         Me.AddPricingHistory("Internal Blinds", tempVal1, iUnit, -1, SubUnitTypes._Base_, -1, "=", 86145, tempSavedBase, False)
      End If

      ' Four-panel sliders with internal blinds use the Quad blinds table and overwrite the
      ' modifier.
      If winProps.iPType = ProductTypes.Slider4Panel AndAlso winProps.QV36_Glass_GlassTypeAnswer = "Internal Blinds (Raise/Lower, TIlt)" Then
         Dim tempSum As Single
         tempSum = winPMC.ContainingUnit.Width
         Dim tempVal1 As Single
         Dim tempRetCode As PricingReturnCodes

         tempVal1 = Me.DataAccess.LookupPricingDim("Slider Wide Sash Glass Option Mini Blinds Quad", "0", tempSum, 0, tempRetCode, Me.m_iPriceBookID)
         Dim tempSavedBase As Single = tempVal1
         winPMC.SetPriceModValue("Internal Blinds", tempVal1)
         Me.AddPricingHistory("Internal Blinds", tempVal1, iUnit, -1, SubUnitTypes._Base_, -1, "=", 86144, tempSavedBase, False)
      End If

      ' Either bronze answer, plain or with Low-E/Argon, triggers the same rule when Q36 is
      ' visible. Both answers yield one identical price for a given width.
      If winProps.iPType = ProductTypes.Single AndAlso winProps.QV36_Glass_GlassTypeAnswer = "Bronze" AndAlso IsVisible(winProps.Q36_Glass_GlassType) OrElse winProps.iPType = ProductTypes.Single AndAlso winProps.QV36_Glass_GlassTypeAnswer = "Bronze, Low-E/Argon" AndAlso IsVisible(winProps.Q36_Glass_GlassType) Then
         Dim tempSum As Single
         tempSum = winPMC.ContainingUnit.Width
         Dim tempVal1 As Single
         Dim tempRetCode As PricingReturnCodes

         ' The "dbl" table is shared with the Single-unit grey rule below; only the modifier name
         ' and rule number differ.
         tempVal1 = Me.DataAccess.LookupPricingDim("Slider Ren S2 Glass Bronze Grey dbl", "0", tempSum, 0, tempRetCode, Me.m_iPriceBookID)
         Dim tempSavedBase As Single = tempVal1
         winPMC.SetPriceModValue("Bronze Glass", tempVal1)
         Me.AddPricingHistory("Bronze Glass", tempVal1, iUnit, -1, SubUnitTypes._Base_, -1, "=", 63839, tempSavedBase, False)
      End If

      ' Three-panel sliders read the bronze/grey "triple" table and log rule 64811.
      If winProps.iPType = ProductTypes.Slider3Panel_1StationaryBetweenTwoOperatingPanels AndAlso winProps.QV36_Glass_GlassTypeAnswer = "Bronze" AndAlso IsVisible(winProps.Q36_Glass_GlassType) OrElse winProps.iPType = ProductTypes.Slider3Panel_1StationaryBetweenTwoOperatingPanels AndAlso winProps.QV36_Glass_GlassTypeAnswer = "Bronze, Low-E/Argon" AndAlso IsVisible(winProps.Q36_Glass_GlassType) Then
         Dim tempSum As Single
         tempSum = winPMC.ContainingUnit.Width
         Dim tempVal1 As Single
         Dim tempRetCode As PricingReturnCodes

         tempVal1 = Me.DataAccess.LookupPricingDim("Slider Ren S2 Glass Bronze Grey triple", "0", tempSum, 0, tempRetCode, Me.m_iPriceBookID)
         Dim tempSavedBase As Single = tempVal1
         winPMC.SetPriceModValue("Bronze Glass", tempVal1)
         Me.AddPricingHistory("Bronze Glass", tempVal1, iUnit, -1, SubUnitTypes._Base_, -1, "=", 64811, tempSavedBase, False)
      End If

      ' Four-panel sliders read the bronze/grey "Quad" table and log rule 64812.
      If winProps.iPType = ProductTypes.Slider4Panel AndAlso winProps.QV36_Glass_GlassTypeAnswer = "Bronze" AndAlso IsVisible(winProps.Q36_Glass_GlassType) OrElse winProps.iPType = ProductTypes.Slider4Panel AndAlso winProps.QV36_Glass_GlassTypeAnswer = "Bronze, Low-E/Argon" AndAlso IsVisible(winProps.Q36_Glass_GlassType) Then
         Dim tempSum As Single
         tempSum = winPMC.ContainingUnit.Width
         Dim tempVal1 As Single
         Dim tempRetCode As PricingReturnCodes

         tempVal1 = Me.DataAccess.LookupPricingDim("Slider Ren S2 Glass Bronze Grey Quad", "0", tempSum, 0, tempRetCode, Me.m_iPriceBookID)
         Dim tempSavedBase As Single = tempVal1
         winPMC.SetPriceModValue("Bronze Glass", tempVal1)
         Me.AddPricingHistory("Bronze Glass", tempVal1, iUnit, -1, SubUnitTypes._Base_, -1, "=", 64812, tempSavedBase, False)
      End If

      ' Grey rules accept either grey answer and, unlike the bronze rules, do not check Q36's
      ' visibility. They reuse the bronze tables but write to "Grey Glass".
      If winProps.iPType = ProductTypes.Single AndAlso winProps.QV36_Glass_GlassTypeAnswer = "Grey, Low-E/Argon" OrElse winProps.iPType = ProductTypes.Single AndAlso winProps.QV36_Glass_GlassTypeAnswer = "Grey" Then
         Dim tempSum As Single
         tempSum = winPMC.ContainingUnit.Width
         Dim tempVal1 As Single
         Dim tempRetCode As PricingReturnCodes

         ' Same lookup as the Single bronze rule, so a given width prices identically whether the
         ' glass is bronze or grey.
         tempVal1 = Me.DataAccess.LookupPricingDim("Slider Ren S2 Glass Bronze Grey dbl", "0", tempSum, 0, tempRetCode, Me.m_iPriceBookID)
         Dim tempSavedBase As Single = tempVal1
         winPMC.SetPriceModValue("Grey Glass", tempVal1)
         Me.AddPricingHistory("Grey Glass", tempVal1, iUnit, -1, SubUnitTypes._Base_, -1, "=", 63838, tempSavedBase, False)
      End If

      ' Three-panel grey counterpart, sharing the bronze "triple" table, logged as rule 66219.
      If winProps.iPType = ProductTypes.Slider3Panel_1StationaryBetweenTwoOperatingPanels AndAlso winProps.QV36_Glass_GlassTypeAnswer = "Grey, Low-E/Argon" OrElse winProps.iPType = ProductTypes.Slider3Panel_1StationaryBetweenTwoOperatingPanels AndAlso winProps.QV36_Glass_GlassTypeAnswer = "Grey" Then
         Dim tempSum As Single
         tempSum = winPMC.ContainingUnit.Width
         Dim tempVal1 As Single
         Dim tempRetCode As PricingReturnCodes

         tempVal1 = Me.DataAccess.LookupPricingDim("Slider Ren S2 Glass Bronze Grey triple", "0", tempSum, 0, tempRetCode, Me.m_iPriceBookID)
         Dim tempSavedBase As Single = tempVal1
         winPMC.SetPriceModValue("Grey Glass", tempVal1)
         Me.AddPricingHistory("Grey Glass", tempVal1, iUnit, -1, SubUnitTypes._Base_, -1, "=", 66219, tempSavedBase, False)
      End If

      ' Four-panel grey counterpart, sharing the bronze "Quad" table, logged as rule 66220.
      If winProps.iPType = ProductTypes.Slider4Panel AndAlso winProps.QV36_Glass_GlassTypeAnswer = "Grey, Low-E/Argon" OrElse winProps.iPType = ProductTypes.Slider4Panel AndAlso winProps.QV36_Glass_GlassTypeAnswer = "Grey" Then
         Dim tempSum As Single
         tempSum = winPMC.ContainingUnit.Width
         Dim tempVal1 As Single
         Dim tempRetCode As PricingReturnCodes

         tempVal1 = Me.DataAccess.LookupPricingDim("Slider Ren S2 Glass Bronze Grey Quad", "0", tempSum, 0, tempRetCode, Me.m_iPriceBookID)
         Dim tempSavedBase As Single = tempVal1
         winPMC.SetPriceModValue("Grey Glass", tempVal1)
         Me.AddPricingHistory("Grey Glass", tempVal1, iUnit, -1, SubUnitTypes._Base_, -1, "=", 66220, tempSavedBase, False)
      End If

      ' "LowE-PLUS" in any one of the three glass questions is enough, provided that question is
      ' visible. The check is not limited to a product type, unlike the rules above.
      If winProps.QV36_Glass_GlassTypeAnswer = "LowE-PLUS" AndAlso IsVisible(winProps.Q36_Glass_GlassType) OrElse winProps.QV10_Glass_InteriorPanelGlassTypeAnswer = "LowE-PLUS" AndAlso IsVisible(winProps.Q10_Glass_InteriorPanelGlassType) OrElse winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer = "LowE-PLUS" AndAlso IsVisible(winProps.Q9_Glass_ExteriorPanelGlassType) Then
         ' Runs after every block above has updated winPMC for this unit, so it sees the container
         ' in its final state from this method.
         GeneratePriceMods_PB7_R84711(wsProps, winProps, gaProps, winPMC, iUnit) ' Call R84711
      End If
   End Sub

#End Region

End Class
