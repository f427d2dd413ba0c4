' Computes the "Base Price" price mod for triple-door units by reading pricing grids keyed by the
' containing unit's width and the class's m_iPriceBookID. R88595 chooses one of two rule trees
' from the jamb-depth answer text. Each tree first writes a default ODY base price, then asks
' custom conditions and branding answers and calls further rules that write the same "Base Price"
' name again, in a fixed order. Every leaf rule picks one of two grids by comparing
' DV24_FrameHeightValue with 81.5 and records what it set through AddPricingHistory, using its own
' history ID. Condition results are cached on winProps as CF_ values paired with CFNotSet_ flags,
' so later rules reuse a result instead of asking again.
Option Strict Off
Option Explicit On

Imports System
Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
	Inherits NonCS_Pricing


#Region "GeneratePriceMods Methods..."

#Region "GeneratePriceMods_PB7_R88933..."

	''' <summary>
	''' Prices from the XOX 7 ODYNUA grids. The two height tests are exact complements, so for any
	''' ordinary number one grid is read and one history row is written. Example: a
	''' DV24_FrameHeightValue of 80 passes 80 &lt;= 81.5 and uses the "...XOX 7 610" grid with
	''' history ID 88934. A value of 81.6 uses the "...XOX 7 80" grid with ID 88935. A NaN height
	''' fails both comparisons, so nothing is set.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R88933(ByVal wsProps As WindowSetInfo_PB7,ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7,ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		' dDouble first carries the width into the lookup, then is overwritten with the looked-up
		' price, so AddPricingHistory receives the price in both its value and its last numeric
		' argument.
		Dim dDouble As Double
		Dim dBasePrice As Double

		'
		' Call custom method for each formula...
		'
		If winProps.DV24_FrameHeightValue <= 81.5# Then
			'
			' [Pricing].[2023 ODYNUA Triple Door Base Price XOX 7 610] [Grids].[Sheet1]
			'
			dDouble = winPMC.ContainingUnit.Width
			' The lookup uses the containing unit's width as the dimension, with the other
			' arguments fixed at "0", 0.0 and 0, plus m_iPriceBookID. The same width can therefore
			' price differently under another price book.
			dBasePrice = DataAccess.LookupPricingDim("2023 ODYNUA Triple Door Base Price XOX 7 610", _
			    "0", dDouble, 0.0, 0, m_iPriceBookID)
			dDouble = dBasePrice
			
			' Written under the name "Base Price"; any rule that runs later for the same container
			' writes that same name again.
			winPMC.SetPriceModValue("Base Price", dBasePrice)
			Call AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", _
			    88934, dDouble, false)
		End If

		' Because this is a strict >, a height of exactly 81.5 belongs to the first branch, never
		' this one.
		If winProps.DV24_FrameHeightValue > 81.5# Then
			'
			' [Pricing].[2023 ODYNUA Triple Door Base Price XOX 7 80] [Grids].[Sheet1]
			'
			dDouble = winPMC.ContainingUnit.Width
			dBasePrice = DataAccess.LookupPricingDim("2023 ODYNUA Triple Door Base Price XOX 7 80", _
			    "0", dDouble, 0.0, 0, m_iPriceBookID)
			dDouble = dBasePrice
			
			winPMC.SetPriceModValue("Base Price", dBasePrice)
			Call AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", _
			    88935, dDouble, false)
		End If

	End Sub

#End Region

