' Prices one PB7 unit. Depending on product type, series number and branding answer, it first
' hands off to other requirement methods, then writes fixed amounts for the security bar, nail
' fin, embossed garden panel, base price and low E argon glass into the unit's PriceModContainer,
' logging each through AddPricingHistory. Width rules read DV5_FrameWidthValue and count only
' while the width field is visible. Client checks go through CustomCondition, and the result is
' cached on winProps in CFNotSet_/CF_ field pairs so later rules reuse it. Blocks run top to
' bottom and several write the same price-mod name, so their order decides which write comes last.
Imports WeltaRia.StringExtensions

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    'BEGIN REQUIREMENT: 63074  PB7 Security Cost and Position Bar
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R63074(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)
        ' Each rule chain below ORs several branches into _tmpCond. Every chain starts with a
        ' plain assignment, so a result from an earlier chain never carries into the next one.
        Dim _tmpCond As Boolean

        ' Non-grille series 5 units branded Omega go to R63080, but only while the branding
        ' question is visible. The series 6 test below does not check visibility. The two differ
        ' in series, so at most one of them runs.
        If (winProps.iPType <> ProductTypes.GrilleApplication AndAlso (winProps.iSeriesID = 5 AndAlso winProps.QV35_UnitType_ProductBrandingAnswer = "Omega" AndAlso IsVisible(winProps.Q35_UnitType_ProductBranding))) Then
            GeneratePriceMods_PB7_R63080(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If (winProps.iPType <> ProductTypes.GrilleApplication AndAlso (winProps.iSeriesID = 6 AndAlso winProps.QV35_UnitType_ProductBrandingAnswer = "Omega")) Then
            GeneratePriceMods_PB7_R63081(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' R63083 fires for non-grille series 5 units that are either Nuance with a visible
        ' branding question or Standard with a passing client check. The Standard branches do not
        ' check visibility. Once any branch is True, the later If Not blocks are skipped, so
        ' IsClientIDR1478 is never evaluated when IsClientIDR1618 has already matched.
        _tmpCond = (winProps.iPType <> ProductTypes.GrilleApplication AndAlso (winProps.iSeriesID = 5 AndAlso winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance" AndAlso IsVisible(winProps.Q35_UnitType_ProductBranding)))
        If Not _tmpCond Then
            _tmpCond = (winProps.iPType <> ProductTypes.GrilleApplication AndAlso (winProps.iSeriesID = 5 AndAlso winProps.QV35_UnitType_ProductBrandingAnswer = "Standard"))
            If _tmpCond Then
                ' CustomCondition runs only while the CFNotSet_ flag is True. Clearing the flag
                ' afterwards makes every later block in this method read the stored CF_ value
                ' instead of calling again. If the flag was already cleared before this method
                ' ran, the stored value is used from the start.
                If winProps.CFNotSet_IsClientIDR1618 Then
                    winProps.CF_IsClientIDR1618 = CustomCondition("IsClientIDR1618", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsClientIDR1618 = False
                End If
                _tmpCond = winProps.CF_IsClientIDR1618
            End If
        End If
        ' This repeats the same base test with the other client flag, so the Standard case amounts
        ' to: base test AND (IsClientIDR1618 OR IsClientIDR1478).
        If Not _tmpCond Then
            _tmpCond = (winProps.iPType <> ProductTypes.GrilleApplication AndAlso (winProps.iSeriesID = 5 AndAlso winProps.QV35_UnitType_ProductBrandingAnswer = "Standard"))
            If _tmpCond Then
                If winProps.CFNotSet_IsClientIDR1478 Then
                    winProps.CF_IsClientIDR1478 = CustomCondition("IsClientIDR1478", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsClientIDR1478 = False
                End If
                _tmpCond = winProps.CF_IsClientIDR1478
            End If
        End If
        If _tmpCond Then
            GeneratePriceMods_PB7_R63083(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Series 6 Nuance goes to R63084 with no product-type or visibility test, so a grille
        ' application in series 6 branded Nuance also reaches it.
        If ((winProps.iSeriesID = 6 AndAlso winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance")) Then
            GeneratePriceMods_PB7_R63084(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        _tmpCond = (winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance")
        If Not _tmpCond Then
            _tmpCond = (winProps.iSeriesID = 5 AndAlso winProps.QV35_UnitType_ProductBrandingAnswer = "Standard" AndAlso IsVisible(winProps.Q35_UnitType_ProductBranding))
            If _tmpCond Then
                If winProps.CFNotSet_IsClientIDR1478 Then
                    winProps.CF_IsClientIDR1478 = CustomCondition("IsClientIDR1478", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsClientIDR1478 = False
                End If
                _tmpCond = winProps.CF_IsClientIDR1478
            End If
        End If
        If Not _tmpCond Then
            _tmpCond = (winProps.iSeriesID = 5 AndAlso winProps.QV35_UnitType_ProductBrandingAnswer = "Standard" AndAlso IsVisible(winProps.Q35_UnitType_ProductBranding))
            If _tmpCond Then
                If winProps.CFNotSet_IsClientIDR1618 Then
                    winProps.CF_IsClientIDR1618 = CustomCondition("IsClientIDR1618", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsClientIDR1618 = False
                End If
                _tmpCond = winProps.CF_IsClientIDR1618
            End If
        End If
        If Not _tmpCond Then
            _tmpCond = (winProps.iSeriesID = 6 AndAlso winProps.QV35_UnitType_ProductBrandingAnswer = "Standard" AndAlso IsVisible(winProps.Q35_UnitType_ProductBranding))
            If _tmpCond Then
                If winProps.CFNotSet_IsClientIDR1618 Then
                    winProps.CF_IsClientIDR1618 = CustomCondition("IsClientIDR1618", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsClientIDR1618 = False
                End If
                _tmpCond = winProps.CF_IsClientIDR1618
            End If
        End If
        If Not _tmpCond Then
            _tmpCond = (winProps.iSeriesID = 6 AndAlso winProps.QV35_UnitType_ProductBrandingAnswer = "Standard" AndAlso IsVisible(winProps.Q35_UnitType_ProductBranding))
            If _tmpCond Then
                If winProps.CFNotSet_IsClientIDR1478 Then
                    winProps.CF_IsClientIDR1478 = CustomCondition("IsClientIDR1478", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsClientIDR1478 = False
                End If
                _tmpCond = winProps.CF_IsClientIDR1478
            End If
        End If
        If Not _tmpCond Then
            _tmpCond = (winProps.iSeriesID = 23 AndAlso winProps.QV35_UnitType_ProductBrandingAnswer = "Standard" AndAlso IsVisible(winProps.Q35_UnitType_ProductBranding))
            If _tmpCond Then
                If winProps.CFNotSet_IsClientIDR1478 Then
                    winProps.CF_IsClientIDR1478 = CustomCondition("IsClientIDR1478", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsClientIDR1478 = False
                End If
                _tmpCond = winProps.CF_IsClientIDR1478
            End If
        End If
        If Not _tmpCond Then
            _tmpCond = (winProps.iSeriesID = 23 AndAlso winProps.QV35_UnitType_ProductBrandingAnswer = "Standard" AndAlso IsVisible(winProps.Q35_UnitType_ProductBranding))
            If _tmpCond Then
                If winProps.CFNotSet_IsClientIDR1618 Then
                    winProps.CF_IsClientIDR1618 = CustomCondition("IsClientIDR1618", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsClientIDR1618 = False
                End If
                _tmpCond = winProps.CF_IsClientIDR1618
            End If
        End If
        If Not _tmpCond Then
            _tmpCond = (winProps.iSeriesID = 21 AndAlso winProps.QV35_UnitType_ProductBrandingAnswer = "Standard" AndAlso IsVisible(winProps.Q35_UnitType_ProductBranding))
            If _tmpCond Then
                If winProps.CFNotSet_IsClientIDR1618 Then
                    winProps.CF_IsClientIDR1618 = CustomCondition("IsClientIDR1618", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsClientIDR1618 = False
                End If
                _tmpCond = winProps.CF_IsClientIDR1618
            End If
        End If
        If Not _tmpCond Then
            _tmpCond = (winProps.iSeriesID = 21 AndAlso winProps.QV35_UnitType_ProductBrandingAnswer = "Standard" AndAlso IsVisible(winProps.Q35_UnitType_ProductBranding))
            If _tmpCond Then
                If winProps.CFNotSet_IsClientIDR1478 Then
                    winProps.CF_IsClientIDR1478 = CustomCondition("IsClientIDR1478", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsClientIDR1478 = False
                End If
                _tmpCond = winProps.CF_IsClientIDR1478
            End If
        End If
        If _tmpCond Then
            GeneratePriceMods_PB7_R79582(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' _tmpPMC is the value stored in the container, and _tmpPH is the amount passed to the
        ' history separately. Both are Single, so the Double literal 0.0 assignments below are
        ' narrowed to Single.
        Dim _tmpPMC As Single
        Dim _tmpPH As Single
        ' An Omega unit of any series gets a Security Bar entry of zero. The entry is still
        ' written, so it appears in the container and in the history.
        If (winProps.QV35_UnitType_ProductBrandingAnswer = "Omega") Then
            _tmpPMC = 0.0F
            'a 0 priced entry
            _tmpPH = _tmpPMC
            winPMC.SetPriceModValue("Security Bar", _tmpPMC)
            ' Each AddPricingHistory call in this method passes its own distinct number. "=" goes
            ' with entries that replace the value outright, and "+" goes with the base-price entry
            ' that adds onto an existing value.
            AddPricingHistory("Security Bar", _tmpPMC, iUnit, -1, -1, -1, "=", 63615, _tmpPH, False)
        End If

        ' Nail Fin costs 100 when the frame width is at most 70.375 and the frame answer is Nail
        ' Fin Only. There is no lower width bound, so a visible width of 0 also qualifies.
        If (winProps.DV5_FrameWidthValue <= 70.375F AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso (winProps.QV12_Frame_BrickmouldorNailFinAnswer = "Nail Fin Only" AndAlso IsVisible(winProps.Q12_Frame_BrickmouldorNailFin)) Then
            _tmpPMC = 0.0
            _tmpPMC = _tmpPMC + 100
            _tmpPH = _tmpPMC
            winPMC.SetPriceModValue("Nail Fin", _tmpPMC)
            AddPricingHistory("Nail Fin", _tmpPMC, iUnit, -1, -1, -1, "=", 63634, _tmpPH, False)
        End If

        ' Embossed Garden Panel is priced in two exclusive width bands: up to 59.375 gives 764,
        ' and above 59.375 up to 70.375 gives 809. A width of 60 fails this block and passes the
        ' next one, giving 809. A width of 71 gets no panel entry from either block.
        If (winProps.DV5_FrameWidthValue <= 59.375F AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso (winProps.QV38_Garden_DoorModelAnswer = "Embossed" AndAlso IsVisible(winProps.Q38_Garden_DoorModel)) Then
            _tmpPMC = 0.0
            _tmpPMC = _tmpPMC + 764
            _tmpPH = _tmpPMC
            winPMC.SetPriceModValue("Embossed Garden Panel", _tmpPMC)
            AddPricingHistory("Embossed Garden Panel", _tmpPMC, iUnit, -1, -1, -1, "=", 63636, _tmpPH, False)
        End If

        If (winProps.DV5_FrameWidthValue > 59.375F AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso ((winProps.DV5_FrameWidthValue <= 70.375F AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso (winProps.QV38_Garden_DoorModelAnswer = "Embossed" AndAlso IsVisible(winProps.Q38_Garden_DoorModel))) Then
            _tmpPMC = 0.0
            _tmpPMC = _tmpPMC + 809
            _tmpPH = _tmpPMC
            winPMC.SetPriceModValue("Embossed Garden Panel", _tmpPMC)
            AddPricingHistory("Embossed Garden Panel", _tmpPMC, iUnit, -1, -1, -1, "=", 63637, _tmpPH, False)
        End If

        ' Unlike the other rules, series 6 adds to the existing Base Price instead of replacing
        ' it. It reads the current value, adds 120 and stores the total. For example, a Base Price
        ' of 1500 becomes 1620; the history gets 1620 as the value and 120 as the increment.
        If (winProps.iSeriesID = 6) Then
            _tmpPMC = 0.0
            _tmpPMC = _tmpPMC + 120
            _tmpPH = _tmpPMC
            _tmpPMC = _tmpPMC + winPMC.GetPriceModValue("Base Price")
            winPMC.SetPriceModValue("Base Price", _tmpPMC)
            AddPricingHistory("Base Price", _tmpPMC, iUnit, -1, -1, -1, "+", 63638, _tmpPH, False)
        End If

        ' Priced Low E glass, narrow band: the series is not 23 or 24, the width is above 0 and at
        ' most 59.375, and the glass answer contains "Low-E" (case ignored) but is not "V-Groove,
        ' Low-E/Argon". The price is 265. The IsNullOrEmpty test comes first so IndexOf is never
        ' called on a null answer. For example, "low-e/argon" at width 48 gives 265.
        If (winProps.iSeriesID <> 23 AndAlso winProps.iSeriesID <> 24 AndAlso winProps.DV5_FrameWidthValue > 0 AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso (winProps.DV5_FrameWidthValue <= 59.375F AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso (Not String.IsNullOrEmpty(winProps.QV36_Glass_GlassTypeAnswer) AndAlso winProps.QV36_Glass_GlassTypeAnswer.IndexOf("Low-E", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q36_Glass_GlassType)) AndAlso (winProps.QV36_Glass_GlassTypeAnswer <> "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q36_Glass_GlassType)) Then
            _tmpPMC = 0.0
            _tmpPMC = _tmpPMC + 265
            _tmpPH = _tmpPMC
            winPMC.SetPriceModValue("Low E Argon Glass", _tmpPMC)
            AddPricingHistory("Low E Argon Glass", _tmpPMC, iUnit, -1, -1, -1, "=", 63639, _tmpPH, False)
        End If

        ' Same glass test for widths above 59.375 up to 70.375, priced at 316. Widths over 70.375
        ' get no priced Low E entry from either block.
        If (winProps.iSeriesID <> 23 AndAlso winProps.iSeriesID <> 24 AndAlso winProps.DV5_FrameWidthValue > 59.375F AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso ((winProps.DV5_FrameWidthValue <= 70.375F AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso (Not String.IsNullOrEmpty(winProps.QV36_Glass_GlassTypeAnswer) AndAlso winProps.QV36_Glass_GlassTypeAnswer.IndexOf("Low-E", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q36_Glass_GlassType))) AndAlso (winProps.QV36_Glass_GlassTypeAnswer <> "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q36_Glass_GlassType)) Then
            _tmpPMC = 0.0
            _tmpPMC = _tmpPMC + 316
            _tmpPH = _tmpPMC
            winPMC.SetPriceModValue("Low E Argon Glass", _tmpPMC)
            AddPricingHistory("Low E Argon Glass", _tmpPMC, iUnit, -1, -1, -1, "=", 63640, _tmpPH, False)
        End If

        ' Zero-price Low E chain. It runs after the priced Low E blocks, so when a unit matches
        ' both, the zero write is the later SetPriceModValue call for "Low E Argon Glass". It
        ' fires for: Nuance with Plus; Omega with WS; series 6 Standard Impression, series 2
        ' Standard Prima or series 23 Standard Prima, each with either client flag; and the series
        ' 5 height rule.
        _tmpCond = (winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance" AndAlso IsVisible(winProps.Q35_UnitType_ProductBranding)) AndAlso (winProps.QV38_Garden_DoorModelAnswer = "Plus" AndAlso IsVisible(winProps.Q38_Garden_DoorModel))
        If Not _tmpCond Then
            _tmpCond = (winProps.QV35_UnitType_ProductBrandingAnswer = "Omega" AndAlso IsVisible(winProps.Q35_UnitType_ProductBranding)) AndAlso (winProps.QV38_Garden_DoorModelAnswer = "WS" AndAlso IsVisible(winProps.Q38_Garden_DoorModel))
        End If
        If Not _tmpCond Then
            _tmpCond = (winProps.iSeriesID = 6 AndAlso winProps.QV35_UnitType_ProductBrandingAnswer = "Standard" AndAlso IsVisible(winProps.Q35_UnitType_ProductBranding)) AndAlso (winProps.QV38_Garden_DoorModelAnswer = "Impression" AndAlso IsVisible(winProps.Q38_Garden_DoorModel))
            If _tmpCond Then
                If winProps.CFNotSet_IsClientIDR1478 Then
                    winProps.CF_IsClientIDR1478 = CustomCondition("IsClientIDR1478", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsClientIDR1478 = False
                End If
                _tmpCond = winProps.CF_IsClientIDR1478
            End If
        End If
        If Not _tmpCond Then
            _tmpCond = (winProps.iSeriesID = 6 AndAlso winProps.QV35_UnitType_ProductBrandingAnswer = "Standard" AndAlso IsVisible(winProps.Q35_UnitType_ProductBranding)) AndAlso (winProps.QV38_Garden_DoorModelAnswer = "Impression" AndAlso IsVisible(winProps.Q38_Garden_DoorModel))
            If _tmpCond Then
                If winProps.CFNotSet_IsClientIDR1618 Then
                    winProps.CF_IsClientIDR1618 = CustomCondition("IsClientIDR1618", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsClientIDR1618 = False
                End If
                _tmpCond = winProps.CF_IsClientIDR1618
            End If
        End If
        If Not _tmpCond Then
            _tmpCond = (winProps.iSeriesID = 2 AndAlso winProps.QV35_UnitType_ProductBrandingAnswer = "Standard" AndAlso IsVisible(winProps.Q35_UnitType_ProductBranding)) AndAlso (winProps.QV38_Garden_DoorModelAnswer = "Prima" AndAlso IsVisible(winProps.Q38_Garden_DoorModel))
            If _tmpCond Then
                If winProps.CFNotSet_IsClientIDR1478 Then
                    winProps.CF_IsClientIDR1478 = CustomCondition("IsClientIDR1478", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsClientIDR1478 = False
                End If
                _tmpCond = winProps.CF_IsClientIDR1478
            End If
        End If
        If Not _tmpCond Then
            _tmpCond = (winProps.iSeriesID = 2 AndAlso winProps.QV35_UnitType_ProductBrandingAnswer = "Standard" AndAlso IsVisible(winProps.Q35_UnitType_ProductBranding)) AndAlso (winProps.QV38_Garden_DoorModelAnswer = "Prima" AndAlso IsVisible(winProps.Q38_Garden_DoorModel))
            If _tmpCond Then
                If winProps.CFNotSet_IsClientIDR1618 Then
                    winProps.CF_IsClientIDR1618 = CustomCondition("IsClientIDR1618", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsClientIDR1618 = False
                End If
                _tmpCond = winProps.CF_IsClientIDR1618
            End If
        End If
        If Not _tmpCond Then
            ' This series 5 branch is the only one in the chain with no branding or client test.
            ' It needs Low-E glass other than the V-Groove answer and a visible frame height
            ' (DV24, not the width) above 81.1875. For example, height 82 with "Low-E/Argon"
            ' matches.
            _tmpCond = ((winProps.iSeriesID = 5 AndAlso Not String.IsNullOrEmpty(winProps.QV36_Glass_GlassTypeAnswer) AndAlso winProps.QV36_Glass_GlassTypeAnswer.IndexOf("Low-E", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q36_Glass_GlassType)) AndAlso (winProps.QV36_Glass_GlassTypeAnswer <> "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q36_Glass_GlassType))) AndAlso (winProps.DV24_FrameHeightValue > 81.1875F AndAlso IsVisible(winProps.D24_FrameHeightFree))
        End If
        If Not _tmpCond Then
            _tmpCond = (winProps.iSeriesID = 23 AndAlso winProps.QV35_UnitType_ProductBrandingAnswer = "Standard" AndAlso IsVisible(winProps.Q35_UnitType_ProductBranding)) AndAlso (winProps.QV38_Garden_DoorModelAnswer = "Prima" AndAlso IsVisible(winProps.Q38_Garden_DoorModel))
            If _tmpCond Then
                If winProps.CFNotSet_IsClientIDR1618 Then
                    winProps.CF_IsClientIDR1618 = CustomCondition("IsClientIDR1618", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsClientIDR1618 = False
                End If
                _tmpCond = winProps.CF_IsClientIDR1618
            End If
        End If
        If Not _tmpCond Then
            _tmpCond = (winProps.iSeriesID = 23 AndAlso winProps.QV35_UnitType_ProductBrandingAnswer = "Standard" AndAlso IsVisible(winProps.Q35_UnitType_ProductBranding)) AndAlso (winProps.QV38_Garden_DoorModelAnswer = "Prima" AndAlso IsVisible(winProps.Q38_Garden_DoorModel))
            If _tmpCond Then
                If winProps.CFNotSet_IsClientIDR1478 Then
                    winProps.CF_IsClientIDR1478 = CustomCondition("IsClientIDR1478", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsClientIDR1478 = False
                End If
                _tmpCond = winProps.CF_IsClientIDR1478
            End If
        End If
        ' The zero entry still calls SetPriceModValue and logs history, so a zero value is
        ' recorded rather than the entry being skipped.
        If _tmpCond Then
            _tmpPMC = 0.0
            'a 0 priced entry
            _tmpPH = _tmpPMC
            winPMC.SetPriceModValue("Low E Argon Glass", _tmpPMC)
            AddPricingHistory("Low E Argon Glass", _tmpPMC, iUnit, -1, -1, -1, "=", 66031, _tmpPH, False)
        End If

        ' Series 5 or 21 units branded Nuance with a visible branding question get another zero
        ' Low E entry. This block is independent of the chain above, so a unit matching both is
        ' written twice, with different history numbers.
        If (winProps.iSeriesID = 5 AndAlso winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance" AndAlso IsVisible(winProps.Q35_UnitType_ProductBranding)) OrElse (winProps.iSeriesID = 21 AndAlso winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance" AndAlso IsVisible(winProps.Q35_UnitType_ProductBranding)) Then
            _tmpPMC = 0.0
            'a 0 priced entry
            _tmpPH = _tmpPMC
            winPMC.SetPriceModValue("Low E Argon Glass", _tmpPMC)
            AddPricingHistory("Low E Argon Glass", _tmpPMC, iUnit, -1, -1, -1, "=", 85658, _tmpPH, False)
        End If

        ' Final zero Low E chain: series 5 or 21, Standard, visible branding, and either client
        ' flag. The first test has no If Not guard because it starts the chain. By this point the
        ' client flags have usually been resolved by earlier chains, so these blocks mostly read
        ' the cached CF_ values.
        _tmpCond = (winProps.iSeriesID = 5 AndAlso winProps.QV35_UnitType_ProductBrandingAnswer = "Standard" AndAlso IsVisible(winProps.Q35_UnitType_ProductBranding))
        If _tmpCond Then
            If winProps.CFNotSet_IsClientIDR1478 Then
                winProps.CF_IsClientIDR1478 = CustomCondition("IsClientIDR1478", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsClientIDR1478 = False
            End If
            _tmpCond = winProps.CF_IsClientIDR1478
        End If
        If Not _tmpCond Then
            _tmpCond = (winProps.iSeriesID = 5 AndAlso winProps.QV35_UnitType_ProductBrandingAnswer = "Standard" AndAlso IsVisible(winProps.Q35_UnitType_ProductBranding))
            If _tmpCond Then
                If winProps.CFNotSet_IsClientIDR1618 Then
                    winProps.CF_IsClientIDR1618 = CustomCondition("IsClientIDR1618", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsClientIDR1618 = False
                End If
                _tmpCond = winProps.CF_IsClientIDR1618
            End If
        End If
        If Not _tmpCond Then
            _tmpCond = (winProps.iSeriesID = 21 AndAlso winProps.QV35_UnitType_ProductBrandingAnswer = "Standard" AndAlso IsVisible(winProps.Q35_UnitType_ProductBranding))
            If _tmpCond Then
                If winProps.CFNotSet_IsClientIDR1478 Then
                    winProps.CF_IsClientIDR1478 = CustomCondition("IsClientIDR1478", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsClientIDR1478 = False
                End If
                _tmpCond = winProps.CF_IsClientIDR1478
            End If
        End If
        If Not _tmpCond Then
            _tmpCond = (winProps.iSeriesID = 21 AndAlso winProps.QV35_UnitType_ProductBrandingAnswer = "Standard" AndAlso IsVisible(winProps.Q35_UnitType_ProductBranding))
            If _tmpCond Then
                If winProps.CFNotSet_IsClientIDR1618 Then
                    winProps.CF_IsClientIDR1618 = CustomCondition("IsClientIDR1618", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsClientIDR1618 = False
                End If
                _tmpCond = winProps.CF_IsClientIDR1618
            End If
        End If
        ' If any series 5 or 21 client branch matched, Low E Argon Glass is written as zero once
        ' more and logged.
        If _tmpCond Then
            _tmpPMC = 0.0
            'a 0 priced entry
            _tmpPH = _tmpPMC
            winPMC.SetPriceModValue("Low E Argon Glass", _tmpPMC)
            AddPricingHistory("Low E Argon Glass", _tmpPMC, iUnit, -1, -1, -1, "=", 86143, _tmpPH, False)
        End If

    End Sub
    'END REQUIREMENT: 63074  PB7 Security Cost and Position Bar

End Class
