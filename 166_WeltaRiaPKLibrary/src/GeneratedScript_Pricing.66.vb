' Sets fixed price modifiers on one unit's PriceModContainer for a garden door setup. It first
' hands off to three other rule methods for particular series, model and branding answers. It then
' always zeroes Nail Fin and Security Bar. Finally it writes panel, glass, brickmould and grille
' amounts, each picked by frame width band and by a question answer or grille indices. Every
' container write is paired with an AddPricingHistory call that carries the same key, value and a
' rule number, and the grille checks share one lazily computed custom-condition result stored on
' winProps.
Imports WeltaRia
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


	''' <summary>
	''' Prices one unit, identified by iUnit, which is passed through to every history entry. Reads
	''' answers and visibility from winProps, reads the grille index from gaProps, and writes
	''' results into winPMC.
	''' </summary>
	<JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB4_R59853(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Series 5 with Classic branding, and any iPType other than 27, is handed to R61176 before
        ' anything here is written. If that method sets any of the keys written below, the later
        ' writes in this method replace its values.
        If (winProps.iPType <> 27 AndAlso winProps.iSeriesID = 5 AndAlso winProps.QV38_UnitType_ProductBrandingAnswer = "Classic") Then
			GeneratePriceMods_PB4_R61176(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
        ' The nested If is equivalent to one combined condition. Series 6 with the Extra model and
        ' Classic branding, excluding iPType 27, goes to R61241.
        If (winProps.iSeriesID = 6 AndAlso winProps.QV2_Garden_DoorModelAnswer = "Extra") Then
            If (winProps.iPType <> 27 AndAlso winProps.QV38_UnitType_ProductBrandingAnswer = "Classic") Then
				GeneratePriceMods_PB4_R61241(wsProps, winProps, gaProps, winPMC, iUnit)
			End If
        End If
        ' Series 6 with the Plus model and Classic branding, excluding iPType 27, goes to R61210.
        ' The door model answer cannot be both Extra and Plus, so at most one of these two
        ' series-6 hand-offs runs.
        If (winProps.iPType <> 27 AndAlso winProps.iSeriesID = 6 AndAlso winProps.QV2_Garden_DoorModelAnswer = "Plus") Then
            If (winProps.QV38_UnitType_ProductBrandingAnswer = "Classic") Then
				GeneratePriceMods_PB4_R61210(wsProps, winProps, gaProps, winPMC, iUnit)
			End If
        End If
        ' The condition is constant, so these two zeroing writes happen on every call, whatever
        ' the hand-offs above did.
        If True Then
			Dim dPriceModValue As Single
			Dim dPriceModValueForHistory As Single

			'Set Nail Fin to 0 so doesn't default to something wrong. Relevant for unit vinyl and aluminum garden doors only
			'Using LEGACY_SIMPLE_FORMULA of Zero instead of (0) as part of PF-2274
			dPriceModValue = 0
			' The history copy always equals the applied value here because no formula changes it
			' in between.
			dPriceModValueForHistory = dPriceModValue
			winPMC.SetPriceModValue("Nail Fin", dPriceModValue)
			' Records the same key and value under rule 59842 with the "=" marker, so the history
			' matches the plain assignment just made to the container.
			AddPricingHistory("Nail Fin", dPriceModValue, iUnit, -1, -1, -1, "=", 59842, dPriceModValueForHistory, False)

			'Set Security Bar to 0 so doesn't default to something wrong. Relevant for unit vinyl and aluminum garden doors only
			'Using LEGACY_SIMPLE_FORMULA of Zero instead of (0) as part of PF-2274
			dPriceModValue = 0
			dPriceModValueForHistory = dPriceModValue
			winPMC.SetPriceModValue("Security Bar", dPriceModValue)
			AddPricingHistory("Security Bar", dPriceModValue, iUnit, -1, -1, -1, "=", 59841, dPriceModValueForHistory, False)
		End If
        ' Width bands used throughout are up to 59.375 and above 59.375 up to 70.375, so a width
        ' of exactly 59.375 falls in the lower band. This Embossed band has no lower bound above
        ' zero, so a zero width still matches here, unlike the glass, brickmould and grille bands.
        ' Widths above 70.375 match no panel block, and the key is then left as any earlier code
        ' set it.
        If (winProps.DV9_FrameWidthValue <= 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.QV2_Garden_DoorModelAnswer = "Embossed" AndAlso IsVisible(winProps.Q2_Garden_DoorModel)) Then
			Dim dPriceModValue As Single
			Dim dPriceModValueForHistory As Single

			'Using LEGACY_SIMPLE_FORMULA of Zero instead of (0) as part of PF-2274
			dPriceModValue = 0
			' Starting from 0 and adding gives the flat amount. For example, a visible width of 50
			' with Embossed yields 172.
			dPriceModValue += 172
			dPriceModValueForHistory = dPriceModValue
			winPMC.SetPriceModValue("Embossed Garden Panel", dPriceModValue)
			AddPricingHistory("Embossed Garden Panel", dPriceModValue, iUnit, -1, -1, -1, "=", 59849, dPriceModValueForHistory, False)
		End If
        ' Upper Embossed band: for example, a width of 60 fails the block above and lands here at
        ' 182. The repeated IsVisible test is redundant but harmless.
        If (winProps.DV9_FrameWidthValue > 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 70.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.QV2_Garden_DoorModelAnswer = "Embossed" AndAlso IsVisible(winProps.Q2_Garden_DoorModel)) Then
			Dim dPriceModValue As Single
			Dim dPriceModValueForHistory As Single

			'Using LEGACY_SIMPLE_FORMULA of Zero instead of (0) as part of PF-2274
			dPriceModValue = 0
			dPriceModValue += 182
			dPriceModValueForHistory = dPriceModValue
			winPMC.SetPriceModValue("Embossed Garden Panel", dPriceModValue)
			AddPricingHistory("Embossed Garden Panel", dPriceModValue, iUnit, -1, -1, -1, "=", 59850, dPriceModValueForHistory, False)
		End If
        ' Flat models write a separate "Garden Panel" key rather than "Embossed Garden Panel", so
        ' one unit sets at most one of the two keys.
        If (winProps.DV9_FrameWidthValue <= 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.QV2_Garden_DoorModelAnswer = "Flat" AndAlso IsVisible(winProps.Q2_Garden_DoorModel)) Then
			Dim dPriceModValue As Single
			Dim dPriceModValueForHistory As Single

			'Using LEGACY_SIMPLE_FORMULA of Zero instead of (0) as part of PF-2274
			dPriceModValue = 0
			dPriceModValue += 144
			dPriceModValueForHistory = dPriceModValue
			winPMC.SetPriceModValue("Garden Panel", dPriceModValue)
			AddPricingHistory("Garden Panel", dPriceModValue, iUnit, -1, -1, -1, "=", 59851, dPriceModValueForHistory, False)
		End If
        ' Upper Flat band, 156 against 144 for the narrow band.
        If (winProps.DV9_FrameWidthValue > 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 70.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.QV2_Garden_DoorModelAnswer = "Flat" AndAlso IsVisible(winProps.Q2_Garden_DoorModel)) Then
			Dim dPriceModValue As Single
			Dim dPriceModValueForHistory As Single

			'Using LEGACY_SIMPLE_FORMULA of Zero instead of (0) as part of PF-2274
			dPriceModValue = 0
			dPriceModValue += 156
			dPriceModValueForHistory = dPriceModValue
			winPMC.SetPriceModValue("Garden Panel", dPriceModValue)
			AddPricingHistory("Garden Panel", dPriceModValue, iUnit, -1, -1, -1, "=", 59852, dPriceModValueForHistory, False)
		End If
        ' The glass answer must contain "Low-E" in any letter case, and the exact answer
        ' "V-Groove, Low-E/Argon" is excluded even though it contains that text. The IsNullOrEmpty
        ' test comes first so that AndAlso skips IndexOf on a null answer.
        If (winProps.DV9_FrameWidthValue > 0! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (NOT String.IsNullOrEmpty(winProps.QV4_Glass_GlassTypeAnswer) AndAlso winProps.QV4_Glass_GlassTypeAnswer.IndexOf("Low-E", System.StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso IsVisible(winProps.Q4_Glass_GlassType) AndAlso winProps.QV4_Glass_GlassTypeAnswer <> "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q4_Glass_GlassType)) Then
			Dim dPriceModValue As Single
			Dim dPriceModValueForHistory As Single

			'Using LEGACY_SIMPLE_FORMULA of Zero instead of (0) as part of PF-2274
			dPriceModValue = 0
			dPriceModValue += 78
			dPriceModValueForHistory = dPriceModValue
			winPMC.SetPriceModValue("Low E Argon Glass", dPriceModValue)
			AddPricingHistory("Low E Argon Glass", dPriceModValue, iUnit, -1, -1, -1, "=", 59871, dPriceModValueForHistory, False)
		End If
        ' Same glass test for the wider band, priced 94 instead of 78. The bands do not overlap,
        ' so at most one "Low E Argon Glass" write happens.
        If (winProps.DV9_FrameWidthValue > 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 70.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso (NOT String.IsNullOrEmpty(winProps.QV4_Glass_GlassTypeAnswer) AndAlso winProps.QV4_Glass_GlassTypeAnswer.IndexOf("Low-E", System.StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso IsVisible(winProps.Q4_Glass_GlassType) AndAlso winProps.QV4_Glass_GlassTypeAnswer <> "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q4_Glass_GlassType)) Then
			Dim dPriceModValue As Single
			Dim dPriceModValueForHistory As Single

			'Using LEGACY_SIMPLE_FORMULA of Zero instead of (0) as part of PF-2274
			dPriceModValue = 0
			dPriceModValue += 94
			dPriceModValueForHistory = dPriceModValue
			winPMC.SetPriceModValue("Low E Argon Glass", dPriceModValue)
			AddPricingHistory("Low E Argon Glass", dPriceModValue, iUnit, -1, -1, -1, "=", 59870, dPriceModValueForHistory, False)
		End If
        ' The doubled quote inside the literal is an escaped quote character, so the answer must
        ' end with 1 1/4 followed by an inch mark. Plain PVC brickmould is 97 in the narrow band.
        If (winProps.DV9_FrameWidthValue > 0! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.QV21_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q21_Frame_BrickmouldorNailFin)) Then
			Dim dPriceModValue As Single
			Dim dPriceModValueForHistory As Single

			'Using LEGACY_SIMPLE_FORMULA of Zero instead of (0) as part of PF-2274
			dPriceModValue = 0
			dPriceModValue += 97
			dPriceModValueForHistory = dPriceModValue
			winPMC.SetPriceModValue("Brickmould", dPriceModValue)
			AddPricingHistory("Brickmould", dPriceModValue, iUnit, -1, -1, -1, "=", 59861, dPriceModValueForHistory, False)
		End If
        ' Two OrElse branches cover the nail-fin and J-Trim variants in the narrow band, and both
        ' share price 104 and rule 59862.
        If (winProps.DV9_FrameWidthValue > 0! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.QV21_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q21_Frame_BrickmouldorNailFin)) OrElse (winProps.DV9_FrameWidthValue <= 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 0! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.QV21_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q21_Frame_BrickmouldorNailFin)) Then
			Dim dPriceModValue As Single
			Dim dPriceModValueForHistory As Single

			'Using LEGACY_SIMPLE_FORMULA of Zero instead of (0) as part of PF-2274
			dPriceModValue = 0
			dPriceModValue += 104
			dPriceModValueForHistory = dPriceModValue
			winPMC.SetPriceModValue("Brickmould", dPriceModValue)
			AddPricingHistory("Brickmould", dPriceModValue, iUnit, -1, -1, -1, "=", 59862, dPriceModValueForHistory, False)
		End If
        ' Plain PVC brickmould in the wider band costs 104, the same amount the fin and trim
        ' variants cost in the narrow band.
        If (winProps.DV9_FrameWidthValue > 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 70.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.QV21_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q21_Frame_BrickmouldorNailFin)) Then
			Dim dPriceModValue As Single
			Dim dPriceModValueForHistory As Single

			'Using LEGACY_SIMPLE_FORMULA of Zero instead of (0) as part of PF-2274
			dPriceModValue = 0
			dPriceModValue += 104
			dPriceModValueForHistory = dPriceModValue
			winPMC.SetPriceModValue("Brickmould", dPriceModValue)
			AddPricingHistory("Brickmould", dPriceModValue, iUnit, -1, -1, -1, "=", 59863, dPriceModValueForHistory, False)
		End If
        ' Nail-fin or J-Trim brickmould in the wider band is 112. The four brickmould blocks use
        ' disjoint band and answer pairs, so at most one sets "Brickmould".
        If (winProps.DV9_FrameWidthValue > 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 70.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.QV21_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q21_Frame_BrickmouldorNailFin)) OrElse (winProps.DV9_FrameWidthValue <= 70.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.QV21_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q21_Frame_BrickmouldorNailFin)) Then
			Dim dPriceModValue As Single
			Dim dPriceModValueForHistory As Single

			'Using LEGACY_SIMPLE_FORMULA of Zero instead of (0) as part of PF-2274
			dPriceModValue = 0
			dPriceModValue += 112
			dPriceModValueForHistory = dPriceModValue
			winPMC.SetPriceModValue("Brickmould", dPriceModValue)
			AddPricingHistory("Brickmould", dPriceModValue, iUnit, -1, -1, -1, "=", 59864, dPriceModValueForHistory, False)
		End If

		' Reused across five grille groups; each group reassigns it at its start, so no result
		' leaks from one group into the next.
		Dim bGrilleCondition As Boolean

		' The first group tries the index pairs (1,1), (1,2), (2,1) and (2,2) in turn for the
		' narrow band. Each later test runs only if the earlier ones gave False. For example, a
		' width of 50 with iGAI 2 and iGPI 1 fails two tests, matches the third and skips the
		' fourth.
		bGrilleCondition = (winProps.DV9_FrameWidthValue > 0! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso gaProps.iGAI = 1 AndAlso winProps.iGPI = 1)
		If bGrilleCondition Then
			' The custom condition is evaluated only while the not-set flag is True. The result is
			' then stored on winProps, so every later grille check in this call, and any later
			' call given the same winProps, reuses it.
			If (winProps.CFNotSet_IsTypicalGrillePattern) Then
				winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				' Clearing the flag after storing the result is what stops CustomCondition running
				' again. Moving this line before the assignment would leave the stored value unset
				' on the next read.
				winProps.CFNotSet_IsTypicalGrillePattern = False
			End If
			' A matching index pair is not enough on its own: the result becomes the stored
			' pattern flag. If the pair matched but the flag is False, the remaining pairs cannot
			' match either, because the pairs are mutually exclusive, so the group ends False.
			bGrilleCondition = winProps.CF_IsTypicalGrillePattern
		End If
		If Not bGrilleCondition Then
			bGrilleCondition = (winProps.DV9_FrameWidthValue <= 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 0! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso gaProps.iGAI = 1 AndAlso winProps.iGPI = 2)
			If bGrilleCondition Then
				If (winProps.CFNotSet_IsTypicalGrillePattern) Then
					winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsTypicalGrillePattern = False
				End If
				bGrilleCondition = winProps.CF_IsTypicalGrillePattern
			End If
		End If
		If Not bGrilleCondition Then
			bGrilleCondition = (winProps.DV9_FrameWidthValue <= 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 0! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso gaProps.iGAI = 2 AndAlso winProps.iGPI = 1)
			If bGrilleCondition Then
				If (winProps.CFNotSet_IsTypicalGrillePattern) Then
					winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsTypicalGrillePattern = False
				End If
				bGrilleCondition = winProps.CF_IsTypicalGrillePattern
			End If
		End If
		If Not bGrilleCondition Then
			bGrilleCondition = (winProps.DV9_FrameWidthValue <= 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 0! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso gaProps.iGAI = 2 AndAlso winProps.iGPI = 2)
			If bGrilleCondition Then
				If (winProps.CFNotSet_IsTypicalGrillePattern) Then
					winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsTypicalGrillePattern = False
				End If
				bGrilleCondition = winProps.CF_IsTypicalGrillePattern
			End If
		End If
		' Narrow band, grille index 1 or 2, with a typical pattern, gives 78.
		If bGrilleCondition Then
			Dim dPriceModValue As Single
			Dim dPriceModValueForHistory As Single

			'Using LEGACY_SIMPLE_FORMULA of Zero instead of (0) as part of PF-2274
			dPriceModValue = 0
			dPriceModValue += 78
			dPriceModValueForHistory = dPriceModValue
			winPMC.SetPriceModValue("Grille Price", dPriceModValue)
			AddPricingHistory("Grille Price", dPriceModValue, iUnit, -1, -1, -1, "=", 59857, dPriceModValueForHistory, False)
		End If

		' Same four-pair chain for the wider band, priced at 94 below.
		bGrilleCondition = (winProps.DV9_FrameWidthValue > 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 70.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso gaProps.iGAI = 1 AndAlso winProps.iGPI = 1)
		If bGrilleCondition Then
			If (winProps.CFNotSet_IsTypicalGrillePattern) Then
				winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsTypicalGrillePattern = False
			End If
			bGrilleCondition = winProps.CF_IsTypicalGrillePattern
		End If
		If Not bGrilleCondition Then
			bGrilleCondition = (winProps.DV9_FrameWidthValue <= 70.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso gaProps.iGAI = 1 AndAlso winProps.iGPI = 2)
			If bGrilleCondition Then
				If (winProps.CFNotSet_IsTypicalGrillePattern) Then
					winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsTypicalGrillePattern = False
				End If
				bGrilleCondition = winProps.CF_IsTypicalGrillePattern
			End If
		End If
		If Not bGrilleCondition Then
			bGrilleCondition = (winProps.DV9_FrameWidthValue <= 70.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso gaProps.iGAI = 2 AndAlso winProps.iGPI = 1)
			If bGrilleCondition Then
				If (winProps.CFNotSet_IsTypicalGrillePattern) Then
					winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsTypicalGrillePattern = False
				End If
				bGrilleCondition = winProps.CF_IsTypicalGrillePattern
			End If
		End If
		If Not bGrilleCondition Then
			bGrilleCondition = (winProps.DV9_FrameWidthValue <= 70.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso gaProps.iGAI = 2 AndAlso winProps.iGPI = 2)
			If bGrilleCondition Then
				If (winProps.CFNotSet_IsTypicalGrillePattern) Then
					winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsTypicalGrillePattern = False
				End If
				bGrilleCondition = winProps.CF_IsTypicalGrillePattern
			End If
		End If
		If bGrilleCondition Then
			Dim dPriceModValue As Single
			Dim dPriceModValueForHistory As Single

			'Using LEGACY_SIMPLE_FORMULA of Zero instead of (0) as part of PF-2274
			dPriceModValue = 0
			dPriceModValue += 94
			dPriceModValueForHistory = dPriceModValue
			winPMC.SetPriceModValue("Grille Price", dPriceModValue)
			AddPricingHistory("Grille Price", dPriceModValue, iUnit, -1, -1, -1, "=", 59856, dPriceModValueForHistory, False)
		End If

		' Grille index 3 in the narrow band accepts iGPI 1 or 2 and is priced at 151.
		bGrilleCondition = (winProps.DV9_FrameWidthValue > 0! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso gaProps.iGAI = 3 AndAlso winProps.iGPI = 1)
		If bGrilleCondition Then
			If (winProps.CFNotSet_IsTypicalGrillePattern) Then
				winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsTypicalGrillePattern = False
			End If
			bGrilleCondition = winProps.CF_IsTypicalGrillePattern
		End If
		If Not bGrilleCondition Then
			bGrilleCondition = (winProps.DV9_FrameWidthValue <= 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 0! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso gaProps.iGAI = 3 AndAlso winProps.iGPI = 2)
			If bGrilleCondition Then
				If (winProps.CFNotSet_IsTypicalGrillePattern) Then
					winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
					winProps.CFNotSet_IsTypicalGrillePattern = False
				End If
				bGrilleCondition = winProps.CF_IsTypicalGrillePattern
			End If
		End If
		If bGrilleCondition Then
			Dim dPriceModValue As Single
			Dim dPriceModValueForHistory As Single

			'Using LEGACY_SIMPLE_FORMULA of Zero instead of (0) as part of PF-2274
			dPriceModValue = 0
			dPriceModValue += 151
			dPriceModValueForHistory = dPriceModValue
			winPMC.SetPriceModValue("Grille Price", dPriceModValue)
			AddPricingHistory("Grille Price", dPriceModValue, iUnit, -1, -1, -1, "=", 59858, dPriceModValueForHistory, False)
		End If

		' Grille index 3 in the wider band tests only iGPI 1, so iGPI 2 at this width writes no
		' grille price in this method.
		bGrilleCondition = (winProps.DV9_FrameWidthValue > 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 70.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso gaProps.iGAI = 3 AndAlso winProps.iGPI = 1)
		If bGrilleCondition Then
			If (winProps.CFNotSet_IsTypicalGrillePattern) Then
				winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsTypicalGrillePattern = False
			End If
			bGrilleCondition = winProps.CF_IsTypicalGrillePattern
		End If
		If bGrilleCondition Then
			Dim dPriceModValue As Single
			Dim dPriceModValueForHistory As Single

			'Using LEGACY_SIMPLE_FORMULA of Zero instead of (0) as part of PF-2274
			dPriceModValue = 0
			dPriceModValue += 179
			dPriceModValueForHistory = dPriceModValue
			winPMC.SetPriceModValue("Grille Price", dPriceModValue)
			AddPricingHistory("Grille Price", dPriceModValue, iUnit, -1, -1, -1, "=", 59859, dPriceModValueForHistory, False)
		End If

		' Grille index 4 is priced only in the narrow band with iGPI 1. The five groups cover
		' disjoint width and index combinations, so "Grille Price" is written at most once per
		' call.
		bGrilleCondition = (winProps.DV9_FrameWidthValue > 0! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso gaProps.iGAI = 4 AndAlso winProps.iGPI = 1)
		If bGrilleCondition Then
			If (winProps.CFNotSet_IsTypicalGrillePattern) Then
				winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsTypicalGrillePattern = False
			End If
			bGrilleCondition = winProps.CF_IsTypicalGrillePattern
		End If
		If bGrilleCondition Then
			Dim dPriceModValue As Single
			Dim dPriceModValueForHistory As Single

			'Using LEGACY_SIMPLE_FORMULA of Zero instead of (0) as part of PF-2274
			dPriceModValue = 0
			' For example, a width of 40 with iGAI 4, iGPI 1 and a typical pattern yields 196,
			' recorded under rule 59860.
			dPriceModValue += 196
			dPriceModValueForHistory = dPriceModValue
			winPMC.SetPriceModValue("Grille Price", dPriceModValue)
			AddPricingHistory("Grille Price", dPriceModValue, iUnit, -1, -1, -1, "=", 59860, dPriceModValueForHistory, False)
		End If
	End Sub

End Class
