' Prices rectangular transom units by writing named price modifiers into a PriceModContainer and
' logging each change with AddPricingHistory, which takes an operator, a rule number and the raw
' table amount. Two methods set Base Price from frame-width tables chosen by jamb range, and a
' third adds a hybrid upcharge onto whatever Base Price already holds, so its result depends on
' the earlier steps. Another method zeroes Lite Price. A further method picks a lite table from
' the door glass answers and, for tempered glass, calls a helper that adds a tempering upcharge
' onto Lite Price. The three jamb-range conditions are cached in flag pairs on winProps, and every
' method that tests them shares those pairs.
Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Replaces Base Price with a value from one of the three H14-26 tables, which differ only by
    ''' jamb range. The flag pairs are shared with the other jamb methods, so whichever of them runs
    ''' first for a window pays for the CustomCondition calls.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB8_R71055(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' dblAnswer holds the rounded width and is then reused for the price; dblLookupAnswer
        ' keeps the table amount for the history record.
        Dim dblAnswer As Single
        Dim dblLookupAnswer As Single

        ' Each jamb-range condition is evaluated once per window and cached on winProps. The
        ' CFNotSet flag is cleared afterwards, so the other transom methods sharing these flags
        ' reuse the same result instead of calling CustomCondition again.
        If winProps.CFNotSet_isTopliteJamb0549 Then
            ' The condition is identified only by its string name and is evaluated against this
            ' unit's price mod container and the current price book. The range text inside the
            ' string is not parsed in this method.
            winProps.CF_isTopliteJamb0549 = CustomCondition("isTopliteJamb(0|5.49)", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb0549 = False
        End If

        ' The three jamb ranges are checked independently, not as ElseIf. If more than one is
        ' true, the last match overwrites Base Price. If none is true, Base Price is left as it
        ' was.
        If winProps.CF_isTopliteJamb0549 Then
            ' Frame width is rounded up to the next 0.01 before the table lookup, so 35.123 is
            ' looked up as 35.13. The result is Single despite the dbl prefix.
            dblAnswer = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.RectOnly, RoundingDirections.toCeil, 0.01, RoundingDirections.toCeil, 0.01, "Frame Width")
            ' The table is keyed by name and by the rounded frame width, with the remaining lookup
            ' arguments fixed at "0", 0 and 0, and scoped to m_iPriceBookID.
            dblAnswer = Me.DataAccess.LookupPricingDim("Transom Rect Base Price PVC H14-26 4", "0", dblAnswer, 0, 0, m_iPriceBookID)
            ' The raw table value is copied before any later arithmetic, so the history shows the
            ' looked-up amount alongside the stored result.
            dblLookupAnswer = dblAnswer
            ' Setting the value discards anything an earlier step stored in Base Price for this
            ' container.
            winPMC.SetPriceModValue("Base Price", dblAnswer)
            ' The "=" operator marks this step as replacing Base Price rather than adding to it.
            AddPricingHistory("Base Price", dblAnswer, iUnit, -1, -1, -1, "=", 71392, dblLookupAnswer, False)
        End If


        ' The middle range has its own flag pair, so its cached result is independent of the first
        ' range's.
        If winProps.CFNotSet_isTopliteJamb559874 Then
            winProps.CF_isTopliteJamb559874 = CustomCondition("isTopliteJamb(5.5|9.874)", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb559874 = False
        End If

        If winProps.CF_isTopliteJamb559874 Then
            dblAnswer = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.RectOnly, RoundingDirections.toCeil, 0.01, RoundingDirections.toCeil, 0.01, "Frame Width")
            ' Only the table name suffix changes between ranges; the width rounding and lookup
            ' arguments are identical.
            dblAnswer = Me.DataAccess.LookupPricingDim("Transom Rect Base Price PVC H14-26 5-9", "0", dblAnswer, 0, 0, m_iPriceBookID)
            dblLookupAnswer = dblAnswer
            winPMC.SetPriceModValue("Base Price", dblAnswer)
            ' The rule number is what tells these three otherwise identical history entries apart.
            AddPricingHistory("Base Price", dblAnswer, iUnit, -1, -1, -1, "=", 74674, dblLookupAnswer, False)
        End If


        ' The upper range uses the last of the three flag pairs.
        If winProps.CFNotSet_isTopliteJamb9875135 Then
            winProps.CF_isTopliteJamb9875135 = CustomCondition("isTopliteJamb(9.875|13.5)", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb9875135 = False
        End If

        If winProps.CF_isTopliteJamb9875135 Then
            dblAnswer = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.RectOnly, RoundingDirections.toCeil, 0.01, RoundingDirections.toCeil, 0.01, "Frame Width")
            ' The upper-range table is looked up with the same rounded width as the lower ranges.
            dblAnswer = Me.DataAccess.LookupPricingDim("Transom Rect Base Price PVC H14-26 9-13", "0", dblAnswer, 0, 0, m_iPriceBookID)
            dblLookupAnswer = dblAnswer
            winPMC.SetPriceModValue("Base Price", dblAnswer)
            AddPricingHistory("Base Price", dblAnswer, iUnit, -1, -1, -1, "=", 74675, dblLookupAnswer, False)
        End If

    End Sub

    ''' <summary>
    ''' Same structure as the H14-26 method but reads the H26-38 tables. Because it tests the same
    ''' cached flags, running both methods on one window evaluates each jamb condition once.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB8_R71056(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dblAnswer As Single
        Dim dblLookupAnswer As Single

        If winProps.CFNotSet_isTopliteJamb0549 Then
            winProps.CF_isTopliteJamb0549 = CustomCondition("isTopliteJamb(0|5.49)", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb0549 = False
        End If

        If winProps.CF_isTopliteJamb0549 Then
            dblAnswer = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.RectOnly, RoundingDirections.toCeil, 0.01, RoundingDirections.toCeil, 0.01, "Frame Width")
            ' The table group differs from the H14-26 method, but the rounded width passed in is
            ' computed the same way.
            dblAnswer = Me.DataAccess.LookupPricingDim("Transom Rect Base Price PVC H26-38 4", "0", dblAnswer, 0, 0, m_iPriceBookID)
            dblLookupAnswer = dblAnswer
            winPMC.SetPriceModValue("Base Price", dblAnswer)
            ' Rule numbers here differ from the H14-26 method, so the history shows which height
            ' group set the price.
            AddPricingHistory("Base Price", dblAnswer, iUnit, -1, -1, -1, "=", 71387, dblLookupAnswer, False)
        End If


        If winProps.CFNotSet_isTopliteJamb559874 Then
            winProps.CF_isTopliteJamb559874 = CustomCondition("isTopliteJamb(5.5|9.874)", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb559874 = False
        End If

        If winProps.CF_isTopliteJamb559874 Then
            dblAnswer = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.RectOnly, RoundingDirections.toCeil, 0.01, RoundingDirections.toCeil, 0.01, "Frame Width")
            dblAnswer = Me.DataAccess.LookupPricingDim("Transom Rect Base Price PVC H26-38 5-9", "0", dblAnswer, 0, 0, m_iPriceBookID)
            dblLookupAnswer = dblAnswer
            winPMC.SetPriceModValue("Base Price", dblAnswer)
            AddPricingHistory("Base Price", dblAnswer, iUnit, -1, -1, -1, "=", 74676, dblLookupAnswer, False)
        End If


        If winProps.CFNotSet_isTopliteJamb9875135 Then
            winProps.CF_isTopliteJamb9875135 = CustomCondition("isTopliteJamb(9.875|13.5)", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb9875135 = False
        End If

        If winProps.CF_isTopliteJamb9875135 Then
            dblAnswer = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.RectOnly, RoundingDirections.toCeil, 0.01, RoundingDirections.toCeil, 0.01, "Frame Width")
            dblAnswer = Me.DataAccess.LookupPricingDim("Transom Rect Base Price PVC H26-38 9-13", "0", dblAnswer, 0, 0, m_iPriceBookID)
            dblLookupAnswer = dblAnswer
            winPMC.SetPriceModValue("Base Price", dblAnswer)
            AddPricingHistory("Base Price", dblAnswer, iUnit, -1, -1, -1, "=", 74677, dblLookupAnswer, False)
        End If

    End Sub

    ''' <summary>
    ''' Adds a hybrid upcharge to Base Price rather than replacing it. For example, if Base Price
    ''' holds 200 and the lookup returns 35, Base Price becomes 235 and the history records 235 with
    ''' 35 as the lookup amount. If no jamb condition is true, Base Price is untouched.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB8_R74913(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dblAnswer As Single
        Dim dblLookupAnswer As Single

        ' Reuses any jamb result already cached by the base price methods, so the upcharge range
        ' matches the range that chose the base table.
        If winProps.CFNotSet_isTopliteJamb0549 Then
            winProps.CF_isTopliteJamb0549 = CustomCondition("isTopliteJamb(0|5.49)", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb0549 = False
        End If

        If winProps.CF_isTopliteJamb0549 Then
            dblAnswer = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.RectOnly, RoundingDirections.toCeil, 0.01, RoundingDirections.toCeil, 0.01, "Frame Width")
            ' The upcharge tables are indexed by the same rounded frame width as the base tables.
            dblAnswer = Me.DataAccess.LookupPricingDim("Transom Rect Base Hybrid Upcharge 4", "0", dblAnswer, 0, 0, m_iPriceBookID)
            ' The upcharge alone is captured here, before it is summed with the existing Base
            ' Price, so the history records the upcharge and the running total separately.
            dblLookupAnswer = dblAnswer
            ' Reading the current Base Price makes this step order-dependent. Running it twice
            ' adds the upcharge twice.
            dblAnswer += winPMC.GetPriceModValue("Base Price")
            winPMC.SetPriceModValue("Base Price", dblAnswer)
            ' The "+" operator matches the accumulation above.
            AddPricingHistory("Base Price", dblAnswer, iUnit, -1, -1, -1, "+", 74679, dblLookupAnswer, False)
        End If


        If winProps.CFNotSet_isTopliteJamb559874 Then
            winProps.CF_isTopliteJamb559874 = CustomCondition("isTopliteJamb(5.5|9.874)", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb559874 = False
        End If

        ' The middle-range upcharge follows the same read, add and store steps as the first range.
        If winProps.CF_isTopliteJamb559874 Then
            dblAnswer = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.RectOnly, RoundingDirections.toCeil, 0.01, RoundingDirections.toCeil, 0.01, "Frame Width")
            dblAnswer = Me.DataAccess.LookupPricingDim("Transom Rect Base Hybrid Upcharge 5-9", "0", dblAnswer, 0, 0, m_iPriceBookID)
            dblLookupAnswer = dblAnswer
            ' If Base Price was never set on this container, the sum starts from whatever
            ' GetPriceModValue returns for it.
            dblAnswer += winPMC.GetPriceModValue("Base Price")
            winPMC.SetPriceModValue("Base Price", dblAnswer)
            AddPricingHistory("Base Price", dblAnswer, iUnit, -1, -1, -1, "+", 74680, dblLookupAnswer, False)
        End If


        If winProps.CFNotSet_isTopliteJamb9875135 Then
            winProps.CF_isTopliteJamb9875135 = CustomCondition("isTopliteJamb(9.875|13.5)", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb9875135 = False
        End If

        ' The upper-range upcharge is the last one in this method, so it adds onto any earlier
        ' result.
        If winProps.CF_isTopliteJamb9875135 Then
            dblAnswer = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.RectOnly, RoundingDirections.toCeil, 0.01, RoundingDirections.toCeil, 0.01, "Frame Width")
            dblAnswer = Me.DataAccess.LookupPricingDim("Transom Rect Base Hybrid Upcharge 9-13", "0", dblAnswer, 0, 0, m_iPriceBookID)
            dblLookupAnswer = dblAnswer
            dblAnswer += winPMC.GetPriceModValue("Base Price")
            winPMC.SetPriceModValue("Base Price", dblAnswer)
            AddPricingHistory("Base Price", dblAnswer, iUnit, -1, -1, -1, "+", 74681, dblLookupAnswer, False)
        End If

    End Sub

    ''' <summary>
    ''' Resets Lite Price to zero with no condition. The zero is logged as both the result and the
    ''' lookup amount, so the history shows an explicit reset.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB8_R70999(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dblAnswer As Single
        Dim dblLookupAnswer As Single

        If True Then
            ' Assigning zero here replaces any Lite Price value an earlier step stored.
            dblAnswer = 0
            dblLookupAnswer = dblAnswer
            winPMC.SetPriceModValue("Lite Price", dblAnswer)
            AddPricingHistory("Lite Price", dblAnswer, iUnit, -1, -1, -1, "=", 71439, dblLookupAnswer, False)
        End If

    End Sub

    ''' <summary>
    ''' Chooses a Lite Price table from the door glass family, glazing type and glazing method
    ''' answers, then optionally adds tempering. Each lite block requires a different glazing type
    ''' string, so at most one of the five lite blocks can run in a single call.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB8_R74654(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dblAnswer As Single
        Dim dblLookupAnswer As Single

        ' Grey and Bronze both price from the same table. Each answer only counts while its
        ' question is visible, so a hidden question's stale answer does not select a table.
        If ((winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily)) AndAlso (winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Grey" AndAlso IsVisible(winProps.Q119_DoorPanel_StandardGlazingType))) OrElse ((winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily)) AndAlso (winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Bronze" AndAlso IsVisible(winProps.Q119_DoorPanel_StandardGlazingType))) Then
            ' The width is rounded up to the next 0.01 in the same way as the base price methods
            ' before the lookup.
            dblAnswer = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.RectOnly, RoundingDirections.toCeil, 0.01, RoundingDirections.toCeil, 0.01, "Frame Width")
            ' Grey and Bronze share this one table, so the history cannot tell them apart except
            ' through the answers themselves.
            dblAnswer = Me.DataAccess.LookupPricingDim("Transom Rect Wood Bronze Grey H06-14", "0", dblAnswer, 0, 0, m_iPriceBookID)
            dblLookupAnswer = dblAnswer
            winPMC.SetPriceModValue("Lite Price", dblAnswer)
            AddPricingHistory("Lite Price", dblAnswer, iUnit, -1, -1, -1, "=", 71441, dblLookupAnswer, False)
        End If

        ' Only the family question's visibility is tested here, not the glazing type question's.
        If winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily) AndAlso winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Pinhead" Then
            ' A Pinhead answer is used even when the glazing type question is hidden, as long as
            ' the family question is visible.
            dblAnswer = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.RectOnly, RoundingDirections.toCeil, 0.01, RoundingDirections.toCeil, 0.01, "Frame Width")
            dblAnswer = Me.DataAccess.LookupPricingDim("Transom Rect Wood Pinhead H06-14", "0", dblAnswer, 0, 0, m_iPriceBookID)
            dblLookupAnswer = dblAnswer
            winPMC.SetPriceModValue("Lite Price", dblAnswer)
            AddPricingHistory("Lite Price", dblAnswer, iUnit, -1, -1, -1, "=", 71449, dblLookupAnswer, False)
        End If

        ' This test checks the family and glazing type answers, each only while its question is visible.
        ' When it applies, it overwrites an earlier match.
        If (winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily)) AndAlso (winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Sandblast" AndAlso IsVisible(winProps.Q119_DoorPanel_StandardGlazingType)) Then
            ' The Sandblast table is keyed by the same rounded frame width as the other lite
            ' tables.
            dblAnswer = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.RectOnly, RoundingDirections.toCeil, 0.01, RoundingDirections.toCeil, 0.01, "Frame Width")
            dblAnswer = Me.DataAccess.LookupPricingDim("Transom Rect Wood Sandblast H06-14", "0", dblAnswer, 0, 0, m_iPriceBookID)
            dblLookupAnswer = dblAnswer
            winPMC.SetPriceModValue("Lite Price", dblAnswer)
            AddPricingHistory("Lite Price", dblAnswer, iUnit, -1, -1, -1, "=", 71445, dblLookupAnswer, False)
        End If

        ' Like Pinhead, Glue Chip tests only the family question's visibility.
        If winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily) AndAlso winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Glue Chip" Then
            dblAnswer = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.RectOnly, RoundingDirections.toCeil, 0.01, RoundingDirections.toCeil, 0.01, "Frame Width")
            dblAnswer = Me.DataAccess.LookupPricingDim("Transom Rect Wood Glue Chip H06-14", "0", dblAnswer, 0, 0, m_iPriceBookID)
            dblLookupAnswer = dblAnswer
            winPMC.SetPriceModValue("Lite Price", dblAnswer)
            AddPricingHistory("Lite Price", dblAnswer, iUnit, -1, -1, -1, "=", 71453, dblLookupAnswer, False)
        End If

        ' Clear glass only selects this table when the method is Triple Sealed Unit. Clear with
        ' any other method leaves Lite Price at whatever it already held.
        If (winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily)) AndAlso (winProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit" AndAlso IsVisible(winProps.Q117_DoorPanel_StandardGlazingMethod)) AndAlso (winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Clear" AndAlso IsVisible(winProps.Q119_DoorPanel_StandardGlazingType)) Then
            dblAnswer = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.RectOnly, RoundingDirections.toCeil, 0.01, RoundingDirections.toCeil, 0.01, "Frame Width")
            ' The table name says Low e although the answer tested is Clear; the lookup uses the
            ' name exactly as written.
            dblAnswer = Me.DataAccess.LookupPricingDim("Transom Rect Wood Triple Low e H06-14", "0", dblAnswer, 0, 0, m_iPriceBookID)
            dblLookupAnswer = dblAnswer
            winPMC.SetPriceModValue("Lite Price", dblAnswer)
            AddPricingHistory("Lite Price", dblAnswer, iUnit, -1, -1, -1, "=", 71461, dblLookupAnswer, False)
        End If

        ' The tempering upcharge runs last so it adds onto the lite price chosen above. If no lite
        ' condition matched, it adds to whatever Lite Price already holds.
        If winProps.QV148_DoorPanel_StandardGlassStrengthAnswer = "Tempered" AndAlso IsVisible(winProps.Q148_DoorPanel_StandardGlassStrength) Then
            ' Every parameter is passed through unchanged. The helper adds nothing unless the
            ' glazing method is Double or Triple Sealed Unit and visible.
            GeneratePriceMods_PB8_R74655(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Adds a tempering upcharge to Lite Price, chosen by glazing method. The two method answers
    ''' are distinct strings, so at most one upcharge applies per call.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB8_R74655(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dblAnswer As Single
        Dim dblLookupAnswer As Single

        ' Only the method answer and its visibility are tested here, because the caller has
        ' already checked the glass strength.
        If winProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso IsVisible(winProps.Q117_DoorPanel_StandardGlazingMethod) Then
            dblAnswer = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.RectOnly, RoundingDirections.toCeil, 0.01, RoundingDirections.toCeil, 0.01, "Frame Width")
            dblAnswer = Me.DataAccess.LookupPricingDim("Transom Rect. Wood - Tempring Double H06-14", "0", dblAnswer, 0, 0, m_iPriceBookID)
            ' The upcharge alone is kept for the history before it is summed with the current Lite
            ' Price.
            dblLookupAnswer = dblAnswer
            ' This is an accumulating step. Calling this method more than once for the same unit
            ' adds the tempering charge more than once.
            dblAnswer += winPMC.GetPriceModValue("Lite Price")
            winPMC.SetPriceModValue("Lite Price", dblAnswer)
            AddPricingHistory("Lite Price", dblAnswer, iUnit, -1, -1, -1, "+", 74652, dblLookupAnswer, False)
        End If

        ' The triple tempering table is used when the method is Triple Sealed Unit, and it
        ' accumulates onto Lite Price the same way as the double case.
        If winProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit" AndAlso IsVisible(winProps.Q117_DoorPanel_StandardGlazingMethod) Then
            dblAnswer = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.RectOnly, RoundingDirections.toCeil, 0.01, RoundingDirections.toCeil, 0.01, "Frame Width")
            dblAnswer = Me.DataAccess.LookupPricingDim("Transom Rect. Wood - Tempring Triple H06-14", "0", dblAnswer, 0, 0, m_iPriceBookID)
            dblLookupAnswer = dblAnswer
            ' Adds onto the Lite Price left by the lite block in the caller, or onto the value
            ' already held if no lite block matched.
            dblAnswer += winPMC.GetPriceModValue("Lite Price")
            winPMC.SetPriceModValue("Lite Price", dblAnswer)
            AddPricingHistory("Lite Price", dblAnswer, iUnit, -1, -1, -1, "+", 74653, dblLookupAnswer, False)
        End If

    End Sub

End Class