#Region "GeneratePriceMods_PB7_R88948..."

	''' <summary>
	''' Same two-branch shape as R88933, reading the ODYOREA XOX 7 grids with history IDs 88949
	''' (height up to 81.5) and 88950 (above).
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R88948(ByVal wsProps As WindowSetInfo_PB7,ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7,ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		Dim dDouble As Double
		Dim dBasePrice As Double

		'
		' Call custom method for each formula...
		'
		If winProps.DV24_FrameHeightValue <= 81.5# Then
			'
			' [Pricing].[2023 ODYOREA Triple Door Base Price XOX 7 610] [Grids].[Sheet1]
			'
			dDouble = winPMC.ContainingUnit.Width
			dBasePrice = DataAccess.LookupPricingDim("2023 ODYOREA Triple Door Base Price XOX 7 610", _
			    "0", dDouble, 0.0, 0, m_iPriceBookID)
			dDouble = dBasePrice
			
			winPMC.SetPriceModValue("Base Price", dBasePrice)
			Call AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", _
			    88949, dDouble, false)
		End If

		If winProps.DV24_FrameHeightValue > 81.5# Then
			'
			' [Pricing].[2023 ODYOREA Triple Door Base Price XOX 7 80] [Grids].[Sheet1]
			'
			dDouble = winPMC.ContainingUnit.Width
			dBasePrice = DataAccess.LookupPricingDim("2023 ODYOREA Triple Door Base Price XOX 7 80", _
			    "0", dDouble, 0.0, 0, m_iPriceBookID)
			dDouble = dBasePrice
			
			winPMC.SetPriceModValue("Base Price", dBasePrice)
			Call AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", _
			    88950, dDouble, false)
		End If

	End Sub

#End Region

#Region "GeneratePriceMods_PB7_R89393..."

	''' <summary>
	''' Same shape again with the ODYB6045 XOX 7 grids; history IDs 89394 (height up to 81.5) and
	''' 89395 (above).
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R89393(ByVal wsProps As WindowSetInfo_PB7,ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7,ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		Dim dDouble As Double
		Dim dBasePrice As Double

		'
		' Call custom method for each formula...
		'
		If winProps.DV24_FrameHeightValue <= 81.5# Then
			'
			' [Pricing].[2023 ODYB6045 Triple Door Base Price XOX 7 610] [Grids].[Sheet1]
			'
			dDouble = winPMC.ContainingUnit.Width
			dBasePrice = DataAccess.LookupPricingDim("2023 ODYB6045 Triple Door Base Price XOX 7 610", _
			    "0", dDouble, 0.0, 0, m_iPriceBookID)
			dDouble = dBasePrice
			
			winPMC.SetPriceModValue("Base Price", dBasePrice)
			Call AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", _
			    89394, dDouble, false)
		End If

		If winProps.DV24_FrameHeightValue > 81.5# Then
			'
			' [Pricing].[2023 ODYB6045 Triple Door Base Price XOX 7 80] [Grids].[Sheet1]
			'
			dDouble = winPMC.ContainingUnit.Width
			dBasePrice = DataAccess.LookupPricingDim("2023 ODYB6045 Triple Door Base Price XOX 7 80", _
			    "0", dDouble, 0.0, 0, m_iPriceBookID)
			dDouble = dBasePrice
			
			winPMC.SetPriceModValue("Base Price", dBasePrice)
			Call AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", _
			    89395, dDouble, false)
		End If

	End Sub

#End Region

