' Prices one door or window unit by running a fixed sequence of pricing rules against the unit's
' answers in winProps and writing each resulting modifier into the shared PriceModContainer, with
' a matching AddPricingHistory entry. The amounts come from several sources: DataAccess table
' lookups keyed by code, product types and m_iPriceBookID, fixed constants, CustomValue results,
' or factors that multiply modifiers set by earlier rules. Some rules hand off to other
' GeneratePriceMods routines with the same arguments. Order matters throughout, because a later
' SetPriceModValue on the same key replaces the earlier value and the multiplier rules read what
' earlier rules stored. CustomCondition results are cached on winProps through CFNotSet flags, so
' each condition is evaluated at most once per unit across these rules.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Returns nothing; its results are the values left in winPMC, the history rows tagged with
    ''' iUnit, and the custom-condition cache fields on winProps. wrapProps, wsProps and gaProps are
    ''' not read here and are only passed on to the sub-rule routines. The DirectCast to
    ''' VSAPKLibrary requires the runtime object to be that type, or the lookups throw
    ''' InvalidCastException.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB8_R74806(ByVal wrapProps As WrapInfo_PB8, _
                                                                                                             ByVal wsProps As WindowSetInfo_PB8, _
                                                                                                             ByVal winProps As WindowInfo_PB8, _
                                                                                                             ByVal gaProps As GrilleAppInfo_PB8, _
                                                                                                             ByVal winPMC As PriceModContainer, _
                                                                                                             ByVal iUnit As Integer)
        'local variable(s) to pass to SQL function
        Dim dUnitPrice, dPriceMod As Single
        ' These locals are shared by every rule below, and each rule that uses them sets them
        ' again first, so a value left over from an earlier rule does not leak into a later
        ' lookup.
        Dim lBaseProductType As String = ""
        Dim lProductType As String = ""
        Dim strCode As String = ""
        Dim bCondition As Boolean

        'RULE: Security Package
        '-------------------------------
        If winProps.QV129_Hardware_Level40SecurityPackageAnswer = "Level 40 Security Package" Then

            'Set local variables for pricing variables
            lBaseProductType = winProps.iBasePType
            ' The security package lookup passes the unit's configured product type, so the table
            ' row must match base type, configured type and price book together.
            lProductType = winProps.iPConf
            strCode = "Level 40 Security Package"

            'Call SQL function to calculate unit price
            dUnitPrice = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(strCode, "0", lBaseProductType, lProductType, m_iPriceBookID)
            ' For "=" rules the history gets the same number twice, as the assigned value and as
            ' the modifier, because no earlier amount is involved.
            dPriceMod = dUnitPrice
            winPMC.SetPriceModValue("Level 40 Security Package", dUnitPrice)
            AddPricingHistory("Level 40 Security Package", dUnitPrice, iUnit, _
                            -1, , -1, "=", 71224, dPriceMod, False)

        End If

        'RULE: Custom Boring, Bore Requirementg, Level 40 Security Package
        '-------------------------------
        If winProps.QV50_Hardware_BoreRequirementsAnswer <> "Custom" AndAlso _
            IsVisible(winProps.Q50_Hardware_BoreRequirements) AndAlso _
            winProps.QV50_Hardware_BoreRequirementsAnswer <> "Unanswered" AndAlso _
            IsVisible(winProps.Q50_Hardware_BoreRequirements) AndAlso _
            winProps.QV129_Hardware_Level40SecurityPackageAnswer = "Level 40 Security Package" Then

            ' Stores an explicit zero for Deadbolt Boring when a standard, answered bore is
            ' combined with the security package, replacing any Deadbolt Boring value already in
            ' the container.
            dUnitPrice = 0
            dPriceMod = dUnitPrice
            winPMC.SetPriceModValue("Deadbolt Boring", dUnitPrice)
            AddPricingHistory("Deadbolt Boring", dUnitPrice, iUnit, _
                            -1, , -1, "=", 74901, dPriceMod, False)

        End If

        'RULE: FireRatedDoor
        '-------------------------------
        If winProps.QV130_UnitType_FireRatedDoorAnswer = "Yes" Then

            'Set local variables for pricing variables
            lBaseProductType = winProps.iBasePType
            ' Unlike the security package rule, this lookup passes an empty product type instead
            ' of iPConf, so only the code, base product type and price book distinguish the row.
            lProductType = String.Empty
            strCode = "Fire Rated"

            'Call SQL function to calculate unit price
            dUnitPrice = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(strCode, "0", lBaseProductType, lProductType, m_iPriceBookID)
            dPriceMod = dUnitPrice
            winPMC.SetPriceModValue("Fire Rated", dUnitPrice)
            AddPricingHistory("Fire Rated", dUnitPrice, iUnit, _
                            -1, , -1, "=", 71193, dPriceMod, False)

        End If

        'RULE: Non-Stock Slab Upcharge
        '-------------------------------
        bCondition = winProps.iPType <> ProductTypes.SL AndAlso _
            winProps.QV13_UnitType_OperationVentingAnswer <> "Direct Set Sidelite"
        ' The chain from here to the final If computes one OR of five clauses, testing each clause
        ' only if the ones before it failed. First clause: the unit is not an SL product, is not a
        ' direct set sidelite, and its slab is not stock.
        If bCondition Then
            ' The stock-slab check is only evaluated when the cheaper tests have passed, and its
            ' result is stored on winProps so other rules for this unit can reuse it without
            ' evaluating it again.
            If winProps.CFNotSet_IsSlabStock2015 Then
                winProps.CF_IsSlabStock2015 = CustomCondition("IsSlabStock2015", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabStock2015 = False
            End If
            bCondition = Not winProps.CF_IsSlabStock2015
        End If
        ' Second clause: any of the three multipoint-lock hardware answers qualifies by itself.
        If Not bCondition Then
            bCondition = winProps.QV36_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed" OrElse _
               winProps.QV36_Hardware_HardwareTypeAnswer = "Multipoint Lock Installed (Active Only)" OrElse _
               winProps.QV36_Hardware_HardwareTypeAnswer = "MP Active / Dummy Handleset Semi-Active"
        End If
        If Not bCondition Then
            ' Third clause: door closer prep counts only if the slab is not a 42 call width slab.
            ' That condition is cached in the same way and is shared with the next two clauses and
            ' the 42in rule further down.
            bCondition = winProps.QV59_Hardware_SlabPrepforDoorCloserPanicBarAnswer = "Prep to Recieve Door Closer"
            If bCondition Then
                If winProps.CFNotSet_IsSlabCallWidth42 Then
                    winProps.CF_IsSlabCallWidth42 = CustomCondition("IsSlabCallWidth42", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth42 = False
                End If
                bCondition = Not winProps.CF_IsSlabCallWidth42
            End If
        End If
        If Not bCondition Then
            ' Fourth clause, the same as the third but for panic bar prep.
            bCondition = winProps.QV59_Hardware_SlabPrepforDoorCloserPanicBarAnswer = "Prep to Recieve Panic Bar"
            If bCondition Then
                If winProps.CFNotSet_IsSlabCallWidth42 Then
                    winProps.CF_IsSlabCallWidth42 = CustomCondition("IsSlabCallWidth42", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth42 = False
                End If
                bCondition = Not winProps.CF_IsSlabCallWidth42
            End If
        End If
        If Not bCondition Then
            ' Fifth clause, for the combined closer and panic bar prep, again excluding 42 call
            ' width slabs.
            bCondition = winProps.QV59_Hardware_SlabPrepforDoorCloserPanicBarAnswer = "Prep to Recieve Door Closer and Panic Bar"
            If bCondition Then
                If winProps.CFNotSet_IsSlabCallWidth42 Then
                    winProps.CF_IsSlabCallWidth42 = CustomCondition("IsSlabCallWidth42", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsSlabCallWidth42 = False
                End If
                bCondition = Not winProps.CF_IsSlabCallWidth42
            End If
        End If
        If Not bCondition Then
            ' Last clause: a fire rated door qualifies even when every earlier clause failed. For
            ' example, an SL unit with no multipoint lock and no prep, but fire rated "Yes", still
            ' gets 169.
            bCondition = winProps.QV130_UnitType_FireRatedDoorAnswer = "Yes"
        End If
        If bCondition Then

            ' The upcharge is a fixed 169 set with "=", so it replaces any value rather than
            ' adding to it.
            dUnitPrice = 0

            'for rules that increment or decrement
            dUnitPrice += 169

            dPriceMod = dUnitPrice
            winPMC.SetPriceModValue("Non-Stock Slab Upcharge", dUnitPrice)
            AddPricingHistory("Non-Stock Slab Upcharge", dUnitPrice, iUnit, _
                            -1, , -1, "=", 71260, dPriceMod, False)


        End If

        'RULE: Non-Stock Slab Upcharge
        '-------------------------------
        If winProps.iPType = ProductTypes.SB AndAlso _
            winProps.DV131_FrameWidthValue < 25 AndAlso _
            IsVisible(winProps.D131_FrameWidthFree) AndAlso _
            winProps.QV9_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer = "Cut Slab" AndAlso _
        IsVisible(winProps.Q9_SidelitePanel_SideliteCustomSlabMadeToOrder) Then

            ' Runs after the rule above and writes the same key, so an SB sidelite narrower than
            ' 25 with a visible "Cut Slab" answer ends up at 0 even if the previous rule stored
            ' 169.
            dUnitPrice = 0

            dPriceMod = dUnitPrice
            winPMC.SetPriceModValue("Non-Stock Slab Upcharge", dUnitPrice)
            AddPricingHistory("Non-Stock Slab Upcharge", dUnitPrice, iUnit, _
                            -1, , -1, "=", 71262, dPriceMod, False)

        End If

        'RULE: Slab Style Upcharge
        '-------------------------------
        If True Then

            'Set local variables for pricing variables
            dUnitPrice = CustomValue("GetSteelSlabStyleUpcharge", New CustomPricingValueParam(winPMC, m_iPriceBookID))
            ' The condition is always true, so Slab Style Upcharge is always set from the custom
            ' value first, and the executive panel rule below can then replace it.
            dPriceMod = dUnitPrice
            winPMC.SetPriceModValue("Slab Style Upcharge", dUnitPrice)
            AddPricingHistory("Slab Style Upcharge", dUnitPrice, iUnit, _
                            -1, , -1, "=", 86970, dPriceMod, False)

        End If

        'RULE: Executive Panel Door Slab Upcharge
        '-------------------------------
        If winProps.iPType <> ProductTypes.SB AndAlso _
        winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "95 2-Panel 48 XE Slab" AndAlso _
        IsVisible(winProps.Q32_DoorPanel_SteelSlabStyle) OrElse _
            winProps.iPType = ProductTypes.SB AndAlso _
        winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "95 2-Panel 48 XE Slab" AndAlso _
        IsVisible(winProps.Q33_SidelitePanel_SteelSideliteStyle) Then

            ' AndAlso binds tighter than OrElse, so the condition reads as (non-SB with the door
            ' style visible and selected) or (SB with the sidelite style visible and selected).
            ' Either case replaces the custom slab style value with a fixed 221.
            dUnitPrice = 0

            'for rules that increment or decrement
            dUnitPrice += 221

            dPriceMod = dUnitPrice
            winPMC.SetPriceModValue("Slab Style Upcharge", dUnitPrice)
            AddPricingHistory("Slab Style Upcharge", dUnitPrice, iUnit, _
                            -1, , -1, "=", 86837, dPriceMod, False)

        End If


        'RULE: Executive Panel Door Slab Upcharge Multiplier for 1x3, 1x4, and 1x5 door panels
        '-------------------------------
        If winProps.iBasePType = ProductTypes.X13 OrElse _
           winProps.iBasePType = ProductTypes.X14 OrElse _
            winProps.iBasePType = ProductTypes.X15 Then

            ' For base types X13, X14 and X15, both upcharges are doubled. dPriceMod keeps the
            ' factor 2 for the history row, while dUnitPrice becomes the product; for example, 169
            ' becomes 338, and is logged with operator "x".
            dUnitPrice = 0

            'for rules that increment or decrement
            dUnitPrice += 2

            dPriceMod = dUnitPrice
            dUnitPrice *= winPMC.GetPriceModValue("Non-Stock Slab Upcharge")
            winPMC.SetPriceModValue("Non-Stock Slab Upcharge", dUnitPrice)
            AddPricingHistory("Non-Stock Slab Upcharge", dUnitPrice, iUnit, _
                            -1, , -1, "x", 74875, dPriceMod, False)

            ' Same factor applied to Slab Style Upcharge. For example, an executive panel value of
            ' 221 becomes 442.
            dUnitPrice = 0

            'for rules that increment or decrement
            dUnitPrice += 2

            dPriceMod = dUnitPrice
            dUnitPrice *= winPMC.GetPriceModValue("Slab Style Upcharge")
            winPMC.SetPriceModValue("Slab Style Upcharge", dUnitPrice)
            AddPricingHistory("Slab Style Upcharge", dUnitPrice, iUnit, _
                            -1, , -1, "x", 86839, dPriceMod, False)

        End If

        'RULE: Executive Panel Door Slab Upcharge Multiplier for 2x3 door panels
        '-------------------------------
        If winProps.iBasePType = ProductTypes.DS_3068 Then

            ' The 2x3 base type uses a factor of 3, so 169 becomes 507 and 221 becomes 663. This
            ' runs after the fixed-amount rules, so it scales whatever they left in the container.
            dUnitPrice = 0

            'for rules that increment or decrement
            dUnitPrice += 3

            dPriceMod = dUnitPrice
            dUnitPrice *= winPMC.GetPriceModValue("Non-Stock Slab Upcharge")
            winPMC.SetPriceModValue("Non-Stock Slab Upcharge", dUnitPrice)
            AddPricingHistory("Non-Stock Slab Upcharge", dUnitPrice, iUnit, _
                            -1, , -1, "x", 74876, dPriceMod, False)

            ' Triples Slab Style Upcharge the same way, logging 3 as the modifier.
            dUnitPrice = 0

            'for rules that increment or decrement
            dUnitPrice += 3

            dPriceMod = dUnitPrice
            dUnitPrice *= winPMC.GetPriceModValue("Slab Style Upcharge")
            winPMC.SetPriceModValue("Slab Style Upcharge", dUnitPrice)
            AddPricingHistory("Slab Style Upcharge", dUnitPrice, iUnit, _
                            -1, , -1, "x", 86840, dPriceMod, False)

        End If

        'RULE: Executive Panel Door Slab Upcharge Multiplier for 2x4 door panels
        '-------------------------------
        If winProps.iBasePType = ProductTypes.DS_3668 Then

            ' The 2x4 base type uses a factor of 4, so 169 becomes 676.
            dUnitPrice = 0

            'for rules that increment or decrement
            dUnitPrice += 4

            dPriceMod = dUnitPrice
            dUnitPrice *= winPMC.GetPriceModValue("Non-Stock Slab Upcharge")
            winPMC.SetPriceModValue("Non-Stock Slab Upcharge", dUnitPrice)
            AddPricingHistory("Non-Stock Slab Upcharge", dUnitPrice, iUnit, _
                            -1, , -1, "x", 74877, dPriceMod, False)

            ' Quadruples Slab Style Upcharge; for example, 221 becomes 884.
            dUnitPrice = 0

            'for rules that increment or decrement
            dUnitPrice += 4

            dPriceMod = dUnitPrice
            dUnitPrice *= winPMC.GetPriceModValue("Slab Style Upcharge")
            winPMC.SetPriceModValue("Slab Style Upcharge", dUnitPrice)
            AddPricingHistory("Slab Style Upcharge", dUnitPrice, iUnit, _
                            -1, , -1, "x", 86841, dPriceMod, False)

        End If

        'RULE: Non-Stock Slab Upcharge for 42' call width slabs
        '-------------------------------
        bCondition = winProps.DV1_FrameHeightValue > 83 AndAlso _
            IsVisible(winProps.D1_FrameHeightFree)
        ' The 42 call width condition is only checked for a visible frame height over 83. If an
        ' earlier clause already evaluated it, the cached value is used. An 83 height fails
        ' because the test is strictly greater.
        If bCondition Then
            If winProps.CFNotSet_IsSlabCallWidth42 Then
                winProps.CF_IsSlabCallWidth42 = CustomCondition("IsSlabCallWidth42", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsSlabCallWidth42 = False
            End If
            bCondition = winProps.CF_IsSlabCallWidth42
        End If
        If bCondition Then

            dUnitPrice = 0

            ' The 42in Slab Charge is a fixed 999999, assigned with "=", whenever both the height
            ' test and the call width condition hold.
            dUnitPrice += 999999

            dPriceMod = dUnitPrice
            winPMC.SetPriceModValue("42in Slab Charge", dUnitPrice)
            AddPricingHistory("42in Slab Charge", dUnitPrice, iUnit, _
                            -1, , -1, "=", 90604, dPriceMod, False)

        End If

        'RULE: Fiberglass Slab Material Classic Collection 2015
        '-------------------------------
        If winProps.QV75_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso _
               IsVisible(winProps.Q75_UnitType_SlabMaterial) Then

            ' The fiberglass sub-rules run after the multipliers above, so any upcharge they set
            ' or replace is not scaled by the 2, 3 or 4 factors.
            Call GeneratePriceMods_PB8_R70984(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)

        End If


        'RULE: IsSlabMouldStyleDynastie
        '-------------------------------
        If winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern" Then

            ' Only the door slab style answer is compared here; its visibility is not tested,
            ' unlike in the sidelite rule that follows.
            Call GeneratePriceMods_PB8_R71069(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        'RULE: IsSlabMouldStyleDynastie
        '-------------------------------
        If winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern" AndAlso _
        IsVisible(winProps.Q33_SidelitePanel_SteelSideliteStyle) Then

            ' A unit whose door and sidelite both use the Dynastie pattern runs both sub-rule
            ' routines, one after the other.
            Call GeneratePriceMods_PB8_R71070(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        'RULE: IsSlabMouldStyleExecutive
        '-------------------------------
        If winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Executive Panel" AndAlso _
           IsVisible(winProps.Q32_DoorPanel_SteelSlabStyle) OrElse _
           winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Executive Panel" AndAlso _
           IsVisible(winProps.Q33_SidelitePanel_SteelSideliteStyle) Then

            ' As above, AndAlso groups before OrElse, so a visible "Executive Panel" answer on
            ' either the door or the sidelite is enough to run this routine once.
            Call GeneratePriceMods_PB8_R71019(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        'RULE: IsSlabMouldStylePrestige
        '-------------------------------
        If winProps.QV138_DoorPanel_PrestigeMouldingStyleAnswer <> "None" AndAlso _
         IsVisible(winProps.Q138_DoorPanel_PrestigeMouldingStyle) AndAlso _
         winProps.QV138_DoorPanel_PrestigeMouldingStyleAnswer <> "Unanswered" AndAlso _
         IsVisible(winProps.Q138_DoorPanel_PrestigeMouldingStyle) OrElse _
         winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "Unanswered" AndAlso _
         IsVisible(winProps.Q139_SidelitePanel_SidelitePrestigeMouldingStyle) AndAlso _
         winProps.QV139_SidelitePanel_SidelitePrestigeMouldingStyleAnswer <> "None" AndAlso _
         IsVisible(winProps.Q139_SidelitePanel_SidelitePrestigeMouldingStyle) Then

            ' Each side must be visible and have an answer other than "None" or "Unanswered"; a
            ' qualifying door or sidelite answer triggers the prestige routine.
            Call GeneratePriceMods_PB8_R73245(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        'RULE: DecorativeShelf
        '-------------------------------
        If winProps.QV90_DoorPanel_DecorativeShelfAnswer = "Interior Decorative Shelf" OrElse _
            winProps.QV90_DoorPanel_DecorativeShelfAnswer = "Exterior And Interior Decorative Shelves" OrElse _
            winProps.QV90_DoorPanel_DecorativeShelfAnswer = "Exterior Decorative Shelf" Then

            ' Any of the three shelf answers sends control to the same routine, which presumably
            ' tells them apart itself.
            Call GeneratePriceMods_PB8_R73411(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        'RULE: Reinforcement Bar
        '-------------------------------
        If winProps.QV144_DoorPanel_ReinforcementBarAnswer = "Yes" AndAlso _
            IsVisible(winProps.Q144_DoorPanel_ReinforcementBar) Then

            ' Anti-Warp Reinforcing is a fixed 277 when the reinforcement bar is visible and
            ' answered "Yes".
            dUnitPrice = 0

            'for rules that increment or decrement
            dUnitPrice += 277

            dPriceMod = dUnitPrice
            winPMC.SetPriceModValue("Anti-Warp Reinforcing", dUnitPrice)
            AddPricingHistory("Anti-Warp Reinforcing", dUnitPrice, iUnit, _
                            -1, , -1, "=", 71101, dPriceMod, False)

        End If

        'RULE: Grill Diff FG List Price
        '-------------------------------
        If winProps.iPType = ProductTypes.X14 OrElse _
        winProps.iPType = ProductTypes.X13 OrElse _
        winProps.iPType = ProductTypes.X15 Then

            ' This rule and the two below test iPType rather than iBasePType, unlike the
            ' multiplier rules, so they pick the grille routine by the unit's own product type.
            Call GeneratePriceMods_PB8_R74808(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)

        End If


        'RULE: Fiberglass Grilles 2016
        '-------------------------------
        If winProps.iPType = ProductTypes.DS_3068 Then

            ' The DS_3068 product type has its own grille routine.
            Call GeneratePriceMods_PB8_R74810(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        'RULE: Fiberglass Grilles 2016
        '-------------------------------
        If winProps.iPType = ProductTypes.DS_3668 Then

            ' The DS_3668 product type has its own grille routine; if iPType matches none of these
            ' types, no grille pricing runs here.
            Call GeneratePriceMods_PB8_R74811(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

End Class
