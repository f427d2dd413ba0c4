' Prices a window's grille application for five transom rectangle rules. Each rule is a private
' method with the same shape. It first writes a base value of 999999 under one glass price key.
' Then, for each of four toplite-height custom conditions that holds, it looks up a price by frame
' width in a table and writes that price under the same key. Condition results are cached on the
' shared winProps object with a CFNotSet flag per condition, so once a flag is cleared, any later
' rule method given the same winProps reuses the stored result. Every write to the price mod
' container is paired with an AddPricingHistory entry.
Imports System.Math
Imports System.String
Imports WeltaRia
Imports WeltaRia.Data
Imports WeltaRia.VSAPKLibrary
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region " Generated grille methods "
#Region " Price Rule 63245 "

    ''' <summary>
    ''' Generates the pricing for a grille application in a window
    ''' Grille Style Name: Transom Rect
    ''' Material Name: Bronze Grey Wood
    ''' Price Rule 63245
    ''' </summary>
    ''' <param name="wsProps">The window set-level properties</param>
    ''' <param name="winProps">The window level properties</param>
    ''' <param name="gaProps">The grille application level properties</param>
    ''' <param name="winPMC">The window price mod container</param>
    ''' <param name="iUnit">The unit number</param>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R63245(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Holds the running price for this rule. It is first set to the 999999 base and then
        ' replaced, not added to, by each matching height branch. After the method runs, the last
        ' value passed for "Bronze Glass" comes from the last of the four conditions (checked in
        ' order 6, 12, 20, 28) that held, or is the base value if none held.
        Dim dPriceMod As Single
        Dim dPreviousPriceMod As Single
        ' The block always runs, so "Bronze Glass" receives a value before any height condition is
        ' checked, even when none of the four conditions hold.
        If True Then
            ' Set pricing element variables
            dPriceMod = 0
            ' Adding 999999 to zero gives exactly 999999, because a Single holds every integer
            ' below 16777216 exactly. The history entry therefore records the same figure that is
            ' set.
            dPriceMod += 999999
            ' Previous and current are equal at every history call in this method, because the
            ' previous value is captured right after the new value is computed.
            dPreviousPriceMod = dPriceMod
            winPMC.SetPriceModValue("Bronze Glass", dPriceMod)
            ' The "=" argument and the integer 64179 are recorded with the unit number. Each step
            ' in this rule passes its own integer, 64179 through 64183 in order, so history
            ' entries from different steps can be told apart.
            AddPricingHistory("Bronze Glass", dPriceMod, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64179, dPreviousPriceMod, False)
        End If
        ' If custom condition isTopliteHeight(6|11.99) is true
        If winProps.CFNotSet_isTopliteHeight61199 Then
            ' Evaluated only while the NotSet flag is still True. The result is stored on winProps
            ' so that the other rule methods in this file, which test the same four conditions,
            ' can reuse it. A new CustomPricingConditionParam carries the price mod container and
            ' the current price book ID into the check.
            winProps.CF_isTopliteHeight61199 = Me.CustomCondition("isTopliteHeight(6|11.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            ' Clearing the flag must follow the assignment. If the flag stayed True, every later
            ' rule method would call CustomCondition again for this window.
            winProps.CFNotSet_isTopliteHeight61199 = False
        End If
        ' Tests the cached result rather than the flag, so the branch behaves the same whether the
        ' value was computed just now or by an earlier rule method.
        If winProps.CF_isTopliteHeight61199 Then
            ' Width to use
            dPriceMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.WorkingOpening, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "Frame Width")
            ' The width that feeds the lookup below is "Frame Width" over the working opening,
            ' computed with RoundingDirections.Up and a 0.01F step for both rounding pairs. It is
            ' held in dPriceMod only until the lookup replaces it with a price.
            Dim rc As PricingReturnCodes
            ' Looks up the width in "Transom Rect Bronze Grey Wood" for the current price book.
            ' This base table has no height suffix, while the three taller ranges below use H12,
            ' H20 and H28.
            dPriceMod = DataAccess.LookupPricingDim("Transom Rect Bronze Grey Wood", "0", dPriceMod, 0, rc, m_iPriceBookID)
            dPreviousPriceMod = dPriceMod
            ' Writes under the same "Bronze Glass" key as the base value, so a matching branch
            ' supersedes 999999 as the latest value passed for that key.
            winPMC.SetPriceModValue("Bronze Glass", dPriceMod)
            AddPricingHistory("Bronze Glass", dPriceMod, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64180, dPreviousPriceMod, False)
        End If
        ' If custom condition isTopliteHeight(12|19.99) is true
        If winProps.CFNotSet_isTopliteHeight121999 Then
            ' The four height checks are separate If blocks with no ElseIf, so nothing here stops
            ' two of them from both holding. For example, if both 12|19.99 and 20|27.99 were true,
            ' the H12 price would be written and then the H20 price.
            winProps.CF_isTopliteHeight121999 = Me.CustomCondition("isTopliteHeight(12|19.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight121999 = False
        End If
        If winProps.CF_isTopliteHeight121999 Then
            ' Width to use
            dPriceMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.WorkingOpening, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "Frame Width")
            Dim rc As PricingReturnCodes
            ' The table suffix H12 matches the lower bound in this branch's condition string, just
            ' as H20 and H28 do for the next two branches.
            dPriceMod = DataAccess.LookupPricingDim("Transom Rect Bronze Grey Wood H12", "0", dPriceMod, 0, rc, m_iPriceBookID)
            dPreviousPriceMod = dPriceMod
            winPMC.SetPriceModValue("Bronze Glass", dPriceMod)
            ' The history integer advances by one per branch, reaching 64181 here.
            AddPricingHistory("Bronze Glass", dPriceMod, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64181, dPreviousPriceMod, False)
        End If
        ' If custom condition isTopliteHeight(20|27.99) is true
        If winProps.CFNotSet_isTopliteHeight202799 Then
            ' Uses the same cache pattern for the 20 to 27.99 range. The result is computed at
            ' most once per winProps while its flag is set.
            winProps.CF_isTopliteHeight202799 = Me.CustomCondition("isTopliteHeight(20|27.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight202799 = False
        End If
        If winProps.CF_isTopliteHeight202799 Then
            ' Width to use
            dPriceMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.WorkingOpening, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "Frame Width")
            Dim rc As PricingReturnCodes
            ' Same width input as the other branches; only the table name differs.
            dPriceMod = DataAccess.LookupPricingDim("Transom Rect Bronze Grey Wood H20", "0", dPriceMod, 0, rc, m_iPriceBookID)
            dPreviousPriceMod = dPriceMod
            winPMC.SetPriceModValue("Bronze Glass", dPriceMod)
            AddPricingHistory("Bronze Glass", dPriceMod, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64182, dPreviousPriceMod, False)
        End If
        ' If custom condition isTopliteHeight(28|36) is true
        If winProps.CFNotSet_isTopliteHeight2836 Then
            ' The top range string, 28|36, has no .99 upper bound, unlike the three ranges below
            ' it. The string is passed to CustomCondition exactly as written.
            winProps.CF_isTopliteHeight2836 = Me.CustomCondition("isTopliteHeight(28|36)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight2836 = False
        End If
        If winProps.CF_isTopliteHeight2836 Then
            ' Width to use
            dPriceMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.WorkingOpening, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "Frame Width")
            Dim rc As PricingReturnCodes
            ' The H28 table supplies the price for the tallest range. Because this is the last
            ' branch, its value is the final one passed for "Bronze Glass" whenever its condition
            ' holds.
            dPriceMod = DataAccess.LookupPricingDim("Transom Rect Bronze Grey Wood H28", "0", dPriceMod, 0, rc, m_iPriceBookID)
            dPreviousPriceMod = dPriceMod
            winPMC.SetPriceModValue("Bronze Glass", dPriceMod)
            AddPricingHistory("Bronze Glass", dPriceMod, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64183, dPreviousPriceMod, False)
        End If
    End Sub
#End Region
#Region " Price Rule 63246 "

    ''' <summary>
    ''' Generates the pricing for a grille application in a window
    ''' Grille Style Name: Transom Rect
    ''' Material Name: Wood LowE
    ''' Price Rule 63246
    ''' </summary>
    ''' <param name="wsProps">The window set-level properties</param>
    ''' <param name="winProps">The window level properties</param>
    ''' <param name="gaProps">The grille application level properties</param>
    ''' <param name="winPMC">The window price mod container</param>
    ''' <param name="iUnit">The unit number</param>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R63246(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Same flow as rule 63245, but every write goes under "Low E Argon Glass" and the lookups
        ' use the "Transom Rect Wood LowE" tables.
        Dim dPriceMod As Single
        Dim dPreviousPriceMod As Single
        ' Unconditional block: it guarantees that "Low E Argon Glass" receives the 999999 base
        ' before any height condition is checked.
        If True Then
            ' Set pricing element variables
            dPriceMod = 0
            dPriceMod += 999999
            dPreviousPriceMod = dPriceMod
            ' Sets the base value under the key that every later branch of this rule also writes
            ' to.
            winPMC.SetPriceModValue("Low E Argon Glass", dPriceMod)
            ' History integers for this rule run from 64149 (base) through 64153 (28 to 36 range),
            ' one per step.
            AddPricingHistory("Low E Argon Glass", dPriceMod, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64149, dPreviousPriceMod, False)
        End If
        ' If custom condition isTopliteHeight(6|11.99) is true
        If winProps.CFNotSet_isTopliteHeight61199 Then
            ' If an earlier rule method already evaluated this condition for the same winProps,
            ' the flag is False and this call is skipped.
            winProps.CF_isTopliteHeight61199 = Me.CustomCondition("isTopliteHeight(6|11.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight61199 = False
        End If
        ' The cached Boolean decides whether the width lookup runs. When it is False, the value
        ' written last for this key stays unchanged.
        If winProps.CF_isTopliteHeight61199 Then
            ' Width to use
            dPriceMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.WorkingOpening, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "Frame Width")
            Dim rc As PricingReturnCodes
            ' The unsuffixed LowE table prices the 6 to 11.99 range from the rounded frame width.
            dPriceMod = DataAccess.LookupPricingDim("Transom Rect Wood LowE", "0", dPriceMod, 0, rc, m_iPriceBookID)
            dPreviousPriceMod = dPriceMod
            winPMC.SetPriceModValue("Low E Argon Glass", dPriceMod)
            ' The value recorded here is the looked-up price, not the width, because dPriceMod was
            ' overwritten by the lookup.
            AddPricingHistory("Low E Argon Glass", dPriceMod, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64150, dPreviousPriceMod, False)
        End If
        ' If custom condition isTopliteHeight(12|19.99) is true
        If winProps.CFNotSet_isTopliteHeight121999 Then
            ' Shares the 12|19.99 cache on winProps with every other rule method in this file.
            winProps.CF_isTopliteHeight121999 = Me.CustomCondition("isTopliteHeight(12|19.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight121999 = False
        End If
        If winProps.CF_isTopliteHeight121999 Then
            ' Width to use
            dPriceMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.WorkingOpening, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "Frame Width")
            Dim rc As PricingReturnCodes
            ' The H12 LowE table prices the 12 to 19.99 range.
            dPriceMod = DataAccess.LookupPricingDim("Transom Rect Wood LowE H12", "0", dPriceMod, 0, rc, m_iPriceBookID)
            dPreviousPriceMod = dPriceMod
            winPMC.SetPriceModValue("Low E Argon Glass", dPriceMod)
            AddPricingHistory("Low E Argon Glass", dPriceMod, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64151, dPreviousPriceMod, False)
        End If
        ' If custom condition isTopliteHeight(20|27.99) is true
        If winProps.CFNotSet_isTopliteHeight202799 Then
            ' Shares the 20|27.99 cache on winProps with the other rule methods.
            winProps.CF_isTopliteHeight202799 = Me.CustomCondition("isTopliteHeight(20|27.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight202799 = False
        End If
        If winProps.CF_isTopliteHeight202799 Then
            ' Width to use
            dPriceMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.WorkingOpening, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "Frame Width")
            Dim rc As PricingReturnCodes
            ' The H20 LowE table prices the 20 to 27.99 range.
            dPriceMod = DataAccess.LookupPricingDim("Transom Rect Wood LowE H20", "0", dPriceMod, 0, rc, m_iPriceBookID)
            dPreviousPriceMod = dPriceMod
            winPMC.SetPriceModValue("Low E Argon Glass", dPriceMod)
            AddPricingHistory("Low E Argon Glass", dPriceMod, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64152, dPreviousPriceMod, False)
        End If
        ' If custom condition isTopliteHeight(28|36) is true
        If winProps.CFNotSet_isTopliteHeight2836 Then
            ' Shares the 28|36 cache on winProps with the other rule methods.
            winProps.CF_isTopliteHeight2836 = Me.CustomCondition("isTopliteHeight(28|36)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight2836 = False
        End If
        If winProps.CF_isTopliteHeight2836 Then
            ' Width to use
            dPriceMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.WorkingOpening, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "Frame Width")
            Dim rc As PricingReturnCodes
            ' The H28 LowE table prices the 28 to 36 range. Because this is the last branch, its
            ' result wins when its condition holds.
            dPriceMod = DataAccess.LookupPricingDim("Transom Rect Wood LowE H28", "0", dPriceMod, 0, rc, m_iPriceBookID)
            dPreviousPriceMod = dPriceMod
            winPMC.SetPriceModValue("Low E Argon Glass", dPriceMod)
            AddPricingHistory("Low E Argon Glass", dPriceMod, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64153, dPreviousPriceMod, False)
        End If
    End Sub
#End Region
#Region " Price Rule 63247 "

    ''' <summary>
    ''' Generates the pricing for a grille application in a window
    ''' Grille Style Name: Transom Rect
    ''' Material Name: Glue Chip Wood
    ''' Price Rule 63247
    ''' </summary>
    ''' <param name="wsProps">The window set-level properties</param>
    ''' <param name="winProps">The window level properties</param>
    ''' <param name="gaProps">The grille application level properties</param>
    ''' <param name="winPMC">The window price mod container</param>
    ''' <param name="iUnit">The unit number</param>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R63247(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Same flow as the rules above, but this rule writes under "Glue Chip Glass" and looks up
        ' the "Transom Rect Glue Chip Wood" tables.
        Dim dPriceMod As Single
        Dim dPreviousPriceMod As Single
        ' Always sets the base for "Glue Chip Glass" first, so the key has a value even when all
        ' four height conditions are false.
        If True Then
            ' Set pricing element variables
            dPriceMod = 0
            dPriceMod += 999999
            dPreviousPriceMod = dPriceMod
            ' The base value is set here and can later be superseded by any matching height
            ' branch.
            winPMC.SetPriceModValue("Glue Chip Glass", dPriceMod)
            ' History integers for this rule run from 64164 through 64168.
            AddPricingHistory("Glue Chip Glass", dPriceMod, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64164, dPreviousPriceMod, False)
        End If
        ' If custom condition isTopliteHeight(6|11.99) is true
        If winProps.CFNotSet_isTopliteHeight61199 Then
            ' Reads from or fills the shared 6|11.99 cache on winProps.
            winProps.CF_isTopliteHeight61199 = Me.CustomCondition("isTopliteHeight(6|11.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight61199 = False
        End If
        If winProps.CF_isTopliteHeight61199 Then
            ' Width to use
            dPriceMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.WorkingOpening, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "Frame Width")
            Dim rc As PricingReturnCodes
            ' The unsuffixed Glue Chip Wood table prices the 6 to 11.99 range.
            dPriceMod = DataAccess.LookupPricingDim("Transom Rect Glue Chip Wood", "0", dPriceMod, 0, rc, m_iPriceBookID)
            dPreviousPriceMod = dPriceMod
            winPMC.SetPriceModValue("Glue Chip Glass", dPriceMod)
            AddPricingHistory("Glue Chip Glass", dPriceMod, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64165, dPreviousPriceMod, False)
        End If
        ' If custom condition isTopliteHeight(12|19.99) is true
        If winProps.CFNotSet_isTopliteHeight121999 Then
            ' Reads from or fills the shared 12|19.99 cache.
            winProps.CF_isTopliteHeight121999 = Me.CustomCondition("isTopliteHeight(12|19.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight121999 = False
        End If
        If winProps.CF_isTopliteHeight121999 Then
            ' Width to use
            dPriceMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.WorkingOpening, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "Frame Width")
            Dim rc As PricingReturnCodes
            ' The H12 Glue Chip Wood table prices the 12 to 19.99 range.
            dPriceMod = DataAccess.LookupPricingDim("Transom Rect Glue Chip Wood H12", "0", dPriceMod, 0, rc, m_iPriceBookID)
            dPreviousPriceMod = dPriceMod
            winPMC.SetPriceModValue("Glue Chip Glass", dPriceMod)
            AddPricingHistory("Glue Chip Glass", dPriceMod, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64166, dPreviousPriceMod, False)
        End If
        ' If custom condition isTopliteHeight(20|27.99) is true
        If winProps.CFNotSet_isTopliteHeight202799 Then
            ' Reads from or fills the shared 20|27.99 cache.
            winProps.CF_isTopliteHeight202799 = Me.CustomCondition("isTopliteHeight(20|27.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight202799 = False
        End If
        If winProps.CF_isTopliteHeight202799 Then
            ' Width to use
            dPriceMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.WorkingOpening, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "Frame Width")
            Dim rc As PricingReturnCodes
            ' The H20 Glue Chip Wood table prices the 20 to 27.99 range.
            dPriceMod = DataAccess.LookupPricingDim("Transom Rect Glue Chip Wood H20", "0", dPriceMod, 0, rc, m_iPriceBookID)
            dPreviousPriceMod = dPriceMod
            winPMC.SetPriceModValue("Glue Chip Glass", dPriceMod)
            AddPricingHistory("Glue Chip Glass", dPriceMod, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64167, dPreviousPriceMod, False)
        End If
        ' If custom condition isTopliteHeight(28|36) is true
        If winProps.CFNotSet_isTopliteHeight2836 Then
            ' Reads from or fills the shared 28|36 cache.
            winProps.CF_isTopliteHeight2836 = Me.CustomCondition("isTopliteHeight(28|36)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight2836 = False
        End If
        If winProps.CF_isTopliteHeight2836 Then
            ' Width to use
            dPriceMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.WorkingOpening, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "Frame Width")
            Dim rc As PricingReturnCodes
            ' The H28 Glue Chip Wood table prices the 28 to 36 range and is the last possible
            ' write for "Glue Chip Glass".
            dPriceMod = DataAccess.LookupPricingDim("Transom Rect Glue Chip Wood H28", "0", dPriceMod, 0, rc, m_iPriceBookID)
            dPreviousPriceMod = dPriceMod
            winPMC.SetPriceModValue("Glue Chip Glass", dPriceMod)
            AddPricingHistory("Glue Chip Glass", dPriceMod, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64168, dPreviousPriceMod, False)
        End If
    End Sub
#End Region
#Region " Price Rule 63248 "

    ''' <summary>
    ''' Generates the pricing for a grille application in a window
    ''' Grille Style Name: Transom Rect
    ''' Material Name: Bronze Grey Wood
    ''' Price Rule 63248
    ''' </summary>
    ''' <param name="wsProps">The window set-level properties</param>
    ''' <param name="winProps">The window level properties</param>
    ''' <param name="gaProps">The grille application level properties</param>
    ''' <param name="winPMC">The window price mod container</param>
    ''' <param name="iUnit">The unit number</param>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R63248(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Same flow as the rules above, but this rule writes under "Grey Glass" while reading the
        ' same four "Transom Rect Bronze Grey Wood" tables as rule 63245. When both rules run for
        ' a window, both keys receive prices from the same tables.
        Dim dPriceMod As Single
        Dim dPreviousPriceMod As Single
        ' Unconditional base step for "Grey Glass", run before any height check.
        If True Then
            ' Set pricing element variables
            dPriceMod = 0
            dPriceMod += 999999
            dPreviousPriceMod = dPriceMod
            ' Sets the 999999 base under "Grey Glass", the key that all of this rule's later
            ' branches also write to.
            winPMC.SetPriceModValue("Grey Glass", dPriceMod)
            ' History integers for this rule run from 64174 through 64178, just below rule 63245's
            ' 64179 through 64183.
            AddPricingHistory("Grey Glass", dPriceMod, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64174, dPreviousPriceMod, False)
        End If
        ' If custom condition isTopliteHeight(6|11.99) is true
        If winProps.CFNotSet_isTopliteHeight61199 Then
            ' If rule 63245 already ran with this winProps, this flag is already False and its
            ' cached result is reused here.
            winProps.CF_isTopliteHeight61199 = Me.CustomCondition("isTopliteHeight(6|11.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight61199 = False
        End If
        If winProps.CF_isTopliteHeight61199 Then
            ' Width to use
            dPriceMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.WorkingOpening, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "Frame Width")
            Dim rc As PricingReturnCodes
            ' The unsuffixed Bronze Grey Wood table prices the 6 to 11.99 range for this key,
            ' exactly as it does in rule 63245.
            dPriceMod = DataAccess.LookupPricingDim("Transom Rect Bronze Grey Wood", "0", dPriceMod, 0, rc, m_iPriceBookID)
            dPreviousPriceMod = dPriceMod
            winPMC.SetPriceModValue("Grey Glass", dPriceMod)
            AddPricingHistory("Grey Glass", dPriceMod, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64175, dPreviousPriceMod, False)
        End If
        ' If custom condition isTopliteHeight(12|19.99) is true
        If winProps.CFNotSet_isTopliteHeight121999 Then
            ' Reads from or fills the shared 12|19.99 cache.
            winProps.CF_isTopliteHeight121999 = Me.CustomCondition("isTopliteHeight(12|19.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight121999 = False
        End If
        If winProps.CF_isTopliteHeight121999 Then
            ' Width to use
            dPriceMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.WorkingOpening, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "Frame Width")
            Dim rc As PricingReturnCodes
            ' The H12 Bronze Grey Wood table, also used by rule 63245.
            dPriceMod = DataAccess.LookupPricingDim("Transom Rect Bronze Grey Wood H12", "0", dPriceMod, 0, rc, m_iPriceBookID)
            dPreviousPriceMod = dPriceMod
            winPMC.SetPriceModValue("Grey Glass", dPriceMod)
            AddPricingHistory("Grey Glass", dPriceMod, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64176, dPreviousPriceMod, False)
        End If
        ' If custom condition isTopliteHeight(20|27.99) is true
        If winProps.CFNotSet_isTopliteHeight202799 Then
            ' Reads from or fills the shared 20|27.99 cache.
            winProps.CF_isTopliteHeight202799 = Me.CustomCondition("isTopliteHeight(20|27.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight202799 = False
        End If
        If winProps.CF_isTopliteHeight202799 Then
            ' Width to use
            dPriceMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.WorkingOpening, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "Frame Width")
            Dim rc As PricingReturnCodes
            ' The H20 Bronze Grey Wood table, also used by rule 63245.
            dPriceMod = DataAccess.LookupPricingDim("Transom Rect Bronze Grey Wood H20", "0", dPriceMod, 0, rc, m_iPriceBookID)
            dPreviousPriceMod = dPriceMod
            winPMC.SetPriceModValue("Grey Glass", dPriceMod)
            AddPricingHistory("Grey Glass", dPriceMod, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64177, dPreviousPriceMod, False)
        End If
        ' If custom condition isTopliteHeight(28|36) is true
        If winProps.CFNotSet_isTopliteHeight2836 Then
            ' Reads from or fills the shared 28|36 cache.
            winProps.CF_isTopliteHeight2836 = Me.CustomCondition("isTopliteHeight(28|36)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight2836 = False
        End If
        If winProps.CF_isTopliteHeight2836 Then
            ' Width to use
            dPriceMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.WorkingOpening, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "Frame Width")
            Dim rc As PricingReturnCodes
            ' The H28 Bronze Grey Wood table is the last possible write for "Grey Glass".
            dPriceMod = DataAccess.LookupPricingDim("Transom Rect Bronze Grey Wood H28", "0", dPriceMod, 0, rc, m_iPriceBookID)
            dPreviousPriceMod = dPriceMod
            winPMC.SetPriceModValue("Grey Glass", dPriceMod)
            AddPricingHistory("Grey Glass", dPriceMod, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64178, dPreviousPriceMod, False)
        End If
    End Sub
#End Region
#Region " Price Rule 63249 "

    ''' <summary>
    ''' Generates the pricing for a grille application in a window
    ''' Grille Style Name: Transom Rect
    ''' Material Name: Pinhead Wood
    ''' Price Rule 63249
    ''' </summary>
    ''' <param name="wsProps">The window set-level properties</param>
    ''' <param name="winProps">The window level properties</param>
    ''' <param name="gaProps">The grille application level properties</param>
    ''' <param name="winPMC">The window price mod container</param>
    ''' <param name="iUnit">The unit number</param>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R63249(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Same flow as the rules above, but this rule writes under "Pinhead Glass" and looks up
        ' the "Transom Rect Pinhead Wood" tables.
        Dim dPriceMod As Single
        Dim dPreviousPriceMod As Single
        ' Always sets the "Pinhead Glass" base before any height condition is checked.
        If True Then
            ' Set pricing element variables
            dPriceMod = 0
            dPriceMod += 999999
            dPreviousPriceMod = dPriceMod
            ' The base value can be superseded by any of the four height branches below.
            winPMC.SetPriceModValue("Pinhead Glass", dPriceMod)
            ' History integers for this rule run from 64214 through 64218, one per step.
            AddPricingHistory("Pinhead Glass", dPriceMod, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64214, dPreviousPriceMod, False)
        End If
        ' If custom condition isTopliteHeight(6|11.99) is true
        If winProps.CFNotSet_isTopliteHeight61199 Then
            ' Reads from or fills the shared 6|11.99 cache on winProps.
            winProps.CF_isTopliteHeight61199 = Me.CustomCondition("isTopliteHeight(6|11.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight61199 = False
        End If
        If winProps.CF_isTopliteHeight61199 Then
            ' Width to use
            dPriceMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.WorkingOpening, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "Frame Width")
            Dim rc As PricingReturnCodes
            ' The unsuffixed Pinhead Wood table prices the 6 to 11.99 range from the rounded frame
            ' width.
            dPriceMod = DataAccess.LookupPricingDim("Transom Rect Pinhead Wood", "0", dPriceMod, 0, rc, m_iPriceBookID)
            dPreviousPriceMod = dPriceMod
            winPMC.SetPriceModValue("Pinhead Glass", dPriceMod)
            AddPricingHistory("Pinhead Glass", dPriceMod, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64215, dPreviousPriceMod, False)
        End If
        ' If custom condition isTopliteHeight(12|19.99) is true
        If winProps.CFNotSet_isTopliteHeight121999 Then
            ' Reads from or fills the shared 12|19.99 cache.
            winProps.CF_isTopliteHeight121999 = Me.CustomCondition("isTopliteHeight(12|19.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight121999 = False
        End If
        If winProps.CF_isTopliteHeight121999 Then
            ' Width to use
            dPriceMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.WorkingOpening, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "Frame Width")
            Dim rc As PricingReturnCodes
            ' The H12 Pinhead Wood table prices the 12 to 19.99 range.
            dPriceMod = DataAccess.LookupPricingDim("Transom Rect Pinhead Wood H12", "0", dPriceMod, 0, rc, m_iPriceBookID)
            dPreviousPriceMod = dPriceMod
            winPMC.SetPriceModValue("Pinhead Glass", dPriceMod)
            AddPricingHistory("Pinhead Glass", dPriceMod, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64216, dPreviousPriceMod, False)
        End If
        ' If custom condition isTopliteHeight(20|27.99) is true
        If winProps.CFNotSet_isTopliteHeight202799 Then
            ' Reads from or fills the shared 20|27.99 cache.
            winProps.CF_isTopliteHeight202799 = Me.CustomCondition("isTopliteHeight(20|27.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight202799 = False
        End If
        If winProps.CF_isTopliteHeight202799 Then
            ' Width to use
            dPriceMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.WorkingOpening, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "Frame Width")
            Dim rc As PricingReturnCodes
            ' The H20 Pinhead Wood table prices the 20 to 27.99 range.
            dPriceMod = DataAccess.LookupPricingDim("Transom Rect Pinhead Wood H20", "0", dPriceMod, 0, rc, m_iPriceBookID)
            dPreviousPriceMod = dPriceMod
            winPMC.SetPriceModValue("Pinhead Glass", dPriceMod)
            AddPricingHistory("Pinhead Glass", dPriceMod, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64217, dPreviousPriceMod, False)
        End If
        ' If custom condition isTopliteHeight(28|36) is true
        If winProps.CFNotSet_isTopliteHeight2836 Then
            ' Reads from or fills the shared 28|36 cache.
            winProps.CF_isTopliteHeight2836 = Me.CustomCondition("isTopliteHeight(28|36)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight2836 = False
        End If
        If winProps.CF_isTopliteHeight2836 Then
            ' Width to use
            dPriceMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.WorkingOpening, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "Frame Width")
            Dim rc As PricingReturnCodes
            ' The H28 Pinhead Wood table prices the 28 to 36 range and is the final possible write
            ' for "Pinhead Glass".
            dPriceMod = DataAccess.LookupPricingDim("Transom Rect Pinhead Wood H28", "0", dPriceMod, 0, rc, m_iPriceBookID)
            dPreviousPriceMod = dPriceMod
            winPMC.SetPriceModValue("Pinhead Glass", dPriceMod)
            AddPricingHistory("Pinhead Glass", dPriceMod, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 64218, dPreviousPriceMod, False)
        End If
    End Sub
#End Region
#End Region


End Class
