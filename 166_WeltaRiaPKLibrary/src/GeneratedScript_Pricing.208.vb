' Applies price-book-8 modifier rules to one unit's PriceModContainer. Each rule method tests
' answers on winProps, usually together with IsVisible on the matching question, and then sets,
' adds to or multiplies a named modifier in winPMC. Each change is logged through
' AddPricingHistory with an operator symbol ("=", "+" or "x"), a rule id and the rule's own
' amount. The container is the shared state, keyed by modifier name, so call order matters: "="
' overwrites, "+" accumulates, and "x" scales whatever the key holds at that moment. The two
' Prestige Moulding Paint rules price from DataAccess.LookupPricingAttr under m_iPriceBookID,
' while the other rules use fixed amounts or factors.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region " PriceBook 8 "

    ''' <summary>
    ''' Adds a looked-up sidelite paint price to "Paint - Prestige Moulding". The rule fires when
    ''' the sidelite steel style is one of five XE styles and the sidelite Prestige moulding style
    ''' is visible and answered with something other than "Unanswered" or "None". The lookup is
    ''' keyed only on the moulding style answer, so which of the five styles matched does not change
    ''' the price.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB8_R73283(ByVal wrapProps As WrapInfo_PB8, _
                                ByVal wsProps As WindowSetInfo_PB8, _
                                ByVal winProps As WindowInfo_PB8, _
                                ByVal gaProps As GrilleAppInfo_PB8, _
                                ByVal winPMC As NonCS_Pricing.PriceModContainer, _
                                ByVal iUnit As Integer)
        ' generated Price Modifier QSR logic
        Dim lSetToDefaultAnswerValue As Single
        ' Holds the running modifier total that is written back to the container;
        ' lSetToDefaultAnswerValue keeps this rule's own amount for the history entry.
        Dim lAnswerValue As Single

        Dim sValue As String = ""
        Dim sLookup As String = ""
        Dim sPMText As String = ""
        Dim SpecialRuleProcessed As Boolean

        ' Each AndAlso assignment narrows one condition, and each following If Not block tries the
        ' next style only while nothing has matched yet. Because AndAlso short-circuits, IsVisible
        ' is called only after the answer text has matched. The first matching style ends the
        ' search.
        SpecialRuleProcessed = (winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 36 XE" AndAlso IsVisible(winProps.Q33_SidelitePanel_SteelSideliteStyle))
        SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "Unanswered")
        SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None" AndAlso IsVisible(winProps.Q139_SidelitePanel_SidelitePrestigeMouldingStyle))
        ' Each fallback block repeats the moulding tests, so it can become true only if the
        ' moulding style is answered, is not "None" and is visible.
        If Not SpecialRuleProcessed Then
            SpecialRuleProcessed = (winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 48 XE" AndAlso IsVisible(winProps.Q33_SidelitePanel_SteelSideliteStyle))
            SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "Unanswered")
            SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None" AndAlso IsVisible(winProps.Q139_SidelitePanel_SidelitePrestigeMouldingStyle))
        End If
        If Not SpecialRuleProcessed Then
            SpecialRuleProcessed = (winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 36 XE Slab" AndAlso IsVisible(winProps.Q33_SidelitePanel_SteelSideliteStyle))
            SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "Unanswered")
            SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None" AndAlso IsVisible(winProps.Q139_SidelitePanel_SidelitePrestigeMouldingStyle))
        End If
        If Not SpecialRuleProcessed Then
            SpecialRuleProcessed = (winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 48 XE Slab" AndAlso IsVisible(winProps.Q33_SidelitePanel_SteelSideliteStyle))
            SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "Unanswered")
            SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None" AndAlso IsVisible(winProps.Q139_SidelitePanel_SidelitePrestigeMouldingStyle))
        End If
        If Not SpecialRuleProcessed Then
            SpecialRuleProcessed = (winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "3-Panel XE Slab" AndAlso IsVisible(winProps.Q33_SidelitePanel_SteelSideliteStyle))
            SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "Unanswered")
            SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None" AndAlso IsVisible(winProps.Q139_SidelitePanel_SidelitePrestigeMouldingStyle))
        End If

        ' The lookup passes the moulding style answer, a fixed "0" and an empty lookup string, all
        ' under the current price book id.
        If (SpecialRuleProcessed) Then
            sValue = winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer
            sLookup = String.Empty
            sPMText = "Prestige Moulding Paint - Sidelite"
            lAnswerValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sPMText, "0", sValue, sLookup, m_iPriceBookID)
            ' The looked-up amount is kept separately before it is combined, so the history can
            ' show both this rule's contribution and the new total.
            lSetToDefaultAnswerValue = lAnswerValue

            ' The lookup is added to whatever the key already holds, so this rule and the
            ' door-panel rule below accumulate into one total. For example, a lookup of 40 onto an
            ' existing 25 stores 65, and the history receives 65 and 40. Running the two rules in
            ' either order gives the same sum.
            lAnswerValue = lAnswerValue + winPMC.GetPriceModValue("Paint - Prestige Moulding")
            winPMC.SetPriceModValue("Paint - Prestige Moulding", lAnswerValue)
            ' The "+" operator and rule id 73282 label this entry. The three sub-unit arguments
            ' are -1, with -1 cast to SubUnitTypes for the type argument.
            AddPricingHistory("Paint - Prestige Moulding", lAnswerValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "+", 73282, lSetToDefaultAnswerValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Works like the sidelite rule above but for the door panel. It fires when the steel slab
    ''' style is one of three XE slab styles and the door panel Prestige moulding style is visible
    ''' and answered with something other than "None" or "Unanswered". It adds a price looked up
    ''' under "Prestige Moulding Paint - Door Panel".
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB8_R73281(ByVal wrapProps As WrapInfo_PB8, _
                                ByVal wsProps As WindowSetInfo_PB8, _
                                ByVal winProps As WindowInfo_PB8, _
                                ByVal gaProps As GrilleAppInfo_PB8, _
                                ByVal winPMC As NonCS_Pricing.PriceModContainer, _
                                ByVal iUnit As Integer)
        ' generated Price Modifier QSR logic
        Dim lSetToDefaultAnswerValue As Single
        Dim lAnswerValue As Single

        Dim sValue As String = ""
        Dim sLookup As String = ""
        Dim sPMText As String = ""
        Dim SpecialRuleProcessed As Boolean

        ' The "None" test comes before the "Unanswered" test here, the reverse of the sidelite
        ' rule. Since all the tests are joined with AndAlso, the order changes only which
        ' comparisons run, not the result.
        SpecialRuleProcessed = (winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "2-Panel 36 XE Slab" AndAlso IsVisible(winProps.Q32_DoorPanel_SteelSlabStyle))
        SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV138_DoorPanel_PrestigeMouldingStyleAnswer <> "None" AndAlso IsVisible(winProps.Q138_DoorPanel_PrestigeMouldingStyle))
        SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV138_DoorPanel_PrestigeMouldingStyleAnswer <> "Unanswered")
        If Not SpecialRuleProcessed Then
            SpecialRuleProcessed = (winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "2-Panel 48 XE Slab" AndAlso IsVisible(winProps.Q32_DoorPanel_SteelSlabStyle))
            SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV138_DoorPanel_PrestigeMouldingStyleAnswer <> "None" AndAlso IsVisible(winProps.Q138_DoorPanel_PrestigeMouldingStyle))
            SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV138_DoorPanel_PrestigeMouldingStyleAnswer <> "Unanswered")
        End If
        If Not SpecialRuleProcessed Then
            SpecialRuleProcessed = (winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "3-Panel XE Slab" AndAlso IsVisible(winProps.Q32_DoorPanel_SteelSlabStyle))
            SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV138_DoorPanel_PrestigeMouldingStyleAnswer <> "None" AndAlso IsVisible(winProps.Q138_DoorPanel_PrestigeMouldingStyle))
            SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV138_DoorPanel_PrestigeMouldingStyleAnswer <> "Unanswered")
        End If

        ' The same lookup-then-accumulate sequence as the sidelite rule, logged under rule id
        ' 73279.
        If (SpecialRuleProcessed) Then
            sValue = winProps.QV138_DoorPanel_PrestigeMouldingStyleAnswer
            sLookup = String.Empty
            sPMText = "Prestige Moulding Paint - Door Panel"
            lAnswerValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sPMText, "0", sValue, sLookup, m_iPriceBookID)
            lSetToDefaultAnswerValue = lAnswerValue

            lAnswerValue = lAnswerValue + winPMC.GetPriceModValue("Paint - Prestige Moulding")
            winPMC.SetPriceModValue("Paint - Prestige Moulding", lAnswerValue)
            AddPricingHistory("Paint - Prestige Moulding", lAnswerValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "+", 73279, lSetToDefaultAnswerValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Builds the "Decorative Shelf" modifier in stages. Three "=" rules set a base price, and a
    ''' later matching rule overwrites an earlier one. Two "+" rules then add 144 each for painted
    ''' exterior or interior shelves. When both shelves are chosen, the running total is doubled.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB8_R73411(ByVal wrapProps As WrapInfo_PB8, _
                                ByVal wsProps As WindowSetInfo_PB8, _
                                ByVal winProps As WindowInfo_PB8, _
                                ByVal gaProps As GrilleAppInfo_PB8, _
                                ByVal winPMC As NonCS_Pricing.PriceModContainer, _
                                ByVal iUnit As Integer)
        ' generated Price Modifier QSR logic
        Dim lSetToDefaultAnswerValue As Single
        Dim lAnswerValue As Single

        ' Starting at True makes the first block unconditional, so the key is always reset to 718
        ' before anything else.
        Dim SpecialRuleProcessed As Boolean = True

        If SpecialRuleProcessed Then
            ' Zeroing and then adding the constant leaves exactly 718. Any value left in the key
            ' from before this method ran is discarded by SetPriceModValue.
            lAnswerValue = 0
            lAnswerValue = lAnswerValue + 718
            lSetToDefaultAnswerValue = lAnswerValue

            winPMC.SetPriceModValue("Decorative Shelf", lAnswerValue)
            AddPricingHistory("Decorative Shelf", lAnswerValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 71194, lSetToDefaultAnswerValue, False)
        End If

        ' A fiberglass slab whose material question is visible overwrites the base with 920.
        SpecialRuleProcessed = (winProps.QV75_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso IsVisible(winProps.Q75_UnitType_SlabMaterial))
        If SpecialRuleProcessed Then
            lAnswerValue = 0
            lAnswerValue = lAnswerValue + 920
            lSetToDefaultAnswerValue = lAnswerValue

            winPMC.SetPriceModValue("Decorative Shelf", lAnswerValue)
            AddPricingHistory("Decorative Shelf", lAnswerValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 71195, lSetToDefaultAnswerValue, False)
        End If

        ' This test also requires fiberglass, so when it matches the base has already gone 718,
        ' then 920, and now becomes 247. Side-clad fiberglass swinging product types are excluded
        ' and keep 920.
        SpecialRuleProcessed = (winProps.iPType <> ProductTypes.psSwinging_CPSC_FG_Side_Clad AndAlso winProps.QV75_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso IsVisible(winProps.Q75_UnitType_SlabMaterial))
        SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV142_DoorPanel_FiberglassSlabStyleAnswer = "Craftsman MG" AndAlso IsVisible(winProps.Q142_DoorPanel_FiberglassSlabStyle))
        SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV133_DoorPanel_FiberglassSlabTextureAnswer = "Fir" AndAlso IsVisible(winProps.Q133_DoorPanel_FiberglassSlabTexture))
        SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV143_DoorPanel_FiberglassSlabManufacturerAnswer = "MasterGrain" AndAlso IsVisible(winProps.Q143_DoorPanel_FiberglassSlabManufacturer))
        If SpecialRuleProcessed Then
            lAnswerValue = 0
            lAnswerValue = lAnswerValue + 247
            lSetToDefaultAnswerValue = lAnswerValue

            winPMC.SetPriceModValue("Decorative Shelf", lAnswerValue)
            AddPricingHistory("Decorative Shelf", lAnswerValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 76988, lSetToDefaultAnswerValue, False)
        End If

        ' The exterior paint upcharge needs an exterior shelf (exterior only, or both shelves)
        ' together with one of two paint conditions. The exterior must be painted all one color,
        ' or the exterior standard color must be visible and answered with something other than
        ' "White #141" or "Primed". The four alternatives are tried in turn until one holds.
        SpecialRuleProcessed = (winProps.QV90_DoorPanel_DecorativeShelfAnswer = "Exterior Decorative Shelf" AndAlso IsVisible(winProps.Q90_DoorPanel_DecorativeShelf))
        SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso IsVisible(winProps.Q69_ColorFinish_ExteriorPaintColor))
        If Not SpecialRuleProcessed Then
            SpecialRuleProcessed = (winProps.QV90_DoorPanel_DecorativeShelfAnswer = "Exterior Decorative Shelf" AndAlso IsVisible(winProps.Q90_DoorPanel_DecorativeShelf))
            SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q78_ColorFinish_ExteriorSlabStandardColor))
            SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "White #141" AndAlso IsVisible(winProps.Q78_ColorFinish_ExteriorSlabStandardColor))
            SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "Primed" AndAlso IsVisible(winProps.Q78_ColorFinish_ExteriorSlabStandardColor))
        End If
        If Not SpecialRuleProcessed Then
            SpecialRuleProcessed = (winProps.QV90_DoorPanel_DecorativeShelfAnswer = "Exterior And Interior Decorative Shelves" AndAlso IsVisible(winProps.Q90_DoorPanel_DecorativeShelf))
            SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso IsVisible(winProps.Q69_ColorFinish_ExteriorPaintColor))
        End If
        If Not SpecialRuleProcessed Then
            SpecialRuleProcessed = (winProps.QV90_DoorPanel_DecorativeShelfAnswer = "Exterior And Interior Decorative Shelves" AndAlso IsVisible(winProps.Q90_DoorPanel_DecorativeShelf))
            SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q78_ColorFinish_ExteriorSlabStandardColor))
            SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "White #141" AndAlso IsVisible(winProps.Q78_ColorFinish_ExteriorSlabStandardColor))
            SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "Primed" AndAlso IsVisible(winProps.Q78_ColorFinish_ExteriorSlabStandardColor))
        End If
        ' For example, a fiberglass slab with an exterior shelf painted all one color goes from
        ' 920 to 920 + 144 = 1064.
        If SpecialRuleProcessed Then
            lAnswerValue = 0
            lAnswerValue = lAnswerValue + 144
            lSetToDefaultAnswerValue = lAnswerValue

            lAnswerValue = lAnswerValue + winPMC.GetPriceModValue("Decorative Shelf")
            winPMC.SetPriceModValue("Decorative Shelf", lAnswerValue)
            ' The history records 1064 as the total and 144 as this rule's amount.
            AddPricingHistory("Decorative Shelf", lAnswerValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "+", 71196, lSetToDefaultAnswerValue, False)
        End If

        ' Mirrors the exterior block for interior shelves, using the interior paint-color and
        ' interior slab-color questions. It excludes "Primed", "White #141" and "Unanswered" in
        ' varying order, which does not affect the result.
        SpecialRuleProcessed = (winProps.QV90_DoorPanel_DecorativeShelfAnswer = "Interior Decorative Shelf" AndAlso IsVisible(winProps.Q90_DoorPanel_DecorativeShelf))
        SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" AndAlso IsVisible(winProps.Q71_ColorFinish_InteriorPaintColor))
        If Not SpecialRuleProcessed Then
            SpecialRuleProcessed = (winProps.QV90_DoorPanel_DecorativeShelfAnswer = "Interior Decorative Shelf" AndAlso IsVisible(winProps.Q90_DoorPanel_DecorativeShelf))
            SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q76_ColorFinish_InteriorSlabColor))
            SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "Primed" AndAlso IsVisible(winProps.Q76_ColorFinish_InteriorSlabColor))
            SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "White #141" AndAlso IsVisible(winProps.Q76_ColorFinish_InteriorSlabColor))
        End If
        If Not SpecialRuleProcessed Then
            SpecialRuleProcessed = (winProps.QV90_DoorPanel_DecorativeShelfAnswer = "Exterior And Interior Decorative Shelves" AndAlso IsVisible(winProps.Q90_DoorPanel_DecorativeShelf))
            SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" AndAlso IsVisible(winProps.Q71_ColorFinish_InteriorPaintColor))
        End If
        If Not SpecialRuleProcessed Then
            SpecialRuleProcessed = (winProps.QV90_DoorPanel_DecorativeShelfAnswer = "Exterior And Interior Decorative Shelves" AndAlso IsVisible(winProps.Q90_DoorPanel_DecorativeShelf))
            SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "White #141" AndAlso IsVisible(winProps.Q76_ColorFinish_InteriorSlabColor))
            SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "Primed" AndAlso IsVisible(winProps.Q76_ColorFinish_InteriorSlabColor))
            SpecialRuleProcessed = (SpecialRuleProcessed AndAlso winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q76_ColorFinish_InteriorSlabColor))
        End If
        ' The interior upcharge adds onto whatever the exterior step left. With both shelves on
        ' the 718 base and both paint conditions met, the total goes 718 + 144 + 144 = 1006.
        If SpecialRuleProcessed Then
            lAnswerValue = 0
            lAnswerValue = lAnswerValue + 144
            lSetToDefaultAnswerValue = lAnswerValue

            lAnswerValue = lAnswerValue + winPMC.GetPriceModValue("Decorative Shelf")
            winPMC.SetPriceModValue("Decorative Shelf", lAnswerValue)
            AddPricingHistory("Decorative Shelf", lAnswerValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "+", 71197, lSetToDefaultAnswerValue, False)
        End If

        ' Only the shelf answer is compared here. The factor 2 applies to the whole running total,
        ' including the base price and both upcharges.
        SpecialRuleProcessed = winProps.QV90_DoorPanel_DecorativeShelfAnswer = "Exterior And Interior Decorative Shelves"
        If SpecialRuleProcessed Then
            lAnswerValue = 0
            lAnswerValue = lAnswerValue + 2
            lSetToDefaultAnswerValue = lAnswerValue

            ' Continuing the example, 1006 becomes 2012. The history logs 2 as the rule amount
            ' with operator "x", so every multiplier entry records the factor rather than an added
            ' price.
            lAnswerValue = lAnswerValue * winPMC.GetPriceModValue("Decorative Shelf")
            winPMC.SetPriceModValue("Decorative Shelf", lAnswerValue)
            AddPricingHistory("Decorative Shelf", lAnswerValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "x", 71198, lSetToDefaultAnswerValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Unconditionally doubles seven modifiers in place, each under its own rule id. A key holding
    ''' 0 stays 0, and anything added to a key after this method runs is not doubled.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB8_R74808(ByVal wrapProps As WrapInfo_PB8, _
                                ByVal wsProps As WindowSetInfo_PB8, _
                                ByVal winProps As WindowInfo_PB8, _
                                ByVal gaProps As GrilleAppInfo_PB8, _
                                ByVal winPMC As NonCS_Pricing.PriceModContainer, _
                                ByVal iUnit As Integer)
        ' generated Price Modifier QSR logic
        Dim lSetToDefaultAnswerValue As Single
        Dim lAnswerValue As Single

        Dim SpecialRuleProcessed As Boolean = True

        ' Each of the seven blocks reads and writes a different key, so their order within the
        ' method does not affect the results.
        If SpecialRuleProcessed Then
            lAnswerValue = 0
            lAnswerValue = lAnswerValue + 2
            lSetToDefaultAnswerValue = lAnswerValue

            ' The product of 2 and the current container value replaces that value. For example,
            ' an "Anti-Warp Reinforcing" of 55 becomes 110.
            lAnswerValue = lAnswerValue * winPMC.GetPriceModValue("Anti-Warp Reinforcing")
            winPMC.SetPriceModValue("Anti-Warp Reinforcing", lAnswerValue)
            AddPricingHistory("Anti-Warp Reinforcing", lAnswerValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "x", 71102, lSetToDefaultAnswerValue, False)

            lAnswerValue = 0
            lAnswerValue = lAnswerValue + 2
            lSetToDefaultAnswerValue = lAnswerValue

            lAnswerValue = lAnswerValue * winPMC.GetPriceModValue("Dynastie Moulding")
            winPMC.SetPriceModValue("Dynastie Moulding", lAnswerValue)
            AddPricingHistory("Dynastie Moulding", lAnswerValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "x", 71512, lSetToDefaultAnswerValue, False)

            lAnswerValue = 0
            lAnswerValue = lAnswerValue + 2
            lSetToDefaultAnswerValue = lAnswerValue

            lAnswerValue = lAnswerValue * winPMC.GetPriceModValue("Noble Panel")
            winPMC.SetPriceModValue("Noble Panel", lAnswerValue)
            AddPricingHistory("Noble Panel", lAnswerValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "x", 71163, lSetToDefaultAnswerValue, False)

            lAnswerValue = 0
            lAnswerValue = lAnswerValue + 2
            lSetToDefaultAnswerValue = lAnswerValue

            ' If R73411 ran first with both shelves, the shelf total of 2012 from that example
            ' becomes 4024 here.
            lAnswerValue = lAnswerValue * winPMC.GetPriceModValue("Decorative Shelf")
            winPMC.SetPriceModValue("Decorative Shelf", lAnswerValue)
            AddPricingHistory("Decorative Shelf", lAnswerValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "x", 71199, lSetToDefaultAnswerValue, False)

            lAnswerValue = 0
            lAnswerValue = lAnswerValue + 2
            lSetToDefaultAnswerValue = lAnswerValue

            lAnswerValue = lAnswerValue * winPMC.GetPriceModValue("Panel Size Upcharge")
            winPMC.SetPriceModValue("Panel Size Upcharge", lAnswerValue)
            AddPricingHistory("Panel Size Upcharge", lAnswerValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "x", 71478, lSetToDefaultAnswerValue, False)

            lAnswerValue = 0
            lAnswerValue = lAnswerValue + 2
            lSetToDefaultAnswerValue = lAnswerValue

            ' The "Paint - Prestige Moulding" total built by the two lookup rules is doubled along
            ' with the rest.
            lAnswerValue = lAnswerValue * winPMC.GetPriceModValue("Paint - Prestige Moulding")
            winPMC.SetPriceModValue("Paint - Prestige Moulding", lAnswerValue)
            AddPricingHistory("Paint - Prestige Moulding", lAnswerValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "x", 73284, lSetToDefaultAnswerValue, False)

            lAnswerValue = 0
            lAnswerValue = lAnswerValue + 2
            lSetToDefaultAnswerValue = lAnswerValue

            lAnswerValue = lAnswerValue * winPMC.GetPriceModValue("Prestige Moulding")
            winPMC.SetPriceModValue("Prestige Moulding", lAnswerValue)
            AddPricingHistory("Prestige Moulding", lAnswerValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "x", 74812, lSetToDefaultAnswerValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Triples the same seven modifiers as R74808, in a different order and under different rule
    ''' ids. If both methods run on the same container, each of those keys ends at six times its
    ''' prior value, whichever runs first.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB8_R74810(ByVal wrapProps As WrapInfo_PB8, _
                                ByVal wsProps As WindowSetInfo_PB8, _
                                ByVal winProps As WindowInfo_PB8, _
                                ByVal gaProps As GrilleAppInfo_PB8, _
                                ByVal winPMC As NonCS_Pricing.PriceModContainer, _
                                ByVal iUnit As Integer)
        ' generated Price Modifier QSR logic
        Dim lSetToDefaultAnswerValue As Single
        Dim lAnswerValue As Single

        Dim SpecialRuleProcessed As Boolean = True

        ' As in R74808, each block touches only its own key, so the listed order has no effect on
        ' the totals.
        If SpecialRuleProcessed Then
            lAnswerValue = 0
            lAnswerValue = lAnswerValue + 3
            lSetToDefaultAnswerValue = lAnswerValue

            ' For example, a "Prestige Moulding" value of 120 becomes 360, and the history records
            ' 3 and 360.
            lAnswerValue = lAnswerValue * winPMC.GetPriceModValue("Prestige Moulding")
            winPMC.SetPriceModValue("Prestige Moulding", lAnswerValue)
            AddPricingHistory("Prestige Moulding", lAnswerValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "x", 74813, lSetToDefaultAnswerValue, False)

            lAnswerValue = 0
            lAnswerValue = lAnswerValue + 3
            lSetToDefaultAnswerValue = lAnswerValue

            lAnswerValue = lAnswerValue * winPMC.GetPriceModValue("Dynastie Moulding")
            winPMC.SetPriceModValue("Dynastie Moulding", lAnswerValue)
            AddPricingHistory("Dynastie Moulding", lAnswerValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "x", 71513, lSetToDefaultAnswerValue, False)

            lAnswerValue = 0
            lAnswerValue = lAnswerValue + 3
            lSetToDefaultAnswerValue = lAnswerValue

            lAnswerValue = lAnswerValue * winPMC.GetPriceModValue("Panel Size Upcharge")
            winPMC.SetPriceModValue("Panel Size Upcharge", lAnswerValue)
            AddPricingHistory("Panel Size Upcharge", lAnswerValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "x", 71479, lSetToDefaultAnswerValue, False)

            lAnswerValue = 0
            lAnswerValue = lAnswerValue + 3
            lSetToDefaultAnswerValue = lAnswerValue

            ' The shelf total, base price and upcharges included, is scaled as a whole. For
            ' example, 1064 becomes 3192.
            lAnswerValue = lAnswerValue * winPMC.GetPriceModValue("Decorative Shelf")
            winPMC.SetPriceModValue("Decorative Shelf", lAnswerValue)
            AddPricingHistory("Decorative Shelf", lAnswerValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "x", 71200, lSetToDefaultAnswerValue, False)

            lAnswerValue = 0
            lAnswerValue = lAnswerValue + 3
            lSetToDefaultAnswerValue = lAnswerValue

            lAnswerValue = lAnswerValue * winPMC.GetPriceModValue("Noble Panel")
            winPMC.SetPriceModValue("Noble Panel", lAnswerValue)
            AddPricingHistory("Noble Panel", lAnswerValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "x", 71164, lSetToDefaultAnswerValue, False)

            lAnswerValue = 0
            lAnswerValue = lAnswerValue + 3
            lSetToDefaultAnswerValue = lAnswerValue

            lAnswerValue = lAnswerValue * winPMC.GetPriceModValue("Paint - Prestige Moulding")
            winPMC.SetPriceModValue("Paint - Prestige Moulding", lAnswerValue)
            AddPricingHistory("Paint - Prestige Moulding", lAnswerValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "x", 73285, lSetToDefaultAnswerValue, False)

            lAnswerValue = 0
            lAnswerValue = lAnswerValue + 3
            lSetToDefaultAnswerValue = lAnswerValue

            ' This is the last of the seven scaled keys; the 3 left in lSetToDefaultAnswerValue
            ' goes only to this history entry.
            lAnswerValue = lAnswerValue * winPMC.GetPriceModValue("Anti-Warp Reinforcing")
            winPMC.SetPriceModValue("Anti-Warp Reinforcing", lAnswerValue)
            AddPricingHistory("Anti-Warp Reinforcing", lAnswerValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "x", 71103, lSetToDefaultAnswerValue, False)
        End If
    End Sub

#End Region

End Class
