' Generated pricing rules that compute per-window staining price modifiers and record each change
' in the pricing history. GeneratePriceMods_PB1_R76998 builds two named values, "Staining - Slab"
' and "Staining - Glass Moulding", in the window's PriceModContainer. For each value it first sets
' a base amount, then adds or subtracts fixed amounts, then multiplies by per-product-type
' factors, so the order of the blocks decides the final number. Custom width conditions are
' evaluated lazily and cached on the WindowInfo_PB1 object through paired CF_ and CFNotSet_
' fields. GeneratePriceMods_PB1_R76999 is a gate that calls GeneratePriceMods_PB1_R77000 only for
' windows with a visible stain answer other than "Unanswered" and "No".
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Generated Pricing Code"

    ''' <summary>
    ''' Each rule below computes an amount, writes it with SetPriceModValue, and then calls
    ''' AddPricingHistory. That call receives the resulting value, the unit index, an operator
    ''' symbol ("=", "-", "+" or "x"), a rule number, and the raw operand. Later rules read the
    ''' value back with GetPriceModValue, so moving a block changes the result.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB1_R76998(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

		' bApply is reused as the gate for every conditional rule. Each rule fully recomputes it
		' before testing it, so no rule inherits a previous rule's outcome.
		Dim bApply As Boolean

		' Net gate for the 445 base: the unit has neither slab width condition, and it is either a
		' non-VerticalDuctStackCompositeCasing type or a VerticalDuctStackCompositeCasing with a
		' visible "Steel Sidelite" answer.
		bApply = winProps.iPType = ProductTypes.VerticalDuctStackCompositeCasing AndAlso winProps.QV11_UnitType_DirectSetSideliteOptionsAnswer = "Steel Sidelite" AndAlso IsVisible(winProps.Q11_UnitType_DirectSetSideliteOptions)
		If bApply Then
			' The custom condition is evaluated at most once per window. After the first call its
			' result is stored in CF_IsSlabCallWidth12 and the NotSet flag is cleared, so every
			' later rule reuses the cached value. Clearing the flag before the result is stored
			' would make later reads return a stale default.
			If winProps.CFNotSet_IsSlabCallWidth12 Then
				winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsSlabCallWidth12 = False
			End If
			bApply = Not winProps.CF_IsSlabCallWidth12
		End If
		If bApply Then
			' Reached only when width 12 is false; the width-14 condition is cached the same way.
			If winProps.CFNotSet_IsSlabCallWidth14 Then
				winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsSlabCallWidth14 = False
			End If
			bApply = Not winProps.CF_IsSlabCallWidth14
		End If
		' Fallback for units that failed the first path. For a VerticalDuctStackCompositeCasing
		' the type test here is false, so the fallback only lets other product types through.
		' Those types still need both width conditions to be false.
		If Not bApply Then
			bApply = winProps.iPType <> ProductTypes.VerticalDuctStackCompositeCasing
			If bApply Then
				If winProps.CFNotSet_IsSlabCallWidth12 Then
					winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsSlabCallWidth12 = False
				End If
				bApply = Not winProps.CF_IsSlabCallWidth12
			End If
			If bApply Then
				If winProps.CFNotSet_IsSlabCallWidth14 Then
					winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsSlabCallWidth14 = False
				End If
				bApply = Not winProps.CF_IsSlabCallWidth14
			End If
		End If
		If bApply Then
			Dim fNewPriceModValue As Single
			Dim fPercentOff As Single

			'Specific PriceMods
			'Base Price	There is a base fixed price of $445.00 per window.
			fNewPriceModValue = 0
			fNewPriceModValue += 445
			' fPercentOff keeps the raw operand (here 445) so the history entry records both the
			' operand and the resulting value.
			fPercentOff = fNewPriceModValue
			' An "=" rule replaces whatever slab value the container held before this point.
			winPMC.SetPriceModValue("Staining - Slab", fNewPriceModValue)
			'Customer Code Description: Base Price
			AddPricingHistory("Staining - Slab", fNewPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 77002, fPercentOff, False)

		End If

		' Same gate as the 445 base, plus a visible stain answer other than "Unanswered", "No",
		' "Yes (Interior and Exterior)" and "Yes (Interior and Exterior different)". Because the
		' extra terms only narrow the gate, this credit fires only on units that also received the
		' 445 base.
		bApply = winProps.iPType = ProductTypes.VerticalDuctStackCompositeCasing AndAlso winProps.QV11_UnitType_DirectSetSideliteOptionsAnswer = "Steel Sidelite" AndAlso IsVisible(winProps.Q11_UnitType_DirectSetSideliteOptions) AndAlso winProps.QV135_ColorFinish_StainAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q135_ColorFinish_Stain) AndAlso winProps.QV135_ColorFinish_StainAnswer <> "No" AndAlso IsVisible(winProps.Q135_ColorFinish_Stain) AndAlso winProps.QV135_ColorFinish_StainAnswer <> "Yes (Interior and Exterior)" AndAlso IsVisible(winProps.Q135_ColorFinish_Stain) AndAlso winProps.QV135_ColorFinish_StainAnswer <> "Yes (Interior and Exterior different)" AndAlso IsVisible(winProps.Q135_ColorFinish_Stain)
		If bApply Then
			' The width results cached in the first rule are reused here, so CustomCondition is
			' not called again.
			If winProps.CFNotSet_IsSlabCallWidth12 Then
				winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsSlabCallWidth12 = False
			End If
			bApply = Not winProps.CF_IsSlabCallWidth12
		End If
		If bApply Then
			If winProps.CFNotSet_IsSlabCallWidth14 Then
				winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsSlabCallWidth14 = False
			End If
			bApply = Not winProps.CF_IsSlabCallWidth14
		End If
		' Fallback for non-VerticalDuctStackCompositeCasing types with the same stain
		' restrictions; both width conditions must still be false.
		If Not bApply Then
			bApply = winProps.iPType <> ProductTypes.VerticalDuctStackCompositeCasing AndAlso winProps.QV135_ColorFinish_StainAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q135_ColorFinish_Stain) AndAlso winProps.QV135_ColorFinish_StainAnswer <> "No" AndAlso IsVisible(winProps.Q135_ColorFinish_Stain) AndAlso winProps.QV135_ColorFinish_StainAnswer <> "Yes (Interior and Exterior)" AndAlso IsVisible(winProps.Q135_ColorFinish_Stain) AndAlso winProps.QV135_ColorFinish_StainAnswer <> "Yes (Interior and Exterior different)" AndAlso IsVisible(winProps.Q135_ColorFinish_Stain)
			If bApply Then
				If winProps.CFNotSet_IsSlabCallWidth12 Then
					winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsSlabCallWidth12 = False
				End If
				bApply = Not winProps.CF_IsSlabCallWidth12
			End If
			If bApply Then
				If winProps.CFNotSet_IsSlabCallWidth14 Then
					winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsSlabCallWidth14 = False
				End If
				bApply = Not winProps.CF_IsSlabCallWidth14
			End If
		End If
		If bApply Then
			Dim fNewPriceModValue As Single
			Dim fPercentOff As Single

			'Specific PriceMods
			'No Stain Credit	There is a $46.00 reduction to the fixed slab rate.
			fNewPriceModValue = 0
			fNewPriceModValue += 46
			fPercentOff = fNewPriceModValue
			' The credit is subtracted from the current slab value. Example: 445 − 46 = 399 is
			' stored, and the history records 399 with operand 46.
			fNewPriceModValue = winPMC.GetPriceModValue("Staining - Slab") - fNewPriceModValue
			winPMC.SetPriceModValue("Staining - Slab", fNewPriceModValue)
			'Customer Code Description: No Stain Credit
			AddPricingHistory("Staining - Slab", fNewPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "-", 79752, fPercentOff, False)

		End If

		' Second base rule, for VerticalDuctStackCompositeCasing with a "Steel Sidelite" answer
		' where a slab width condition is true. This test checks the answer value only, not
		' IsVisible. Because the first base needs both width conditions false, the 445 and 370
		' bases can never both fire.
		bApply = winProps.iPType = ProductTypes.VerticalDuctStackCompositeCasing AndAlso winProps.QV11_UnitType_DirectSetSideliteOptionsAnswer = "Steel Sidelite"
		If bApply Then
			If winProps.CFNotSet_IsSlabCallWidth12 Then
				winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsSlabCallWidth12 = False
			End If
			' Unlike the first rule, the width-12 result is used directly rather than negated.
			bApply = winProps.CF_IsSlabCallWidth12
		End If
		' Reached when width 12 is false, or when the type or answer test failed. In the latter
		' case the repeated test fails again, so only the width-14 condition can still turn the
		' gate on.
		If Not bApply Then
			bApply = winProps.iPType = ProductTypes.VerticalDuctStackCompositeCasing AndAlso winProps.QV11_UnitType_DirectSetSideliteOptionsAnswer = "Steel Sidelite"
			If bApply Then
				If winProps.CFNotSet_IsSlabCallWidth14 Then
					winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsSlabCallWidth14 = False
				End If
				bApply = winProps.CF_IsSlabCallWidth14
			End If
		End If
		If bApply Then
			Dim fNewPriceModValue As Single
			Dim fPercentOff As Single

			'Specific PriceMods
			'Base Price	There is a base fixed price of $370.00 per window.
			fNewPriceModValue = 0
			fNewPriceModValue += 370
			fPercentOff = fNewPriceModValue
			' Overwrites the slab value with 370 for these wider slabs.
			winPMC.SetPriceModValue("Staining - Slab", fNewPriceModValue)
			'Customer Code Description: Base Price
			AddPricingHistory("Staining - Slab", fNewPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 77003, fPercentOff, False)

		End If

		' The 370 gate narrowed by the same stain restrictions as the 46 credit, so this credit
		' applies only on top of the 370 base.
		bApply = winProps.iPType = ProductTypes.VerticalDuctStackCompositeCasing AndAlso winProps.QV11_UnitType_DirectSetSideliteOptionsAnswer = "Steel Sidelite" AndAlso winProps.QV135_ColorFinish_StainAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q135_ColorFinish_Stain) AndAlso winProps.QV135_ColorFinish_StainAnswer <> "No" AndAlso IsVisible(winProps.Q135_ColorFinish_Stain) AndAlso winProps.QV135_ColorFinish_StainAnswer <> "Yes (Interior and Exterior)" AndAlso IsVisible(winProps.Q135_ColorFinish_Stain) AndAlso winProps.QV135_ColorFinish_StainAnswer <> "Yes (Interior and Exterior different)" AndAlso IsVisible(winProps.Q135_ColorFinish_Stain)
		If bApply Then
			' Width results cached by earlier rules are reused.
			If winProps.CFNotSet_IsSlabCallWidth12 Then
				winProps.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsSlabCallWidth12 = False
			End If
			bApply = winProps.CF_IsSlabCallWidth12
		End If
		If Not bApply Then
			bApply = winProps.iPType = ProductTypes.VerticalDuctStackCompositeCasing AndAlso winProps.QV11_UnitType_DirectSetSideliteOptionsAnswer = "Steel Sidelite" AndAlso winProps.QV135_ColorFinish_StainAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q135_ColorFinish_Stain) AndAlso winProps.QV135_ColorFinish_StainAnswer <> "No" AndAlso IsVisible(winProps.Q135_ColorFinish_Stain) AndAlso winProps.QV135_ColorFinish_StainAnswer <> "Yes (Interior and Exterior)" AndAlso IsVisible(winProps.Q135_ColorFinish_Stain) AndAlso winProps.QV135_ColorFinish_StainAnswer <> "Yes (Interior and Exterior different)" AndAlso IsVisible(winProps.Q135_ColorFinish_Stain)
			If bApply Then
				If winProps.CFNotSet_IsSlabCallWidth14 Then
					winProps.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsSlabCallWidth14 = False
				End If
				bApply = winProps.CF_IsSlabCallWidth14
			End If
		End If
		If bApply Then
			Dim fNewPriceModValue As Single
			Dim fPercentOff As Single

			'Specific PriceMods
			'No Stain Credit	There is a $30.00 reduction to the fixed slab rate.
			fNewPriceModValue = 0
			fNewPriceModValue += 30
			fPercentOff = fNewPriceModValue
			' Example: 370 − 30 = 340 is stored and recorded with operand 30.
			fNewPriceModValue = winPMC.GetPriceModValue("Staining - Slab") - fNewPriceModValue
			winPMC.SetPriceModValue("Staining - Slab", fNewPriceModValue)
			'Customer Code Description: No Stain Credit
			AddPricingHistory("Staining - Slab", fNewPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "-", 79750, fPercentOff, False)

		End If

        ' The multipliers run after the base and credit rules, so they scale the already-adjusted
        ' value. Example: a DoorUnits window with neither width condition gets 445, then 399 after
        ' the credit, then 399 × 2 = 798. These types are never VerticalDuctStackCompositeCasing,
        ' so only the 445 path can have set their slab value here.
        If winProps.iPType = ProductTypes.HorizontalSliderComposite OrElse winProps.iPType = ProductTypes.HorizontalSliderPremiere OrElse winProps.iPType = ProductTypes.DoorUnits Then
            Dim fNewPriceModValue As Single
            Dim fPercentOff As Single

            'Specific PriceMods
            'Slab Price	Multiplies the slab price by a factor of 2.
            fNewPriceModValue = 0
            fNewPriceModValue += 2.0
            fPercentOff = fNewPriceModValue
            ' The factor multiplies whatever slab value the container currently returns, including
            ' one set before this method if no base rule fired.
            fNewPriceModValue = fNewPriceModValue * winPMC.GetPriceModValue("Staining - Slab")
            winPMC.SetPriceModValue("Staining - Slab", fNewPriceModValue)
            'Customer Code Description: Slab Price
            AddPricingHistory("Staining - Slab", fNewPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 79751, fPercentOff, False)
        End If

        ' Factor 3 for HorizontalSliderComposite3. The product-type tests are mutually exclusive,
        ' so at most one slab multiplier applies.
        If winProps.iPType = ProductTypes.HorizontalSliderComposite3 Then
            Dim fNewPriceModValue As Single
            Dim fPercentOff As Single

            'Specific PriceMods
            'Slab Price						Calculates all price modifications to be applied to slab units, multiply these price modifications by 3.
            fNewPriceModValue = 0
            fNewPriceModValue += 3
            fPercentOff = fNewPriceModValue
            fNewPriceModValue = fNewPriceModValue * winPMC.GetPriceModValue("Staining - Slab")
            winPMC.SetPriceModValue("Staining - Slab", fNewPriceModValue)
            'Customer Code Description: Slab Price
            AddPricingHistory("Staining - Slab", fNewPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 79753, fPercentOff, False)
        End If

        ' Factor 4 for HorizontalSliderComposite4; for example, 445 becomes 1780.
        If winProps.iPType = ProductTypes.HorizontalSliderComposite4 Then
            Dim fNewPriceModValue As Single
            Dim fPercentOff As Single

            'Specific PriceMods
            'Slab Price						Calculates all price modifications to be applied to slab units, multiply these price modifications by 4.
            fNewPriceModValue = 0
            fNewPriceModValue += 4
            fPercentOff = fNewPriceModValue
            fNewPriceModValue = fNewPriceModValue * winPMC.GetPriceModValue("Staining - Slab")
            winPMC.SetPriceModValue("Staining - Slab", fNewPriceModValue)
            'Customer Code Description: Slab Price
            AddPricingHistory("Staining - Slab", fNewPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 79754, fPercentOff, False)
        End If

		' AndAlso binds tighter than OrElse, so this reads as eight alternatives. A
		' VerticalDuctStackCompositeCasing is tested on the sidelite moulding question (Q40);
		' every other type is tested on the door panel moulding question (Q37). Each must have one
		' of four "Mastergrain Textured" answers and a visible question.
		If winProps.iPType = ProductTypes.VerticalDuctStackCompositeCasing AndAlso winProps.QV40_SidelitePanel_SideliteGlassMouldingAnswer = "Mastergrain Textured C/M" AndAlso IsVisible(winProps.Q40_SidelitePanel_SideliteGlassMoulding) OrElse winProps.iPType = ProductTypes.VerticalDuctStackCompositeCasing AndAlso winProps.QV40_SidelitePanel_SideliteGlassMouldingAnswer = "Mastergrain Textured Oak" AndAlso IsVisible(winProps.Q40_SidelitePanel_SideliteGlassMoulding) OrElse winProps.iPType = ProductTypes.VerticalDuctStackCompositeCasing AndAlso winProps.QV40_SidelitePanel_SideliteGlassMouldingAnswer = "Mastergrain Textured Adler" AndAlso IsVisible(winProps.Q40_SidelitePanel_SideliteGlassMoulding) OrElse winProps.iPType = ProductTypes.VerticalDuctStackCompositeCasing AndAlso winProps.QV40_SidelitePanel_SideliteGlassMouldingAnswer = "Mastergrain Textured Fir" AndAlso IsVisible(winProps.Q40_SidelitePanel_SideliteGlassMoulding) OrElse winProps.iPType <> ProductTypes.VerticalDuctStackCompositeCasing AndAlso winProps.QV37_DoorPanel_GlassMouldingAnswer = "Mastergrain Textured C/M" AndAlso IsVisible(winProps.Q37_DoorPanel_GlassMoulding) OrElse winProps.iPType <> ProductTypes.VerticalDuctStackCompositeCasing AndAlso winProps.QV37_DoorPanel_GlassMouldingAnswer = "Mastergrain Textured Oak" AndAlso IsVisible(winProps.Q37_DoorPanel_GlassMoulding) OrElse winProps.iPType <> ProductTypes.VerticalDuctStackCompositeCasing AndAlso winProps.QV37_DoorPanel_GlassMouldingAnswer = "Mastergrain Textured Adler" AndAlso IsVisible(winProps.Q37_DoorPanel_GlassMoulding) OrElse winProps.iPType <> ProductTypes.VerticalDuctStackCompositeCasing AndAlso winProps.QV37_DoorPanel_GlassMouldingAnswer = "Mastergrain Textured Fir" AndAlso IsVisible(winProps.Q37_DoorPanel_GlassMoulding) Then 
			Dim fNewPriceModValue As Single
			Dim fPercentOff As Single

			'Specific PriceMods
			'Base Price	There is a base fixed price of $60.00 per window if the glass moulding answer includes a Mastergrain Textured option.
			fNewPriceModValue = 0
			fNewPriceModValue += 60
			fPercentOff = fNewPriceModValue
			' Sets the glass moulding base, replacing any earlier value.
			winPMC.SetPriceModValue("Staining - Glass Moulding", fNewPriceModValue)
			'Customer Code Description: Base Price
			AddPricingHistory("Staining - Glass Moulding", fNewPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 77004, fPercentOff, False)

		End If

		' Requires the visible door panel answer "Mastergrain Textured Fir", which also satisfies
		' the 60 base gate, so this addition always lands on 60. The stain exclusion list differs
		' from the slab credit: it excludes "Stain Interior Only" and keeps "Yes (Interior and
		' Exterior)".
		If winProps.iPType <> ProductTypes.VerticalDuctStackCompositeCasing AndAlso winProps.QV37_DoorPanel_GlassMouldingAnswer = "Mastergrain Textured Fir" AndAlso IsVisible(winProps.Q37_DoorPanel_GlassMoulding) AndAlso winProps.QV79_DoorPanel_DecorativeShelfAnswer = "Exterior Decorative Shelf" AndAlso IsVisible(winProps.Q79_DoorPanel_DecorativeShelf) AndAlso winProps.QV135_ColorFinish_StainAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q135_ColorFinish_Stain) AndAlso winProps.QV135_ColorFinish_StainAnswer <> "No" AndAlso IsVisible(winProps.Q135_ColorFinish_Stain) AndAlso winProps.QV135_ColorFinish_StainAnswer <> "Stain Interior Only" AndAlso IsVisible(winProps.Q135_ColorFinish_Stain) AndAlso winProps.QV135_ColorFinish_StainAnswer <> "Yes (Interior and Exterior different)" AndAlso IsVisible(winProps.Q135_ColorFinish_Stain) Then 
			Dim fNewPriceModValue As Single
			Dim fPercentOff As Single

			'Specific PriceMods
			'Exterior Shelf	There is a flat rate of $85.00 per window if the customer chooses to add the option of an exterior decorative shelf.
			fNewPriceModValue = 0
			fNewPriceModValue += 85
			fPercentOff = fNewPriceModValue
			' Example: 85 + 60 = 145.
			fNewPriceModValue = fNewPriceModValue + winPMC.GetPriceModValue("Staining - Glass Moulding")
			winPMC.SetPriceModValue("Staining - Glass Moulding", fNewPriceModValue)
			'Customer Code Description: Exterior Shelf
			AddPricingHistory("Staining - Glass Moulding", fNewPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "+", 79757, fPercentOff, False)

		End If

		' The quantity answer is a single string compared for equality, so at most one of the 2,
		' 3, 4 or 5 factor rules can fire. As in the moulding base,
		' VerticalDuctStackCompositeCasing reads the sidelite quantity and other types read the
		' door panel quantity.
		If winProps.iPType = ProductTypes.VerticalDuctStackCompositeCasing AndAlso winProps.QV60_SidelitePanel_SideliteGlassQuantityAnswer = "2" AndAlso IsVisible(winProps.Q60_SidelitePanel_SideliteGlassQuantity) OrElse winProps.iPType <> ProductTypes.VerticalDuctStackCompositeCasing AndAlso winProps.QV59_DoorPanel_GlassQuantityAnswer = "2" AndAlso IsVisible(winProps.Q59_DoorPanel_GlassQuantity) Then 
			Dim fNewPriceModValue As Single
			Dim fPercentOff As Single

			'Specific PriceMods
			'Accessory Price	There is an adjustment to the standard base price that is directly proportional to the glass quantity selected by the customer.
			fNewPriceModValue = 0
			'The standard factor of 2
			fNewPriceModValue += 2
			fPercentOff = fNewPriceModValue
			' Multiplies after the shelf addition. Example: 145 × 2 = 290, whereas multiplying
			' first and adding afterwards would give 205.
			fNewPriceModValue = fNewPriceModValue * winPMC.GetPriceModValue("Staining - Glass Moulding")
			winPMC.SetPriceModValue("Staining - Glass Moulding", fNewPriceModValue)
			'Customer Code Description: Accessory Price
			AddPricingHistory("Staining - Glass Moulding", fNewPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 77005, fPercentOff, False)

		End If

		' Factor 3 for a quantity answer of "3" on the question matching the product type.
		If winProps.iPType = ProductTypes.VerticalDuctStackCompositeCasing AndAlso winProps.QV60_SidelitePanel_SideliteGlassQuantityAnswer = "3" AndAlso IsVisible(winProps.Q60_SidelitePanel_SideliteGlassQuantity) OrElse winProps.iPType <> ProductTypes.VerticalDuctStackCompositeCasing AndAlso winProps.QV59_DoorPanel_GlassQuantityAnswer = "3" AndAlso IsVisible(winProps.Q59_DoorPanel_GlassQuantity) Then 
			Dim fNewPriceModValue As Single
			Dim fPercentOff As Single

			'Specific PriceMods
			'Accessory Price	There is an adjustment to the standard base price that is directly proportional to the glass quantity selected by the customer.
			fNewPriceModValue = 0
			'The standard factor of 3
			fNewPriceModValue += 3
			fPercentOff = fNewPriceModValue
			fNewPriceModValue = fNewPriceModValue * winPMC.GetPriceModValue("Staining - Glass Moulding")
			winPMC.SetPriceModValue("Staining - Glass Moulding", fNewPriceModValue)
			'Customer Code Description: Accessory Price
			AddPricingHistory("Staining - Glass Moulding", fNewPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 77006, fPercentOff, False)

		End If

		' Factor 4 for a quantity answer of "4" on the question matching the product type.
		If winProps.iPType = ProductTypes.VerticalDuctStackCompositeCasing AndAlso winProps.QV60_SidelitePanel_SideliteGlassQuantityAnswer = "4" AndAlso IsVisible(winProps.Q60_SidelitePanel_SideliteGlassQuantity) OrElse winProps.iPType <> ProductTypes.VerticalDuctStackCompositeCasing AndAlso winProps.QV59_DoorPanel_GlassQuantityAnswer = "4" AndAlso IsVisible(winProps.Q59_DoorPanel_GlassQuantity) Then 
			Dim fNewPriceModValue As Single
			Dim fPercentOff As Single

			'Specific PriceMods
			'Accessory Price	There is an adjustment to the standard base price that is directly proportional to the glass quantity selected by the customer.
			fNewPriceModValue = 0
			'The standard factor of 4
			fNewPriceModValue += 4
			fPercentOff = fNewPriceModValue
			fNewPriceModValue = fNewPriceModValue * winPMC.GetPriceModValue("Staining - Glass Moulding")
			winPMC.SetPriceModValue("Staining - Glass Moulding", fNewPriceModValue)
			'Customer Code Description: Accessory Price
			AddPricingHistory("Staining - Glass Moulding", fNewPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 77007, fPercentOff, False)

		End If

		' Only the door panel question is tested for "5", so a VerticalDuctStackCompositeCasing
		' never gets factor 5.
		If winProps.iPType <> ProductTypes.VerticalDuctStackCompositeCasing AndAlso winProps.QV59_DoorPanel_GlassQuantityAnswer = "5" AndAlso IsVisible(winProps.Q59_DoorPanel_GlassQuantity) Then 
			Dim fNewPriceModValue As Single
			Dim fPercentOff As Single

			'Specific PriceMods
			'Accessory Price	There is an adjustment to the standard base price that is directly proportional to the glass quantity selected by the customer.
			fNewPriceModValue = 0
			'The standard factor of 5
			fNewPriceModValue += 5
			fPercentOff = fNewPriceModValue
			fNewPriceModValue = fNewPriceModValue * winPMC.GetPriceModValue("Staining - Glass Moulding")
			winPMC.SetPriceModValue("Staining - Glass Moulding", fNewPriceModValue)
			'Customer Code Description: Accessory Price
			AddPricingHistory("Staining - Glass Moulding", fNewPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 77008, fPercentOff, False)

		End If

		' The product-type multiplier applies after the quantity factor, so both compound.
		' Example: a DoorUnits window with Fir moulding, the shelf and quantity "2" goes 60 → 145
		' → 290 → 580.
		If winProps.iPType = ProductTypes.HorizontalSliderPremiere OrElse winProps.iPType = ProductTypes.DoorUnits OrElse winProps.iPType = ProductTypes.HorizontalSliderComposite Then
			Dim fNewPriceModValue As Single
			Dim fPercentOff As Single

			'Specific PriceMods
			'Slab Price						Calculates all price modifications to be applied to slab units, multiply these price modifications by 2.00
			fNewPriceModValue = 0
			fNewPriceModValue += 2.0
			fPercentOff = fNewPriceModValue
			fNewPriceModValue = fNewPriceModValue * winPMC.GetPriceModValue("Staining - Glass Moulding")
			winPMC.SetPriceModValue("Staining - Glass Moulding", fNewPriceModValue)
			'Customer Code Description: Slab Price
			AddPricingHistory("Staining - Glass Moulding", fNewPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 77009, fPercentOff, False)

		End If

		' Factor 3 for HorizontalSliderComposite3, applied to the moulding value after any
		' quantity factor.
		If winProps.iPType = ProductTypes.HorizontalSliderComposite3 Then
			Dim fNewPriceModValue As Single
			Dim fPercentOff As Single

			'Specific PriceMods
			'Slab Price						Calculates all price modifications to be applied to slab units, multiply these price modifications by 3.00
			fNewPriceModValue = 0
			fNewPriceModValue += 3.0
			fPercentOff = fNewPriceModValue
			fNewPriceModValue = fNewPriceModValue * winPMC.GetPriceModValue("Staining - Glass Moulding")
			winPMC.SetPriceModValue("Staining - Glass Moulding", fNewPriceModValue)
			'Customer Code Description: Slab Price
			AddPricingHistory("Staining - Glass Moulding", fNewPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 77010, fPercentOff, False)

		End If

		' Factor 4 for HorizontalSliderComposite4; only one of these three type tests can match a
		' given window.
		If winProps.iPType = ProductTypes.HorizontalSliderComposite4 Then
			Dim fNewPriceModValue As Single
			Dim fPercentOff As Single

			'Specific PriceMods
			'Slab Price						Calculates all price modifications to be applied to slab units, multiply these price modifications by 4.00
			fNewPriceModValue = 0
			fNewPriceModValue += 4.0
			fPercentOff = fNewPriceModValue
			fNewPriceModValue = fNewPriceModValue * winPMC.GetPriceModValue("Staining - Glass Moulding")
			winPMC.SetPriceModValue("Staining - Glass Moulding", fNewPriceModValue)
			'Customer Code Description: Slab Price
			AddPricingHistory("Staining - Glass Moulding", fNewPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 77011, fPercentOff, False)

		End If

    End Sub


    ''' <summary>
    ''' Gate that forwards the window's property objects to GeneratePriceMods_PB1_R77000. It passes
    ''' no price container or unit index.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB1_R76999(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1)

		' AndAlso stops at the first failing test, so the stain question's visibility is only
		' checked once the answer is known to be neither "Unanswered" nor "No".
		If winProps.QV135_ColorFinish_StainAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q135_ColorFinish_Stain) AndAlso winProps.QV135_ColorFinish_StainAnswer <> "No" AndAlso IsVisible(winProps.Q135_ColorFinish_Stain) Then 
			GeneratePriceMods_PB1_R77000(wrapProps, wsProps, winProps, gaProps)
		End If

    End Sub

#End Region
End Class
