' Adds price modifications for one PB7 window unit by testing the unit's configured answers in a
' fixed order from top to bottom. Every test is a separate If, not an ElseIf, so any number of
' blocks can match in one call. A matching block either passes the same five arguments to a
' numbered GeneratePriceMods_PB7_R rule method, or computes a value itself: a flat constant, or a
' lookup in a pricing table chosen by the answers and keyed by the unit width. Values computed
' here are stored in winPMC with SetPriceModValue and logged with AddPricingHistory under a rule
' number specific to each block. winProps holds both the answers and a cached custom client
' condition, and m_iPriceBookID selects the price book for every lookup and custom condition.
Option Strict Off
Option Explicit On

Imports WeltaRia
Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
	Inherits NonCS_Pricing

#Region "produc = PB, newProduct = , level = 1"

	''' <summary>
	''' Takes the window set, window and grille data, the container that collects this unit's price
	''' modifications, and the unit index written into history entries. Nothing is returned; all
	''' output goes through winPMC, AddPricingHistory and the called rule methods. Within this
	''' method the only input it writes to is the custom condition cache on winProps. wsProps and
	''' gaProps are never read here; they are only forwarded to the rule methods.
	''' </summary>
	<WeltaRia.JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_S1(ByVal wsProps As WindowSetInfo_PB7, _
																   ByVal winProps As WindowInfo_PB7, _
																   ByVal gaProps As GrilleAppInfo_PB7, _
																   ByVal winPMC As PriceModContainer, _
																   ByVal iUnit As Integer)

		' iPType is tested against 24, 25 and 26 in three separate Ifs. One integer can equal only
		' one of them, so at most one of the R64525, R64534 and R65753 rules runs, and any other
		' type value skips all three.
		If winProps.iPType = 24 Then
			' Each rule call passes all five arguments unchanged, so the called rule works from
			' the same unit, window and container that the tests in this method read.
			Call GeneratePriceMods_PB7_R64525(wsProps, winProps, gaProps, winPMC, iUnit)

		End If
		' No IsVisible check is made on the type, unlike most of the answer-based tests below, so
		' the type value alone decides whether this rule runs.
		If winProps.iPType = 25 Then
			Call GeneratePriceMods_PB7_R64534(wsProps, winProps, gaProps, winPMC, iUnit)

		End If
		' Type 26 is the last of the three type rules. A window type outside 24 to 26 gets none of
		' them but still continues to every test below.
		If winProps.iPType = 26 Then
			Call GeneratePriceMods_PB7_R65753(wsProps, winProps, gaProps, winPMC, iUnit)

		End If
		' CFNotSet_IsClientIDR1101 marks the cached result as not yet computed. The first time it
		' is True, the named custom condition is evaluated and stored in CF_IsClientIDR1101, and
		' the flag is cleared. Later checks on the same winProps then reuse the stored Boolean
		' instead of calling CustomCondition again.
		If winProps.CFNotSet_IsClientIDR1101 Then
			' The condition is selected by its string name and receives the price modification
			' container and the current price book ID, so its result can depend on both.
			winProps.CF_IsClientIDR1101 = CustomCondition("IsClientIDR1101", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
			' The flag is cleared only after the value is stored. If CustomCondition throws, the
			' flag stays True and the next check tries again instead of reading an unset result.
			winProps.CFNotSet_IsClientIDR1101 = False
		End If
		' R66088 runs only when the cached client condition is True.
		If winProps.CF_IsClientIDR1101 Then
			Call GeneratePriceMods_PB7_R66088(wsProps, winProps, gaProps, winPMC, iUnit)

		End If
		' Repeats the lazy evaluation so the test below never reads an uncomputed value on its
		' own. The first guard has already cleared the flag, so this one normally finds it False
		' and does nothing. It evaluates again only if something in between, such as R66088, has
		' set the flag back to True.
		If winProps.CFNotSet_IsClientIDR1101 Then
			winProps.CF_IsClientIDR1101 = CustomCondition("IsClientIDR1101", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
			winProps.CFNotSet_IsClientIDR1101 = False
		End If
		' Reads the same cached Boolean as the test above, negated. As long as the cache is
		' unchanged in between, exactly one of R66088 and R66085 runs for a given unit.
		If Not winProps.CF_IsClientIDR1101 Then
			Call GeneratePriceMods_PB7_R66085(wsProps, winProps, gaProps, winPMC, iUnit)

		End If
		' The two glass tests are not an if/else pair. Each side counts only when its question is
		' visible, and a test fires if either visible side matches. Example: both questions are
		' visible, the exterior answer is LowE-PLUS and the interior answer is another type. This
		' test is then true through the interior and the next is true through the exterior, so
		' R85935 and R85936 both run. With both questions hidden, neither runs.
		If (winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer <> "LowE-PLUS" AndAlso IsVisible(winProps.Q9_Glass_ExteriorPanelGlassType)) OrElse _
		 (winProps.QV10_Glass_InteriorPanelGlassTypeAnswer <> "LowE-PLUS" AndAlso IsVisible(winProps.Q10_Glass_InteriorPanelGlassType)) Then
			Call GeneratePriceMods_PB7_R85935(wsProps, winProps, gaProps, winPMC, iUnit)

		End If
		' Mirror of the test above, using equality instead of inequality. VB string equality
		' treats Nothing as an empty string, so a visible side whose answer is Nothing counts as
		' not LowE-PLUS above and never matches here.
		If (winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer = "LowE-PLUS" AndAlso IsVisible(winProps.Q9_Glass_ExteriorPanelGlassType)) OrElse _
		 (winProps.QV10_Glass_InteriorPanelGlassTypeAnswer = "LowE-PLUS" AndAlso IsVisible(winProps.Q10_Glass_InteriorPanelGlassType)) Then
			Call GeneratePriceMods_PB7_R85936(wsProps, winProps, gaProps, winPMC, iUnit)

		End If
		' Without the outer Not, this requires three things: a non-empty screen answer, the text
		' "two" in any letter case within it, and a visible screen question. IsNullOrEmpty comes
		' first and OrElse stops there, so IndexOf is never called on Nothing. Example: a visible
		' answer containing "TWO" makes IndexOf return 0 or more, so the block runs. An empty
		' answer, or one without the word, makes the inner expression True and skips the block.
		If Not (String.IsNullOrEmpty(winProps.QV23_Screen_ScreenOptionAnswer) OrElse _
		 winProps.QV23_Screen_ScreenOptionAnswer.IndexOf("two", System.StringComparison.InvariantCultureIgnoreCase) < 0 OrElse Not IsVisible(winProps.Q23_Screen_ScreenOption)) Then
			' fVal and fCurrVal are declared inside the If, so each block below declares its own
			' pair and no value carries from one block to the next.
			Dim fCurrVal As Single
			Dim fVal As Single
			' The screen charge is a flat constant built up from zero, so fVal is 505 whatever the
			' unit's size. fCurrVal then carries the same 505 into the history entry.
			fVal = 0
			fVal = fVal + 505
			fCurrVal = fVal
			' The value is stored in this unit's container under "Screen" before the history entry
			' is added, so the history records the value just set.
			winPMC.SetPriceModValue("Screen", fVal)
			' The history arguments are: the modification name, the value, the unit index, three
			' -1 values, the "=" operator string, this block's rule number (63588) and the current
			' value. Every block below uses the same layout; only the name, the value and the rule
			' number change.
			AddPricingHistory("Screen", fVal, iUnit, -1, -1, -1, "=", 63588, fCurrVal, False)
		End If
		' R63066 runs only for the exact answer "Aluminum Mesh" on a visible mesh question. Any
		' other mesh answer, or a hidden question, skips it.
		If winProps.QV26_Screen_ScreenMeshAnswer = "Aluminum Mesh" AndAlso IsVisible(winProps.Q26_Screen_ScreenMesh) Then
			Call GeneratePriceMods_PB7_R63066(wsProps, winProps, gaProps, winPMC, iUnit)

		End If
		' In VB, Not binds looser than =, so this reads Not (answer = "No Reinforcement"). Unlike
		' most tests here, it has no IsVisible check. R63062 therefore runs for every other
		' answer, including an empty or Nothing answer, and even when the question is hidden.
		If Not winProps.QV27_Hardware_ReinforcedMeetingSashAnswer = "No Reinforcement" Then
			Call GeneratePriceMods_PB7_R63062(wsProps, winProps, gaProps, winPMC, iUnit)

		End If
		' Interior J trim is priced from one of two lookup tables, chosen by the trim answer, and
		' only when that question is visible.
		If winProps.QV18_Frame_InteriorPVCJTrim34Answer = "3 sides" AndAlso IsVisible(winProps.Q18_Frame_InteriorPVCJTrim34) Then
			Dim fCurrVal As Single
			Dim fVal As Single
			' The unit width is the lookup key. It is loaded into fVal and passed to
			' LookupPricingDim, whose return value replaces it, so fVal holds a width here and the
			' modification value after the next line.
			fVal = winPMC.ContainingUnit.Width
			' The lookup takes the table name, the string "0", the width, two zeros and the price
			' book ID. Option Strict Off lets the width and the returned value be stored in a
			' Single without an explicit conversion.
			fVal = Me.DataAccess.LookupPricingDim("Slider Luma Interior J 3 sides", "0", fVal, 0, 0, Me.m_iPriceBookID)
			' fCurrVal is copied straight from fVal, so in every block that computes a value here,
			' the history's value and current value arguments are equal.
			fCurrVal = fVal
			' Both J trim blocks write under the name "Interior PVC J Trim". One answer cannot
			' equal both literals, so at most one of the two runs per call.
			winPMC.SetPriceModValue("Interior PVC J Trim", fVal)
			' Rule 63601 tells this history entry apart from the 4-side entry 63602, which carries
			' the same name.
			AddPricingHistory("Interior PVC J Trim", fVal, iUnit, -1, -1, -1, "=", 63601, fCurrVal, False)
		End If
		' Same computation as the 3-side block, using the 4-side table and rule 63602.
		If winProps.QV18_Frame_InteriorPVCJTrim34Answer = "4 Sides" AndAlso IsVisible(winProps.Q18_Frame_InteriorPVCJTrim34) Then
			Dim fCurrVal As Single
			Dim fVal As Single
			fVal = winPMC.ContainingUnit.Width

			fVal = Me.DataAccess.LookupPricingDim("Slider Luma Interior J 4 sides", "0", fVal, 0, 0, Me.m_iPriceBookID)
			fCurrVal = fVal
			winPMC.SetPriceModValue("Interior PVC J Trim", fVal)
			AddPricingHistory("Interior PVC J Trim", fVal, iUnit, -1, -1, -1, "=", 63602, fCurrVal, False)
		End If
		' The extension answer is compared with no IsVisible check, so this rule depends on the
		' stored answer alone, even when its question is hidden.
		If (winProps.QV28_Frame_LumaExteriorFrameExtensionAnswer = "1 3/8 Aluminum Extension") Then
			Call GeneratePriceMods_PB7_R84245(wsProps, winProps, gaProps, winPMC, iUnit)

		End If
		' The interior frame extension blocks that follow price one cost, named "Interior Frame
		' Extension", from three visible answers. These are the jamb extension width, the
		' application method (Applied or Loose, on 3 or 4 sides) and the frame material (PVC
		' Capped Inside or Wood Inside). Each OrElse branch repeats all three answer and
		' visibility checks. Within every block, Applied and Loose select the same table. This
		' block covers 8 1/2 inch with PVC on 3 sides.
		If (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "8 1/2"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "8 1/2"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then
			Dim fCurrVal As Single
			Dim fVal As Single
			' Every extension block computes its value the same way: width in, table lookup out,
			' then store and log. Only the table name and the rule number differ between blocks.
			fVal = winPMC.ContainingUnit.Width
			fVal = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 8 1-4 PVC 3 sides", "0", fVal, 0, 0, Me.m_iPriceBookID)
			fCurrVal = fVal
			winPMC.SetPriceModValue("Interior Frame Extension", fVal)
			AddPricingHistory("Interior Frame Extension", fVal, iUnit, -1, -1, -1, "=", 65092, fCurrVal, False)
		End If
		' 9 1/2 inch with PVC on 3 sides reads the table named for 9 1-4 and logs rule 88389.
		If (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "9 1/2"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "9 1/2"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then
			Dim fCurrVal As Single
			Dim fVal As Single
			fVal = winPMC.ContainingUnit.Width

			fVal = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 9 1-4 PVC 3 sides", "0", fVal, 0, 0, Me.m_iPriceBookID)
			fCurrVal = fVal
			winPMC.SetPriceModValue("Interior Frame Extension", fVal)
			AddPricingHistory("Interior Frame Extension", fVal, iUnit, -1, -1, -1, "=", 88389, fCurrVal, False)
		End If
		' 8 3/4 inch with PVC on 3 sides reads the same table as the 8 1/2 inch block but logs its
		' own rule, 80134. The two answers therefore give the same value for the same width.
		If (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "8 3/4"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "8 3/4"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then
			Dim fCurrVal As Single
			Dim fVal As Single
			fVal = winPMC.ContainingUnit.Width
			fVal = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 8 1-4 PVC 3 sides", "0", fVal, 0, 0, Me.m_iPriceBookID)
			fCurrVal = fVal
			winPMC.SetPriceModValue("Interior Frame Extension", fVal)
			AddPricingHistory("Interior Frame Extension", fVal, iUnit, -1, -1, -1, "=", 80134, fCurrVal, False)
		End If
		' The 9 3/4 answer is written with parentheses, "(Extended to Interior)", unlike the 8
		' 1/2, 9 1/2 and 8 3/4 answers, and only that exact text matches. With PVC on 3 sides, it
		' shares the 9 1-4 table with the 9 1/2 block.
		If (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "9 3/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "9 3/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then
			Dim fCurrVal As Single
			Dim fVal As Single
			fVal = winPMC.ContainingUnit.Width

			fVal = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 9 1-4 PVC 3 sides", "0", fVal, 0, 0, Me.m_iPriceBookID)
			fCurrVal = fVal
			winPMC.SetPriceModValue("Interior Frame Extension", fVal)
			AddPricingHistory("Interior Frame Extension", fVal, iUnit, -1, -1, -1, "=", 88390, fCurrVal, False)
		End If
		' For Wood on 3 sides, the 8 1/2 and 9 1/2 answers share one table. This block therefore
		' lists four branches: two widths, each with Applied or Loose.
		If (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "8 1/2"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "9 1/2"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "8 1/2"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "9 1/2"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then
			Dim fCurrVal As Single
			Dim fVal As Single
			fVal = winPMC.ContainingUnit.Width
			fVal = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 8 1-4 or 9 1-4 WOOD 3 sides", "0", fVal, 0, 0, Me.m_iPriceBookID)
			fCurrVal = fVal
			winPMC.SetPriceModValue("Interior Frame Extension", fVal)
			AddPricingHistory("Interior Frame Extension", fVal, iUnit, -1, -1, -1, "=", 65091, fCurrVal, False)
		End If
		' Wood on 3 sides for 8 3/4 and 9 3/4 reads the same wood table as the block above but
		' logs rule 80135. The two blocks accept different width answers, so at most one of them
		' fires.
		If (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "8 3/4"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "9 3/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "8 3/4"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "9 3/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then
			Dim fCurrVal As Single
			Dim fVal As Single
			fVal = winPMC.ContainingUnit.Width
			fVal = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 8 1-4 or 9 1-4 WOOD 3 sides", "0", fVal, 0, 0, Me.m_iPriceBookID)
			fCurrVal = fVal
			winPMC.SetPriceModValue("Interior Frame Extension", fVal)
			AddPricingHistory("Interior Frame Extension", fVal, iUnit, -1, -1, -1, "=", 80135, fCurrVal, False)
		End If
		' From here the same width and material pairs repeat for 4 sides, using the 4-side tables.
		' An Applied 3 Sides or Loose 3 Sides answer never matches these blocks, so one set of
		' answers is priced for only one side count.
		If (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "8 1/2"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "8 1/2"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then
			Dim fCurrVal As Single
			Dim fVal As Single
			fVal = winPMC.ContainingUnit.Width
			fVal = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 8 1-4 PVC 4 sides", "0", fVal, 0, 0, Me.m_iPriceBookID)
			fCurrVal = fVal
			winPMC.SetPriceModValue("Interior Frame Extension", fVal)
			AddPricingHistory("Interior Frame Extension", fVal, iUnit, -1, -1, -1, "=", 65090, fCurrVal, False)
		End If
		' 9 1/2 inch with PVC on 4 sides logs rule 88391.
		If (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "9 1/2"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "9 1/2"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then
			Dim fCurrVal As Single
			Dim fVal As Single
			fVal = winPMC.ContainingUnit.Width

			fVal = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 9 1-4 PVC 4 sides", "0", fVal, 0, 0, Me.m_iPriceBookID)
			fCurrVal = fVal
			winPMC.SetPriceModValue("Interior Frame Extension", fVal)
			AddPricingHistory("Interior Frame Extension", fVal, iUnit, -1, -1, -1, "=", 88391, fCurrVal, False)
		End If
		' 9 3/4 inch with PVC on 4 sides reads the same table as 9 1/2 and logs rule 80136.
		If (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "9 3/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "9 3/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then
			Dim fCurrVal As Single
			Dim fVal As Single
			fVal = winPMC.ContainingUnit.Width

			fVal = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 9 1-4 PVC 4 sides", "0", fVal, 0, 0, Me.m_iPriceBookID)
			fCurrVal = fVal
			winPMC.SetPriceModValue("Interior Frame Extension", fVal)
			AddPricingHistory("Interior Frame Extension", fVal, iUnit, -1, -1, -1, "=", 80136, fCurrVal, False)
		End If
		' 8 3/4 inch with PVC on 4 sides reads the same table as the 8 1/2 block (rule 65090) but
		' logs 88392.
		If (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "8 3/4"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "8 3/4"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then
			Dim fCurrVal As Single
			Dim fVal As Single
			fVal = winPMC.ContainingUnit.Width
			fVal = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 8 1-4 PVC 4 sides", "0", fVal, 0, 0, Me.m_iPriceBookID)
			fCurrVal = fVal
			winPMC.SetPriceModValue("Interior Frame Extension", fVal)
			AddPricingHistory("Interior Frame Extension", fVal, iUnit, -1, -1, -1, "=", 88392, fCurrVal, False)
		End If
		' Wood on 4 sides with 8 1/2 or 9 1/2 shares the wood 4-side table. The order of the
		' branches inside the condition does not matter, because OrElse only decides whether the
		' block runs.
		If (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "9 1/2"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "8 1/2"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "9 1/2"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "8 1/2"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then
			Dim fCurrVal As Single
			Dim fVal As Single
			fVal = winPMC.ContainingUnit.Width

			fVal = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 8 1-4 or 9 1-4 WOOD 4 sides", "0", fVal, 0, 0, Me.m_iPriceBookID)
			fCurrVal = fVal
			winPMC.SetPriceModValue("Interior Frame Extension", fVal)
			AddPricingHistory("Interior Frame Extension", fVal, iUnit, -1, -1, -1, "=", 65089, fCurrVal, False)
		End If
		' Wood on 4 sides for 9 3/4 or 8 3/4 reads the same table as above and logs rule 80137.
		If (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "9 3/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "8 3/4"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "9 3/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "8 3/4"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then
			Dim fCurrVal As Single
			Dim fVal As Single
			fVal = winPMC.ContainingUnit.Width
			fVal = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 8 1-4 or 9 1-4 WOOD 4 sides", "0", fVal, 0, 0, Me.m_iPriceBookID)
			fCurrVal = fVal
			winPMC.SetPriceModValue("Interior Frame Extension", fVal)
			AddPricingHistory("Interior Frame Extension", fVal, iUnit, -1, -1, -1, "=", 80137, fCurrVal, False)
		End If
		' The 10 inch group begins here. Wood on 4 sides for the "10 1/4" and "10" answers reads
		' the 9 3-4 or 10 wood table.
		If (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then
			Dim fCurrVal As Single
			Dim fVal As Single
			fVal = winPMC.ContainingUnit.Width

			fVal = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 9 3-4 or 10 WOOD 4 sides", "0", fVal, 0, 0, Me.m_iPriceBookID)
			fCurrVal = fVal
			winPMC.SetPriceModValue("Interior Frame Extension", fVal)
			AddPricingHistory("Interior Frame Extension", fVal, iUnit, -1, -1, -1, "=", 65098, fCurrVal, False)
		End If
		' This block accepts "10 1/2" and also "10 1/4", which the block above already accepts.
		' Example: 10 1/4 inch, Applied 4 Sides and Wood Inside, all visible, satisfies both
		' blocks. The same lookup then runs twice, and two history entries, 65098 and 80138, are
		' written under the same name with equal values. A 10 inch answer matches only the block
		' above, and a 10 1/2 inch answer only this one.
		If (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10 1/2"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10 1/2"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then
			Dim fCurrVal As Single
			Dim fVal As Single
			fVal = winPMC.ContainingUnit.Width

			fVal = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 9 3-4 or 10 WOOD 4 sides", "0", fVal, 0, 0, Me.m_iPriceBookID)
			fCurrVal = fVal
			winPMC.SetPriceModValue("Interior Frame Extension", fVal)
			AddPricingHistory("Interior Frame Extension", fVal, iUnit, -1, -1, -1, "=", 80138, fCurrVal, False)
		End If
		' PVC on 4 sides for 10 1/4 or 10 inch reads the 9 3-4 PVC 4-side table and logs rule
		' 65097.
		If (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then
			Dim fCurrVal As Single
			Dim fVal As Single
			fVal = winPMC.ContainingUnit.Width

			fVal = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 9 3-4 PVC 4 sides", "0", fVal, 0, 0, Me.m_iPriceBookID)
			fCurrVal = fVal
			winPMC.SetPriceModValue("Interior Frame Extension", fVal)
			AddPricingHistory("Interior Frame Extension", fVal, iUnit, -1, -1, -1, "=", 65097, fCurrVal, False)
		End If
		' As with the wood pair, 10 1/4 inch also matches this block. With PVC on 4 sides, that
		' answer produces entries 65097 and 80139 from the same table.
		If (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10 1/2"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10 1/2"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 4 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then
			Dim fCurrVal As Single
			Dim fVal As Single
			fVal = winPMC.ContainingUnit.Width

			fVal = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 9 3-4 PVC 4 sides", "0", fVal, 0, 0, Me.m_iPriceBookID)
			fCurrVal = fVal
			winPMC.SetPriceModValue("Interior Frame Extension", fVal)
			AddPricingHistory("Interior Frame Extension", fVal, iUnit, -1, -1, -1, "=", 80139, fCurrVal, False)
		End If
		' These are the 3-side wood versions of the 10 inch group. The same 10 1/4 overlap exists
		' with the next block, giving rules 65096 and 80140.
		If (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then
			Dim fCurrVal As Single
			Dim fVal As Single
			fVal = winPMC.ContainingUnit.Width

			fVal = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 9 3-4 or 10 WOOD 3 sides", "0", fVal, 0, 0, Me.m_iPriceBookID)
			fCurrVal = fVal
			winPMC.SetPriceModValue("Interior Frame Extension", fVal)
			AddPricingHistory("Interior Frame Extension", fVal, iUnit, -1, -1, -1, "=", 65096, fCurrVal, False)
		End If
		' 10 1/2 or 10 1/4 inch with Wood on 3 sides logs rule 80140.
		If (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10 1/2"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10 1/2"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then
			Dim fCurrVal As Single
			Dim fVal As Single
			fVal = winPMC.ContainingUnit.Width

			fVal = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 9 3-4 or 10 WOOD 3 sides", "0", fVal, 0, 0, Me.m_iPriceBookID)
			fCurrVal = fVal
			winPMC.SetPriceModValue("Interior Frame Extension", fVal)
			AddPricingHistory("Interior Frame Extension", fVal, iUnit, -1, -1, -1, "=", 80140, fCurrVal, False)
		End If
		' PVC on 3 sides for 10 1/4 or 10 inch reads the 9 3-4 PVC 3-side table and logs rule
		' 65095.
		If (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then
			Dim fCurrVal As Single
			Dim fVal As Single
			fVal = winPMC.ContainingUnit.Width

			fVal = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 9 3-4 PVC 3 sides", "0", fVal, 0, 0, Me.m_iPriceBookID)
			fCurrVal = fVal
			winPMC.SetPriceModValue("Interior Frame Extension", fVal)
			AddPricingHistory("Interior Frame Extension", fVal, iUnit, -1, -1, -1, "=", 65095, fCurrVal, False)
		End If
		' 10 1/2 or 10 1/4 inch with PVC on 3 sides reads the same table and logs rule 80141. A 10
		' 1/4 inch answer again matches both this block and the one above.
		If (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10 1/2"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "10 1/2"" Extended to Interior" AndAlso IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then
			Dim fCurrVal As Single
			Dim fVal As Single
			fVal = winPMC.ContainingUnit.Width

			fVal = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 9 3-4 PVC 3 sides", "0", fVal, 0, 0, Me.m_iPriceBookID)
			fCurrVal = fVal
			winPMC.SetPriceModValue("Interior Frame Extension", fVal)
			AddPricingHistory("Interior Frame Extension", fVal, iUnit, -1, -1, -1, "=", 80141, fCurrVal, False)
		End If
		' The custom blocks key on the free numeric width instead of the fixed width answer, and
		' cover 3 sides only. The range 0.5 to 2 is inclusive at both ends: 0.5 and 2 pass, while
		' 0.49 and 2.01 fail. The visibility check on the numeric question appears with each bound
		' and gives the same result both times. The fixed width answer is not tested, so a unit
		' whose fixed answer also matches a block above is priced by both.
		If (winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2 AndAlso IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) AndAlso _
		 winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue >= 0.5 AndAlso IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2 AndAlso IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) AndAlso _
		 winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue >= 0.5 AndAlso IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then
			Dim fCurrVal As Single
			Dim fVal As Single
			' The custom value is not the lookup key. The table is still read at the unit width,
			' and the custom width only decides whether this table applies.
			fVal = winPMC.ContainingUnit.Width
			fVal = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 3-4 a 2 PVC 3 sides", "0", fVal, 0, 0, Me.m_iPriceBookID)
			fCurrVal = fVal
			winPMC.SetPriceModValue("Interior Frame Extension", fVal)
			AddPricingHistory("Interior Frame Extension", fVal, iUnit, -1, -1, -1, "=", 65103, fCurrVal, False)
		End If
		' Wood counterpart of the PVC custom block. One material answer cannot match both, so at
		' most one custom block runs.
		If (winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2 AndAlso IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) AndAlso _
		 winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue >= 0.5 AndAlso IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) OrElse _
		 (winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2 AndAlso IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) AndAlso _
		 winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue >= 0.5 AndAlso IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) AndAlso _
		 winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 3 Sides" AndAlso IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) AndAlso _
		 winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial)) Then
			Dim fCurrVal As Single
			Dim fVal As Single
			fVal = winPMC.ContainingUnit.Width
			' Same width-keyed lookup, using the wood custom 3-side table.
			fVal = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 3-4 a 2 WOOD 3 sides", "0", fVal, 0, 0, Me.m_iPriceBookID)
			fCurrVal = fVal
			winPMC.SetPriceModValue("Interior Frame Extension", fVal)
			' This is the last test; once it is done, the method ends with every block whose
			' condition held already applied.
			AddPricingHistory("Interior Frame Extension", fVal, iUnit, -1, -1, -1, "=", 65102, fCurrVal, False)
		End If

	End Sub
#End Region
End Class