#Region "GeneratePriceMods_PB7_R88595..."

	''' <summary>
	''' Entry point of the OXO tree. It routes by exact match of the jamb-depth answer text, inch
	''' mark included. The two groups of strings do not overlap, so at most one sub-rule runs. Any
	''' other answer, including an empty one, matches neither test and sets no base price here.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R88595(ByVal wsProps As WindowSetInfo_PB7,ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7,ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		'
		' Call Sub-Rules...
		'
		If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") _
		    OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""")Then
			' Both "5 1/2""" and "5 3/8""" share the OXO 5 tree.
			Call GeneratePriceMods_PB7_R88596(wsProps, winProps, gaProps,winPMC, iUnit)
		End If

		If (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") _
		    OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""")Then
			' Both "7 1/4""" and "6 5/8""" share the OXO 7 tree.
			Call GeneratePriceMods_PB7_R88597(wsProps, winProps, gaProps,winPMC, iUnit)
		End If

	End Sub

#End Region

#Region "GeneratePriceMods_PB7_R88596..."

	''' <summary>
	''' Builds the OXO 5 base price in layers. The default ODY grid price is written first. Then
	''' each matching override writes "Base Price" again in this order: the client-group rule
	''' R88917, Oreana R88951, B6045 R89396, then the Nuance/Omega/Standard rule R88936. Reordering
	''' these calls changes which write comes last.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R88596(ByVal wsProps As WindowSetInfo_PB7,ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7,ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		Dim dDouble As Double
		Dim dBasePrice As Double
		' Collects the Nuance/Omega/Standard decision, which is built up over three steps below.
		Dim bCondition As Boolean

		'
		' Call custom method for each formula...
		'
		If winProps.DV24_FrameHeightValue <= 81.5# Then
			'
			' [Pricing].[2023 ODY Triple Door Base Price OXO 5 610] [Grids].[Sheet1]
			'
			dDouble = winPMC.ContainingUnit.Width
			dBasePrice = DataAccess.LookupPricingDim("2023 ODY Triple Door Base Price OXO 5 610", _
			    "0", dDouble, 0.0, 0, m_iPriceBookID)
			dDouble = dBasePrice
			
			' This default is written unconditionally (for any non-NaN height), before any
			' override below.
			winPMC.SetPriceModValue("Base Price", dBasePrice)
			Call AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", _
			    88559, dDouble, false)
		End If

		If winProps.DV24_FrameHeightValue > 81.5# Then
			'
			' [Pricing].[2023 ODY Triple Door Base Price OXO 5 80] [Grids].[Sheet1]
			'
			dDouble = winPMC.ContainingUnit.Width
			dBasePrice = DataAccess.LookupPricingDim("2023 ODY Triple Door Base Price OXO 5 80", _
			    "0", dDouble, 0.0, 0, m_iPriceBookID)
			dDouble = dBasePrice
			
			winPMC.SetPriceModValue("Base Price", dBasePrice)
			Call AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", _
			    88560, dDouble, false)
		End If

		'
		' Call custom condition method, if necessary...
		'
		If winProps.CFNotSet_IsClientGroupCASTLE Then
			' Lazy evaluation. The CFNotSet_ flag stays true until the condition has been asked
			' once; clearing it afterwards makes every later check on this winProps reuse the
			' cached CF_ value instead of calling CustomCondition.
			winProps.CF_IsClientGroupCASTLE = _
			    CustomCondition("IsClientGroupCASTLE", _
			    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
			winProps.CFNotSet_IsClientGroupCASTLE = False
		End If

		' Short-circuit chain: each later group is asked only when all earlier ones came out
		' false. Once one is true, the rest are not asked in this pass, and their CF_ fields keep
		' whatever winProps already held.
		If Not winProps.CF_IsClientGroupCASTLE Then
		
			'
			' Call custom condition method, if necessary...
			'
			If winProps.CFNotSet_IsClientGroupTIMBR Then
				winProps.CF_IsClientGroupTIMBR = _
				    CustomCondition("IsClientGroupTIMBR", _
				    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsClientGroupTIMBR = False
			End If

			If Not winProps.CF_IsClientGroupTIMBR Then
		
				'
				' Call custom condition method, if necessary...
				'
				If winProps.CFNotSet_IsClientGroupBMR Then
					winProps.CF_IsClientGroupBMR = _
					    CustomCondition("IsClientGroupBMR", _
					    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsClientGroupBMR = False
				End If

				If Not winProps.CF_IsClientGroupBMR Then
		
					'
					' Call custom condition method, if necessary...
					'
					If winProps.CFNotSet_IsClientGroupILDCO Then
						' The condition is requested by the name "IsClientGroupILDC-O", while its
						' result is cached in the ILDCO fields.
						winProps.CF_IsClientGroupILDCO = _
						    CustomCondition("IsClientGroupILDC-O", _
						    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
						winProps.CFNotSet_IsClientGroupILDCO = False
					End If

					If Not winProps.CF_IsClientGroupILDCO Then
		
						'
						' Call custom condition method, if necessary...
						'
						If winProps.CFNotSet_isClientIDR5080 Then
							winProps.CF_isClientIDR5080 = _
							    CustomCondition("isClientIDR5080", _
							    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
							winProps.CFNotSet_isClientIDR5080 = False
						End If

					End If
				End If
			End If
		End If

		' Reads all five cached flags, including any that the chain above did not ask. Example:
		' CASTLE true means R88917 runs without TIMBR, BMR, ILDCO or IDR5080 ever being evaluated.
		If winProps.CF_IsClientGroupCASTLE _
		    OrElse winProps.CF_IsClientGroupTIMBR _
		    OrElse winProps.CF_IsClientGroupBMR _
		    OrElse winProps.CF_IsClientGroupILDCO _
		    OrElse winProps.CF_isClientIDR5080 Then
			Call GeneratePriceMods_PB7_R88917(wsProps, winProps, gaProps, winPMC, _
			    iUnit)
		End If

		' The Oreana test is independent of the client-group result, so R88917 and R88951 can both
		' run; R88951 writes last.
		If winProps.QV35_UnitType_ProductBrandingAnswer = "Oreana" Then
			Call GeneratePriceMods_PB7_R88951(wsProps, winProps, gaProps, winPMC, _
			    iUnit)
		End If

		'
		' Call custom condition method, if necessary...
		'
		If winProps.CFNotSet_IsClientIDB6045 Then
			' Cached the same way and checked whatever the branding, so a B6045 client's price
			' overrides both earlier overrides.
			winProps.CF_IsClientIDB6045 = _
			    CustomCondition("IsClientIDB6045", _
			    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
			winProps.CFNotSet_IsClientIDB6045 = False
		End If

		If winProps.CF_IsClientIDB6045 Then
			Call GeneratePriceMods_PB7_R89396(wsProps, winProps, gaProps, winPMC, _
			    iUnit)
		End If

		' Example: "Nuance" or "Omega" sets bCondition to true and skips both client checks. With
		' "Standard", IDR1478 is asked first, and IDR1618 only when IDR1478 is false. Any other
		' branding leaves bCondition false, so R88936 is not called.
		bCondition = (winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance") _
			OrElse (winProps.QV35_UnitType_ProductBrandingAnswer = "Omega")

		If Not bCondition Then
			If winProps.QV35_UnitType_ProductBrandingAnswer = "Standard" Then
				'
				' Call custom condition method, if necessary...
				'
				If winProps.CFNotSet_IsClientIDR1478 Then
					winProps.CF_IsClientIDR1478 = _
					    CustomCondition("IsClientIDR1478", _
					    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsClientIDR1478 = False
				End If
				' Replaces rather than combines: with "Standard" branding, bCondition now equals
				' the IDR1478 result.
				bCondition = winProps.CF_IsClientIDR1478
			End If
		End If

		If Not bCondition Then
			' The Standard test is repeated because bCondition can be false here for two reasons:
			' a non-Standard branding, or a false IDR1478.
			If winProps.QV35_UnitType_ProductBrandingAnswer = "Standard" Then
				'
				' Call custom condition method, if necessary...
				'
				If winProps.CFNotSet_IsClientIDR1618 Then
					winProps.CF_IsClientIDR1618 = _
					    CustomCondition("IsClientIDR1618", _
					    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsClientIDR1618 = False
				End If
				bCondition = winProps.CF_IsClientIDR1618
			End If
		End If

		' The last override in this tree, so when it runs its grid price is the final "Base Price"
		' write of R88596.
		If bCondition Then
			Call GeneratePriceMods_PB7_R88936(wsProps, winProps, gaProps, winPMC, _
			    iUnit)
		End If

	End Sub

#End Region

#Region "GeneratePriceMods_PB7_R88917..."

	''' <summary>
	''' TIMBR-group OXO 5 grids. Here the lower-height branch records history ID 88916 and the upper
	''' branch records 88915.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R88917(ByVal wsProps As WindowSetInfo_PB7,ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7,ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		Dim dDouble As Double
		Dim dBasePrice As Double

		'
		' Call custom method for each formula...
		'
		If winProps.DV24_FrameHeightValue <= 81.5# Then
			'
			' [Pricing].[2023 ODYTMBR Triple Door Base Price OXO 5 610] [Grids].[Sheet1]
			'
			dDouble = winPMC.ContainingUnit.Width
			dBasePrice = DataAccess.LookupPricingDim("2023 ODYTMBR Triple Door Base Price OXO 5 610", _
			    "0", dDouble, 0.0, 0, m_iPriceBookID)
			dDouble = dBasePrice
			
			winPMC.SetPriceModValue("Base Price", dBasePrice)
			Call AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", _
			    88916, dDouble, false)
		End If

		If winProps.DV24_FrameHeightValue > 81.5# Then
			'
			' [Pricing].[2023 ODYTMBR Triple Door Base Price OXO 5 80] [Grids].[Sheet1]
			'
			dDouble = winPMC.ContainingUnit.Width
			dBasePrice = DataAccess.LookupPricingDim("2023 ODYTMBR Triple Door Base Price OXO 5 80", _
			    "0", dDouble, 0.0, 0, m_iPriceBookID)
			dDouble = dBasePrice
			
			winPMC.SetPriceModValue("Base Price", dBasePrice)
			Call AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", _
			    88915, dDouble, false)
		End If

	End Sub

#End Region

#Region "GeneratePriceMods_PB7_R88951..."

	''' <summary>
	''' Oreana OXO 5 grids with history IDs 88952 (height up to 81.5) and 88953 (above).
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R88951(ByVal wsProps As WindowSetInfo_PB7,ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7,ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		Dim dDouble As Double
		Dim dBasePrice As Double

		'
		' Call custom method for each formula...
		'
		If winProps.DV24_FrameHeightValue <= 81.5# Then
			'
			' [Pricing].[2023 ODYOREA Triple Door Base Price OXO 5 610] [Grids].[Sheet1]
			'
			dDouble = winPMC.ContainingUnit.Width
			dBasePrice = DataAccess.LookupPricingDim("2023 ODYOREA Triple Door Base Price OXO 5 610", _
			    "0", dDouble, 0.0, 0, m_iPriceBookID)
			dDouble = dBasePrice
			
			winPMC.SetPriceModValue("Base Price", dBasePrice)
			Call AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", _
			    88952, dDouble, false)
		End If

		If winProps.DV24_FrameHeightValue > 81.5# Then
			'
			' [Pricing].[2023 ODYOREA Triple Door Base Price OXO 5 80] [Grids].[Sheet1]
			'
			dDouble = winPMC.ContainingUnit.Width
			dBasePrice = DataAccess.LookupPricingDim("2023 ODYOREA Triple Door Base Price OXO 5 80", _
			    "0", dDouble, 0.0, 0, m_iPriceBookID)
			dDouble = dBasePrice
			
			winPMC.SetPriceModValue("Base Price", dBasePrice)
			Call AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", _
			    88953, dDouble, false)
		End If

	End Sub

