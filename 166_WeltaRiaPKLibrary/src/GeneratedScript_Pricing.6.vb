' For every unit in m_Common.Windows, applies a fixed, ordered chain of price-book rules to that
' unit's PriceModContainer, using the configuration answers held on the matching WindowInfo_PB1.
' Each rule tests answers, product types, dimensions or cached custom conditions. It then sets
' ("="), adds to ("+"), subtracts from ("-") or multiplies ("x") one named price mod: "Dynastie
' Moulding", "42in Slab Charge", "Lite Price" or "Base Price". Operands come from constants,
' DataAccess.LookupPricingAttr or CustomValue, and every applied step is also passed to
' AddPricingHistory. Order carries meaning: a later "=" rule discards what earlier rules built,
' while "+" and "x" rules work on whatever value the mod holds at that moment.
Option Strict Off
Option Explicit On
Imports System
Imports System.Math
Imports WeltaRia.PKObjects
Imports WeltaRia
Imports WeltaRia.VSAPKLibrary
Imports ZALDETIA.VendorServices.ParadigmPlus.VSAObjects
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region " System Scripts "

#Region " PriceBook"

    ''' <summary>
    ''' Works purely by index: lWinInfos(i), lGaInfos(i) and m_lUnitPriceMods(i) are read for each i
    ''' up to m_Common.Windows.Count - 1, so those arrays must hold at least that many entries and
    ''' line up with the window order. The index i is also passed to every AddPricingHistory call
    ''' for the unit.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB1_S5(ByVal wrapProps As WrapInfo_PB1, ByVal lWsInfos() As WindowSetInfo_PB1,  ByVal lWinInfos() As WindowInfo_PB1, ByVal lGaInfos() As GrilleAppInfo_PB1, ByVal lGlassInfos()() As GlassInfo_PB1)

        ' In every rule, amount1 ends up as the value written back to the price mod, while amount2
        ' holds that rule's own operand (lookup result, constant, multiplier or discount). Both
        ' are passed to AddPricingHistory, so the history shows the operand next to the resulting
        ' total.
        Dim amount1, amount2 As Single
        Dim sProductFamily As String = ""
        Dim sSelection As String = ""
        Dim sRuleName As String = ""
        Dim gaInfo As GrilleAppInfo_PB1
        Dim bConditionMet As Boolean
        ' Receives the unit's container on each pass; every GetPriceModValue and SetPriceModValue
        ' below works on this one object, so all rules for a window accumulate in the same place.
        Dim mod1 As NonCS_Pricing.PriceModContainer
        Dim woInfo As WindowInfo_PB1 = Nothing
        Dim wsInfo As WindowSetInfo_PB1 = Nothing
        Dim i, n As Integer

        ' One full pass of every rule per window; nothing computed for one window is carried into
        ' the next window's price mods.
        For i = 0 To m_Common.Windows.Count - 1
            mod1 = m_lUnitPriceMods(i)
            woInfo = lWinInfos(i)
            gaInfo = lGaInfos(i)

            ' Takes the first window set whose Windows collection contains this unit's window and
            ' stops searching once found.
            For n = 0 To m_lWindowsetPriceMods.Count - 1
                If lWsInfos(n).windowSet.Windows.Contains(woInfo.oWindow) Then
                    wsInfo = lWsInfos(n)
                    Exit For
                End If
            Next n

            ' The chained If Not blocks OR together eight alternatives for the white Dynastie
            ' sidelite charge. Style must be "Dynastie Moulding Pattern", installation "Both
            ' Sides" or "Interior Only", and then either paint "No"/"Exterior" or interior
            ' "painted different colors" with slab "White #141" or "Primed". Example: Interior
            ' Only, paint "No" matches on the fifth test.
            bConditionMet = (woInfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern" AndAlso woInfo.QV48_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Both Sides" AndAlso woInfo.QV42_ColorFinish_PaintAnswer = "No")
            If Not (bConditionMet) Then
                bConditionMet = (woInfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern" AndAlso woInfo.QV48_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Both Sides" AndAlso woInfo.QV42_ColorFinish_PaintAnswer = "Exterior")
            End If
            If Not (bConditionMet) Then
                bConditionMet = (woInfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern" AndAlso woInfo.QV48_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Both Sides" AndAlso woInfo.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso woInfo.QV47_ColorFinish_InteriorSlabColorAnswer = "White #141")
            End If
            If Not (bConditionMet) Then
                bConditionMet = (woInfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern" AndAlso woInfo.QV48_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Both Sides" AndAlso woInfo.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso woInfo.QV47_ColorFinish_InteriorSlabColorAnswer = "Primed")
            End If
            If Not (bConditionMet) Then
                bConditionMet = (woInfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern" AndAlso woInfo.QV48_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Interior Only" AndAlso woInfo.QV42_ColorFinish_PaintAnswer = "No")
            End If
            If Not (bConditionMet) Then
                bConditionMet = (woInfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern" AndAlso woInfo.QV48_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Interior Only" AndAlso woInfo.QV42_ColorFinish_PaintAnswer = "Exterior")
            End If
            If Not (bConditionMet) Then
                bConditionMet = (woInfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern" AndAlso woInfo.QV48_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Interior Only" AndAlso woInfo.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso woInfo.QV47_ColorFinish_InteriorSlabColorAnswer = "Primed")
            End If
            If Not (bConditionMet) Then
                bConditionMet = (woInfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern" AndAlso woInfo.QV48_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Interior Only" AndAlso woInfo.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso woInfo.QV47_ColorFinish_InteriorSlabColorAnswer = "White #141")
            End If
            ' The lookup is keyed on the sidelite executive panel answer with an empty selection,
            ' and the result is added to the existing "Dynastie Moulding" value rather than
            ' replacing it.
            If (bConditionMet) Then

                sProductFamily = woInfo.QV39_SidelitePanel_SideliteExecutivePanelAnswer
                sSelection = String.Empty
                sRuleName = "Dynastie White Sidelites"

                ' LookupPricingAttr receives the rule name, the literal "0", the product family
                ' key, the selection key and the current price book ID. The same call shape is
                ' used by every table-driven rule in this method.
                amount2 = DataAccess.LookupPricingAttr(sRuleName, "0", sProductFamily, sSelection, m_iPriceBookID)

                amount1 = amount2
                amount1 = amount1 + mod1.GetPriceModValue("Dynastie Moulding")
                mod1.SetPriceModValue("Dynastie Moulding", amount1)

                AddPricingHistory("Dynastie Moulding", amount1, i, -1, CType(-1, SubUnitTypes), -1, "+", 57048, amount2, False)

            End If

            ' Painted-sidelite alternatives. The first and third excludes exactly the slab colors
            ' the white block accepts ("Primed", "White #141") plus "Unanswered". The others
            ' accept "painted all same color", or paint "Yes (Exterior and Interior Same)" with
            ' any installation except "Exterior Only".
            bConditionMet = (woInfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern" AndAlso woInfo.QV48_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Both Sides" AndAlso woInfo.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso woInfo.QV47_ColorFinish_InteriorSlabColorAnswer <> "Unanswered" AndAlso woInfo.QV47_ColorFinish_InteriorSlabColorAnswer <> "Primed" AndAlso woInfo.QV47_ColorFinish_InteriorSlabColorAnswer <> "White #141")
            If Not (bConditionMet) Then
                bConditionMet = (woInfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern" AndAlso woInfo.QV48_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Both Sides" AndAlso woInfo.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color")
            End If
            If Not (bConditionMet) Then
                bConditionMet = (woInfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern" AndAlso woInfo.QV48_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Interior Only" AndAlso woInfo.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso woInfo.QV47_ColorFinish_InteriorSlabColorAnswer <> "White #141" AndAlso woInfo.QV47_ColorFinish_InteriorSlabColorAnswer <> "Primed" AndAlso woInfo.QV47_ColorFinish_InteriorSlabColorAnswer <> "Unanswered")
            End If
            If Not (bConditionMet) Then
                bConditionMet = (woInfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern" AndAlso woInfo.QV48_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Interior Only" AndAlso woInfo.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color")
            End If
            If Not (bConditionMet) Then
                bConditionMet = (woInfo.QV38_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern" AndAlso woInfo.QV48_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer <> "Exterior Only" AndAlso woInfo.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)")
            End If
            ' Like the white block, this adds onto "Dynastie Moulding". A unit that satisfies both
            ' blocks therefore carries the sum of both table amounts.
            If (bConditionMet) Then

                sProductFamily = woInfo.QV39_SidelitePanel_SideliteExecutivePanelAnswer
                sSelection = String.Empty
                sRuleName = "Dynastie Painted Sidelites"

                amount2 = DataAccess.LookupPricingAttr(sRuleName, "0", sProductFamily, sSelection, m_iPriceBookID)

                amount1 = amount2
                amount1 = amount1 + mod1.GetPriceModValue("Dynastie Moulding")
                mod1.SetPriceModValue("Dynastie Moulding", amount1)

                AddPricingHistory("Dynastie Moulding", amount1, i, -1, CType(-1, SubUnitTypes), -1, "+", 57050, amount2, False)

            End If

            ' Lazy cache: the custom condition is evaluated at most once per WindowInfo_PB1 while
            ' CFNotSet_IsSlabCallWidth42 stays False. Later code reading CF_IsSlabCallWidth42 must
            ' go through this guard first, or it sees an unset value.
            If (woInfo.CFNotSet_IsSlabCallWidth42) Then
                woInfo.CF_IsSlabCallWidth42 = CustomCondition("IsSlabCallWidth42", New NonCS_Pricing.CustomPricingConditionParam(mod1, m_iPriceBookID))
                woInfo.CFNotSet_IsSlabCallWidth42 = False
            End If

            ' Sets the 42in slab charge to a flat 238, replacing any previous value, before the
            ' door-type multipliers below scale it.
            If (woInfo.CF_IsSlabCallWidth42) Then

                amount1 = 0
                amount1 = amount1 + 238
                amount2 = amount1
                mod1.SetPriceModValue("42in Slab Charge", amount1)
                AddPricingHistory("42in Slab Charge", amount1, i, -1, CType(-1, SubUnitTypes), -1, "=", 8892, amount2, False)

            End If

            ' Double-leaf types double the slab charge. iPType holds one value, so at most one of
            ' this block and the Dutch (x3) and French (x4) blocks fires. Example: Dbl_Entry_Door
            ' with a 42in slab gives 238 x 2 = 476. Without the slab condition, the multiplier
            ' scales whatever the mod already holds.
            If (woInfo.iPType = ProductTypes.Dbl_Entry_Door OrElse woInfo.iPType = ProductTypes.Dbl_Sliding_Door OrElse woInfo.iPType = ProductTypes.Twin_Slider) Then

                amount1 = 0
                amount1 = amount1 + 2
                amount2 = amount1
                amount1 = amount1 * mod1.GetPriceModValue("42in Slab Charge")
                mod1.SetPriceModValue("42in Slab Charge", amount1)
                AddPricingHistory("42in Slab Charge", amount1, i, -1, CType(-1, SubUnitTypes), -1, "x", 8893, amount2, False)

            End If

            If (woInfo.iPType = ProductTypes.Dbl_Dutch_Door) Then

                amount1 = 0
                amount1 = amount1 + 3
                amount2 = amount1
                amount1 = amount1 * mod1.GetPriceModValue("42in Slab Charge")
                mod1.SetPriceModValue("42in Slab Charge", amount1)
                AddPricingHistory("42in Slab Charge", amount1, i, -1, CType(-1, SubUnitTypes), -1, "x", 8894, amount2, False)

            End If

            If (woInfo.iPType = ProductTypes.French_Door) Then

                amount1 = 0
                amount1 = amount1 + 4
                amount2 = amount1
                amount1 = amount1 * mod1.GetPriceModValue("42in Slab Charge")
                mod1.SetPriceModValue("42in Slab Charge", amount1)
                AddPricingHistory("42in Slab Charge", amount1, i, -1, CType(-1, SubUnitTypes), -1, "x", 8895, amount2, False)

            End If

            ' The door glass family is read for every type except Entry_Door, whose sidelite glass
            ' family is read instead. The same split recurs in the glass-quantity rules. A match
            ' sets Lite Price to 999998. The specific standard-glass rules below then overwrite or
            ' add to that value.
            If (woInfo.iPType <> ProductTypes.Entry_Door AndAlso woInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") OrElse
              (woInfo.iPType = ProductTypes.Entry_Door AndAlso woInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Complete Line") Then

                amount1 = 0
                amount1 = amount1 + 999998
                amount2 = amount1
                mod1.SetPriceModValue("Lite Price", amount1)
                AddPricingHistory("Lite Price", amount1, i, -1, CType(-1, SubUnitTypes), -1, "=", 21330, amount2, False)

            End If

            ' Decorative-glass test: the door glass family must be outside the listed standard and
            ' no-glass answers, or the sidelite family outside its own list. Any answer not named
            ' in a list passes that half.
            bConditionMet = (woInfo.QV49_DoorPanel_DoorGlassFamilyAnswer <> "No Glass" AndAlso woInfo.QV49_DoorPanel_DoorGlassFamilyAnswer <> "Standard Quick Ship" AndAlso woInfo.QV49_DoorPanel_DoorGlassFamilyAnswer <> "Standard Complete Line" AndAlso woInfo.QV49_DoorPanel_DoorGlassFamilyAnswer <> "Standard Complete Line" AndAlso woInfo.QV49_DoorPanel_DoorGlassFamilyAnswer <> "Bore No Glass" AndAlso woInfo.QV49_DoorPanel_DoorGlassFamilyAnswer <> "Cut Out - No Glass, With Glass Moulding")
            If Not (bConditionMet) Then
                bConditionMet = (woInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer <> "No Glass" AndAlso woInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer <> "Bore No Glass" AndAlso woInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer <> "Standard Complete Line" AndAlso woInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer <> "Cut Out - No Glass, With Glass Moulding")
            End If
            If (bConditionMet) Then

                ' The price comes from the GetLitePrice custom value. The stored value goes
                ' through Round(…, 1, direction 1), while amount2 keeps the unrounded figure for
                ' the history entry.
                amount2 = CustomValue("GetLitePrice", New NonCS_Pricing.CustomPricingValueParam(mod1, m_iPriceBookID))
                amount1 = amount2
                amount1 = Round(amount1, 1, CType(1, RoundingDirections))
                mod1.SetPriceModValue("Lite Price", amount1)
                AddPricingHistory("Lite Price", amount1, i, -1, CType(-1, SubUnitTypes), -1, "=", 34938, amount2, False)

            End If

            ' In VB, AndAlso binds tighter than OrElse, so each physical line forms one complete
            ' alternative. Both alternatives exclude "Direct Set Sidelite" and "Transom" and
            ' require "Double Sealed Unit". They differ only in the glass family, Complete Line or
            ' Quick Ship.
            If (woInfo.QV9_UnitType_OperationVentingAnswer <> "Direct Set Sidelite") AndAlso (woInfo.QV9_UnitType_OperationVentingAnswer <> "Transom") AndAlso (woInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") AndAlso (woInfo.QV51_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit") OrElse
              (woInfo.QV9_UnitType_OperationVentingAnswer <> "Direct Set Sidelite") AndAlso (woInfo.QV9_UnitType_OperationVentingAnswer <> "Transom") AndAlso (woInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Standard Quick Ship") AndAlso (woInfo.QV51_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit") Then

                ' The family key joins glazing type and energetic glass with "||", and the glass
                ' size becomes the selection. For example, "Clear" and "Low E/Argon" give the
                ' family "Clear||Low E/Argon". The table rows must use that exact joined form.
                sProductFamily = woInfo.QV52_DoorPanel_StandardGlazingTypeAnswer & "||" & woInfo.QV54_DoorPanel_EnergeticGlassAnswer
                sSelection = woInfo.QV53_DoorPanel_GlassSizeAnswer
                sRuleName = "Standard Glass Insert Door"

                amount2 = DataAccess.LookupPricingAttr(sRuleName, "0", sProductFamily, sSelection, m_iPriceBookID)

                amount1 = amount2
                ' Additive: the door insert price stacks on whatever Lite Price the earlier rules
                ' left, including the fixed value set for Standard Complete Line.
                amount1 = amount1 + mod1.GetPriceModValue("Lite Price")
                mod1.SetPriceModValue("Lite Price", amount1)

                AddPricingHistory("Lite Price", amount1, i, -1, CType(-1, SubUnitTypes), -1, "+", 18151, amount2, False)

            End If

            ' Sidelite counterpart of the door insert rule. It uses the sidelite glazing fields
            ' and excludes only "Direct Set Sidelite", not "Transom". Because it assigns with "=",
            ' it replaces any door-side Lite Price computed above when both families qualify.
            If (woInfo.QV9_UnitType_OperationVentingAnswer <> "Direct Set Sidelite") AndAlso (woInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Complete Line") OrElse
                (woInfo.QV9_UnitType_OperationVentingAnswer <> "Direct Set Sidelite") AndAlso (woInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Quick Ship") Then

                sProductFamily = woInfo.QV55_SidelitePanel_SideliteStandardGlazingTypeAnswer & "||" & woInfo.QV57_SidelitePanel_SideliteEnergeticGlassAnswer
                sSelection = woInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer
                sRuleName = "Standard Glass Insert Sidelite"

                amount2 = DataAccess.LookupPricingAttr(sRuleName, "0", sProductFamily, sSelection, m_iPriceBookID)

                amount1 = amount2
                mod1.SetPriceModValue("Lite Price", amount1)

                AddPricingHistory("Lite Price", amount1, i, -1, CType(-1, SubUnitTypes), -1, "=", 18150, amount2, False)

            End If

            ' Triple sealed clear door glass, excluding Entry_Door and Sidelite types. Each answer
            ' counts only when IsVisible reports its question visible, so a stale answer on a
            ' hidden question does not trigger the rule.
            If (woInfo.iPType <> ProductTypes.Entry_Door) AndAlso woInfo.iPType <> ProductTypes.Sidelite AndAlso (woInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") AndAlso IsVisible(woInfo.Q49_DoorPanel_DoorGlassFamily) AndAlso (woInfo.QV51_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit") AndAlso IsVisible(woInfo.Q51_DoorPanel_StandardGlazingMethod) AndAlso (woInfo.QV52_DoorPanel_StandardGlazingTypeAnswer = "Clear") AndAlso IsVisible(woInfo.Q52_DoorPanel_StandardGlazingType) Then

                ' The family key is the glazing method and the selection is the glass size. The
                ' sidelite triple rule below uses the opposite order, so the two tables are keyed
                ' differently.
                sProductFamily = woInfo.QV51_DoorPanel_StandardGlazingMethodAnswer
                sSelection = woInfo.QV53_DoorPanel_GlassSizeAnswer
                sRuleName = "STD Triple Thermo Door Panel"

                amount2 = DataAccess.LookupPricingAttr(sRuleName, "0", sProductFamily, sSelection, m_iPriceBookID)

                amount1 = amount2
                mod1.SetPriceModValue("Lite Price", amount1)

                AddPricingHistory("Lite Price", amount1, i, -1, CType(-1, SubUnitTypes), -1, "=", 85186, amount2, False)

            End If

            ' Entry_Door sidelite version of the triple sealed rule. Here the family key is the
            ' glass size and the selection is the glazing method.
            If (woInfo.iPType = ProductTypes.Entry_Door) AndAlso (woInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Complete Line") AndAlso IsVisible(woInfo.Q50_SidelitePanel_SideliteGlassFamily) AndAlso (woInfo.QV58_SidelitePanel_SideliteStandardGlazingMethodAnswer = "Triple Sealed Unit") AndAlso IsVisible(woInfo.Q58_SidelitePanel_SideliteStandardGlazingMethod) AndAlso (woInfo.QV55_SidelitePanel_SideliteStandardGlazingTypeAnswer = "Clear") AndAlso IsVisible(woInfo.Q55_SidelitePanel_SideliteStandardGlazingType) Then

                sProductFamily = woInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer
                sSelection = woInfo.QV58_SidelitePanel_SideliteStandardGlazingMethodAnswer
                sRuleName = "STD Triple Thermo Sidelite"

                amount2 = DataAccess.LookupPricingAttr(sRuleName, "0", sProductFamily, sSelection, m_iPriceBookID)

                amount1 = amount2
                mod1.SetPriceModValue("Lite Price", amount1)

                AddPricingHistory("Lite Price", amount1, i, -1, CType(-1, SubUnitTypes), -1, "=", 85187, amount2, False)

            End If

            ' Vent surcharges for Standard Complete Line are additive and gated by visibility of
            ' each question. For 22 x 36, Clear Vent adds 153 here and Low E/Argon Vent adds 323
            ' below.
            If (woInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") AndAlso IsVisible(woInfo.Q49_DoorPanel_DoorGlassFamily) AndAlso (woInfo.QV51_DoorPanel_StandardGlazingMethodAnswer = "Clear Vent") AndAlso IsVisible(woInfo.Q51_DoorPanel_StandardGlazingMethod) AndAlso (woInfo.QV53_DoorPanel_GlassSizeAnswer = "22 x 36") AndAlso IsVisible(woInfo.Q53_DoorPanel_GlassSize) Then

                amount1 = 0
                amount1 = amount1 + 153
                amount2 = amount1
                amount1 = amount1 + mod1.GetPriceModValue("Lite Price")
                mod1.SetPriceModValue("Lite Price", amount1)
                AddPricingHistory("Lite Price", amount1, i, -1, CType(-1, SubUnitTypes), -1, "+", 19791, amount2, False)

            End If

            If (woInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") AndAlso IsVisible(woInfo.Q49_DoorPanel_DoorGlassFamily) AndAlso (woInfo.QV51_DoorPanel_StandardGlazingMethodAnswer = "Low E/Argon Vent") AndAlso IsVisible(woInfo.Q51_DoorPanel_StandardGlazingMethod) AndAlso (woInfo.QV53_DoorPanel_GlassSizeAnswer = "22 x 36") AndAlso IsVisible(woInfo.Q53_DoorPanel_GlassSize) Then

                amount1 = 0
                amount1 = amount1 + 323
                amount2 = amount1
                amount1 = amount1 + mod1.GetPriceModValue("Lite Price")
                mod1.SetPriceModValue("Lite Price", amount1)
                AddPricingHistory("Lite Price", amount1, i, -1, CType(-1, SubUnitTypes), -1, "+", 19794, amount2, False)

            End If

            ' From here, several fixed-price glass options assign Lite Price with "=" and do not
            ' check IsVisible. A hidden but answered question can still trigger them, and they
            ' discard any earlier Lite Price, including the table lookups above.
            If (woInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") AndAlso (woInfo.QV51_DoorPanel_StandardGlazingMethodAnswer = "Mini-Blinds, Raise/Lower and Tilt, Low E") AndAlso (woInfo.QV53_DoorPanel_GlassSizeAnswer = "22 x 36") Then

                amount1 = 0
                amount1 = amount1 + 303
                amount2 = amount1
                mod1.SetPriceModValue("Lite Price", amount1)
                AddPricingHistory("Lite Price", amount1, i, -1, CType(-1, SubUnitTypes), -1, "=", 57204, amount2, False)

            End If

            ' Same option as the previous rule at the larger 20 x 64 size, priced 472 instead of
            ' 303.
            If (woInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") AndAlso (woInfo.QV51_DoorPanel_StandardGlazingMethodAnswer = "Mini-Blinds, Raise/Lower and Tilt, Low E") AndAlso (woInfo.QV53_DoorPanel_GlassSizeAnswer = "20 x 64") Then

                amount1 = 0
                amount1 = amount1 + 472
                amount2 = amount1
                mod1.SetPriceModValue("Lite Price", amount1)
                AddPricingHistory("Lite Price", amount1, i, -1, CType(-1, SubUnitTypes), -1, "=", 61291, amount2, False)

            End If

            ' The Elevation Vent price depends on size: 476 here for 20 x 64, and 394 below for 22
            ' x 48.
            If (woInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") AndAlso (woInfo.QV51_DoorPanel_StandardGlazingMethodAnswer = "Elevation Vent") AndAlso (woInfo.QV53_DoorPanel_GlassSizeAnswer = "20 x 64") Then

                amount1 = 0
                amount1 = amount1 + 476
                amount2 = amount1
                mod1.SetPriceModValue("Lite Price", amount1)
                AddPricingHistory("Lite Price", amount1, i, -1, CType(-1, SubUnitTypes), -1, "=", 74618, amount2, False)

            End If

            ' The half-moon option is matched only together with its exact size string. Any other
            ' size leaves Lite Price untouched by this rule.
            If (woInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") AndAlso (woInfo.QV51_DoorPanel_StandardGlazingMethodAnswer = "Half Moon With Georgian Grills") AndAlso (woInfo.QV53_DoorPanel_GlassSizeAnswer = "21 5/8 x 9 3/4 Half Moon") Then

                amount1 = 0
                amount1 = amount1 + 169
                amount2 = amount1
                mod1.SetPriceModValue("Lite Price", amount1)
                AddPricingHistory("Lite Price", amount1, i, -1, CType(-1, SubUnitTypes), -1, "=", 74870, amount2, False)

            End If

            If (woInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") AndAlso (woInfo.QV51_DoorPanel_StandardGlazingMethodAnswer = "Elevation Vent") AndAlso (woInfo.QV53_DoorPanel_GlassSizeAnswer = "22 x 48") Then

                amount1 = 0
                amount1 = amount1 + 394
                amount2 = amount1
                mod1.SetPriceModValue("Lite Price", amount1)
                AddPricingHistory("Lite Price", amount1, i, -1, CType(-1, SubUnitTypes), -1, "=", 74682, amount2, False)

            End If

            ' Either grille variant of Elevation Vent at 20 x 64 sets the same 614. Each OrElse
            ' line is a full alternative because AndAlso binds tighter.
            If (woInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") AndAlso (woInfo.QV51_DoorPanel_StandardGlazingMethodAnswer = "Elevation Vent With Georgian Grills") AndAlso (woInfo.QV53_DoorPanel_GlassSizeAnswer = "20 x 64") OrElse
              (woInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") AndAlso (woInfo.QV51_DoorPanel_StandardGlazingMethodAnswer = "Elevation Vent With Rectangular Grills") AndAlso (woInfo.QV53_DoorPanel_GlassSizeAnswer = "20 x 64") Then

                amount1 = 0
                amount1 = amount1 + 614
                amount2 = amount1
                mod1.SetPriceModValue("Lite Price", amount1)
                AddPricingHistory("Lite Price", amount1, i, -1, CType(-1, SubUnitTypes), -1, "=", 74619, amount2, False)

            End If

            ' The 22 x 48 vent surcharges add 495 for Low E/Argon Vent and 421 for Clear Vent,
            ' placed after the fixed-price rules so they add onto the value those rules leave.
            If (woInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") AndAlso IsVisible(woInfo.Q49_DoorPanel_DoorGlassFamily) AndAlso (woInfo.QV51_DoorPanel_StandardGlazingMethodAnswer = "Low E/Argon Vent") AndAlso IsVisible(woInfo.Q51_DoorPanel_StandardGlazingMethod) AndAlso (woInfo.QV53_DoorPanel_GlassSizeAnswer = "22 x 48") AndAlso IsVisible(woInfo.Q53_DoorPanel_GlassSize) Then

                amount1 = 0
                amount1 = amount1 + 495
                amount2 = amount1
                amount1 = amount1 + mod1.GetPriceModValue("Lite Price")
                mod1.SetPriceModValue("Lite Price", amount1)
                AddPricingHistory("Lite Price", amount1, i, -1, CType(-1, SubUnitTypes), -1, "+", 33656, amount2, False)

            End If

            If (woInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line") AndAlso IsVisible(woInfo.Q49_DoorPanel_DoorGlassFamily) AndAlso (woInfo.QV51_DoorPanel_StandardGlazingMethodAnswer = "Clear Vent") AndAlso IsVisible(woInfo.Q51_DoorPanel_StandardGlazingMethod) AndAlso (woInfo.QV53_DoorPanel_GlassSizeAnswer = "22 x 48") AndAlso IsVisible(woInfo.Q53_DoorPanel_GlassSize) Then

                amount1 = 0
                amount1 = amount1 + 421
                amount2 = amount1
                amount1 = amount1 + mod1.GetPriceModValue("Lite Price")
                mod1.SetPriceModValue("Lite Price", amount1)
                AddPricingHistory("Lite Price", amount1, i, -1, CType(-1, SubUnitTypes), -1, "+", 33659, amount2, False)

            End If

            ' The condition is forced True, so the discount step runs for every window. It
            ' subtracts the GetDecliteDiscount custom value from Lite Price and records the
            ' discount itself as amount2 with "-".
            bConditionMet = True
            If (bConditionMet) Then

                amount2 = CustomValue("GetDecliteDiscount", New NonCS_Pricing.CustomPricingValueParam(mod1, m_iPriceBookID))
                amount1 = amount2
                ' The discount is taken before the quantity and door-type multipliers, so the
                ' multipliers scale the net price. Example: Lite Price 300 with discount 20 gives
                ' 280, and a glass quantity of "2" then makes it 560.
                amount1 = mod1.GetPriceModValue("Lite Price") - amount2
                mod1.SetPriceModValue("Lite Price", amount1)
                AddPricingHistory("Lite Price", amount1, i, -1, CType(-1, SubUnitTypes), -1, "-", 80739, amount2, False)

            End If

            ' Glass quantity multipliers read the door quantity for non-Entry_Door types and the
            ' sidelite quantity for Entry_Door. Only one answer exists per field, so at most one
            ' of the "2"/"3"/"4"/"5" blocks fires. Only the door side has a "5" case.
            If (woInfo.iPType <> ProductTypes.Entry_Door AndAlso woInfo.QV59_DoorPanel_GlassQuantityAnswer = "2" AndAlso IsVisible(woInfo.Q59_DoorPanel_GlassQuantity)) OrElse
              (woInfo.iPType = ProductTypes.Entry_Door AndAlso woInfo.QV60_SidelitePanel_SideliteGlassQuantityAnswer = "2" AndAlso IsVisible(woInfo.Q60_SidelitePanel_SideliteGlassQuantity)) Then

                amount1 = 0
                amount1 = amount1 + 2
                amount2 = amount1
                amount1 = amount1 * mod1.GetPriceModValue("Lite Price")
                mod1.SetPriceModValue("Lite Price", amount1)
                AddPricingHistory("Lite Price", amount1, i, -1, CType(-1, SubUnitTypes), -1, "x", 22641, amount2, False)

            End If

            If (woInfo.iPType <> ProductTypes.Entry_Door AndAlso woInfo.QV59_DoorPanel_GlassQuantityAnswer = "3" AndAlso IsVisible(woInfo.Q59_DoorPanel_GlassQuantity)) OrElse
              (woInfo.iPType = ProductTypes.Entry_Door AndAlso woInfo.QV60_SidelitePanel_SideliteGlassQuantityAnswer = "3" AndAlso IsVisible(woInfo.Q60_SidelitePanel_SideliteGlassQuantity)) Then

                amount1 = 0
                amount1 = amount1 + 3
                amount2 = amount1
                amount1 = amount1 * mod1.GetPriceModValue("Lite Price")
                mod1.SetPriceModValue("Lite Price", amount1)
                AddPricingHistory("Lite Price", amount1, i, -1, CType(-1, SubUnitTypes), -1, "x", 65927, amount2, False)

            End If

            If (woInfo.iPType <> ProductTypes.Entry_Door AndAlso woInfo.QV59_DoorPanel_GlassQuantityAnswer = "4" AndAlso IsVisible(woInfo.Q59_DoorPanel_GlassQuantity)) OrElse
              (woInfo.iPType = ProductTypes.Entry_Door AndAlso woInfo.QV60_SidelitePanel_SideliteGlassQuantityAnswer = "4" AndAlso IsVisible(woInfo.Q60_SidelitePanel_SideliteGlassQuantity)) Then

                amount1 = 0
                amount1 = amount1 + 4
                amount2 = amount1
                amount1 = amount1 * mod1.GetPriceModValue("Lite Price")
                mod1.SetPriceModValue("Lite Price", amount1)
                AddPricingHistory("Lite Price", amount1, i, -1, CType(-1, SubUnitTypes), -1, "x", 60278, amount2, False)

            End If

            ' A quantity of "5" is recognised only for door panels. An Entry_Door sidelite answer
            ' of "5" applies no multiplier.
            If (woInfo.iPType <> ProductTypes.Entry_Door AndAlso woInfo.QV59_DoorPanel_GlassQuantityAnswer = "5" AndAlso IsVisible(woInfo.Q59_DoorPanel_GlassQuantity)) Then

                amount1 = 0
                amount1 = amount1 + 5
                amount2 = amount1
                amount1 = amount1 * mod1.GetPriceModValue("Lite Price")
                mod1.SetPriceModValue("Lite Price", amount1)
                AddPricingHistory("Lite Price", amount1, i, -1, CType(-1, SubUnitTypes), -1, "x", 66678, amount2, False)

            End If

            ' Doubles Lite Price for double-leaf base types (Twin_Slider, Dbl_Entry_Door,
            ' Dbl_Sliding_Door), judged on iBasePType rather than iPType. It applies when the
            ' visible glass size is not the arch size or the glass family is "No Glass".
            If (woInfo.iPType <> ProductTypes.Entry_Door AndAlso woInfo.iBasePType = ProductTypes.Twin_Slider AndAlso woInfo.QV53_DoorPanel_GlassSizeAnswer <> "22 x 64 Left/Right Arch" AndAlso IsVisible(woInfo.Q53_DoorPanel_GlassSize)) OrElse
              (woInfo.iPType <> ProductTypes.Entry_Door AndAlso woInfo.iBasePType = ProductTypes.Dbl_Entry_Door AndAlso woInfo.QV53_DoorPanel_GlassSizeAnswer <> "22 x 64 Left/Right Arch" AndAlso IsVisible(woInfo.Q53_DoorPanel_GlassSize)) OrElse
               (woInfo.iPType <> ProductTypes.Entry_Door AndAlso woInfo.iBasePType = ProductTypes.Dbl_Sliding_Door AndAlso woInfo.QV53_DoorPanel_GlassSizeAnswer <> "22 x 64 Left/Right Arch" AndAlso IsVisible(woInfo.Q53_DoorPanel_GlassSize)) OrElse
              (woInfo.iPType <> ProductTypes.Entry_Door AndAlso woInfo.iBasePType = ProductTypes.Dbl_Entry_Door AndAlso woInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "No Glass" AndAlso IsVisible(woInfo.Q49_DoorPanel_DoorGlassFamily)) OrElse
              (woInfo.iPType <> ProductTypes.Entry_Door AndAlso woInfo.iBasePType = ProductTypes.Dbl_Sliding_Door AndAlso woInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "No Glass" AndAlso IsVisible(woInfo.Q49_DoorPanel_DoorGlassFamily)) OrElse
              (woInfo.iPType <> ProductTypes.Entry_Door AndAlso woInfo.iBasePType = ProductTypes.Twin_Slider AndAlso woInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "No Glass" AndAlso IsVisible(woInfo.Q49_DoorPanel_DoorGlassFamily)) Then

                ' This multiplier stacks on the quantity multiplier. Example: 280 with quantity
                ' "2" is 560, and a Twin_Slider base doubles it to 1120.
                amount1 = 0
                amount1 = amount1 + 2
                amount2 = amount1
                amount1 = amount1 * mod1.GetPriceModValue("Lite Price")
                mod1.SetPriceModValue("Lite Price", amount1)
                AddPricingHistory("Lite Price", amount1, i, -1, CType(-1, SubUnitTypes), -1, "x", 34015, amount2, False)

            End If

            ' Dutch and French base types scale Lite Price by 3 and 4 in the same way, again on
            ' top of any quantity multiplier, and only when iPType is not Entry_Door.
            If (woInfo.iPType <> ProductTypes.Entry_Door AndAlso woInfo.iBasePType = ProductTypes.Dbl_Dutch_Door) Then

                amount1 = 0
                amount1 = amount1 + 3
                amount2 = amount1
                amount1 = amount1 * mod1.GetPriceModValue("Lite Price")
                mod1.SetPriceModValue("Lite Price", amount1)
                AddPricingHistory("Lite Price", amount1, i, -1, CType(-1, SubUnitTypes), -1, "x", 34016, amount2, False)

            End If

            If (woInfo.iPType <> ProductTypes.Entry_Door AndAlso woInfo.iBasePType = ProductTypes.French_Door) Then

                amount1 = 0
                amount1 = amount1 + 4
                amount2 = amount1
                amount1 = amount1 * mod1.GetPriceModValue("Lite Price")
                mod1.SetPriceModValue("Lite Price", amount1)
                AddPricingHistory("Lite Price", amount1, i, -1, CType(-1, SubUnitTypes), -1, "x", 34017, amount2, False)

            End If

            ' Direct set sidelites replace the whole accumulated Lite Price, multipliers included.
            ' The family key joins glazing method and glass strength with "||", and the glazing
            ' type is the selection. The extras below add onto this table value.
            If (woInfo.QV9_UnitType_OperationVentingAnswer = "Direct Set Sidelite") AndAlso (woInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Complete Line") Then

                sProductFamily = woInfo.QV58_SidelitePanel_SideliteStandardGlazingMethodAnswer & "||" & woInfo.QV61_SidelitePanel_SideliteStandardGlassStrengthAnswer
                sSelection = woInfo.QV55_SidelitePanel_SideliteStandardGlazingTypeAnswer
                sRuleName = "Direct Set Sidelite Pricing"

                amount2 = DataAccess.LookupPricingAttr(sRuleName, "0", sProductFamily, sSelection, m_iPriceBookID)

                amount1 = amount2
                mod1.SetPriceModValue("Lite Price", amount1)

                AddPricingHistory("Lite Price", amount1, i, -1, CType(-1, SubUnitTypes), -1, "=", 41761, amount2, False)

            End If

            ' Adds 14 for Low E/Argon on non-triple direct set sidelites. Example: table value 100
            ' with Low E/Argon and option "1/2 Lite" gives 100 + 14 + 57 = 171.
            If (woInfo.QV9_UnitType_OperationVentingAnswer = "Direct Set Sidelite") AndAlso (woInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Complete Line") AndAlso (woInfo.QV58_SidelitePanel_SideliteStandardGlazingMethodAnswer <> "Triple Sealed Unit") AndAlso (woInfo.QV57_SidelitePanel_SideliteEnergeticGlassAnswer = "Low E/Argon") Then

                amount1 = 0
                amount1 = amount1 + 14
                amount2 = amount1
                amount1 = amount1 + mod1.GetPriceModValue("Lite Price")
                mod1.SetPriceModValue("Lite Price", amount1)
                AddPricingHistory("Lite Price", amount1, i, -1, CType(-1, SubUnitTypes), -1, "+", 57845, amount2, False)

            End If

            ' The cached custom condition is evaluated only after the PVC and direct-set tests
            ' pass. The 214 surcharge is then skipped when that condition reports a full sidelite
            ' with fixed-size decorative glass.
            bConditionMet = (woInfo.QV11_UnitType_DirectSetSideliteOptionsAnswer = "PVC Direct Set") AndAlso (woInfo.QV9_UnitType_OperationVentingAnswer = "Direct Set Sidelite")
            If (bConditionMet) Then
                ' The same once-only caching as the slab-width condition: the flag is cleared
                ' after the first evaluation, so later windows sharing this WindowInfo_PB1 reuse
                ' the result.
                If (woInfo.CFNotSet_IsFullSideliteWithFixedSizeDecorativeGlass) Then
                    woInfo.CF_IsFullSideliteWithFixedSizeDecorativeGlass = CustomCondition("IsFullSideliteWithFixedSizeDecorativeGlass", New NonCS_Pricing.CustomPricingConditionParam(mod1, m_iPriceBookID))
                    woInfo.CFNotSet_IsFullSideliteWithFixedSizeDecorativeGlass = False
                End If
                bConditionMet = Not (woInfo.CF_IsFullSideliteWithFixedSizeDecorativeGlass)
            End If
            If (bConditionMet) Then

                amount1 = 0
                amount1 = amount1 + 214
                amount2 = amount1
                amount1 = amount1 + mod1.GetPriceModValue("Lite Price")
                mod1.SetPriceModValue("Lite Price", amount1)
                AddPricingHistory("Lite Price", amount1, i, -1, CType(-1, SubUnitTypes), -1, "+", 57846, amount2, False)

            End If

            ' Adds 57 for any of the listed direct-set option answers. "PVC Direct Set" and "Full
            ' Lite" are not in the list, so they do not get this surcharge.
            If (woInfo.QV11_UnitType_DirectSetSideliteOptionsAnswer = "1/2 Lite") AndAlso (woInfo.QV9_UnitType_OperationVentingAnswer = "Direct Set Sidelite") OrElse
              (woInfo.QV11_UnitType_DirectSetSideliteOptionsAnswer = "3/4 Lite") AndAlso (woInfo.QV9_UnitType_OperationVentingAnswer = "Direct Set Sidelite") OrElse
              (woInfo.QV11_UnitType_DirectSetSideliteOptionsAnswer = "53") AndAlso (woInfo.QV9_UnitType_OperationVentingAnswer = "Direct Set Sidelite") OrElse
              (woInfo.QV11_UnitType_DirectSetSideliteOptionsAnswer = "64") AndAlso (woInfo.QV9_UnitType_OperationVentingAnswer = "Direct Set Sidelite") OrElse
              (woInfo.QV11_UnitType_DirectSetSideliteOptionsAnswer = "Other") AndAlso (woInfo.QV9_UnitType_OperationVentingAnswer = "Direct Set Sidelite") Then

                amount1 = 0
                amount1 = amount1 + 57
                amount2 = amount1
                amount1 = amount1 + mod1.GetPriceModValue("Lite Price")
                mod1.SetPriceModValue("Lite Price", amount1)
                AddPricingHistory("Lite Price", amount1, i, -1, CType(-1, SubUnitTypes), -1, "+", 57847, amount2, False)

            End If

            ' Entry_Door panels wider than 14 or taller than 82.625, with the "Full Lite" or "PVC
            ' Direct Set" option and Standard Complete Line sidelite glass, get Lite Price set to
            ' 999998, replacing prior work. Example: width 15 matches; width exactly 14 with
            ' height 82.625 does not.
            If (woInfo.iPType = ProductTypes.Entry_Door AndAlso woInfo.DV62_PanelWidthValue > 14 AndAlso IsVisible(woInfo.D62_PanelWidthFree)) AndAlso (woInfo.QV11_UnitType_DirectSetSideliteOptionsAnswer = "Full Lite" AndAlso IsVisible(woInfo.Q11_UnitType_DirectSetSideliteOptions)) AndAlso (woInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Complete Line" AndAlso IsVisible(woInfo.Q50_SidelitePanel_SideliteGlassFamily)) OrElse
              (woInfo.iPType = ProductTypes.Entry_Door AndAlso woInfo.DV63_PanelHeightValue > 82.625 AndAlso IsVisible(woInfo.D63_PanelHeightFree)) AndAlso (woInfo.QV11_UnitType_DirectSetSideliteOptionsAnswer = "Full Lite" AndAlso IsVisible(woInfo.Q11_UnitType_DirectSetSideliteOptions)) AndAlso (woInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Complete Line" AndAlso IsVisible(woInfo.Q50_SidelitePanel_SideliteGlassFamily)) OrElse
              (woInfo.iPType = ProductTypes.Entry_Door AndAlso woInfo.DV62_PanelWidthValue > 14 AndAlso IsVisible(woInfo.D62_PanelWidthFree)) AndAlso (woInfo.QV11_UnitType_DirectSetSideliteOptionsAnswer = "PVC Direct Set" AndAlso IsVisible(woInfo.Q11_UnitType_DirectSetSideliteOptions)) AndAlso (woInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Complete Line" AndAlso IsVisible(woInfo.Q50_SidelitePanel_SideliteGlassFamily)) OrElse
              (woInfo.iPType = ProductTypes.Entry_Door AndAlso woInfo.DV63_PanelHeightValue > 82.625 AndAlso IsVisible(woInfo.D63_PanelHeightFree)) AndAlso (woInfo.QV11_UnitType_DirectSetSideliteOptionsAnswer = "PVC Direct Set" AndAlso IsVisible(woInfo.Q11_UnitType_DirectSetSideliteOptions)) AndAlso (woInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Complete Line" AndAlso IsVisible(woInfo.Q50_SidelitePanel_SideliteGlassFamily)) Then

                amount1 = 0
                amount1 = amount1 + 999998
                amount2 = amount1
                mod1.SetPriceModValue("Lite Price", amount1)
                AddPricingHistory("Lite Price", amount1, i, -1, CType(-1, SubUnitTypes), -1, "=", 60920, amount2, False)

            End If

            ' Matches only one exact configuration: Full Lite, Quick Ship, double sealed, Satine,
            ' with custom glass exactly 13.5 by 79.3125. Any other size leaves Lite Price as
            ' computed above.
            If (woInfo.iPType = ProductTypes.Entry_Door AndAlso woInfo.QV11_UnitType_DirectSetSideliteOptionsAnswer = "Full Lite" AndAlso IsVisible(woInfo.Q11_UnitType_DirectSetSideliteOptions)) AndAlso (woInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer = "Standard Quick Ship" AndAlso IsVisible(woInfo.Q50_SidelitePanel_SideliteGlassFamily)) AndAlso (woInfo.QV58_SidelitePanel_SideliteStandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso IsVisible(woInfo.Q58_SidelitePanel_SideliteStandardGlazingMethod)) AndAlso (woInfo.QV55_SidelitePanel_SideliteStandardGlazingTypeAnswer = "Satine" AndAlso IsVisible(woInfo.Q55_SidelitePanel_SideliteStandardGlazingType)) AndAlso (woInfo.QV64_SidelitePanel_SideliteCustomGlassSizeFloatValue = 13.5 AndAlso IsVisible(woInfo.Q64_SidelitePanel_SideliteCustomGlassSizeFreeNumeric)) AndAlso (woInfo.QV65_SidelitePanel_SideliteCustomGlassHeightFloatValue = 79.3125 AndAlso IsVisible(woInfo.Q65_SidelitePanel_SideliteCustomGlassHeightFreeNumeric)) Then

                amount1 = 0
                amount1 = amount1 + 45
                amount2 = amount1
                mod1.SetPriceModValue("Lite Price", amount1)
                AddPricingHistory("Lite Price", amount1, i, -1, CType(-1, SubUnitTypes), -1, "=", 80052, amount2, False)

            End If

            ' Frame height decides the base price table: 82.625 or less uses the 79 table, and
            ' anything above uses the 83-or-95 table. Exactly one of the two rules fires for every
            ' window. Example: 82.625 takes the first, 82.75 the second.
            If (woInfo.DV66_FrameHeightValue <= 82.625) Then

                ' iPType is assigned straight into a String, which compiles because Option Strict
                ' is Off. The table's product family entries must match that converted text.
                sProductFamily = woInfo.iPType
                sSelection = String.Empty
                sRuleName = "Structura Base Price 79"

                amount2 = DataAccess.LookupPricingAttr(sRuleName, "0", sProductFamily, sSelection, m_iPriceBookID)

                amount1 = amount2
                mod1.SetPriceModValue("Base Price", amount1)

                AddPricingHistory("Base Price", amount1, i, -1, CType(-1, SubUnitTypes), -1, "=", 14843, amount2, False)

            End If

            ' Complement of the previous test on the same threshold. Both rules assign "Base
            ' Price" with "=", so no earlier base value survives this step.
            If (woInfo.DV66_FrameHeightValue > 82.625) Then

                sProductFamily = woInfo.iPType
                sSelection = String.Empty
                sRuleName = "Structura Base Price 83 or 95"

                amount2 = DataAccess.LookupPricingAttr(sRuleName, "0", sProductFamily, sSelection, m_iPriceBookID)

                amount1 = amount2
                mod1.SetPriceModValue("Base Price", amount1)

                AddPricingHistory("Base Price", amount1, i, -1, CType(-1, SubUnitTypes), -1, "=", 34435, amount2, False)

            End If
        Next i
    End Sub
#End Region

#End Region

End Class
