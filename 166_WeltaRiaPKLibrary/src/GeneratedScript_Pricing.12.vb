' Works out per-unit price modifiers for stain charges, staining kits, prestige moulding, grilles
' and modular sidelites. Each result is written into a PriceModContainer and logged with
' AddPricingHistory. Three passes run over the units in m_Common.Windows, and between them two
' rules are tested once against the first unit only. Many conditions pair a questionnaire answer
' with IsVisible of its question, and some add a custom condition that is evaluated once per info
' object and then cached in its CF_ and CFNotSet_ fields. Order matters: "=" steps overwrite the
' running value, "+" and "x" steps build on what earlier steps left, and several rules hand off to
' other GeneratePriceMods_PB1_R methods.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


    ''' <summary>
    ''' The arrays are addressed by position. lWinInfos, lGaInfos and m_lUnitPriceMods are indexed
    ''' by unit, lGlassInfos by unit and then sub-unit, and lWsInfos by window set. Each must be at
    ''' least as long as the count its loop uses, and lWinInfos, lGaInfos and lWsInfos also need an
    ''' element 0 for the first-unit rules, or indexing fails. The method returns nothing; its
    ''' results live in the containers and in the pricing history.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB1_S11(ByVal wrapProps As WrapInfo_PB1, ByVal lWsInfos() As WindowSetInfo_PB1, ByVal lWinInfos() As WindowInfo_PB1, ByVal lGaInfos() As GrilleAppInfo_PB1, ByVal lGlassInfos()() As GlassInfo_PB1)
        Dim oWinInf As WindowInfo_PB1
        ' Starts as Nothing and is reassigned only when a window set containing the current window
        ' is found. A unit outside every set therefore passes the previous unit's set, or Nothing
        ' for the first unit, to the rule methods.
        Dim dO_WindowSetInfo As WindowSetInfo_PB1 = Nothing
        ' curval is the value written to a price modifier. mult_val keeps the operand of that step
        ' (the amount added, the multiplier or the looked-up value) so the history entry shows how
        ' the result was reached.
        Dim curval As Single
        Dim mult_val As Single
        Dim dO_GrilleApplicationInfo As GrilleAppInfo_PB1
        ' The lookup keys are Strings, so numeric fields such as iGAI or iGPI are turned into text
        ' when they are assigned or concatenated into them, before the table lookup.
        Dim sLookupValue As String = ""
        Dim sLookupValue2 As String = ""
        Dim sLookupTableName As String = ""
        Dim unitPriceModContainer As PriceModContainer
        Dim bValid As Boolean

        Dim priceModContainer_MullKitComp As PriceModContainer
        Dim counter_UnitPerWin As Integer
        Dim counter_WindowInWinSet As Integer
        Dim counter_MullKitComp As Integer
        ' First pass covers stain charges, staining kits and the cut-slab and MasterGrain
        ' hand-offs. Each unit is handled on its own, using its own container and info objects.
        For counter_UnitPerWin = 0 To m_Common.Windows.Count - 1
            unitPriceModContainer = m_lUnitPriceMods(counter_UnitPerWin)
            oWinInf = lWinInfos(counter_UnitPerWin)
            dO_GrilleApplicationInfo = lGaInfos(counter_UnitPerWin)
            ' Finds the window set holding this unit's window, and the first match wins. The loop
            ' bound comes from m_lWindowsetPriceMods but the items come from lWsInfos, so lWsInfos
            ' must have at least that many entries.
            For counter_WindowInWinSet = 0 To m_lWindowsetPriceMods.Count - 1
                If lWsInfos(counter_WindowInWinSet).windowSet.Windows.Contains(oWinInf.oWindow) = True Then
                    dO_WindowSetInfo = lWsInfos(counter_WindowInWinSet)
                    Exit For
                End If
            Next counter_WindowInWinSet
            ' First alternative of the 631 rule: a fiberglass slab with interior-only stain, where
            ' neither custom slab-width condition holds. AndAlso short-circuits, so IsVisible is
            ' only called once the answer text matches.
            bValid = oWinInf.QV78_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso IsVisible(oWinInf.Q78_UnitType_SlabMaterial)
            bValid = bValid AndAlso oWinInf.QV135_ColorFinish_StainAnswer = "Stain Interior Only" AndAlso IsVisible(oWinInf.Q135_ColorFinish_Stain)
            If bValid = True Then
                ' The custom condition is computed at most once per WindowInfo. CFNotSet_ marks it
                ' as pending, and after the first call every later rule in this loop reuses the
                ' cached CF_ value.
                If oWinInf.CFNotSet_IsSlabCallWidth12 Then
                    oWinInf.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(unitPriceModContainer, m_iPriceBookID))
                    oWinInf.CFNotSet_IsSlabCallWidth12 = False
                End If
                ' The result is inverted, so this rule applies only when the width condition is
                ' false. When it is true, bValid drops to False and the exterior-only alternative
                ' below is tried, which then fails for an interior-only answer.
                bValid = Not oWinInf.CF_IsSlabCallWidth12
            End If
            If bValid = True Then
                If oWinInf.CFNotSet_IsSlabCallWidth14 Then
                    oWinInf.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(unitPriceModContainer, m_iPriceBookID))
                    oWinInf.CFNotSet_IsSlabCallWidth14 = False
                End If
                bValid = Not oWinInf.CF_IsSlabCallWidth14
            End If
            ' Second alternative, reached when the first failed for any reason. It uses the same
            ' width tests with exterior-only stain and recomputes bValid from scratch, discarding
            ' the earlier result.
            If bValid = False Then
                bValid = oWinInf.QV78_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso IsVisible(oWinInf.Q78_UnitType_SlabMaterial)
                bValid = bValid AndAlso oWinInf.QV135_ColorFinish_StainAnswer = "Stain Exterior Only" AndAlso IsVisible(oWinInf.Q135_ColorFinish_Stain)
                If bValid = True Then
                    If oWinInf.CFNotSet_IsSlabCallWidth12 Then
                        oWinInf.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(unitPriceModContainer, m_iPriceBookID))
                        oWinInf.CFNotSet_IsSlabCallWidth12 = False
                    End If
                    bValid = Not oWinInf.CF_IsSlabCallWidth12
                End If
                If bValid = True Then
                    If oWinInf.CFNotSet_IsSlabCallWidth14 Then
                        oWinInf.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(unitPriceModContainer, m_iPriceBookID))
                        oWinInf.CFNotSet_IsSlabCallWidth14 = False
                    End If
                    bValid = Not oWinInf.CF_IsSlabCallWidth14
                End If
            End If
            ' Adds 631 to whatever Stain Charges already holds. Example: starting from 0 the
            ' modifier ends at 631, and the history logs operand 631 with "+".
            If bValid = True Then
                curval = 0 'reset so price mod doesn't get added twice
                curval += 631
                mult_val = curval
                curval += unitPriceModContainer.GetPriceModValue("Stain Charges")
                unitPriceModContainer.SetPriceModValue("Stain Charges", curval)
                ' A unit-level history entry has sub-unit index and sub-unit type of -1 and the
                ' operator "+". mult_val records the amount added, not the new total.
                AddPricingHistory("Stain Charges", curval, counter_UnitPerWin, -1, CType(-1, SubUnitTypes), -1, "+", 60423, mult_val, False)
            End If
            ' The 97 rule covers a fiberglass slab with a decorative shelf, tested as a chain of
            ' alternatives. Each block runs only if the earlier ones left bValid False, so the
            ' first match decides and the charge is added at most once per unit.
            bValid = oWinInf.QV78_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso IsVisible(oWinInf.Q78_UnitType_SlabMaterial)
            bValid = bValid AndAlso oWinInf.QV79_DoorPanel_DecorativeShelfAnswer = "Interior Decorative Shelf" AndAlso IsVisible(oWinInf.Q79_DoorPanel_DecorativeShelf)
            bValid = bValid AndAlso oWinInf.QV135_ColorFinish_StainAnswer = "Yes (Interior and Exterior)" AndAlso IsVisible(oWinInf.Q135_ColorFinish_Stain)
            If bValid = False Then
                bValid = oWinInf.QV78_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso IsVisible(oWinInf.Q78_UnitType_SlabMaterial)
                bValid = bValid AndAlso oWinInf.QV79_DoorPanel_DecorativeShelfAnswer = "Interior Decorative Shelf" AndAlso IsVisible(oWinInf.Q79_DoorPanel_DecorativeShelf)
                bValid = bValid AndAlso oWinInf.QV135_ColorFinish_StainAnswer = "Stain Interior Only" AndAlso IsVisible(oWinInf.Q135_ColorFinish_Stain)
            End If
            If bValid = False Then
                bValid = oWinInf.QV78_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso IsVisible(oWinInf.Q78_UnitType_SlabMaterial)
                bValid = bValid AndAlso oWinInf.QV79_DoorPanel_DecorativeShelfAnswer = "Exterior Decorative Shelf" AndAlso IsVisible(oWinInf.Q79_DoorPanel_DecorativeShelf)
                bValid = bValid AndAlso oWinInf.QV135_ColorFinish_StainAnswer = "Yes (Interior and Exterior)" AndAlso IsVisible(oWinInf.Q135_ColorFinish_Stain)
            End If
            If bValid = False Then
                bValid = oWinInf.QV78_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso IsVisible(oWinInf.Q78_UnitType_SlabMaterial)
                bValid = bValid AndAlso oWinInf.QV79_DoorPanel_DecorativeShelfAnswer = "Exterior Decorative Shelf" AndAlso IsVisible(oWinInf.Q79_DoorPanel_DecorativeShelf)
                bValid = bValid AndAlso oWinInf.QV135_ColorFinish_StainAnswer = "Stain Exterior Only" AndAlso IsVisible(oWinInf.Q135_ColorFinish_Stain)
            End If
            If bValid = False Then
                bValid = oWinInf.QV78_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso IsVisible(oWinInf.Q78_UnitType_SlabMaterial)
                bValid = bValid AndAlso oWinInf.QV79_DoorPanel_DecorativeShelfAnswer = "Exterior And Interior Decorative Shelves" AndAlso IsVisible(oWinInf.Q79_DoorPanel_DecorativeShelf)
                ' With both shelves, any visible stain answer other than "No" and "Yes (Interior
                ' and Exterior)" qualifies, including answers not named anywhere in this method.
                bValid = bValid AndAlso oWinInf.QV135_ColorFinish_StainAnswer <> "No" AndAlso IsVisible(oWinInf.Q135_ColorFinish_Stain)
                bValid = bValid AndAlso oWinInf.QV135_ColorFinish_StainAnswer <> "Yes (Interior and Exterior)" AndAlso IsVisible(oWinInf.Q135_ColorFinish_Stain)
            End If
            ' Adds on top of the 631 step when both rules apply. Example: fiberglass,
            ' interior-only stain, no width condition and an interior shelf give 631 and then 631
            ' + 97 = 728, starting from 0.
            If bValid = True Then
                curval = 0 'reset so price mod doesn't get added twice
                curval += 97
                mult_val = curval
                curval += unitPriceModContainer.GetPriceModValue("Stain Charges")
                unitPriceModContainer.SetPriceModValue("Stain Charges", curval)
                AddPricingHistory("Stain Charges", curval, counter_UnitPerWin, -1, CType(-1, SubUnitTypes), -1, "+", 60425, mult_val, False)
            End If
            ' The 433 rule needs fiberglass with stain on both sides, and here a slab-width
            ' condition must be true: width 12 first, or failing that, width 14.
            bValid = oWinInf.QV78_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso IsVisible(oWinInf.Q78_UnitType_SlabMaterial)
            bValid = bValid AndAlso oWinInf.QV135_ColorFinish_StainAnswer = "Yes (Interior and Exterior)" AndAlso IsVisible(oWinInf.Q135_ColorFinish_Stain)
            If bValid = True Then
                If oWinInf.CFNotSet_IsSlabCallWidth12 Then
                    oWinInf.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(unitPriceModContainer, m_iPriceBookID))
                    oWinInf.CFNotSet_IsSlabCallWidth12 = False
                End If
                ' Unlike the 631 rule, this result is not inverted. The rule applies when the
                ' cached width 12 condition is true, and otherwise the width 14 test below gets
                ' its turn.
                bValid = oWinInf.CF_IsSlabCallWidth12
            End If
            If bValid = False Then
                bValid = oWinInf.QV78_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso IsVisible(oWinInf.Q78_UnitType_SlabMaterial)
                bValid = bValid AndAlso oWinInf.QV135_ColorFinish_StainAnswer = "Yes (Interior and Exterior)" AndAlso IsVisible(oWinInf.Q135_ColorFinish_Stain)
                If bValid = True Then
                    If oWinInf.CFNotSet_IsSlabCallWidth14 Then
                        oWinInf.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(unitPriceModContainer, m_iPriceBookID))
                        oWinInf.CFNotSet_IsSlabCallWidth14 = False
                    End If
                    bValid = oWinInf.CF_IsSlabCallWidth14
                End If
            End If
            If bValid = True Then
                curval = 0 'reset so price mod doesn't get added twice
                curval += 433
                mult_val = curval
                curval += unitPriceModContainer.GetPriceModValue("Stain Charges")
                unitPriceModContainer.SetPriceModValue("Stain Charges", curval)
                AddPricingHistory("Stain Charges", curval, counter_UnitPerWin, -1, CType(-1, SubUnitTypes), -1, "+", 60422, mult_val, False)
            End If
            ' The 417 rule needs interior-only or exterior-only stain with either width condition
            ' true, checked across four alternatives. For the same stain answers it is the exact
            ' complement of the 631 rule, so a unit receives 631 or 417, never both.
            bValid = oWinInf.QV78_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso IsVisible(oWinInf.Q78_UnitType_SlabMaterial)
            bValid = bValid AndAlso oWinInf.QV135_ColorFinish_StainAnswer = "Stain Interior Only" AndAlso IsVisible(oWinInf.Q135_ColorFinish_Stain)
            If bValid = True Then
                If oWinInf.CFNotSet_IsSlabCallWidth12 Then
                    oWinInf.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(unitPriceModContainer, m_iPriceBookID))
                    oWinInf.CFNotSet_IsSlabCallWidth12 = False
                End If
                bValid = oWinInf.CF_IsSlabCallWidth12
            End If
            If bValid = False Then
                bValid = oWinInf.QV78_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso IsVisible(oWinInf.Q78_UnitType_SlabMaterial)
                bValid = bValid AndAlso oWinInf.QV135_ColorFinish_StainAnswer = "Stain Interior Only" AndAlso IsVisible(oWinInf.Q135_ColorFinish_Stain)
                If bValid = True Then
                    If oWinInf.CFNotSet_IsSlabCallWidth14 Then
                        oWinInf.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(unitPriceModContainer, m_iPriceBookID))
                        oWinInf.CFNotSet_IsSlabCallWidth14 = False
                    End If
                    bValid = oWinInf.CF_IsSlabCallWidth14
                End If
            End If
            ' The exterior-only alternatives test width 14 before width 12, the reverse of the
            ' interior-only pair. The outcome is the same, because either true condition
            ' qualifies.
            If bValid = False Then
                bValid = oWinInf.QV78_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso IsVisible(oWinInf.Q78_UnitType_SlabMaterial)
                bValid = bValid AndAlso oWinInf.QV135_ColorFinish_StainAnswer = "Stain Exterior Only" AndAlso IsVisible(oWinInf.Q135_ColorFinish_Stain)
                If bValid = True Then
                    If oWinInf.CFNotSet_IsSlabCallWidth14 Then
                        oWinInf.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(unitPriceModContainer, m_iPriceBookID))
                        oWinInf.CFNotSet_IsSlabCallWidth14 = False
                    End If
                    bValid = oWinInf.CF_IsSlabCallWidth14
                End If
            End If
            If bValid = False Then
                bValid = oWinInf.QV78_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso IsVisible(oWinInf.Q78_UnitType_SlabMaterial)
                bValid = bValid AndAlso oWinInf.QV135_ColorFinish_StainAnswer = "Stain Exterior Only" AndAlso IsVisible(oWinInf.Q135_ColorFinish_Stain)
                If bValid = True Then
                    If oWinInf.CFNotSet_IsSlabCallWidth12 Then
                        oWinInf.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(unitPriceModContainer, m_iPriceBookID))
                        oWinInf.CFNotSet_IsSlabCallWidth12 = False
                    End If
                    bValid = oWinInf.CF_IsSlabCallWidth12
                End If
            End If
            ' Example: fiberglass, exterior-only stain and a true width 12 condition add 417 to
            ' Stain Charges, while the 631 step above was skipped for this unit.
            If bValid = True Then
                curval = 0 'reset so price mod doesn't get added twice
                curval += 417
                mult_val = curval
                curval += unitPriceModContainer.GetPriceModValue("Stain Charges")
                unitPriceModContainer.SetPriceModValue("Stain Charges", curval)
                AddPricingHistory("Stain Charges", curval, counter_UnitPerWin, -1, CType(-1, SubUnitTypes), -1, "+", 60424, mult_val, False)
            End If
            ' A MasterGrain manufacturer overrides every stain step above. This "=" step sets
            ' Stain Charges to 0, discarding 631, 97, 433, 417 and any value stored before the
            ' method ran, so it must stay after those steps.
            bValid = oWinInf.QV136_UnitType_FiberglassDoorManufacturerAnswer = "MasterGrain" AndAlso IsVisible(oWinInf.Q136_UnitType_FiberglassDoorManufacturer)
            If bValid = True Then
                curval = 0 'reset so price mod doesn't get added twice
                mult_val = curval
                unitPriceModContainer.SetPriceModValue("Stain Charges", curval)
                AddPricingHistory("Stain Charges", curval, counter_UnitPerWin, -1, CType(-1, SubUnitTypes), -1, "=", 76997, mult_val, False)
            End If
            ' Sets Staining Kit(s) to 150 with "=", replacing any earlier value, before the
            ' quantity steps below scale it.
            bValid = oWinInf.QV137_ColorFinish_StainingmodeAnswer = "Staining Kit" AndAlso IsVisible(oWinInf.Q137_ColorFinish_Stainingmode)
            If bValid = True Then
                curval = 0 'reset so price mod doesn't get added twice
                curval += 150
                mult_val = curval
                unitPriceModContainer.SetPriceModValue("Staining Kit(s)", curval)
                AddPricingHistory("Staining Kit(s)", curval, counter_UnitPerWin, -1, CType(-1, SubUnitTypes), -1, "=", 60624, mult_val, False)
            End If
            ' Each quantity step multiplies the stored kit price. Example: staining-kit mode with
            ' quantity "3" gives 150 and then 3 × 150 = 450, with mult_val logging 3. Only one
            ' quantity answer can match, so at most one multiplier applies, and any answer other
            ' than "2" to "6" leaves the price unscaled.
            bValid = oWinInf.QV138_ColorFinish_StainingKitQuantityAnswer = "2" AndAlso IsVisible(oWinInf.Q138_ColorFinish_StainingKitQuantity)
            If bValid = True Then
                curval = 0 'reset so price mod doesn't get added twice
                curval += 2
                mult_val = curval
                ' If kit mode was not chosen but a quantity answer is visible, the multiplier
                ' still scales whatever Staining Kit(s) already held, because nothing in this
                ' method set it.
                curval *= unitPriceModContainer.GetPriceModValue("Staining Kit(s)")
                unitPriceModContainer.SetPriceModValue("Staining Kit(s)", curval)
                AddPricingHistory("Staining Kit(s)", curval, counter_UnitPerWin, -1, CType(-1, SubUnitTypes), -1, "x", 60626, mult_val, False)
            End If
            bValid = oWinInf.QV138_ColorFinish_StainingKitQuantityAnswer = "3" AndAlso IsVisible(oWinInf.Q138_ColorFinish_StainingKitQuantity)
            If bValid = True Then
                curval = 0 'reset so price mod doesn't get added twice
                curval += 3
                mult_val = curval
                curval *= unitPriceModContainer.GetPriceModValue("Staining Kit(s)")
                unitPriceModContainer.SetPriceModValue("Staining Kit(s)", curval)
                AddPricingHistory("Staining Kit(s)", curval, counter_UnitPerWin, -1, CType(-1, SubUnitTypes), -1, "x", 60627, mult_val, False)
            End If
            bValid = oWinInf.QV138_ColorFinish_StainingKitQuantityAnswer = "4" AndAlso IsVisible(oWinInf.Q138_ColorFinish_StainingKitQuantity)
            If bValid = True Then
                curval = 0 'reset so price mod doesn't get added twice
                curval += 4
                mult_val = curval
                curval *= unitPriceModContainer.GetPriceModValue("Staining Kit(s)")
                unitPriceModContainer.SetPriceModValue("Staining Kit(s)", curval)
                AddPricingHistory("Staining Kit(s)", curval, counter_UnitPerWin, -1, CType(-1, SubUnitTypes), -1, "x", 60628, mult_val, False)
            End If
            bValid = oWinInf.QV138_ColorFinish_StainingKitQuantityAnswer = "5" AndAlso IsVisible(oWinInf.Q138_ColorFinish_StainingKitQuantity)
            If bValid = True Then
                curval = 0 'reset so price mod doesn't get added twice
                curval += 5
                mult_val = curval
                curval *= unitPriceModContainer.GetPriceModValue("Staining Kit(s)")
                unitPriceModContainer.SetPriceModValue("Staining Kit(s)", curval)
                AddPricingHistory("Staining Kit(s)", curval, counter_UnitPerWin, -1, CType(-1, SubUnitTypes), -1, "x", 60629, mult_val, False)
            End If
            bValid = oWinInf.QV138_ColorFinish_StainingKitQuantityAnswer = "6" AndAlso IsVisible(oWinInf.Q138_ColorFinish_StainingKitQuantity)
            If bValid = True Then
                curval = 0 'reset so price mod doesn't get added twice
                curval += 6
                mult_val = curval
                curval *= unitPriceModContainer.GetPriceModValue("Staining Kit(s)")
                unitPriceModContainer.SetPriceModValue("Staining Kit(s)", curval)
                AddPricingHistory("Staining Kit(s)", curval, counter_UnitPerWin, -1, CType(-1, SubUnitTypes), -1, "x", 60630, mult_val, False)
            End If
            ' A cut slab on a unit whose product type is not 39, 83, 110 or 1 is priced by R85199,
            ' which receives the unit's container and index.
            bValid = oWinInf.iPType <> CType(39, ProductTypes) AndAlso oWinInf.QV3_DoorPanel_CustomSlabMadeToOrderAnswer = "Cut Slab" AndAlso IsVisible(oWinInf.Q3_DoorPanel_CustomSlabMadeToOrder)
            bValid = bValid AndAlso (Not oWinInf.iPType = CType(83, ProductTypes))
            bValid = bValid AndAlso (Not oWinInf.iPType = CType(110, ProductTypes))
            bValid = bValid AndAlso (Not oWinInf.iPType = CType(1, ProductTypes))
            If bValid = True Then
                GeneratePriceMods_PB1_R85199(wrapProps, dO_WindowSetInfo, oWinInf, dO_GrilleApplicationInfo, unitPriceModContainer, counter_UnitPerWin)
            End If
            ' Product type 39 uses the sidelite cut-slab question instead and goes to R85198. The
            ' opposite type-39 tests keep this rule and the one above from both firing for one
            ' unit.
            bValid = oWinInf.iPType = CType(39, ProductTypes) AndAlso oWinInf.QV5_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer = "Cut Slab" AndAlso IsVisible(oWinInf.Q5_SidelitePanel_SideliteCustomSlabMadeToOrder)
            If bValid = True Then
                GeneratePriceMods_PB1_R85198(wrapProps, dO_WindowSetInfo, oWinInf, dO_GrilleApplicationInfo, unitPriceModContainer, counter_UnitPerWin)
            End If
            ' MasterGrain units also run R76996 with the unit's container. The MasterGrain test is
            ' repeated here rather than reusing the stain override's result.
            bValid = oWinInf.QV136_UnitType_FiberglassDoorManufacturerAnswer = "MasterGrain" AndAlso IsVisible(oWinInf.Q136_UnitType_FiberglassDoorManufacturer)
            If bValid = True Then
                GeneratePriceMods_PB1_R76996(wrapProps, dO_WindowSetInfo, oWinInf, dO_GrilleApplicationInfo, unitPriceModContainer, counter_UnitPerWin)
            End If
        Next counter_UnitPerWin

        ' This rule is checked once, using the first unit's info, the first grille application
        ' info and the first window set rather than a looked-up set. R76999 is given no container
        ' and no unit index.
        oWinInf = lWinInfos(0)
        dO_GrilleApplicationInfo = lGaInfos(0)
        dO_WindowSetInfo = lWsInfos(0)
        bValid = oWinInf.QV136_UnitType_FiberglassDoorManufacturerAnswer = "MasterGrain" AndAlso IsVisible(oWinInf.Q136_UnitType_FiberglassDoorManufacturer)
        If bValid = True Then
            GeneratePriceMods_PB1_R76999(wrapProps, dO_WindowSetInfo, oWinInf, dO_GrilleApplicationInfo)
        End If

        ' Second pass covers prestige moulding and the paint and slab-material hand-offs. It uses
        ' the same per-unit setup and window-set lookup as the first pass.
        For counter_UnitPerWin = 0 To m_Common.Windows.Count - 1
            unitPriceModContainer = m_lUnitPriceMods(counter_UnitPerWin)
            oWinInf = lWinInfos(counter_UnitPerWin)
            dO_GrilleApplicationInfo = lGaInfos(counter_UnitPerWin)
            For counter_WindowInWinSet = 0 To m_lWindowsetPriceMods.Count - 1
                If lWsInfos(counter_WindowInWinSet).windowSet.Windows.Contains(oWinInf.oWindow) = True Then
                    dO_WindowSetInfo = lWsInfos(counter_WindowInWinSet)
                    Exit For
                End If
            Next counter_WindowInWinSet
            ' Door moulding applies to three steel slab styles when a moulding style is chosen.
            ' "Unanswered" and "None" are both excluded, so only a real style reaches the lookup.
            bValid = oWinInf.QV35_DoorPanel_SteelSlabStyleAnswer = "2-Panel 36 XE Slab" AndAlso IsVisible(oWinInf.Q35_DoorPanel_SteelSlabStyle)
            bValid = bValid AndAlso oWinInf.QV140_DoorPanel_PrestigeMouldingStyleAnswer <> "Unanswered" AndAlso IsVisible(oWinInf.Q140_DoorPanel_PrestigeMouldingStyle)
            bValid = bValid AndAlso oWinInf.QV140_DoorPanel_PrestigeMouldingStyleAnswer <> "None" AndAlso IsVisible(oWinInf.Q140_DoorPanel_PrestigeMouldingStyle)
            If bValid = False Then
                bValid = oWinInf.QV35_DoorPanel_SteelSlabStyleAnswer = "2-Panel 48 XE Slab" AndAlso IsVisible(oWinInf.Q35_DoorPanel_SteelSlabStyle)
                bValid = bValid AndAlso oWinInf.QV140_DoorPanel_PrestigeMouldingStyleAnswer <> "Unanswered" AndAlso IsVisible(oWinInf.Q140_DoorPanel_PrestigeMouldingStyle)
                bValid = bValid AndAlso oWinInf.QV140_DoorPanel_PrestigeMouldingStyleAnswer <> "None" AndAlso IsVisible(oWinInf.Q140_DoorPanel_PrestigeMouldingStyle)
            End If
            If bValid = False Then
                bValid = oWinInf.QV35_DoorPanel_SteelSlabStyleAnswer = "3-Panel XE Slab" AndAlso IsVisible(oWinInf.Q35_DoorPanel_SteelSlabStyle)
                bValid = bValid AndAlso oWinInf.QV140_DoorPanel_PrestigeMouldingStyleAnswer <> "Unanswered" AndAlso IsVisible(oWinInf.Q140_DoorPanel_PrestigeMouldingStyle)
                bValid = bValid AndAlso oWinInf.QV140_DoorPanel_PrestigeMouldingStyleAnswer <> "None" AndAlso IsVisible(oWinInf.Q140_DoorPanel_PrestigeMouldingStyle)
            End If
            If bValid = True Then
                sLookupValue = oWinInf.QV140_DoorPanel_PrestigeMouldingStyleAnswer
                sLookupValue2 = String.Empty
                sLookupTableName = "Prestige Moulding - Door Panel"
                ' Looks up the moulding price in the current price book, keyed by the chosen style
                ' answer with "0" and an empty second key, and stores it with "=". That value is
                ' the starting point for the multipliers below.
                curval = DataAccess.LookupPricingAttr(sLookupTableName, "0", sLookupValue, sLookupValue2, m_iPriceBookID)
                mult_val = curval
                unitPriceModContainer.SetPriceModValue("Prestige Moulding", curval)
                AddPricingHistory("Prestige Moulding", curval, counter_UnitPerWin, -1, CType(-1, SubUnitTypes), -1, "=", 73251, mult_val, False)
            End If
            ' Sidelite moulding checks five sidelite styles against the sidelite moulding answer.
            ' The third alternative lists its two exclusions in the other order, which does not
            ' change the result.
            bValid = oWinInf.QV38_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 36 XE" AndAlso IsVisible(oWinInf.Q38_SidelitePanel_SteelSideliteStyle)
            bValid = bValid AndAlso oWinInf.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "Unanswered" AndAlso IsVisible(oWinInf.Q141_SidelitePanel_SidelitePrestigeMouldingStyle)
            bValid = bValid AndAlso oWinInf.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None" AndAlso IsVisible(oWinInf.Q141_SidelitePanel_SidelitePrestigeMouldingStyle)
            If bValid = False Then
                bValid = oWinInf.QV38_SidelitePanel_SteelSideliteStyleAnswer = "1-Panel 48 XE" AndAlso IsVisible(oWinInf.Q38_SidelitePanel_SteelSideliteStyle)
                bValid = bValid AndAlso oWinInf.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "Unanswered" AndAlso IsVisible(oWinInf.Q141_SidelitePanel_SidelitePrestigeMouldingStyle)
                bValid = bValid AndAlso oWinInf.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None" AndAlso IsVisible(oWinInf.Q141_SidelitePanel_SidelitePrestigeMouldingStyle)
            End If
            If bValid = False Then
                bValid = oWinInf.QV38_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 36 XE Slab" AndAlso IsVisible(oWinInf.Q38_SidelitePanel_SteelSideliteStyle)
                bValid = bValid AndAlso oWinInf.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None" AndAlso IsVisible(oWinInf.Q141_SidelitePanel_SidelitePrestigeMouldingStyle)
                bValid = bValid AndAlso oWinInf.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "Unanswered" AndAlso IsVisible(oWinInf.Q141_SidelitePanel_SidelitePrestigeMouldingStyle)
            End If
            If bValid = False Then
                bValid = oWinInf.QV38_SidelitePanel_SteelSideliteStyleAnswer = "2-Panel 48 XE Slab" AndAlso IsVisible(oWinInf.Q38_SidelitePanel_SteelSideliteStyle)
                bValid = bValid AndAlso oWinInf.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "Unanswered" AndAlso IsVisible(oWinInf.Q141_SidelitePanel_SidelitePrestigeMouldingStyle)
                bValid = bValid AndAlso oWinInf.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None" AndAlso IsVisible(oWinInf.Q141_SidelitePanel_SidelitePrestigeMouldingStyle)
            End If
            If bValid = False Then
                bValid = oWinInf.QV38_SidelitePanel_SteelSideliteStyleAnswer = "3-Panel XE Slab" AndAlso IsVisible(oWinInf.Q38_SidelitePanel_SteelSideliteStyle)
                bValid = bValid AndAlso oWinInf.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "Unanswered" AndAlso IsVisible(oWinInf.Q141_SidelitePanel_SidelitePrestigeMouldingStyle)
                bValid = bValid AndAlso oWinInf.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None" AndAlso IsVisible(oWinInf.Q141_SidelitePanel_SidelitePrestigeMouldingStyle)
            End If
            ' This is also an "=" step on the same "Prestige Moulding" modifier, so when both the
            ' door and sidelite rules match, the sidelite price replaces the door price.
            If bValid = True Then
                sLookupValue = oWinInf.QV141_SidelitePanel_SidelitePrestigeMouldingStyleAnswer
                sLookupValue2 = String.Empty
                sLookupTableName = "Prestige Moulding - Sidelite"
                curval = DataAccess.LookupPricingAttr(sLookupTableName, "0", sLookupValue, sLookupValue2, m_iPriceBookID)
                mult_val = curval
                unitPriceModContainer.SetPriceModValue("Prestige Moulding", curval)
                AddPricingHistory("Prestige Moulding", curval, counter_UnitPerWin, -1, CType(-1, SubUnitTypes), -1, "=", 73253, mult_val, False)
            End If
            ' Installing on both sides of either the door or the sidelite doubles the stored price
            ' once. Matching both questions still doubles it only once, because the sidelite test
            ' runs only when the door test failed.
            bValid = oWinInf.QV142_DoorPanel_PrestigeMouldingInstallationAnswer = "Both Sides" AndAlso IsVisible(oWinInf.Q142_DoorPanel_PrestigeMouldingInstallation)
            If bValid = False Then
                bValid = oWinInf.QV143_SidelitePanel_SidelitePrestigeMouldingInstallationAnswer = "Both Sides" AndAlso IsVisible(oWinInf.Q143_SidelitePanel_SidelitePrestigeMouldingInstallation)
            End If
            If bValid = True Then
                curval = 0 'reset so price mod doesn't get added twice
                curval += 2
                mult_val = curval
                ' Example: a looked-up price of 50 becomes 2 × 50 = 100, logged with "x" and
                ' operand 2.
                curval *= unitPriceModContainer.GetPriceModValue("Prestige Moulding")
                unitPriceModContainer.SetPriceModValue("Prestige Moulding", curval)
                AddPricingHistory("Prestige Moulding", curval, counter_UnitPerWin, -1, CType(-1, SubUnitTypes), -1, "x", 73254, mult_val, False)
            End If
            ' Base product types 36, 31 and 28 double the price again, 37 triples it and 38
            ' quadruples it. One base type is compared against different values, so at most one of
            ' these multipliers applies. They run whether or not a moulding lookup happened,
            ' scaling whatever the modifier holds. Example: 50 with both sides and base type 37
            ' gives 50 × 2 × 3 = 300.
            bValid = oWinInf.iBasePType = CType(36, ProductTypes)
            If bValid = False Then
                bValid = oWinInf.iBasePType = CType(31, ProductTypes)
            End If
            If bValid = False Then
                bValid = oWinInf.iBasePType = CType(28, ProductTypes)
            End If
            If bValid = True Then
                curval = 0 'reset so price mod doesn't get added twice
                curval += 2
                mult_val = curval
                curval *= unitPriceModContainer.GetPriceModValue("Prestige Moulding")
                unitPriceModContainer.SetPriceModValue("Prestige Moulding", curval)
                AddPricingHistory("Prestige Moulding", curval, counter_UnitPerWin, -1, CType(-1, SubUnitTypes), -1, "x", 73255, mult_val, False)
            End If
            bValid = oWinInf.iBasePType = CType(37, ProductTypes)
            If bValid = True Then
                curval = 0 'reset so price mod doesn't get added twice
                curval += 3
                mult_val = curval
                curval *= unitPriceModContainer.GetPriceModValue("Prestige Moulding")
                unitPriceModContainer.SetPriceModValue("Prestige Moulding", curval)
                AddPricingHistory("Prestige Moulding", curval, counter_UnitPerWin, -1, CType(-1, SubUnitTypes), -1, "x", 73256, mult_val, False)
            End If
            bValid = oWinInf.iBasePType = CType(38, ProductTypes)
            If bValid = True Then
                curval = 0 'reset so price mod doesn't get added twice
                curval += 4
                mult_val = curval
                curval *= unitPriceModContainer.GetPriceModValue("Prestige Moulding")
                unitPriceModContainer.SetPriceModValue("Prestige Moulding", curval)
                AddPricingHistory("Prestige Moulding", curval, counter_UnitPerWin, -1, CType(-1, SubUnitTypes), -1, "x", 73257, mult_val, False)
            End If
            ' Paint pricing goes to R73260 only when the paint question is visible and its answer
            ' is neither "Unanswered" nor "No".
            bValid = oWinInf.QV42_ColorFinish_PaintAnswer <> "Unanswered" AndAlso IsVisible(oWinInf.Q42_ColorFinish_Paint)
            bValid = bValid AndAlso oWinInf.QV42_ColorFinish_PaintAnswer <> "No" AndAlso IsVisible(oWinInf.Q42_ColorFinish_Paint)
            If bValid = True Then
                GeneratePriceMods_PB1_R73260(wrapProps, dO_WindowSetInfo, oWinInf, dO_GrilleApplicationInfo, unitPriceModContainer, counter_UnitPerWin)
            End If
            ' The slab material picks the hand-off: steel goes to R74077, and fiberglass goes to
            ' R74097 followed by R60385, in that order. One answer cannot match both.
            bValid = oWinInf.QV78_UnitType_SlabMaterialAnswer = "Steel" AndAlso IsVisible(oWinInf.Q78_UnitType_SlabMaterial)
            If bValid = True Then
                GeneratePriceMods_PB1_R74077(wrapProps, dO_WindowSetInfo, oWinInf, dO_GrilleApplicationInfo, unitPriceModContainer, counter_UnitPerWin)
            End If
            bValid = oWinInf.QV78_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso IsVisible(oWinInf.Q78_UnitType_SlabMaterial)
            If bValid = True Then
                GeneratePriceMods_PB1_R74097(wrapProps, dO_WindowSetInfo, oWinInf, dO_GrilleApplicationInfo, unitPriceModContainer, counter_UnitPerWin)
                GeneratePriceMods_PB1_R60385(wrapProps, dO_WindowSetInfo, oWinInf, dO_GrilleApplicationInfo, unitPriceModContainer, counter_UnitPerWin)
            End If
        Next counter_UnitPerWin

        ' Second first-unit-only rule: a Mastergrain frame on the first unit runs R76982 once,
        ' again with the first window set and the first grille application info.
        oWinInf = lWinInfos(0)
        dO_GrilleApplicationInfo = lGaInfos(0)
        dO_WindowSetInfo = lWsInfos(0)
        bValid = oWinInf.QV139_UnitType_MastergrainFrameAnswer = "Mastergrain Frame" AndAlso IsVisible(oWinInf.Q139_UnitType_MastergrainFrame)
        If bValid = True Then
            GeneratePriceMods_PB1_R76982(wrapProps, dO_WindowSetInfo, oWinInf, dO_GrilleApplicationInfo)
        End If

        ' Third pass covers grille pricing for each type 1 sub-unit, then the modular sidelite
        ' charge for each unit.
        For counter_UnitPerWin = 0 To m_Common.Windows.Count - 1
            unitPriceModContainer = m_lUnitPriceMods(counter_UnitPerWin)
            oWinInf = lWinInfos(counter_UnitPerWin)
            dO_GrilleApplicationInfo = lGaInfos(counter_UnitPerWin)
            For counter_WindowInWinSet = 0 To m_lWindowsetPriceMods.Count - 1
                If lWsInfos(counter_WindowInWinSet).windowSet.Windows.Contains(oWinInf.oWindow) = True Then
                    dO_WindowSetInfo = lWsInfos(counter_WindowInWinSet)
                    Exit For
                End If
            Next counter_WindowInWinSet
            ' Walks this unit's type 1 sub-unit containers. Every grille step inside writes to the
            ' sub-unit's own Grille Price and logs the sub-unit index with type 1.
            For counter_MullKitComp = 0 To unitPriceModContainer.lSubUnits(CType(1, SubUnitTypes)).Count - 1
                priceModContainer_MullKitComp = unitPriceModContainer.lSubUnits(CType(1, SubUnitTypes))(counter_MullKitComp)
                ' Glass info is paired with the sub-unit by position, so lGlassInfos for this unit
                ' needs at least as many entries as the unit has type 1 sub-units. Its cached
                ' custom conditions belong to that glass, not to the unit.
                Dim dO_GlassInfo As GlassInfo_PB1 = lGlassInfos(counter_UnitPerWin)(counter_MullKitComp)
                ' Any non-zero iGAI starts Grille Price from the white rectangular table keyed by
                ' iGAI, using "=". With iGAI 0, this step and the paint upcharge are both skipped.
                bValid = (Not dO_GrilleApplicationInfo.iGAI = 0)
                If bValid = True Then
                    sLookupValue = dO_GrilleApplicationInfo.iGAI
                    sLookupValue2 = String.Empty
                    sLookupTableName = "Grille  White Rectangular Pricing"
                    curval = DataAccess.LookupPricingAttr(sLookupTableName, "0", sLookupValue, sLookupValue2, m_iPriceBookID)
                    mult_val = curval
                    priceModContainer_MullKitComp.SetPriceModValue("Grille Price", curval)
                    AddPricingHistory("Grille Price", curval, counter_UnitPerWin, counter_MullKitComp, CType(1, SubUnitTypes), -1, "=", 15155, mult_val, False)
                End If
                ' iGAI 2 combined with the IsClientIDM2525 condition overrides the looked-up price
                ' with a flat 4.7. The condition is computed on the sub-unit container and cached
                ' on the glass info.
                bValid = dO_GrilleApplicationInfo.iGAI = 2
                If bValid = True Then
                    If dO_GlassInfo.CFNotSet_IsClientIDM2525 Then
                        dO_GlassInfo.CF_IsClientIDM2525 = CustomCondition("IsClientIDM2525", New CustomPricingConditionParam(priceModContainer_MullKitComp, m_iPriceBookID))
                        dO_GlassInfo.CFNotSet_IsClientIDM2525 = False
                    End If
                    bValid = dO_GlassInfo.CF_IsClientIDM2525
                End If
                If bValid = True Then
                    curval = 0 'reset so price mod doesn't get added twice
                    ' 4.7F is a Single literal, matching the Single type of curval.
                    curval += 4.7F
                    mult_val = curval
                    priceModContainer_MullKitComp.SetPriceModValue("Grille Price", curval)
                    AddPricingHistory("Grille Price", curval, counter_UnitPerWin, counter_MullKitComp, CType(1, SubUnitTypes), -1, "=", 58488, mult_val, False)
                End If
                ' A flat 4 applies to unpainted grilles whose colour text contains "White" in any
                ' letter case, with iGAI 1 or 2 and the typical-pattern condition. IsNullOrEmpty
                ' is tested first, so IndexOf is never reached on Nothing. This step runs after
                ' the 4.7 step, so a sub-unit meeting both ends at 4.
                bValid = dO_GrilleApplicationInfo.QV145_ga_PaintGrillesAnswer = "No"
                bValid = bValid AndAlso Not (String.IsNullOrEmpty(dO_GrilleApplicationInfo.QV134_ga_GrilleColorAnswer)) AndAlso dO_GrilleApplicationInfo.QV134_ga_GrilleColorAnswer.IndexOf("White", System.StringComparison.InvariantCultureIgnoreCase) >= 0
                bValid = bValid AndAlso dO_GrilleApplicationInfo.iGAI = 1
                If bValid = True Then
                    If dO_GlassInfo.CFNotSet_IsTypicalGrillePattern Then
                        dO_GlassInfo.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(priceModContainer_MullKitComp, m_iPriceBookID))
                        dO_GlassInfo.CFNotSet_IsTypicalGrillePattern = False
                    End If
                    bValid = dO_GlassInfo.CF_IsTypicalGrillePattern
                End If
                If bValid = False Then
                    bValid = dO_GrilleApplicationInfo.QV145_ga_PaintGrillesAnswer = "No"
                    bValid = bValid AndAlso Not (String.IsNullOrEmpty(dO_GrilleApplicationInfo.QV134_ga_GrilleColorAnswer)) AndAlso dO_GrilleApplicationInfo.QV134_ga_GrilleColorAnswer.IndexOf("White", System.StringComparison.InvariantCultureIgnoreCase) >= 0
                    bValid = bValid AndAlso dO_GrilleApplicationInfo.iGAI = 2
                    If bValid = True Then
                        If dO_GlassInfo.CFNotSet_IsTypicalGrillePattern Then
                            dO_GlassInfo.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(priceModContainer_MullKitComp, m_iPriceBookID))
                            dO_GlassInfo.CFNotSet_IsTypicalGrillePattern = False
                        End If
                        bValid = dO_GlassInfo.CF_IsTypicalGrillePattern
                    End If
                End If
                If bValid = True Then
                    curval = 0 'reset so price mod doesn't get added twice
                    curval += 4
                    mult_val = curval
                    priceModContainer_MullKitComp.SetPriceModValue("Grille Price", curval)
                    AddPricingHistory("Grille Price", curval, counter_UnitPerWin, counter_MullKitComp, CType(1, SubUnitTypes), -1, "=", 57178, mult_val, False)
                End If
                ' iGAI 6 or 7 replaces the price with the SDL table value, keyed by iGAI and the
                ' spacer-bar answer. Because these are "=" steps, the last matching rule before
                ' the multiplier sets the base price.
                bValid = dO_GrilleApplicationInfo.iGAI = 6
                If bValid = False Then
                    bValid = dO_GrilleApplicationInfo.iGAI = 7
                End If
                If bValid = True Then
                    sLookupValue = dO_GrilleApplicationInfo.iGAI
                    sLookupValue2 = dO_GrilleApplicationInfo.QV146_ga_SpacerBarIncludedAnswer
                    sLookupTableName = "SDL"
                    curval = DataAccess.LookupPricingAttr(sLookupTableName, "0", sLookupValue, sLookupValue2, m_iPriceBookID)
                    mult_val = curval
                    priceModContainer_MullKitComp.SetPriceModValue("Grille Price", curval)
                    AddPricingHistory("Grille Price", curval, counter_UnitPerWin, counter_MullKitComp, CType(1, SubUnitTypes), -1, "=", 62907, mult_val, False)
                End If
                ' Painted grilles add an upcharge from the paint table, keyed by iGAI and the
                ' painted-configuration answer, to the base price chosen above. mult_val logs the
                ' upcharge alone.
                bValid = dO_GrilleApplicationInfo.QV145_ga_PaintGrillesAnswer = "Yes" AndAlso IsVisible(dO_GrilleApplicationInfo.Q145_ga_PaintGrilles)
                bValid = bValid AndAlso dO_GrilleApplicationInfo.iGAI <> 0
                If bValid = True Then
                    sLookupValue = dO_GrilleApplicationInfo.iGAI
                    sLookupValue2 = dO_GrilleApplicationInfo.QV147_ga_PaintedgrillconfigurationAnswer
                    sLookupTableName = "Grille Paint Upcharge Rectangular"
                    curval = DataAccess.LookupPricingAttr(sLookupTableName, "0", sLookupValue, sLookupValue2, m_iPriceBookID)
                    mult_val = curval
                    curval += priceModContainer_MullKitComp.GetPriceModValue("Grille Price")
                    priceModContainer_MullKitComp.SetPriceModValue("Grille Price", curval)
                    AddPricingHistory("Grille Price", curval, counter_UnitPerWin, counter_MullKitComp, CType(1, SubUnitTypes), -1, "+", 34227, mult_val, False)
                End If
                ' This step always runs and multiplies the per-lite price by
                ' GetNumberOfLitesRectangle for the sub-unit's unit and glass. Example: a base of
                ' 4 plus a 1.5 upcharge is 5.5, and 6 lites give 33.
                bValid = True
                If bValid = True Then
                    curval = GetNumberOfLitesRectangle(priceModContainer_MullKitComp.ContainingUnit, priceModContainer_MullKitComp.ContainingGlass)
                    mult_val = curval
                    curval *= priceModContainer_MullKitComp.GetPriceModValue("Grille Price")
                    priceModContainer_MullKitComp.SetPriceModValue("Grille Price", curval)
                    AddPricingHistory("Grille Price", curval, counter_UnitPerWin, counter_MullKitComp, CType(1, SubUnitTypes), -1, "x", 15160, mult_val, False)
                End If
                ' A sunburst pattern (iGPI 10 with iGAI not 4) replaces the lite-multiplied price
                ' outright with a table value. Units whose glass type is not 39 use the door table
                ' and door glass size, and type 39 uses the sidelite table and sidelite glass
                ' size, so only one of the two runs.
                bValid = dO_GlassInfo.iPType <> CType(39, ProductTypes) AndAlso dO_GrilleApplicationInfo.iGAI <> 4
                bValid = bValid AndAlso dO_GlassInfo.iGPI = 10
                If bValid = True Then
                    ' Composite keys join two values with "||". Example: glass-type answer G with
                    ' iGPI 10 gives "G||10", and iGAI 1 with size answer S gives "1||S".
                    sLookupValue = dO_GrilleApplicationInfo.QV148_ga_GlassTypeAnswer & "||" & dO_GlassInfo.iGPI
                    sLookupValue2 = dO_GrilleApplicationInfo.iGAI & "||" & dO_GlassInfo.QV132_DoorPanel_GlassSizeAnswer
                    sLookupTableName = "Grilles- Sunburst"
                    curval = DataAccess.LookupPricingAttr(sLookupTableName, "0", sLookupValue, sLookupValue2, m_iPriceBookID)
                    mult_val = curval
                    priceModContainer_MullKitComp.SetPriceModValue("Grille Price", curval)
                    AddPricingHistory("Grille Price", curval, counter_UnitPerWin, counter_MullKitComp, CType(1, SubUnitTypes), -1, "=", 34229, mult_val, False)
                End If
                bValid = dO_GlassInfo.iPType = CType(39, ProductTypes) AndAlso dO_GrilleApplicationInfo.iGAI <> 4
                bValid = bValid AndAlso dO_GlassInfo.iGPI = 10
                If bValid = True Then
                    sLookupValue = dO_GrilleApplicationInfo.QV148_ga_GlassTypeAnswer & "||" & dO_GlassInfo.iGPI
                    sLookupValue2 = dO_GrilleApplicationInfo.iGAI & "||" & dO_GlassInfo.QV150_SidelitePanel_SideliteGlassSizeAnswer
                    sLookupTableName = "Grilles- Sunburst Sidelite"
                    curval = DataAccess.LookupPricingAttr(sLookupTableName, "0", sLookupValue, sLookupValue2, m_iPriceBookID)
                    mult_val = curval
                    priceModContainer_MullKitComp.SetPriceModValue("Grille Price", curval)
                    AddPricingHistory("Grille Price", curval, counter_UnitPerWin, counter_MullKitComp, CType(1, SubUnitTypes), -1, "=", 34231, mult_val, False)
                End If
                ' With iGAI 4 and iGPI 10, the slim-lines tables apply instead, again split into
                ' sidelite (type 39) and door. Here the glass type is paired with the grille
                ' colour, and iGPI with the sidelite glass size.
                bValid = dO_GlassInfo.iPType = CType(39, ProductTypes) AndAlso dO_GrilleApplicationInfo.iGAI = 4
                bValid = bValid AndAlso dO_GlassInfo.iGPI = 10
                If bValid = True Then
                    sLookupValue = dO_GrilleApplicationInfo.QV148_ga_GlassTypeAnswer & "||" & dO_GrilleApplicationInfo.QV134_ga_GrilleColorAnswer
                    sLookupValue2 = dO_GlassInfo.iGPI & "||" & dO_GlassInfo.QV150_SidelitePanel_SideliteGlassSizeAnswer
                    sLookupTableName = "Grilles- Slim-Lines Sidelite"
                    curval = DataAccess.LookupPricingAttr(sLookupTableName, "0", sLookupValue, sLookupValue2, m_iPriceBookID)
                    mult_val = curval
                    priceModContainer_MullKitComp.SetPriceModValue("Grille Price", curval)
                    AddPricingHistory("Grille Price", curval, counter_UnitPerWin, counter_MullKitComp, CType(1, SubUnitTypes), -1, "=", 34233, mult_val, False)
                End If
                bValid = dO_GlassInfo.iPType <> CType(39, ProductTypes) AndAlso dO_GrilleApplicationInfo.iGAI = 4
                bValid = bValid AndAlso dO_GlassInfo.iGPI = 10
                If bValid = True Then
                    ' The door slim-lines keys pair the glass type with the door glass size, and
                    ' iGPI with the grille colour. This is the reverse pairing of the sidelite
                    ' keys above.
                    sLookupValue = dO_GrilleApplicationInfo.QV148_ga_GlassTypeAnswer & "||" & dO_GlassInfo.QV132_DoorPanel_GlassSizeAnswer
                    sLookupValue2 = dO_GlassInfo.iGPI & "||" & dO_GrilleApplicationInfo.QV134_ga_GrilleColorAnswer
                    sLookupTableName = "Grilles- Slim-Lines"
                    curval = DataAccess.LookupPricingAttr(sLookupTableName, "0", sLookupValue, sLookupValue2, m_iPriceBookID)
                    mult_val = curval
                    priceModContainer_MullKitComp.SetPriceModValue("Grille Price", curval)
                    AddPricingHistory("Grille Price", curval, counter_UnitPerWin, counter_MullKitComp, CType(1, SubUnitTypes), -1, "=", 34235, mult_val, False)
                End If
                ' For non-type-39 glass with iGPI 10, the unit's Lite Price is subtracted from the
                ' sub-unit's Grille Price, and mult_val logs the amount subtracted. Example: a
                ' grille price of 120 and a lite price of 45 leave 75.
                bValid = dO_GlassInfo.iPType <> CType(39, ProductTypes) AndAlso dO_GlassInfo.iGPI = 10
                If bValid = True Then
                    ' Lite Price is read from the unit container, not the sub-unit, so every
                    ' matching sub-unit of the unit subtracts the same amount.
                    curval = unitPriceModContainer.GetPriceModValue("Lite Price")
                    mult_val = curval
                    curval = priceModContainer_MullKitComp.GetPriceModValue("Grille Price") - curval
                    priceModContainer_MullKitComp.SetPriceModValue("Grille Price", curval)
                    AddPricingHistory("Grille Price", curval, counter_UnitPerWin, counter_MullKitComp, CType(1, SubUnitTypes), -1, "-", 34238, mult_val, False)
                End If
                ' There are four alternatives: commodity door or promo plus, each with a 1 1/4" or
                ' 1 1/2" frame. All also require standard complete line glass, a double sealed
                ' unit, iGPI 1 and the typical-pattern condition. The doubled quote inside each
                ' literal is a single inch mark in the string.
                bValid = dO_GlassInfo.QV127_UnitType_CommodityDoorAnswer = "Commodity Door" AndAlso IsVisible(dO_GlassInfo.Q127_UnitType_CommodityDoor)
                bValid = bValid AndAlso dO_GlassInfo.QV152_Frame_FrameThicknessAnswer = "1 1/4""" AndAlso IsVisible(dO_GlassInfo.Q152_Frame_FrameThickness)
                bValid = bValid AndAlso dO_GlassInfo.QV129_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso IsVisible(dO_GlassInfo.Q129_DoorPanel_DoorGlassFamily)
                bValid = bValid AndAlso dO_GlassInfo.QV130_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso IsVisible(dO_GlassInfo.Q130_DoorPanel_StandardGlazingMethod)
                bValid = bValid AndAlso dO_GlassInfo.iGPI = 1
                If bValid = True Then
                    If dO_GlassInfo.CFNotSet_IsTypicalGrillePattern Then
                        dO_GlassInfo.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(priceModContainer_MullKitComp, m_iPriceBookID))
                        dO_GlassInfo.CFNotSet_IsTypicalGrillePattern = False
                    End If
                    bValid = dO_GlassInfo.CF_IsTypicalGrillePattern
                End If
                If bValid = False Then
                    bValid = dO_GlassInfo.QV127_UnitType_CommodityDoorAnswer = "Commodity Door" AndAlso IsVisible(dO_GlassInfo.Q127_UnitType_CommodityDoor)
                    bValid = bValid AndAlso dO_GlassInfo.QV152_Frame_FrameThicknessAnswer = "1 1/2""" AndAlso IsVisible(dO_GlassInfo.Q152_Frame_FrameThickness)
                    bValid = bValid AndAlso dO_GlassInfo.QV129_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso IsVisible(dO_GlassInfo.Q129_DoorPanel_DoorGlassFamily)
                    bValid = bValid AndAlso dO_GlassInfo.QV130_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso IsVisible(dO_GlassInfo.Q130_DoorPanel_StandardGlazingMethod)
                    bValid = bValid AndAlso dO_GlassInfo.iGPI = 1
                    If bValid = True Then
                        If dO_GlassInfo.CFNotSet_IsTypicalGrillePattern Then
                            dO_GlassInfo.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(priceModContainer_MullKitComp, m_iPriceBookID))
                            dO_GlassInfo.CFNotSet_IsTypicalGrillePattern = False
                        End If
                        bValid = dO_GlassInfo.CF_IsTypicalGrillePattern
                    End If
                End If
                If bValid = False Then
                    bValid = dO_GlassInfo.QV127_UnitType_CommodityDoorAnswer = "Promo Plus" AndAlso IsVisible(dO_GlassInfo.Q127_UnitType_CommodityDoor)
                    bValid = bValid AndAlso dO_GlassInfo.QV152_Frame_FrameThicknessAnswer = "1 1/4""" AndAlso IsVisible(dO_GlassInfo.Q152_Frame_FrameThickness)
                    bValid = bValid AndAlso dO_GlassInfo.QV129_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso IsVisible(dO_GlassInfo.Q129_DoorPanel_DoorGlassFamily)
                    bValid = bValid AndAlso dO_GlassInfo.QV130_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso IsVisible(dO_GlassInfo.Q130_DoorPanel_StandardGlazingMethod)
                    bValid = bValid AndAlso dO_GlassInfo.iGPI = 1
                    If bValid = True Then
                        If dO_GlassInfo.CFNotSet_IsTypicalGrillePattern Then
                            dO_GlassInfo.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(priceModContainer_MullKitComp, m_iPriceBookID))
                            dO_GlassInfo.CFNotSet_IsTypicalGrillePattern = False
                        End If
                        bValid = dO_GlassInfo.CF_IsTypicalGrillePattern
                    End If
                End If
                If bValid = False Then
                    bValid = dO_GlassInfo.QV127_UnitType_CommodityDoorAnswer = "Promo Plus" AndAlso IsVisible(dO_GlassInfo.Q127_UnitType_CommodityDoor)
                    bValid = bValid AndAlso dO_GlassInfo.QV152_Frame_FrameThicknessAnswer = "1 1/2""" AndAlso IsVisible(dO_GlassInfo.Q152_Frame_FrameThickness)
                    bValid = bValid AndAlso dO_GlassInfo.QV129_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso IsVisible(dO_GlassInfo.Q129_DoorPanel_DoorGlassFamily)
                    bValid = bValid AndAlso dO_GlassInfo.QV130_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso IsVisible(dO_GlassInfo.Q130_DoorPanel_StandardGlazingMethod)
                    bValid = bValid AndAlso dO_GlassInfo.iGPI = 1
                    If bValid = True Then
                        If dO_GlassInfo.CFNotSet_IsTypicalGrillePattern Then
                            dO_GlassInfo.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(priceModContainer_MullKitComp, m_iPriceBookID))
                            dO_GlassInfo.CFNotSet_IsTypicalGrillePattern = False
                        End If
                        bValid = dO_GlassInfo.CF_IsTypicalGrillePattern
                    End If
                End If
                ' A match hands the sub-unit to R61278 with its container, glass info and index,
                ' along with the current unit's info, container and index.
                If bValid = True Then
                    Me.GeneratePriceMods_PB1_R61278(wrapProps, dO_WindowSetInfo, oWinInf, dO_GrilleApplicationInfo, unitPriceModContainer, counter_UnitPerWin, priceModContainer_MullKitComp, dO_GlassInfo, counter_MullKitComp)
                End If
            Next counter_MullKitComp
            ' A product type 39 unit built box-to-box modular with an assembled sidelite has its
            ' Modular Sidelite set to 105 with "=". Unlike most conditions here, these two answers
            ' are compared without IsVisible.
            bValid = oWinInf.iPType = CType(39, ProductTypes) AndAlso oWinInf.QV120_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular"
            bValid = bValid AndAlso oWinInf.QV153_UnitType_AssembledSideliteAnswer = "Assembled Sidelite"
            If bValid = True Then
                curval = 0 'reset so price mod doesn't get added twice
                curval += 105
                mult_val = curval
                unitPriceModContainer.SetPriceModValue("Modular Sidelite", curval)
                AddPricingHistory("Modular Sidelite", curval, counter_UnitPerWin, -1, CType(-1, SubUnitTypes), -1, "=", 9073, mult_val, False)
            End If
        Next counter_UnitPerWin

    End Sub

End Class
