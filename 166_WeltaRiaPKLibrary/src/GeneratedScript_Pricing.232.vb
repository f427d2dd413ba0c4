' Computes price modifiers for one window unit from its configuration answers. Each rule Sub tests
' question answers on winProps, usually together with IsVisible on the matching question, and then
' writes a named amount into the shared PriceModContainer and logs the step through
' AddPricingHistory. Some Subs only dispatch to other rule Subs by series ID or product type.
' Amounts are either fixed constants or values from DataAccess.LookupPricingDim keyed by unit
' width and m_iPriceBookID. Rules logged with "=" overwrite a modifier, while "+" and "-" rules
' read its current value and adjust it, so call order decides the result when several rules touch
' the same name.
Option Strict Off
Option Explicit On

Imports System
Imports WeltaRia.Data
Imports WeltaRia.Data.AttributeTypes
Imports WeltaRia.Data.DBTypes
Imports WeltaRia.Data.ParadigmPlusException
Imports WeltaRia.Laboratory
Imports WeltaRia.Oracles
Imports WeltaRia.PKLibrary.NonCS_Core
Imports WeltaRia.PKLibrary.NonCS_Pricing
Partial Public Class GeneratedScript_Pricing
	Inherits NonCS_Pricing
	
	
	#Region " Rule Generated Methods (PriceMods) "
	
	
