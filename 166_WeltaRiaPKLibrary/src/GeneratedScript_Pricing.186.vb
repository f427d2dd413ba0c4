' Computes the price modifiers for one wrapping of units and the questionnaire answers those units
' carry. It first builds PB8 info objects around the wrapping, each window set, each window, each
' window's grille application and each glass subunit, then runs the staged methods S1 to S5 over
' them. A fixed sequence of conditional rules follows. Common-level blocks read only the first
' window and write to m_CommonPriceMods, while per-window loops write to the matching entry of
' m_lUnitPriceMods or to its glass subunits. Each write is logged through AddPricingHistory with
' "=" for an assignment or "x" for a multiplier, and later blocks read what earlier blocks left,
' so the order of the blocks shapes the final prices.
Imports WeltaRia.DataAccessInterface

Imports System.Linq
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Runs every rule in a single pass and returns nothing; all results live in m_CommonPriceMods,
    ''' the per-unit containers in m_lUnitPriceMods and the pricing history.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Public Sub GeneratePriceMods_PB8()
        ' Without windows there is no first window to take the wrapping from at the next step and
        ' nothing to price, so the method leaves every modifier untouched.
        If m_Common.Windows.Count = 0 Then Exit Sub
        Dim oWindow As AWindow
        Dim oWrap As MIREVELWrapping
        Dim Value As Single
        Dim rAnswer As Single
        Dim iWindow As Integer
        Dim iSubUnit As Integer
        Dim sBasePType As String = ""
        Dim sPconf As String = ""
        Dim sPriceAttr As String = ""
        Dim oSubUnit As PriceModContainer
        Dim bSuccess As Boolean
        Dim oUnit As PriceModContainer
        Dim oWindowInfo As WindowInfo_PB8
        Dim oGrilleAppInfo As GrilleAppInfo_PB8
        Dim oGlassInfo As GlassInfo_PB8
        Dim oWrapInfo As WrapInfo_PB8
        Dim oWindowSetInfo As WindowSetInfo_PB8 = Nothing
        ' The wrapping is taken from the first window only, so all windows are assumed to share
        ' one parent wrapping.
        oWrap = m_Common.Windows(0).ParentWrapping

        oWrapInfo = New WrapInfo_PB8(oWrap)

        ' VB array bounds are inclusive, so an upper bound of Count - 1 gives exactly one slot per
        ' window set; index i here matches m_Common.WindowSets(i).
        Dim aWindowSets(m_Common.WindowSets.Count - 1) As WindowSetInfo_PB8
        For iWindow = 0 To m_Common.WindowSets.Count - 1
            aWindowSets(iWindow) = New WindowSetInfo_PB8(m_Common.WindowSets(iWindow))
        Next

        ' These three arrays run in parallel with m_Common.Windows, and later loops rely on index
        ' iWindow meaning the same window in each of them.
        Dim aWindows(m_Common.Windows.Count - 1) As WindowInfo_PB8
        Dim aGrilleApps(m_Common.Windows.Count - 1) As GrilleAppInfo_PB8
        ' Jagged array: the outer index is the window, and the inner array is sized per window
        ' below to that unit's glass subunit count.
        Dim aGlasses(m_Common.Windows.Count - 1)() As GlassInfo_PB8
        Dim iGlass As Integer
        Dim iGrilleApp As Integer
        For iWindow = 0 To m_Common.Windows.Count - 1
            oWindow = m_Common.Windows(iWindow)

            aWindows(iWindow) = New WindowInfo_PB8(oWindow)

            aGrilleApps(iWindow) = New GrilleAppInfo_PB8(oWindow.Grilleapp)

            ' m_lUnitPriceMods is indexed with the same iWindow as m_Common.Windows, so the two
            ' lists must stay in the same order.
            oUnit = m_lUnitPriceMods(iWindow)

            Dim iCount As Integer = oUnit.lSubUnits(SubUnitTypes.Glass).Count
            ' With zero glass subunits the bound is -1, which gives an empty inner array, so the
            ' later glass loops simply do nothing for that window.
            ReDim aGlasses(iWindow)(iCount - 1)
            For iGlass = 0 To iCount - 1
                oSubUnit = oUnit.lSubUnits(SubUnitTypes.Glass)(iGlass)

                ' Inner index iGlass follows the order of lSubUnits(SubUnitTypes.Glass), and the
                ' loops near the end read aGlasses(iWindow)(iSubUnit) beside the same subunit
                ' index, so that order must not change in between.
                aGlasses(iWindow)(iGlass) = New GlassInfo_PB8(oSubUnit.ContainingUnit)
            Next
        Next
        ' The flag is set to True just before the test, so the five staged calls always run, in
        ' order S1 to S5, before any rule below.
        Dim bGrillePopupHit As Boolean = True
        If bGrillePopupHit Then
            ' S1 to S5 receive the same info objects that the rest of this method reads.
            GeneratePriceMods_PB8_S1(oWrapInfo, aWindowSets, aWindows, aGrilleApps, aGlasses)
            GeneratePriceMods_PB8_S2(oWrapInfo, aWindowSets, aWindows, aGrilleApps, aGlasses)
            GeneratePriceMods_PB8_S3(oWrapInfo, aWindowSets, aWindows, aGrilleApps, aGlasses)
            GeneratePriceMods_PB8_S4(oWrapInfo, aWindowSets, aWindows, aGrilleApps, aGlasses)
            GeneratePriceMods_PB8_S5(oWrapInfo, aWindowSets, aWindows, aGrilleApps, aGlasses)
        End If

        ' Common-level block: only the first window, its grille application and the first window
        ' set decide the shared charges.
        oWindowInfo = aWindows(0)
        oGrilleAppInfo = aGrilleApps(0)
        oWindowSetInfo = aWindowSets(0)
        ' Door units answered "Promo Plus" get no astragal charge; the value 0 is stored and
        ' logged as an assignment.
        If oWindowInfo.iBasePType = ProductTypes.Door AndAlso oWindowInfo.QV39_UnitType_CommodityDoorAnswer = "Promo Plus" Then
            Value = 0
            rAnswer = Value
            m_CommonPriceMods.SetPriceModValue("Astragal Charge", Value)
            ' The -1 arguments leave the unit, subunit and subunit type unset, marking a
            ' common-level entry; the numeric argument is passed through as given.
            AddPricingHistory("Astragal Charge", Value, -1, -1, -1, -1, "=", 74596, rAnswer, False)
        End If
        ' AndAlso binds tighter than OrElse, so this reads as four AND groups joined by OR. Taken
        ' together they need an answer of "Commodity Door" or "Promo Plus", a PVC exterior frame,
        ' and either a jamb width other than "Other (Jamb Extension Included)" or that jamb width
        ' with an extension width that is not "None". Example: Promo Plus, jamb "Other (Jamb
        ' Extension Included)", extension "None", PVC matches no group, so no capping charge is
        ' set.
        If oWindowInfo.QV39_UnitType_CommodityDoorAnswer = "Commodity Door" AndAlso oWindowInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso oWindowInfo.QV30_Frame_CustomExteriorJambExtensionWidthAnswer <> "None" AndAlso oWindowInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC" OrElse oWindowInfo.QV39_UnitType_CommodityDoorAnswer = "Commodity Door" AndAlso oWindowInfo.QV4_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)" AndAlso oWindowInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC" OrElse oWindowInfo.QV39_UnitType_CommodityDoorAnswer = "Promo Plus" AndAlso oWindowInfo.QV4_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso oWindowInfo.QV30_Frame_CustomExteriorJambExtensionWidthAnswer <> "None" AndAlso oWindowInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC" OrElse oWindowInfo.QV39_UnitType_CommodityDoorAnswer = "Promo Plus" AndAlso oWindowInfo.QV4_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)" AndAlso oWindowInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC" Then
            ' The numeric product type and configuration are converted to text because the lookup
            ' takes them as strings.
            sBasePType = oWindowInfo.iBasePType
            sPconf = oWindowInfo.iPConf
            sPriceAttr = "Commodity Capping Promoplus H2015"

            ' The capping price comes from the pricing-attribute table for this price book and is
            ' stored as is; the stored value is also logged as the answer.
            Value = DataAccess.LookupPricingAttr(sPriceAttr, "0", sBasePType, sPconf, m_iPriceBookID)
            rAnswer = Value
            m_CommonPriceMods.SetPriceModValue("PVC Exterior Capping", Value)
            AddPricingHistory("PVC Exterior Capping", Value, -1, -1, -1, -1, "=", 74590, rAnswer, False)
        End If

        ' Per-window loop: each pass loads the window's own unit container and info objects before
        ' its rules are tested.
        For iWindow = 0 To m_Common.Windows.Count - 1
            oUnit = m_lUnitPriceMods(iWindow)
            oWindowInfo = aWindows(iWindow)
            oGrilleAppInfo = aGrilleApps(iWindow)


            ' Finds the first window set whose Windows collection holds this window. If none does,
            ' oWindowSetInfo keeps the set chosen for the previous window, or the first set on the
            ' first pass.
            For iWindowSet = 0 To m_lWindowsetPriceMods.Count - 1
                If aWindowSets(iWindowSet).windowSet.Windows.Contains(oWindowInfo.oWindow) Then
                    oWindowSetInfo = aWindowSets(iWindowSet)
                    Exit For
                End If
            Next
            ' Only units whose series ID is 20 run this per-unit helper, which writes into oUnit
            ' for index iWindow.
            If oWindowInfo.iSeriesID = 20 Then
                GeneratePriceMods_PB8_R70993(oWrapInfo, oWindowSetInfo, oWindowInfo, oGrilleAppInfo, oUnit, iWindow)
            End If
        Next


        ' Back to the first window for common-level rules, because the loop above left the
        ' variables pointing at the last window.
        oWindowInfo = aWindows(0)
        oGrilleAppInfo = aGrilleApps(0)
        oWindowSetInfo = aWindowSets(0)
        ' For series 20, four common charges are set to 0. Because "Paint - Installation Moulding"
        ' is 0 here, the paint multiplier applied to it further down leaves it at 0.
        If oWindowInfo.iSeriesID = 20 Then
            Value = 0
            rAnswer = Value
            m_CommonPriceMods.SetPriceModValue("Custom Height Astragal Or Post", Value)
            AddPricingHistory("Custom Height Astragal Or Post", Value, -1, -1, -1, -1, "=", 71091, rAnswer, False)
            Value = 0
            rAnswer = Value
            m_CommonPriceMods.SetPriceModValue("Paint - Installation Moulding", Value)
            AddPricingHistory("Paint - Installation Moulding", Value, -1, -1, -1, -1, "=", 86225, rAnswer, False)
            Value = 0
            rAnswer = Value
            m_CommonPriceMods.SetPriceModValue("Prep for Door Closer or Panic Bar", Value)
            AddPricingHistory("Prep for Door Closer or Panic Bar", Value, -1, -1, -1, -1, "=", 71092, rAnswer, False)
            Value = 0
            rAnswer = Value
            m_CommonPriceMods.SetPriceModValue("Paint - Brickmould", Value)
            AddPricingHistory("Paint - Brickmould", Value, -1, -1, -1, -1, "=", 71093, rAnswer, False)
        End If
        ' Tests the base product type of the first window; for slabs the brickmould paint charge
        ' is zeroed whatever the series.
        If oWindowInfo.iBasePType = ProductTypes.Slab Then
            Value = 0
            rAnswer = Value
            m_CommonPriceMods.SetPriceModValue("Paint - Brickmould", Value)
            AddPricingHistory("Paint - Brickmould", Value, -1, -1, -1, -1, "=", 71105, rAnswer, False)
        End If


        For iWindow = 0 To m_Common.Windows.Count - 1
            oUnit = m_lUnitPriceMods(iWindow)
            oWindowInfo = aWindows(iWindow)
            oGrilleAppInfo = aGrilleApps(iWindow)


            For iWindowSet = 0 To m_lWindowsetPriceMods.Count - 1
                If aWindowSets(iWindowSet).windowSet.Windows.Contains(oWindowInfo.oWindow) Then
                    oWindowSetInfo = aWindowSets(iWindowSet)
                    Exit For
                End If
            Next
            ' All five conditions must hold: slab product type, triple sealed glazing, clear
            ' energetic glass, and both questions visible. The fixed Lite Price set here and the
            ' one set near the end never both apply to one unit, because that later rule needs
            ' double sealed glazing or a sidelite.
            If oWindowInfo.iPType = ProductTypes.Slab AndAlso oWindowInfo.QV117_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit" AndAlso IsVisible(oWindowInfo.Q117_DoorPanel_StandardGlazingMethod) AndAlso oWindowInfo.QV120_DoorPanel_EnergeticGlassAnswer = "Clear" AndAlso IsVisible(oWindowInfo.Q120_DoorPanel_EnergeticGlass) Then
                Value = 0
                ' The fixed amount is added to a zeroed value, so any previous Lite Price for this
                ' unit is replaced, not increased.
                Value += 999998
                rAnswer = Value
                oUnit.SetPriceModValue("Lite Price", Value)
                AddPricingHistory("Lite Price", Value, iWindow, -1, -1, -1, "=", 71099, rAnswer, False)
            End If
        Next

        oWindowInfo = aWindows(0)
        oGrilleAppInfo = aGrilleApps(0)
        oWindowSetInfo = aWindowSets(0)
        ' Each charge is a count from a custom value function times a fixed unit price; for
        ' example, a count of 2 from NoofUniqueColorMatch gives 2 × 1330 = 2660.
        Value = CustomValue("NoofUniqueColorMatch", New CustomPricingValueParam(m_CommonPriceMods, m_iPriceBookID))
        Value *= 1330
        rAnswer = Value
        m_CommonPriceMods.SetPriceModValue("Paint - Color Match", Value)
        AddPricingHistory("Paint - Color Match", Value, -1, -1, -1, -1, "=", 71096, rAnswer, False)
        ' Same pattern with a rate of 361; a count of 0 sets the reproduction charge to 0.
        Value = CustomValue("NoofUniqueReproductionColors", New CustomPricingValueParam(m_CommonPriceMods, m_iPriceBookID))
        Value *= 361
        rAnswer = Value
        m_CommonPriceMods.SetPriceModValue("Reproduction of Color Charge", Value)
        AddPricingHistory("Reproduction of Color Charge", Value, -1, -1, -1, -1, "=", 71097, rAnswer, False)
        ' Same pattern with a rate of 285 for the multicolor door charge.
        Value = CustomValue("NoofUniquePaintColors", New CustomPricingValueParam(m_CommonPriceMods, m_iPriceBookID))
        Value *= 285
        rAnswer = Value
        m_CommonPriceMods.SetPriceModValue("Multicolor Door Charge", Value)
        AddPricingHistory("Multicolor Door Charge", Value, -1, -1, -1, -1, "=", 71098, rAnswer, False)

        For iWindow = 0 To m_Common.Windows.Count - 1
            oUnit = m_lUnitPriceMods(iWindow)
            oWindowInfo = aWindows(iWindow)
            oGrilleAppInfo = aGrilleApps(iWindow)


            For iWindowSet = 0 To m_lWindowsetPriceMods.Count - 1
                If aWindowSets(iWindowSet).windowSet.Windows.Contains(oWindowInfo.oWindow) Then
                    oWindowSetInfo = aWindowSets(iWindowSet)
                    Exit For
                End If
            Next
            ' Four OR'ed groups. Each needs "Black Thermal Break", plus either steel or smooth
            ' fiberglass (with the texture question visible), on a unit that is either neither
            ' sidelite nor slab, or a sidelite whose base type is also sidelite. A slab never
            ' matches any group.
            If oWindowInfo.iPType <> ProductTypes.Sidelite AndAlso oWindowInfo.iPType <> ProductTypes.Slab AndAlso oWindowInfo.QV75_UnitType_SlabMaterialAnswer = "Steel" AndAlso IsVisible(oWindowInfo.Q75_UnitType_SlabMaterial) AndAlso oWindowInfo.QV151_Frame_ThermalBreakColorAnswer = "Black Thermal Break" OrElse oWindowInfo.iPType = ProductTypes.Sidelite AndAlso oWindowInfo.iBasePType = ProductTypes.Sidelite AndAlso oWindowInfo.QV75_UnitType_SlabMaterialAnswer = "Steel" AndAlso IsVisible(oWindowInfo.Q75_UnitType_SlabMaterial) AndAlso oWindowInfo.QV151_Frame_ThermalBreakColorAnswer = "Black Thermal Break" OrElse oWindowInfo.iPType <> ProductTypes.Slab AndAlso oWindowInfo.iPType <> ProductTypes.Sidelite AndAlso oWindowInfo.QV75_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso IsVisible(oWindowInfo.Q75_UnitType_SlabMaterial) AndAlso oWindowInfo.QV152_UnitType_FiberglassDoorTextureAnswer = "Smooth" AndAlso IsVisible(oWindowInfo.Q152_UnitType_FiberglassDoorTexture) AndAlso oWindowInfo.QV151_Frame_ThermalBreakColorAnswer = "Black Thermal Break" OrElse oWindowInfo.iPType = ProductTypes.Sidelite AndAlso oWindowInfo.iBasePType = ProductTypes.Sidelite AndAlso oWindowInfo.QV75_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso IsVisible(oWindowInfo.Q75_UnitType_SlabMaterial) AndAlso oWindowInfo.QV152_UnitType_FiberglassDoorTextureAnswer = "Smooth" AndAlso IsVisible(oWindowInfo.Q152_UnitType_FiberglassDoorTexture) AndAlso oWindowInfo.QV151_Frame_ThermalBreakColorAnswer = "Black Thermal Break" Then
                Value = 0
                ' A matching unit gets a flat 38, replacing any earlier thermal break color value
                ' on that unit.
                Value += 38
                rAnswer = Value
                oUnit.SetPriceModValue("Thermal Break Color", Value)
                AddPricingHistory("Thermal Break Color", Value, iWindow, -1, -1, -1, "=", 71100, rAnswer, False)
            End If
        Next

        oWindowInfo = aWindows(0)
        oGrilleAppInfo = aGrilleApps(0)
        oWindowSetInfo = aWindowSets(0)
        ' Matches when the chosen paint colour, the exterior colour, or the exterior frame colour
        ' (each in its own visible question branch) starts with "ST-", ignoring case. The
        ' IsNullOrEmpty checks run first so StartsWith is never called on a null answer, which
        ' would throw.
        If oWindowInfo.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(oWindowInfo.Q66_ColorFinish_Paint) AndAlso Not String.IsNullOrEmpty(oWindowInfo.QV67_ColorFinish_PaintColorAnswer) AndAlso oWindowInfo.QV67_ColorFinish_PaintColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(oWindowInfo.Q67_ColorFinish_PaintColor) OrElse oWindowInfo.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso IsVisible(oWindowInfo.Q69_ColorFinish_ExteriorPaintColor) AndAlso Not String.IsNullOrEmpty(oWindowInfo.QV72_ColorFinish_ExteriorColorAnswer) AndAlso oWindowInfo.QV72_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(oWindowInfo.Q72_ColorFinish_ExteriorColor) OrElse oWindowInfo.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso IsVisible(oWindowInfo.Q69_ColorFinish_ExteriorPaintColor) AndAlso Not String.IsNullOrEmpty(oWindowInfo.QV74_ColorFinish_ExteriorFramePaintColorsAnswer) AndAlso oWindowInfo.QV74_ColorFinish_ExteriorFramePaintColorsAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(oWindowInfo.Q74_ColorFinish_ExteriorFramePaintColors) Then
            ' Reads the brickmould paint charge before it is zeroed two steps below. Example: 50
            ' becomes a woodgrain staining charge of 100 and a brickmould paint charge of 0. For
            ' series 20 or slab units the charge is already 0 here, so the staining charge is 0
            ' too.
            Value = m_CommonPriceMods.GetPriceModValue("Paint - Brickmould")
            Value *= 2
            rAnswer = Value
            m_CommonPriceMods.SetPriceModValue("Woodgrain Staining - Brickmould", Value)
            AddPricingHistory("Woodgrain Staining - Brickmould", Value, -1, -1, -1, -1, "=", 72834, rAnswer, False)
            Value = 0
            rAnswer = Value
            ' Zeroing after the move means the paint multiplier applied to "Paint - Brickmould"
            ' further down leaves it at 0 for these units.
            m_CommonPriceMods.SetPriceModValue("Paint - Brickmould", Value)
            AddPricingHistory("Paint - Brickmould", Value, -1, -1, -1, -1, "=", 72877, rAnswer, False)
        End If
        ' For slab base types three paint charges are zeroed before the paint multipliers scale
        ' them, so they stay 0 afterwards.
        If oWindowInfo.iBasePType = ProductTypes.Slab Then
            Value = 0
            rAnswer = Value
            m_CommonPriceMods.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep", Value)
            AddPricingHistory("Paint - Slab, Glass Moulding and Sweep", Value, -1, -1, -1, -1, "=", 71106, rAnswer, False)
            Value = 0
            rAnswer = Value
            m_CommonPriceMods.SetPriceModValue("Paint - Interior Capping", Value)
            AddPricingHistory("Paint - Interior Capping", Value, -1, -1, -1, -1, "=", 71107, rAnswer, False)
            Value = 0
            rAnswer = Value
            m_CommonPriceMods.SetPriceModValue("Paint - Exterior Capping", Value)
            AddPricingHistory("Paint - Exterior Capping", Value, -1, -1, -1, -1, "=", 71108, rAnswer, False)
        End If
        ' Runs the common-level paint helper only when the paint question is visible and answered
        ' with something other than "No" or "Unanswered".
        If oWindowInfo.QV66_ColorFinish_PaintAnswer <> "No" AndAlso IsVisible(oWindowInfo.Q66_ColorFinish_Paint) AndAlso oWindowInfo.QV66_ColorFinish_PaintAnswer <> "Unanswered" AndAlso IsVisible(oWindowInfo.Q66_ColorFinish_Paint) Then
            GeneratePriceMods_PB8_R72835(oWrapInfo, oWindowSetInfo, oWindowInfo, oGrilleAppInfo)
        End If

        ' Common-level helper for units whose fiberglass manufacturer answer is "MasterGrain" with
        ' that question visible.
        If oWindowInfo.QV91_UnitType_FiberglassDoorManufacturerAnswer = "MasterGrain" AndAlso IsVisible(oWindowInfo.Q91_UnitType_FiberglassDoorManufacturer) Then
            GeneratePriceMods_PB8_R77017(oWrapInfo, oWindowSetInfo, oWindowInfo, oGrilleAppInfo)
        End If


        ' Per-window loop that can run several helpers and one fixed charge for the same unit,
        ' each guarded separately, so a unit may match more than one.
        For iWindow = 0 To m_Common.Windows.Count - 1
            oUnit = m_lUnitPriceMods(iWindow)
            oWindowInfo = aWindows(iWindow)
            oGrilleAppInfo = aGrilleApps(iWindow)


            For iWindowSet = 0 To m_lWindowsetPriceMods.Count - 1
                If aWindowSets(iWindowSet).windowSet.Windows.Contains(oWindowInfo.oWindow) Then
                    oWindowSetInfo = aWindowSets(iWindowSet)
                    Exit For
                End If
            Next
            If oWindowInfo.QV91_UnitType_FiberglassDoorManufacturerAnswer = "MasterGrain" AndAlso IsVisible(oWindowInfo.Q91_UnitType_FiberglassDoorManufacturer) Then
                GeneratePriceMods_PB8_R77013(oWrapInfo, oWindowSetInfo, oWindowInfo, oGrilleAppInfo, oUnit, iWindow)
            End If
            If oWindowInfo.QV66_ColorFinish_PaintAnswer <> "No" AndAlso IsVisible(oWindowInfo.Q66_ColorFinish_Paint) AndAlso oWindowInfo.QV66_ColorFinish_PaintAnswer <> "Unanswered" AndAlso IsVisible(oWindowInfo.Q66_ColorFinish_Paint) Then
                GeneratePriceMods_PB8_R72893(oWrapInfo, oWindowSetInfo, oWindowInfo, oGrilleAppInfo, oUnit, iWindow)
            End If

            ' Custom brickmould size costs a flat 209. It applies only to units that are neither
            ' sidelite nor slab, with brickmould installed and a custom size chosen, and with both
            ' questions visible.
            If oWindowInfo.iPType <> ProductTypes.Sidelite AndAlso oWindowInfo.iPType <> ProductTypes.Slab AndAlso oWindowInfo.QV155_Frame_BrickmouldInstallationAnswer = "Installed Brickmould" AndAlso IsVisible(oWindowInfo.Q155_Frame_BrickmouldInstallation) AndAlso oWindowInfo.QV156_Frame_BrickmouldSizeAnswer = "Custom Brickmould Size" AndAlso IsVisible(oWindowInfo.Q156_Frame_BrickmouldSize) Then
                Value = 0
                Value += 209
                rAnswer = Value
                oUnit.SetPriceModValue("Custom Brickmould Size", Value)
                AddPricingHistory("Custom Brickmould Size", Value, iWindow, -1, -1, -1, "=", 71094, rAnswer, False)
            End If
            ' The economy per-unit helper and the stock program helper below test different
            ' answers to the same question, so at most one of them runs for a unit.
            If oWindowInfo.QV39_UnitType_CommodityDoorAnswer = "Economy" AndAlso IsVisible(oWindowInfo.Q39_UnitType_CommodityDoor) Then
                GeneratePriceMods_PB8_R76223(oWrapInfo, oWindowSetInfo, oWindowInfo, oGrilleAppInfo, oUnit, iWindow)
            End If

            ' Either stock program answer, "ON" or "QC", runs the same per-unit helper.
            If oWindowInfo.QV39_UnitType_CommodityDoorAnswer = "Commodity Stock Program ON" AndAlso IsVisible(oWindowInfo.Q39_UnitType_CommodityDoor) OrElse oWindowInfo.QV39_UnitType_CommodityDoorAnswer = "Commodity Stock Program QC" AndAlso IsVisible(oWindowInfo.Q39_UnitType_CommodityDoor) Then
                GeneratePriceMods_PB8_R76206(oWrapInfo, oWindowSetInfo, oWindowInfo, oGrilleAppInfo, oUnit, iWindow)
            End If
        Next

        oWindowInfo = aWindows(0)
        oGrilleAppInfo = aGrilleApps(0)
        oWindowSetInfo = aWindowSets(0)
        ' Matching common-level helper for the stock programs. It runs after every unit's own
        ' stock program rule and judges only by the first window's answer.
        If oWindowInfo.QV39_UnitType_CommodityDoorAnswer = "Commodity Stock Program ON" AndAlso IsVisible(oWindowInfo.Q39_UnitType_CommodityDoor) OrElse oWindowInfo.QV39_UnitType_CommodityDoorAnswer = "Commodity Stock Program QC" AndAlso IsVisible(oWindowInfo.Q39_UnitType_CommodityDoor) Then
            GeneratePriceMods_PB8_R76214(oWrapInfo, oWindowSetInfo, oWindowInfo, oGrilleAppInfo)
        End If

        For iWindow = 0 To m_Common.Windows.Count - 1
            oUnit = m_lUnitPriceMods(iWindow)
            oWindowInfo = aWindows(iWindow)
            oGrilleAppInfo = aGrilleApps(iWindow)


            For iWindowSet = 0 To m_lWindowsetPriceMods.Count - 1
                If aWindowSets(iWindowSet).windowSet.Windows.Contains(oWindowInfo.oWindow) Then
                    oWindowSetInfo = aWindowSets(iWindowSet)
                    Exit For
                End If
            Next
            ' Glass-level rule: each glass subunit is tested against its own info object, not the
            ' window's, so different glass in one unit can get different grille prices.
            For iSubUnit = 0 To oUnit.lSubUnits(SubUnitTypes.Glass).Count - 1
                oSubUnit = oUnit.lSubUnits(SubUnitTypes.Glass)(iSubUnit)
                oGlassInfo = aGlasses(iWindow)(iSubUnit)
                ' The grille price is forced to 0 when the glass answer is "Economy" or either
                ' stock program answer and the question is visible.
                If oGlassInfo.QV158_UnitType_CommodityDoorAnswer = "Economy" AndAlso IsVisible(oGlassInfo.Q158_UnitType_CommodityDoor) OrElse oGlassInfo.QV158_UnitType_CommodityDoorAnswer = "Commodity Stock Program ON" AndAlso IsVisible(oGlassInfo.Q158_UnitType_CommodityDoor) OrElse oGlassInfo.QV158_UnitType_CommodityDoorAnswer = "Commodity Stock Program QC" AndAlso IsVisible(oGlassInfo.Q158_UnitType_CommodityDoor) Then
                    Value = 0
                    rAnswer = Value
                    oSubUnit.SetPriceModValue("Grille Price", Value)
                    ' Logged with the window index, the glass subunit index and SubUnitTypes.Glass
                    ' so the entry points at the exact subunit.
                    AddPricingHistory("Grille Price", Value, iWindow, iSubUnit, SubUnitTypes.Glass, -1, "=", 76218, rAnswer, False)
                End If
            Next
            ' Cabinet units run their per-unit helper after the grille zeroing and before the
            ' grille paint multiplier below, so that multiplier sees whatever the helper wrote.
            If oWindowInfo.iPType = ProductTypes.Cabinet Then GeneratePriceMods_PB8_R75444(oWrapInfo, oWindowSetInfo, oWindowInfo, oGrilleAppInfo, oUnit, iWindow)
            For iSubUnit = 0 To oUnit.lSubUnits(SubUnitTypes.Glass).Count - 1
                oSubUnit = oUnit.lSubUnits(SubUnitTypes.Glass)(iSubUnit)
                oGlassInfo = aGlasses(iWindow)(iSubUnit)
                bSuccess = True
                If bSuccess Then
                    ' The multiplier is computed for the subunit itself. rAnswer keeps the
                    ' multiplier, not the product, because the history entry is logged with "x".
                    ' Example: multiplier 1.2 on a grille paint charge of 25 gives 30 before
                    ' rounding.
                    Value = CustomValue("GetPaintMultiplier", New CustomPricingValueParam(oSubUnit, m_iPriceBookID))
                    rAnswer = Value
                    Value *= oSubUnit.GetPriceModValue("Paint - Grilles")
                    ' Rounding goes through Round with precision argument 1 and direction Up, so
                    ' the stored charge is never rounded down.
                    Value = Round(Value, 1, RoundingDirections.Up)
                    oSubUnit.SetPriceModValue("Paint - Grilles", Value)
                    AddPricingHistory("Paint - Grilles", Value, iWindow, iSubUnit, SubUnitTypes.Glass, -1, "x", 79602, rAnswer, False)
                End If
            Next
        Next

        oWindowInfo = aWindows(0)
        oGrilleAppInfo = aGrilleApps(0)
        oWindowSetInfo = aWindowSets(0)
        bSuccess = True
        If bSuccess Then
            ' Common-level paint multiplier pass. Each charge fetches a fresh multiplier for
            ' m_CommonPriceMods, scales the current stored value, rounds it and writes it back, so
            ' charges zeroed earlier stay 0.
            Value = CustomValue("GetPaintMultiplier", New CustomPricingValueParam(m_CommonPriceMods, m_iPriceBookID))
            rAnswer = Value
            Value *= m_CommonPriceMods.GetPriceModValue("Paint - Brickmould")
            Value = Round(Value, 1, RoundingDirections.Up)
            m_CommonPriceMods.SetPriceModValue("Paint - Brickmould", Value)
            AddPricingHistory("Paint - Brickmould", Value, -1, -1, -1, -1, "x", 79596, rAnswer, False)
            Value = CustomValue("GetPaintMultiplier", New CustomPricingValueParam(m_CommonPriceMods, m_iPriceBookID))
            rAnswer = Value
            Value *= m_CommonPriceMods.GetPriceModValue("Paint - Door Stopper")
            Value = Round(Value, 1, RoundingDirections.Up)
            m_CommonPriceMods.SetPriceModValue("Paint - Door Stopper", Value)
            AddPricingHistory("Paint - Door Stopper", Value, -1, -1, -1, -1, "x", 79598, rAnswer, False)
            Value = CustomValue("GetPaintMultiplier", New CustomPricingValueParam(m_CommonPriceMods, m_iPriceBookID))
            rAnswer = Value
            Value *= m_CommonPriceMods.GetPriceModValue("Paint - Installation Moulding")
            Value = Round(Value, 1, RoundingDirections.Up)
            m_CommonPriceMods.SetPriceModValue("Paint - Installation Moulding", Value)
            AddPricingHistory("Paint - Installation Moulding", Value, -1, -1, -1, -1, "x", 79603, rAnswer, False)
            Value = CustomValue("GetPaintMultiplier", New CustomPricingValueParam(m_CommonPriceMods, m_iPriceBookID))
            rAnswer = Value
            Value *= m_CommonPriceMods.GetPriceModValue("Paint - Exterior Capping")
            Value = Round(Value, 1, RoundingDirections.Up)
            m_CommonPriceMods.SetPriceModValue("Paint - Exterior Capping", Value)
            AddPricingHistory("Paint - Exterior Capping", Value, -1, -1, -1, -1, "x", 79600, rAnswer, False)
            Value = CustomValue("GetPaintMultiplier", New CustomPricingValueParam(m_CommonPriceMods, m_iPriceBookID))
            rAnswer = Value
            Value *= m_CommonPriceMods.GetPriceModValue("Paint - Interior Capping")
            Value = Round(Value, 1, RoundingDirections.Up)
            m_CommonPriceMods.SetPriceModValue("Paint - Interior Capping", Value)
            AddPricingHistory("Paint - Interior Capping", Value, -1, -1, -1, -1, "x", 79604, rAnswer, False)
            Value = CustomValue("GetPaintMultiplier", New CustomPricingValueParam(m_CommonPriceMods, m_iPriceBookID))
            rAnswer = Value
            Value *= m_CommonPriceMods.GetPriceModValue("Paint - Kick Panel")
            Value = Round(Value, 1, RoundingDirections.Up)
            m_CommonPriceMods.SetPriceModValue("Paint - Kick Panel", Value)
            AddPricingHistory("Paint - Kick Panel", Value, -1, -1, -1, -1, "x", 79605, rAnswer, False)
            Value = CustomValue("GetPaintMultiplier", New CustomPricingValueParam(m_CommonPriceMods, m_iPriceBookID))
            rAnswer = Value
            Value *= m_CommonPriceMods.GetPriceModValue("Paint - Post")
            Value = Round(Value, 1, RoundingDirections.Up)
            m_CommonPriceMods.SetPriceModValue("Paint - Post", Value)
            AddPricingHistory("Paint - Post", Value, -1, -1, -1, -1, "x", 79606, rAnswer, False)
            Value = CustomValue("GetPaintMultiplier", New CustomPricingValueParam(m_CommonPriceMods, m_iPriceBookID))
            rAnswer = Value
            ' The key "Paint - Screen " ends with a space. The read, the write and the log all use
            ' the same spelling, so the space has to stay in all three.
            Value *= m_CommonPriceMods.GetPriceModValue("Paint - Screen ")
            Value = Round(Value, 1, RoundingDirections.Up)
            m_CommonPriceMods.SetPriceModValue("Paint - Screen ", Value)
            AddPricingHistory("Paint - Screen ", Value, -1, -1, -1, -1, "x", 79608, rAnswer, False)
            Value = CustomValue("GetPaintMultiplier", New CustomPricingValueParam(m_CommonPriceMods, m_iPriceBookID))
            rAnswer = Value
            ' Applied after the slab rule above, which may already have zeroed this charge.
            Value *= m_CommonPriceMods.GetPriceModValue("Paint - Slab, Glass Moulding and Sweep")
            Value = Round(Value, 1, RoundingDirections.Up)
            m_CommonPriceMods.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep", Value)
            AddPricingHistory("Paint - Slab, Glass Moulding and Sweep", Value, -1, -1, -1, -1, "x", 79609, rAnswer, False)
        End If

        For iWindow = 0 To m_Common.Windows.Count - 1
            oUnit = m_lUnitPriceMods(iWindow)
            oWindowInfo = aWindows(iWindow)
            oGrilleAppInfo = aGrilleApps(iWindow)


            For iWindowSet = 0 To m_lWindowsetPriceMods.Count - 1
                If aWindowSets(iWindowSet).windowSet.Windows.Contains(oWindowInfo.oWindow) Then
                    oWindowSetInfo = aWindowSets(iWindowSet)
                    Exit For
                End If
            Next
            bSuccess = True
            If bSuccess Then
                ' Per-unit paint multipliers work like the common ones but use each unit's own
                ' multiplier, so units in one wrapping can be scaled differently.
                Value = CustomValue("GetPaintMultiplier", New CustomPricingValueParam(oUnit, m_iPriceBookID))
                rAnswer = Value
                Value *= oUnit.GetPriceModValue("Paint - Glass Moulding")
                Value = Round(Value, 1, RoundingDirections.Up)
                oUnit.SetPriceModValue("Paint - Glass Moulding", Value)
                AddPricingHistory("Paint - Glass Moulding", Value, iWindow, -1, -1, -1, "x", 79601, rAnswer, False)
                Value = CustomValue("GetPaintMultiplier", New CustomPricingValueParam(oUnit, m_iPriceBookID))
                rAnswer = Value
                Value *= oUnit.GetPriceModValue("Paint - Dynastie Moulding")
                Value = Round(Value, 1, RoundingDirections.Up)
                oUnit.SetPriceModValue("Paint - Dynastie Moulding", Value)
                AddPricingHistory("Paint - Dynastie Moulding", Value, iWindow, -1, -1, -1, "x", 79599, rAnswer, False)
                Value = CustomValue("GetPaintMultiplier", New CustomPricingValueParam(oUnit, m_iPriceBookID))
                rAnswer = Value
                Value *= oUnit.GetPriceModValue("Paint - Prestige Moulding")
                Value = Round(Value, 1, RoundingDirections.Up)
                oUnit.SetPriceModValue("Paint - Prestige Moulding", Value)
                AddPricingHistory("Paint - Prestige Moulding", Value, iWindow, -1, -1, -1, "x", 79607, rAnswer, False)
                Value = CustomValue("GetPaintMultiplier", New CustomPricingValueParam(oUnit, m_iPriceBookID))
                rAnswer = Value
                ' The "(U)" key is a per-unit charge separate from the common "Paint - Slab, Glass
                ' Moulding and Sweep" scaled above; each is multiplied once.
                Value *= oUnit.GetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)")
                Value = Round(Value, 1, RoundingDirections.Up)
                oUnit.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", Value)
                AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", Value, iWindow, -1, -1, -1, "x", 79610, rAnswer, False)
            End If
        Next

        oWindowInfo = aWindows(0)
        oGrilleAppInfo = aGrilleApps(0)
        oWindowSetInfo = aWindowSets(0)
        ' For cabinets the first window decides that no door closer or panic bar prep is charged.
        ' This runs after all multipliers, and the value is not among the multiplied charges.
        If oWindowInfo.iPType = ProductTypes.Cabinet Then
            Value = 0
            rAnswer = Value
            m_CommonPriceMods.SetPriceModValue("Prep for Door Closer or Panic Bar", Value)
            AddPricingHistory("Prep for Door Closer or Panic Bar", Value, -1, -1, -1, -1, "=", 75474, rAnswer, False)
        End If

        For iWindow = 0 To m_Common.Windows.Count - 1
            oUnit = m_lUnitPriceMods(iWindow)
            oWindowInfo = aWindows(iWindow)
            oGrilleAppInfo = aGrilleApps(iWindow)


            For iWindowSet = 0 To m_lWindowsetPriceMods.Count - 1
                If aWindowSets(iWindowSet).windowSet.Windows.Contains(oWindowInfo.oWindow) Then
                    oWindowSetInfo = aWindowSets(iWindowSet)
                    Exit For
                End If
            Next
            ' Two OR'ed groups. A non-sidelite unit needs double sealed glazing, the standard
            ' complete line door glass family and custom door glass. A sidelite needs the same
            ' family, double sealed glazing and custom sidelite glass. Every question must be
            ' visible. The sidelite answer is compared with a trailing space in "Custom Sidelite
            ' Glass ", so it must match exactly.
            If oWindowInfo.QV117_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso IsVisible(oWindowInfo.Q117_DoorPanel_StandardGlazingMethod) AndAlso oWindowInfo.QV108_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso IsVisible(oWindowInfo.Q108_DoorPanel_DoorGlassFamily) AndAlso oWindowInfo.iPType <> ProductTypes.Sidelite AndAlso oWindowInfo.QV119_DoorPanel_StandardGlazingTypeAnswer = "Custom Door Glass" AndAlso IsVisible(oWindowInfo.Q119_DoorPanel_StandardGlazingType) OrElse oWindowInfo.iPType = ProductTypes.Sidelite AndAlso oWindowInfo.QV109_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Complete Line" AndAlso IsVisible(oWindowInfo.Q109_SidelitePanel_SideliteGlassFamily) AndAlso oWindowInfo.QV110_SidelitePanel_SideliteStandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso IsVisible(oWindowInfo.Q110_SidelitePanel_SideliteStandardGlazingMethod) AndAlso oWindowInfo.QV111_SidelitePanel_SideliteStandardGlazingTypeAnswer = "Custom Sidelite Glass " AndAlso IsVisible(oWindowInfo.Q111_SidelitePanel_SideliteStandardGlazingType) Then
                Value = 0
                ' The fixed amount replaces any Lite Price this unit already had, since the value
                ' is rebuilt from 0 before being stored.
                Value += 999999
                rAnswer = Value
                oUnit.SetPriceModValue("Lite Price", Value)
                AddPricingHistory("Lite Price", Value, iWindow, -1, -1, -1, "=", 75999, rAnswer, False)
            End If
        Next

    End Sub
End Class
