Imports System
Imports System.Math
Imports WeltaRia.Utilities
Imports WeltaRia.Data
Imports WeltaRia

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Window Pricing - Start Measure (77137)  = Glass"
    ''' <summary>
    ''' Prices door-panel glass and interior capping for one unit. Each If block below checks an
    ''' answer and whether its question is visible, so a hidden question's leftover answer never
    ''' triggers pricing. The blocks are independent: Bronze, Grey and the two Low E/Argon methods
    ''' can each fire, and several capping blocks can fire for the same unit.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77137(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        '<rule displayorder="472" id="77137" type="group">
        '<name>Window Pricing - Start Measure</name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '<condition><bycurrentlevel><answerlist name="Door Panel - Standard Glazing Type"><include>Bronze</include></answerlist></bycurrentlevel></condition>
        '</criteria>
        '</rule>
        If winProps.QV63_DoorPanel_StandardGlazingTypeAnswer = "Bronze" AndAlso IsVisible(winProps.Q63_DoorPanel_StandardGlazingType) Then
            '<rule displayorder="473" id="77453" type="group">
            '<name>Window Pricing - Start Measure</name>
            '<active>true</active>
            '<errmsg></errmsg>
            '<criteria>
            '</criteria>
            '</rule>
            GeneratePriceMods_PB9_R77453(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '<rule displayorder="474" id="77138" type="group">
        '<name>Window Pricing - Start Measure</name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '<condition><bycurrentlevel><answerlist name="Door Panel - Standard Glazing Method"><include>Double Sealed Unit</include></answerlist></bycurrentlevel></condition>
        '<condition><bycurrentlevel><answerlist name="Door Panel - Energetic Glass"><include>Low E/Argon</include></answerlist></bycurrentlevel></condition>
        '</criteria>
        '</rule>
        If winProps.QV64_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso IsVisible(winProps.Q64_DoorPanel_StandardGlazingMethod) AndAlso winProps.QV65_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q65_DoorPanel_EnergeticGlass) Then
            '<rule displayorder="475" id="77454" type="group">
            '<name>Window Pricing - Start Measure</name>
            '<active>true</active>
            '<errmsg></errmsg>
            '<criteria>
            '</criteria>
            '</rule>
            GeneratePriceMods_PB9_R77454(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '<rule displayorder="476" id="77345" type="group">
        '<name>Window Pricing - Start Measure</name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '<condition><bycurrentlevel><answerlist name="Door Panel - Standard Glazing Type"><include>Grey</include></answerlist></bycurrentlevel></condition>
        '</criteria>
        '</rule>
        If winProps.QV63_DoorPanel_StandardGlazingTypeAnswer = "Grey" AndAlso IsVisible(winProps.Q63_DoorPanel_StandardGlazingType) Then
            '<rule displayorder="477" id="77455" type="group">
            '<name>Window Pricing - Start Measure</name>
            '<active>true</active>
            '<errmsg></errmsg>
            '<criteria>
            '</criteria>
            '</rule>
            GeneratePriceMods_PB9_R77455(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '<rule displayorder="478" id="77139" type="group">
        '<name>Window Pricing - Start Measure</name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '<condition><bycurrentlevel><answerlist name="Door Panel - Standard Glazing Type"><include>Glue Chip</include></answerlist></bycurrentlevel></condition>
        '</criteria>
        '</rule>
        If winProps.QV63_DoorPanel_StandardGlazingTypeAnswer = "Glue Chip" AndAlso IsVisible(winProps.Q63_DoorPanel_StandardGlazingType) Then
            '<rule displayorder="479" id="77456" type="group">
            '<name>Window Pricing - Start Measure</name>
            '<active>true</active>
            '<errmsg></errmsg>
            '<criteria>
            '</criteria>
            '</rule>
            GeneratePriceMods_PB9_R77456(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '<rule displayorder="480" id="77048" type="group">
        '<name>Window Pricing - Start Measure</name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '<condition><bycurrentlevel><answerlist name="Door Panel - Standard Glazing Type"><include>Pinhead</include></answerlist></bycurrentlevel></condition>
        '</criteria>
        '</rule>
        If winProps.QV63_DoorPanel_StandardGlazingTypeAnswer = "Pinhead" AndAlso IsVisible(winProps.Q63_DoorPanel_StandardGlazingType) Then
            '<rule displayorder="481" id="77457" type="group">
            '<name>Window Pricing - Start Measure</name>
            '<active>true</active>
            '<errmsg></errmsg>
            '<criteria>
            '</criteria>
            '</rule>
            GeneratePriceMods_PB9_R77457(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '<rule displayorder="482" id="77140" type="group">
        '<name>Window Pricing - Start Measure</name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '<condition><bycurrentlevel><answerlist name="Door Panel - Standard Glazing Type"><include>Sandblast</include></answerlist></bycurrentlevel></condition>
        '</criteria>
        '</rule>
        If winProps.QV63_DoorPanel_StandardGlazingTypeAnswer = "Sandblast" AndAlso IsVisible(winProps.Q63_DoorPanel_StandardGlazingType) Then
            '<rule displayorder="483" id="77458" type="group">
            '<name>Window Pricing - Start Measure</name>
            '<active>true</active>
            '<errmsg></errmsg>
            '<criteria>
            '</criteria>
            '</rule>
            GeneratePriceMods_PB9_R77458(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '<rule displayorder="484" id="77141" type="group">
        '<name>Window Pricing - Start Measure</name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '<condition><bycurrentlevel><answerlist name="Door Panel - Standard Glazing Method"><include>Triple Sealed Unit</include></answerlist></bycurrentlevel></condition>
        '<condition><bycurrentlevel><answerlist name="Door Panel - Energetic Glass"><include>Low E/Argon</include></answerlist></bycurrentlevel></condition>
        '</criteria>
        '</rule>
        If winProps.QV65_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q65_DoorPanel_EnergeticGlass) AndAlso winProps.QV64_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit" AndAlso IsVisible(winProps.Q64_DoorPanel_StandardGlazingMethod) Then
            '<rule displayorder="485" id="77459" type="group">
            '<name>Window Pricing - Start Measure</name>
            '<active>true</active>
            '<errmsg></errmsg>
            '<criteria>
            '</criteria>
            '</rule>
            GeneratePriceMods_PB9_R77459(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '<rule displayorder="486" type="group">
        '<name>Window Pricing - Start Measure</name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '<condition><bycurrentlevel><answerlist name="Frame - Exterior Frame - Material"><include>PVC</include></answerlist></bycurrentlevel></condition>
        '</criteria>
        '</rule>
        If winProps.QV40_Frame_ExteriorFrameMaterialAnswer = "PVC" AndAlso IsVisible(winProps.Q40_Frame_ExteriorFrameMaterial) Then
            '<rule displayorder="487" id="77460" type="group">
            '<name>Window Pricing - Start Measure</name>
            '<active>true</active>
            '<errmsg></errmsg>
            '<criteria>
            '</criteria>
            '</rule>
            GeneratePriceMods_PB9_R77460(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '<rule displayorder="488" type="group">
        '<name>Window Pricing - Start Measure</name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '<condition><bycurrentlevel><answerlist name="Frame - Exterior Frame - Material"><include>Aluminum Capped Outside</include></answerlist></bycurrentlevel></condition>
        '</criteria>
        '</rule>
        If winProps.QV40_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside" AndAlso IsVisible(winProps.Q40_Frame_ExteriorFrameMaterial) Then
            '<rule displayorder="489" id="77461" type="group">
            '<name>Window Pricing - Start Measure</name>
            '<active>true</active>
            '<errmsg></errmsg>
            '<criteria>
            '</criteria>
            '</rule>
            GeneratePriceMods_PB9_R77461(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '<rule displayorder="490" id="78338" type="group">
        '<name>Window Pricing - Start Measure</name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '<condition><bycurrentlevel><answerlist name="Frame - Interior Frame - Material"><include>PVC Capped Inside</include></answerlist></bycurrentlevel></condition>
        '</criteria>
        '</rule>
        If winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial) Then
            ' Both locals are declared inside the If, so each block starts fresh and no value
            ' carries from one rule to the next.
            Dim sglTempVar As Single
            Dim sglPrevValue As Single

            ' Starting at zero and adding gives exactly 999998. A Single holds whole numbers below
            ' 2^24 (16,777,216) exactly, so no rounding creeps in.
            sglTempVar = 0
            sglTempVar += 999998
            sglPrevValue = sglTempVar
            ' This fixed capping value is set before the two jamb-range blocks below. When a jamb
            ' block also matches, its SetPriceModValue call for "Interior Capping" comes after
            ' this one.
            winPMC.SetPriceModValue("Interior Capping", sglTempVar)
            ' The "=" operator and the equal current and previous values record this as a plain
            ' assignment. The rule number passed here is the one the history will show.
            Me.AddPricingHistory("Interior Capping", sglTempVar, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78338, sglPrevValue, False)

        End If
        '<rule displayorder="2" id="78339" type="individual">
        '<name></name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '<condition><bycurrentlevel><answerlist name="Frame - Interior Frame - Material"><include>PVC Capped Inside</include></answerlist></bycurrentlevel></condition>
        '<condition>
        '<bycustowner>
        '<rule displayorder="1" id="97095" type="KeyedData">
        '<name></name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '<condition><bycurrentlevel><answerlist name="Frame - Interior Frame - Material"><include>PVC Capped Inside</include></answerlist></bycurrentlevel></condition>
        '</criteria>
        '<type>Input Condition</type>
        '<lookup></lookup>
        '<failmsg></failmsg>
        '<condition><active>true</active><condition>INSIDE(0,9.75)</condition><errmsg></errmsg></condition>
        '</rule>
        '</bycustowner>
        '</condition>
        '</criteria>
        '<lookup>LPD MULL (VSA) Interior Capping = SLOOKUP('Transom Rect Interior Capping 9',NVALUES(),Frame Width,'',_One_)</lookup>
        '</rule>
        Dim bCondition As Boolean
        ' AndAlso short-circuits. When the interior material is not "PVC Capped Inside" or its
        ' question is hidden, the custom jamb condition is not evaluated and its cache stays
        ' unset.
        bCondition = winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial)
        If bCondition Then
            ' The NotSet flag and the cached result live on winProps. The jamb check therefore
            ' runs at most once per winProps, however many rules ask for it.
            If winProps.CFNotSet_isTopliteJamb0975 Then
                ' The condition text must match what CustomCondition expects, including the "|"
                ' between the bounds. Here the jamb range is 0 to 9.75, as in rule 97095 above.
                winProps.CF_isTopliteJamb0975 = CustomCondition("isTopliteJamb(0|9.75)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                ' Clear the flag only after the result is stored. Clearing it first would let a
                ' later read use the default False as if it had been computed.
                winProps.CFNotSet_isTopliteJamb0975 = False
            End If
            ' From here bCondition means both "PVC Capped Inside and visible" and "jamb in the 0
            ' to 9.75 range".
            bCondition = winProps.CF_isTopliteJamb0975
        End If
        ' When both conditions fail, no capping lookup runs. Only the fixed value set above is
        ' applied for "Interior Capping" in this method.
        If bCondition Then
            Dim sglTempVar As Single
            Dim sglPrevValue As Single

            ' Frame width is taken from the nominal-or-pricing dimension set. Both rounding
            ' settings ask for the closest 0.01, so a width of 35.456 would come out as 35.46
            ' before the lookup.
            sglTempVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.NominalOrPricing, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            ' The table name, key "0" and rounded width select one price-book row for this price
            ' book. Renaming the table in the price book breaks this string silently.
            sglTempVar = Me.DataAccess.LookupPricingDim("Transom Rect Interior Capping 9", "0", sglTempVar, 0, Nothing, m_iPriceBookID)
            sglPrevValue = sglTempVar
            ' Same price-mod name as the fixed value above. The lookup result is what this block
            ' supplies for "Interior Capping".
            winPMC.SetPriceModValue("Interior Capping", sglTempVar)
            ' The rule number here ties this history entry to the 0 to 9.75 jamb rule.
            Me.AddPricingHistory("Interior Capping", sglTempVar, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78339, sglPrevValue, False)

        End If
        '<rule displayorder="3" id="78340" type="individual">
        '<name></name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '<condition><bycurrentlevel><answerlist name="Frame - Interior Frame - Material"><include>PVC Capped Inside</include></answerlist></bycurrentlevel></condition>
        '<condition>
        '<bycustowner>
        '<rule displayorder="1" id="97096" type="KeyedData">
        '<name></name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '<condition><bycurrentlevel><answerlist name="Frame - Interior Frame - Material"><include>PVC Capped Inside</include></answerlist></bycurrentlevel></condition>
        '</criteria>
        '<type>Input Condition</type>
        '<lookup></lookup>
        '<failmsg></failmsg>
        '<condition><active>true</active><condition>INSIDE(9.825,13.5)</condition><errmsg></errmsg></condition>
        '</rule>
        '</bycustowner>
        '</condition>
        '</criteria>
        '<lookup>LPD MULL (VSA) Interior Capping = SLOOKUP('Transom Rect Interior Capping 10-13',NVALUES(),Frame Width,'',_One_)</lookup>
        '</rule>
        bCondition = winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial)
        ' The material check was reassigned just above, so the result of the previous jamb test
        ' does not leak into this one.
        If bCondition Then
            ' Separate cache pair for the 9.825 to 13.5 jamb range. It must not share flags with
            ' the 0 to 9.75 pair, or one range's answer would be reused for the other.
            If winProps.CFNotSet_isTopliteJamb9825135 Then
                ' The two jamb ranges are written as 0 to 9.75 and 9.825 to 13.5. Whether a jamb
                ' between them matches either depends on how CustomCondition reads these bounds.
                winProps.CF_isTopliteJamb9825135 = CustomCondition("isTopliteJamb(9.825|13.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_isTopliteJamb9825135 = False
            End If
            ' bCondition is true only for the visible "PVC Capped Inside" answer with a jamb in
            ' this range.
            bCondition = winProps.CF_isTopliteJamb9825135
        End If
        If bCondition Then
            Dim sglTempVar As Single
            Dim sglPrevValue As Single

            sglTempVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.NominalOrPricing, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            ' Uses the 10-13 capping table instead of the 9 table. The rounded frame width is
            ' computed the same way as in the first jamb block.
            sglTempVar = Me.DataAccess.LookupPricingDim("Transom Rect Interior Capping 10-13", "0", sglTempVar, 0, Nothing, m_iPriceBookID)
            sglPrevValue = sglTempVar
            winPMC.SetPriceModValue("Interior Capping", sglTempVar)
            Me.AddPricingHistory("Interior Capping", sglTempVar, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78340, sglPrevValue, False)

        End If
    End Sub


    ''' <summary>
    ''' Bronze glass: sets a fixed "Bronze Glass" value, then looks up a transom price by frame
    ''' width for whichever toplite height band matches. Called only when the visible glazing type
    ''' is "Bronze".
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77453(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        '<rule displayorder="473" id="77453" type="group">
        '<name>Window Pricing - Start Measure</name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '</criteria>
        '</rule>
        If True Then
            Dim sglTempVar As Single
            Dim sglPrevValue As Single

            ' Zero plus 999999 gives exactly 999999, well inside the range a Single stores
            ' exactly.
            sglTempVar = 0
            sglTempVar += 999999
            sglPrevValue = sglTempVar
            ' This always runs first in the method. Any height-band block that matches calls
            ' SetPriceModValue for "Bronze Glass" after it.
            winPMC.SetPriceModValue("Bronze Glass", sglTempVar)
            ' The history records rule 78303 for this fixed assignment, with the same value as
            ' both current and previous.
            Me.AddPricingHistory("Bronze Glass", sglTempVar, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78303, sglPrevValue, False)

        End If
        '<rule displayorder="0" id="78304" type="individual">
        '<name></name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '<condition>
        '<bycustowner>
        '<rule displayorder="1" id="97097" type="KeyedData">
        '<name></name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '</criteria>
        '<type>Input Condition</type>
        '<lookup></lookup>
        '<failmsg></failmsg>
        '<condition><active>true</active><condition>INSIDE(10,12.99)</condition><errmsg></errmsg></condition>
        '</rule>
        '</bycustowner>
        '</condition>
        '</criteria>
        '<lookup>LPD MULL (VSA) Bronze Glass = SLOOKUP('Transom Rect Bronze Grey',NVALUES(),Frame Width,'',_One_)</lookup>
        '</rule>
        If winProps.CFNotSet_isTopliteHeight101299 Then
            ' The height check is cached on winProps. When R77454 or R77455 run for the same
            ' winProps, they reuse this result instead of calling CustomCondition again.
            winProps.CF_isTopliteHeight101299 = CustomCondition("isTopliteHeight(10|12.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            ' The stored result must be written before the flag is cleared, as in the jamb checks.
            winProps.CFNotSet_isTopliteHeight101299 = False
        End If
        ' Height bands are written as 10 to 12.99, 13 to 19.99, 20 to 27.99 and 28 to 36. The
        ' bands are tested in that order, and each has its own cache pair.
        If winProps.CF_isTopliteHeight101299 Then
            Dim sglTempVar As Single
            Dim sglPrevValue As Single

            ' The frame width is rounded to the closest 0.01 before being used as the table key,
            ' e.g. 47.994 becomes 47.99.
            sglTempVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.NominalOrPricing, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            ' Bronze and Grey share the "Transom Rect Bronze Grey" tables, so a price change in
            ' these tables affects both glass types.
            sglTempVar = Me.DataAccess.LookupPricingDim("Transom Rect Bronze Grey", "0", sglTempVar, 0, Nothing, m_iPriceBookID)
            sglPrevValue = sglTempVar
            winPMC.SetPriceModValue("Bronze Glass", sglTempVar)
            Me.AddPricingHistory("Bronze Glass", sglTempVar, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78304, sglPrevValue, False)

        End If
        '<rule displayorder="1" id="78305" type="individual">
        '<name></name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '<condition>
        '<bycustowner>
        '<rule displayorder="1" id="97098" type="KeyedData">
        '<name></name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '</criteria>
        '<type>Input Condition</type>
        '<lookup></lookup>
        '<failmsg></failmsg>
        '<condition><active>true</active><condition>INSIDE(13,19.99)</condition><errmsg></errmsg></condition>
        '</rule>
        '</bycustowner>
        '</condition>
        '</criteria>
        '<lookup>LPD MULL (VSA) Bronze Glass = SLOOKUP('Transom Rect Bronze Grey H12',NVALUES(),Frame Width,'',_One_)</lookup>
        '</rule>
        If winProps.CFNotSet_isTopliteHeight131999 Then
            ' Second height band, 13 to 19.99. Its table carries the H12 suffix even though the
            ' band starts at 13.
            winProps.CF_isTopliteHeight131999 = CustomCondition("isTopliteHeight(13|19.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight131999 = False
        End If
        ' If the height falls in none of the four bands, no lookup runs. Only the fixed value set
        ' at the top of this method is applied.
        If winProps.CF_isTopliteHeight131999 Then
            Dim sglTempVar As Single
            Dim sglPrevValue As Single

            sglTempVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.NominalOrPricing, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            ' H12 table for the 13 to 19.99 band. The same table is used for Grey in R77455.
            sglTempVar = Me.DataAccess.LookupPricingDim("Transom Rect Bronze Grey H12", "0", sglTempVar, 0, Nothing, m_iPriceBookID)
            sglPrevValue = sglTempVar
            winPMC.SetPriceModValue("Bronze Glass", sglTempVar)
            Me.AddPricingHistory("Bronze Glass", sglTempVar, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78305, sglPrevValue, False)

        End If
        '<rule displayorder="2" id="78306" type="individual">
        '<name></name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '<condition>
        '<bycustowner>
        '<rule displayorder="1" id="97099" type="KeyedData">
        '<name></name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '</criteria>
        '<type>Input Condition</type>
        '<lookup></lookup>
        '<failmsg></failmsg>
        '<condition><active>true</active><condition>INSIDE(20,27.99)</condition><errmsg></errmsg></condition>
        '</rule>
        '</bycustowner>
        '</condition>
        '</criteria>
        '<lookup>LPD MULL (VSA) Bronze Glass = SLOOKUP('Transom Rect Bronze Grey H20',NVALUES(),Frame Width,'',_One_)</lookup>
        '</rule>
        If winProps.CFNotSet_isTopliteHeight202799 Then
            ' Third band, 20 to 27.99, with its own cache fields.
            winProps.CF_isTopliteHeight202799 = CustomCondition("isTopliteHeight(20|27.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight202799 = False
        End If
        If winProps.CF_isTopliteHeight202799 Then
            Dim sglTempVar As Single
            Dim sglPrevValue As Single

            sglTempVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.NominalOrPricing, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            ' H20 table for the 20 to 27.99 band.
            sglTempVar = Me.DataAccess.LookupPricingDim("Transom Rect Bronze Grey H20", "0", sglTempVar, 0, Nothing, m_iPriceBookID)
            sglPrevValue = sglTempVar
            winPMC.SetPriceModValue("Bronze Glass", sglTempVar)
            Me.AddPricingHistory("Bronze Glass", sglTempVar, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78306, sglPrevValue, False)

        End If
        '<rule displayorder="3" id="78307" type="individual">
        '<name></name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '<condition>
        '<bycustowner>
        '<rule displayorder="1" id="97100" type="KeyedData">
        '<name></name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '</criteria>
        '<type>Input Condition</type>
        '<lookup></lookup>
        '<failmsg></failmsg>
        '<condition><active>true</active><condition>INSIDE(28,36)</condition><errmsg></errmsg></condition>
        '</rule>
        '</bycustowner>
        '</condition>
        '</criteria>
        '<lookup>LPD MULL (VSA) Bronze Glass = SLOOKUP('Transom Rect Bronze Grey H28',NVALUES(),Frame Width,'',_One_)</lookup>
        '</rule>
        If winProps.CFNotSet_isTopliteHeight2836 Then
            ' Top band, 28 to 36. Its upper bound has no .99, unlike the others.
            winProps.CF_isTopliteHeight2836 = CustomCondition("isTopliteHeight(28|36)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight2836 = False
        End If
        If winProps.CF_isTopliteHeight2836 Then
            Dim sglTempVar As Single
            Dim sglPrevValue As Single

            sglTempVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.NominalOrPricing, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            ' H28 table for the 28 to 36 band.
            sglTempVar = Me.DataAccess.LookupPricingDim("Transom Rect Bronze Grey H28", "0", sglTempVar, 0, Nothing, m_iPriceBookID)
            sglPrevValue = sglTempVar
            winPMC.SetPriceModValue("Bronze Glass", sglTempVar)
            Me.AddPricingHistory("Bronze Glass", sglTempVar, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78307, sglPrevValue, False)

        End If
    End Sub
    ''' <summary>
    ''' Low E/Argon glass. Called from both the double and the triple sealed unit branches, so it
    ''' can run twice for one unit. The second run finds every height condition already cached.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77454(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        '<rule displayorder="475" id="77454" type="group">
        '<name>Window Pricing - Start Measure</name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '</criteria>
        '</rule>
        If True Then
            Dim sglTempVar As Single
            Dim sglPrevValue As Single

            ' Zero plus 999999 is exactly 999999 as a Single.
            sglTempVar = 0
            sglTempVar += 999999
            sglPrevValue = sglTempVar
            ' Set before the height-band lookups, which call SetPriceModValue for "Low E Argon
            ' Glass" after this.
            winPMC.SetPriceModValue("Low E Argon Glass", sglTempVar)
            Me.AddPricingHistory("Low E Argon Glass", sglTempVar, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78308, sglPrevValue, False)

        End If
        '<rule displayorder="4" id="78309" type="individual">
        '<name></name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '<condition>
        '<bycustowner>
        '<rule displayorder="1" id="97101" type="KeyedData">
        '<name></name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '</criteria>
        '<type>Input Condition</type>
        '<lookup></lookup>
        '<failmsg></failmsg>
        '<condition><active>true</active><condition>INSIDE(10,12.99)</condition><errmsg></errmsg></condition>
        '</rule>
        '</bycustowner>
        '</condition>
        '</criteria>
        '<lookup>LPD MULL (VSA) Low E Argon Glass = SLOOKUP('Transom Rect LowE',NVALUES(),Frame Width,'',_One_)</lookup>
        '</rule>
        If winProps.CFNotSet_isTopliteHeight101299 Then
            ' Reuses the same winProps cache as R77453 and R77455. Whichever method runs first
            ' pays for the CustomCondition call.
            winProps.CF_isTopliteHeight101299 = CustomCondition("isTopliteHeight(10|12.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight101299 = False
        End If
        If winProps.CF_isTopliteHeight101299 Then
            Dim sglTempVar As Single
            Dim sglPrevValue As Single

            sglTempVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.NominalOrPricing, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            ' Low E/Argon has its own "Transom Rect LowE" tables, unlike Bronze and Grey, which
            ' share theirs.
            sglTempVar = Me.DataAccess.LookupPricingDim("Transom Rect LowE", "0", sglTempVar, 0, Nothing, m_iPriceBookID)
            sglPrevValue = sglTempVar
            winPMC.SetPriceModValue("Low E Argon Glass", sglTempVar)
            Me.AddPricingHistory("Low E Argon Glass", sglTempVar, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78309, sglPrevValue, False)

        End If
        '<rule displayorder="5" id="78310" type="individual">
        '<name></name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '<condition>
        '<bycustowner>
        '<rule displayorder="1" id="97102" type="KeyedData">
        '<name></name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '</criteria>
        '<type>Input Condition</type>
        '<lookup></lookup>
        '<failmsg></failmsg>
        '<condition><active>true</active><condition>INSIDE(13,19.99)</condition><errmsg></errmsg></condition>
        '</rule>
        '</bycustowner>
        '</condition>
        '</criteria>
        '<lookup>LPD MULL (VSA) Low E Argon Glass = SLOOKUP('Transom Rect LowE H12',NVALUES(),Frame Width,'',_One_)</lookup>
        '</rule>
        If winProps.CFNotSet_isTopliteHeight131999 Then
            ' 13 to 19.99 band, checked against the same cache fields the Bronze method uses.
            winProps.CF_isTopliteHeight131999 = CustomCondition("isTopliteHeight(13|19.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight131999 = False
        End If
        If winProps.CF_isTopliteHeight131999 Then
            Dim sglTempVar As Single
            Dim sglPrevValue As Single

            sglTempVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.NominalOrPricing, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            ' H12 LowE table for the 13 to 19.99 band.
            sglTempVar = Me.DataAccess.LookupPricingDim("Transom Rect LowE H12", "0", sglTempVar, 0, Nothing, m_iPriceBookID)
            sglPrevValue = sglTempVar
            winPMC.SetPriceModValue("Low E Argon Glass", sglTempVar)
            Me.AddPricingHistory("Low E Argon Glass", sglTempVar, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78310, sglPrevValue, False)

        End If
        '<rule displayorder="6" id="78311" type="individual">
        '<name></name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '<condition>
        '<bycustowner>
        '<rule displayorder="1" id="97103" type="KeyedData">
        '<name></name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '</criteria>
        '<type>Input Condition</type>
        '<lookup></lookup>
        '<failmsg></failmsg>
        '<condition><active>true</active><condition>INSIDE(20,27.99)</condition><errmsg></errmsg></condition>
        '</rule>
        '</bycustowner>
        '</condition>
        '</criteria>
        '<lookup>LPD MULL (VSA) Low E Argon Glass = SLOOKUP('Transom Rect LowE H20',NVALUES(),Frame Width,'',_One_)</lookup>
        '</rule>
        If winProps.CFNotSet_isTopliteHeight202799 Then
            ' 20 to 27.99 band. The cached result may already come from an earlier glass method.
            winProps.CF_isTopliteHeight202799 = CustomCondition("isTopliteHeight(20|27.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight202799 = False
        End If
        If winProps.CF_isTopliteHeight202799 Then
            Dim sglTempVar As Single
            Dim sglPrevValue As Single

            sglTempVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.NominalOrPricing, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            ' H20 LowE table for the 20 to 27.99 band.
            sglTempVar = Me.DataAccess.LookupPricingDim("Transom Rect LowE H20", "0", sglTempVar, 0, Nothing, m_iPriceBookID)
            sglPrevValue = sglTempVar
            winPMC.SetPriceModValue("Low E Argon Glass", sglTempVar)
            Me.AddPricingHistory("Low E Argon Glass", sglTempVar, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78311, sglPrevValue, False)

        End If
        '<rule displayorder="7" id="78312" type="individual">
        '<name></name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '<condition>
        '<bycustowner>
        '<rule displayorder="1" id="97104" type="KeyedData">
        '<name></name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '</criteria>
        '<type>Input Condition</type>
        '<lookup></lookup>
        '<failmsg></failmsg>
        '<condition><active>true</active><condition>INSIDE(28,36)</condition><errmsg></errmsg></condition>
        '</rule>
        '</bycustowner>
        '</condition>
        '</criteria>
        '<lookup>LPD MULL (VSA) Low E Argon Glass = SLOOKUP('Transom Rect LowE H28',NVALUES(),Frame Width,'',_One_)</lookup>
        '</rule>
        If winProps.CFNotSet_isTopliteHeight2836 Then
            ' 28 to 36 band, shared cache.
            winProps.CF_isTopliteHeight2836 = CustomCondition("isTopliteHeight(28|36)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight2836 = False
        End If
        If winProps.CF_isTopliteHeight2836 Then
            Dim sglTempVar As Single
            Dim sglPrevValue As Single

            sglTempVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.NominalOrPricing, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            ' H28 LowE table for the 28 to 36 band.
            sglTempVar = Me.DataAccess.LookupPricingDim("Transom Rect LowE H28", "0", sglTempVar, 0, Nothing, m_iPriceBookID)
            sglPrevValue = sglTempVar
            winPMC.SetPriceModValue("Low E Argon Glass", sglTempVar)
            Me.AddPricingHistory("Low E Argon Glass", sglTempVar, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78312, sglPrevValue, False)

        End If
    End Sub

    ''' <summary>
    ''' Grey glass. It mirrors R77453, with the same bands and the same shared Bronze/Grey tables,
    ''' but writes "Grey Glass". Called only when the visible glazing type is "Grey".
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77455(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        '<rule displayorder="477" id="77455" type="group">
        '<name>Window Pricing - Start Measure</name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '</criteria>
        '</rule>
        If True Then
            Dim sglTempVar As Single
            Dim sglPrevValue As Single

            sglTempVar = 0
            ' Zero plus 999999 is exactly 999999 as a Single.
            sglTempVar += 999999
            sglPrevValue = sglTempVar
            ' Set first, so any matching height band's call for "Grey Glass" comes after this one.
            winPMC.SetPriceModValue("Grey Glass", sglTempVar)
            Me.AddPricingHistory("Grey Glass", sglTempVar, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78313, sglPrevValue, False)

        End If
        '<rule displayorder="8" id="78314" type="individual">
        '<name></name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '<condition>
        '<bycustowner>
        '<rule displayorder="1" id="97105" type="KeyedData">
        '<name></name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '</criteria>
        '<type>Input Condition</type>
        '<lookup></lookup>
        '<failmsg></failmsg>
        '<condition><active>true</active><condition>INSIDE(10,12.99)</condition><errmsg></errmsg></condition>
        '</rule>
        '</bycustowner>
        '</condition>
        '</criteria>
        '<lookup>LPD MULL (VSA) Grey Glass = SLOOKUP('Transom Rect Bronze Grey',NVALUES(),Frame Width,'',_One_)</lookup>
        '</rule>
        If winProps.CFNotSet_isTopliteHeight101299 Then
            ' Usually already cached by R77453 or R77454 for this winProps, so CustomCondition is
            ' not called again.
            winProps.CF_isTopliteHeight101299 = CustomCondition("isTopliteHeight(10|12.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight101299 = False
        End If
        If winProps.CF_isTopliteHeight101299 Then
            Dim sglTempVar As Single
            Dim sglPrevValue As Single

            sglTempVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.NominalOrPricing, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            ' Same table as Bronze for this band. Only the price-mod name and the history rule
            ' differ.
            sglTempVar = Me.DataAccess.LookupPricingDim("Transom Rect Bronze Grey", "0", sglTempVar, 0, Nothing, m_iPriceBookID)
            sglPrevValue = sglTempVar
            winPMC.SetPriceModValue("Grey Glass", sglTempVar)
            Me.AddPricingHistory("Grey Glass", sglTempVar, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78314, sglPrevValue, False)

        End If
        '<rule displayorder="9" id="78315" type="individual">
        '<name></name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '<condition>
        '<bycustowner>
        '<rule displayorder="1" id="97106" type="KeyedData">
        '<name></name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '</criteria>
        '<type>Input Condition</type>
        '<lookup></lookup>
        '<failmsg></failmsg>
        '<condition><active>true</active><condition>INSIDE(13,19.99)</condition><errmsg></errmsg></condition>
        '</rule>
        '</bycustowner>
        '</condition>
        '</criteria>
        '<lookup>LPD MULL (VSA) Grey Glass = SLOOKUP('Transom Rect Bronze Grey H12',NVALUES(),Frame Width,'',_One_)</lookup>
        '</rule>
        If winProps.CFNotSet_isTopliteHeight131999 Then
            winProps.CF_isTopliteHeight131999 = CustomCondition("isTopliteHeight(13|19.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight131999 = False
        End If
        If winProps.CF_isTopliteHeight131999 Then
            Dim sglTempVar As Single
            Dim sglPrevValue As Single

            sglTempVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.NominalOrPricing, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            ' H12 Bronze/Grey table for the 13 to 19.99 band.
            sglTempVar = Me.DataAccess.LookupPricingDim("Transom Rect Bronze Grey H12", "0", sglTempVar, 0, Nothing, m_iPriceBookID)
            sglPrevValue = sglTempVar
            winPMC.SetPriceModValue("Grey Glass", sglTempVar)
            Me.AddPricingHistory("Grey Glass", sglTempVar, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78315, sglPrevValue, False)

        End If
        '<rule displayorder="10" id="78316" type="individual">
        '<name></name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '<condition>
        '<bycustowner>
        '<rule displayorder="1" id="97107" type="KeyedData">
        '<name></name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '</criteria>
        '<type>Input Condition</type>
        '<lookup></lookup>
        '<failmsg></failmsg>
        '<condition><active>true</active><condition>INSIDE(20,27.99)</condition><errmsg></errmsg></condition>
        '</rule>
        '</bycustowner>
        '</condition>
        '</criteria>
        '<lookup>LPD MULL (VSA) Grey Glass = SLOOKUP('Transom Rect Bronze Grey H20',NVALUES(),Frame Width,'',_One_)</lookup>
        '</rule>
        If winProps.CFNotSet_isTopliteHeight202799 Then
            winProps.CF_isTopliteHeight202799 = CustomCondition("isTopliteHeight(20|27.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight202799 = False
        End If
        If winProps.CF_isTopliteHeight202799 Then
            Dim sglTempVar As Single
            Dim sglPrevValue As Single

            sglTempVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.NominalOrPricing, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            ' H20 Bronze/Grey table for the 20 to 27.99 band.
            sglTempVar = Me.DataAccess.LookupPricingDim("Transom Rect Bronze Grey H20", "0", sglTempVar, 0, Nothing, m_iPriceBookID)
            sglPrevValue = sglTempVar
            winPMC.SetPriceModValue("Grey Glass", sglTempVar)
            Me.AddPricingHistory("Grey Glass", sglTempVar, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78316, sglPrevValue, False)

        End If
        '<rule displayorder="11" id="78317" type="individual">
        '<name></name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '<condition>
        '<bycustowner>
        '<rule displayorder="1" id="97108" type="KeyedData">
        '<name></name>
        '<active>true</active>
        '<errmsg></errmsg>
        '<criteria>
        '</criteria>
        '<type>Input Condition</type>
        '<lookup></lookup>
        '<failmsg></failmsg>
        '<condition><active>true</active><condition>INSIDE(28,36)</condition><errmsg></errmsg></condition>
        '</rule>
        '</bycustowner>
        '</condition>
        '</criteria>
        '<lookup>LPD MULL (VSA) Grey Glass = SLOOKUP('Transom Rect Bronze Grey H28',NVALUES(),Frame Width,'',_One_)</lookup>
        '</rule>
        If winProps.CFNotSet_isTopliteHeight2836 Then
            winProps.CF_isTopliteHeight2836 = CustomCondition("isTopliteHeight(28|36)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight2836 = False
        End If
        If winProps.CF_isTopliteHeight2836 Then
            Dim sglTempVar As Single
            Dim sglPrevValue As Single

            sglTempVar = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.NominalOrPricing, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
            ' H28 Bronze/Grey table for the 28 to 36 band.
            sglTempVar = Me.DataAccess.LookupPricingDim("Transom Rect Bronze Grey H28", "0", sglTempVar, 0, Nothing, m_iPriceBookID)
            sglPrevValue = sglTempVar
            winPMC.SetPriceModValue("Grey Glass", sglTempVar)
            Me.AddPricingHistory("Grey Glass", sglTempVar, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78317, sglPrevValue, False)

        End If
    End Sub

#End Region 'Window Pricing - Start Measure (77137)  = Glass

End Class