#End Region

#Region "GeneratePriceMods_PB7_R89396..."

	''' <summary>
	''' B6045 OXO 5 grids with history IDs 89397 (height up to 81.5) and 89398 (above).
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R89396(ByVal wsProps As WindowSetInfo_PB7,ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7,ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		Dim dDouble As Double
		Dim dBasePrice As Double

		'
		' Call custom method for each formula...
		'
		If winProps.DV24_FrameHeightValue <= 81.5# Then
			'
			' [Pricing].[2023 ODYB6045 Triple Door Base Price OXO 5 610] [Grids].[Sheet1]
			'
			dDouble = winPMC.ContainingUnit.Width
			dBasePrice = DataAccess.LookupPricingDim("2023 ODYB6045 Triple Door Base Price OXO 5 610", _
			    "0", dDouble, 0.0, 0, m_iPriceBookID)
			dDouble = dBasePrice
			
			winPMC.SetPriceModValue("Base Price", dBasePrice)
			Call AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", _
			    89397, dDouble, false)
		End If

		If winProps.DV24_FrameHeightValue > 81.5# Then
			'
			' [Pricing].[2023 ODYB6045 Triple Door Base Price OXO 5 80] [Grids].[Sheet1]
			'
			dDouble = winPMC.ContainingUnit.Width
			dBasePrice = DataAccess.LookupPricingDim("2023 ODYB6045 Triple Door Base Price OXO 5 80", _
			    "0", dDouble, 0.0, 0, m_iPriceBookID)
			dDouble = dBasePrice
			
			winPMC.SetPriceModValue("Base Price", dBasePrice)
			Call AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", _
			    89398, dDouble, false)
		End If

	End Sub

