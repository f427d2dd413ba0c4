' Sets a window's "Base Price" price mod from fixed price tables keyed on the frame's base jamb
' depth answer, frame height, frame width and operating-panel layout. Dispatcher methods test the
' window's answers and call one leaf method for each matching range. Each leaf writes one constant
' to winPMC under "Base Price" and logs the same value through AddPricingHistory. One path runs
' R63169, then R63172, then R65327, then R75130 or R75131; R65321 and R65324 each choose between
' their own two leaves. The height dispatchers share the "IsAllPVCSill" result through winProps:
' CustomCondition is called only while CFNotSet_IsAllPVCSill is True, and that flag is cleared
' right after, so later checks on the same window reuse CF_IsAllPVCSill.
Option Strict Off
Option Explicit On

Imports System.Math

Partial Public Class GeneratedScript_Pricing
	Inherits NonCS_Pricing


	''' <summary>
	''' Leaf price table: a 5 1/2" or 5 3/8" jamb gets 5182 and a 7 1/4" or 6 5/8" jamb gets 5302.
	''' Any other answer writes nothing to winPMC or the history. The two tests compare against
	''' disjoint strings, so at most one branch runs.
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R65317(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		' Reset to zero in each branch before a single addition, so the stored price equals the
		' table constant, e.g. 0 + 5182 = 5182.
		Dim dTotal_0 As Single   ' Variable for accumulating total of rows.
		' Receives the same numeric total as dTotal_0 and is passed as the ninth argument of
		' AddPricingHistory.
		Dim sPriceMod_Name As Single   ' Holds Price Mod Name.

		' The answer must equal one of these strings exactly, including the trailing inch mark
		' written as a doubled quote.
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
			dTotal_0 = 0.0!

			' "Dual Seal Frame System Set Price"
			dTotal_0 = dTotal_0 + 5182.0!
			sPriceMod_Name = dTotal_0
			' Writes the value under the "Base Price" key of this window's container.
			winPMC.SetPriceModValue("Base Price", dTotal_0)
			' Logs the same value with the "=" operator and an integer that differs per branch, so
			' each jamb-depth group leaves its own history entry.
			AddPricingHistory("Base Price", dTotal_0, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 65316, sPriceMod_Name, False)
		End If
		' Separate If rather than ElseIf; this is harmless because none of these strings can equal
		' the ones tested above.
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""")) Then
			dTotal_0 = 0.0!

			' "Dual Seal Frame System Set Price"
			dTotal_0 = dTotal_0 + 5302.0!
			sPriceMod_Name = dTotal_0
			winPMC.SetPriceModValue("Base Price", dTotal_0)
			AddPricingHistory("Base Price", dTotal_0, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 65315, sPriceMod_Name, False)
		End If
	End Sub

	''' <summary>
	''' Same leaf shape as R65317, with prices 7323 for 5 1/2" or 5 3/8" and 7458 for 7 1/4" or 6
	''' 5/8".
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R65318(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		Dim dTotal_0 As Single   ' Variable for accumulating total of rows.
		Dim sPriceMod_Name As Single   ' Holds Price Mod Name.

		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
			dTotal_0 = 0.0!

			' "Dual Seal Frame System Set Price"
			dTotal_0 = dTotal_0 + 7323.0!
			sPriceMod_Name = dTotal_0
			winPMC.SetPriceModValue("Base Price", dTotal_0)
			' Only the price and the integer argument differ from the matching line in R65317.
			AddPricingHistory("Base Price", dTotal_0, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 65314, sPriceMod_Name, False)
		End If
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""")) Then
			dTotal_0 = 0.0!

			' "Dual Seal Frame System Set Price"
			dTotal_0 = dTotal_0 + 7458.0!
			sPriceMod_Name = dTotal_0
			winPMC.SetPriceModValue("Base Price", dTotal_0)
			AddPricingHistory("Base Price", dTotal_0, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 65313, sPriceMod_Name, False)
		End If
	End Sub


	''' <summary>
	''' Picks R65798 or R65799 by frame height, with a threshold that depends on the sill: 81.1875
	''' when the sill is not all PVC and 81.5 when it is. Trace at height 81.3 with an all-PVC sill:
	''' 81.3 &lt;= 81.1875 fails, then 81.3 &lt;= 81.5 passes with IsAllPVCSill True, so R65798
	''' runs; in the second block 81.3 &gt; 81.1875 passes but Not IsAllPVCSill is False, and 81.3
	''' &gt; 81.5 fails, so R65799 is skipped. With a non-PVC sill the same height runs R65799 only.
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R65321(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		' Reused for both blocks; the second block reassigns it before testing, so the first
		' block's result does not carry over.
		Dim bCondition As Boolean

		' The literals 81.1875 and 81.5 are exact in Single, so a height equal to either one
		' counts as "<=". If the height field is not visible, both blocks stay False, no leaf runs
		' and CustomCondition is never called.
		bCondition = (winProps.DV24_FrameHeightValue <= 81.1875!) AndAlso IsVisible(winProps.D24_FrameHeightFree)
		If bCondition Then
			' Computes IsAllPVCSill only on first need and caches it on winProps, so each window
			' gets one evaluation across all height checks.
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			' A non-PVC sill passes here. An all-PVC sill turns this False, which sends it to the
			' looser 81.5 test below.
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		If Not bCondition Then
			' Also reached when the first test failed because the height lies in (81.1875, 81.5];
			' that band qualifies only for an all-PVC sill.
			bCondition = (winProps.DV24_FrameHeightValue <= 81.5!) AndAlso IsVisible(winProps.D24_FrameHeightFree)
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If bCondition Then
			' Set Price Logic for Mull Sill. with Full Frame Assy.  Single Window.  Both interior & exterior openings.  
			GeneratePriceMods_PB7_R65798(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

		' Mirror of the first block with ">" tests. For a visible height and a fixed cached sill
		' flag it is the exact complement of that block, so exactly one of the two leaves runs.
		bCondition = (winProps.DV24_FrameHeightValue > 81.1875!) AndAlso IsVisible(winProps.D24_FrameHeightFree)
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		If Not bCondition Then
			' Heights in (81.1875, 81.5] with an all-PVC sill fail here, which keeps them in the
			' first leaf.
			bCondition = (winProps.DV24_FrameHeightValue > 81.5!) AndAlso IsVisible(winProps.D24_FrameHeightFree)
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If bCondition Then
			' Set Price Logic for Mull Sill. with Full Frame Assy.  Single Window.  Both interior & exterior openings.  
			GeneratePriceMods_PB7_R65799(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

	''' <summary>
	''' Leaf price table for the lower height band reached from R65321: 6252 for 5 1/2" or 5 3/8",
	''' and 6387 for 7 1/4" or 6 5/8".
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R65798(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		Dim dTotal_0 As Single   ' Variable for accumulating total of rows.
		Dim sPriceMod_Name As Single   ' Holds Price Mod Name.

		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
			dTotal_0 = 0.0!

			' "Dual Seal Frame System Set Price"
			dTotal_0 = dTotal_0 + 6252.0!
			sPriceMod_Name = dTotal_0
			winPMC.SetPriceModValue("Base Price", dTotal_0)
			' Logged with its own integer, distinct from the one used in the second branch.
			AddPricingHistory("Base Price", dTotal_0, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 65320, sPriceMod_Name, False)
		End If
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""")) Then
			dTotal_0 = 0.0!

			' "Dual Seal Frame System Set Price"
			dTotal_0 = dTotal_0 + 6387.0!
			sPriceMod_Name = dTotal_0
			winPMC.SetPriceModValue("Base Price", dTotal_0)
			AddPricingHistory("Base Price", dTotal_0, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 65319, sPriceMod_Name, False)
		End If
	End Sub

	''' <summary>
	''' Leaf price table for the upper height band reached from R65321: 8842 for 5 1/2" or 5 3/8",
	''' and 8957 for 7 1/4" or 6 5/8".
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R65799(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		Dim dTotal_0 As Single   ' Variable for accumulating total of rows.
		Dim sPriceMod_Name As Single   ' Holds Price Mod Name.

		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
			dTotal_0 = 0.0!

			' "Dual Seal Frame System Set Price"
			dTotal_0 = dTotal_0 + 8842.0!
			sPriceMod_Name = dTotal_0
			winPMC.SetPriceModValue("Base Price", dTotal_0)
			AddPricingHistory("Base Price", dTotal_0, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 65797, sPriceMod_Name, False)
		End If
		' Unmatched jamb answers leave the Base Price as it was before this call.
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""")) Then
			dTotal_0 = 0.0!

			' "Dual Seal Frame System Set Price"
			dTotal_0 = dTotal_0 + 8957.0!
			sPriceMod_Name = dTotal_0
			winPMC.SetPriceModValue("Base Price", dTotal_0)
			AddPricingHistory("Base Price", dTotal_0, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 65796, sPriceMod_Name, False)
		End If
	End Sub

	''' <summary>
	''' Same height and sill split as R65321, with the same thresholds and the same shared cache,
	''' but it feeds R65802 (lower band) and R65803 (upper band).
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R65324(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		Dim bCondition As Boolean

		bCondition = (winProps.DV24_FrameHeightValue <= 81.1875!) AndAlso IsVisible(winProps.D24_FrameHeightFree)
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			' Because the cache may already be set by an earlier dispatcher on this window,
			' CustomCondition may not run here at all.
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		If Not bCondition Then
			bCondition = (winProps.DV24_FrameHeightValue <= 81.5!) AndAlso IsVisible(winProps.D24_FrameHeightFree)
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If bCondition Then
			' Set Price Logic for Mull Sill. with Full Frame Assy.  Single Window.  Both interior & exterior openings.  
			GeneratePriceMods_PB7_R65802(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

		' Complement of the block above, so a visible height reaches exactly one of R65802 and
		' R65803.
		bCondition = (winProps.DV24_FrameHeightValue > 81.1875!) AndAlso IsVisible(winProps.D24_FrameHeightFree)
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		If Not bCondition Then
			bCondition = (winProps.DV24_FrameHeightValue > 81.5!) AndAlso IsVisible(winProps.D24_FrameHeightFree)
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If bCondition Then
			' Set Price Logic for Mull Sill. with Full Frame Assy.  Single Window.  Both interior & exterior openings.  
			GeneratePriceMods_PB7_R65803(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

	''' <summary>
	''' Leaf price table for R65324's lower height band: 6865 for 5 1/2" or 5 3/8", and 7000 for 7
	''' 1/4" or 6 5/8".
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R65802(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		Dim dTotal_0 As Single   ' Variable for accumulating total of rows.
		Dim sPriceMod_Name As Single   ' Holds Price Mod Name.

		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
			dTotal_0 = 0.0!

			' "Dual Seal Frame System Set Price"
			dTotal_0 = dTotal_0 + 6865.0!
			sPriceMod_Name = dTotal_0
			winPMC.SetPriceModValue("Base Price", dTotal_0)
			' As in the other leaves, the logged value equals the value just stored in winPMC.
			AddPricingHistory("Base Price", dTotal_0, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 65801, sPriceMod_Name, False)
		End If
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""")) Then
			dTotal_0 = 0.0!

			' "Dual Seal Frame System Set Price"
			dTotal_0 = dTotal_0 + 7000.0!
			sPriceMod_Name = dTotal_0
			winPMC.SetPriceModValue("Base Price", dTotal_0)
			AddPricingHistory("Base Price", dTotal_0, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 65800, sPriceMod_Name, False)
		End If
	End Sub

	''' <summary>
	''' Leaf price table for R65324's upper height band: 9665 for 5 1/2" or 5 3/8", and 9812 for 7
	''' 1/4" or 6 5/8".
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R65803(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		Dim dTotal_0 As Single   ' Variable for accumulating total of rows.
		Dim sPriceMod_Name As Single   ' Holds Price Mod Name.

		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
			dTotal_0 = 0.0!

			' "Dual Seal Frame System Set Price"
			dTotal_0 = dTotal_0 + 9665.0!
			sPriceMod_Name = dTotal_0
			winPMC.SetPriceModValue("Base Price", dTotal_0)
			AddPricingHistory("Base Price", dTotal_0, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 65323, sPriceMod_Name, False)
		End If
		' Reset before the addition so this branch never adds onto a value from the branch above.
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""")) Then
			dTotal_0 = 0.0!

			' "Dual Seal Frame System Set Price"
			dTotal_0 = dTotal_0 + 9812.0!
			sPriceMod_Name = dTotal_0
			winPMC.SetPriceModValue("Base Price", dTotal_0)
			AddPricingHistory("Base Price", dTotal_0, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 65322, sPriceMod_Name, False)
		End If
	End Sub


	''' <summary>
	''' Routes by the operating-panel answer. Three outer-panel layouts go to R63172 and the two
	''' center-panel layouts go to R63173. Every match also requires the question to be visible, and
	''' the answer strings are distinct, so at most one call happens.
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R63169(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		' Visibility is checked inside each alternative, so a hidden question fails every
		' alternative even if a stale answer string remains.
		If (((winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels") AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) OrElse ((winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)") AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) OrElse ((winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)") AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView))) Then
			' Mull Set Price Logic.  Multi Window: Both Exterior Openings   (Operating Panel).  Resi Only.
			' Add addional base price on Non PVC, Standard 5 3/8 Equal Leg or 6 5/8 Unequal 7 1/4 Jamb        
			GeneratePriceMods_PB7_R63172(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		' Independent If; it cannot also fire after the first one, because the answer cannot equal
		' strings from both groups.
		If (((winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) OrElse ((winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView))) Then
			' Mull Set Price Logic.  3 Panel Setup: Center panel.  
			' Add addional base price on Non PVC, Standard 5 3/8 Equal Leg or 6 5/8 Unequal 7 1/4 Jamb        
			GeneratePriceMods_PB7_R63173(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

	''' <summary>
	''' Routes by frame width into half-open bands: (0, 86.125] to R65327, (86.125, 102.625] to
	''' R65330, (102.625, 122.125] to R65333 and (122.125, 138.5] to R65336. Upper bounds are
	''' inclusive and exact in Single, so a width of exactly 86.125 reaches R65327 only. Widths of 0
	''' or less, widths above 138.5, or a hidden width field call nothing.
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R63172(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		' The visibility test is repeated in both halves; together they give the same result as
		' one check combined with the range test.
		If (((winProps.DV5_FrameWidthValue > 0.0!) AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso ((winProps.DV5_FrameWidthValue <= 86.125!) AndAlso IsVisible(winProps.D5_FrameWidthFree))) Then
			GeneratePriceMods_PB7_R65327(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If (((winProps.DV5_FrameWidthValue <= 102.625!) AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso ((winProps.DV5_FrameWidthValue > 86.125!) AndAlso IsVisible(winProps.D5_FrameWidthFree))) Then
			GeneratePriceMods_PB7_R65330(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If (((winProps.DV5_FrameWidthValue <= 122.125!) AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso ((winProps.DV5_FrameWidthValue > 102.625!) AndAlso IsVisible(winProps.D5_FrameWidthFree))) Then
			GeneratePriceMods_PB7_R65333(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		' The last band ends at 138.5; wider frames get no Base Price from this method.
		If (((winProps.DV5_FrameWidthValue <= 138.5!) AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso ((winProps.DV5_FrameWidthValue > 122.125!) AndAlso IsVisible(winProps.D5_FrameWidthFree))) Then
			GeneratePriceMods_PB7_R65336(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

	''' <summary>
	''' Height and sill split for the narrowest width band: R75130 for heights up to 81.1875
	''' (non-PVC sill) or 81.5 (all-PVC sill), and R75131 above those limits. It uses the same
	''' cached IsAllPVCSill as the other dispatchers.
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R65327(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		Dim bCondition As Boolean

		' A hidden height field leaves both blocks False, so this width band then sets no price.
		bCondition = (winProps.DV24_FrameHeightValue <= 81.1875!) AndAlso IsVisible(winProps.D24_FrameHeightFree)
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		If Not bCondition Then
			bCondition = (winProps.DV24_FrameHeightValue <= 81.5!) AndAlso IsVisible(winProps.D24_FrameHeightFree)
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If bCondition Then
			' Set Price Logic for Mull Sill. with Full Frame Assy.  Single Window.  Both interior & exterior openings.  
			GeneratePriceMods_PB7_R75130(wsProps, winProps, gaProps, winPMC, iUnit)
		End If

		' Complement of the first block under the same cached flag, so exactly one of the two
		' leaves runs for a visible height.
		bCondition = (winProps.DV24_FrameHeightValue > 81.1875!) AndAlso IsVisible(winProps.D24_FrameHeightFree)
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = Not winProps.CF_IsAllPVCSill
		End If
		If Not bCondition Then
			bCondition = (winProps.DV24_FrameHeightValue > 81.5!) AndAlso IsVisible(winProps.D24_FrameHeightFree)
			If bCondition Then
				If winProps.CFNotSet_IsAllPVCSill Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bCondition = winProps.CF_IsAllPVCSill
			End If
		End If
		If bCondition Then
			' Set Price Logic for Mull Sill. with Full Frame Assy.  Single Window.  Both interior & exterior openings.  
			GeneratePriceMods_PB7_R75131(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

	''' <summary>
	''' Leaf price table for the narrow, lower band: 7394 for 5 1/2" or 5 3/8", and 7529 for 7 1/4"
	''' or 6 5/8".
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R75130(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		Dim dTotal_0 As Single   ' Variable for accumulating total of rows.
		Dim sPriceMod_Name As Single   ' Holds Price Mod Name.

		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
			dTotal_0 = 0.0!

			' "Dual Seal Frame System Set Price"
			dTotal_0 = dTotal_0 + 7394.0!
			sPriceMod_Name = dTotal_0
			winPMC.SetPriceModValue("Base Price", dTotal_0)
			' Each leaf passes its own pair of integers to the history, which keeps these entries
			' apart from those of the single-window leaves above.
			AddPricingHistory("Base Price", dTotal_0, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 75129, sPriceMod_Name, False)
		End If
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""")) Then
			dTotal_0 = 0.0!

			' "Dual Seal Frame System Set Price"
			dTotal_0 = dTotal_0 + 7529.0!
			sPriceMod_Name = dTotal_0
			winPMC.SetPriceModValue("Base Price", dTotal_0)
			AddPricingHistory("Base Price", dTotal_0, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 75128, sPriceMod_Name, False)
		End If
	End Sub

	''' <summary>
	''' Leaf price table for the narrow, upper band: 11157 for 5 1/2" or 5 3/8", and 11292 for 7
	''' 1/4" or 6 5/8".
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB7_R75131(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		Dim dTotal_0 As Single   ' Variable for accumulating total of rows.
		Dim sPriceMod_Name As Single   ' Holds Price Mod Name.

		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
			dTotal_0 = 0.0!

			' "Dual Seal Frame System Set Price"
			dTotal_0 = dTotal_0 + 11157.0!
			sPriceMod_Name = dTotal_0
			winPMC.SetPriceModValue("Base Price", dTotal_0)
			AddPricingHistory("Base Price", dTotal_0, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 65326, sPriceMod_Name, False)
		End If
		' Only one of the two jamb groups can match, so the Base Price is written at most once per
		' call.
		If ((winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""")) Then
			dTotal_0 = 0.0!

			' "Dual Seal Frame System Set Price"
			dTotal_0 = dTotal_0 + 11292.0!
			sPriceMod_Name = dTotal_0
			winPMC.SetPriceModValue("Base Price", dTotal_0)
			AddPricingHistory("Base Price", dTotal_0, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 65325, sPriceMod_Name, False)
		End If
	End Sub

End Class
