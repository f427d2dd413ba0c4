' Sets glass-option price modifiers on a window's PriceModContainer according to which
' toplite-height range the window falls in. Each of the first four methods handles one modifier.
' It first seeds that modifier with a fixed amount, then runs four range checks in order; each
' check that holds replaces the amount with a table price looked up by frame width and logs it
' through AddPricingHistory. The range checks are evaluated lazily and cached on winProps through
' CFNotSet_/CF_ flag pairs, so every method that receives the same winProps shares the results.
' The last method uses the same four checks to call other R-numbered methods instead of setting a
' value itself.
Partial Public Class GeneratedScript_Pricing
	Inherits NonCS_Pricing

	''' <summary>
	''' Produces the "Glue Chip Glass" modifier. It sets the seed amount, then overwrites it from a
	''' "Transom Rect Glue Chip" table for whichever height checks hold. If none holds, the seed
	''' stays as the final value. If several hold, the block that runs last decides the value, and
	''' every block that ran still leaves its own history entry.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
Private Sub GeneratePriceMods_PB9_R77456(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
	' dTime carries the amount being set. dCondTime is copied from it just before each history
	' call, so in this method the two arguments passed to AddPricingHistory are always equal.
	Dim dCondTime, dTime As Single
	'Glue Chip Glass (Category Item)
	If (True = True) Then
		 ' The check above is constant-true, so this seed always runs first and gives the modifier
		 ' a value even when no height check below matches. Starting at 0 and adding 999999 leaves
		 ' dTime at 999999.
		 dTime = 0.0F
		 dTime += 999999.0F
		' Always seed a new amount
		dCondTime = dTime
		winPMC.SetPriceModValue("Glue Chip Glass", dTime)
		' Each block logs its amount immediately after setting it, with a different numeric
		' argument per block (78318 to 78322 here). The history therefore shows one entry per
		' block that ran, in execution order.
		AddPricingHistory("Glue Chip Glass", dTime, iUnit, -1, WeltaRia.SubUnitTypes.SubUnitType_NA, -1, "=", 78318, dCondTime, False)
	End If
	'Glue Chip Glass - Required When
	If (winProps.CFNotSet_isTopliteHeight101299) Then
		winProps.CF_isTopliteHeight101299 = CustomCondition("isTopliteHeight(10|12.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
		' Clearing the flag is what makes the result stick. If winProps is reused after the unit
		' changes, this flag must be set back to True, or the old result is used.
		winProps.CFNotSet_isTopliteHeight101299 = False
	End If
	' When this range holds, frame width is computed for the containing unit with both rounding
	' settings at nearest and a 0.01 step. For example, a raw width of 35.678 would be passed on
	' as 35.68.
	If (winProps.CF_isTopliteHeight101299) Then
		 dTime = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.IndependentlyDimensioned, RoundingDirections.ddNearest, 0.01, RoundingDirections.ddNearest, 0.01, "Frame Width")
		 ' The rounded width is looked up in the named pricing-dimension table with key "0", and
		 ' the returned price becomes the new amount. CType here throws InvalidCastException if
		 ' the current instance cannot be converted to VSAPKLibrary.
		 dTime = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Glue Chip", "0", dTime, 0.0F, 0, m_iPriceBookID)
		' Always seed a new amount
		dCondTime = dTime
		' This replaces the seed or any amount set by an earlier block. For example, if the first
		' two checks both held, the modifier would end with the H12 table price, and both prices
		' would appear in the history.
		winPMC.SetPriceModValue("Glue Chip Glass", dTime)
		AddPricingHistory("Glue Chip Glass", dTime, iUnit, -1, WeltaRia.SubUnitTypes.SubUnitType_NA, -1, "=", 78319, dCondTime, False)
	End If
	'Sandblast Glass Height 12 - Required When
	If (winProps.CFNotSet_isTopliteHeight131999) Then
		winProps.CF_isTopliteHeight131999 = CustomCondition("isTopliteHeight(13|19.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
		winProps.CFNotSet_isTopliteHeight131999 = False
	End If
	' It reuses the width computation from the previous block and changes only the lookup table to
	' the H12 variant.
	If (winProps.CF_isTopliteHeight131999) Then
		 dTime = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.IndependentlyDimensioned, RoundingDirections.ddNearest, 0.01, RoundingDirections.ddNearest, 0.01, "Frame Width")
		 dTime = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Glue Chip H12", "0", dTime, 0.0F, 0, m_iPriceBookID)
		' Always seed a new amount
		dCondTime = dTime
		winPMC.SetPriceModValue("Glue Chip Glass", dTime)
		AddPricingHistory("Glue Chip Glass", dTime, iUnit, -1, WeltaRia.SubUnitTypes.SubUnitType_NA, -1, "=", 78320, dCondTime, False)
	End If
	'Sandblast Glass Height 20 - Required When
	If (winProps.CFNotSet_isTopliteHeight202799) Then
		winProps.CF_isTopliteHeight202799 = CustomCondition("isTopliteHeight(20|27.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
		winProps.CFNotSet_isTopliteHeight202799 = False
	End If
	' Same steps as the blocks above, with the H20 table.
	If (winProps.CF_isTopliteHeight202799) Then
		 dTime = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.IndependentlyDimensioned, RoundingDirections.ddNearest, 0.01, RoundingDirections.ddNearest, 0.01, "Frame Width")
		 dTime = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Glue Chip H20", "0", dTime, 0.0F, 0, m_iPriceBookID)
		' Always seed a new amount
		dCondTime = dTime
		winPMC.SetPriceModValue("Glue Chip Glass", dTime)
		AddPricingHistory("Glue Chip Glass", dTime, iUnit, -1, WeltaRia.SubUnitTypes.SubUnitType_NA, -1, "=", 78321, dCondTime, False)
	End If
	'Sandblast Glass Height 30 - Required When
	If (winProps.CFNotSet_isTopliteHeight2836) Then
		winProps.CF_isTopliteHeight2836 = CustomCondition("isTopliteHeight(28|36)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
		winProps.CFNotSet_isTopliteHeight2836 = False
	End If
	' This is the last block in the method, so when this check holds its H28 price is always the
	' final Glue Chip Glass value.
	If (winProps.CF_isTopliteHeight2836) Then
		 dTime = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.IndependentlyDimensioned, RoundingDirections.ddNearest, 0.01, RoundingDirections.ddNearest, 0.01, "Frame Width")
		 dTime = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Glue Chip H28", "0", dTime, 0.0F, 0, m_iPriceBookID)
		' Always seed a new amount
		dCondTime = dTime
		winPMC.SetPriceModValue("Glue Chip Glass", dTime)
		AddPricingHistory("Glue Chip Glass", dTime, iUnit, -1, WeltaRia.SubUnitTypes.SubUnitType_NA, -1, "=", 78322, dCondTime, False)
	End If
End Sub

	''' <summary>
	''' Produces the "Pinhead Glass" modifier with the same seed-then-override sequence, using
	''' "Transom Rect Pinhead" tables. If R77456 already ran with this winProps, all four height
	''' checks are already cached and no CustomCondition call is made here.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
Private Sub GeneratePriceMods_PB9_R77457(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
	Dim dCondTime, dTime As Single
	'Pinhead Glass (Category Item)
	If (True = True) Then
		 dTime = 0.0F
		 ' This is the unconditional seed, the same fixed amount as in the other methods. It
		 ' remains the Pinhead Glass value unless one of the checks below holds.
		 dTime += 999999.0F
		' Always seed a new amount
		dCondTime = dTime
		winPMC.SetPriceModValue("Pinhead Glass", dTime)
		' The history arguments differ from the Glue Chip method only by the modifier name and the
		' numeric argument (78323 to 78327).
		AddPricingHistory("Pinhead Glass", dTime, iUnit, -1, WeltaRia.SubUnitTypes.SubUnitType_NA, -1, "=", 78323, dCondTime, False)
	End If
	'Pinhead Glass - Required When
	If (winProps.CFNotSet_isTopliteHeight101299) Then
		winProps.CF_isTopliteHeight101299 = CustomCondition("isTopliteHeight(10|12.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
		winProps.CFNotSet_isTopliteHeight101299 = False
	End If
	' The check result comes from the shared cache when it was set earlier. Width is computed
	' freshly in every block that runs, even though the inputs are the same each time.
	If (winProps.CF_isTopliteHeight101299) Then
		 dTime = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.IndependentlyDimensioned, RoundingDirections.ddNearest, 0.01, RoundingDirections.ddNearest, 0.01, "Frame Width")
		 dTime = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Pinhead", "0", dTime, 0.0F, 0, m_iPriceBookID)
		' Always seed a new amount
		dCondTime = dTime
		winPMC.SetPriceModValue("Pinhead Glass", dTime)
		AddPricingHistory("Pinhead Glass", dTime, iUnit, -1, WeltaRia.SubUnitTypes.SubUnitType_NA, -1, "=", 78324, dCondTime, False)
	End If
	'Sandblast Glass Height 12 - Required When
	If (winProps.CFNotSet_isTopliteHeight131999) Then
		winProps.CF_isTopliteHeight131999 = CustomCondition("isTopliteHeight(13|19.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
		winProps.CFNotSet_isTopliteHeight131999 = False
	End If
	' The H12 variant of the Pinhead table. It overwrites any amount from the block above when
	' both checks hold.
	If (winProps.CF_isTopliteHeight131999) Then
		 dTime = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.IndependentlyDimensioned, RoundingDirections.ddNearest, 0.01, RoundingDirections.ddNearest, 0.01, "Frame Width")
		 dTime = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Pinhead H12", "0", dTime, 0.0F, 0, m_iPriceBookID)
		' Always seed a new amount
		dCondTime = dTime
		winPMC.SetPriceModValue("Pinhead Glass", dTime)
		AddPricingHistory("Pinhead Glass", dTime, iUnit, -1, WeltaRia.SubUnitTypes.SubUnitType_NA, -1, "=", 78325, dCondTime, False)
	End If
	'Sandblast Glass Height 20 - Required When
	If (winProps.CFNotSet_isTopliteHeight202799) Then
		winProps.CF_isTopliteHeight202799 = CustomCondition("isTopliteHeight(20|27.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
		winProps.CFNotSet_isTopliteHeight202799 = False
	End If
	' The H20 Pinhead table, the same steps as the other blocks.
	If (winProps.CF_isTopliteHeight202799) Then
		 dTime = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.IndependentlyDimensioned, RoundingDirections.ddNearest, 0.01, RoundingDirections.ddNearest, 0.01, "Frame Width")
		 dTime = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Pinhead H20", "0", dTime, 0.0F, 0, m_iPriceBookID)
		' Always seed a new amount
		dCondTime = dTime
		winPMC.SetPriceModValue("Pinhead Glass", dTime)
		AddPricingHistory("Pinhead Glass", dTime, iUnit, -1, WeltaRia.SubUnitTypes.SubUnitType_NA, -1, "=", 78326, dCondTime, False)
	End If
	'Sandblast Glass Height 30 - Required When
	If (winProps.CFNotSet_isTopliteHeight2836) Then
		winProps.CF_isTopliteHeight2836 = CustomCondition("isTopliteHeight(28|36)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
		winProps.CFNotSet_isTopliteHeight2836 = False
	End If
	' Being last, this block determines the final Pinhead Glass amount whenever its check holds.
	If (winProps.CF_isTopliteHeight2836) Then
		 dTime = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.IndependentlyDimensioned, RoundingDirections.ddNearest, 0.01, RoundingDirections.ddNearest, 0.01, "Frame Width")
		 dTime = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Pinhead H28", "0", dTime, 0.0F, 0, m_iPriceBookID)
		' Always seed a new amount
		dCondTime = dTime
		winPMC.SetPriceModValue("Pinhead Glass", dTime)
		AddPricingHistory("Pinhead Glass", dTime, iUnit, -1, WeltaRia.SubUnitTypes.SubUnitType_NA, -1, "=", 78327, dCondTime, False)
	End If
End Sub

	''' <summary>
	''' Produces the "Sandblast Glass" modifier from "Transom Rect Sandblast" tables, with the same
	''' ordering and caching rules as the methods above. Here the block headings match the modifier
	''' being set.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
Private Sub GeneratePriceMods_PB9_R77458(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
	Dim dCondTime, dTime As Single
	'Sandblast Glass (Category Item)
	If (True = True) Then
		 dTime = 0.0F
		 ' The seed value is set unconditionally before any height check.
		 dTime += 999999.0F
		' Always seed a new amount
		dCondTime = dTime
		winPMC.SetPriceModValue("Sandblast Glass", dTime)
		' History arguments here run from 78328 to 78332, one per block.
		AddPricingHistory("Sandblast Glass", dTime, iUnit, -1, WeltaRia.SubUnitTypes.SubUnitType_NA, -1, "=", 78328, dCondTime, False)
	End If
	'Sandblast Glass - Required When
	If (winProps.CFNotSet_isTopliteHeight101299) Then
		winProps.CF_isTopliteHeight101299 = CustomCondition("isTopliteHeight(10|12.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
		winProps.CFNotSet_isTopliteHeight101299 = False
	End If
	' If the cached result is True, frame width rounded to 0.01 is priced from the base Sandblast
	' table.
	If (winProps.CF_isTopliteHeight101299) Then
		 dTime = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.IndependentlyDimensioned, RoundingDirections.ddNearest, 0.01, RoundingDirections.ddNearest, 0.01, "Frame Width")
		 dTime = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Sandblast", "0", dTime, 0.0F, 0, m_iPriceBookID)
		' Always seed a new amount
		dCondTime = dTime
		winPMC.SetPriceModValue("Sandblast Glass", dTime)
		AddPricingHistory("Sandblast Glass", dTime, iUnit, -1, WeltaRia.SubUnitTypes.SubUnitType_NA, -1, "=", 78329, dCondTime, False)
	End If
	'Sandblast Glass Height 12 - Required When
	If (winProps.CFNotSet_isTopliteHeight131999) Then
		winProps.CF_isTopliteHeight131999 = CustomCondition("isTopliteHeight(13|19.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
		winProps.CFNotSet_isTopliteHeight131999 = False
	End If
	' The H12 Sandblast table price replaces any earlier amount.
	If (winProps.CF_isTopliteHeight131999) Then
		 dTime = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.IndependentlyDimensioned, RoundingDirections.ddNearest, 0.01, RoundingDirections.ddNearest, 0.01, "Frame Width")
		 dTime = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Sandblast H12", "0", dTime, 0.0F, 0, m_iPriceBookID)
		' Always seed a new amount
		dCondTime = dTime
		winPMC.SetPriceModValue("Sandblast Glass", dTime)
		AddPricingHistory("Sandblast Glass", dTime, iUnit, -1, WeltaRia.SubUnitTypes.SubUnitType_NA, -1, "=", 78330, dCondTime, False)
	End If
	'Sandblast Glass Height 20 - Required When
	If (winProps.CFNotSet_isTopliteHeight202799) Then
		winProps.CF_isTopliteHeight202799 = CustomCondition("isTopliteHeight(20|27.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
		winProps.CFNotSet_isTopliteHeight202799 = False
	End If
	' The H20 Sandblast table, the same steps again.
	If (winProps.CF_isTopliteHeight202799) Then
		 dTime = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.IndependentlyDimensioned, RoundingDirections.ddNearest, 0.01, RoundingDirections.ddNearest, 0.01, "Frame Width")
		 dTime = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Sandblast H20", "0", dTime, 0.0F, 0, m_iPriceBookID)
		' Always seed a new amount
		dCondTime = dTime
		winPMC.SetPriceModValue("Sandblast Glass", dTime)
		AddPricingHistory("Sandblast Glass", dTime, iUnit, -1, WeltaRia.SubUnitTypes.SubUnitType_NA, -1, "=", 78331, dCondTime, False)
	End If
	'Sandblast Glass Height 30 - Required When
	If (winProps.CFNotSet_isTopliteHeight2836) Then
		winProps.CF_isTopliteHeight2836 = CustomCondition("isTopliteHeight(28|36)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
		winProps.CFNotSet_isTopliteHeight2836 = False
	End If
	' As the last block, this fixes the final Sandblast Glass value when its check holds.
	If (winProps.CF_isTopliteHeight2836) Then
		 dTime = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.IndependentlyDimensioned, RoundingDirections.ddNearest, 0.01, RoundingDirections.ddNearest, 0.01, "Frame Width")
		 dTime = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Sandblast H28", "0", dTime, 0.0F, 0, m_iPriceBookID)
		' Always seed a new amount
		dCondTime = dTime
		winPMC.SetPriceModValue("Sandblast Glass", dTime)
		AddPricingHistory("Sandblast Glass", dTime, iUnit, -1, WeltaRia.SubUnitTypes.SubUnitType_NA, -1, "=", 78332, dCondTime, False)
	End If
End Sub

	''' <summary>
	''' Produces the "Triple Thermo" modifier. The lookup tables are named "Transom Rect Triple
	''' LowE" rather than after the modifier, so changing a table name here does not rename the
	''' modifier, and changing the modifier name does not change the table.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
Private Sub GeneratePriceMods_PB9_R77459(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
	Dim dCondTime, dTime As Single
	'Triple Thermo (Category Item)
	If (True = True) Then
		 dTime = 0.0F
		 ' This is the unconditional seed. It is the final value when none of the four cached
		 ' checks is True.
		 dTime += 999999.0F
		' Always seed a new amount
		dCondTime = dTime
		winPMC.SetPriceModValue("Triple Thermo", dTime)
		' History arguments here run from 78333 to 78337.
		AddPricingHistory("Triple Thermo", dTime, iUnit, -1, WeltaRia.SubUnitTypes.SubUnitType_NA, -1, "=", 78333, dCondTime, False)
	End If
	'Triple Thermo - Required When
	If (winProps.CFNotSet_isTopliteHeight101299) Then
		winProps.CF_isTopliteHeight101299 = CustomCondition("isTopliteHeight(10|12.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
		winProps.CFNotSet_isTopliteHeight101299 = False
	End If
	' When this holds, the base Triple LowE table is priced by rounded frame width.
	If (winProps.CF_isTopliteHeight101299) Then
		 dTime = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.IndependentlyDimensioned, RoundingDirections.ddNearest, 0.01, RoundingDirections.ddNearest, 0.01, "Frame Width")
		 dTime = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Triple LowE", "0", dTime, 0.0F, 0, m_iPriceBookID)
		' Always seed a new amount
		dCondTime = dTime
		winPMC.SetPriceModValue("Triple Thermo", dTime)
		AddPricingHistory("Triple Thermo", dTime, iUnit, -1, WeltaRia.SubUnitTypes.SubUnitType_NA, -1, "=", 78334, dCondTime, False)
	End If
	'Sandblast Glass Height 12 - Required When
	If (winProps.CFNotSet_isTopliteHeight131999) Then
		winProps.CF_isTopliteHeight131999 = CustomCondition("isTopliteHeight(13|19.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
		winProps.CFNotSet_isTopliteHeight131999 = False
	End If
	' The heading says Sandblast, but this block sets Triple Thermo from the H12 Triple LowE
	' table.
	If (winProps.CF_isTopliteHeight131999) Then
		 dTime = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.IndependentlyDimensioned, RoundingDirections.ddNearest, 0.01, RoundingDirections.ddNearest, 0.01, "Frame Width")
		 dTime = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Triple LowE H12", "0", dTime, 0.0F, 0, m_iPriceBookID)
		' Always seed a new amount
		dCondTime = dTime
		winPMC.SetPriceModValue("Triple Thermo", dTime)
		AddPricingHistory("Triple Thermo", dTime, iUnit, -1, WeltaRia.SubUnitTypes.SubUnitType_NA, -1, "=", 78335, dCondTime, False)
	End If
	'Sandblast Glass Height 20 - Required When
	If (winProps.CFNotSet_isTopliteHeight202799) Then
		winProps.CF_isTopliteHeight202799 = CustomCondition("isTopliteHeight(20|27.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
		winProps.CFNotSet_isTopliteHeight202799 = False
	End If
	' The H20 Triple LowE table replaces any earlier amount.
	If (winProps.CF_isTopliteHeight202799) Then
		 dTime = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.IndependentlyDimensioned, RoundingDirections.ddNearest, 0.01, RoundingDirections.ddNearest, 0.01, "Frame Width")
		 dTime = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Triple LowE H20", "0", dTime, 0.0F, 0, m_iPriceBookID)
		' Always seed a new amount
		dCondTime = dTime
		winPMC.SetPriceModValue("Triple Thermo", dTime)
		AddPricingHistory("Triple Thermo", dTime, iUnit, -1, WeltaRia.SubUnitTypes.SubUnitType_NA, -1, "=", 78336, dCondTime, False)
	End If
	'Sandblast Glass Height 30 - Required When
	If (winProps.CFNotSet_isTopliteHeight2836) Then
		winProps.CF_isTopliteHeight2836 = CustomCondition("isTopliteHeight(28|36)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
		winProps.CFNotSet_isTopliteHeight2836 = False
	End If
	' Last block, so its H28 price is the final Triple Thermo value when this check holds.
	If (winProps.CF_isTopliteHeight2836) Then
		 dTime = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.IndependentlyDimensioned, RoundingDirections.ddNearest, 0.01, RoundingDirections.ddNearest, 0.01, "Frame Width")
		 dTime = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Triple LowE H28", "0", dTime, 0.0F, 0, m_iPriceBookID)
		' Always seed a new amount
		dCondTime = dTime
		winPMC.SetPriceModValue("Triple Thermo", dTime)
		AddPricingHistory("Triple Thermo", dTime, iUnit, -1, WeltaRia.SubUnitTypes.SubUnitType_NA, -1, "=", 78337, dCondTime, False)
	End If
End Sub

	''' <summary>
	''' Sets no modifier and writes no history itself. It evaluates or reuses the same four cached
	''' height checks and calls R77851 through R77854, one for each check that holds, passing all
	''' arguments through unchanged. The calls are independent, so more than one can run, always in
	''' this order.
	''' </summary>
	<WeltaRia.JitInPKCaching()> _
Private Sub GeneratePriceMods_PB9_R77460(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
	'Sandblast Glass - Required When
	If (winProps.CFNotSet_isTopliteHeight101299) Then
		' It fills the same cache fields as the other methods, so whichever method runs first with
		' this winProps pays for the CustomCondition call.
		winProps.CF_isTopliteHeight101299 = CustomCondition("isTopliteHeight(10|12.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
		winProps.CFNotSet_isTopliteHeight101299 = False
	End If
	If (winProps.CF_isTopliteHeight101299) Then
		' Called only when the first range check holds.
		GeneratePriceMods_PB9_R77851(wsProps, winProps, gaProps, winPMC, iUnit)
	End If
	'Sandblast Glass Height 12 - Required When
	If (winProps.CFNotSet_isTopliteHeight131999) Then
		winProps.CF_isTopliteHeight131999 = CustomCondition("isTopliteHeight(13|19.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
		winProps.CFNotSet_isTopliteHeight131999 = False
	End If
	If (winProps.CF_isTopliteHeight131999) Then
		' Runs after R77851 when both checks hold; it is not an alternative to it.
		GeneratePriceMods_PB9_R77852(wsProps, winProps, gaProps, winPMC, iUnit)
	End If
	'Sandblast Glass Height 20 - Required When
	If (winProps.CFNotSet_isTopliteHeight202799) Then
		winProps.CF_isTopliteHeight202799 = CustomCondition("isTopliteHeight(20|27.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
		winProps.CFNotSet_isTopliteHeight202799 = False
	End If
	If (winProps.CF_isTopliteHeight202799) Then
		' Called only when the third range check holds.
		GeneratePriceMods_PB9_R77853(wsProps, winProps, gaProps, winPMC, iUnit)
	End If
	'Sandblast Glass Height 30 - Required When
	If (winProps.CFNotSet_isTopliteHeight2836) Then
		winProps.CF_isTopliteHeight2836 = CustomCondition("isTopliteHeight(28|36)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
		winProps.CFNotSet_isTopliteHeight2836 = False
	End If
	If (winProps.CF_isTopliteHeight2836) Then
		' Runs last of the four dispatched methods whenever the fourth range check holds.
		GeneratePriceMods_PB9_R77854(wsProps, winProps, gaProps, winPMC, iUnit)
	End If
End Sub


End Class