#End Region

#Region "GeneratePriceMods_PB7_R88936..."

	''' <summary>
	''' Nuance OXO 5 grids with history IDs 88937 and 88938. It is reached from R88596 only when
	''' bCondition ends up true.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R88936(ByVal wsProps As WindowSetInfo_PB7,ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7,ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		Dim dDouble As Double
		Dim dBasePrice As Double

		'
		' Call custom method for each formula...
		'
		If winProps.DV24_FrameHeightValue <= 81.5# Then
			'
			' [Pricing].[2023 ODYNUA Triple Door Base Price OXO 5 610] [Grids].[Sheet1]
			'
			dDouble = winPMC.ContainingUnit.Width
			dBasePrice = DataAccess.LookupPricingDim("2023 ODYNUA Triple Door Base Price OXO 5 610", _
			    "0", dDouble, 0.0, 0, m_iPriceBookID)
			dDouble = dBasePrice
			
			winPMC.SetPriceModValue("Base Price", dBasePrice)
			Call AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", _
			    88937, dDouble, false)
		End If

		If winProps.DV24_FrameHeightValue > 81.5# Then
			'
			' [Pricing].[2023 ODYNUA Triple Door Base Price OXO 5 80] [Grids].[Sheet1]
			'
			dDouble = winPMC.ContainingUnit.Width
			dBasePrice = DataAccess.LookupPricingDim("2023 ODYNUA Triple Door Base Price OXO 5 80", _
			    "0", dDouble, 0.0, 0, m_iPriceBookID)
			dDouble = dBasePrice
			
			winPMC.SetPriceModValue("Base Price", dBasePrice)
			Call AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", _
			    88938, dDouble, false)
		End If

	End Sub

#End Region

#Region "GeneratePriceMods_PB7_R88597..."

	''' <summary>
	''' OXO 7 counterpart of R88596. It follows the same default-then-override order and uses the
	''' same cached winProps conditions, but reads ODY OXO 7 grids and calls R88920, R88954, R89399
	''' and R88939. Any condition already asked for this winProps is reused without another
	''' CustomCondition call.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB7_R88597(ByVal wsProps As WindowSetInfo_PB7,ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7,ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		Dim dDouble As Double
		Dim dBasePrice As Double
		Dim bCondition As Boolean

		'
		' Call custom method for each formula...
		'
		If winProps.DV24_FrameHeightValue <= 81.5# Then
			'
			' [Pricing].[2023 ODY Triple Door Base Price OXO 7 610] [Grids].[Sheet1]
			'
			dDouble = winPMC.ContainingUnit.Width
			dBasePrice = DataAccess.LookupPricingDim("2023 ODY Triple Door Base Price OXO 7 610", _
			    "0", dDouble, 0.0, 0, m_iPriceBookID)
			dDouble = dBasePrice
			
			' The default OXO 7 price; any matching override below writes the same name again
			' later.
			winPMC.SetPriceModValue("Base Price", dBasePrice)
			Call AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", _
			    88598, dDouble, false)
		End If

		If winProps.DV24_FrameHeightValue > 81.5# Then
			'
			' [Pricing].[2023 ODY Triple Door Base Price OXO 7 80] [Grids].[Sheet1]
			'
			dDouble = winPMC.ContainingUnit.Width
			dBasePrice = DataAccess.LookupPricingDim("2023 ODY Triple Door Base Price OXO 7 80", _
			    "0", dDouble, 0.0, 0, m_iPriceBookID)
			dDouble = dBasePrice
			
			winPMC.SetPriceModValue("Base Price", dBasePrice)
			Call AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", _
			    88599, dDouble, false)
		End If

		'
		' Call custom condition method, if necessary...
		'
		If winProps.CFNotSet_IsClientGroupCASTLE Then
			' Shares the CFNotSet_/CF_ pair with R88596, so the result is cached once for this
			' winProps whichever rule asks first.
			winProps.CF_IsClientGroupCASTLE = _
			    CustomCondition("IsClientGroupCASTLE", _
			    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
			winProps.CFNotSet_IsClientGroupCASTLE = False
		End If

		' As in the OXO 5 tree, each group is asked only when the previous ones are false.
		If Not winProps.CF_IsClientGroupCASTLE Then
		
			'
			' Call custom condition method, if necessary...
			'
			If winProps.CFNotSet_IsClientGroupTIMBR Then
				winProps.CF_IsClientGroupTIMBR = _
				    CustomCondition("IsClientGroupTIMBR", _
				    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsClientGroupTIMBR = False
			End If

			If Not winProps.CF_IsClientGroupTIMBR Then
		
				'
				' Call custom condition method, if necessary...
				'
				If winProps.CFNotSet_IsClientGroupBMR Then
					winProps.CF_IsClientGroupBMR = _
					    CustomCondition("IsClientGroupBMR", _
					    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsClientGroupBMR = False
				End If

				If Not winProps.CF_IsClientGroupBMR Then
		
					'
					' Call custom condition method, if necessary...
					'
					If winProps.CFNotSet_IsClientGroupILDCO Then
						winProps.CF_IsClientGroupILDCO = _
						    CustomCondition("IsClientGroupILDC-O", _
						    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
						winProps.CFNotSet_IsClientGroupILDCO = False
					End If

					If Not winProps.CF_IsClientGroupILDCO Then
		
						'
						' Call custom condition method, if necessary...
						'
						If winProps.CFNotSet_isClientIDR5080 Then
							winProps.CF_isClientIDR5080 = _
							    CustomCondition("isClientIDR5080", _
							    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
							winProps.CFNotSet_isClientIDR5080 = False
						End If

					End If
				End If
			End If
		End If

		' Example: BMR true with CASTLE and TIMBR false calls R88920, and ILDCO and IDR5080 are
		' not asked in this pass.
		If winProps.CF_IsClientGroupCASTLE _
		    OrElse winProps.CF_IsClientGroupTIMBR _
		    OrElse winProps.CF_IsClientGroupBMR _
		    OrElse winProps.CF_IsClientGroupILDCO _
		    OrElse winProps.CF_isClientIDR5080 Then
			Call GeneratePriceMods_PB7_R88920(wsProps, winProps, gaProps, winPMC, _
			    iUnit)
		End If

		' Can run after R88920 and overwrite its base price for Oreana units.
		If winProps.QV35_UnitType_ProductBrandingAnswer = "Oreana" Then
			Call GeneratePriceMods_PB7_R88954(wsProps, winProps, gaProps, winPMC, _
			    iUnit)
		End If

		'
		' Call custom condition method, if necessary...
		'
		If winProps.CFNotSet_IsClientIDB6045 Then
			winProps.CF_IsClientIDB6045 = _
			    CustomCondition("IsClientIDB6045", _
			    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
			winProps.CFNotSet_IsClientIDB6045 = False
		End If

		' Runs after the Oreana rule, so for a B6045 client its write takes precedence over
		' R88954's.
		If winProps.CF_IsClientIDB6045 Then
			Call GeneratePriceMods_PB7_R89399(wsProps, winProps, gaProps, winPMC, _
			    iUnit)
		End If

		' Same three-step decision as in R88596: true for Nuance or Omega, otherwise for Standard,
		' IDR1478 then IDR1618.
		bCondition = (winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance") _
			OrElse (winProps.QV35_UnitType_ProductBrandingAnswer = "Omega")

		If Not bCondition Then
			If winProps.QV35_UnitType_ProductBrandingAnswer = "Standard" Then
				'
				' Call custom condition method, if necessary...
				'
				If winProps.CFNotSet_IsClientIDR1478 Then
					winProps.CF_IsClientIDR1478 = _
					    CustomCondition("IsClientIDR1478", _
					    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsClientIDR1478 = False
				End If
				bCondition = winProps.CF_IsClientIDR1478
			End If
		End If

		' Asks IDR1618 only when the Standard branding's IDR1478 result was false.
		If Not bCondition Then
			If winProps.QV35_UnitType_ProductBrandingAnswer = "Standard" Then
				'
				' Call custom condition method, if necessary...
				'
				If winProps.CFNotSet_IsClientIDR1618 Then
					winProps.CF_IsClientIDR1618 = _
					    CustomCondition("IsClientIDR1618", _
					    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsClientIDR1618 = False
				End If
				bCondition = winProps.CF_IsClientIDR1618
			End If
		End If

		' Final override of the OXO 7 tree; nothing after it writes "Base Price" in this method.
		If bCondition Then
			Call GeneratePriceMods_PB7_R88939(wsProps, winProps, gaProps, winPMC, _
			    iUnit)
		End If

	End Sub

#End Region
#End Region

End Class