#Region " Main Rules "
	
	''' <summary>
	''' Prices both LowE-Plus Glass modifiers by frame height. At or below 81.1875 both Non-Stock
	''' and Stock get 889; above it both get 1161. For example, 81.1875 gives 889 and 81.2 gives
	''' 1161. Both branches also require the frame height question to be visible, so a hidden
	''' question leaves both modifiers untouched.
	''' </summary>
	<JitInPKCachingAttribute()>  _
	Private Sub GeneratePriceMods_PB9_R86105(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		' Holds the value written to the container; in "+" and "-" rules it is the running total
		' after this step.
		Dim lrTotalAdjPriceMod As Single
		
		' Holds this step's own contribution, which is passed to AddPricingHistory next to the
		' total.
		Dim lrLocalAdjPriceMod As Single
		
		If (winProps.DV3_FrameHeightValue<=81.1875F) AndAlso (IsVisible(winProps.D3_FrameHeightFree)) Then
			' Starting from zero makes the stored value exactly the constant (0 + 889 = 889),
			' whatever ran earlier in the method.
			lrTotalAdjPriceMod = 0.0F
			lrTotalAdjPriceMod = (lrTotalAdjPriceMod + 889.0F)
			'Continue with add rule UID 86106
			lrLocalAdjPriceMod = lrTotalAdjPriceMod
			
			'Add rule otherwise - Creates PriceMod here
			winPMC.SetPriceModValue( "LowE-Plus Glass - Non-Stock", lrTotalAdjPriceMod)
			
			' Logged with "=" and rule UID 86106; total and local are equal because this step
			' replaces the modifier rather than adding to it.
			AddPricingHistory("LowE-Plus Glass - Non-Stock", lrTotalAdjPriceMod, iUnit, -1, -1,-1, "=", 86106, lrLocalAdjPriceMod, False)
			
			
			' Resetting again keeps Stock at 889; without the reset it would become 889 + 889 =
			' 1778.
			lrTotalAdjPriceMod = 0.0F
			lrTotalAdjPriceMod = (lrTotalAdjPriceMod + 889.0F)
			'Continue with add rule UID 86107
			lrLocalAdjPriceMod = lrTotalAdjPriceMod
			
			'Add rule otherwise - Creates PriceMod here
			winPMC.SetPriceModValue( "LowE-Plus Glass - Stock", lrTotalAdjPriceMod)
			
			AddPricingHistory("LowE-Plus Glass - Stock", lrTotalAdjPriceMod, iUnit, -1, -1,-1, "=", 86107, lrLocalAdjPriceMod, False)
			
		End If
		
		' This condition is the exact complement of the first one on height, so at most one of the
		' two branches runs per call.
		If (winProps.DV3_FrameHeightValue>81.1875F) AndAlso (IsVisible(winProps.D3_FrameHeightFree)) Then
			lrTotalAdjPriceMod = 0.0F
			lrTotalAdjPriceMod = (lrTotalAdjPriceMod + 1161.0F)
			'Continue with add rule UID 86108
			lrLocalAdjPriceMod = lrTotalAdjPriceMod
			
			'Add rule otherwise - Creates PriceMod here
			winPMC.SetPriceModValue( "LowE-Plus Glass - Non-Stock", lrTotalAdjPriceMod)
			
			' Logged under rule UID 86108; the Stock entry below repeats the same 1161 under UID
			' 86109.
			AddPricingHistory("LowE-Plus Glass - Non-Stock", lrTotalAdjPriceMod, iUnit, -1, -1,-1, "=", 86108, lrLocalAdjPriceMod, False)
			
			
			lrTotalAdjPriceMod = 0.0F
			lrTotalAdjPriceMod = (lrTotalAdjPriceMod + 1161.0F)
			'Continue with add rule UID 86109
			lrLocalAdjPriceMod = lrTotalAdjPriceMod
			
			'Add rule otherwise - Creates PriceMod here
			winPMC.SetPriceModValue( "LowE-Plus Glass - Stock", lrTotalAdjPriceMod)
			
			AddPricingHistory("LowE-Plus Glass - Stock", lrTotalAdjPriceMod, iUnit, -1, -1,-1, "=", 86109, lrLocalAdjPriceMod, False)
			
		End If
		
	End Sub
	
	''' <summary>
	''' Dispatches glass pricing by series: series 2, 19 and 6 go to R77169, and series 5 and 4 go
	''' to R77170. The two sets do not overlap, so at most one is called, and any other series adds
	''' nothing here.
	''' </summary>
	<JitInPKCachingAttribute()>  _
	Private Sub GeneratePriceMods_PB9_R77196(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 6 Then
			GeneratePriceMods_PB9_R77169(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		
		If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 4 Then
			GeneratePriceMods_PB9_R77170(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		
	End Sub
	
	''' <summary>
	''' Glass option pricing used for series 2, 19 and 6 when reached through R77196. Low E Argon
	''' Glass is first forced to zero. Triple and laminated sealed units then add width-based table
	''' prices onto their existing modifiers, while blinds, bronze and grey overwrite their own
	''' modifiers with a table price.
	''' </summary>
	<JitInPKCachingAttribute()>  _
	Private Sub GeneratePriceMods_PB9_R77169(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim lrTotalAdjPriceMod As Single
		
		Dim lrLocalAdjPriceMod As Single
		
		Dim lrAddDimPriceMod As Single
		
		Dim lrTempWidth As Single
		
		Dim lrTempHeight As Single
		
		Dim lrLookupPriceTempValue As Single
		
		Dim lePricingCode As PricingReturnCodes
		
		' The condition is a constant True, so Low E Argon Glass is reset to 0 and logged on every
		' call.
		If True Then
			lrTotalAdjPriceMod = 0.0F
			lrTotalAdjPriceMod = 0.0F
			'Continue with add rule UID 78119
			lrLocalAdjPriceMod = lrTotalAdjPriceMod
			
			'Add rule otherwise - Creates PriceMod here
			winPMC.SetPriceModValue( "Low E Argon Glass", lrTotalAdjPriceMod)
			
			' Logged as an "=" step of 0 under UID 78119.
			AddPricingHistory("Low E Argon Glass", lrTotalAdjPriceMod, iUnit, -1, -1,-1, "=", 78119, lrLocalAdjPriceMod, False)
			
		End If
		
		' Requires a Triple - Sealed Unit glazing method and a Low-E/Argon glass type, with both
		' questions visible.
		If (winProps.QV4_Glass_GlazingMethodAnswer = "Triple - Sealed Unit") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) AndAlso (winProps.QV2_Glass_GlassTypeAnswer = "Low-E/Argon") AndAlso (IsVisible(winProps.Q2_Glass_GlassType)) Then
			' Only the containing unit's width feeds the lookup; height is fixed at 0, so the
			' table price varies with width alone.
			lrTempWidth = winPMC.ContainingUnit.Width
			lrTempHeight = 0.0F
			' The table name chooses which pricing table is searched, in the price book identified
			' by m_iPriceBookID.
			lrLookupPriceTempValue = DataAccess.LookupPricingDim("Panel SL Wide Sash Glass Triple", "0", lrTempWidth, lrTempHeight, lePricingCode, m_iPriceBookID)
			lrAddDimPriceMod = lrLookupPriceTempValue
			
			lrLocalAdjPriceMod = lrAddDimPriceMod
			
			'Add to previous PriceMod value to continue incrementing          
			lrTotalAdjPriceMod =  winPMC.GetPriceModValue( "Triple Thermo")
			' Adds the lookup value to whatever Triple Thermo already holds. For example, a stored
			' 100 plus a lookup of 40 gives 140, and the history logs total 140 with local 40 and
			' "+".
			lrTotalAdjPriceMod = (lrTotalAdjPriceMod + lrLocalAdjPriceMod)
			'Add rule otherwise - Creates PriceMod here			
			winPMC.SetPriceModValue( "Triple Thermo", lrTotalAdjPriceMod)
			
			AddPricingHistory("Triple Thermo", lrTotalAdjPriceMod, iUnit, -1, -1,-1, "+", 78120, lrLocalAdjPriceMod, False)
			
		End If
		
		' Same pattern as the triple rule, but for laminated sealed units; the amount accumulates
		' into Laminated Glass.
		If (winProps.QV4_Glass_GlazingMethodAnswer = "Laminated - Sealed Unit") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) AndAlso (winProps.QV2_Glass_GlassTypeAnswer = "Low-E/Argon") AndAlso (IsVisible(winProps.Q2_Glass_GlassType)) Then
			'Lookup price in Pricing Table based on the calculated Width and Height dimensions			
			lrTempWidth = winPMC.ContainingUnit.Width
			lrTempHeight = 0.0F
			lrLookupPriceTempValue = DataAccess.LookupPricingDim("Panel SL Wide Sash Glass Laminated", "0", lrTempWidth, lrTempHeight, lePricingCode, m_iPriceBookID)
			lrAddDimPriceMod = lrLookupPriceTempValue
			
			lrLocalAdjPriceMod = lrAddDimPriceMod
			
			'Add to previous PriceMod value to continue incrementing          
			lrTotalAdjPriceMod =  winPMC.GetPriceModValue( "Laminated Glass")
			' Accumulates rather than replaces, so an earlier Laminated Glass value is kept and
			' increased.
			lrTotalAdjPriceMod = (lrTotalAdjPriceMod + lrLocalAdjPriceMod)
			'Add rule otherwise - Creates PriceMod here			
			winPMC.SetPriceModValue( "Laminated Glass", lrTotalAdjPriceMod)
			
			AddPricingHistory("Laminated Glass", lrTotalAdjPriceMod, iUnit, -1, -1,-1, "+", 78121, lrLocalAdjPriceMod, False)
			
		End If
		
		' Applies only to series 19. The answer text must match exactly, including its
		' capitalisation, for the rule to fire.
		If (winProps.iSeriesID = 19) AndAlso (winProps.QV2_Glass_GlassTypeAnswer = "Internal Blinds (Raise/Lower, TIlt)") AndAlso (IsVisible(winProps.Q2_Glass_GlassType)) Then
			'Lookup price in Pricing Table based on the calculated Width and Height dimensions			
			lrTempWidth = winPMC.ContainingUnit.Width
			lrTempHeight = 0.0F
			lrLookupPriceTempValue = DataAccess.LookupPricingDim("Panel SL Wide Sash Glass Blinds", "0", lrTempWidth, lrTempHeight, lePricingCode, m_iPriceBookID)
			lrAddDimPriceMod = lrLookupPriceTempValue
			
			lrLocalAdjPriceMod = lrAddDimPriceMod
			
			'Add rule otherwise - Creates PriceMod here			
			winPMC.SetPriceModValue( "Internal Blinds", lrAddDimPriceMod)
			
			' Logged with "=", because the lookup value replaces any earlier Internal Blinds
			' amount.
			AddPricingHistory("Internal Blinds", lrAddDimPriceMod, iUnit, -1, -1,-1, "=", 78122, lrLocalAdjPriceMod, False)
			
		End If
		
		' Tests only the stored answer, with no IsVisible check, so it fires whenever the answer
		' text matches.
		If (winProps.QV2_Glass_GlassTypeAnswer = "Bronze, Low-E/Argon") Then
			'Lookup price in Pricing Table based on the calculated Width and Height dimensions			
			lrTempWidth = winPMC.ContainingUnit.Width
			lrTempHeight = 0.0F
			' Bronze and grey read the same table, so equal widths give equal amounts under
			' different modifier names.
			lrLookupPriceTempValue = DataAccess.LookupPricingDim("Panel SL Wide Sash Glass Bronze or Grey", "0", lrTempWidth, lrTempHeight, lePricingCode, m_iPriceBookID)
			lrAddDimPriceMod = lrLookupPriceTempValue
			
			lrLocalAdjPriceMod = lrAddDimPriceMod
			
			'Add rule otherwise - Creates PriceMod here			
			winPMC.SetPriceModValue( "Bronze Glass", lrAddDimPriceMod)
			
			AddPricingHistory("Bronze Glass", lrAddDimPriceMod, iUnit, -1, -1,-1, "=", 78123, lrLocalAdjPriceMod, False)
			
		End If
		
		' Compares the same field as the bronze rule against a different string, so at most one of
		' these two rules fires.
		If (winProps.QV2_Glass_GlassTypeAnswer = "Grey, Low-E/Argon") Then
			'Lookup price in Pricing Table based on the calculated Width and Height dimensions			
			lrTempWidth = winPMC.ContainingUnit.Width
			lrTempHeight = 0.0F
			lrLookupPriceTempValue = DataAccess.LookupPricingDim("Panel SL Wide Sash Glass Bronze or Grey", "0", lrTempWidth, lrTempHeight, lePricingCode, m_iPriceBookID)
			lrAddDimPriceMod = lrLookupPriceTempValue
			
			lrLocalAdjPriceMod = lrAddDimPriceMod
			
			'Add rule otherwise - Creates PriceMod here			
			winPMC.SetPriceModValue( "Grey Glass", lrAddDimPriceMod)
			
			AddPricingHistory("Grey Glass", lrAddDimPriceMod, iUnit, -1, -1,-1, "=", 78124, lrLocalAdjPriceMod, False)
			
		End If
		
	End Sub
	
	''' <summary>
	''' Glass option pricing used for series 5 and 4 when reached through R77196. Each rule
	''' overwrites its modifier with a width-based table price. Unlike R77169, Low E Argon Glass
	''' here gets a looked-up amount instead of zero.
	''' </summary>
	<JitInPKCachingAttribute()>  _
	Private Sub GeneratePriceMods_PB9_R77170(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim lrLocalAdjPriceMod As Single
		
		Dim lrAddDimPriceMod As Single
		
		Dim lrTempWidth As Single
		
		Dim lrTempHeight As Single
		
		Dim lrLookupPriceTempValue As Single
		
		Dim lePricingCode As PricingReturnCodes
		
		' Requires the Low-E/Argon answer and a visible glass type question.
		If (winProps.QV2_Glass_GlassTypeAnswer = "Low-E/Argon") AndAlso (IsVisible(winProps.Q2_Glass_GlassType)) Then
			'Lookup price in Pricing Table based on the calculated Width and Height dimensions			
			lrTempWidth = winPMC.ContainingUnit.Width
			lrTempHeight = 0.0F
			' Height is fixed at 0, so only the unit width drives this lookup.
			lrLookupPriceTempValue = DataAccess.LookupPricingDim("Slider Ren S2 Glass Option Low E", "0", lrTempWidth, lrTempHeight, lePricingCode, m_iPriceBookID)
			lrAddDimPriceMod = lrLookupPriceTempValue
			
			lrLocalAdjPriceMod = lrAddDimPriceMod
			
			'Add rule otherwise - Creates PriceMod here			
			winPMC.SetPriceModValue( "Low E Argon Glass", lrAddDimPriceMod)
			
			AddPricingHistory("Low E Argon Glass", lrAddDimPriceMod, iUnit, -1, -1,-1, "=", 78125, lrLocalAdjPriceMod, False)
			
		End If
		
		' As in R77169, bronze has no visibility check.
		If (winProps.QV2_Glass_GlassTypeAnswer = "Bronze, Low-E/Argon") Then
			'Lookup price in Pricing Table based on the calculated Width and Height dimensions			
			lrTempWidth = winPMC.ContainingUnit.Width
			lrTempHeight = 0.0F
			' Bronze and grey share this table; only the modifier name differs.
			lrLookupPriceTempValue = DataAccess.LookupPricingDim("Slider Ren S2 Glass Bronze Grey dbl", "0", lrTempWidth, lrTempHeight, lePricingCode, m_iPriceBookID)
			lrAddDimPriceMod = lrLookupPriceTempValue
			
			lrLocalAdjPriceMod = lrAddDimPriceMod
			
			'Add rule otherwise - Creates PriceMod here			
			winPMC.SetPriceModValue( "Bronze Glass", lrAddDimPriceMod)
			
			AddPricingHistory("Bronze Glass", lrAddDimPriceMod, iUnit, -1, -1,-1, "=", 78126, lrLocalAdjPriceMod, False)
			
		End If
		
		' Mutually exclusive with the bronze rule, because the same answer field is compared
		' against a different string.
		If (winProps.QV2_Glass_GlassTypeAnswer = "Grey, Low-E/Argon") Then
			'Lookup price in Pricing Table based on the calculated Width and Height dimensions			
			lrTempWidth = winPMC.ContainingUnit.Width
			lrTempHeight = 0.0F
			lrLookupPriceTempValue = DataAccess.LookupPricingDim("Slider Ren S2 Glass Bronze Grey dbl", "0", lrTempWidth, lrTempHeight, lePricingCode, m_iPriceBookID)
			lrAddDimPriceMod = lrLookupPriceTempValue
			
			lrLocalAdjPriceMod = lrAddDimPriceMod
			
			'Add rule otherwise - Creates PriceMod here			
			winPMC.SetPriceModValue( "Grey Glass", lrAddDimPriceMod)
			
			' Logged with "=" under UID 78127, replacing any earlier Grey Glass value.
			AddPricingHistory("Grey Glass", lrAddDimPriceMod, iUnit, -1, -1,-1, "=", 78127, lrLocalAdjPriceMod, False)
			
		End If
		
	End Sub
	
	''' <summary>
	''' Runs frame and hardware pricing. It first dispatches by series ID, then adds a jamb-width
	''' surcharge to Base Price and sets the lock modifiers. It finally branches on the window set's
	''' product type. Because several lock rules write the same names, their fixed order determines
	''' the final values.
	''' </summary>
	<JitInPKCachingAttribute()>  _
	Private Sub GeneratePriceMods_PB9_R77052(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		Dim lrTotalAdjPriceMod As Single
		
		Dim lrLocalAdjPriceMod As Single
		
		' Series 5, 6 and 21 are distinct values, so at most one of these three dispatches runs.
		If (winProps.iSeriesID = 5) Then
			GeneratePriceMods_PB9_R77197(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		
		If (winProps.iSeriesID = 6) Then
			GeneratePriceMods_PB9_R77201(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		
		If (winProps.iSeriesID = 21) Then
			GeneratePriceMods_PB9_R89413(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		
		' Series 5 or 6 with a positive, visible jamb width. A jamb width of zero or less adds
		' nothing.
		If ((winProps.iSeriesID = 5) AndAlso (winProps.QV12_Frame_JambWidthFloatValue>0.0F) AndAlso (IsVisible(winProps.Q12_Frame_JambWidthFreeNumeric))) OrElse ((winProps.iSeriesID = 6) AndAlso (winProps.QV12_Frame_JambWidthFloatValue>0.0F) AndAlso (IsVisible(winProps.Q12_Frame_JambWidthFreeNumeric))) Then
			lrTotalAdjPriceMod = 0.0F
			lrTotalAdjPriceMod = (lrTotalAdjPriceMod + 353.0F)
			' The surcharge alone is 353; it is kept as the local contribution for the history
			' entry.
			lrLocalAdjPriceMod = lrTotalAdjPriceMod
			
			'Modify PriceMod
			lrTotalAdjPriceMod =  winPMC.GetPriceModValue( "Base Price")
			' Adds to the current Base Price. For example, 1000 becomes 1353. This runs after the
			' series dispatch above, so any Base Price those calls set is increased, not replaced.
			lrTotalAdjPriceMod = (lrTotalAdjPriceMod + lrLocalAdjPriceMod)
			winPMC.SetPriceModValue( "Base Price", lrTotalAdjPriceMod)
			
			' Logged as "+" with total and local both shown, so the entry records the surcharge
			' and the resulting Base Price.
			AddPricingHistory("Base Price", lrTotalAdjPriceMod, iUnit, -1, -1,-1, "+", 79420, lrLocalAdjPriceMod, False)
			
		End If
		
		' A standard lock with regular backplate and keylock sets Keylock to 71; both hardware
		' questions must be visible.
		If (winProps.QV14_Hardware_LockTypeAnswer = "Standard w/ Regular Backplate") AndAlso (IsVisible(winProps.Q14_Hardware_LockType)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) Then
			lrTotalAdjPriceMod = 0.0F
			lrTotalAdjPriceMod = (lrTotalAdjPriceMod + 71.0F)
			'Continue with add rule UID 78017
			lrLocalAdjPriceMod = lrTotalAdjPriceMod
			
			'Add rule otherwise - Creates PriceMod here
			winPMC.SetPriceModValue( "Keylock", lrTotalAdjPriceMod)
			
			AddPricingHistory("Keylock", lrTotalAdjPriceMod, iUnit, -1, -1,-1, "=", 78017, lrLocalAdjPriceMod, False)
			
		End If
		
		' The doubled quote inside the literal is VB's escape for one quote character, so the
		' answer compared is the text with D in quotes.
		If (winProps.QV14_Hardware_LockTypeAnswer = "Standard w/ ""D"" Backplate") AndAlso (IsVisible(winProps.Q14_Hardware_LockType)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "No Key Lock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) Then
			lrTotalAdjPriceMod = 0.0F
			lrTotalAdjPriceMod = (lrTotalAdjPriceMod + 29.0F)
			'Continue with add rule UID 78018
			lrLocalAdjPriceMod = lrTotalAdjPriceMod
			
			'Add rule otherwise - Creates PriceMod here
			winPMC.SetPriceModValue( "D No Keylock", lrTotalAdjPriceMod)
			
			AddPricingHistory("D No Keylock", lrTotalAdjPriceMod, iUnit, -1, -1,-1, "=", 78018, lrLocalAdjPriceMod, False)
			
		End If
		
		' Same backplate as the rule above but with a keylock, priced at 71 under D With Keylock.
		If (winProps.QV14_Hardware_LockTypeAnswer = "Standard w/ ""D"" Backplate") AndAlso (IsVisible(winProps.Q14_Hardware_LockType)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) Then
			lrTotalAdjPriceMod = 0.0F
			lrTotalAdjPriceMod = (lrTotalAdjPriceMod + 71.0F)
			'Continue with add rule UID 78019
			lrLocalAdjPriceMod = lrTotalAdjPriceMod
			
			'Add rule otherwise - Creates PriceMod here
			winPMC.SetPriceModValue( "D With Keylock", lrTotalAdjPriceMod)
			
			AddPricingHistory("D With Keylock", lrTotalAdjPriceMod, iUnit, -1, -1,-1, "=", 78019, lrLocalAdjPriceMod, False)
			
		End If
		
		' A mortise lock without a key lock sets Mortise No Keylock to 147.
		If (winProps.QV14_Hardware_LockTypeAnswer = "Mortise One Point") AndAlso (IsVisible(winProps.Q14_Hardware_LockType)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "No Key Lock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) Then
			lrTotalAdjPriceMod = 0.0F
			lrTotalAdjPriceMod = (lrTotalAdjPriceMod + 147.0F)
			'Continue with add rule UID 78020
			lrLocalAdjPriceMod = lrTotalAdjPriceMod
			
			'Add rule otherwise - Creates PriceMod here
			winPMC.SetPriceModValue( "Mortise No Keylock", lrTotalAdjPriceMod)
			
			AddPricingHistory("Mortise No Keylock", lrTotalAdjPriceMod, iUnit, -1, -1,-1, "=", 78020, lrLocalAdjPriceMod, False)
			
		End If
		
		' AndAlso binds tighter than OrElse in VB, so this is three alternatives: folding door
		' with center panel operating left, folding door with center panel operating right, or a
		' stationary door. Each one also needs Mortise One Point and No Key Lock, both visible.
		' Any match also satisfied the rule above, and because this block runs later it overwrites
		' that 147.
		If (winProps.iPType = ProductTypes.SlidingPatioDoorFoldingWSP) AndAlso (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") AndAlso (IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) AndAlso (winProps.QV14_Hardware_LockTypeAnswer = "Mortise One Point") AndAlso (IsVisible(winProps.Q14_Hardware_LockType)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "No Key Lock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) OrElse (winProps.iPType = ProductTypes.SlidingPatioDoorFoldingWSP) AndAlso (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") AndAlso (IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) AndAlso (winProps.QV14_Hardware_LockTypeAnswer = "Mortise One Point") AndAlso (IsVisible(winProps.Q14_Hardware_LockType)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "No Key Lock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) OrElse (winProps.iPType = ProductTypes.SlidingPatioDoorStationaryWSP) AndAlso (winProps.QV14_Hardware_LockTypeAnswer = "Mortise One Point") AndAlso (IsVisible(winProps.Q14_Hardware_LockType)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "No Key Lock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) Then
			' No constant is added, so the stored value is 0.
			lrTotalAdjPriceMod = 0.0F
			'Continue with add rule UID 78021
			lrLocalAdjPriceMod = lrTotalAdjPriceMod
			
			'Add rule otherwise - Creates PriceMod here
			winPMC.SetPriceModValue( "Mortise No Keylock", lrTotalAdjPriceMod)
			
			' Logged as "=" with 0 under UID 78021, after the 147 entry from UID 78020.
			AddPricingHistory("Mortise No Keylock", lrTotalAdjPriceMod, iUnit, -1, -1,-1, "=", 78021, lrLocalAdjPriceMod, False)
			
		End If
		
		' The Color Match lock color gives 201. Together with the next rule, it covers every
		' visible lock color answer.
		If (winProps.QV14_Hardware_LockTypeAnswer = "Mortise One Point") AndAlso (IsVisible(winProps.Q14_Hardware_LockType)) AndAlso (winProps.QV16_Hardware_LockColorAnswer = "Color Match") AndAlso (IsVisible(winProps.Q16_Hardware_LockColor)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) Then
			lrTotalAdjPriceMod = 0.0F
			lrTotalAdjPriceMod = (lrTotalAdjPriceMod + 201.0F)
			'Continue with add rule UID 78022
			lrLocalAdjPriceMod = lrTotalAdjPriceMod
			
			'Add rule otherwise - Creates PriceMod here
			winPMC.SetPriceModValue( "Mortise With Keylock", lrTotalAdjPriceMod)
			
			AddPricingHistory("Mortise With Keylock", lrTotalAdjPriceMod, iUnit, -1, -1,-1, "=", 78022, lrLocalAdjPriceMod, False)
			
		End If
		
		' Any other lock color gives 284. If the lock color question is hidden, neither this nor
		' the previous rule sets Mortise With Keylock.
		If (winProps.QV14_Hardware_LockTypeAnswer = "Mortise One Point") AndAlso (IsVisible(winProps.Q14_Hardware_LockType)) AndAlso (winProps.QV16_Hardware_LockColorAnswer <> "Color Match") AndAlso (IsVisible(winProps.Q16_Hardware_LockColor)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) Then
			lrTotalAdjPriceMod = 0.0F
			lrTotalAdjPriceMod = (lrTotalAdjPriceMod + 284.0F)
			'Continue with add rule UID 78023
			lrLocalAdjPriceMod = lrTotalAdjPriceMod
			
			'Add rule otherwise - Creates PriceMod here
			winPMC.SetPriceModValue( "Mortise With Keylock", lrTotalAdjPriceMod)
			
			AddPricingHistory("Mortise With Keylock", lrTotalAdjPriceMod, iUnit, -1, -1,-1, "=", 78023, lrLocalAdjPriceMod, False)
			
		End If
		
		' Uses the same three-way structure as the No Key Lock rule, but for With Keylock. It runs
		' after the 201 and 284 rules so it can reduce their result.
		If (winProps.iPType = ProductTypes.SlidingPatioDoorFoldingWSP) AndAlso (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") AndAlso (IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) AndAlso (winProps.QV14_Hardware_LockTypeAnswer = "Mortise One Point") AndAlso (IsVisible(winProps.Q14_Hardware_LockType)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) OrElse (winProps.iPType = ProductTypes.SlidingPatioDoorFoldingWSP) AndAlso (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") AndAlso (IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) AndAlso (winProps.QV14_Hardware_LockTypeAnswer = "Mortise One Point") AndAlso (IsVisible(winProps.Q14_Hardware_LockType)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) OrElse (winProps.iPType = ProductTypes.SlidingPatioDoorStationaryWSP) AndAlso (winProps.QV14_Hardware_LockTypeAnswer = "Mortise One Point") AndAlso (IsVisible(winProps.Q14_Hardware_LockType)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) Then
			lrTotalAdjPriceMod = 0.0F
			' The 147 here is the amount to remove, not a price to store.
			lrTotalAdjPriceMod = (lrTotalAdjPriceMod + 147.0F)
			'Continue with add rule UID 78025
			lrLocalAdjPriceMod = lrTotalAdjPriceMod
			
			lrTotalAdjPriceMod =  winPMC.GetPriceModValue( "Mortise With Keylock")
			' Subtracts from the current value. For example, 201 - 147 = 54 for Color Match and
			' 284 - 147 = 137 otherwise.
			lrTotalAdjPriceMod = (lrTotalAdjPriceMod - lrLocalAdjPriceMod)
			
			winPMC.SetPriceModValue( "Mortise With Keylock", lrTotalAdjPriceMod)
			
			' Logged with "-" so the history shows the reduction of 147 and the remaining total.
			AddPricingHistory("Mortise With Keylock", lrTotalAdjPriceMod, iUnit, -1, -1,-1, "-", 78025, lrLocalAdjPriceMod, False)
			
		End If
		
		' Tests the window set's product type in wsProps. Together with the next test it is
		' complementary, so exactly one of R77251 and R77252 runs.
		If (wsProps.iWSPType = ProductTypes.SlidingPatioDoorSet) Then
			GeneratePriceMods_PB9_R77251(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		
		If Not (wsProps.iWSPType = ProductTypes.SlidingPatioDoorSet) Then
			GeneratePriceMods_PB9_R77252(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		
	End Sub
	
	''' <summary>
	''' Splits on the window's own product type in winProps, not the set's. Exactly one of R77248
	''' and R77249 runs, depending on whether that type is SlidingPatioDoorSet.
	''' </summary>
	<JitInPKCachingAttribute()>  _
	Private Sub GeneratePriceMods_PB9_R77197(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If Not (winProps.iPType = ProductTypes.SlidingPatioDoorSet) Then
			GeneratePriceMods_PB9_R77248(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		
		If (winProps.iPType = ProductTypes.SlidingPatioDoorSet) Then
			GeneratePriceMods_PB9_R77249(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		
	End Sub
	
#End Region 'Main Rules
	#End Region 'Rule Generated Methods (PriceMods)
	
	
	
End Class
