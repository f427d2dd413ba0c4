' Sets a window unit's "Base Price" price mod from a width-keyed pricing table, choosing the table
' by which jamb-range custom condition holds for the window. The four methods share one pattern
' and differ only in the table-name suffix (none, H12, H20, H28) and the history ids they record.
' Each condition's result is cached on the shared WindowInfo_PB7 through a CF_ value and a
' CFNotSet_ flag, so whichever method runs first evaluates it and the others reuse the stored
' result. The file compiles only when the NoPricing symbol is not defined.
#If Not NoPricing Then

Imports System.Runtime.InteropServices
Imports WeltaRia.Data
Imports WeltaRia.Data.Util
Imports ZALDETIA.Documents

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "private instance methods"

#Region "GeneratePriceMods_PB7"

    ''' <summary>
    ''' Prices from the unsuffixed "Transom Rect Base Hybrid" tables. Each of the five blocks tests
    ''' one jamb range. When the range holds, the block reads the rough frame width, looks up a
    ''' price for that width, stores it as "Base Price" on winPMC and logs a history entry. If none
    ''' of the five conditions holds, this method makes no SetPriceModValue call. If several hold,
    ''' each matching block calls SetPriceModValue for "Base Price" in turn, so the last call comes
    ''' from the last matching block.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R66048( _
            ByVal wsProps As WindowSetInfo_PB7, _
            ByVal winProps As WindowInfo_PB7, _
            ByVal gaProps As GrilleAppInfo_PB7, _
            ByVal winPMC As PriceModContainer, _
            ByVal iUnit As Integer)

        ' Holds two things in turn: first the rounded frame width given to the lookup, then the
        ' looked-up price given to the history.
        Dim f As Single
        ' Result of the table lookup; written only inside a block whose condition holds.
        Dim fBasePrice As Single
        ' Return-code slot passed to LookupPricingDim; reset before every lookup.
        Dim dsReturnCode As PricingReturnCodes


        ' The CFNotSet_ flag stays True until this condition has been evaluated for this window.
        ' Example: if this method finds isTopliteJamb(0|5.5) true, the flag becomes False. R66054,
        ' R66060 and R66066, called later with the same winProps, then read the cached True
        ' without calling CustomCondition again.
        If winProps.CFNotSet_isTopliteJamb055 Then
            ' The condition text is passed as written, together with a parameter built from the
            ' price mod container and the current price book ID.
            winProps.CF_isTopliteJamb055 = CustomCondition("isTopliteJamb(0|5.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            ' The flag is cleared only after the result is stored. If CustomCondition throws, the
            ' flag stays True and the condition is evaluated again on the next call, so no default
            ' False is cached in its place.
            winProps.CFNotSet_isTopliteJamb055 = False
        End If
        ' Ranges are tested in ascending order (0|5.5, 6.375|8.825, 9|9.75, 9.825|11.5,
        ' 11.625|13.5), and each is tested even when an earlier one matched.
        If (winProps.CF_isTopliteJamb055 = True) Then

            ' initialize BasePrice
            f = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            ' f now holds the rough "Frame Width", requested rounded to the closest 0.01; a width
            ' of 35.126 would become 35.13. The return code is reset to the enum's zero value so
            ' nothing from an earlier block is passed in.
            dsReturnCode = Nothing
            ' Width is the only value that varies in the lookup; the "0" and 0 arguments are the
            ' same in every block of the file. The table name is passed verbatim, trailing space
            ' included.
            fBasePrice = DataAccess.LookupPricingDim("Transom Rect Base Hybrid 5 ", "0", f, 0, dsReturnCode, m_iPriceBookID)
            ' Overwriting f with the price drops the width, so the history entry below records the
            ' price rather than the width.
            f = fBasePrice
            ' Every block in all four methods writes the same "Base Price" key.
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            ' Records the assignment for unit iUnit with operator "=" and id 66041. Each block
            ' uses its own id (66041, 66047, 66046, 66045, 66044 in this method), so history
            ' entries from different ranges stay distinct.
            AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 66041, f, False)
        End If
        ' Same cache-then-test pattern for 6.375|8.825. This block runs after the 0|5.5 block, so
        ' when both hold its price is set later.
        If winProps.CFNotSet_isTopliteJamb63758825 Then
            winProps.CF_isTopliteJamb63758825 = CustomCondition("isTopliteJamb(6.375|8.825)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb63758825 = False
        End If
        If (winProps.CF_isTopliteJamb63758825 = True) Then

            ' initialize BasePrice
            f = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            dsReturnCode = Nothing
            ' The 6-8 table name also keeps its trailing space.
            fBasePrice = DataAccess.LookupPricingDim("Transom Rect Base Hybrid 6-8 ", "0", f, 0, dsReturnCode, m_iPriceBookID)
            f = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            ' The id 66047 belongs to the second range even though it is the highest id in this
            ' method; ids are not in range order here.
            AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 66047, f, False)
        End If
        ' Same cache-then-test pattern for 9|9.75.
        If winProps.CFNotSet_isTopliteJamb9975 Then
            winProps.CF_isTopliteJamb9975 = CustomCondition("isTopliteJamb(9|9.75)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb9975 = False
        End If
        If (winProps.CF_isTopliteJamb9975 = True) Then

            ' initialize BasePrice
            f = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            dsReturnCode = Nothing
            ' Unlike the two names above, this table name has no trailing space.
            fBasePrice = DataAccess.LookupPricingDim("Transom Rect Base Hybrid 9", "0", f, 0, dsReturnCode, m_iPriceBookID)
            f = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 66046, f, False)
        End If
        ' Same cache-then-test pattern for 9.825|11.5.
        If winProps.CFNotSet_isTopliteJamb9825115 Then
            winProps.CF_isTopliteJamb9825115 = CustomCondition("isTopliteJamb(9.825|11.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb9825115 = False
        End If
        If (winProps.CF_isTopliteJamb9825115 = True) Then

            ' initialize BasePrice
            f = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            dsReturnCode = Nothing
            ' Lookup keyed by the same rounded width, read again just above.
            fBasePrice = DataAccess.LookupPricingDim("Transom Rect Base Hybrid 10-11", "0", f, 0, dsReturnCode, m_iPriceBookID)
            f = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 66045, f, False)
        End If
        ' Last range, 11.625|13.5; a match here makes the final SetPriceModValue call in this
        ' method.
        If winProps.CFNotSet_isTopliteJamb11625135 Then
            winProps.CF_isTopliteJamb11625135 = CustomCondition("isTopliteJamb(11.625|13.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb11625135 = False
        End If
        If (winProps.CF_isTopliteJamb11625135 = True) Then

            ' initialize BasePrice
            f = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            dsReturnCode = Nothing
            ' Table for the last range; the width is recomputed rather than reused from an earlier
            ' block, because f may already hold a price.
            fBasePrice = DataAccess.LookupPricingDim("Transom Rect Base Hybrid 12-13", "0", f, 0, dsReturnCode, m_iPriceBookID)
            f = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            ' Id 66044 marks the last range in this method's history.
            AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 66044, f, False)
        End If

    End Sub

    ''' <summary>
    ''' Same five-range structure as R66048, but every table name ends in " H12" and the history ids
    ''' run from 66053 down to 66049 in range order. Because the cache flags live on winProps,
    ''' calling this after R66048 with the same window evaluates no conditions and goes straight to
    ''' the cached results.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R66054( _
            ByVal wsProps As WindowSetInfo_PB7, _
            ByVal winProps As WindowInfo_PB7, _
            ByVal gaProps As GrilleAppInfo_PB7, _
            ByVal winPMC As PriceModContainer, _
            ByVal iUnit As Integer)

        Dim f As Single
        Dim fBasePrice As Single
        Dim dsReturnCode As PricingReturnCodes


        ' Reuses the cached result of isTopliteJamb(0|5.5) if any earlier method already evaluated
        ' it for this window.
        If winProps.CFNotSet_isTopliteJamb055 Then
            winProps.CF_isTopliteJamb055 = CustomCondition("isTopliteJamb(0|5.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb055 = False
        End If
        If (winProps.CF_isTopliteJamb055 = True) Then

            ' initialize BasePrice
            f = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            dsReturnCode = Nothing
            ' The H12 name has no trailing space after the suffix; only the unsuffixed tables in
            ' R66048 carry one.
            fBasePrice = DataAccess.LookupPricingDim("Transom Rect Base Hybrid 5 H12", "0", f, 0, dsReturnCode, m_iPriceBookID)
            f = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            ' Ids here descend with each range: 66053 for the first range, down to 66049 for the
            ' last.
            AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 66053, f, False)
        End If
        If winProps.CFNotSet_isTopliteJamb63758825 Then
            winProps.CF_isTopliteJamb63758825 = CustomCondition("isTopliteJamb(6.375|8.825)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb63758825 = False
        End If
        If (winProps.CF_isTopliteJamb63758825 = True) Then

            ' initialize BasePrice
            f = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            dsReturnCode = Nothing
            fBasePrice = DataAccess.LookupPricingDim("Transom Rect Base Hybrid 6-8 H12", "0", f, 0, dsReturnCode, m_iPriceBookID)
            f = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 66052, f, False)
        End If
        ' The cache flag for 9|9.75 is shared with the other three methods, so only the first
        ' evaluation calls CustomCondition.
        If winProps.CFNotSet_isTopliteJamb9975 Then
            winProps.CF_isTopliteJamb9975 = CustomCondition("isTopliteJamb(9|9.75)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb9975 = False
        End If
        If (winProps.CF_isTopliteJamb9975 = True) Then

            ' initialize BasePrice
            f = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            dsReturnCode = Nothing
            ' Same width, H12 table for the 9|9.75 range.
            fBasePrice = DataAccess.LookupPricingDim("Transom Rect Base Hybrid 9 H12", "0", f, 0, dsReturnCode, m_iPriceBookID)
            f = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 66051, f, False)
        End If
        If winProps.CFNotSet_isTopliteJamb9825115 Then
            winProps.CF_isTopliteJamb9825115 = CustomCondition("isTopliteJamb(9.825|11.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb9825115 = False
        End If
        If (winProps.CF_isTopliteJamb9825115 = True) Then

            ' initialize BasePrice
            f = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            dsReturnCode = Nothing
            ' H12 table for the 9.825|11.5 range.
            fBasePrice = DataAccess.LookupPricingDim("Transom Rect Base Hybrid 10-11 H12", "0", f, 0, dsReturnCode, m_iPriceBookID)
            f = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 66050, f, False)
        End If
        ' Last range for the H12 tables.
        If winProps.CFNotSet_isTopliteJamb11625135 Then
            winProps.CF_isTopliteJamb11625135 = CustomCondition("isTopliteJamb(11.625|13.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb11625135 = False
        End If
        If (winProps.CF_isTopliteJamb11625135 = True) Then

            ' initialize BasePrice
            f = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            dsReturnCode = Nothing
            ' If this lookup runs, its price is the final "Base Price" set by this method.
            fBasePrice = DataAccess.LookupPricingDim("Transom Rect Base Hybrid 12-13 H12", "0", f, 0, dsReturnCode, m_iPriceBookID)
            f = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 66049, f, False)
        End If

    End Sub

    ''' <summary>
    ''' Same five-range structure again, with table names ending in " H20" and history ids 66059
    ''' down to 66055 in range order. The conditions come from the same cached CF_ values, so this
    ''' method only changes which tables are read.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R66060( _
            ByVal wsProps As WindowSetInfo_PB7, _
            ByVal winProps As WindowInfo_PB7, _
            ByVal gaProps As GrilleAppInfo_PB7, _
            ByVal winPMC As PriceModContainer, _
            ByVal iUnit As Integer)

        Dim f As Single
        Dim fBasePrice As Single
        Dim dsReturnCode As PricingReturnCodes


        ' First range for the H20 tables; cached result reused when present.
        If winProps.CFNotSet_isTopliteJamb055 Then
            winProps.CF_isTopliteJamb055 = CustomCondition("isTopliteJamb(0|5.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb055 = False
        End If
        If (winProps.CF_isTopliteJamb055 = True) Then

            ' initialize BasePrice
            f = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            dsReturnCode = Nothing
            ' A different suffix only changes the table name; the width argument is computed
            ' exactly as in the other methods.
            fBasePrice = DataAccess.LookupPricingDim("Transom Rect Base Hybrid 5 H20", "0", f, 0, dsReturnCode, m_iPriceBookID)
            f = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            ' 66059 is this method's id for the first range.
            AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 66059, f, False)
        End If
        If winProps.CFNotSet_isTopliteJamb63758825 Then
            winProps.CF_isTopliteJamb63758825 = CustomCondition("isTopliteJamb(6.375|8.825)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb63758825 = False
        End If
        If (winProps.CF_isTopliteJamb63758825 = True) Then

            ' initialize BasePrice
            f = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            dsReturnCode = Nothing
            fBasePrice = DataAccess.LookupPricingDim("Transom Rect Base Hybrid 6-8 H20", "0", f, 0, dsReturnCode, m_iPriceBookID)
            f = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 66058, f, False)
        End If
        ' Middle range 9|9.75 for H20.
        If winProps.CFNotSet_isTopliteJamb9975 Then
            winProps.CF_isTopliteJamb9975 = CustomCondition("isTopliteJamb(9|9.75)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb9975 = False
        End If
        If (winProps.CF_isTopliteJamb9975 = True) Then

            ' initialize BasePrice
            f = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            dsReturnCode = Nothing
            ' H20 table for 9|9.75; the price overwrites f as in every block.
            fBasePrice = DataAccess.LookupPricingDim("Transom Rect Base Hybrid 9 H20", "0", f, 0, dsReturnCode, m_iPriceBookID)
            f = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 66057, f, False)
        End If
        If winProps.CFNotSet_isTopliteJamb9825115 Then
            winProps.CF_isTopliteJamb9825115 = CustomCondition("isTopliteJamb(9.825|11.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb9825115 = False
        End If
        If (winProps.CF_isTopliteJamb9825115 = True) Then

            ' initialize BasePrice
            f = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            dsReturnCode = Nothing
            ' H20 table for 9.825|11.5.
            fBasePrice = DataAccess.LookupPricingDim("Transom Rect Base Hybrid 10-11 H20", "0", f, 0, dsReturnCode, m_iPriceBookID)
            f = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 66056, f, False)
        End If
        If winProps.CFNotSet_isTopliteJamb11625135 Then
            winProps.CF_isTopliteJamb11625135 = CustomCondition("isTopliteJamb(11.625|13.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb11625135 = False
        End If
        ' Last range for the H20 tables.
        If (winProps.CF_isTopliteJamb11625135 = True) Then

            ' initialize BasePrice
            f = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            dsReturnCode = Nothing
            fBasePrice = DataAccess.LookupPricingDim("Transom Rect Base Hybrid 12-13 H20", "0", f, 0, dsReturnCode, m_iPriceBookID)
            f = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            ' 66055 is this method's id for the last range.
            AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 66055, f, False)
        End If

    End Sub

    ''' <summary>
    ''' Final variant: table names end in " H28" and history ids run from 66065 down to 66061 in
    ''' range order. It shares the same cached conditions and the same "Base Price" key, so it
    ''' writes the same key as the other three methods.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R66066( _
            ByVal wsProps As WindowSetInfo_PB7, _
            ByVal winProps As WindowInfo_PB7, _
            ByVal gaProps As GrilleAppInfo_PB7, _
            ByVal winPMC As PriceModContainer, _
            ByVal iUnit As Integer)

        Dim f As Single
        Dim fBasePrice As Single
        Dim dsReturnCode As PricingReturnCodes


        ' First range for the H28 tables; evaluated here only if no earlier method has cached it.
        If winProps.CFNotSet_isTopliteJamb055 Then
            winProps.CF_isTopliteJamb055 = CustomCondition("isTopliteJamb(0|5.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb055 = False
        End If
        If (winProps.CF_isTopliteJamb055 = True) Then

            ' initialize BasePrice
            f = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            dsReturnCode = Nothing
            ' H28 table for the first range.
            fBasePrice = DataAccess.LookupPricingDim("Transom Rect Base Hybrid 5 H28", "0", f, 0, dsReturnCode, m_iPriceBookID)
            f = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            ' 66065 is this method's id for the first range.
            AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 66065, f, False)
        End If
        If winProps.CFNotSet_isTopliteJamb63758825 Then
            winProps.CF_isTopliteJamb63758825 = CustomCondition("isTopliteJamb(6.375|8.825)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb63758825 = False
        End If
        If (winProps.CF_isTopliteJamb63758825 = True) Then

            ' initialize BasePrice
            f = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            dsReturnCode = Nothing
            fBasePrice = DataAccess.LookupPricingDim("Transom Rect Base Hybrid 6-8 H28", "0", f, 0, dsReturnCode, m_iPriceBookID)
            f = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 66064, f, False)
        End If
        ' Middle range 9|9.75 for H28.
        If winProps.CFNotSet_isTopliteJamb9975 Then
            winProps.CF_isTopliteJamb9975 = CustomCondition("isTopliteJamb(9|9.75)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb9975 = False
        End If
        If (winProps.CF_isTopliteJamb9975 = True) Then

            ' initialize BasePrice
            f = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            dsReturnCode = Nothing
            ' H28 table for 9|9.75.
            fBasePrice = DataAccess.LookupPricingDim("Transom Rect Base Hybrid 9 H28", "0", f, 0, dsReturnCode, m_iPriceBookID)
            f = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 66063, f, False)
        End If
        If winProps.CFNotSet_isTopliteJamb9825115 Then
            winProps.CF_isTopliteJamb9825115 = CustomCondition("isTopliteJamb(9.825|11.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb9825115 = False
        End If
        If (winProps.CF_isTopliteJamb9825115 = True) Then

            ' initialize BasePrice
            f = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            dsReturnCode = Nothing
            ' H28 table for 9.825|11.5.
            fBasePrice = DataAccess.LookupPricingDim("Transom Rect Base Hybrid 10-11 H28", "0", f, 0, dsReturnCode, m_iPriceBookID)
            f = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 66062, f, False)
        End If
        ' Last range of the last method; its flag, like the others, stays False after the first
        ' evaluation for this window.
        If winProps.CFNotSet_isTopliteJamb11625135 Then
            winProps.CF_isTopliteJamb11625135 = CustomCondition("isTopliteJamb(11.625|13.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb11625135 = False
        End If
        If (winProps.CF_isTopliteJamb11625135 = True) Then

            ' initialize BasePrice
            f = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Rough, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            dsReturnCode = Nothing
            ' H28 table for 11.625|13.5.
            fBasePrice = DataAccess.LookupPricingDim("Transom Rect Base Hybrid 12-13 H28", "0", f, 0, dsReturnCode, m_iPriceBookID)
            f = fBasePrice
            winPMC.SetPriceModValue("Base Price", fBasePrice)
            ' 66061 is this method's id for the last range.
            AddPricingHistory("Base Price", fBasePrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 66061, f, False)
        End If

    End Sub


#End Region 'GeneratePriceMods_PB7

#End Region 'private instance methods

End Class 'GeneratedScript_Pricing

#End If
