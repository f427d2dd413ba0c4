' Prices the glass options of one window unit by running a fixed sequence of pricing rules that
' read the unit's question answers from winProps and write named price modifiers into winPMC. Each
' rule tests product type, series, answers and question visibility, gets an amount (a fixed
' number, or a lookup keyed on the unit's width and the price book), stores it under a modifier
' name and logs it with AddPricingHistory. Rules marked "=" replace a modifier's value, so a later
' match for the same name wins, while rules marked "+" add to whatever value the modifier already
' holds. The order therefore decides results, and the last step may hand off to
' GeneratePriceMods_PB9_R86055 with the same arguments.
Partial Public Class GeneratedScript_Pricing
       Inherits NonCS_Pricing

       ''' <summary>
       ''' Sets the Low E Argon Glass, Triple Thermo, Laminated Glass, Internal Blinds, Bronze
       ''' Glass, Grey Glass and Prime LowE Glass modifiers for unit iUnit. Only winProps, winPMC
       ''' and iUnit are read here; wsProps and gaProps are only passed on to
       ''' GeneratePriceMods_PB9_R86055. Each rule is self-contained: bRuleTrue is recomputed from
       ''' scratch before it is tested, and fBase and fOldPrice are reassigned before use, so rules
       ''' can be reordered only with care for the "=" and "+" interplay on shared modifier names.
       ''' </summary>
       <WeltaRia.JitInPKCachingAttribute()> _
       Private Sub GeneratePriceMods_PB9_R77195(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
           '================================================================
           'Pricebook 9 Pricing Rule: Slider Ren: Add price of low-E argon glass (SubUnit) Non-Standard
           Dim bRuleTrue As Boolean
           ' Receives the status of each LookupPricingDim call; the same variable is reused by
           ' every lookup in the method.
           Dim eReturnCode As WeltaRia.Data.PricingReturnCodes
           ' Holds the amount for the rule being applied, either a fixed value or a width-based
           ' lookup, and in "+" rules the lookup plus the modifier's existing value.
           Dim fBase As Single
           ' Amount passed to AddPricingHistory as the old price: in "=" rules it equals the new
           ' value, in "+" rules it is the looked-up increment before the existing value is added.
           Dim fOldPrice As Single
           'RULE: Always Applies
           'Always return true so we always perform these rules
           bRuleTrue = True
           ' Gives Low E Argon Glass a value of 0 up front, so a unit that matches none of the
           ' low-E rules below still ends with a recorded 0 rather than no entry from this method.
           If bRuleTrue Then
               'Calculation Action
               fBase = 0
               fOldPrice = fBase
               ' "=" semantics: the value replaces whatever the container held for this name; the
               ' matching low-E rules below overwrite it the same way.
               winPMC.SetPriceModValue("Low E Argon Glass", fBase)
               ' Records the change under rule 78614 with operator "="; every rule in this method
               ' logs against the Sash subunit with its own distinct rule number.
               AddPricingHistory("Low E Argon Glass", fBase, iUnit, -1, WeltaRia.SubUnitTypes.Sash, -1, "=", 78614, fOldPrice, False)
           End If
           'RULE: Slider Ren S2 - Low-E/Argon
           bRuleTrue = Not ((winProps.iPType <> WeltaRia.ProductTypes.renaissance_slider OrElse winProps.iSeriesID <> 5 OrElse String.IsNullOrEmpty(winProps.QV2_Glass_GlassTypeAnswer) OrElse winProps.QV2_Glass_GlassTypeAnswer.IndexOf("low-E", StringComparison.InvariantCultureIgnoreCase) < 0 OrElse Not IsVisible(winProps.Q2_Glass_GlassType)))
           ' The condition above matches a renaissance_slider in series 5 whose glass answer is
           ' non-empty, contains "low-E" in any letter case, and whose glass question is visible.
           ' IsNullOrEmpty is tested first so IndexOf is never called on an empty or Nothing
           ' answer.
           If bRuleTrue Then
               ' "V-Groove, Low-E/Argon" passes the case-insensitive substring test, so it must be
               ' excluded here by exact comparison; that answer then leaves the 0 from the first
               ' rule in place.
               bRuleTrue = Not ((winProps.QV2_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon"))
           End If
           ' Only reached for a matched S2 unit that is not V-Groove.
           If bRuleTrue Then
               'Calculation Action
               fBase = winPMC.ContainingUnit.Width
               ' The width replaces fBase as the lookup key, and the result becomes the amount;
               ' the lookup uses this object's m_iPriceBookID so a different price book gives a
               ' different table row.
               fBase = DataAccess.LookupPricingDim("Slider Ren S2 Glass Option Low E", "0", fBase, 0, eReturnCode, Me.m_iPriceBookID)
               fOldPrice = fBase
               ' Overwrites the 0 set by the first rule.
               winPMC.SetPriceModValue("Low E Argon Glass", fBase)
               AddPricingHistory("Low E Argon Glass", fBase, iUnit, -1, WeltaRia.SubUnitTypes.Sash, -1, "=", 78615, fOldPrice, False)
           End If
           'RULE: Slider Ren S3 - Low-E/Argon
           bRuleTrue = Not ((winProps.iPType <> WeltaRia.ProductTypes.renaissance_SliderTriple OrElse winProps.iSeriesID <> 5 OrElse ((winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" OrElse (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" OrElse (String.IsNullOrEmpty(winProps.QV2_Glass_GlassTypeAnswer) OrElse winProps.QV2_Glass_GlassTypeAnswer.IndexOf("low-E", StringComparison.InvariantCultureIgnoreCase) < 0))))))
           ' Matches a SliderTriple in series 5 whose operating panel answer is neither Center
           ' Panel Operating Left nor Right and whose glass answer contains "low-E". Unlike the S2
           ' rule, neither the glass question nor the operating panel question is checked for
           ' visibility.
           If bRuleTrue Then
               ' Same exact-match V-Groove exclusion as the S2 rule.
               bRuleTrue = Not ((winProps.QV2_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon"))
           End If
           If bRuleTrue Then
               'Calculation Action
               fBase = winPMC.ContainingUnit.Width
               ' Lookup uses the triple table with the same width key.
               fBase = DataAccess.LookupPricingDim("Slider Ren S2 Glass Option Low E triple", "0", fBase, 0, eReturnCode, Me.m_iPriceBookID)
               fOldPrice = fBase
               winPMC.SetPriceModValue("Low E Argon Glass", fBase)
               AddPricingHistory("Low E Argon Glass", fBase, iUnit, -1, WeltaRia.SubUnitTypes.Sash, -1, "=", 78616, fOldPrice, False)
           End If
           'RULE: Slider Ren S3 - Low-E/Argon
           bRuleTrue = Not ((winProps.iPType <> WeltaRia.ProductTypes.renaissance_SliderTriple OrElse winProps.iSeriesID <> 5 OrElse ((winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" OrElse Not IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) OrElse (String.IsNullOrEmpty(winProps.QV2_Glass_GlassTypeAnswer) OrElse winProps.QV2_Glass_GlassTypeAnswer.IndexOf("low-E", StringComparison.InvariantCultureIgnoreCase) < 0))))
           ' First branch of an either-or: SliderTriple, series 5, operating panel answer Center
           ' Panel Operating Left with that question visible, and a low-E glass answer. Both panel
           ' rules for S3 leave the Left and Right answers to this rule and others to the rule
           ' above.
           If bRuleTrue Then
               bRuleTrue = Not ((winProps.QV2_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon"))
           End If
           ' Tried only when the Left branch failed, for any reason including the V-Groove
           ' exclusion. Example: answer Center Panel Operating Right, visible, glass
           ' "Low-E/Argon": the Left branch fails on the panel answer, this branch passes and the
           ' OXO table is used.
           If Not (bRuleTrue) Then
               bRuleTrue = Not ((winProps.iPType <> WeltaRia.ProductTypes.renaissance_SliderTriple OrElse winProps.iSeriesID <> 5 OrElse ((winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" OrElse Not IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) OrElse (String.IsNullOrEmpty(winProps.QV2_Glass_GlassTypeAnswer) OrElse winProps.QV2_Glass_GlassTypeAnswer.IndexOf("low-E", StringComparison.InvariantCultureIgnoreCase) < 0))))
               If bRuleTrue Then
                   ' The V-Groove exclusion is applied again because this branch is evaluated
                   ' independently of the first.
                   bRuleTrue = Not ((winProps.QV2_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon"))
               End If
           End If
           If bRuleTrue Then
               'Calculation Action
               fBase = winPMC.ContainingUnit.Width
               ' Centre-panel units use their own table, distinct from the one used for other
               ' triple layouts.
               fBase = DataAccess.LookupPricingDim("Slider Ren S2 Glass Option Low E triple OXO", "0", fBase, 0, eReturnCode, Me.m_iPriceBookID)
               fOldPrice = fBase
               winPMC.SetPriceModValue("Low E Argon Glass", fBase)
               AddPricingHistory("Low E Argon Glass", fBase, iUnit, -1, WeltaRia.SubUnitTypes.Sash, -1, "=", 78617, fOldPrice, False)
           End If
           'RULE: Ren Q - Low-E/Argon
           bRuleTrue = Not ((winProps.iPType <> WeltaRia.ProductTypes.renaissance_quad_track OrElse winProps.iSeriesID <> 5 OrElse String.IsNullOrEmpty(winProps.QV2_Glass_GlassTypeAnswer) OrElse winProps.QV2_Glass_GlassTypeAnswer.IndexOf("low-E", StringComparison.InvariantCultureIgnoreCase) < 0 OrElse Not IsVisible(winProps.Q2_Glass_GlassType)))
           ' Matches a renaissance_quad_track in series 5 with a visible, non-empty glass answer
           ' containing "low-E", and again excludes the exact V-Groove answer.
           If bRuleTrue Then
               bRuleTrue = Not ((winProps.QV2_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon"))
           End If
           If bRuleTrue Then
               'Calculation Action
               fBase = winPMC.ContainingUnit.Width
               ' The quad lookup follows the same width-keyed pattern as the other low-E rules.
               fBase = DataAccess.LookupPricingDim("Slider Renaissance Glass Option V-Groove Quad", "0", fBase, 0, eReturnCode, Me.m_iPriceBookID)
               fOldPrice = fBase
               winPMC.SetPriceModValue("Low E Argon Glass", fBase)
               AddPricingHistory("Low E Argon Glass", fBase, iUnit, -1, WeltaRia.SubUnitTypes.Sash, -1, "=", 78618, fOldPrice, False)
           End If
           'For series AP, there is no price for low e glass built in.
           bRuleTrue = winProps.iSeriesID = 6
           ' Series 6 sets Low E Argon Glass to 0. The four lookup rules above all require series
           ' 5, so they never set a value that this would override; it records 0 again under rule
           ' 78619.
           If bRuleTrue Then
               'Calculation Action
               fBase = 0
               fOldPrice = fBase
               winPMC.SetPriceModValue("Low E Argon Glass", fBase)
               AddPricingHistory("Low E Argon Glass", fBase, iUnit, -1, WeltaRia.SubUnitTypes.Sash, -1, "=", 78619, fOldPrice, False)
           End If
           'RULE: Slider Ren S2 - Low-E/Argon - Triple Thermal
           bRuleTrue = Not ((winProps.iPType <> WeltaRia.ProductTypes.renaissance_slider OrElse (winProps.QV4_Glass_GlazingMethodAnswer <> "Triple - Sealed Unit" OrElse Not IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse (winProps.QV2_Glass_GlassTypeAnswer <> "Low-E/Argon" OrElse Not IsVisible(winProps.Q2_Glass_GlassType))))
           ' Matches a renaissance_slider whose glazing method is "Triple - Sealed Unit" and glass
           ' answer is exactly "Low-E/Argon", both questions visible. There is no series test
           ' here, and the glass answer is an exact match rather than the substring test used
           ' above.
           If bRuleTrue Then
               'Calculation Action
               fBase = winPMC.ContainingUnit.Width
               fBase = DataAccess.LookupPricingDim("Slider Wide Sash Glass Option Triple dbldoor", "0", fBase, 0, eReturnCode, Me.m_iPriceBookID)
               fOldPrice = fBase
               ' Adds onto the existing Triple Thermo value instead of replacing it. Example:
               ' lookup 40 and existing 10 gives 50; the history records 50 as the new value and
               ' 40 as fOldPrice.
               fBase = (fBase + winPMC.GetPriceModValue("Triple Thermo"))
               winPMC.SetPriceModValue("Triple Thermo", fBase)
               ' Logged with operator "+" to mark the accumulation.
               AddPricingHistory("Triple Thermo", fBase, iUnit, -1, WeltaRia.SubUnitTypes.Sash, -1, "+", 77954, fOldPrice, False)
           End If
           'RULE: Slider Ren S3 - Low-E/Argon - Triple Thermal
           bRuleTrue = Not ((winProps.iPType <> WeltaRia.ProductTypes.renaissance_SliderTriple OrElse (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" OrElse Not IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) OrElse (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" OrElse Not IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) OrElse (winProps.QV4_Glass_GlazingMethodAnswer <> "Triple - Sealed Unit" OrElse Not IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse (winProps.QV2_Glass_GlassTypeAnswer <> "Low-E/Argon" OrElse Not IsVisible(winProps.Q2_Glass_GlassType))))
           ' XOX case for SliderTriple: each panel disqualifier is "answer equals X or question
           ' hidden", so the rule needs the operating panel question visible and its answer to be
           ' neither Center Panel Operating Left nor Right; a hidden panel question excludes the
           ' unit.
           If bRuleTrue Then
               'Calculation Action
               fBase = winPMC.ContainingUnit.Width
               fBase = DataAccess.LookupPricingDim("Slider Wide Sash Glass Option Triple XOX", "0", fBase, 0, eReturnCode, Me.m_iPriceBookID)
               fOldPrice = fBase
               ' Same additive pattern as the S2 triple rule.
               fBase = (fBase + winPMC.GetPriceModValue("Triple Thermo"))
               winPMC.SetPriceModValue("Triple Thermo", fBase)
               AddPricingHistory("Triple Thermo", fBase, iUnit, -1, WeltaRia.SubUnitTypes.Sash, -1, "+", 79405, fOldPrice, False)
           End If
           'RULE: Slider Ren S3 - Low-E/Argon - Triple Thermal
           bRuleTrue = Not ((winProps.iPType <> WeltaRia.ProductTypes.renaissance_SliderTriple OrElse (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" OrElse Not IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) OrElse (winProps.QV4_Glass_GlazingMethodAnswer <> "Triple - Sealed Unit" OrElse Not IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse (winProps.QV2_Glass_GlassTypeAnswer <> "Low-E/Argon" OrElse Not IsVisible(winProps.Q2_Glass_GlassType))))
           ' OXO case: the first test requires a visible Left answer; when it fails this one tries
           ' a visible Right answer with the same glazing and glass tests.
           If Not (bRuleTrue) Then
               bRuleTrue = Not ((winProps.iPType <> WeltaRia.ProductTypes.renaissance_SliderTriple OrElse (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" OrElse Not IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) OrElse (winProps.QV4_Glass_GlazingMethodAnswer <> "Triple - Sealed Unit" OrElse Not IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse (winProps.QV2_Glass_GlassTypeAnswer <> "Low-E/Argon" OrElse Not IsVisible(winProps.Q2_Glass_GlassType))))
           End If
           If bRuleTrue Then
               'Calculation Action
               fBase = winPMC.ContainingUnit.Width
               fBase = DataAccess.LookupPricingDim("Slider Wide Sash Glass Option Triple OXO", "0", fBase, 0, eReturnCode, Me.m_iPriceBookID)
               fOldPrice = fBase
               ' Adds onto Triple Thermo in the same way as the rules above.
               fBase = (fBase + winPMC.GetPriceModValue("Triple Thermo"))
               winPMC.SetPriceModValue("Triple Thermo", fBase)
               AddPricingHistory("Triple Thermo", fBase, iUnit, -1, WeltaRia.SubUnitTypes.Sash, -1, "+", 77955, fOldPrice, False)
           End If
           'RULE: Slider Ren Q - Low-E/Argon - Triple Thermal
           bRuleTrue = Not ((winProps.iPType <> WeltaRia.ProductTypes.renaissance_quad_track OrElse (winProps.QV4_Glass_GlazingMethodAnswer <> "Triple - Sealed Unit" OrElse Not IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse (winProps.QV2_Glass_GlassTypeAnswer <> "Low-E/Argon" OrElse Not IsVisible(winProps.Q2_Glass_GlassType))))
           ' Quad-track version of the triple thermal rule, with the same visibility and
           ' exact-answer tests and no series check.
           If bRuleTrue Then
               'Calculation Action
               fBase = winPMC.ContainingUnit.Width
               fBase = DataAccess.LookupPricingDim("Slider Wide Sash Glass Option Triple Quad", "0", fBase, 0, eReturnCode, Me.m_iPriceBookID)
               fOldPrice = fBase
               ' Adds onto Triple Thermo like the other triple thermal rules.
               fBase = (fBase + winPMC.GetPriceModValue("Triple Thermo"))
               winPMC.SetPriceModValue("Triple Thermo", fBase)
               AddPricingHistory("Triple Thermo", fBase, iUnit, -1, WeltaRia.SubUnitTypes.Sash, -1, "+", 77956, fOldPrice, False)
           End If
           'RULE: Triple Thermal - Custom
           bRuleTrue = Not ((winProps.QV4_Glass_GlazingMethodAnswer <> "Triple - Sealed Unit" OrElse Not IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse (winProps.QV2_Glass_GlassTypeAnswer <> "Custom" OrElse Not IsVisible(winProps.Q2_Glass_GlassType)))
           ' Applies to any product type: glazing "Triple - Sealed Unit" and glass "Custom", both
           ' questions visible.
           If bRuleTrue Then
               'Calculation Action
               fBase = 0
               ' 0 plus 999999 gives 999999.
               fBase = (fBase + 999999)
               ' fOldPrice is taken after the addition, so old and new price both record 999999.
               fOldPrice = fBase
               ' "=" replaces anything the additive Triple Thermo rules above contributed.
               winPMC.SetPriceModValue("Triple Thermo", fBase)
               AddPricingHistory("Triple Thermo", fBase, iUnit, -1, WeltaRia.SubUnitTypes.Sash, -1, "=", 83528, fOldPrice, False)
           End If
           'RULE: Slider Ren S2 - Low-E/Argon - Laminated Dbl
           bRuleTrue = Not ((winProps.iPType <> WeltaRia.ProductTypes.renaissance_slider OrElse (winProps.QV4_Glass_GlazingMethodAnswer <> "Laminated - Sealed Unit" OrElse Not IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse (winProps.QV2_Glass_GlassTypeAnswer <> "Low-E/Argon" OrElse Not IsVisible(winProps.Q2_Glass_GlassType))))
           ' Laminated counterpart of the triple thermal rules: renaissance_slider, glazing
           ' "Laminated - Sealed Unit", glass exactly "Low-E/Argon", both questions visible; the
           ' amount is added to Laminated Glass.
           If bRuleTrue Then
               'Calculation Action
               fBase = winPMC.ContainingUnit.Width
               fBase = DataAccess.LookupPricingDim("Slider Wide Sash Glass Option Laminated Dbl", "0", fBase, 0, eReturnCode, Me.m_iPriceBookID)
               fOldPrice = fBase
               ' Accumulates onto Laminated Glass in the same way as Triple Thermo above.
               fBase = (fBase + winPMC.GetPriceModValue("Laminated Glass"))
               winPMC.SetPriceModValue("Laminated Glass", fBase)
               AddPricingHistory("Laminated Glass", fBase, iUnit, -1, WeltaRia.SubUnitTypes.Sash, -1, "+", 77957, fOldPrice, False)
           End If
           'RULE: Slider Ren S3 - Low-E/Argon - Laminated Triple
           bRuleTrue = Not ((winProps.iPType <> WeltaRia.ProductTypes.renaissance_SliderTriple OrElse (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" OrElse Not IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) OrElse (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" OrElse Not IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) OrElse (winProps.QV4_Glass_GlazingMethodAnswer <> "Laminated - Sealed Unit" OrElse Not IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse (winProps.QV2_Glass_GlassTypeAnswer <> "Low-E/Argon" OrElse Not IsVisible(winProps.Q2_Glass_GlassType))))
           ' XOX laminated case: operating panel question must be visible with an answer other
           ' than Center Panel Operating Right or Left.
           If bRuleTrue Then
               'Calculation Action
               fBase = winPMC.ContainingUnit.Width
               fBase = DataAccess.LookupPricingDim("Slider Wide Sash Glass Option Laminated Triple XOX", "0", fBase, 0, eReturnCode, Me.m_iPriceBookID)
               fOldPrice = fBase
               ' Adds onto Laminated Glass like the S2 laminated rule.
               fBase = (fBase + winPMC.GetPriceModValue("Laminated Glass"))
               winPMC.SetPriceModValue("Laminated Glass", fBase)
               AddPricingHistory("Laminated Glass", fBase, iUnit, -1, WeltaRia.SubUnitTypes.Sash, -1, "+", 79401, fOldPrice, False)
           End If
           'RULE: Slider Ren S3 - Low-E/Argon - Laminated Triple
           bRuleTrue = Not ((winProps.iPType <> WeltaRia.ProductTypes.renaissance_SliderTriple OrElse (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" OrElse Not IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) OrElse (winProps.QV4_Glass_GlazingMethodAnswer <> "Laminated - Sealed Unit" OrElse Not IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse (winProps.QV2_Glass_GlassTypeAnswer <> "Low-E/Argon" OrElse Not IsVisible(winProps.Q2_Glass_GlassType))))
           ' OXO laminated case checks a visible Right answer first and falls back to a visible
           ' Left answer, with identical glazing and glass tests in both branches.
           If Not (bRuleTrue) Then
               bRuleTrue = Not ((winProps.iPType <> WeltaRia.ProductTypes.renaissance_SliderTriple OrElse (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" OrElse Not IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) OrElse (winProps.QV4_Glass_GlazingMethodAnswer <> "Laminated - Sealed Unit" OrElse Not IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse (winProps.QV2_Glass_GlassTypeAnswer <> "Low-E/Argon" OrElse Not IsVisible(winProps.Q2_Glass_GlassType))))
           End If
           If bRuleTrue Then
               'Calculation Action
               fBase = winPMC.ContainingUnit.Width
               fBase = DataAccess.LookupPricingDim("Slider Wide Sash Glass Option Laminated Triple OXO", "0", fBase, 0, eReturnCode, Me.m_iPriceBookID)
               fOldPrice = fBase
               ' Adds onto Laminated Glass like the other laminated rules.
               fBase = (fBase + winPMC.GetPriceModValue("Laminated Glass"))
               winPMC.SetPriceModValue("Laminated Glass", fBase)
               AddPricingHistory("Laminated Glass", fBase, iUnit, -1, WeltaRia.SubUnitTypes.Sash, -1, "+", 79402, fOldPrice, False)
           End If
           'RULE: Slider Ren Q - Low-E/Argon - Laminated Quad
           bRuleTrue = Not ((winProps.iPType <> WeltaRia.ProductTypes.renaissance_quad_track OrElse (winProps.QV4_Glass_GlazingMethodAnswer <> "Laminated - Sealed Unit" OrElse Not IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse (winProps.QV2_Glass_GlassTypeAnswer <> "Low-E/Argon" OrElse Not IsVisible(winProps.Q2_Glass_GlassType))))
           ' Quad-track laminated rule with the same tests and additive update.
           If bRuleTrue Then
               'Calculation Action
               fBase = winPMC.ContainingUnit.Width
               fBase = DataAccess.LookupPricingDim("Slider Wide Sash Glass Option Laminated Quad", "0", fBase, 0, eReturnCode, Me.m_iPriceBookID)
               fOldPrice = fBase
               ' Adds onto Laminated Glass like the other laminated rules.
               fBase = (fBase + winPMC.GetPriceModValue("Laminated Glass"))
               winPMC.SetPriceModValue("Laminated Glass", fBase)
               AddPricingHistory("Laminated Glass", fBase, iUnit, -1, WeltaRia.SubUnitTypes.Sash, -1, "+", 77958, fOldPrice, False)
           End If
           'RULE: Slider Ren S2 - Mini Blinds 3L
           bRuleTrue = Not ((winProps.iPType <> WeltaRia.ProductTypes.renaissance_slider OrElse winProps.QV2_Glass_GlassTypeAnswer <> "Internal Blinds (Raise/Lower, TIlt)"))
           ' Matches a renaissance_slider whose glass answer equals "Internal Blinds (Raise/Lower,
           ' TIlt)" exactly, capitalization included; there is no series or visibility test.
           If bRuleTrue Then
               'Calculation Action
               fBase = winPMC.ContainingUnit.Width
               fBase = DataAccess.LookupPricingDim("Slider Wide Sash Glass Option Mini Blinds", "0", fBase, 0, eReturnCode, Me.m_iPriceBookID)
               fOldPrice = fBase
               ' "=" replaces any previous Internal Blinds value.
               winPMC.SetPriceModValue("Internal Blinds", fBase)
               AddPricingHistory("Internal Blinds", fBase, iUnit, -1, WeltaRia.SubUnitTypes.Sash, -1, "=", 78620, fOldPrice, False)
           End If
           'RULE: Slider Ren S3 - Mini Blinds 3L - ORO
           bRuleTrue = Not ((winProps.iPType <> WeltaRia.ProductTypes.renaissance_SliderTriple OrElse (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" OrElse Not IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) OrElse winProps.QV2_Glass_GlassTypeAnswer <> "Internal Blinds (Raise/Lower, TIlt)"))
           ' ORO case: visible Center Panel Operating Left, or else visible Center Panel Operating
           ' Right, together with the blinds answer.
           If Not (bRuleTrue) Then
               bRuleTrue = Not ((winProps.iPType <> WeltaRia.ProductTypes.renaissance_SliderTriple OrElse (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" OrElse Not IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) OrElse winProps.QV2_Glass_GlassTypeAnswer <> "Internal Blinds (Raise/Lower, TIlt)"))
           End If
           ' Either panel branch from the two tests above leads to the same OXO blinds table.
           If bRuleTrue Then
               'Calculation Action
               fBase = winPMC.ContainingUnit.Width
               fBase = DataAccess.LookupPricingDim("Slider Wide Sash Glass Option Mini Blinds 3L OXO", "0", fBase, 0, eReturnCode, Me.m_iPriceBookID)
               fOldPrice = fBase
               winPMC.SetPriceModValue("Internal Blinds", fBase)
               AddPricingHistory("Internal Blinds", fBase, iUnit, -1, WeltaRia.SubUnitTypes.Sash, -1, "=", 78621, fOldPrice, False)
           End If
           'RULE: Slider Ren S3 - Mini Blinds 3L - XOOnOOX
           bRuleTrue = Not ((winProps.iPType <> WeltaRia.ProductTypes.renaissance_SliderTriple OrElse (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" OrElse (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" OrElse winProps.QV2_Glass_GlassTypeAnswer <> "Internal Blinds (Raise/Lower, TIlt)"))))
           ' Other layout: panel answer neither Left nor Right, with no visibility check on the
           ' panel question, so a hidden panel question with some other answer also matches here.
           If bRuleTrue Then
               'Calculation Action
               fBase = winPMC.ContainingUnit.Width
               ' Width-keyed lookup for the other layout.
               fBase = DataAccess.LookupPricingDim("Slider Wide Sash Glass Mini Blinds 3L XOOnOOX", "0", fBase, 0, eReturnCode, Me.m_iPriceBookID)
               fOldPrice = fBase
               winPMC.SetPriceModValue("Internal Blinds", fBase)
               AddPricingHistory("Internal Blinds", fBase, iUnit, -1, WeltaRia.SubUnitTypes.Sash, -1, "=", 78622, fOldPrice, False)
           End If
           'RULE: Slider Ren Q - Mini Blinds
           bRuleTrue = Not ((winProps.iPType <> WeltaRia.ProductTypes.renaissance_quad_track OrElse winProps.QV2_Glass_GlassTypeAnswer <> "Internal Blinds (Raise/Lower, TIlt)"))
           ' Quad-track blinds rule with the exact blinds answer and no visibility check.
           If bRuleTrue Then
               'Calculation Action
               fBase = winPMC.ContainingUnit.Width
               fBase = DataAccess.LookupPricingDim("Slider Wide Sash Glass Option Mini Blinds Quad", "0", fBase, 0, eReturnCode, Me.m_iPriceBookID)
               fOldPrice = fBase
               winPMC.SetPriceModValue("Internal Blinds", fBase)
               AddPricingHistory("Internal Blinds", fBase, iUnit, -1, WeltaRia.SubUnitTypes.Sash, -1, "=", 78623, fOldPrice, False)
           End If
           'RULE: Ren S2 - Bronze
           bRuleTrue = Not ((winProps.iPType <> WeltaRia.ProductTypes.renaissance_slider OrElse winProps.QV2_Glass_GlassTypeAnswer <> "Bronze" OrElse Not IsVisible(winProps.Q2_Glass_GlassType)))
           ' Either "Bronze" or "Bronze, Low-E/Argon" matches, each requiring the glass question
           ' visible; the second test runs only when the first fails.
           If Not (bRuleTrue) Then
               bRuleTrue = Not ((winProps.iPType <> WeltaRia.ProductTypes.renaissance_slider OrElse winProps.QV2_Glass_GlassTypeAnswer <> "Bronze, Low-E/Argon" OrElse Not IsVisible(winProps.Q2_Glass_GlassType)))
           End If
           If bRuleTrue Then
               'Calculation Action
               fBase = winPMC.ContainingUnit.Width
               ' The Bronze Grey double table is shared with the S2 Grey rule below, so Bronze and
               ' Grey glass on the same product type and width get the same amount.
               fBase = DataAccess.LookupPricingDim("Slider Ren S2 Glass Bronze Grey dbl", "0", fBase, 0, eReturnCode, Me.m_iPriceBookID)
               fOldPrice = fBase
               winPMC.SetPriceModValue("Bronze Glass", fBase)
               AddPricingHistory("Bronze Glass", fBase, iUnit, -1, WeltaRia.SubUnitTypes.Sash, -1, "=", 78624, fOldPrice, False)
           End If
           'RULE: Ren S3 - Bronze
           bRuleTrue = Not ((winProps.iPType <> WeltaRia.ProductTypes.renaissance_SliderTriple OrElse winProps.QV2_Glass_GlassTypeAnswer <> "Bronze" OrElse Not IsVisible(winProps.Q2_Glass_GlassType)))
           ' SliderTriple version of the bronze either-or test.
           If Not (bRuleTrue) Then
               bRuleTrue = Not ((winProps.iPType <> WeltaRia.ProductTypes.renaissance_SliderTriple OrElse winProps.QV2_Glass_GlassTypeAnswer <> "Bronze, Low-E/Argon" OrElse Not IsVisible(winProps.Q2_Glass_GlassType)))
           End If
           If bRuleTrue Then
               'Calculation Action
               fBase = winPMC.ContainingUnit.Width
               ' Shares the Bronze Grey triple table with the S3 Grey rule below.
               fBase = DataAccess.LookupPricingDim("Slider Ren S2 Glass Bronze Grey triple", "0", fBase, 0, eReturnCode, Me.m_iPriceBookID)
               fOldPrice = fBase
               winPMC.SetPriceModValue("Bronze Glass", fBase)
               AddPricingHistory("Bronze Glass", fBase, iUnit, -1, WeltaRia.SubUnitTypes.Sash, -1, "=", 78625, fOldPrice, False)
           End If
           'RULE: Ren Q - Bronze
           bRuleTrue = Not ((winProps.iPType <> WeltaRia.ProductTypes.renaissance_quad_track OrElse winProps.QV2_Glass_GlassTypeAnswer <> "Bronze" OrElse Not IsVisible(winProps.Q2_Glass_GlassType)))
           ' Quad-track version of the bronze test.
           If Not (bRuleTrue) Then
               bRuleTrue = Not ((winProps.iPType <> WeltaRia.ProductTypes.renaissance_quad_track OrElse winProps.QV2_Glass_GlassTypeAnswer <> "Bronze, Low-E/Argon" OrElse Not IsVisible(winProps.Q2_Glass_GlassType)))
           End If
           If bRuleTrue Then
               'Calculation Action
               fBase = winPMC.ContainingUnit.Width
               ' Shares the Bronze Grey Quad table with the Ren Q Grey rule below.
               fBase = DataAccess.LookupPricingDim("Slider Ren S2 Glass Bronze Grey Quad", "0", fBase, 0, eReturnCode, Me.m_iPriceBookID)
               fOldPrice = fBase
               winPMC.SetPriceModValue("Bronze Glass", fBase)
               AddPricingHistory("Bronze Glass", fBase, iUnit, -1, WeltaRia.SubUnitTypes.Sash, -1, "=", 78626, fOldPrice, False)
           End If
           'RULE: Ren S2 - Grey
           bRuleTrue = Not ((winProps.iPType <> WeltaRia.ProductTypes.renaissance_slider OrElse winProps.QV2_Glass_GlassTypeAnswer <> "Grey, Low-E/Argon"))
           ' Grey tests "Grey, Low-E/Argon" then "Grey"; unlike the bronze rules there is no
           ' visibility check on the glass question.
           If Not (bRuleTrue) Then
               bRuleTrue = Not ((winProps.iPType <> WeltaRia.ProductTypes.renaissance_slider OrElse winProps.QV2_Glass_GlassTypeAnswer <> "Grey"))
           End If
           If bRuleTrue Then
               'Calculation Action
               fBase = winPMC.ContainingUnit.Width
               ' Same table as the S2 bronze rule, but the result goes to the Grey Glass modifier.
               fBase = DataAccess.LookupPricingDim("Slider Ren S2 Glass Bronze Grey dbl", "0", fBase, 0, eReturnCode, Me.m_iPriceBookID)
               fOldPrice = fBase
               winPMC.SetPriceModValue("Grey Glass", fBase)
               AddPricingHistory("Grey Glass", fBase, iUnit, -1, WeltaRia.SubUnitTypes.Sash, -1, "=", 78627, fOldPrice, False)
           End If
           'RULE: Ren S3 - Grey
           bRuleTrue = Not ((winProps.iPType <> WeltaRia.ProductTypes.renaissance_SliderTriple OrElse winProps.QV2_Glass_GlassTypeAnswer <> "Grey, Low-E/Argon"))
           ' SliderTriple version of the grey test.
           If Not (bRuleTrue) Then
               bRuleTrue = Not ((winProps.iPType <> WeltaRia.ProductTypes.renaissance_SliderTriple OrElse winProps.QV2_Glass_GlassTypeAnswer <> "Grey"))
           End If
           If bRuleTrue Then
               'Calculation Action
               fBase = winPMC.ContainingUnit.Width
               ' Same triple table as the S3 bronze rule, stored under Grey Glass.
               fBase = DataAccess.LookupPricingDim("Slider Ren S2 Glass Bronze Grey triple", "0", fBase, 0, eReturnCode, Me.m_iPriceBookID)
               fOldPrice = fBase
               winPMC.SetPriceModValue("Grey Glass", fBase)
               AddPricingHistory("Grey Glass", fBase, iUnit, -1, WeltaRia.SubUnitTypes.Sash, -1, "=", 78628, fOldPrice, False)
           End If
           'RULE: Ren Q - Grey
           bRuleTrue = Not ((winProps.iPType <> WeltaRia.ProductTypes.renaissance_quad_track OrElse winProps.QV2_Glass_GlassTypeAnswer <> "Grey, Low-E/Argon"))
           ' Quad-track version of the grey test.
           If Not (bRuleTrue) Then
               bRuleTrue = Not ((winProps.iPType <> WeltaRia.ProductTypes.renaissance_quad_track OrElse winProps.QV2_Glass_GlassTypeAnswer <> "Grey"))
           End If
           If bRuleTrue Then
               'Calculation Action
               fBase = winPMC.ContainingUnit.Width
               ' Same quad table as the Ren Q bronze rule, stored under Grey Glass.
               fBase = DataAccess.LookupPricingDim("Slider Ren S2 Glass Bronze Grey Quad", "0", fBase, 0, eReturnCode, Me.m_iPriceBookID)
               fOldPrice = fBase
               winPMC.SetPriceModValue("Grey Glass", fBase)
               AddPricingHistory("Grey Glass", fBase, iUnit, -1, WeltaRia.SubUnitTypes.Sash, -1, "=", 78629, fOldPrice, False)
           End If
           'RULE: Always Applies
           bRuleTrue = True
           ' Prime LowE Glass is always set to 999999 first, so that value stays in place whenever
           ' the LowE-PLUS check below finds no match.
           If bRuleTrue Then
               'Calculation Action
               fBase = 0
               fBase = (fBase + 999999)
               fOldPrice = fBase
               winPMC.SetPriceModValue("Prime LowE Glass", fBase)
               AddPricingHistory("Prime LowE Glass", fBase, iUnit, -1, WeltaRia.SubUnitTypes.Sash, -1, "=", 90383, fOldPrice, False)
           End If
           'RULE: Primeline Glass
           bRuleTrue = Not ((winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer <> "LowE-PLUS" OrElse Not IsVisible(winProps.Q7_Glass_ExteriorPanelGlassType)))
           ' Three alternatives, each needing its answer to equal "LowE-PLUS" exactly and its
           ' question visible: exterior panel glass, then interior panel glass, then the main
           ' glass type; later tests run only while no match has been found.
           If Not (bRuleTrue) Then
               bRuleTrue = Not ((winProps.QV8_Glass_InteriorPanelGlassTypeAnswer <> "LowE-PLUS" OrElse Not IsVisible(winProps.Q8_Glass_InteriorPanelGlassType)))
           End If
           If Not (bRuleTrue) Then
               bRuleTrue = Not ((winProps.QV2_Glass_GlassTypeAnswer <> "LowE-PLUS" OrElse Not IsVisible(winProps.Q2_Glass_GlassType)))
           End If
           If bRuleTrue Then
               ' Runs with the same five arguments, after Prime LowE Glass already holds 999999,
               ' and only when one of the three LowE-PLUS answers matched.
               GeneratePriceMods_PB9_R86055(wsProps, winProps, gaProps, winPMC, iUnit)
           End If
       End Sub
   End Class
