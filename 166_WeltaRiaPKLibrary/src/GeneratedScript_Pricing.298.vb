' Computes glass price modifiers for one window under pricebook 9, with one private method for
' each glass mod name: bronze, low-E argon, glue chip, grey and pinhead. Each method first writes
' 999999 into the window's PriceModContainer under its glass name. It then tests four
' toplite-height conditions in a fixed ascending order. For each condition that holds, it rounds
' the unit's frame width, looks that width up in a table for that height band and overwrites the
' same mod. Every write is mirrored into the pricing history with its own record number. The
' condition results are cached on the shared WindowInfo_PB9 object through paired CF_ and
' CFNotSet_ fields, so the first method run for a window evaluates each condition and later
' methods reuse the stored answer.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Pricebook ID 9 Pricing Script"
    ''' <summary>
    ''' Sets the "Bronze Glass" mod for one window. The value left in winPMC is the one set last:
    ''' 999999 when no height condition holds, otherwise the lookup result from the last band that
    ''' matched. winPMC both receives the value and supplies the containing unit, winProps carries
    ''' the cached condition flags, and iUnit tags every history entry.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
   Private Sub GeneratePriceMods_PB9_R77440(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Despite its name, this variable first holds the rounded frame width and then the value
        ' returned by the table lookup. Every block below reuses it.
        Dim walnutSDL_TopliteHeight As Single
        ' Passed to AddPricingHistory as the prior value. Each block assigns it from the value
        ' just computed, so both numbers in a history entry are equal.
        Dim walnutSDL_TopliteHeight_PreviousValue As Single
        ' This default block always runs before any band test, so the mod has a value even when
        ' none of the four conditions below matches.
        If True Then
            walnutSDL_TopliteHeight = 0.0F
            ' Starting from 0 and adding 999999 yields exactly 999999.0, which a Single holds
            ' without rounding because it is below 2^24.
            walnutSDL_TopliteHeight += 999999.0F
            walnutSDL_TopliteHeight_PreviousValue = walnutSDL_TopliteHeight
            ' Writes the default under "Bronze Glass". Any matching band below writes again under
            ' the same name afterwards.
            winPMC.SetPriceModValue("Bronze Glass", walnutSDL_TopliteHeight)
            ' Logs the assignment with operator "=" and record number 78263. The three -1
            ' arguments and the trailing False are the same in every history call in this file.
            Me.AddPricingHistory("Bronze Glass", walnutSDL_TopliteHeight, iUnit, -1, -1, -1, "=", 78263, walnutSDL_TopliteHeight_PreviousValue, False)
        End If
        ' The flag pair lives on winProps, so CustomCondition runs at most once per window for
        ' this band, and the other glass methods reuse the stored result. CFNotSet is cleared only
        ' after CF is assigned, so if CustomCondition throws, the flag stays set and the next call
        ' evaluates the condition again.
        If (winProps.CFNotSet_isTopliteHeight61199) Then
            ' The condition text goes to CustomCondition together with the container and this
            ' pricebook's ID. The digits in the field name mirror the bounds written in the text.
            winProps.CF_isTopliteHeight61199 = CustomCondition("isTopliteHeight(6|11.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight61199 = False
        End If
        ' Bands are tested in ascending order and each match overwrites the mod. If two conditions
        ' hold, the later band's value is the one that remains.
        If winProps.CF_isTopliteHeight61199 Then
            ' Reads the containing unit's "Frame Width", requesting nearest rounding to 0.01 in
            ' both rounding settings. For example, 35.678 would become 35.68 before the lookup.
            walnutSDL_TopliteHeight = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Both, RoundingDirections.Nearest, 0.01, RoundingDirections.Nearest, 0.01, "Frame Width")
            ' The rounded width is the key into this band's table. Bronze and Grey share the
            ' "Transom Rect Bronze Grey Wood" tables, so for the same width and band both mods
            ' receive the same number.
            walnutSDL_TopliteHeight = DataAccess.LookupPricingDim("Transom Rect Bronze Grey Wood", "0", walnutSDL_TopliteHeight, 0.0F, 0, m_iPriceBookID)
            walnutSDL_TopliteHeight_PreviousValue = walnutSDL_TopliteHeight
            ' Replaces the 999999 default, or an earlier band's value, under the same mod name.
            winPMC.SetPriceModValue("Bronze Glass", walnutSDL_TopliteHeight)
            ' Record 78264. The blocks in this file use consecutive integers from 78263 through
            ' 78287, so each history entry identifies exactly which block set the value.
            Me.AddPricingHistory("Bronze Glass", walnutSDL_TopliteHeight, iUnit, -1, -1, -1, "=", 78264, walnutSDL_TopliteHeight_PreviousValue, False)
        End If
        ' This second band is cached the same way. The four flag pairs are independent, so
        ' evaluating one leaves the others untouched.
        If (winProps.CFNotSet_isTopliteHeight121999) Then
            winProps.CF_isTopliteHeight121999 = CustomCondition("isTopliteHeight(12|19.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight121999 = False
        End If
        ' If the previous band also held, this lookup replaces its value.
        If winProps.CF_isTopliteHeight121999 Then
            walnutSDL_TopliteHeight = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Both, RoundingDirections.Nearest, 0.01, RoundingDirections.Nearest, 0.01, "Frame Width")
            ' The band whose text starts at 12 uses the table suffixed H12. The H20 and H28 tables
            ' below follow the same pattern, and the lowest band uses the unsuffixed name.
            walnutSDL_TopliteHeight = DataAccess.LookupPricingDim("Transom Rect Bronze Grey Wood H12", "0", walnutSDL_TopliteHeight, 0.0F, 0, m_iPriceBookID)
            walnutSDL_TopliteHeight_PreviousValue = walnutSDL_TopliteHeight
            winPMC.SetPriceModValue("Bronze Glass", walnutSDL_TopliteHeight)
            Me.AddPricingHistory("Bronze Glass", walnutSDL_TopliteHeight, iUnit, -1, -1, -1, "=", 78265, walnutSDL_TopliteHeight_PreviousValue, False)
        End If
        ' Third band. If CustomCondition returns False, the cached False also stops the lookup in
        ' every other glass method for this window.
        If (winProps.CFNotSet_isTopliteHeight202799) Then
            winProps.CF_isTopliteHeight202799 = CustomCondition("isTopliteHeight(20|27.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight202799 = False
        End If
        ' Same width-then-lookup steps, so the rounded width is read again rather than kept from
        ' an earlier block.
        If winProps.CF_isTopliteHeight202799 Then
            walnutSDL_TopliteHeight = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Both, RoundingDirections.Nearest, 0.01, RoundingDirections.Nearest, 0.01, "Frame Width")
            ' Lookup in the H20 table for the band written as 20|27.99.
            walnutSDL_TopliteHeight = DataAccess.LookupPricingDim("Transom Rect Bronze Grey Wood H20", "0", walnutSDL_TopliteHeight, 0.0F, 0, m_iPriceBookID)
            walnutSDL_TopliteHeight_PreviousValue = walnutSDL_TopliteHeight
            winPMC.SetPriceModValue("Bronze Glass", walnutSDL_TopliteHeight)
            Me.AddPricingHistory("Bronze Glass", walnutSDL_TopliteHeight, iUnit, -1, -1, -1, "=", 78266, walnutSDL_TopliteHeight_PreviousValue, False)
        End If
        ' The last band's condition is evaluated and cached even when an earlier band already
        ' matched, because every flag is checked on its own.
        If (winProps.CFNotSet_isTopliteHeight2836) Then
            winProps.CF_isTopliteHeight2836 = CustomCondition("isTopliteHeight(28|36)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight2836 = False
        End If
        ' This is the last band tested, so when it holds its value is final for "Bronze Glass".
        If winProps.CF_isTopliteHeight2836 Then
            walnutSDL_TopliteHeight = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Both, RoundingDirections.Nearest, 0.01, RoundingDirections.Nearest, 0.01, "Frame Width")
            ' Lookup in the H28 table for the band written as 28|36.
            walnutSDL_TopliteHeight = DataAccess.LookupPricingDim("Transom Rect Bronze Grey Wood H28", "0", walnutSDL_TopliteHeight, 0.0F, 0, m_iPriceBookID)
            walnutSDL_TopliteHeight_PreviousValue = walnutSDL_TopliteHeight
            winPMC.SetPriceModValue("Bronze Glass", walnutSDL_TopliteHeight)
            ' Record 78267 closes the bronze sequence. The next method continues from 78268.
            Me.AddPricingHistory("Bronze Glass", walnutSDL_TopliteHeight, iUnit, -1, -1, -1, "=", 78267, walnutSDL_TopliteHeight_PreviousValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Repeats the same default-then-bands sequence for "Low E Argon Glass", using the "Transom
    ''' Rect Wood LowE" tables and records 78268 to 78272. If another glass method already ran for
    ''' this window, the band flags are cached on winProps and the CustomCondition calls below are
    ''' skipped.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
   Private Sub GeneratePriceMods_PB9_R77441(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim walnutSDL_TopliteHeight As Single
        Dim walnutSDL_TopliteHeight_PreviousValue As Single
        If True Then
            walnutSDL_TopliteHeight = 0.0F
            ' Same default of exactly 999999, written before any band is tested.
            walnutSDL_TopliteHeight += 999999.0F
            walnutSDL_TopliteHeight_PreviousValue = walnutSDL_TopliteHeight
            ' Low-E default under its own mod name, so it does not disturb the bronze value set by
            ' the previous method.
            winPMC.SetPriceModValue("Low E Argon Glass", walnutSDL_TopliteHeight)
            Me.AddPricingHistory("Low E Argon Glass", walnutSDL_TopliteHeight, iUnit, -1, -1, -1, "=", 78268, walnutSDL_TopliteHeight_PreviousValue, False)
        End If
        ' If this method runs before the others for a window, it is the one that evaluates and
        ' caches this band for all of them.
        If (winProps.CFNotSet_isTopliteHeight61199) Then
            winProps.CF_isTopliteHeight61199 = CustomCondition("isTopliteHeight(6|11.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight61199 = False
        End If
        If winProps.CF_isTopliteHeight61199 Then
            walnutSDL_TopliteHeight = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Both, RoundingDirections.Nearest, 0.01, RoundingDirections.Nearest, 0.01, "Frame Width")
            ' The lowest band uses the unsuffixed LowE table.
            walnutSDL_TopliteHeight = DataAccess.LookupPricingDim("Transom Rect Wood LowE", "0", walnutSDL_TopliteHeight, 0.0F, 0, m_iPriceBookID)
            walnutSDL_TopliteHeight_PreviousValue = walnutSDL_TopliteHeight
            ' Overwrites the low-E default when the first band matches.
            winPMC.SetPriceModValue("Low E Argon Glass", walnutSDL_TopliteHeight)
            Me.AddPricingHistory("Low E Argon Glass", walnutSDL_TopliteHeight, iUnit, -1, -1, -1, "=", 78269, walnutSDL_TopliteHeight_PreviousValue, False)
        End If
        If (winProps.CFNotSet_isTopliteHeight121999) Then
            winProps.CF_isTopliteHeight121999 = CustomCondition("isTopliteHeight(12|19.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight121999 = False
        End If
        ' A match here overrides the first band's value for this mod.
        If winProps.CF_isTopliteHeight121999 Then
            walnutSDL_TopliteHeight = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Both, RoundingDirections.Nearest, 0.01, RoundingDirections.Nearest, 0.01, "Frame Width")
            ' The LowE table for the band starting at 12.
            walnutSDL_TopliteHeight = DataAccess.LookupPricingDim("Transom Rect Wood LowE H12", "0", walnutSDL_TopliteHeight, 0.0F, 0, m_iPriceBookID)
            walnutSDL_TopliteHeight_PreviousValue = walnutSDL_TopliteHeight
            winPMC.SetPriceModValue("Low E Argon Glass", walnutSDL_TopliteHeight)
            Me.AddPricingHistory("Low E Argon Glass", walnutSDL_TopliteHeight, iUnit, -1, -1, -1, "=", 78270, walnutSDL_TopliteHeight_PreviousValue, False)
        End If
        If (winProps.CFNotSet_isTopliteHeight202799) Then
            winProps.CF_isTopliteHeight202799 = CustomCondition("isTopliteHeight(20|27.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight202799 = False
        End If
        ' Third low-E band. The flag was set by whichever method first evaluated it for this
        ' window.
        If winProps.CF_isTopliteHeight202799 Then
            walnutSDL_TopliteHeight = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Both, RoundingDirections.Nearest, 0.01, RoundingDirections.Nearest, 0.01, "Frame Width")
            ' The LowE table for the band starting at 20.
            walnutSDL_TopliteHeight = DataAccess.LookupPricingDim("Transom Rect Wood LowE H20", "0", walnutSDL_TopliteHeight, 0.0F, 0, m_iPriceBookID)
            walnutSDL_TopliteHeight_PreviousValue = walnutSDL_TopliteHeight
            winPMC.SetPriceModValue("Low E Argon Glass", walnutSDL_TopliteHeight)
            Me.AddPricingHistory("Low E Argon Glass", walnutSDL_TopliteHeight, iUnit, -1, -1, -1, "=", 78271, walnutSDL_TopliteHeight_PreviousValue, False)
        End If
        If (winProps.CFNotSet_isTopliteHeight2836) Then
            winProps.CF_isTopliteHeight2836 = CustomCondition("isTopliteHeight(28|36)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight2836 = False
        End If
        ' Final low-E band. A match here leaves the H28 lookup as the mod's value.
        If winProps.CF_isTopliteHeight2836 Then
            walnutSDL_TopliteHeight = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Both, RoundingDirections.Nearest, 0.01, RoundingDirections.Nearest, 0.01, "Frame Width")
            walnutSDL_TopliteHeight = DataAccess.LookupPricingDim("Transom Rect Wood LowE H28", "0", walnutSDL_TopliteHeight, 0.0F, 0, m_iPriceBookID)
            walnutSDL_TopliteHeight_PreviousValue = walnutSDL_TopliteHeight
            winPMC.SetPriceModValue("Low E Argon Glass", walnutSDL_TopliteHeight)
            ' Record 78272 ends the low-E sequence.
            Me.AddPricingHistory("Low E Argon Glass", walnutSDL_TopliteHeight, iUnit, -1, -1, -1, "=", 78272, walnutSDL_TopliteHeight_PreviousValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Sets "Glue Chip Glass" in the same way, reading the "Transom Rect Glue Chip Wood" tables and
    ''' logging records 78273 to 78277. Only the mod name, table names and record numbers differ
    ''' from the methods above.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77442(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim walnutSDL_TopliteHeight As Single
        Dim walnutSDL_TopliteHeight_PreviousValue As Single
        If True Then
            walnutSDL_TopliteHeight = 0.0F
            ' Same default of 999999, kept when no band condition holds.
            walnutSDL_TopliteHeight += 999999.0F
            walnutSDL_TopliteHeight_PreviousValue = walnutSDL_TopliteHeight
            ' Glue chip default under its own mod name.
            winPMC.SetPriceModValue("Glue Chip Glass", walnutSDL_TopliteHeight)
            Me.AddPricingHistory("Glue Chip Glass", walnutSDL_TopliteHeight, iUnit, -1, -1, -1, "=", 78273, walnutSDL_TopliteHeight_PreviousValue, False)
        End If
        ' Shared cached band check. The result does not depend on the glass type, because the
        ' condition text and parameters match those used in every other method.
        If (winProps.CFNotSet_isTopliteHeight61199) Then
            winProps.CF_isTopliteHeight61199 = CustomCondition("isTopliteHeight(6|11.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight61199 = False
        End If
        If winProps.CF_isTopliteHeight61199 Then
            walnutSDL_TopliteHeight = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Both, RoundingDirections.Nearest, 0.01, RoundingDirections.Nearest, 0.01, "Frame Width")
            ' Base glue chip table for the lowest band.
            walnutSDL_TopliteHeight = DataAccess.LookupPricingDim("Transom Rect Glue Chip Wood", "0", walnutSDL_TopliteHeight, 0.0F, 0, m_iPriceBookID)
            walnutSDL_TopliteHeight_PreviousValue = walnutSDL_TopliteHeight
            winPMC.SetPriceModValue("Glue Chip Glass", walnutSDL_TopliteHeight)
            Me.AddPricingHistory("Glue Chip Glass", walnutSDL_TopliteHeight, iUnit, -1, -1, -1, "=", 78274, walnutSDL_TopliteHeight_PreviousValue, False)
        End If
        If (winProps.CFNotSet_isTopliteHeight121999) Then
            winProps.CF_isTopliteHeight121999 = CustomCondition("isTopliteHeight(12|19.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight121999 = False
        End If
        If winProps.CF_isTopliteHeight121999 Then
            walnutSDL_TopliteHeight = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Both, RoundingDirections.Nearest, 0.01, RoundingDirections.Nearest, 0.01, "Frame Width")
            ' H12 glue chip table.
            walnutSDL_TopliteHeight = DataAccess.LookupPricingDim("Transom Rect Glue Chip Wood H12", "0", walnutSDL_TopliteHeight, 0.0F, 0, m_iPriceBookID)
            walnutSDL_TopliteHeight_PreviousValue = walnutSDL_TopliteHeight
            winPMC.SetPriceModValue("Glue Chip Glass", walnutSDL_TopliteHeight)
            Me.AddPricingHistory("Glue Chip Glass", walnutSDL_TopliteHeight, iUnit, -1, -1, -1, "=", 78275, walnutSDL_TopliteHeight_PreviousValue, False)
        End If
        If (winProps.CFNotSet_isTopliteHeight202799) Then
            winProps.CF_isTopliteHeight202799 = CustomCondition("isTopliteHeight(20|27.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight202799 = False
        End If
        ' A match on this band replaces any earlier glue chip lookup.
        If winProps.CF_isTopliteHeight202799 Then
            walnutSDL_TopliteHeight = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Both, RoundingDirections.Nearest, 0.01, RoundingDirections.Nearest, 0.01, "Frame Width")
            ' H20 glue chip table.
            walnutSDL_TopliteHeight = DataAccess.LookupPricingDim("Transom Rect Glue Chip Wood H20", "0", walnutSDL_TopliteHeight, 0.0F, 0, m_iPriceBookID)
            walnutSDL_TopliteHeight_PreviousValue = walnutSDL_TopliteHeight
            winPMC.SetPriceModValue("Glue Chip Glass", walnutSDL_TopliteHeight)
            Me.AddPricingHistory("Glue Chip Glass", walnutSDL_TopliteHeight, iUnit, -1, -1, -1, "=", 78276, walnutSDL_TopliteHeight_PreviousValue, False)
        End If
        If (winProps.CFNotSet_isTopliteHeight2836) Then
            winProps.CF_isTopliteHeight2836 = CustomCondition("isTopliteHeight(28|36)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight2836 = False
        End If
        If winProps.CF_isTopliteHeight2836 Then
            walnutSDL_TopliteHeight = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Both, RoundingDirections.Nearest, 0.01, RoundingDirections.Nearest, 0.01, "Frame Width")
            ' H28 glue chip table. When this band holds, its value is what remains under "Glue
            ' Chip Glass".
            walnutSDL_TopliteHeight = DataAccess.LookupPricingDim("Transom Rect Glue Chip Wood H28", "0", walnutSDL_TopliteHeight, 0.0F, 0, m_iPriceBookID)
            walnutSDL_TopliteHeight_PreviousValue = walnutSDL_TopliteHeight
            winPMC.SetPriceModValue("Glue Chip Glass", walnutSDL_TopliteHeight)
            Me.AddPricingHistory("Glue Chip Glass", walnutSDL_TopliteHeight, iUnit, -1, -1, -1, "=", 78277, walnutSDL_TopliteHeight_PreviousValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Sets "Grey Glass". It reads the same "Transom Rect Bronze Grey Wood" tables as the bronze
    ''' method, so for a given window it writes the same numbers under a different mod name, logged
    ''' as records 78278 to 78282.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77443(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim walnutSDL_TopliteHeight As Single
        Dim walnutSDL_TopliteHeight_PreviousValue As Single
        If True Then
            walnutSDL_TopliteHeight = 0.0F
            ' Same default of 999999 as every other method.
            walnutSDL_TopliteHeight += 999999.0F
            walnutSDL_TopliteHeight_PreviousValue = walnutSDL_TopliteHeight
            ' Grey default, kept separate from the bronze mod even though both use the same
            ' lookups.
            winPMC.SetPriceModValue("Grey Glass", walnutSDL_TopliteHeight)
            Me.AddPricingHistory("Grey Glass", walnutSDL_TopliteHeight, iUnit, -1, -1, -1, "=", 78278, walnutSDL_TopliteHeight_PreviousValue, False)
        End If
        ' The cached flag from an earlier method is reused, so grey and bronze always agree on
        ' which bands matched.
        If (winProps.CFNotSet_isTopliteHeight61199) Then
            winProps.CF_isTopliteHeight61199 = CustomCondition("isTopliteHeight(6|11.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight61199 = False
        End If
        If winProps.CF_isTopliteHeight61199 Then
            walnutSDL_TopliteHeight = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Both, RoundingDirections.Nearest, 0.01, RoundingDirections.Nearest, 0.01, "Frame Width")
            ' Same base table as the bronze lowest band.
            walnutSDL_TopliteHeight = DataAccess.LookupPricingDim("Transom Rect Bronze Grey Wood", "0", walnutSDL_TopliteHeight, 0.0F, 0, m_iPriceBookID)
            walnutSDL_TopliteHeight_PreviousValue = walnutSDL_TopliteHeight
            winPMC.SetPriceModValue("Grey Glass", walnutSDL_TopliteHeight)
            Me.AddPricingHistory("Grey Glass", walnutSDL_TopliteHeight, iUnit, -1, -1, -1, "=", 78279, walnutSDL_TopliteHeight_PreviousValue, False)
        End If
        If (winProps.CFNotSet_isTopliteHeight121999) Then
            winProps.CF_isTopliteHeight121999 = CustomCondition("isTopliteHeight(12|19.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight121999 = False
        End If
        If winProps.CF_isTopliteHeight121999 Then
            walnutSDL_TopliteHeight = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Both, RoundingDirections.Nearest, 0.01, RoundingDirections.Nearest, 0.01, "Frame Width")
            ' Same H12 table as bronze.
            walnutSDL_TopliteHeight = DataAccess.LookupPricingDim("Transom Rect Bronze Grey Wood H12", "0", walnutSDL_TopliteHeight, 0.0F, 0, m_iPriceBookID)
            walnutSDL_TopliteHeight_PreviousValue = walnutSDL_TopliteHeight
            winPMC.SetPriceModValue("Grey Glass", walnutSDL_TopliteHeight)
            Me.AddPricingHistory("Grey Glass", walnutSDL_TopliteHeight, iUnit, -1, -1, -1, "=", 78280, walnutSDL_TopliteHeight_PreviousValue, False)
        End If
        If (winProps.CFNotSet_isTopliteHeight202799) Then
            winProps.CF_isTopliteHeight202799 = CustomCondition("isTopliteHeight(20|27.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight202799 = False
        End If
        ' A match replaces the earlier grey value.
        If winProps.CF_isTopliteHeight202799 Then
            walnutSDL_TopliteHeight = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Both, RoundingDirections.Nearest, 0.01, RoundingDirections.Nearest, 0.01, "Frame Width")
            ' Same H20 table as bronze.
            walnutSDL_TopliteHeight = DataAccess.LookupPricingDim("Transom Rect Bronze Grey Wood H20", "0", walnutSDL_TopliteHeight, 0.0F, 0, m_iPriceBookID)
            walnutSDL_TopliteHeight_PreviousValue = walnutSDL_TopliteHeight
            winPMC.SetPriceModValue("Grey Glass", walnutSDL_TopliteHeight)
            Me.AddPricingHistory("Grey Glass", walnutSDL_TopliteHeight, iUnit, -1, -1, -1, "=", 78281, walnutSDL_TopliteHeight_PreviousValue, False)
        End If
        If (winProps.CFNotSet_isTopliteHeight2836) Then
            winProps.CF_isTopliteHeight2836 = CustomCondition("isTopliteHeight(28|36)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight2836 = False
        End If
        ' Final grey band. It uses the H28 table also read by the bronze method.
        If winProps.CF_isTopliteHeight2836 Then
            walnutSDL_TopliteHeight = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Both, RoundingDirections.Nearest, 0.01, RoundingDirections.Nearest, 0.01, "Frame Width")
            walnutSDL_TopliteHeight = DataAccess.LookupPricingDim("Transom Rect Bronze Grey Wood H28", "0", walnutSDL_TopliteHeight, 0.0F, 0, m_iPriceBookID)
            walnutSDL_TopliteHeight_PreviousValue = walnutSDL_TopliteHeight
            winPMC.SetPriceModValue("Grey Glass", walnutSDL_TopliteHeight)
            ' Record 78282 ends the grey sequence.
            Me.AddPricingHistory("Grey Glass", walnutSDL_TopliteHeight, iUnit, -1, -1, -1, "=", 78282, walnutSDL_TopliteHeight_PreviousValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Sets "Pinhead Glass" from the "Transom Rect Pinhead Wood" tables, logging records 78283 to
    ''' 78287, the last numbers used in this file.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77444(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim walnutSDL_TopliteHeight As Single
        Dim walnutSDL_TopliteHeight_PreviousValue As Single
        If True Then
            walnutSDL_TopliteHeight = 0.0F
            ' Same default of 999999, used when no band matches.
            walnutSDL_TopliteHeight += 999999.0F
            walnutSDL_TopliteHeight_PreviousValue = walnutSDL_TopliteHeight
            ' Pinhead default under its own mod name.
            winPMC.SetPriceModValue("Pinhead Glass", walnutSDL_TopliteHeight)
            Me.AddPricingHistory("Pinhead Glass", walnutSDL_TopliteHeight, iUnit, -1, -1, -1, "=", 78283, walnutSDL_TopliteHeight_PreviousValue, False)
        End If
        ' Reuses the band flag shared through winProps. The flag is evaluated here only if no
        ' other method has run yet for this window.
        If (winProps.CFNotSet_isTopliteHeight61199) Then
            winProps.CF_isTopliteHeight61199 = CustomCondition("isTopliteHeight(6|11.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight61199 = False
        End If
        If winProps.CF_isTopliteHeight61199 Then
            walnutSDL_TopliteHeight = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Both, RoundingDirections.Nearest, 0.01, RoundingDirections.Nearest, 0.01, "Frame Width")
            ' Base pinhead table for the lowest band.
            walnutSDL_TopliteHeight = DataAccess.LookupPricingDim("Transom Rect Pinhead Wood", "0", walnutSDL_TopliteHeight, 0.0F, 0, m_iPriceBookID)
            walnutSDL_TopliteHeight_PreviousValue = walnutSDL_TopliteHeight
            winPMC.SetPriceModValue("Pinhead Glass", walnutSDL_TopliteHeight)
            Me.AddPricingHistory("Pinhead Glass", walnutSDL_TopliteHeight, iUnit, -1, -1, -1, "=", 78284, walnutSDL_TopliteHeight_PreviousValue, False)
        End If
        If (winProps.CFNotSet_isTopliteHeight121999) Then
            winProps.CF_isTopliteHeight121999 = CustomCondition("isTopliteHeight(12|19.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight121999 = False
        End If
        If winProps.CF_isTopliteHeight121999 Then
            walnutSDL_TopliteHeight = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Both, RoundingDirections.Nearest, 0.01, RoundingDirections.Nearest, 0.01, "Frame Width")
            ' H12 pinhead table.
            walnutSDL_TopliteHeight = DataAccess.LookupPricingDim("Transom Rect Pinhead Wood H12", "0", walnutSDL_TopliteHeight, 0.0F, 0, m_iPriceBookID)
            walnutSDL_TopliteHeight_PreviousValue = walnutSDL_TopliteHeight
            winPMC.SetPriceModValue("Pinhead Glass", walnutSDL_TopliteHeight)
            Me.AddPricingHistory("Pinhead Glass", walnutSDL_TopliteHeight, iUnit, -1, -1, -1, "=", 78285, walnutSDL_TopliteHeight_PreviousValue, False)
        End If
        If (winProps.CFNotSet_isTopliteHeight202799) Then
            winProps.CF_isTopliteHeight202799 = CustomCondition("isTopliteHeight(20|27.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight202799 = False
        End If
        ' A match here overrides the lower band's pinhead value.
        If winProps.CF_isTopliteHeight202799 Then
            walnutSDL_TopliteHeight = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Both, RoundingDirections.Nearest, 0.01, RoundingDirections.Nearest, 0.01, "Frame Width")
            ' H20 pinhead table.
            walnutSDL_TopliteHeight = DataAccess.LookupPricingDim("Transom Rect Pinhead Wood H20", "0", walnutSDL_TopliteHeight, 0.0F, 0, m_iPriceBookID)
            walnutSDL_TopliteHeight_PreviousValue = walnutSDL_TopliteHeight
            winPMC.SetPriceModValue("Pinhead Glass", walnutSDL_TopliteHeight)
            Me.AddPricingHistory("Pinhead Glass", walnutSDL_TopliteHeight, iUnit, -1, -1, -1, "=", 78286, walnutSDL_TopliteHeight_PreviousValue, False)
        End If
        If (winProps.CFNotSet_isTopliteHeight2836) Then
            winProps.CF_isTopliteHeight2836 = CustomCondition("isTopliteHeight(28|36)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight2836 = False
        End If
        ' Last band tested in the file. When it holds, its lookup is the final pinhead value.
        If winProps.CF_isTopliteHeight2836 Then
            walnutSDL_TopliteHeight = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Both, RoundingDirections.Nearest, 0.01, RoundingDirections.Nearest, 0.01, "Frame Width")
            ' H28 pinhead table.
            walnutSDL_TopliteHeight = DataAccess.LookupPricingDim("Transom Rect Pinhead Wood H28", "0", walnutSDL_TopliteHeight, 0.0F, 0, m_iPriceBookID)
            walnutSDL_TopliteHeight_PreviousValue = walnutSDL_TopliteHeight
            winPMC.SetPriceModValue("Pinhead Glass", walnutSDL_TopliteHeight)
            ' Record 78287 is the highest record number in this file.
            Me.AddPricingHistory("Pinhead Glass", walnutSDL_TopliteHeight, iUnit, -1, -1, -1, "=", 78287, walnutSDL_TopliteHeight_PreviousValue, False)
        End If
    End Sub

#End Region

End Class
