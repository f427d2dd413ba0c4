' Prices door, sidelite and slab options for every unit in the order by adjusting named price
' modifiers in each unit's modifier container. For each window index, rules run in a fixed order
' against that unit's answered questions and product type. Each rule either sets a modifier
' outright ("="), adds an amount to it ("+"), or multiplies it ("x"), so a later rule builds on or
' overwrites what earlier rules left. Every change is logged through AddPricingHistory with its
' operator, the step operand and a numeric tag. Custom conditions are evaluated lazily and cached
' on the WindowInfo_PB1 through paired CF_ and CFNotSet_ fields.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


    ''' <summary>
    ''' For each unit, updates the modifiers Glass Moulding, Aluminum Glass Moulding, Non-Stock Slab
    ''' Upcharge, Edge Cap and 18in. lock block, Panel Size Upcharge, Fire Rated and Decorative
    ''' Shelf. Where a rule multiplies or adds, it starts from whatever value the container already
    ''' holds, including values set before this method runs.
    ''' </summary>
    <JitInPKCaching()> _
     Private Sub GeneratePriceMods_PB1_S7(ByVal wrapProps As WrapInfo_PB1, ByVal lWsInfos As WindowSetInfo_PB1(), ByVal lWinInfos As WindowInfo_PB1(), ByVal lGaInfos As GrilleAppInfo_PB1(), ByVal lGlassInfos As GlassInfo_PB1()())

        ' dV is the running value written back to the modifier; Y keeps the operand of the current
        ' step (the factor, addend or assigned amount) so the history entry shows it separately
        ' from the result.
        Dim dV As Single
        Dim Y As Single
        Dim gAInfo As GrilleAppInfo_PB1
        ' Lookup keys passed to DataAccess.LookupPricingAttr; they are reassigned before each
        ' lookup, so nothing carries over between rules.
        Dim AttrbFamId As String = ""
        Dim AttrbSubFamId As String = ""
        Dim AttrbName As String = ""
        Dim UsingFormulas As Boolean
        Dim pmc As NonCS_Pricing.PriceModContainer
        Dim winInfo As WindowInfo_PB1
        Dim wsinfo As WindowSetInfo_PB1 = Nothing

        For I As Integer = 0 To m_Common.Windows.Count - 1

            pmc = m_lUnitPriceMods.Item(I)
            winInfo = lWinInfos(I)
            gAInfo = lGaInfos(I)

            ' Takes the first window set whose Windows collection contains this unit; the bound is
            ' the count of m_lWindowsetPriceMods, so lWsInfos must have at least that many
            ' entries.
            For J As Integer = 0 To m_lWindowsetPriceMods.Count - 1
                If lWsInfos(J).windowSet.Windows.Contains(winInfo.oWindow) Then wsinfo = lWsInfos(J) : Exit For
            Next

            ' Multiplies Glass Moulding by 3 for this product type; for example a current value of
            ' 12 becomes 36 and the history records factor 3 with "x".
            If winInfo.iPType = ProductTypes.PT_LUX_DOORPNL_FSS_1LITE_TDL_W_MIRROR1_PLENUMBAY1 Then
                dV = 0
                dV = dV + 3.0
                Y = dV
                dV = dV * pmc.GetPriceModValue("Glass Moulding")
                pmc.SetPriceModValue("Glass Moulding", dV)
                AddPricingHistory("Glass Moulding", dV, I, -1, -1, -1, "x", 57038, Y, False)
            End If

            ' Same pattern with factor 4 for the two-lite variant, so 12 becomes 48.
            If winInfo.iPType = ProductTypes.PT_LUX_DOORPNL_FSS_2LITE_TDL_W_MIRROR1_PLENUMBAY2 Then
                dV = 0
                dV = dV + 4.0
                Y = dV
                dV = dV * pmc.GetPriceModValue("Glass Moulding")
                pmc.SetPriceModValue("Glass Moulding", dV)
                AddPricingHistory("Glass Moulding", dV, I, -1, -1, -1, "x", 57039, Y, False)
            End If

            ' The negated Or is true only when all three hold: door glass family is exactly "Cut
            ' Out - No Glass, With Glass Moulding", slab style is not "Executive Panel", and
            ' moulding is "PVC Interior / Aluminum Ext". The price then comes from the price book,
            ' keyed by the door glass size answer.
            If ((winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer <> "Cut Out - No Glass, With Glass Moulding") Or (winInfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Executive Panel") Or (winInfo.QV37_DoorPanel_GlassMouldingAnswer <> "PVC Interior / Aluminum Ext")) = False Then
              AttrbFamId = winInfo.QV53_DoorPanel_GlassSizeAnswer
              AttrbSubFamId = String.Empty
              AttrbName = "Glass Moulding Ext Aluminum - White"
              dV = DataAccess.LookupPricingAttr(AttrbName, "0", AttrbFamId, AttrbSubFamId, m_iPriceBookID)
              Y = dV
              pmc.SetPriceModValue("Aluminum Glass Moulding", dV)
              AddPricingHistory("Aluminum Glass Moulding", dV, I, -1, -1, -1, "=", 8948, Y, False)
            End If

            ' Sidelite counterpart of the door lookup; if both rules match, this assignment runs
            ' second and replaces the door value rather than adding to it.
            If ((winInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer <> "Cut Out - No Glass, With Glass Moulding") Or (winInfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Executive Panel") Or (winInfo.QV40_SidelitePanel_SideliteGlassMouldingAnswer <> "PVC Interior / Aluminum Ext")) = False Then
              AttrbFamId = winInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer
              AttrbSubFamId = String.Empty
              AttrbName = "Glass Moulding Ext Aluminum - White Sidelite"
              dV = DataAccess.LookupPricingAttr(AttrbName, "0", AttrbFamId, AttrbSubFamId, m_iPriceBookID)
              Y = dV
              pmc.SetPriceModValue("Aluminum Glass Moulding", dV)
              AddPricingHistory("Aluminum Glass Moulding", dV, I, -1, -1, -1, "=", 11041, Y, False)
            End If

            ' Every branch requires door glass family not equal to the cut-out answer, so this
            ' never fires together with the door lookup above; the 38 is added to whatever the
            ' modifier held before this method. Branches differ by swing direction and paint
            ' choices, and the "different colors" branches exclude moulding painted "White #141".
            If ((winInfo.QV23_UnitType_SwingOrientationAnswer = "Inswing") And (winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer <> "Cut Out - No Glass, With Glass Moulding") And (winInfo.QV35_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel") And (winInfo.QV37_DoorPanel_GlassMouldingAnswer = "PVC Interior / Aluminum Ext") And (winInfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color")) _
               Or ((winInfo.QV23_UnitType_SwingOrientationAnswer = "Inswing") And (winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer <> "Cut Out - No Glass, With Glass Moulding") And (winInfo.QV35_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel") And (winInfo.QV37_DoorPanel_GlassMouldingAnswer = "PVC Interior / Aluminum Ext") And (winInfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors") And (winInfo.QV71_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "White #141")) _
               Or ((winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer <> "Cut Out - No Glass, With Glass Moulding") And (winInfo.QV35_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel") And (winInfo.QV37_DoorPanel_GlassMouldingAnswer = "PVC Interior / Aluminum Ext") And (winInfo.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)")) _
               Or ((winInfo.QV23_UnitType_SwingOrientationAnswer = "Outswing") And (winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer <> "Cut Out - No Glass, With Glass Moulding") And (winInfo.QV35_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel") And (winInfo.QV37_DoorPanel_GlassMouldingAnswer = "PVC Interior / Aluminum Ext") And (winInfo.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color")) _
               Or ((winInfo.QV23_UnitType_SwingOrientationAnswer = "Outswing") And (winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer <> "Cut Out - No Glass, With Glass Moulding") And (winInfo.QV35_DoorPanel_SteelSlabStyleAnswer <> "Executive Panel") And (winInfo.QV37_DoorPanel_GlassMouldingAnswer = "PVC Interior / Aluminum Ext") And (winInfo.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors") And (winInfo.QV72_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "White #141")) _
              Then
                dV = 0
                dV = dV + 38.0
                Y = dV
                dV = dV + pmc.GetPriceModValue("Aluminum Glass Moulding")
                pmc.SetPriceModValue("Aluminum Glass Moulding", dV)
                AddPricingHistory("Aluminum Glass Moulding", dV, I, -1, -1, -1, "+", 8953, Y, False)
            End If

            ' Sidelite version of the +38 rule; it can fire alongside the door rule, so a unit
            ' matching both gains 76 on top of its earlier value.
            If ((winInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer <> "Cut Out - No Glass, With Glass Moulding") And (winInfo.QV38_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel") And (winInfo.QV40_SidelitePanel_SideliteGlassMouldingAnswer = "PVC Interior / Aluminum Ext") And (winInfo.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)")) _
               Or ((winInfo.QV23_UnitType_SwingOrientationAnswer = "Inswing") And (winInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer <> "Cut Out - No Glass, With Glass Moulding") And (winInfo.QV38_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel") And (winInfo.QV40_SidelitePanel_SideliteGlassMouldingAnswer = "PVC Interior / Aluminum Ext") And (winInfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color")) _
               Or ((winInfo.QV23_UnitType_SwingOrientationAnswer = "Inswing") And (winInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer <> "Cut Out - No Glass, With Glass Moulding") And (winInfo.QV38_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel") And (winInfo.QV40_SidelitePanel_SideliteGlassMouldingAnswer = "PVC Interior / Aluminum Ext") And (winInfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors") And (winInfo.QV71_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "White #141")) _
               Or ((winInfo.QV23_UnitType_SwingOrientationAnswer = "Outswing") And (winInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer <> "Cut Out - No Glass, With Glass Moulding") And (winInfo.QV38_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel") And (winInfo.QV40_SidelitePanel_SideliteGlassMouldingAnswer = "PVC Interior / Aluminum Ext") And (winInfo.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color")) _
               Or ((winInfo.QV23_UnitType_SwingOrientationAnswer = "Outswing") And (winInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer <> "Cut Out - No Glass, With Glass Moulding") And (winInfo.QV38_SidelitePanel_SteelSideliteStyleAnswer <> "Executive Panel") And (winInfo.QV40_SidelitePanel_SideliteGlassMouldingAnswer = "PVC Interior / Aluminum Ext") And (winInfo.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors") And (winInfo.QV72_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "White #141")) _
              Then
                dV = 0
                dV = dV + 38.0
                Y = dV
                dV = dV + pmc.GetPriceModValue("Aluminum Glass Moulding")
                pmc.SetPriceModValue("Aluminum Glass Moulding", dV)
                AddPricingHistory("Aluminum Glass Moulding", dV, I, -1, -1, -1, "+", 11040, Y, False)
            End If

            ' Non-sidelite-only units check the door panel question group; IsPModNotDefined is
            ' asked only once that group is fully answered. Each CustomCondition call is made at
            ' most once per WindowInfo_PB1 because the CFNotSet flag is cleared right after the
            ' result is stored.
            If winInfo.iPType <> ProductTypes.PT_SDL_ONLY Then
                If winInfo.CFNotSet_AllQAnsweredQG_DoorPanel Then winInfo.CF_AllQAnsweredQG_DoorPanel = Me.CustomCondition("AllQAnsweredQG_DoorPanel", New CustomPricingConditionParam(pmc, m_iPriceBookID)) : winInfo.CFNotSet_AllQAnsweredQG_DoorPanel = False
                If winInfo.CF_AllQAnsweredQG_DoorPanel Then
                    If winInfo.CFNotSet_IsPModNotDefined_AluminumGlassMoulding Then winInfo.CF_IsPModNotDefined_AluminumGlassMoulding = Me.CustomCondition("IsPModNotDefined_AluminumGlassMoulding", New CustomPricingConditionParam(pmc, m_iPriceBookID)) : winInfo.CFNotSet_IsPModNotDefined_AluminumGlassMoulding = False
                End If
            End If

            ' Sidelite-only units check the sidelite question group instead; both paths share the
            ' same cached IsPModNotDefined_AluminumGlassMoulding flag.
            If winInfo.iPType = ProductTypes.PT_SDL_ONLY Then
                If winInfo.CFNotSet_AllQAnsweredQG_SidelitePanel Then winInfo.CF_AllQAnsweredQG_SidelitePanel = Me.CustomCondition("AllQAnsweredQG_SidelitePanel", New CustomPricingConditionParam(pmc, m_iPriceBookID)) : winInfo.CFNotSet_AllQAnsweredQG_SidelitePanel = False
                If winInfo.CF_AllQAnsweredQG_SidelitePanel Then
                    If winInfo.CFNotSet_IsPModNotDefined_AluminumGlassMoulding Then winInfo.CF_IsPModNotDefined_AluminumGlassMoulding = Me.CustomCondition("IsPModNotDefined_AluminumGlassMoulding", New CustomPricingConditionParam(pmc, m_iPriceBookID)) : winInfo.CFNotSet_IsPModNotDefined_AluminumGlassMoulding = False
                End If
            End If

            ' AndAlso guarantees the IsPModNotDefined flag is read only after the matching
            ' question-group flag is true, which is exactly when it was evaluated above. When this
            ' fires, the CustomValue result replaces every lookup and +38 applied earlier.
            If (winInfo.iPType <> ProductTypes.PT_SDL_ONLY AndAlso winInfo.CF_AllQAnsweredQG_DoorPanel AndAlso winInfo.CF_IsPModNotDefined_AluminumGlassMoulding) _
              Or (winInfo.iPType = ProductTypes.PT_SDL_ONLY AndAlso winInfo.CF_AllQAnsweredQG_SidelitePanel AndAlso winInfo.CF_IsPModNotDefined_AluminumGlassMoulding) _
              Then
                dV = Me.CustomValue("GetAluminumGlassMouldingPrice", New CustomPricingValueParam(pmc, m_iPriceBookID))
                Y = dV
                pmc.SetPriceModValue("Aluminum Glass Moulding", dV)
                AddPricingHistory("Aluminum Glass Moulding", dV, I, -1, -1, -1, "=", 57192, Y, False)
            End If

            ' Quantity multipliers look at door or sidelite glass quantity; the two answers are
            ' tested independently, so door "2" with sidelite "3" applies both steps: 50 becomes
            ' 100, then 300.
            If (winInfo.QV59_DoorPanel_GlassQuantityAnswer = "2") Or (winInfo.QV60_SidelitePanel_SideliteGlassQuantityAnswer = "2") Then
                dV = 0
                dV = dV + 2.0
                Y = dV
                dV = dV * pmc.GetPriceModValue("Aluminum Glass Moulding")
                pmc.SetPriceModValue("Aluminum Glass Moulding", dV)
                AddPricingHistory("Aluminum Glass Moulding", dV, I, -1, -1, -1, "x", 57181, Y, False)
            End If

            If (winInfo.QV59_DoorPanel_GlassQuantityAnswer = "3") Or (winInfo.QV60_SidelitePanel_SideliteGlassQuantityAnswer = "3") Then
                dV = 0
                dV = dV + 3.0
                Y = dV
                dV = dV * pmc.GetPriceModValue("Aluminum Glass Moulding")
                pmc.SetPriceModValue("Aluminum Glass Moulding", dV)
                AddPricingHistory("Aluminum Glass Moulding", dV, I, -1, -1, -1, "x", 57182, Y, False)
            End If

            If (winInfo.QV59_DoorPanel_GlassQuantityAnswer = "4") Or (winInfo.QV60_SidelitePanel_SideliteGlassQuantityAnswer = "4") Then
                dV = 0
                dV = dV + 4.0
                Y = dV
                dV = dV * pmc.GetPriceModValue("Aluminum Glass Moulding")
                pmc.SetPriceModValue("Aluminum Glass Moulding", dV)
                AddPricingHistory("Aluminum Glass Moulding", dV, I, -1, -1, -1, "x", 57183, Y, False)
            End If

            ' "No Glass" on the sidelite forces the modifier to 0; later multipliers keep it at 0.
            If (winInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass") Then
                dV = 0
                Y = dV
                pmc.SetPriceModValue("Aluminum Glass Moulding", dV)
                AddPricingHistory("Aluminum Glass Moulding", dV, I, -1, -1, -1, "=", 11033, Y, False)
            End If

            ' Same reset for the door glass family; either reset overrides the quantity scaling
            ' done just above.
            If (winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "No Glass") Then
                dV = 0
                Y = dV
                pmc.SetPriceModValue("Aluminum Glass Moulding", dV)
                AddPricingHistory("Aluminum Glass Moulding", dV, I, -1, -1, -1, "=", 11693, Y, False)
            End If

            ' Product-type multipliers run after the quantity rules and stack with them; for
            ' example 40 with door quantity "2" becomes 80, then 160 for these sidelite types.
            If (winInfo.iPType = ProductTypes.PT_SIDELIGHT1_PLENUMBAY1) Or (winInfo.iPType = ProductTypes.PT_ENTRY_SDL_LT_LEFT) Or (winInfo.iPType = ProductTypes.PT_LUX_SDL_LT_LEFT) Then
                dV = 0
                dV = dV + 2.0
                Y = dV
                dV = dV * pmc.GetPriceModValue("Aluminum Glass Moulding")
                pmc.SetPriceModValue("Aluminum Glass Moulding", dV)
                AddPricingHistory("Aluminum Glass Moulding", dV, I, -1, -1, -1, "x", 28371, Y, False)
            End If

            ' For this type the factor 3 compounds with the quantity factor and is separate from
            ' the ×3 already applied to Glass Moulding at the top.
            If (winInfo.iPType = ProductTypes.PT_LUX_DOORPNL_FSS_1LITE_TDL_W_MIRROR1_PLENUMBAY1) Then
                dV = 0
                dV = dV + 3.0
                Y = dV
                dV = dV * pmc.GetPriceModValue("Aluminum Glass Moulding")
                pmc.SetPriceModValue("Aluminum Glass Moulding", dV)
                AddPricingHistory("Aluminum Glass Moulding", dV, I, -1, -1, -1, "x", 28372, Y, False)
            End If

            ' Factor 4 for the two-lite type, again stacking on any quantity multiplier.
            If (winInfo.iPType = ProductTypes.PT_LUX_DOORPNL_FSS_2LITE_TDL_W_MIRROR1_PLENUMBAY2) Then
                dV = 0
                dV = dV + 4.0
                Y = dV
                dV = dV * pmc.GetPriceModValue("Aluminum Glass Moulding")
                pmc.SetPriceModValue("Aluminum Glass Moulding", dV)
                AddPricingHistory("Aluminum Glass Moulding", dV, I, -1, -1, -1, "x", 28373, Y, False)
            End If

            ' Stock status is asked only when the unit is neither PT_DOORONLY nor a "Direct Set
            ' Sidelite", matching the first clause of the upcharge rule below.
            If Not ((winInfo.iPType = ProductTypes.PT_DOORONLY) OrElse (winInfo.QV9_UnitType_OperationVentingAnswer = "Direct Set Sidelite")) Then
                If winInfo.CFNotSet_IsSlabStock Then winInfo.CF_IsSlabStock = Me.CustomCondition("IsSlabStock", New CustomPricingConditionParam(pmc, m_iPriceBookID)) : winInfo.CFNotSet_IsSlabStock = False
            End If

            ' CF_IsSlabStock is read only after the same exclusion test passes, so the cached
            ' value was filled in by the line above. Any of the hardware, slab prep or fire-rated
            ' answers sets 19 on their own, even for stock slabs; note the prep answers are
            ' matched with their exact spelling.
            If (Not ((winInfo.iPType = ProductTypes.PT_DOORONLY) OrElse (winInfo.QV9_UnitType_OperationVentingAnswer = "Direct Set Sidelite")) AndAlso Not winInfo.CF_IsSlabStock) _
              Or (winInfo.QV74_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed") _
              Or (winInfo.QV74_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed (Active Only)") _
              Or (winInfo.QV74_Hardware_HardwareTypeAnswer = "MP Active / Dummy Handleset Semi-Active") _
              Or (winInfo.QV75_Hardware_SlabPrepforDoorCloserPanicBarAnswer = "Prep to Recieve Door Closer") _
              Or (winInfo.QV75_Hardware_SlabPrepforDoorCloserPanicBarAnswer = "Prep to Recieve Panic Bar") _
              Or (winInfo.QV75_Hardware_SlabPrepforDoorCloserPanicBarAnswer = "Prep to Recieve Door Closer and Panic Bar") _
              Or (winInfo.QV76_UnitType_FireRatedDoorAnswer = "Yes") _
              Then
                dV = 0
                dV = dV + 19.0
                Y = dV
                pmc.SetPriceModValue("Non-Stock Slab Upcharge", dV)
                AddPricingHistory("Non-Stock Slab Upcharge", dV, I, -1, -1, -1, "=", 57084, Y, False)
            End If

            ' AndAlso binds tighter than Or, so this reads as (not sidelite-only and door style
            ' "Unanswered") or (sidelite-only and sidelite style "Unanswered") or PT_SIDELIGHT2;
            ' any of these clears the 19 set above.
            If (Not winInfo.iPType = ProductTypes.PT_SDL_ONLY) AndAlso (winInfo.QV35_DoorPanel_SteelSlabStyleAnswer = "Unanswered") _
                _
                Or (winInfo.iPType = ProductTypes.PT_SDL_ONLY) AndAlso (winInfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Unanswered") _
                _
                    Or (winInfo.iPType = ProductTypes.PT_SIDELIGHT2) _
                    Then
                dV = 0
                Y = dV
                pmc.SetPriceModValue("Non-Stock Slab Upcharge", dV)
                AddPricingHistory("Non-Stock Slab Upcharge", dV, I, -1, -1, -1, "=", 57129, Y, False)
            End If

            ' Sidelite-only units under 25 wide with a "Cut Slab" answer also clear the upcharge;
            ' both the width field and the cut-slab question must be visible, not just answered.
            If winInfo.iPType = ProductTypes.PT_SDL_ONLY AndAlso (winInfo.DV67_FrameWidthValue < 25) AndAlso IsVisible(winInfo.D67_FrameWidthFree) _
                AndAlso (winInfo.QV5_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer = "Cut Slab") AndAlso IsVisible(winInfo.Q5_SidelitePanel_SideliteCustomSlabMadeToOrder) _
                Then
                dV = 0
                Y = dV
                pmc.SetPriceModValue("Non-Stock Slab Upcharge", dV)
                AddPricingHistory("Non-Stock Slab Upcharge", dV, I, -1, -1, -1, "=", 59548, Y, False)
            End If

            ' These three calls reuse the IsSlabStock cache, so if the earlier rule already
            ' evaluated it no further CustomCondition call is made.
            If (winInfo.iPType = ProductTypes.PT_SIDELIGHT1_PLENUMBAY1) And (Not winInfo.QV9_UnitType_OperationVentingAnswer = "Direct Set Sidelite") Then
                If winInfo.CFNotSet_IsSlabStock Then winInfo.CF_IsSlabStock = Me.CustomCondition("IsSlabStock", New CustomPricingConditionParam(pmc, m_iPriceBookID)) : winInfo.CFNotSet_IsSlabStock = False
            End If

            If (winInfo.iPType = ProductTypes.PT_ENTRY_SDL_LT_LEFT) And (Not winInfo.QV9_UnitType_OperationVentingAnswer = "Direct Set Sidelite") Then
                If winInfo.CFNotSet_IsSlabStock Then winInfo.CF_IsSlabStock = Me.CustomCondition("IsSlabStock", New CustomPricingConditionParam(pmc, m_iPriceBookID)) : winInfo.CFNotSet_IsSlabStock = False
            End If

            If (winInfo.iPType = ProductTypes.PT_LUX_SDL_LT_LEFT) And (Not winInfo.QV9_UnitType_OperationVentingAnswer = "Direct Set Sidelite") Then
                If winInfo.CFNotSet_IsSlabStock Then winInfo.CF_IsSlabStock = Me.CustomCondition("IsSlabStock", New CustomPricingConditionParam(pmc, m_iPriceBookID)) : winInfo.CFNotSet_IsSlabStock = False
            End If

            ' And and AndAlso share precedence and group left to right, so CF_IsSlabStock is read
            ' only after the type and venting tests pass, which is when it was just evaluated.
            ' Fire-rated units of these types double regardless of stock: 19 from the earlier rule
            ' becomes 38. A value cleared to 0 above stays 0.
            If ((winInfo.iPType = ProductTypes.PT_SIDELIGHT1_PLENUMBAY1) And (Not winInfo.QV9_UnitType_OperationVentingAnswer = "Direct Set Sidelite") AndAlso (Not winInfo.CF_IsSlabStock)) _
                Or ((winInfo.iPType = ProductTypes.PT_ENTRY_SDL_LT_LEFT) And (Not winInfo.QV9_UnitType_OperationVentingAnswer = "Direct Set Sidelite") AndAlso (Not winInfo.CF_IsSlabStock)) _
                Or ((winInfo.iPType = ProductTypes.PT_LUX_SDL_LT_LEFT) And (Not winInfo.QV9_UnitType_OperationVentingAnswer = "Direct Set Sidelite") AndAlso (Not winInfo.CF_IsSlabStock)) _
                Or (winInfo.iPType = ProductTypes.PT_SIDELIGHT1_PLENUMBAY1 And winInfo.QV76_UnitType_FireRatedDoorAnswer = "Yes") _
                _
                Or (winInfo.iPType = ProductTypes.PT_ENTRY_SDL_LT_LEFT And winInfo.QV76_UnitType_FireRatedDoorAnswer = "Yes") _
                _
                    Or (winInfo.iPType = ProductTypes.PT_LUX_SDL_LT_LEFT And winInfo.QV76_UnitType_FireRatedDoorAnswer = "Yes") _
                    Then
                dV = 0
                dV = dV + 2.0
                Y = dV
                dV = dV * pmc.GetPriceModValue("Non-Stock Slab Upcharge")
                pmc.SetPriceModValue("Non-Stock Slab Upcharge", dV)
                AddPricingHistory("Non-Stock Slab Upcharge", dV, I, -1, -1, -1, "x", 34490, Y, False)
            End If

            ' Evaluates stock status for the one-lite type unless it is a "Direct Set Sidelite";
            ' the cache prevents a repeat call.
            If (winInfo.iPType = ProductTypes.PT_LUX_DOORPNL_FSS_1LITE_TDL_W_MIRROR1_PLENUMBAY1) AndAlso (Not winInfo.QV9_UnitType_OperationVentingAnswer = "Direct Set Sidelite") Then
                If winInfo.CFNotSet_IsSlabStock Then winInfo.CF_IsSlabStock = Me.CustomCondition("IsSlabStock", New CustomPricingConditionParam(pmc, m_iPriceBookID)) : winInfo.CFNotSet_IsSlabStock = False
            End If

            ' AndAlso binds tighter than OrElse, giving (type and not direct set and non-stock) or
            ' (type and fire rated); either triples the current upcharge, so 19 becomes 57.
            If (winInfo.iPType = ProductTypes.PT_LUX_DOORPNL_FSS_1LITE_TDL_W_MIRROR1_PLENUMBAY1) AndAlso (Not winInfo.QV9_UnitType_OperationVentingAnswer = "Direct Set Sidelite") AndAlso (Not winInfo.CF_IsSlabStock) _
                OrElse (winInfo.iPType = ProductTypes.PT_LUX_DOORPNL_FSS_1LITE_TDL_W_MIRROR1_PLENUMBAY1) AndAlso (winInfo.QV76_UnitType_FireRatedDoorAnswer = "Yes") Then
                dV = 0
                dV = dV + 3.0
                Y = dV
                dV = dV * pmc.GetPriceModValue("Non-Stock Slab Upcharge")
                pmc.SetPriceModValue("Non-Stock Slab Upcharge", dV)
                AddPricingHistory("Non-Stock Slab Upcharge", dV, I, -1, -1, -1, "x", 34491, Y, False)
            End If

            ' Stock evaluation for the two-lite type, same cached pattern.
            If (winInfo.iPType = ProductTypes.PT_LUX_DOORPNL_FSS_2LITE_TDL_W_MIRROR1_PLENUMBAY2) AndAlso (Not winInfo.QV9_UnitType_OperationVentingAnswer = "Direct Set Sidelite") Then
                If winInfo.CFNotSet_IsSlabStock Then winInfo.CF_IsSlabStock = Me.CustomCondition("IsSlabStock", New CustomPricingConditionParam(pmc, m_iPriceBookID)) : winInfo.CFNotSet_IsSlabStock = False
            End If

            ' Same grouping as the one-lite rule with factor 4, so 19 becomes 76.
            If (winInfo.iPType = ProductTypes.PT_LUX_DOORPNL_FSS_2LITE_TDL_W_MIRROR1_PLENUMBAY2) AndAlso (Not winInfo.QV9_UnitType_OperationVentingAnswer = "Direct Set Sidelite") AndAlso (Not winInfo.CF_IsSlabStock) _
                OrElse (winInfo.iPType = ProductTypes.PT_LUX_DOORPNL_FSS_2LITE_TDL_W_MIRROR1_PLENUMBAY2) AndAlso (winInfo.QV76_UnitType_FireRatedDoorAnswer = "Yes") Then
                dV = 0
                dV = dV + 4.0
                Y = dV
                dV = dV * pmc.GetPriceModValue("Non-Stock Slab Upcharge")
                pmc.SetPriceModValue("Non-Stock Slab Upcharge", dV)
                AddPricingHistory("Non-Stock Slab Upcharge", dV, I, -1, -1, -1, "x", 57085, Y, False)
            End If

            ' The doubled quote inside the literal is an escaped quote character, so the answer
            ' compared is the text with a single inch mark; a match sets 21.
            If (winInfo.QV77_DoorPanel_EdgeCapand18lockblockAnswer = "Edge Cap and 18"" lock block") Then
                dV = 0
                dV = dV + 21.0
                Y = dV
                pmc.SetPriceModValue("Edge Cap and 18in. lock block", dV)
                AddPricingHistory("Edge Cap and 18in. lock block", dV, I, -1, -1, -1, "=", 56257, Y, False)
            End If

            ' Both branches repeat the edge-cap test, so doubling happens only when 21 was just
            ' set: the two listed venting layouts turn it into 42.
            If (winInfo.QV9_UnitType_OperationVentingAnswer = "Left / Fixed / Right") AndAlso (winInfo.QV77_DoorPanel_EdgeCapand18lockblockAnswer = "Edge Cap and 18"" lock block") _
                _
                Or (winInfo.QV9_UnitType_OperationVentingAnswer = "Left / Fixed / Fixed / Right") AndAlso (winInfo.QV77_DoorPanel_EdgeCapand18lockblockAnswer = "Edge Cap and 18"" lock block") _
                Then
                dV = 0
                dV = dV + 2.0
                Y = dV
                dV = dV * pmc.GetPriceModValue("Edge Cap and 18in. lock block")
                pmc.SetPriceModValue("Edge Cap and 18in. lock block", dV)
                AddPricingHistory("Edge Cap and 18in. lock block", dV, I, -1, -1, -1, "x", 33988, Y, False)
            End If

            ' Width checks apply only to a visible "Steel" slab material answer.
            If (winInfo.QV78_UnitType_SlabMaterialAnswer = "Steel") AndAlso IsVisible(winInfo.Q78_UnitType_SlabMaterial) Then
                If winInfo.CFNotSet_IsSlabCallWidth28 Then winInfo.CF_IsSlabCallWidth28 = Me.CustomCondition("IsSlabCallWidth28", New CustomPricingConditionParam(pmc, m_iPriceBookID)) : winInfo.CFNotSet_IsSlabCallWidth28 = False
            End If

            ' The 30 check is made only when the 28 check is false, so at most one width condition
            ' is evaluated beyond the first.
            If (winInfo.QV78_UnitType_SlabMaterialAnswer = "Steel") AndAlso IsVisible(winInfo.Q78_UnitType_SlabMaterial) AndAlso Not winInfo.CF_IsSlabCallWidth28 Then
                If winInfo.CFNotSet_IsSlabCallWidth30 Then winInfo.CF_IsSlabCallWidth30 = Me.CustomCondition("IsSlabCallWidth30", New CustomPricingConditionParam(pmc, m_iPriceBookID)) : winInfo.CFNotSet_IsSlabCallWidth30 = False
            End If

            ' CF_IsSlabCallWidth30 is reached only when the first branch fails on the width-28
            ' flag, i.e. after the line above has evaluated it; either width sets 29.
            If (winInfo.QV78_UnitType_SlabMaterialAnswer = "Steel") AndAlso IsVisible(winInfo.Q78_UnitType_SlabMaterial) AndAlso winInfo.CF_IsSlabCallWidth28 _
                OrElse (winInfo.QV78_UnitType_SlabMaterialAnswer = "Steel") AndAlso IsVisible(winInfo.Q78_UnitType_SlabMaterial) AndAlso winInfo.CF_IsSlabCallWidth30 Then
                dV = 0
                dV = dV + 29.0
                Y = dV
                pmc.SetPriceModValue("Panel Size Upcharge", dV)
                AddPricingHistory("Panel Size Upcharge", dV, I, -1, -1, -1, "=", 33990, Y, False)
            End If

            ' These multipliers apply to whatever Panel Size Upcharge holds, even when the steel
            ' width rule did not set it; 29 becomes 58 here.
            If (winInfo.iPType = ProductTypes.PT_SIDELIGHT1_PLENUMBAY1) Or (winInfo.iPType = ProductTypes.PT_ENTRY_SDL_LT_LEFT) Or (winInfo.iPType = ProductTypes.PT_LUX_SDL_LT_LEFT) Then
                dV = 0
                dV = dV + 2.0
                Y = dV
                dV = dV * pmc.GetPriceModValue("Panel Size Upcharge")
                pmc.SetPriceModValue("Panel Size Upcharge", dV)
                AddPricingHistory("Panel Size Upcharge", dV, I, -1, -1, -1, "x", 51067, Y, False)
            End If

            ' One-lite type triples the panel size upcharge, so 29 becomes 87.
            If (winInfo.iPType = ProductTypes.PT_LUX_DOORPNL_FSS_1LITE_TDL_W_MIRROR1_PLENUMBAY1) Then
                dV = 0
                dV = dV + 3.0
                Y = dV
                dV = dV * pmc.GetPriceModValue("Panel Size Upcharge")
                pmc.SetPriceModValue("Panel Size Upcharge", dV)
                AddPricingHistory("Panel Size Upcharge", dV, I, -1, -1, -1, "x", 51068, Y, False)
            End If

            ' Two-lite type quadruples it, so 29 becomes 116.
            If (winInfo.iPType = ProductTypes.PT_LUX_DOORPNL_FSS_2LITE_TDL_W_MIRROR1_PLENUMBAY2) Then
                dV = 0
                dV = dV + 4.0
                Y = dV
                dV = dV * pmc.GetPriceModValue("Panel Size Upcharge")
                pmc.SetPriceModValue("Panel Size Upcharge", dV)
                AddPricingHistory("Panel Size Upcharge", dV, I, -1, -1, -1, "x", 51069, Y, False)
            End If

            ' The family key is the numeric value of iBasePType written as a decimal string; the
            ' result replaces Fire Rated outright.
            If (winInfo.QV76_UnitType_FireRatedDoorAnswer = "Yes") Then
                AttrbFamId = CStr(CInt(winInfo.iBasePType))
                AttrbSubFamId = String.Empty
                AttrbName = "Fire Rated"
                dV = DataAccess.LookupPricingAttr(AttrbName, "0", AttrbFamId, AttrbSubFamId, m_iPriceBookID)
                Y = dV
                pmc.SetPriceModValue("Fire Rated", dV)
                AddPricingHistory("Fire Rated", dV, I, -1, -1, -1, "=", 8816, Y, False)
            End If

            ' Any of the three shelf answers sets 189; the following shelf rules may overwrite it.
            If (winInfo.QV79_DoorPanel_DecorativeShelfAnswer = "Exterior Decorative Shelf") Or (winInfo.QV79_DoorPanel_DecorativeShelfAnswer = "Interior Decorative Shelf") Or (winInfo.QV79_DoorPanel_DecorativeShelfAnswer = _
                "Exterior And Interior Decorative Shelves") Then
                dV = 0
                dV = dV + 189.0
                Y = dV
                pmc.SetPriceModValue("Decorative Shelf", dV)
                AddPricingHistory("Decorative Shelf", dV, I, -1, -1, -1, "=", 57655, Y, False)
            End If

            ' A visible "Fiberglass" material with any shelf answer replaces 189 with 242.
            If (winInfo.QV78_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso IsVisible(winInfo.Q78_UnitType_SlabMaterial) _
                AndAlso (winInfo.QV79_DoorPanel_DecorativeShelfAnswer = "Exterior Decorative Shelf") _
                OrElse (winInfo.QV78_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso IsVisible(winInfo.Q78_UnitType_SlabMaterial) AndAlso (winInfo.QV79_DoorPanel_DecorativeShelfAnswer = "Interior Decorative Shelf") _
                _
                   OrElse (winInfo.QV78_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso IsVisible(winInfo.Q78_UnitType_SlabMaterial) AndAlso (winInfo.QV79_DoorPanel_DecorativeShelfAnswer = "Exterior And Interior Decorative Shelves") _
                  Then
                dV = 0
                dV = dV + 242.0
                Y = dV
                pmc.SetPriceModValue("Decorative Shelf", dV)
                AddPricingHistory("Decorative Shelf", dV, I, -1, -1, -1, "=", 60411, Y, False)
            End If

            ' Runs after the fiberglass rule and does not check material visibility, so for this
            ' non-sidelite style, texture and manufacturer with an exterior shelf, 65 replaces
            ' either 189 or 242.
            If Not (winInfo.iPType = ProductTypes.PT_SDL_ONLY) AndAlso (winInfo.QV80_DoorPanel_FiberglassSlabStyleAnswer = "Craftsman MG") AndAlso IsVisible(winInfo.Q80_DoorPanel_FiberglassSlabStyle) _
                AndAlso (winInfo.QV81_DoorPanel_FiberglassSlabTextureAnswer = "Fir") AndAlso IsVisible(winInfo.Q81_DoorPanel_FiberglassSlabTexture) _
                AndAlso (winInfo.QV82_DoorPanel_FiberglassSlabManufacturerAnswer = "MasterGrain") AndAlso IsVisible(winInfo.Q82_DoorPanel_FiberglassSlabManufacturer) _
                AndAlso (winInfo.QV79_DoorPanel_DecorativeShelfAnswer = "Exterior Decorative Shelf") _
                Then
                dV = 0
                dV = dV + 65.0
                Y = dV
                pmc.SetPriceModValue("Decorative Shelf", dV)
                AddPricingHistory("Decorative Shelf", dV, I, -1, -1, -1, "=", 76987, Y, False)
            End If

            ' Adds 38 for an exterior shelf (alone or with interior) when the exterior is painted
            ' all one color, or when a visible standard color is answered and is neither "White
            ' #141" nor "Primed". For example a fiberglass unit at 242 becomes 280, and the 65
            ' case becomes 103.
            If (winInfo.QV79_DoorPanel_DecorativeShelfAnswer = "Exterior Decorative Shelf") AndAlso IsVisible(winInfo.Q79_DoorPanel_DecorativeShelf) _
                AndAlso (winInfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color") AndAlso IsVisible(winInfo.Q44_ColorFinish_ExteriorPaintColor) _
                OrElse (winInfo.QV79_DoorPanel_DecorativeShelfAnswer = "Exterior Decorative Shelf") AndAlso IsVisible(winInfo.Q79_DoorPanel_DecorativeShelf) _
                    AndAlso Not (winInfo.QV45_ColorFinish_ExteriorSlabStandardColorAnswer = "Unanswered") AndAlso IsVisible(winInfo.Q45_ColorFinish_ExteriorSlabStandardColor) _
                    AndAlso (winInfo.QV45_ColorFinish_ExteriorSlabStandardColorAnswer <> "White #141") AndAlso IsVisible(winInfo.Q45_ColorFinish_ExteriorSlabStandardColor) _
                    AndAlso (winInfo.QV45_ColorFinish_ExteriorSlabStandardColorAnswer <> "Primed") AndAlso IsVisible(winInfo.Q45_ColorFinish_ExteriorSlabStandardColor) _
                OrElse (winInfo.QV79_DoorPanel_DecorativeShelfAnswer = "Exterior And Interior Decorative Shelves") AndAlso IsVisible(winInfo.Q79_DoorPanel_DecorativeShelf) _
                    AndAlso (winInfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color") AndAlso IsVisible(winInfo.Q44_ColorFinish_ExteriorPaintColor) _
                OrElse (winInfo.QV79_DoorPanel_DecorativeShelfAnswer = "Exterior And Interior Decorative Shelves") AndAlso IsVisible(winInfo.Q79_DoorPanel_DecorativeShelf) _
                    AndAlso Not (winInfo.QV45_ColorFinish_ExteriorSlabStandardColorAnswer = "Unanswered") AndAlso IsVisible(winInfo.Q45_ColorFinish_ExteriorSlabStandardColor) _
                    AndAlso (winInfo.QV45_ColorFinish_ExteriorSlabStandardColorAnswer <> "White #141") AndAlso IsVisible(winInfo.Q45_ColorFinish_ExteriorSlabStandardColor) _
                    AndAlso (winInfo.QV45_ColorFinish_ExteriorSlabStandardColorAnswer <> "Primed") AndAlso IsVisible(winInfo.Q45_ColorFinish_ExteriorSlabStandardColor) _
                Then
                dV = 0
                dV = dV + 38.0
                Y = dV
                dV = dV + pmc.GetPriceModValue("Decorative Shelf")
                pmc.SetPriceModValue("Decorative Shelf", dV)
                AddPricingHistory("Decorative Shelf", dV, I, -1, -1, -1, "+", 57657, Y, False)
            End If

        Next

    End Sub

End Class
