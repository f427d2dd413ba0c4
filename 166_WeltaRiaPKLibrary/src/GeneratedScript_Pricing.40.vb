' Prices every window of a PB4 unit in three stages, writing each result into price-mod containers
' and logging each change through AddPricingHistory. In the first loop, each window takes its
' container from m_lUnitPriceMods and the parallel info arrays, and finds its windowset. It then
' hands off to the series-, product- and branding-specific rule methods. After that it applies
' paint, brickmould, grille and custom-glass rules to that window. Next, unit-level colour-match
' and colour-reproduction charges go into m_CommonPriceMods. Last, a second pass over the windows
' raises call-in size notices. Order matters throughout: "=" steps set a base value and later "x"
' steps multiply whatever the container holds at that moment. The typical-grille-pattern flag is
' cached on each WindowInfo_PB4 and shared by every grille rule.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ' Pricing ENGINE that handles all pricing for PB4 Pricing Book
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_S1(ByVal lWsInfos() As WindowSetInfo_PB4, ByVal lWinInfos() As WindowInfo_PB4, ByVal lGaInfos() As GrilleAppInfo_PB4)
        ' Recorded with every history entry: for "=" steps it equals the value just set, and for
        ' "x" steps it is the factor applied before the multiplication.
        Dim lUnitMultiplier As Single
        ' Working value for the current rule, reset or recomputed by each rule before use, so
        ' nothing carries over between rules except through the container.
        Dim lValue As Single

        ' Lookup keys passed to DataAccess.LookupPricingAttr; each lookup rule assigns all three
        ' immediately before its call, so earlier values never leak into a later lookup.
        Dim sProdType As String = ""
        Dim sAttr As String = ""
        Dim sAttrValue As String = ""

        ' Price-mod container for the window being processed; each window has its own entry in
        ' m_lUnitPriceMods at the same index as its info records.
        Dim cmd As NonCS_Pricing.PriceModContainer
        Dim bValue As Boolean
        Dim oGaInfo As GrilleAppInfo_PB4
        Dim oWinInfo As WindowInfo_PB4
        ' Declared outside the loop and never cleared per window, so when no windowset contains
        ' the current window it keeps the previous window's windowset, or Nothing for the first
        ' window.
        Dim oWsInfo As WindowSetInfo_PB4 = Nothing

        ' Assumes lWinInfos, lGaInfos and m_lUnitPriceMods each hold at least
        ' m_Common.Windows.Count entries, aligned by index with the unit's windows.
        For lWinIndex As Integer = 0 To m_Common.Windows.Count - 1
            'loop through all windows in unit assigning prices as appropriate

            'obtain our pre-populated structure about the Ith window
            cmd = Me.m_lUnitPriceMods(lWinIndex)
            ' The window and grille info for a window share its index, so both arrays must be
            ' built in the same window order as m_Common.Windows.
            oWinInfo = lWinInfos(lWinIndex)
            oGaInfo = lGaInfos(lWinIndex)

            'find the windowset that the current window belongs to
            For lWsIndex As Integer = 0 To m_lWindowsetPriceMods.Count - 1
                ' The search is bounded by m_lWindowsetPriceMods.Count but reads lWsInfos, so the
                ' two must be the same length; the first windowset containing the window wins.
                If lWsInfos(lWsIndex).windowSet.Windows.Contains(oWinInfo.oWindow) Then
                    oWsInfo = lWsInfos(lWsIndex)
                    Exit For
                End If
            Next

            'SERIES CASEMENT/HINGED DOOR
            bValue = oWinInfo.iSeriesID = 2 OrElse oWinInfo.iSeriesID = 19 OrElse oWinInfo.iSeriesID = 5 OrElse oWinInfo.iSeriesID = 6 OrElse oWinInfo.iSeriesID = 4

            ' Series IDs 2, 19, 5, 6 and 4 share one rule method; the later paint rules can still
            ' overwrite any price mod that method set, because they run afterwards.
            If bValue Then
                GeneratePriceMods_PB4_R59408(oWsInfo, oWinInfo, oGaInfo, cmd, lWinIndex)
            End If

            ' Keyed on product type rather than series, so an entrance door also gets the
            ' series-based rules below when its series ID matches.
            bValue = oWinInfo.iPType = ProductTypes.EntranceDoor

            If bValue Then
                GeneratePriceMods_PB4_R59942(oWsInfo, oWinInfo, oGaInfo, cmd, lWinIndex)
            End If

            'SERIES MS SLIDER & GARDEN DOOR
            bValue = oWinInfo.iSeriesID = 1

            ' Series 1 only; series 1 also appears in the Interior/Exterior and two-sided slider
            ' paint rules further down.
            If bValue Then
                GeneratePriceMods_PB4_R56133(oWsInfo, oWinInfo, oGaInfo, cmd, lWinIndex)
            End If

            'SERIES ECL ENTRANCE DOOR
            bValue = oWinInfo.iSeriesID = 18

            ' Series 18 only; like series 1 and 19, it is singled out again in the slider paint
            ' rules below.
            If bValue Then
                GeneratePriceMods_PB4_R59753(oWsInfo, oWinInfo, oGaInfo, cmd, lWinIndex)
            End If

            'BRANDING ANSWER CONDITION
            bValue = (oWinInfo.QV38_UnitType_ProductBrandingAnswer = "Oreana" AndAlso IsVisible(oWinInfo.Q38_UnitType_ProductBranding))

            ' Unlike the Classic and Nuance/Omega checks below, this one also requires the
            ' branding question to be visible, so a hidden question with a stale "Oreana" answer
            ' adds nothing.
            If bValue Then
                GeneratePriceMods_PB4_R62478(oWsInfo, oWinInfo, oGaInfo, cmd, lWinIndex)
            End If

            'BRANDING ANSWER CONDITION
            bValue = oWinInfo.QV38_UnitType_ProductBrandingAnswer = "Classic"

            ' No visibility check here, so the stored answer alone decides whether the Classic
            ' rules run.
            If bValue Then
                GeneratePriceMods_PB4_R59853(oWsInfo, oWinInfo, oGaInfo, cmd, lWinIndex)
            End If

            'BRANDING ANSWER CONDITION
            bValue = oWinInfo.QV38_UnitType_ProductBrandingAnswer = "Nuance" OrElse oWinInfo.QV38_UnitType_ProductBrandingAnswer = "Omega"

            ' Both answers route to the same rule method; any other branding answer, including an
            ' empty one, skips all three branding methods.
            If bValue Then
                GeneratePriceMods_PB4_R59869(oWsInfo, oWinInfo, oGaInfo, cmd, lWinIndex)
            End If


            ' True for a Cambered Top or Round Top garden door model, when both the model and the
            ' paint questions are visible and the paint answer is exactly "Yes (Exterior and
            ' Interior Same)".
            bValue = (oWinInfo.QV2_Garden_DoorModelAnswer = "Cambered Top" AndAlso IsVisible(oWinInfo.Q2_Garden_DoorModel)) AndAlso (oWinInfo.QV40_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint)) OrElse ((oWinInfo.QV2_Garden_DoorModelAnswer = "Round Top" AndAlso IsVisible(oWinInfo.Q2_Garden_DoorModel)) AndAlso (oWinInfo.QV40_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint)))

            If bValue Then
                sProdType = oWinInfo.iPType
                sAttrValue = oWinInfo.QV40_ColorFinish_PaintAnswer
                sAttr = "Paint STYL 2 Sides"

                ' The product type integer is converted to a string for the lookup key, and the
                ' paint answer itself is the attribute value, so the price comes straight from the
                ' price book row for that answer.
                lValue = DataAccess.LookupPricingAttr(sAttr, "0", sProdType, sAttrValue, Me.m_iPriceBookID)


                ' With an "=" step the multiplier logged is the value itself, so the history shows
                ' the looked-up price twice.
                lUnitMultiplier = lValue
                ' Sets rather than adds, so this replaces any "Paint - 2 Sides" value set earlier
                ' for this window, including one from the rule methods called above.
                cmd.SetPriceModValue("Paint - 2 Sides", lValue)
                ' Logged against this window index only; the three -1 arguments mark the entry as
                ' not belonging to any sub-unit.
                AddPricingHistory("Paint - 2 Sides", lValue, lWinIndex, -1, -1, -1, "=", 59413, lUnitMultiplier)
            End If


            ' Same door models as the rule above, but with the "Different" paint answer, and it
            ' fills a separate price mod, "Paint - 2 Different Colors", looked up from the same
            ' "Paint STYL 2 Sides" attribute.
            bValue = (oWinInfo.QV2_Garden_DoorModelAnswer = "Cambered Top" AndAlso IsVisible(oWinInfo.Q2_Garden_DoorModel)) AndAlso (oWinInfo.QV40_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint)) OrElse ((oWinInfo.QV2_Garden_DoorModelAnswer = "Round Top" AndAlso IsVisible(oWinInfo.Q2_Garden_DoorModel)) AndAlso (oWinInfo.QV40_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint)))

            If bValue Then
                sProdType = oWinInfo.iPType
                sAttrValue = oWinInfo.QV40_ColorFinish_PaintAnswer
                sAttr = "Paint STYL 2 Sides"

                lValue = DataAccess.LookupPricingAttr(sAttr, "0", sProdType, sAttrValue, Me.m_iPriceBookID)


                lUnitMultiplier = lValue
                cmd.SetPriceModValue("Paint - 2 Different Colors", lValue)
                AddPricingHistory("Paint - 2 Different Colors", lValue, lWinIndex, -1, -1, -1, "=", 60598, lUnitMultiplier)
            End If


            ' True for either door model with a one-sided paint answer, Interior or Exterior; the
            ' exact answer goes into the lookup, so each side can price differently.
            bValue = (oWinInfo.QV2_Garden_DoorModelAnswer = "Cambered Top" AndAlso IsVisible(oWinInfo.Q2_Garden_DoorModel)) AndAlso (oWinInfo.QV40_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint)) OrElse ((oWinInfo.QV2_Garden_DoorModelAnswer = "Round Top" AndAlso IsVisible(oWinInfo.Q2_Garden_DoorModel)) AndAlso (oWinInfo.QV40_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint))) OrElse ((oWinInfo.QV2_Garden_DoorModelAnswer = "Cambered Top" AndAlso IsVisible(oWinInfo.Q2_Garden_DoorModel)) AndAlso (oWinInfo.QV40_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint))) OrElse ((oWinInfo.QV2_Garden_DoorModelAnswer = "Round Top" AndAlso IsVisible(oWinInfo.Q2_Garden_DoorModel)) AndAlso (oWinInfo.QV40_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint)))

            If bValue Then
                sProdType = oWinInfo.iPType
                sAttrValue = oWinInfo.QV40_ColorFinish_PaintAnswer
                sAttr = "Paint STYL 1 Side"

                lValue = DataAccess.LookupPricingAttr(sAttr, "0", sProdType, sAttrValue, Me.m_iPriceBookID)


                lUnitMultiplier = lValue
                cmd.SetPriceModValue("Paint - 1 Side", lValue)
                AddPricingHistory("Paint - 1 Side", lValue, lWinIndex, -1, -1, -1, "=", 60599, lUnitMultiplier)
            End If


            ' VB binds AndAlso tighter than OrElse, so this reads as: visible model that is none
            ' of the four garden names and paint Interior, or series 1, 19 or 18 with paint
            ' Interior. Later "=" rules overwrite earlier ones on the same mod. For example, a
            ' series 1 Cambered Top with Interior paint is first priced by the rule above, then
            ' overwritten here through the series 1 clause.
            bValue = (oWinInfo.QV2_Garden_DoorModelAnswer <> "Embossed" AndAlso IsVisible(oWinInfo.Q2_Garden_DoorModel)) AndAlso (oWinInfo.QV2_Garden_DoorModelAnswer <> "Flat" AndAlso IsVisible(oWinInfo.Q2_Garden_DoorModel)) AndAlso (oWinInfo.QV2_Garden_DoorModelAnswer <> "Cambered Top" AndAlso IsVisible(oWinInfo.Q2_Garden_DoorModel)) AndAlso (oWinInfo.QV2_Garden_DoorModelAnswer <> "Round Top" AndAlso IsVisible(oWinInfo.Q2_Garden_DoorModel)) AndAlso (oWinInfo.QV40_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint)) OrElse (oWinInfo.iSeriesID = 1 AndAlso (oWinInfo.QV40_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint))) OrElse (oWinInfo.iSeriesID = 19 AndAlso (oWinInfo.QV40_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint))) OrElse (oWinInfo.iSeriesID = 18 AndAlso (oWinInfo.QV40_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint)))

            If bValue Then
                sProdType = oWinInfo.iPType
                sAttrValue = oWinInfo.QV40_ColorFinish_PaintAnswer
                sAttr = "Slider Paint - 1 Side"

                lValue = DataAccess.LookupPricingAttr(sAttr, "0", sProdType, sAttrValue, Me.m_iPriceBookID)


                lUnitMultiplier = lValue
                cmd.SetPriceModValue("Paint - 1 Side", lValue)
                AddPricingHistory("Paint - 1 Side", lValue, lWinIndex, -1, -1, -1, "=", 60590, lUnitMultiplier)
            End If


            ' Precedence groups this as (Embossed and Interior) or (Flat and Interior). A series 1
            ' Embossed door with Interior paint matches both this and the rule above, and this
            ' later rule's garden price is the one that stays.
            bValue = (oWinInfo.QV2_Garden_DoorModelAnswer = "Embossed" AndAlso IsVisible(oWinInfo.Q2_Garden_DoorModel)) AndAlso (oWinInfo.QV40_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint)) OrElse (oWinInfo.QV2_Garden_DoorModelAnswer = "Flat" AndAlso IsVisible(oWinInfo.Q2_Garden_DoorModel)) AndAlso (oWinInfo.QV40_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint))

            If bValue Then
                sProdType = oWinInfo.iPType
                sAttrValue = oWinInfo.QV40_ColorFinish_PaintAnswer
                sAttr = "Slider Paint Garden - 1 side"

                lValue = DataAccess.LookupPricingAttr(sAttr, "0", sProdType, sAttrValue, Me.m_iPriceBookID)


                lUnitMultiplier = lValue
                cmd.SetPriceModValue("Paint - 1 Side", lValue)
                AddPricingHistory("Paint - 1 Side", lValue, lWinIndex, -1, -1, -1, "=", 60594, lUnitMultiplier)
            End If


            ' Exterior counterpart of the Interior slider rule above, with the same grouping and
            ' the same series 1, 19 and 18 override clauses.
            bValue = (oWinInfo.QV2_Garden_DoorModelAnswer <> "Embossed" AndAlso IsVisible(oWinInfo.Q2_Garden_DoorModel)) AndAlso (oWinInfo.QV2_Garden_DoorModelAnswer <> "Flat" AndAlso IsVisible(oWinInfo.Q2_Garden_DoorModel)) AndAlso (oWinInfo.QV2_Garden_DoorModelAnswer <> "Cambered Top" AndAlso IsVisible(oWinInfo.Q2_Garden_DoorModel)) AndAlso (oWinInfo.QV2_Garden_DoorModelAnswer <> "Round Top" AndAlso IsVisible(oWinInfo.Q2_Garden_DoorModel)) AndAlso (oWinInfo.QV40_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint)) OrElse (oWinInfo.iSeriesID = 1 AndAlso (oWinInfo.QV40_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint))) OrElse (oWinInfo.iSeriesID = 19 AndAlso (oWinInfo.QV40_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint))) OrElse (oWinInfo.iSeriesID = 18 AndAlso (oWinInfo.QV40_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint)))

            If bValue Then
                sProdType = oWinInfo.iPType
                sAttrValue = oWinInfo.QV40_ColorFinish_PaintAnswer
                sAttr = "Slider Paint - 1 Side"

                lValue = DataAccess.LookupPricingAttr(sAttr, "0", sProdType, sAttrValue, Me.m_iPriceBookID)


                lUnitMultiplier = lValue
                cmd.SetPriceModValue("Paint - 1 Side", lValue)
                AddPricingHistory("Paint - 1 Side", lValue, lWinIndex, -1, -1, -1, "=", 60591, lUnitMultiplier)
            End If


            ' Exterior counterpart of the garden Interior rule, and it again runs after the slider
            ' rule, so its garden price wins when both match.
            bValue = (oWinInfo.QV2_Garden_DoorModelAnswer = "Embossed" AndAlso IsVisible(oWinInfo.Q2_Garden_DoorModel)) AndAlso (oWinInfo.QV40_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint)) OrElse (oWinInfo.QV2_Garden_DoorModelAnswer = "Flat" AndAlso IsVisible(oWinInfo.Q2_Garden_DoorModel)) AndAlso (oWinInfo.QV40_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint))

            If bValue Then
                sProdType = oWinInfo.iPType
                sAttrValue = oWinInfo.QV40_ColorFinish_PaintAnswer
                sAttr = "Slider Paint Garden - 1 side"

                lValue = DataAccess.LookupPricingAttr(sAttr, "0", sProdType, sAttrValue, Me.m_iPriceBookID)


                lUnitMultiplier = lValue
                cmd.SetPriceModValue("Paint - 1 Side", lValue)
                AddPricingHistory("Paint - 1 Side", lValue, lWinIndex, -1, -1, -1, "=", 60595, lUnitMultiplier)
            End If


            ' Written without parentheses, but AndAlso still binds first, so the grouping matches
            ' the one-sided slider rules with the two-sided-same paint answer.
            bValue = oWinInfo.QV2_Garden_DoorModelAnswer <> "Embossed" AndAlso IsVisible(oWinInfo.Q2_Garden_DoorModel) AndAlso oWinInfo.QV2_Garden_DoorModelAnswer <> "Flat" AndAlso IsVisible(oWinInfo.Q2_Garden_DoorModel) AndAlso oWinInfo.QV2_Garden_DoorModelAnswer <> "Cambered Top" AndAlso IsVisible(oWinInfo.Q2_Garden_DoorModel) AndAlso oWinInfo.QV2_Garden_DoorModelAnswer <> "Round Top" AndAlso IsVisible(oWinInfo.Q2_Garden_DoorModel) AndAlso oWinInfo.QV40_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint) OrElse oWinInfo.iSeriesID = 1 AndAlso oWinInfo.QV40_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint) OrElse oWinInfo.iSeriesID = 19 AndAlso oWinInfo.QV40_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint) OrElse oWinInfo.iSeriesID = 18 AndAlso oWinInfo.QV40_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint)

            If bValue Then
                sProdType = oWinInfo.iPType
                sAttrValue = oWinInfo.QV40_ColorFinish_PaintAnswer
                sAttr = "Slider Paint - 2 sides"

                lValue = DataAccess.LookupPricingAttr(sAttr, "0", sProdType, sAttrValue, Me.m_iPriceBookID)


                lUnitMultiplier = lValue
                cmd.SetPriceModValue("Paint - 2 Sides", lValue)
                AddPricingHistory("Paint - 2 Sides", lValue, lWinIndex, -1, -1, -1, "=", 60592, lUnitMultiplier)
            End If


            ' Garden two-sided-same rule; it follows the slider version and overwrites "Paint - 2
            ' Sides" when a series 1, 19 or 18 door is also Embossed or Flat.
            bValue = oWinInfo.QV2_Garden_DoorModelAnswer = "Embossed" AndAlso IsVisible(oWinInfo.Q2_Garden_DoorModel) AndAlso oWinInfo.QV40_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint) OrElse oWinInfo.QV2_Garden_DoorModelAnswer = "Flat" AndAlso IsVisible(oWinInfo.Q2_Garden_DoorModel) AndAlso oWinInfo.QV40_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint)

            If bValue Then
                sProdType = oWinInfo.iPType
                sAttrValue = oWinInfo.QV40_ColorFinish_PaintAnswer
                sAttr = "Slider Paint Garden - 2 Sides"

                lValue = DataAccess.LookupPricingAttr(sAttr, "0", sProdType, sAttrValue, Me.m_iPriceBookID)


                lUnitMultiplier = lValue
                cmd.SetPriceModValue("Paint - 2 Sides", lValue)
                AddPricingHistory("Paint - 2 Sides", lValue, lWinIndex, -1, -1, -1, "=", 60596, lUnitMultiplier)
            End If


            ' Two-sided-different slider rule. It reuses the "Slider Paint - 2 sides" attribute,
            ' and the "Different" answer as the attribute value selects its price row.
            bValue = oWinInfo.QV2_Garden_DoorModelAnswer <> "Embossed" AndAlso IsVisible(oWinInfo.Q2_Garden_DoorModel) AndAlso oWinInfo.QV2_Garden_DoorModelAnswer <> "Flat" AndAlso IsVisible(oWinInfo.Q2_Garden_DoorModel) AndAlso oWinInfo.QV2_Garden_DoorModelAnswer <> "Cambered Top" AndAlso IsVisible(oWinInfo.Q2_Garden_DoorModel) AndAlso oWinInfo.QV2_Garden_DoorModelAnswer <> "Round Top" AndAlso IsVisible(oWinInfo.Q2_Garden_DoorModel) AndAlso oWinInfo.QV40_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint) OrElse oWinInfo.iSeriesID = 1 AndAlso oWinInfo.QV40_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint) OrElse oWinInfo.iSeriesID = 19 AndAlso oWinInfo.QV40_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint) OrElse oWinInfo.iSeriesID = 18 AndAlso oWinInfo.QV40_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint)

            If bValue Then
                sProdType = oWinInfo.iPType
                sAttrValue = oWinInfo.QV40_ColorFinish_PaintAnswer
                sAttr = "Slider Paint - 2 sides"

                lValue = DataAccess.LookupPricingAttr(sAttr, "0", sProdType, sAttrValue, Me.m_iPriceBookID)


                lUnitMultiplier = lValue
                cmd.SetPriceModValue("Paint - 2 Different Colors", lValue)
                AddPricingHistory("Paint - 2 Different Colors", lValue, lWinIndex, -1, -1, -1, "=", 60593, lUnitMultiplier)
            End If


            ' Garden two-sided-different rule, again placed after the slider rule so it takes
            ' precedence on "Paint - 2 Different Colors".
            bValue = oWinInfo.QV2_Garden_DoorModelAnswer = "Embossed" AndAlso IsVisible(oWinInfo.Q2_Garden_DoorModel) AndAlso oWinInfo.QV40_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint) OrElse oWinInfo.QV2_Garden_DoorModelAnswer = "Flat" AndAlso IsVisible(oWinInfo.Q2_Garden_DoorModel) AndAlso oWinInfo.QV40_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint)

            If bValue Then
                sProdType = oWinInfo.iPType
                sAttrValue = oWinInfo.QV40_ColorFinish_PaintAnswer
                sAttr = "Slider Paint Garden - 2 Sides"

                lValue = DataAccess.LookupPricingAttr(sAttr, "0", sProdType, sAttrValue, Me.m_iPriceBookID)


                lUnitMultiplier = lValue
                cmd.SetPriceModValue("Paint - 2 Different Colors", lValue)
                AddPricingHistory("Paint - 2 Different Colors", lValue, lWinIndex, -1, -1, -1, "=", 60597, lUnitMultiplier)
            End If


            'PAINTING A BRICKMOULD
            bValue = oWinInfo.iPType = ProductTypes.FleetDoor AndAlso (Not String.IsNullOrEmpty(oWinInfo.QV21_Frame_BrickmouldorNailFinAnswer)) AndAlso (oWinInfo.QV21_Frame_BrickmouldorNailFinAnswer.IndexOf("brickmould", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso IsVisible(oWinInfo.Q21_Frame_BrickmouldorNailFin) AndAlso oWinInfo.QV40_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint) OrElse oWinInfo.iPType = ProductTypes.FleetDoor AndAlso (Not String.IsNullOrEmpty(oWinInfo.QV21_Frame_BrickmouldorNailFinAnswer)) AndAlso (oWinInfo.QV21_Frame_BrickmouldorNailFinAnswer.IndexOf("brickmould", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso IsVisible(oWinInfo.Q21_Frame_BrickmouldorNailFin) AndAlso oWinInfo.QV40_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint) OrElse oWinInfo.iPType = ProductTypes.FleetDoor AndAlso (Not String.IsNullOrEmpty(oWinInfo.QV21_Frame_BrickmouldorNailFinAnswer)) AndAlso (oWinInfo.QV21_Frame_BrickmouldorNailFinAnswer.IndexOf("brickmould", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso IsVisible(oWinInfo.Q21_Frame_BrickmouldorNailFin) AndAlso oWinInfo.QV40_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint) OrElse oWinInfo.iPType = ProductTypes.FleetDoor AndAlso (Not String.IsNullOrEmpty(oWinInfo.QV21_Frame_BrickmouldorNailFinAnswer)) AndAlso (oWinInfo.QV21_Frame_BrickmouldorNailFinAnswer.IndexOf("brickmould", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso IsVisible(oWinInfo.Q21_Frame_BrickmouldorNailFin) AndAlso (String.IsNullOrEmpty(oWinInfo.QV28_BaseColor_ExteriorAluminumBaseColorAnswer) OrElse oWinInfo.QV28_BaseColor_ExteriorAluminumBaseColorAnswer.StartsWith("White", StringComparison.InvariantCultureIgnoreCase) = False) AndAlso IsVisible(oWinInfo.Q28_BaseColor_ExteriorAluminumBaseColor) AndAlso oWinInfo.QV28_BaseColor_ExteriorAluminumBaseColorAnswer <> "Unanswered" AndAlso IsVisible(oWinInfo.Q28_BaseColor_ExteriorAluminumBaseColor)

            ' Fleet doors whose frame answer contains "brickmould" in any letter case. The
            ' IsNullOrEmpty test comes first, so IndexOf is never called on an empty answer. The
            ' door also needs Exterior or either two-sided paint answer, or a visible exterior
            ' base colour that is empty or not starting with "White" and is not "Unanswered". An
            ' empty base colour answer therefore still qualifies when its question is visible.
            If bValue Then
                lValue = 0
                ' Flat charge: 0 + 25 gives 25, set with "=" so it replaces any earlier brickmould
                ' value for this window.
                lValue = lValue + (25)
                lUnitMultiplier = lValue
                cmd.SetPriceModValue("Paint - Brickmould", lValue)
                AddPricingHistory("Paint - Brickmould", lValue, lWinIndex, -1, -1, -1, "=", 60094, lUnitMultiplier)
            End If


            'PAINT BRICKMOULD BEFORE 5
            bValue = oWinInfo.iPType = ProductTypes.PatioDoor AndAlso (Not String.IsNullOrEmpty(oWinInfo.QV21_Frame_BrickmouldorNailFinAnswer)) AndAlso (oWinInfo.QV21_Frame_BrickmouldorNailFinAnswer.IndexOf("brickmould", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso IsVisible(oWinInfo.Q21_Frame_BrickmouldorNailFin) AndAlso oWinInfo.QV40_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint) OrElse oWinInfo.iPType = ProductTypes.PatioDoor AndAlso (Not String.IsNullOrEmpty(oWinInfo.QV21_Frame_BrickmouldorNailFinAnswer)) AndAlso (oWinInfo.QV21_Frame_BrickmouldorNailFinAnswer.IndexOf("brickmould", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso IsVisible(oWinInfo.Q21_Frame_BrickmouldorNailFin) AndAlso oWinInfo.QV40_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint) OrElse oWinInfo.iPType = ProductTypes.PatioDoor AndAlso (Not String.IsNullOrEmpty(oWinInfo.QV21_Frame_BrickmouldorNailFinAnswer)) AndAlso (oWinInfo.QV21_Frame_BrickmouldorNailFinAnswer.IndexOf("brickmould", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso IsVisible(oWinInfo.Q21_Frame_BrickmouldorNailFin) AndAlso oWinInfo.QV40_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint) OrElse oWinInfo.iPType = ProductTypes.PatioDoor AndAlso (Not String.IsNullOrEmpty(oWinInfo.QV21_Frame_BrickmouldorNailFinAnswer)) AndAlso (oWinInfo.QV21_Frame_BrickmouldorNailFinAnswer.IndexOf("brickmould", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso IsVisible(oWinInfo.Q21_Frame_BrickmouldorNailFin) AndAlso (String.IsNullOrEmpty(oWinInfo.QV28_BaseColor_ExteriorAluminumBaseColorAnswer) OrElse oWinInfo.QV28_BaseColor_ExteriorAluminumBaseColorAnswer.StartsWith("White", StringComparison.InvariantCultureIgnoreCase) = False) AndAlso IsVisible(oWinInfo.Q28_BaseColor_ExteriorAluminumBaseColor) AndAlso oWinInfo.QV28_BaseColor_ExteriorAluminumBaseColorAnswer <> "Unanswered" AndAlso IsVisible(oWinInfo.Q28_BaseColor_ExteriorAluminumBaseColor)

            ' Same test as the fleet door rule but for patio doors, at a flat 50.
            If bValue Then
                lValue = 0
                lValue = lValue + (50)
                lUnitMultiplier = lValue
                cmd.SetPriceModValue("Paint - Brickmould", lValue)
                AddPricingHistory("Paint - Brickmould", lValue, lWinIndex, -1, -1, -1, "=", 59415, lUnitMultiplier)
            End If


            'PAINT BRICKMOULD AND OVERPAINTED
            bValue = oWinInfo.iPType = ProductTypes.EntranceDoor AndAlso (Not String.IsNullOrEmpty(oWinInfo.QV21_Frame_BrickmouldorNailFinAnswer)) AndAlso (oWinInfo.QV21_Frame_BrickmouldorNailFinAnswer.IndexOf("Brickmould", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso IsVisible(oWinInfo.Q21_Frame_BrickmouldorNailFin) AndAlso oWinInfo.QV40_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint) OrElse oWinInfo.iPType = ProductTypes.EntranceDoor AndAlso (Not String.IsNullOrEmpty(oWinInfo.QV21_Frame_BrickmouldorNailFinAnswer)) AndAlso (oWinInfo.QV21_Frame_BrickmouldorNailFinAnswer.IndexOf("Brickmould", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso IsVisible(oWinInfo.Q21_Frame_BrickmouldorNailFin) AndAlso oWinInfo.QV40_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint) OrElse oWinInfo.iPType = ProductTypes.EntranceDoor AndAlso (Not String.IsNullOrEmpty(oWinInfo.QV21_Frame_BrickmouldorNailFinAnswer)) AndAlso (oWinInfo.QV21_Frame_BrickmouldorNailFinAnswer.IndexOf("Brickmould", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso IsVisible(oWinInfo.Q21_Frame_BrickmouldorNailFin) AndAlso oWinInfo.QV40_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(oWinInfo.Q40_ColorFinish_Paint) OrElse oWinInfo.iPType = ProductTypes.EntranceDoor AndAlso (Not String.IsNullOrEmpty(oWinInfo.QV21_Frame_BrickmouldorNailFinAnswer)) AndAlso (oWinInfo.QV21_Frame_BrickmouldorNailFinAnswer.IndexOf("Brickmould", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso IsVisible(oWinInfo.Q21_Frame_BrickmouldorNailFin) AndAlso (String.IsNullOrEmpty(oWinInfo.QV28_BaseColor_ExteriorAluminumBaseColorAnswer) OrElse oWinInfo.QV28_BaseColor_ExteriorAluminumBaseColorAnswer.StartsWith("White", StringComparison.InvariantCultureIgnoreCase) = False) AndAlso IsVisible(oWinInfo.Q28_BaseColor_ExteriorAluminumBaseColor) AndAlso oWinInfo.QV28_BaseColor_ExteriorAluminumBaseColorAnswer <> "Unanswered" AndAlso IsVisible(oWinInfo.Q28_BaseColor_ExteriorAluminumBaseColor)

            ' Entrance-door version of the brickmould rule, charging a flat 57; its search string
            ' is capitalised, but the comparison ignores case, so matching is the same.
            If bValue Then
                lValue = 0
                lValue = lValue + (57)
                lUnitMultiplier = lValue
                cmd.SetPriceModValue("Paint - Brickmould", lValue)
                AddPricingHistory("Paint - Brickmould", lValue, lWinIndex, -1, -1, -1, "=", 59416, lUnitMultiplier)
            End If


            'PAINT GRILLE
            bValue = oGaInfo.QV41_ga_PaintGrillesAnswer = "Yes" AndAlso IsVisible(oGaInfo.Q41_ga_PaintGrilles)

            ' "Paint - Grill" starts as a lite count, and the rules below turn it into money by
            ' multiplying it in place.
            If bValue Then
                lValue = 0

                ' Sums lites over every glass of the window; an empty glass list leaves the count
                ' at 0, and so every later multiplier also gives 0.
                For Each oGl As Glass In oWinInfo.oGlassList
                    lValue = lValue + GetNumberOfLites(oWinInfo.oWindow, oGl)
                Next


                ' Worked example: two glasses with 2 and 4 lites set "Paint - Grill" to 6.
                lUnitMultiplier = lValue
                cmd.SetPriceModValue("Paint - Grill", lValue)
                AddPricingHistory("Paint - Grill", lValue, lWinIndex, -1, -1, -1, "=", 59417, lUnitMultiplier)
            End If


            'PAINT GRILLE ADDITIONAL CHARGE IF PAINT GRILLES CONFIGURATION IS INT EXT
            bValue = oGaInfo.QV42_ga_PaintedgrillconfigurationAnswer = "Painted Exterior Side Only" AndAlso IsVisible(oGaInfo.Q42_ga_Paintedgrillconfiguration) OrElse oGaInfo.QV42_ga_PaintedgrillconfigurationAnswer = "Painted Interior Side Only" AndAlso IsVisible(oGaInfo.Q42_ga_Paintedgrillconfiguration) OrElse oGaInfo.QV42_ga_PaintedgrillconfigurationAnswer = "Painted Interior and Exterior" AndAlso IsVisible(oGaInfo.Q42_ga_Paintedgrillconfiguration) AndAlso oGaInfo.iGAI <> 6 AndAlso oGaInfo.iGAI <> 7

            ' Precedence gives: exterior-only, or interior-only for any grille type, or
            ' interior-and-exterior only when the grille type is not 6 or 7. Each lite is charged
            ' 8, so 6 lites become 48.
            If bValue Then
                lValue = 0
                lValue = lValue + (8)
                lUnitMultiplier = lValue
                ' Reads the count stored above, so this must run after the lite-count step; if the
                ' paint-grille question did not set the mod, this multiplies whatever value the
                ' container already holds.
                lValue = lValue * cmd.GetPriceModValue("Paint - Grill")
                cmd.SetPriceModValue("Paint - Grill", lValue)
                AddPricingHistory("Paint - Grill", lValue, lWinIndex, -1, -1, -1, "x", 59418, lUnitMultiplier)
            End If


            'PAINT GRILLE ADDITIONAL CHARGE IF PAINT GRILLES CONFIGURATION IS INT EXT w/ 2/6
            bValue = oGaInfo.QV42_ga_PaintedgrillconfigurationAnswer = "Painted Interior and Exterior" AndAlso IsVisible(oGaInfo.Q42_ga_Paintedgrillconfiguration) AndAlso oGaInfo.iGAI = 6 OrElse oGaInfo.QV42_ga_PaintedgrillconfigurationAnswer = "Painted Interior and Exterior" AndAlso IsVisible(oGaInfo.Q42_ga_Paintedgrillconfiguration) AndAlso oGaInfo.iGAI = 7

            ' Interior-and-exterior on grille types 6 or 7 charges 16 per lite instead of 8; the
            ' iGAI tests here and above exclude each other, so only one of the two applies.
            If bValue Then
                lValue = 0
                lValue = lValue + (16)
                lUnitMultiplier = lValue
                lValue = lValue * cmd.GetPriceModValue("Paint - Grill")
                cmd.SetPriceModValue("Paint - Grill", lValue)
                AddPricingHistory("Paint - Grill", lValue, lWinIndex, -1, -1, -1, "x", 60097, lUnitMultiplier)
            End If


            'PAINT GRILLE ADDITIONAL CHARGE IF PAINT GRILLES CONFIGURATION IS EXT INT Different. COLORS
            bValue = oGaInfo.QV42_ga_PaintedgrillconfigurationAnswer = "Painted Exterior And Interior Different Colors" AndAlso IsVisible(oGaInfo.Q42_ga_Paintedgrillconfiguration) AndAlso oGaInfo.iGAI = 6 OrElse oGaInfo.QV42_ga_PaintedgrillconfigurationAnswer = "Painted Exterior And Interior Different Colors" AndAlso IsVisible(oGaInfo.Q42_ga_Paintedgrillconfiguration) AndAlso oGaInfo.iGAI = 7

            ' Different-colour painting is multiplied by 20 per lite, but only for grille types 6
            ' and 7.
            If bValue Then
                lValue = 0
                lValue = lValue + (20)
                lUnitMultiplier = lValue
                lValue = lValue * cmd.GetPriceModValue("Paint - Grill")
                cmd.SetPriceModValue("Paint - Grill", lValue)
                AddPricingHistory("Paint - Grill", lValue, lWinIndex, -1, -1, -1, "x", 59420, lUnitMultiplier)
            End If


            'PAINT GRILLE ADDITIONAL CHARGE BYPRODUCTTYPE
            bValue = oWinInfo.iPType = ProductTypes.PatioDoor

            ' Product-type factor on top of the per-lite charge, with no paint-grille condition.
            ' Example: 6 lites × 8 = 48, then × 2 = 96 for a patio door.
            If bValue Then
                lValue = 0
                lValue = lValue + (2)
                lUnitMultiplier = lValue
                lValue = lValue * cmd.GetPriceModValue("Paint - Grill")
                cmd.SetPriceModValue("Paint - Grill", lValue)
                AddPricingHistory("Paint - Grill", lValue, lWinIndex, -1, -1, -1, "x", 59830, lUnitMultiplier)
            End If


            bValue = oWinInfo.iPType = ProductTypes.EntranceDoor

            ' Entrance doors triple the paint-grille value instead, so 48 becomes 144.
            If bValue Then
                lValue = 0
                lValue = lValue + (3)
                lUnitMultiplier = lValue
                lValue = lValue * cmd.GetPriceModValue("Paint - Grill")
                cmd.SetPriceModValue("Paint - Grill", lValue)
                AddPricingHistory("Paint - Grill", lValue, lWinIndex, -1, -1, -1, "x", 59831, lUnitMultiplier)
            End If


            'DO NOT BASE CUSTOM GRILLE PRICE ON TYPICAL PATTERN
            If oWinInfo.CFNotSet_IsTypicalGrillePattern Then
                ' Evaluated lazily and cached on the window info, with
                ' CFNotSet_IsTypicalGrillePattern cleared afterwards. Every later grille check
                ' reuses this one result instead of calling CustomCondition again.
                oWinInfo.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(cmd, Me.m_iPriceBookID))
                oWinInfo.CFNotSet_IsTypicalGrillePattern = False
            End If

            ' The base for the custom grille price is a rectangle-lite count. It is used when the
            ' pattern is not typical, or the grille type is outside 0, 1, 2, 3, 4 and 10. For
            ' example, type 6 always qualifies, while type 2 qualifies only for a non-typical
            ' pattern.
            bValue = oWinInfo.CF_IsTypicalGrillePattern = False OrElse (oGaInfo.iGAI <> 0 AndAlso oGaInfo.iGAI <> 1 AndAlso oGaInfo.iGAI <> 2 AndAlso oGaInfo.iGAI <> 3 AndAlso oGaInfo.iGAI <> 4 AndAlso oGaInfo.iGAI <> 10)

            If bValue Then
                lValue = 0

                For Each oGl As Glass In oWinInfo.oGlassList
                    lValue = lValue + GetNumberOfLitesRectangle(oWinInfo.oWindow, oGl)
                Next


                lUnitMultiplier = lValue
                cmd.SetPriceModValue("Custom Grill Price", lValue)
                AddPricingHistory("Custom Grill Price", lValue, lWinIndex, -1, -1, -1, "=", 59354, lUnitMultiplier)
            End If


            'PRICE GRID
            bValue = oGaInfo.iGAI = 1

            ' These steps leave bValue true only when the grille type is 1, 2, 3 or 4 and the
            ' pattern is not typical. Each later test runs only if the earlier ones gave false,
            ' and since iGAI holds one value, at most one of them can match.
            If bValue Then
                If oWinInfo.CFNotSet_IsTypicalGrillePattern Then
                    oWinInfo.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(cmd, Me.m_iPriceBookID))
                    oWinInfo.CFNotSet_IsTypicalGrillePattern = False
                End If

                bValue = Not oWinInfo.CF_IsTypicalGrillePattern
            End If

            ' Reaching this point with bValue false means either the type is not 1 or the pattern
            ' is typical; the cached flag keeps the repeated checks cheap.
            If Not bValue Then
                bValue = oGaInfo.iGAI = 2

                If bValue Then
                    If oWinInfo.CFNotSet_IsTypicalGrillePattern Then
                        oWinInfo.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(cmd, Me.m_iPriceBookID))
                        oWinInfo.CFNotSet_IsTypicalGrillePattern = False
                    End If

                    bValue = Not oWinInfo.CF_IsTypicalGrillePattern
                End If
            End If


            'PRICE GRID
            If Not bValue Then
                ' Same check for grille type 3.
                bValue = oGaInfo.iGAI = 3

                If bValue Then
                    If oWinInfo.CFNotSet_IsTypicalGrillePattern Then
                        oWinInfo.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(cmd, Me.m_iPriceBookID))
                        oWinInfo.CFNotSet_IsTypicalGrillePattern = False
                    End If

                    bValue = Not oWinInfo.CF_IsTypicalGrillePattern
                End If
            End If


            'PRICE GRID
            If Not bValue Then
                ' Same check for grille type 4; if it also fails, bValue stays false and no
                ' "Grilles" multiplier is applied.
                bValue = oGaInfo.iGAI = 4

                If bValue Then
                    If oWinInfo.CFNotSet_IsTypicalGrillePattern Then
                        oWinInfo.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(cmd, Me.m_iPriceBookID))
                        oWinInfo.CFNotSet_IsTypicalGrillePattern = False
                    End If

                    bValue = Not oWinInfo.CF_IsTypicalGrillePattern
                End If
            End If


            ' Multiplies the rectangle-lite count set above by the price book's "Grilles" rate for
            ' this grille type. If the base rule did not run, it multiplies whatever "Custom Grill
            ' Price" already holds.
            If bValue Then
                ' The grille type number becomes the product-type key, so type 3 looks up "3"; the
                ' empty attribute value means no answer narrows the row.
                sProdType = CStr(oGaInfo.iGAI)
                sAttrValue = ""
                sAttr = "Grilles"

                lValue = DataAccess.LookupPricingAttr(sAttr, "0", sProdType, sAttrValue, Me.m_iPriceBookID)


                lUnitMultiplier = lValue
                ' Worked example: 4 rectangle lites and a looked-up rate of 12 give a "Custom
                ' Grill Price" of 48.
                lValue = lValue * cmd.GetPriceModValue("Custom Grill Price")
                cmd.SetPriceModValue("Custom Grill Price", lValue)
                AddPricingHistory("Custom Grill Price", lValue, lWinIndex, -1, -1, -1, "x", 59355, lUnitMultiplier)
            End If


            'DO NOT BASE CUSTOM GRILLE PRICE ON TYPICAL PATTERN 2
            bValue = oGaInfo.iGAI = 6

            ' Second chain for grille types 6 and 7: bValue ends true only for one of those types
            ' with a non-typical pattern.
            If bValue Then
                If oWinInfo.CFNotSet_IsTypicalGrillePattern Then
                    oWinInfo.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(cmd, Me.m_iPriceBookID))
                    oWinInfo.CFNotSet_IsTypicalGrillePattern = False
                End If

                bValue = Not oWinInfo.CF_IsTypicalGrillePattern
            End If

            ' Only reached when the type is not 6 or the pattern is typical.
            If Not bValue Then
                bValue = oGaInfo.iGAI = 7

                If bValue Then
                    If oWinInfo.CFNotSet_IsTypicalGrillePattern Then
                        oWinInfo.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(cmd, Me.m_iPriceBookID))
                        oWinInfo.CFNotSet_IsTypicalGrillePattern = False
                    End If

                    bValue = Not oWinInfo.CF_IsTypicalGrillePattern
                End If
            End If


            ' Simulated-divided-lite pricing: the rate depends on both the grille type and the
            ' spacer-bar answer.
            If bValue Then
                sProdType = CStr(oGaInfo.iGAI)
                ' The spacer-bar answer is passed unchecked; an empty answer is simply used as the
                ' lookup value.
                sAttrValue = oGaInfo.QV43_ga_SpacerBarIncludedAnswer
                sAttr = "SDL"

                ' The rate is applied to the rectangle-lite count set by the base rule, since
                ' types 6 and 7 always pass that rule's grille-type test.
                lValue = DataAccess.LookupPricingAttr(sAttr, "0", sProdType, sAttrValue, Me.m_iPriceBookID)


                lUnitMultiplier = lValue
                lValue = lValue * cmd.GetPriceModValue("Custom Grill Price")
                cmd.SetPriceModValue("Custom Grill Price", lValue)
                AddPricingHistory("Custom Grill Price", lValue, lWinIndex, -1, -1, -1, "x", 59832, lUnitMultiplier)
            End If


            'GRID NA
            bValue = oGaInfo.iGAI = 8

            ' Grille type 8 replaces the grille price with a fixed 999998 set by "=", discarding
            ' any lite count or rate computed above.
            If bValue Then
                lValue = 0
                lValue = lValue + (999998)
                lUnitMultiplier = lValue
                cmd.SetPriceModValue("Custom Grill Price", lValue)
                AddPricingHistory("Custom Grill Price", lValue, lWinIndex, -1, -1, -1, "=", 59833, lUnitMultiplier)
            End If


            'if custom glass selected give error price
            bValue = oWinInfo.QV4_Glass_GlassTypeAnswer = "Custom" AndAlso IsVisible(oWinInfo.Q4_Glass_GlassType) OrElse oWinInfo.QV31_Glass_InteriorPanelGlassTypeAnswer = "Custom" AndAlso IsVisible(oWinInfo.Q31_Glass_InteriorPanelGlassType) OrElse oWinInfo.QV30_Glass_ExteriorPanelGlassTypeAnswer = "Custom" AndAlso IsVisible(oWinInfo.Q30_Glass_ExteriorPanelGlassType)

            ' Any visible glass-type question (main, interior panel or exterior panel) answered
            ' "Custom" sets the same fixed 999998 on "Custom Glass Price".
            If bValue Then
                lValue = 0
                lValue = lValue + (999998)
                lUnitMultiplier = lValue
                cmd.SetPriceModValue("Custom Glass Price", lValue)
                AddPricingHistory("Custom Glass Price", lValue, lWinIndex, -1, -1, -1, "=", 59422, lUnitMultiplier)
            End If


            'Patio door *2
            bValue = oWinInfo.iPType = ProductTypes.PatioDoor

            ' This and the next rule apply product-type factors after every base and rate step, so
            ' they multiply the final grille price. For a type 8 patio door, 999998 × 2 gives
            ' 1999996.
            If bValue Then
                lValue = 0
                lValue = lValue + (2)
                lUnitMultiplier = lValue
                lValue = lValue * cmd.GetPriceModValue("Custom Grill Price")
                cmd.SetPriceModValue("Custom Grill Price", lValue)
                AddPricingHistory("Custom Grill Price", lValue, lWinIndex, -1, -1, -1, "x", 60095, lUnitMultiplier)
            End If


            bValue = oWinInfo.iPType = ProductTypes.EntranceDoor

            ' Entrance doors triple the custom grille price, mirroring the ×3 applied to the
            ' paint-grille price above.
            If bValue Then
                lValue = 0
                lValue = lValue + (3)
                lUnitMultiplier = lValue
                lValue = lValue * cmd.GetPriceModValue("Custom Grill Price")
                cmd.SetPriceModValue("Custom Grill Price", lValue)
                AddPricingHistory("Custom Grill Price", lValue, lWinIndex, -1, -1, -1, "x", 60096, lUnitMultiplier)
            End If


        Next

        'the following pricing events are unit level events affecting multiple windows or windowsets.
        'do not process these loops window by window.  Process these independantly
        oWinInfo = lWinInfos(0) 'bogus but just to prime the pump
        ' Index 0 is read without a check, so every info array must have at least one entry even
        ' though the unit-level block below does not use these three variables.
        oGaInfo = lGaInfos(0)
        oWsInfo = lWsInfos(0)

        ' Always true, so the unit-level colour charges are computed on every call.
        bValue = True

        If bValue Then
            ' Unit-level charge held in m_CommonPriceMods rather than any window's container: the
            ' count of unique colour matches is stored with "=" and then priced below.
            lValue = CustomValue("NoofUniqueColorMatch", New CustomPricingValueParam(Me.m_CommonPriceMods, Me.m_iPriceBookID))
            lUnitMultiplier = lValue
            Me.m_CommonPriceMods.SetPriceModValue("Paint - Color Match", lValue)
            ' The omitted arguments and the sub-unit type cast from -1 mark this as a unit-wide
            ' history entry not tied to any window.
            AddPricingHistory("Paint - Color Match", lValue, , , CType(-1, SubUnitTypes), , "=", 38788, lUnitMultiplier)


            lValue = 0
            ' Each unique colour match costs 464, so 2 matches give 928.
            lValue = lValue + 464
            lUnitMultiplier = lValue
            ' Reads back the count stored just above; swapping these two steps would multiply a
            ' stale or unset value.
            lValue = lValue * Me.m_CommonPriceMods.GetPriceModValue("Paint - Color Match")
            Me.m_CommonPriceMods.SetPriceModValue("Paint - Color Match", lValue)
            AddPricingHistory("Paint - Color Match", lValue, , , CType(-1, SubUnitTypes), , "x", 59405, lUnitMultiplier)

            'paint Color Reproduction
            lValue = CustomValue("NoofUniqueReproductionColors", New CustomPricingValueParam(Me.m_CommonPriceMods, Me.m_iPriceBookID))
            ' Same count-then-price pattern for colour reproduction, again on the common
            ' container.
            lUnitMultiplier = lValue
            Me.m_CommonPriceMods.SetPriceModValue("Paint - Color Reproduction", lValue)
            AddPricingHistory("Paint - Color Reproduction", lValue, , , CType(-1, SubUnitTypes), , "=", 59406, lUnitMultiplier)


            lValue = 0
            ' Each unique reproduction colour costs 95, so 3 colours give 285.
            lValue = lValue + 95
            lUnitMultiplier = lValue
            lValue = lValue * Me.m_CommonPriceMods.GetPriceModValue("Paint - Color Reproduction")
            Me.m_CommonPriceMods.SetPriceModValue("Paint - Color Reproduction", lValue)
            AddPricingHistory("Paint - Color Reproduction", lValue, , , CType(-1, SubUnitTypes), , "x", 59407, lUnitMultiplier)
        End If


        'special case references to MVO
        For lWinIndex As Integer = 0 To m_Common.Windows.Count - 1
            'loop through all windows in unit assigning prices as appropriate

            'obtain our pre-populated structure about the Ith window
            cmd = Me.m_lUnitPriceMods(lWinIndex)
            ' This second window pass runs after the unit-level charges; its windowset search
            ' starts from lWsInfos(0), which was assigned just before the unit-level charges.
            oWinInfo = lWinInfos(lWinIndex)
            oGaInfo = lGaInfos(lWinIndex)

            'find the windowset that the current window belongs to
            For lWsIndex As Integer = 0 To m_lWindowsetPriceMods.Count - 1
                If lWsInfos(lWsIndex).windowSet.Windows.Contains(oWinInfo.oWindow) Then
                    oWsInfo = lWsInfos(lWsIndex)
                    Exit For
                End If
            Next


            'if call-in width or call-in height then generate notice
            bValue = oWinInfo.DV44_CallWidthValue < 0 AndAlso IsVisible(oWinInfo.D44_CallWidthFree) OrElse oWinInfo.DV45_CallHeightValue < 0 AndAlso IsVisible(oWinInfo.D45_CallHeightFree)

            ' A negative call-in width or height on a visible free-entry field routes the window
            ' to the notice rule; either dimension alone is enough.
            If bValue Then
                GeneratePriceMods_PB4_R59476(oWsInfo, oWinInfo, oGaInfo, cmd, lWinIndex)
            End If

        Next
    End Sub

End Class
