' Builds the "Glass Moulding" price modifier for one window or door unit by running a fixed
' sequence of pricing rules against the answers held in winProps. Each rule either overwrites the
' modifier on winPMC ("=") or reads its current value and adds to it ("+"). Every change is logged
' through AddPricingHistory with a rule number, the operator, the resulting total and that rule's
' own contribution. The rules run top to bottom, so an "=" rule throws away whatever earlier rules
' built up, while "+" rules stack. Custom conditions are computed once and cached on winProps
' through paired CF_ and CFNotSet_ fields, so later rules reuse the earlier answers.
Option Strict Off
Option Explicit On

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' The method returns nothing; its result is the Glass Moulding value left in winPMC plus the
    ''' history rows. The CFNotSet_ flags are cleared here and never set again. So a second call
    ''' with the same winProps reuses the cached condition results from the first call.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB8_R71017(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, winPMC As PriceModContainer, ByVal iUnit As Integer)

	    ' fPrice holds the running amount that a rule writes back. fPrice_raw keeps that rule's
	    ' own contribution, taken before any existing value is added or rounding is applied, so
	    ' the history row can show both.
	    Dim fPrice As Single
	    Dim fPrice_raw As Single
			' sZone and sZone2 are reused by every lookup rule as the zone keys for
			' LookupPricingAttr. sZone takes a glass size answer, and sZone2 is reset to empty
			' before each lookup.
			Dim sZone as String = ""
			Dim sZone2 As String = ""
            Dim sFinePart As String = ""
            Dim bCondition As Boolean

    ' Rule 71491 applies only when the door glass family is the cut-out-with-moulding answer and
    ' that question is visible. It uses "=", so any Glass Moulding value present on entry is
    ' replaced.
    If ((winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" AndAlso IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily))) Then
        sZone = winProps.QV118_DoorPanel_GlassSizeAnswer
    sZone2 = String.Empty
    sFinePart = "Glass Moulding PVC White"
        ' The door glass size answer is the zone, so the price looked up depends on size, and the
        ' result is then doubled. For example, a looked-up 12.5 becomes 25, which is both the
        ' stored value and the logged raw amount.
        fPrice = DataAccess.LookupPricingAttr(sFinePart, "0", sZone, sZone2, m_iPriceBookID)
        fPrice *= 2.0F
    fPrice_raw = fPrice
        winPMC.SetPriceModValue("Glass Moulding", fPrice)
        ' The total and the raw amount are equal here because this rule does not add to an
        ' existing value.
        AddPricingHistory("Glass Moulding", fPrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 71491, fPrice_raw, False)
    End If
    ' This step adds to the stored value. When both the door and the sidelite are cut out,
    ' the sidelite amount is added to the door amount set just above.
    If ((winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" AndAlso IsVisible(winProps.Q109_SidelitePanel_SideliteGlassFamily))) Then
        sZone = winProps.QV122_SidelitePanel_SideliteGlassSizeAnswer
    sZone2 = String.Empty
    sFinePart = "Glass Moulding PVC White SL"
        fPrice = DataAccess.LookupPricingAttr(sFinePart, "0", sZone, sZone2, m_iPriceBookID)
        fPrice *= 2.0F
    fPrice_raw = fPrice
        ' Example: the door rule stored 25 and this lookup gives 10, doubled to 20. Glass Moulding
        ' becomes 45, and the history logs 20 as the raw amount.
        fPrice += winPMC.GetPriceModValue("Glass Moulding")
        winPMC.SetPriceModValue("Glass Moulding", fPrice)
        AddPricingHistory("Glass Moulding", fPrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "+", 71492, fPrice_raw, False)
    End If
    ' Rule 71493 adds the exterior aluminum moulding for a cut-out door whose moulding answer is
    ' the PVC/aluminum combination. Unlike 71491, it does not test visibility, and the price it
    ' looks up is added as is, not doubled.
    If ((winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" AndAlso winProps.QV123_DoorPanel_GlassMouldingAnswer = "PVC Interior / Aluminum Ext")) Then
        sZone = winProps.QV118_DoorPanel_GlassSizeAnswer
    sZone2 = String.Empty
    sFinePart = "Glass Moulding Ext Aluminum - White"
        fPrice = DataAccess.LookupPricingAttr(sFinePart, "0", sZone, sZone2, m_iPriceBookID)
    fPrice_raw = fPrice
        fPrice += winPMC.GetPriceModValue("Glass Moulding")
        winPMC.SetPriceModValue("Glass Moulding", fPrice)
        AddPricingHistory("Glass Moulding", fPrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "+", 71493, fPrice_raw, False)
    End If
    ' Rule 71494 mirrors 71493 for the sidelite, using the sidelite size as the zone and the
    ' sidelite moulding answer.
    If ((winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" AndAlso winProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer = "PVC Interior / Aluminum Ext")) Then
        sZone = winProps.QV122_SidelitePanel_SideliteGlassSizeAnswer
    sZone2 = String.Empty
    sFinePart = "Glass Moulding Ext Aluminum - White Sidelite"
        fPrice = DataAccess.LookupPricingAttr(sFinePart, "0", sZone, sZone2, m_iPriceBookID)
    fPrice_raw = fPrice
        fPrice += winPMC.GetPriceModValue("Glass Moulding")
        winPMC.SetPriceModValue("Glass Moulding", fPrice)
        AddPricingHistory("Glass Moulding", fPrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "+", 71494, fPrice_raw, False)
    End If
    ' Rule 71495, first branch: a non-casement product whose door glass size contains none of
    ' Round, Arch, OVAL, Scroll, Half or Camber, matched without regard to case. A null or empty
    ' size passes every test. For example, "24x36 Half Arch" fails and "24x36" passes. All terms
    ' are joined by AndAlso, so evaluation stops at the first false one.
    bCondition = (winProps.iPType <> ProductTypes.CasementWindow AndAlso (String.IsNullOrEmpty(winProps.QV118_DoorPanel_GlassSizeAnswer) OrElse winProps.QV118_DoorPanel_GlassSizeAnswer.IndexOf("Round", StringComparison.InvariantCultureIgnoreCase) < 0)) AndAlso (String.IsNullOrEmpty(winProps.QV118_DoorPanel_GlassSizeAnswer) OrElse winProps.QV118_DoorPanel_GlassSizeAnswer.IndexOf("Arch", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso (String.IsNullOrEmpty(winProps.QV118_DoorPanel_GlassSizeAnswer) OrElse winProps.QV118_DoorPanel_GlassSizeAnswer.IndexOf("OVAL", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso (String.IsNullOrEmpty(winProps.QV118_DoorPanel_GlassSizeAnswer) OrElse winProps.QV118_DoorPanel_GlassSizeAnswer.IndexOf("Scroll", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso (String.IsNullOrEmpty(winProps.QV118_DoorPanel_GlassSizeAnswer) OrElse winProps.QV118_DoorPanel_GlassSizeAnswer.IndexOf("Half", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso (String.IsNullOrEmpty(winProps.QV118_DoorPanel_GlassSizeAnswer) OrElse winProps.QV118_DoorPanel_GlassSizeAnswer.IndexOf("Camber", StringComparison.InvariantCultureIgnoreCase) < 0)
    If (bCondition) Then
        ' While the CFNotSet flag is set, the custom condition is evaluated and stored in the CF
        ' field, and then the flag is cleared. Every later check, here or in other rules, reads
        ' the stored value.
        If (winProps.CFNotSet_AllQAnsweredQG_DoorPanel) Then
            winProps.CF_AllQAnsweredQG_DoorPanel = CustomCondition("AllQAnsweredQG_DoorPanel", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_AllQAnsweredQG_DoorPanel = False
        End If
        ' If the shape test already failed, this custom condition is never evaluated and its cache
        ' stays unset for a later rule to fill.
        bCondition = winProps.CF_AllQAnsweredQG_DoorPanel
    End If
    If (bCondition) Then
        ' IsPModNotDefined_GlassMoulding is cached the same way. Whichever rule evaluates it first
        ' fixes its answer for the rest of this method, even though rules before and after it
        ' write Glass Moulding to winPMC.
        If (winProps.CFNotSet_IsPModNotDefined_GlassMoulding) Then
            winProps.CF_IsPModNotDefined_GlassMoulding = CustomCondition("IsPModNotDefined_GlassMoulding", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsPModNotDefined_GlassMoulding = False
        End If
        bCondition = winProps.CF_IsPModNotDefined_GlassMoulding
    End If
    ' The casement branch runs only if the door branch gave false. It checks the sidelite glass
    ' size and the sidelite question group instead of the door's. The two branches exclude each
    ' other on iPType, so at most one of them can make bCondition true.
    If (Not bCondition) Then
        bCondition = (winProps.iPType = ProductTypes.CasementWindow AndAlso (String.IsNullOrEmpty(winProps.QV122_SidelitePanel_SideliteGlassSizeAnswer) OrElse winProps.QV122_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("Round", StringComparison.InvariantCultureIgnoreCase) < 0)) AndAlso (String.IsNullOrEmpty(winProps.QV122_SidelitePanel_SideliteGlassSizeAnswer) OrElse winProps.QV122_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("Arch", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso (String.IsNullOrEmpty(winProps.QV122_SidelitePanel_SideliteGlassSizeAnswer) OrElse winProps.QV122_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("OVAL", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso (String.IsNullOrEmpty(winProps.QV122_SidelitePanel_SideliteGlassSizeAnswer) OrElse winProps.QV122_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("Scroll", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso (String.IsNullOrEmpty(winProps.QV122_SidelitePanel_SideliteGlassSizeAnswer) OrElse winProps.QV122_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("Half", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso (String.IsNullOrEmpty(winProps.QV122_SidelitePanel_SideliteGlassSizeAnswer) OrElse winProps.QV122_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("Camber", StringComparison.InvariantCultureIgnoreCase) < 0)
        If (bCondition) Then
            If (winProps.CFNotSet_AllQAnsweredQG_SidelitePanel) Then
                winProps.CF_AllQAnsweredQG_SidelitePanel = CustomCondition("AllQAnsweredQG_SidelitePanel", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_AllQAnsweredQG_SidelitePanel = False
            End If
            bCondition = winProps.CF_AllQAnsweredQG_SidelitePanel
        End If
        If (bCondition) Then
            If (winProps.CFNotSet_IsPModNotDefined_GlassMoulding) Then
                winProps.CF_IsPModNotDefined_GlassMoulding = CustomCondition("IsPModNotDefined_GlassMoulding", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsPModNotDefined_GlassMoulding = False
            End If
            bCondition = winProps.CF_IsPModNotDefined_GlassMoulding
        End If
    End If
    If (bCondition) Then
    ' The price comes from a custom value routine and is multiplied by 3.8, and fPrice_raw
    ' captures the product before rounding. For example, a custom value of 10 gives 38.
    fPrice = CustomValue("GetPVCGlassMouldingPrice", New CustomPricingValueParam(winPMC, m_iPriceBookID))
    fPrice *= 3.8F
    fPrice_raw = fPrice
    ' The amount is rounded with a step of 1.0 in the Up direction. The rounded value then
    ' overwrites Glass Moulding, logged as "=", so the amounts from rules 71491 to 71494 are
    ' discarded when this rule fires.
    fPrice = Round(fPrice,  1.0F, RoundingDirections.Up)


        winPMC.SetPriceModValue("Glass Moulding", fPrice)
        AddPricingHistory("Glass Moulding", fPrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 71495, fPrice_raw, False)
    End If
    ' Rule 71496 repeats the shape test of 71495 and adds one more requirement: the door moulding
    ' answer must be neither "Unanswered" nor the PVC/aluminum combination, which rule 71497
    ' prices instead.
    bCondition = (winProps.iPType <> ProductTypes.CasementWindow AndAlso (String.IsNullOrEmpty(winProps.QV118_DoorPanel_GlassSizeAnswer) OrElse winProps.QV118_DoorPanel_GlassSizeAnswer.IndexOf("Round", StringComparison.InvariantCultureIgnoreCase) < 0)) AndAlso (String.IsNullOrEmpty(winProps.QV118_DoorPanel_GlassSizeAnswer) OrElse winProps.QV118_DoorPanel_GlassSizeAnswer.IndexOf("Arch", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso (String.IsNullOrEmpty(winProps.QV118_DoorPanel_GlassSizeAnswer) OrElse winProps.QV118_DoorPanel_GlassSizeAnswer.IndexOf("OVAL", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso (String.IsNullOrEmpty(winProps.QV118_DoorPanel_GlassSizeAnswer) OrElse winProps.QV118_DoorPanel_GlassSizeAnswer.IndexOf("Scroll", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso (String.IsNullOrEmpty(winProps.QV118_DoorPanel_GlassSizeAnswer) OrElse winProps.QV118_DoorPanel_GlassSizeAnswer.IndexOf("Half", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso (String.IsNullOrEmpty(winProps.QV118_DoorPanel_GlassSizeAnswer) OrElse winProps.QV118_DoorPanel_GlassSizeAnswer.IndexOf("Camber", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso winProps.QV123_DoorPanel_GlassMouldingAnswer <> "Unanswered" AndAlso winProps.QV123_DoorPanel_GlassMouldingAnswer <> "PVC Interior / Aluminum Ext"
    If (bCondition) Then
        If (winProps.CFNotSet_AllQAnsweredQG_DoorPanel) Then
            winProps.CF_AllQAnsweredQG_DoorPanel = CustomCondition("AllQAnsweredQG_DoorPanel", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_AllQAnsweredQG_DoorPanel = False
        End If
        bCondition = winProps.CF_AllQAnsweredQG_DoorPanel
    End If
    If (bCondition) Then
        If (winProps.CFNotSet_IsPModNotDefined_GlassMoulding) Then
            winProps.CF_IsPModNotDefined_GlassMoulding = CustomCondition("IsPModNotDefined_GlassMoulding", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsPModNotDefined_GlassMoulding = False
        End If
        bCondition = winProps.CF_IsPModNotDefined_GlassMoulding
    End If
    If (Not bCondition) Then
        ' The sidelite test lists the same six shape words in a different order. Because all the
        ' terms are joined by AndAlso, the order does not change the result.
        bCondition = (winProps.iPType = ProductTypes.CasementWindow AndAlso (String.IsNullOrEmpty(winProps.QV122_SidelitePanel_SideliteGlassSizeAnswer) OrElse winProps.QV122_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("OVAL", StringComparison.InvariantCultureIgnoreCase) < 0)) AndAlso (String.IsNullOrEmpty(winProps.QV122_SidelitePanel_SideliteGlassSizeAnswer) OrElse winProps.QV122_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("Arch", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso (String.IsNullOrEmpty(winProps.QV122_SidelitePanel_SideliteGlassSizeAnswer) OrElse winProps.QV122_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("Half", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso (String.IsNullOrEmpty(winProps.QV122_SidelitePanel_SideliteGlassSizeAnswer) OrElse winProps.QV122_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("Scroll", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso (String.IsNullOrEmpty(winProps.QV122_SidelitePanel_SideliteGlassSizeAnswer) OrElse winProps.QV122_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("Round", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso (String.IsNullOrEmpty(winProps.QV122_SidelitePanel_SideliteGlassSizeAnswer) OrElse winProps.QV122_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("Camber", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso winProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer <> "Unanswered" AndAlso winProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer <> "PVC Interior / Aluminum Ext"
        If (bCondition) Then
            If (winProps.CFNotSet_AllQAnsweredQG_SidelitePanel) Then
                winProps.CF_AllQAnsweredQG_SidelitePanel = CustomCondition("AllQAnsweredQG_SidelitePanel", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_AllQAnsweredQG_SidelitePanel = False
            End If
            bCondition = winProps.CF_AllQAnsweredQG_SidelitePanel
        End If
        If (bCondition) Then
            If (winProps.CFNotSet_IsPModNotDefined_GlassMoulding) Then
                winProps.CF_IsPModNotDefined_GlassMoulding = CustomCondition("IsPModNotDefined_GlassMoulding", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsPModNotDefined_GlassMoulding = False
            End If
            bCondition = winProps.CF_IsPModNotDefined_GlassMoulding
        End If
    End If
    If (bCondition) Then
    fPrice = CustomValue("GetPVCGlassMouldingPrice", New CustomPricingValueParam(winPMC, m_iPriceBookID))
    fPrice *= 3.8F
    fPrice_raw = fPrice
        ' Unlike 71495, this rule adds the existing Glass Moulding value before rounding. The
        ' round-up therefore applies to the combined total, while fPrice_raw logs only the 3.8
        ' product. Example: an existing 38 plus 10.5 × 3.8 = 39.9 gives 77.9 before rounding. When
        ' the conditions of both 71495 and 71496 hold, the amount stored by 71495 is part of what
        ' is added to here.
        fPrice += winPMC.GetPriceModValue("Glass Moulding")
    fPrice = Round(fPrice,  1.0F, RoundingDirections.Up)


        winPMC.SetPriceModValue("Glass Moulding", fPrice)
        AddPricingHistory("Glass Moulding", fPrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "+", 71496, fPrice_raw, False)
    End If
    ' Rule 71497 prices the aluminum moulding through GetAluminumGlassMouldingPrice. It applies
    ' when the moulding answer is the PVC/aluminum combination, for the door on a non-casement
    ' product or for the sidelite on a casement product. It has no glass shape filter.
    bCondition = winProps.iPType <> ProductTypes.CasementWindow AndAlso winProps.QV123_DoorPanel_GlassMouldingAnswer = "PVC Interior / Aluminum Ext"
    If (bCondition) Then
        If (winProps.CFNotSet_AllQAnsweredQG_DoorPanel) Then
            winProps.CF_AllQAnsweredQG_DoorPanel = CustomCondition("AllQAnsweredQG_DoorPanel", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_AllQAnsweredQG_DoorPanel = False
        End If
        bCondition = winProps.CF_AllQAnsweredQG_DoorPanel
    End If
    If (bCondition) Then
        If (winProps.CFNotSet_IsPModNotDefined_GlassMoulding) Then
            winProps.CF_IsPModNotDefined_GlassMoulding = CustomCondition("IsPModNotDefined_GlassMoulding", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsPModNotDefined_GlassMoulding = False
        End If
        bCondition = winProps.CF_IsPModNotDefined_GlassMoulding
    End If
    If (Not bCondition) Then
        ' The casement branch follows the same caching pattern, switching to the sidelite moulding
        ' answer and the sidelite question group.
        bCondition = winProps.iPType = ProductTypes.CasementWindow AndAlso winProps.QV124_SidelitePanel_SideliteGlassMouldingAnswer = "PVC Interior / Aluminum Ext"
        If (bCondition) Then
            If (winProps.CFNotSet_AllQAnsweredQG_SidelitePanel) Then
                winProps.CF_AllQAnsweredQG_SidelitePanel = CustomCondition("AllQAnsweredQG_SidelitePanel", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_AllQAnsweredQG_SidelitePanel = False
            End If
            bCondition = winProps.CF_AllQAnsweredQG_SidelitePanel
        End If
        If (bCondition) Then
            If (winProps.CFNotSet_IsPModNotDefined_GlassMoulding) Then
                winProps.CF_IsPModNotDefined_GlassMoulding = CustomCondition("IsPModNotDefined_GlassMoulding", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsPModNotDefined_GlassMoulding = False
            End If
            bCondition = winProps.CF_IsPModNotDefined_GlassMoulding
        End If
    End If
    If (bCondition) Then
    fPrice = CustomValue("GetAluminumGlassMouldingPrice", New CustomPricingValueParam(winPMC, m_iPriceBookID))
    fPrice *= 3.8F
    fPrice_raw = fPrice
        ' As in 71496, the existing value is added before the round-up, and the logged raw amount
        ' is the 3.8 product alone.
        fPrice += winPMC.GetPriceModValue("Glass Moulding")
    fPrice = Round(fPrice,  1.0F, RoundingDirections.Up)


        winPMC.SetPriceModValue("Glass Moulding", fPrice)
        AddPricingHistory("Glass Moulding", fPrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "+", 71497, fPrice_raw, False)
    End If
    ' Rules 71498 to 71501 each add a flat 144 when a cut-out door or sidelite has painted
    ' moulding. Each condition has three alternatives: paint on both sides; paint on the named
    ' side only, all in the same color; or different colors on that side with a moulding color
    ' other than "White #141". The third alternative does not check the QV66 paint answer.
    If ((winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" AndAlso winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") OrElse (winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" AndAlso winProps.QV66_ColorFinish_PaintAnswer = "Exterior" AndAlso winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color") OrElse (winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" AndAlso winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso winProps.QV79_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "White #141")) Then
    ' fPrice is a Single, while 0.0 and 144.0 are Double literals. The implicit narrowing compiles
    ' only because Option Strict is Off for this file.
    fPrice = 0.0
    fPrice += 144.0
    fPrice_raw = fPrice

        ' Example: with Glass Moulding at 45 on entry, this rule leaves 189 and logs 144 as the
        ' raw amount.
        fPrice += winPMC.GetPriceModValue("Glass Moulding")
        winPMC.SetPriceModValue("Glass Moulding", fPrice)
        AddPricingHistory("Glass Moulding", fPrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "+", 71498, fPrice_raw, False)
    End If
    ' Rule 71499 is the sidelite copy of 71498 and reads the same paint answers.
    If ((winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" AndAlso winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") OrElse (winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" AndAlso winProps.QV66_ColorFinish_PaintAnswer = "Exterior" AndAlso winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color") OrElse (winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" AndAlso winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso winProps.QV79_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "White #141")) Then
    fPrice = 0.0
    fPrice += 144.0
    fPrice_raw = fPrice

        fPrice += winPMC.GetPriceModValue("Glass Moulding")
        winPMC.SetPriceModValue("Glass Moulding", fPrice)
        AddPricingHistory("Glass Moulding", fPrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "+", 71499, fPrice_raw, False)
    End If
    ' Rules 71500 and 71501 are the interior counterparts of 71498 and 71499. When the paint
    ' answer is "Yes (Exterior and Interior Same)", the exterior and interior rules both match. A
    ' cut-out door alone then gains 288, and a cut-out door with a cut-out sidelite gains 576.
    If ((winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" AndAlso winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") OrElse (winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" AndAlso winProps.QV66_ColorFinish_PaintAnswer = "Interior" AndAlso winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color") OrElse (winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" AndAlso winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso winProps.QV77_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "White #141")) Then
    fPrice = 0.0
    fPrice += 144.0
    fPrice_raw = fPrice
        ' The total adds to whatever the exterior paint rules and the earlier moulding rules left.
        fPrice += winPMC.GetPriceModValue("Glass Moulding")
        winPMC.SetPriceModValue("Glass Moulding", fPrice)
        AddPricingHistory("Glass Moulding", fPrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "+", 71500, fPrice_raw, False)
    End If
    ' This sidelite interior rule is the last to write Glass Moulding. If it fires, the value it
    ' stores is the method's final result; otherwise the last value written above stands.
    If ((winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" AndAlso winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") OrElse (winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" AndAlso winProps.QV66_ColorFinish_PaintAnswer = "Interior" AndAlso winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color") OrElse (winProps.QV109_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding" AndAlso winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso winProps.QV77_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "White #141")) Then
    fPrice = 0.0
    fPrice += 144.0
    fPrice_raw = fPrice
        ' Example: if the door and sidelite exterior rules and the door interior rule have already
        ' brought the value to 477, this rule leaves 621.
        fPrice += winPMC.GetPriceModValue("Glass Moulding")
        winPMC.SetPriceModValue("Glass Moulding", fPrice)
        AddPricingHistory("Glass Moulding", fPrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "+", 71501, fPrice_raw, False)
    End If

	End Sub


End Class
