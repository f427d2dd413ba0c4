' Sets the "Grille Price" price mod on a PriceModContainer using a width-keyed pricing dimension
' lookup. Two methods do this for two table families, and both have the same structure. Each
' method runs nine guarded blocks, one for each pairing of gaProps.iGAI (1 or 2, 3, 4) with
' winProps.iGPI (2, 1, 5). Because no two blocks accept the same pair, at most one block prices a
' given call. A block applies only when its pair matches and the IsTypicalGrillePattern custom
' condition holds. That condition is computed lazily and cached on winProps, so calls that reuse
' the same winProps share one result. A matching block reads the unit width, looks up the cost,
' stores it on the container and records a pricing history entry.
Option Strict Off
Option Explicit On

Imports System.Math
Imports WeltaRia.Data
Imports WeltaRia.Interface
Imports WeltaRia.PKLibrary.DS
Imports WeltaRia.PKLibrary.GLOVars_Pricing
Partial Public Class GeneratedScript_Pricing
    Inherits WeltaRia.PKLibrary.NonCS_Pricing

    ''' <summary>
    ''' Prices grilles from the "Panel SL Wide Sash Grills" tables. iGPI 2, 1 and 5 select the
    ''' Border, Std and Valencia variants. iGAI 1 or 2 selects the Rect Geo tables, 3 selects Geo 1
    ''' po and 4 selects Slimline. When no block applies, the container is left as it was and no
    ''' history entry is written.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63125(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'Grilles
        Dim fGridCostOverride, fGridCost As Single
        ' Comparisons bind tighter than AndAlso, so this reads as (iGAI = 1) AndAlso (iGPI = 2).
        ' AndAlso short-circuits, so iGPI is not read when iGAI differs.
        Dim bApplies As Boolean = gaProps.iGAI = 1 AndAlso winProps.iGPI = 2
        If bApplies Then
            ' Lazy cache: CustomCondition runs only when a matching pair needs it and the NotSet
            ' flag is still true. Clearing the flag afterwards makes every later check on the same
            ' winProps reuse the stored answer, including checks in the other method. If no pair
            ' matches, CustomCondition is never called at all.
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            ' After this assignment, bApplies depends only on the cached condition. A false result
            ' falls through to the iGAI = 2 test below, which cannot match when iGAI is 1, so the
            ' block is skipped.
            bApplies = winProps.CF_IsTypicalGrillePattern
        End If
        ' The fallback is reached in two cases: when iGAI is not 1, or when iGAI is 1 but the
        ' pattern is not typical. Only the first case can end up true here.
        If Not bApplies Then
            bApplies = gaProps.iGAI = 2 AndAlso winProps.iGPI = 2
            If bApplies Then
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                bApplies = winProps.CF_IsTypicalGrillePattern
            End If
        End If
        ' Worked case: iGAI = 2, iGPI = 2, condition true. The iGAI = 1 test fails, the fallback
        ' matches, the condition is evaluated and cached as true, and pricing proceeds from the
        ' Rect Geo Border table.
        If bApplies Then
            ' The containing unit's width is the lookup key. With Option Strict Off it is
            ' converted to Single implicitly, and the lookup result is also converted to Single
            ' when assigned on the next line.
            fGridCost = winPMC.ContainingUnit.Width
            ' Looks up the width-keyed price in the named table for the current price book. Every
            ' block passes the same "0" second argument and Nothing for the two following
            ' arguments; only the table name changes.
            fGridCost = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Panel SL Wide Sash Grills Rect Geo Border", "0", fGridCost, Nothing, Nothing, m_iPriceBookID)
            ' The override value given to the history entry is the looked-up cost itself, so both
            ' cost arguments of AddPricingHistory are equal.
            fGridCostOverride = fGridCost

            ' Stores the cost under "Grille Price". The nine blocks accept disjoint pairs, so no
            ' later block in the same call overwrites this value.
            winPMC.SetPriceModValue("Grille Price", fGridCost)

            'History
            AddPricingHistory("Grille Price", fGridCost, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 63765, fGridCostOverride, False)
        End If
        ' bApplies is reassigned from scratch here, so a true or false result from the previous
        ' block never carries into this one. iGAI 1 or 2 with iGPI 1 maps to the Rect Geo Std
        ' table.
        bApplies = gaProps.iGAI = 1 AndAlso winProps.iGPI = 1
        If bApplies Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bApplies = winProps.CF_IsTypicalGrillePattern
        End If
        ' Same two-stage check as the Border block. iGAI 2 only reaches this block through the
        ' fallback, because the iGAI = 1 test above fails first.
        If Not bApplies Then
            bApplies = gaProps.iGAI = 2 AndAlso winProps.iGPI = 1
            If bApplies Then
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                bApplies = winProps.CF_IsTypicalGrillePattern
            End If
        End If
        ' Worked case: iGAI = 2, iGPI = 1, condition true. The Border block fails on iGPI in both
        ' of its tests, this block's fallback matches, and the Rect Geo Std price is stored with
        ' history id 63766.
        If bApplies Then
            fGridCost = winPMC.ContainingUnit.Width
            fGridCost = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Panel SL Wide Sash Grills Rect Geo Std", "0", fGridCost, Nothing, Nothing, m_iPriceBookID)
            fGridCostOverride = fGridCost

            winPMC.SetPriceModValue("Grille Price", fGridCost)

            'History
            AddPricingHistory("Grille Price", fGridCost, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 63766, fGridCostOverride, False)
        End If
        ' iGAI 1 or 2 with iGPI 5 selects the Rect Geo Valencia table. This is the last block that
        ' has an iGAI = 2 fallback.
        bApplies = gaProps.iGAI = 1 AndAlso winProps.iGPI = 5
        If bApplies Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bApplies = winProps.CF_IsTypicalGrillePattern
        End If
        If Not bApplies Then
            bApplies = gaProps.iGAI = 2 AndAlso winProps.iGPI = 5
            If bApplies Then
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                bApplies = winProps.CF_IsTypicalGrillePattern
            End If
        End If
        ' Same lookup, store and history sequence as the two blocks above, differing only in table
        ' name and history id.
        If bApplies Then
            fGridCost = winPMC.ContainingUnit.Width
            fGridCost = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Panel SL Wide Sash Grills Rect Geo Valencia", "0", fGridCost, Nothing, Nothing, m_iPriceBookID)
            fGridCostOverride = fGridCost

            winPMC.SetPriceModValue("Grille Price", fGridCost)

            'History
            AddPricingHistory("Grille Price", fGridCost, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 63767, fGridCostOverride, False)
        End If

        ''''Wide Sash Geometric
        bApplies = gaProps.iGAI = 3 AndAlso winProps.iGPI = 2
        ' From here on, each block accepts a single pair and has no fallback, so a false condition
        ' simply skips the block and leaves bApplies false.
        If bApplies Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bApplies = winProps.CF_IsTypicalGrillePattern
        End If
        ' iGAI 3 with iGPI 2 prices from the Geo 1 po Border table. The next two blocks differ
        ' only in iGPI, table name and history id.
        If bApplies Then
            fGridCost = winPMC.ContainingUnit.Width
            fGridCost = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Panel SL Wide Sash Grills Geo 1 po Border", "0", fGridCost, Nothing, Nothing, m_iPriceBookID)
            fGridCostOverride = fGridCost

            winPMC.SetPriceModValue("Grille Price", fGridCost)

            'History
            AddPricingHistory("Grille Price", fGridCost, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 63768, fGridCostOverride, False)
        End If
        ' iGAI 3 with iGPI 1 selects the Geo 1 po Std table. If an earlier call already cached the
        ' condition, no CustomCondition call happens here.
        bApplies = gaProps.iGAI = 3 AndAlso winProps.iGPI = 1
        If bApplies Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bApplies = winProps.CF_IsTypicalGrillePattern
        End If
        ' The cost is keyed on width alone; no other window or grille property feeds the lookup.
        If bApplies Then
            fGridCost = winPMC.ContainingUnit.Width
            fGridCost = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Panel SL Wide Sash Grills Geo 1 po STD", "0", fGridCost, Nothing, Nothing, m_iPriceBookID)
            fGridCostOverride = fGridCost

            winPMC.SetPriceModValue("Grille Price", fGridCost)

            'History
            AddPricingHistory("Grille Price", fGridCost, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 63769, fGridCostOverride, False)
        End If
        ' iGAI 3 with iGPI 5 selects the Geo 1 po Valencia table.
        bApplies = gaProps.iGAI = 3 AndAlso winProps.iGPI = 5
        If bApplies Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bApplies = winProps.CF_IsTypicalGrillePattern
        End If
        If bApplies Then
            fGridCost = winPMC.ContainingUnit.Width
            fGridCost = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Panel SL Wide Sash Grills Geo 1 po Valencia", "0", fGridCost, Nothing, Nothing, m_iPriceBookID)
            fGridCostOverride = fGridCost

            winPMC.SetPriceModValue("Grille Price", fGridCost)

            'History
            AddPricingHistory("Grille Price", fGridCost, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 63770, fGridCostOverride, False)
        End If

        ''''slimline
        bApplies = gaProps.iGAI = 4 AndAlso winProps.iGPI = 2
        ' iGAI 4 with iGPI 2 selects the Slimline Border table. The three Slimline blocks mirror
        ' the Geo 1 po blocks with iGAI 4 in place of 3.
        If bApplies Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bApplies = winProps.CF_IsTypicalGrillePattern
        End If
        ' Worked case: iGAI = 4, iGPI = 2, condition true. All earlier blocks fail on iGAI, this
        ' one matches, and the Slimline Border price is stored with history id 63771.
        If bApplies Then
            fGridCost = winPMC.ContainingUnit.Width
            fGridCost = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Panel SL Wide Sash Grills Slimline Border", "0", fGridCost, Nothing, Nothing, m_iPriceBookID)
            fGridCostOverride = fGridCost

            winPMC.SetPriceModValue("Grille Price", fGridCost)

            'History
            AddPricingHistory("Grille Price", fGridCost, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 63771, fGridCostOverride, False)
        End If
        ' iGAI 4 with iGPI 1 selects the Slimline Std table.
        bApplies = gaProps.iGAI = 4 AndAlso winProps.iGPI = 1
        If bApplies Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bApplies = winProps.CF_IsTypicalGrillePattern
        End If
        If bApplies Then
            fGridCost = winPMC.ContainingUnit.Width
            fGridCost = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Panel SL Wide Sash Grills Slimline STD", "0", fGridCost, Nothing, Nothing, m_iPriceBookID)
            fGridCostOverride = fGridCost

            winPMC.SetPriceModValue("Grille Price", fGridCost)

            'History
            AddPricingHistory("Grille Price", fGridCost, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 63772, fGridCostOverride, False)
        End If
        ' iGAI 4 with iGPI 5 selects the Slimline Valencia table. An iGAI or iGPI value outside
        ' the handled sets matches none of the nine blocks.
        bApplies = gaProps.iGAI = 4 AndAlso winProps.iGPI = 5
        If bApplies Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bApplies = winProps.CF_IsTypicalGrillePattern
        End If
        ' This is the final block, so when it is skipped the method returns without having written
        ' any price or history.
        If bApplies Then
            fGridCost = winPMC.ContainingUnit.Width
            fGridCost = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Panel SL Wide Sash Grills Slimline Valencia", "0", fGridCost, Nothing, Nothing, m_iPriceBookID)
            fGridCostOverride = fGridCost

            winPMC.SetPriceModValue("Grille Price", fGridCost)

            'History
            AddPricingHistory("Grille Price", fGridCost, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 63773, fGridCostOverride, False)
        End If
    End Sub

    ''' <summary>
    ''' Same pair-to-table mapping and block layout as the wide sash method, but priced from the
    ''' "Panel SL Ren S2 Grills" tables, named Geo 1po rather than Geo 1 po, with history ids 63756
    ''' to 63764. Both methods use the same cached condition fields on winProps, so running both on
    ''' one winProps calls CustomCondition at most once.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63126(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'Grilles
        Dim fGridCostOverride, fGridCost As Single
        ' iGAI 1 with iGPI 2 is tested first. Evaluation short-circuits on iGAI exactly as in the
        ' first method.
        Dim bApplies As Boolean = gaProps.iGAI = 1 AndAlso winProps.iGPI = 2
        If bApplies Then
            ' The same lazy cache as in the other method: the condition is evaluated once, then
            ' the NotSet flag is cleared so later checks read the stored value.
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bApplies = winProps.CF_IsTypicalGrillePattern
        End If
        ' Fallback to iGAI 2 with the same iGPI. When iGAI is 1 and the pattern is atypical, this
        ' test fails and the block is skipped.
        If Not bApplies Then
            bApplies = gaProps.iGAI = 2 AndAlso winProps.iGPI = 2
            If bApplies Then
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                bApplies = winProps.CF_IsTypicalGrillePattern
            End If
        End If
        ' The cost comes from the Ren S2 Rect Geo Border table keyed on the unit width, and is
        ' logged under history id 63756.
        If bApplies Then
            fGridCost = winPMC.ContainingUnit.Width
            fGridCost = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Panel SL Ren S2 Grills Rect Geo Border", "0", fGridCost, Nothing, Nothing, m_iPriceBookID)
            fGridCostOverride = fGridCost

            winPMC.SetPriceModValue("Grille Price", fGridCost)

            'History
            AddPricingHistory("Grille Price", fGridCost, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 63756, fGridCostOverride, False)
        End If
        ' bApplies is reset for the iGAI 1 or 2 with iGPI 1 pair, which uses the Rect Geo STD
        ' table.
        bApplies = gaProps.iGAI = 1 AndAlso winProps.iGPI = 1
        If bApplies Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bApplies = winProps.CF_IsTypicalGrillePattern
        End If
        ' The iGAI = 2 path is reachable only through this fallback; for iGAI 1 it always fails.
        If Not bApplies Then
            bApplies = gaProps.iGAI = 2 AndAlso winProps.iGPI = 1
            If bApplies Then
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                bApplies = winProps.CF_IsTypicalGrillePattern
            End If
        End If
        ' Worked case: iGAI = 1, iGPI = 1, condition true. The Border block fails on iGPI, this
        ' block matches on its first test, and the Rect Geo STD price is stored with history id
        ' 63757.
        If bApplies Then
            fGridCost = winPMC.ContainingUnit.Width
            fGridCost = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Panel SL Ren S2 Grills Rect Geo STD", "0", fGridCost, Nothing, Nothing, m_iPriceBookID)
            fGridCostOverride = fGridCost

            winPMC.SetPriceModValue("Grille Price", fGridCost)

            'History
            AddPricingHistory("Grille Price", fGridCost, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 63757, fGridCostOverride, False)
        End If
        ' iGAI 1 or 2 with iGPI 5 selects the Rect Geo Valencia table.
        bApplies = gaProps.iGAI = 1 AndAlso winProps.iGPI = 5
        If bApplies Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bApplies = winProps.CF_IsTypicalGrillePattern
        End If
        If Not bApplies Then
            bApplies = gaProps.iGAI = 2 AndAlso winProps.iGPI = 5
            If bApplies Then
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                bApplies = winProps.CF_IsTypicalGrillePattern
            End If
        End If
        ' As in every block, the history entry passes the same cost twice, with the "=" operator
        ' string and -1 in the sub-unit slots.
        If bApplies Then
            fGridCost = winPMC.ContainingUnit.Width
            fGridCost = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Panel SL Ren S2 Grills Rect Geo Valencia", "0", fGridCost, Nothing, Nothing, m_iPriceBookID)
            fGridCostOverride = fGridCost

            winPMC.SetPriceModValue("Grille Price", fGridCost)

            'History
            AddPricingHistory("Grille Price", fGridCost, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 63758, fGridCostOverride, False)
        End If

        ''''Std Geometric
        bApplies = gaProps.iGAI = 3 AndAlso winProps.iGPI = 2
        ' iGAI 3 with iGPI 2 selects the Geo 1po Border table. There is no fallback from here to
        ' the end of the method.
        If bApplies Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bApplies = winProps.CF_IsTypicalGrillePattern
        End If
        ' Lookup, store and history follow the same order as every other block: the price is
        ' written to the container before its history entry is added.
        If bApplies Then
            fGridCost = winPMC.ContainingUnit.Width
            fGridCost = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Panel SL Ren S2 Grills Geo 1po Border", "0", fGridCost, Nothing, Nothing, m_iPriceBookID)
            fGridCostOverride = fGridCost

            winPMC.SetPriceModValue("Grille Price", fGridCost)

            'History
            AddPricingHistory("Grille Price", fGridCost, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 63759, fGridCostOverride, False)
        End If
        ' iGAI 3 with iGPI 1 selects the Geo 1po STD table.
        bApplies = gaProps.iGAI = 3 AndAlso winProps.iGPI = 1
        If bApplies Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bApplies = winProps.CF_IsTypicalGrillePattern
        End If
        If bApplies Then
            fGridCost = winPMC.ContainingUnit.Width
            fGridCost = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Panel SL Ren S2 Grills Geo 1po STD", "0", fGridCost, Nothing, Nothing, m_iPriceBookID)
            fGridCostOverride = fGridCost

            winPMC.SetPriceModValue("Grille Price", fGridCost)

            'History
            AddPricingHistory("Grille Price", fGridCost, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 63760, fGridCostOverride, False)
        End If
        ' iGAI 3 with iGPI 5 selects the Geo 1po Valencia table.
        bApplies = gaProps.iGAI = 3 AndAlso winProps.iGPI = 5
        If bApplies Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bApplies = winProps.CF_IsTypicalGrillePattern
        End If
        If bApplies Then
            fGridCost = winPMC.ContainingUnit.Width
            fGridCost = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Panel SL Ren S2 Grills Geo 1po Valencia", "0", fGridCost, Nothing, Nothing, m_iPriceBookID)
            fGridCostOverride = fGridCost

            winPMC.SetPriceModValue("Grille Price", fGridCost)

            'History
            AddPricingHistory("Grille Price", fGridCost, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 63761, fGridCostOverride, False)
        End If

        ''''slimline
        bApplies = gaProps.iGAI = 4 AndAlso winProps.iGPI = 2
        ' iGAI 4 with iGPI 2 selects the Slimline Border table.
        If bApplies Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bApplies = winProps.CF_IsTypicalGrillePattern
        End If
        ' A false cached condition skips this block even though the pair matched, so an atypical
        ' pattern leaves "Grille Price" as the container already had it.
        If bApplies Then
            fGridCost = winPMC.ContainingUnit.Width
            fGridCost = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Panel SL Ren S2 Grills Slimline Border", "0", fGridCost, Nothing, Nothing, m_iPriceBookID)
            fGridCostOverride = fGridCost

            winPMC.SetPriceModValue("Grille Price", fGridCost)

            'History
            AddPricingHistory("Grille Price", fGridCost, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 63762, fGridCostOverride, False)
        End If
        ' iGAI 4 with iGPI 1 selects the Slimline STD table.
        bApplies = gaProps.iGAI = 4 AndAlso winProps.iGPI = 1
        If bApplies Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bApplies = winProps.CF_IsTypicalGrillePattern
        End If
        If bApplies Then
            fGridCost = winPMC.ContainingUnit.Width
            fGridCost = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Panel SL Ren S2 Grills Slimline STD", "0", fGridCost, Nothing, Nothing, m_iPriceBookID)
            fGridCostOverride = fGridCost

            winPMC.SetPriceModValue("Grille Price", fGridCost)

            'History
            AddPricingHistory("Grille Price", fGridCost, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 63763, fGridCostOverride, False)
        End If
        ' iGAI 4 with iGPI 5 selects the Slimline Valencia table, the last of the nine pairs.
        bApplies = gaProps.iGAI = 4 AndAlso winProps.iGPI = 5
        If bApplies Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bApplies = winProps.CF_IsTypicalGrillePattern
        End If
        ' This is the final block of the method. Because the pairs are disjoint, reaching it with
        ' a true bApplies means no other block in this call wrote a price.
        If bApplies Then
            fGridCost = winPMC.ContainingUnit.Width
            fGridCost = CType(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Panel SL Ren S2 Grills Slimline Valencia", "0", fGridCost, Nothing, Nothing, m_iPriceBookID)
            fGridCostOverride = fGridCost

            winPMC.SetPriceModValue("Grille Price", fGridCost)

            'History
            AddPricingHistory("Grille Price", fGridCost, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 63764, fGridCostOverride, False)
        End If
    End Sub

End Class
