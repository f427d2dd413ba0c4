' Prices door-panel glazing options and interior frame capping for one window unit by writing
' named price-modifier values into a PriceModContainer, logging every write through
' AddPricingHistory. GeneratePriceMods_PB7_R63243 reads the window's question answers and counts
' an answer only when its question is visible. It then either hands off to per-option methods or
' writes the capping value itself. The three glass methods shown follow one pattern: they write a
' fixed constant first, then, for each toplite height condition that holds, look up a width-based
' price and write it under the same key. Custom conditions are evaluated lazily and cached on the
' WindowInfo_PB7 object through paired CF_ and CFNotSet_ fields, so whichever method checks a
' condition first sets its value for every later method using the same winProps. Within each
' method the blocks run top to bottom against one key, so block order decides which value is
' written last.
Option Strict Off
Option Explicit On

Imports WeltaRia.PKLibrary.NonCS_Pricing
Imports WeltaRia.Interface.PricingBaseClass
Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


    ''' <summary>
    ''' Entry point for this unit's door-panel glazing and frame-material price mods. Each test is a
    ''' separate If rather than ElseIf, so several branches can run in one call: a 'Bronze' panel
    ''' with 'Double Sealed Unit' and 'Low E/Argon' runs both R63253 and R63254. Because AndAlso
    ''' short-circuits, IsVisible is only queried once the answer string already matches, and an
    ''' answer whose question is hidden is ignored.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63243(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, _
            ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, _
            ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, _
            ByVal winPMC As NonCS_Pricing.PriceModContainer, _
            ByVal iUnit As Integer)
        ' Copy of each computed value, passed as the ninth argument of AddPricingHistory; it is
        ' reassigned right before every use, so nothing carries from one block to the next.
        Dim dResDec As Single
        ' The glazing-type tests compare one answer against distinct strings, so at most one of
        ' the Bronze, Grey, Glue Chip, Pinhead and Sandblast handlers runs per call.
        If winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Bronze" AndAlso IsVisible(winProps.Q65_DoorPanel_StandardGlazingType) Then

            GeneratePriceMods_PB7_R63253(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' This test and the Triple Sealed Unit test further down compare the same answer, so at
        ' most one of R63254 and R63259 runs, even though both also require 'Low E/Argon'.
        If winProps.QV66_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso IsVisible(winProps.Q66_DoorPanel_StandardGlazingMethod) AndAlso _
        winProps.QV67_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q67_DoorPanel_EnergeticGlass) Then

            GeneratePriceMods_PB7_R63254(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Grey" AndAlso IsVisible(winProps.Q65_DoorPanel_StandardGlazingType) Then

            GeneratePriceMods_PB7_R63255(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Glue Chip" AndAlso IsVisible(winProps.Q65_DoorPanel_StandardGlazingType) Then

            GeneratePriceMods_PB7_R63256(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Pinhead" AndAlso IsVisible(winProps.Q65_DoorPanel_StandardGlazingType) Then

            GeneratePriceMods_PB7_R63257(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV65_DoorPanel_StandardGlazingTypeAnswer = "Sandblast" AndAlso IsVisible(winProps.Q65_DoorPanel_StandardGlazingType) Then

            GeneratePriceMods_PB7_R63258(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV67_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q67_DoorPanel_EnergeticGlass) AndAlso _
        winProps.QV66_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit" AndAlso IsVisible(winProps.Q66_DoorPanel_StandardGlazingMethod) Then

            GeneratePriceMods_PB7_R63259(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' 'PVC' and 'Aluminum Capped Outside' are different answers to the same question, so only
        ' one of R66043 and R66042 can run.
        If winProps.QV13_Frame_ExteriorFrameMaterialAnswer = "PVC" AndAlso IsVisible(winProps.Q13_Frame_ExteriorFrameMaterial) Then

            GeneratePriceMods_PB7_R66043(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV13_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside" AndAlso IsVisible(winProps.Q13_Frame_ExteriorFrameMaterial) Then

            GeneratePriceMods_PB7_R66042(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The three 'Interior Capping' blocks share one outer condition and run in order. This one
        ' writes the fixed constant first, and each jamb block that matches afterwards writes the
        ' same key again with a width-based lookup. Moving this block below the others would
        ' change which value is written last.
        If winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then
            Dim sMod As Single = 0
            sMod += 999998.0F
            dResDec = sMod
            winPMC.SetPriceModValue("Interior Capping", sMod)
            ' Arguments: mod name, value, unit index, three -1 values, the '=' operator string, a
            ' numeric identifier distinct to this block (64194, 64195 and 64196 for the three
            ' capping blocks), the recorded value and False.
            AddPricingHistory("Interior Capping", sMod, iUnit, -1, -1, -1, "=", 64194, dResDec, False)

        End If
        If winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then

            ' Lazy, cached evaluation: CustomCondition is called only while the CFNotSet_ flag is
            ' still True. The result is then stored on winProps and the flag cleared, so any later
            ' check of this condition for the same winProps reuses the stored Boolean, even when a
            ' different winPMC is passed.
            If (winProps.CFNotSet_isTopliteJamb0975) Then
                winProps.CF_isTopliteJamb0975 = CustomCondition("isTopliteJamb(0|9.75)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_isTopliteJamb0975 = False
            End If

            If (winProps.CF_isTopliteJamb0975) Then
                Dim sMod As Single

                ' Frame Width of the containing unit, read from DimensionSets.FGV with closest
                ' rounding on both rounding pairs; the step 1 / 100.0F evaluates to the Single
                ' 0.01. The width then becomes the key for the lookup below.
                sMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.FGV, RoundingDirections.kRoundClosest, 1 / 100.0F, RoundingDirections.kRoundClosest, 1 / 100.0F, "Frame Width")

                ' The width is replaced by the result of a lookup in the 'Transom Rect Interior
                ' Capping 9' table, called with key '0', 0.0F and NoRound and scoped to
                ' m_iPriceBookID. DirectCast throws InvalidCastException unless this instance is a
                ' VSAPKLibrary.
                sMod = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Interior Capping 9", "0", sMod, 0.0F, PricingReturnCodes.NoRound, m_iPriceBookID)
                dResDec = sMod
                winPMC.SetPriceModValue("Interior Capping", sMod)
                AddPricingHistory("Interior Capping", sMod, iUnit, -1, -1, -1, "=", 64195, dResDec, False)

            End If

        End If
        ' Same shape as the block above, but with the second jamb range and the 10-13 capping
        ' table. Because it runs last, its value is the one written last whenever its condition
        ' holds.
        If winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then

            ' This range has its own cache pair, so evaluating the first jamb range never marks
            ' this one as set.
            If (winProps.CFNotSet_isTopliteJamb9825135) Then
                winProps.CF_isTopliteJamb9825135 = CustomCondition("isTopliteJamb(9.825|13.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_isTopliteJamb9825135 = False
            End If

            If (winProps.CF_isTopliteJamb9825135) Then
                Dim sMod As Single

                sMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.FGV, RoundingDirections.kRoundClosest, 1 / 100.0F, RoundingDirections.kRoundClosest, 1 / 100.0F, "Frame Width")

                sMod = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Interior Capping 10-13", "0", sMod, 0.0F, PricingReturnCodes.NoRound, m_iPriceBookID)
                dResDec = sMod
                winPMC.SetPriceModValue("Interior Capping", sMod)
                AddPricingHistory("Interior Capping", sMod, iUnit, -1, -1, -1, "=", 64196, dResDec, False)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Bronze glass price: writes a fixed constant under 'Bronze Glass', then writes a width-based
    ''' price from a band-specific table (base, H12, H20, H28) under the same key for each toplite
    ''' height condition that holds. If no condition holds, the constant is the value left. The
    ''' bands are checked from lowest to highest, so if more than one held, the highest band would
    ''' write last.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63253(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, _
            ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, _
            ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, _
            ByVal winPMC As NonCS_Pricing.PriceModContainer, _
            ByVal iUnit As Integer)
        Dim dResDec As Single
        ' If True always runs. The block only gives this sMod its own scope, so each later block
        ' can declare another sMod.
        If True Then
            Dim sMod As Single = 0
            sMod += 999999.0F
            dResDec = sMod
            winPMC.SetPriceModValue("Bronze Glass", sMod)
            AddPricingHistory("Bronze Glass", sMod, iUnit, -1, -1, -1, "=", 64189, dResDec, False)

        End If

        ' The height flags live on winProps and are shared with R63254 and R63255. Whichever of
        ' these methods runs first for a window evaluates the condition, and the others only read
        ' the cached result.
        If (winProps.CFNotSet_isTopliteHeight101299) Then
            winProps.CF_isTopliteHeight101299 = CustomCondition("isTopliteHeight(10|12.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight101299 = False
        End If

        If (winProps.CF_isTopliteHeight101299) Then
            Dim sMod As Single

            ' Width, not height, is the lookup key: the height condition only chooses which table
            ' is read.
            sMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.FGV, RoundingDirections.kRoundClosest, 1 / 100.0F, RoundingDirections.kRoundClosest, 1 / 100.0F, "Frame Width")

            ' Bronze and Grey read the same tables ('Transom Rect Bronze Grey' and its H12, H20
            ' and H28 variants). They differ only in the mod name and history identifiers.
            sMod = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Bronze Grey", "0", sMod, 0.0F, PricingReturnCodes.NoRound, m_iPriceBookID)
            dResDec = sMod
            winPMC.SetPriceModValue("Bronze Glass", sMod)
            ' Identifiers 64189 to 64193 follow block order, so a history entry shows which block
            ' produced the value.
            AddPricingHistory("Bronze Glass", sMod, iUnit, -1, -1, -1, "=", 64190, dResDec, False)

        End If

        If (winProps.CFNotSet_isTopliteHeight131999) Then
            winProps.CF_isTopliteHeight131999 = CustomCondition("isTopliteHeight(13|19.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight131999 = False
        End If

        If (winProps.CF_isTopliteHeight131999) Then
            Dim sMod As Single

            sMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.FGV, RoundingDirections.kRoundClosest, 1 / 100.0F, RoundingDirections.kRoundClosest, 1 / 100.0F, "Frame Width")

            ' The second height condition uses the H12 table. The width is recomputed here rather
            ' than reused, so each block depends only on its own condition.
            sMod = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Bronze Grey H12", "0", sMod, 0.0F, PricingReturnCodes.NoRound, m_iPriceBookID)
            dResDec = sMod
            winPMC.SetPriceModValue("Bronze Glass", sMod)
            AddPricingHistory("Bronze Glass", sMod, iUnit, -1, -1, -1, "=", 64191, dResDec, False)

        End If

        If (winProps.CFNotSet_isTopliteHeight202799) Then
            winProps.CF_isTopliteHeight202799 = CustomCondition("isTopliteHeight(20|27.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight202799 = False
        End If

        If (winProps.CF_isTopliteHeight202799) Then
            Dim sMod As Single

            sMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.FGV, RoundingDirections.kRoundClosest, 1 / 100.0F, RoundingDirections.kRoundClosest, 1 / 100.0F, "Frame Width")

            sMod = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Bronze Grey H20", "0", sMod, 0.0F, PricingReturnCodes.NoRound, m_iPriceBookID)
            dResDec = sMod
            winPMC.SetPriceModValue("Bronze Glass", sMod)
            AddPricingHistory("Bronze Glass", sMod, iUnit, -1, -1, -1, "=", 64192, dResDec, False)

        End If

        If (winProps.CFNotSet_isTopliteHeight2836) Then
            winProps.CF_isTopliteHeight2836 = CustomCondition("isTopliteHeight(28|36)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight2836 = False
        End If

        If (winProps.CF_isTopliteHeight2836) Then
            Dim sMod As Single

            sMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.FGV, RoundingDirections.kRoundClosest, 1 / 100.0F, RoundingDirections.kRoundClosest, 1 / 100.0F, "Frame Width")

            ' The last band checked. If its condition holds, this lookup gives the final 'Bronze
            ' Glass' value for the call.
            sMod = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Bronze Grey H28", "0", sMod, 0.0F, PricingReturnCodes.NoRound, m_iPriceBookID)
            dResDec = sMod
            winPMC.SetPriceModValue("Bronze Glass", sMod)
            AddPricingHistory("Bronze Glass", sMod, iUnit, -1, -1, -1, "=", 64193, dResDec, False)

        End If

    End Sub

    ''' <summary>
    ''' Low E argon glass price, built the same way as R63253 but with the 'Transom Rect LowE'
    ''' tables and the 'Low E Argon Glass' key. When a Bronze or Grey panel also matches, both
    ''' methods run and each writes its own key, so both mods end up in winPMC.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63254(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, _
            ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, _
            ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, _
            ByVal winPMC As NonCS_Pricing.PriceModContainer, _
            ByVal iUnit As Integer)
        Dim dResDec As Single
        If True Then
            Dim sMod As Single = 0
            sMod += 999999.0F
            dResDec = sMod
            winPMC.SetPriceModValue("Low E Argon Glass", sMod)
            AddPricingHistory("Low E Argon Glass", sMod, iUnit, -1, -1, -1, "=", 64144, dResDec, False)

        End If

        ' Reuses the cache flag that R63253 may already have cleared for this winProps; in that
        ' case CustomCondition is not called again here.
        If (winProps.CFNotSet_isTopliteHeight101299) Then
            winProps.CF_isTopliteHeight101299 = CustomCondition("isTopliteHeight(10|12.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight101299 = False
        End If

        If (winProps.CF_isTopliteHeight101299) Then
            Dim sMod As Single

            sMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.FGV, RoundingDirections.kRoundClosest, 1 / 100.0F, RoundingDirections.kRoundClosest, 1 / 100.0F, "Frame Width")

            ' Base LowE table for the lowest height condition. The lookup result replaces the
            ' width held in sMod, so after this line sMod holds a price rather than a dimension.
            sMod = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect LowE", "0", sMod, 0.0F, PricingReturnCodes.NoRound, m_iPriceBookID)
            dResDec = sMod
            winPMC.SetPriceModValue("Low E Argon Glass", sMod)
            AddPricingHistory("Low E Argon Glass", sMod, iUnit, -1, -1, -1, "=", 64145, dResDec, False)

        End If

        If (winProps.CFNotSet_isTopliteHeight131999) Then
            winProps.CF_isTopliteHeight131999 = CustomCondition("isTopliteHeight(13|19.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight131999 = False
        End If

        If (winProps.CF_isTopliteHeight131999) Then
            Dim sMod As Single

            sMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.FGV, RoundingDirections.kRoundClosest, 1 / 100.0F, RoundingDirections.kRoundClosest, 1 / 100.0F, "Frame Width")

            ' The H12 variant of the LowE table, selected only by the cached 13 to 19.99
            ' condition.
            sMod = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect LowE H12", "0", sMod, 0.0F, PricingReturnCodes.NoRound, m_iPriceBookID)
            dResDec = sMod
            winPMC.SetPriceModValue("Low E Argon Glass", sMod)
            AddPricingHistory("Low E Argon Glass", sMod, iUnit, -1, -1, -1, "=", 64146, dResDec, False)

        End If

        If (winProps.CFNotSet_isTopliteHeight202799) Then
            winProps.CF_isTopliteHeight202799 = CustomCondition("isTopliteHeight(20|27.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight202799 = False
        End If

        If (winProps.CF_isTopliteHeight202799) Then
            Dim sMod As Single

            sMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.FGV, RoundingDirections.kRoundClosest, 1 / 100.0F, RoundingDirections.kRoundClosest, 1 / 100.0F, "Frame Width")

            sMod = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect LowE H20", "0", sMod, 0.0F, PricingReturnCodes.NoRound, m_iPriceBookID)
            dResDec = sMod
            winPMC.SetPriceModValue("Low E Argon Glass", sMod)
            AddPricingHistory("Low E Argon Glass", sMod, iUnit, -1, -1, -1, "=", 64147, dResDec, False)

        End If

        If (winProps.CFNotSet_isTopliteHeight2836) Then
            winProps.CF_isTopliteHeight2836 = CustomCondition("isTopliteHeight(28|36)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight2836 = False
        End If

        ' The last height condition for Low E. Identifier 64148 closes the 64144 to 64148 run for
        ' this key.
        If (winProps.CF_isTopliteHeight2836) Then
            Dim sMod As Single

            sMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.FGV, RoundingDirections.kRoundClosest, 1 / 100.0F, RoundingDirections.kRoundClosest, 1 / 100.0F, "Frame Width")

            sMod = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect LowE H28", "0", sMod, 0.0F, PricingReturnCodes.NoRound, m_iPriceBookID)
            dResDec = sMod
            winPMC.SetPriceModValue("Low E Argon Glass", sMod)
            AddPricingHistory("Low E Argon Glass", sMod, iUnit, -1, -1, -1, "=", 64148, dResDec, False)

        End If

    End Sub

    ''' <summary>
    ''' Grey glass price, the same sequence as R63253 with the 'Grey Glass' key and identifiers
    ''' 64184 to 64188. It uses the same Bronze Grey tables, so a table change there affects both
    ''' Bronze and Grey panels.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63255(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, _
            ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, _
            ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, _
            ByVal winPMC As NonCS_Pricing.PriceModContainer, _
            ByVal iUnit As Integer)
        Dim dResDec As Single
        ' Unconditional block: it guarantees a 'Grey Glass' value is written even when none of the
        ' height conditions below holds.
        If True Then
            Dim sMod As Single = 0
            sMod += 999999.0F
            dResDec = sMod
            winPMC.SetPriceModValue("Grey Glass", sMod)
            AddPricingHistory("Grey Glass", sMod, iUnit, -1, -1, -1, "=", 64184, dResDec, False)

        End If

        ' If R63253 or R63254 already ran for this winProps, this flag is already False and the
        ' cached result is used.
        If (winProps.CFNotSet_isTopliteHeight101299) Then
            winProps.CF_isTopliteHeight101299 = CustomCondition("isTopliteHeight(10|12.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight101299 = False
        End If

        If (winProps.CF_isTopliteHeight101299) Then
            Dim sMod As Single

            sMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.FGV, RoundingDirections.kRoundClosest, 1 / 100.0F, RoundingDirections.kRoundClosest, 1 / 100.0F, "Frame Width")

            ' Same table as the Bronze base band; only the key written to winPMC and the history
            ' identifier differ.
            sMod = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Bronze Grey", "0", sMod, 0.0F, PricingReturnCodes.NoRound, m_iPriceBookID)
            dResDec = sMod
            winPMC.SetPriceModValue("Grey Glass", sMod)
            AddPricingHistory("Grey Glass", sMod, iUnit, -1, -1, -1, "=", 64185, dResDec, False)

        End If

        If (winProps.CFNotSet_isTopliteHeight131999) Then
            winProps.CF_isTopliteHeight131999 = CustomCondition("isTopliteHeight(13|19.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight131999 = False
        End If

        If (winProps.CF_isTopliteHeight131999) Then
            Dim sMod As Single

            sMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.FGV, RoundingDirections.kRoundClosest, 1 / 100.0F, RoundingDirections.kRoundClosest, 1 / 100.0F, "Frame Width")

            sMod = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Bronze Grey H12", "0", sMod, 0.0F, PricingReturnCodes.NoRound, m_iPriceBookID)
            dResDec = sMod
            winPMC.SetPriceModValue("Grey Glass", sMod)
            AddPricingHistory("Grey Glass", sMod, iUnit, -1, -1, -1, "=", 64186, dResDec, False)

        End If

        If (winProps.CFNotSet_isTopliteHeight202799) Then
            winProps.CF_isTopliteHeight202799 = CustomCondition("isTopliteHeight(20|27.99)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight202799 = False
        End If

        If (winProps.CF_isTopliteHeight202799) Then
            Dim sMod As Single

            sMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.FGV, RoundingDirections.kRoundClosest, 1 / 100.0F, RoundingDirections.kRoundClosest, 1 / 100.0F, "Frame Width")

            ' The H20 table for the 20 to 27.99 condition. Its result overwrites any value a lower
            ' band wrote earlier in this call.
            sMod = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Bronze Grey H20", "0", sMod, 0.0F, PricingReturnCodes.NoRound, m_iPriceBookID)
            dResDec = sMod
            winPMC.SetPriceModValue("Grey Glass", sMod)
            AddPricingHistory("Grey Glass", sMod, iUnit, -1, -1, -1, "=", 64187, dResDec, False)

        End If

        If (winProps.CFNotSet_isTopliteHeight2836) Then
            winProps.CF_isTopliteHeight2836 = CustomCondition("isTopliteHeight(28|36)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_isTopliteHeight2836 = False
        End If

        ' The highest height condition. If it holds, its lookup in 'Transom Rect Bronze Grey H28'
        ' is the last 'Grey Glass' value this method writes.
        If (winProps.CF_isTopliteHeight2836) Then
            Dim sMod As Single

            sMod = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.FGV, RoundingDirections.kRoundClosest, 1 / 100.0F, RoundingDirections.kRoundClosest, 1 / 100.0F, "Frame Width")

            sMod = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Bronze Grey H28", "0", sMod, 0.0F, PricingReturnCodes.NoRound, m_iPriceBookID)
            dResDec = sMod
            winPMC.SetPriceModValue("Grey Glass", sMod)
            AddPricingHistory("Grey Glass", sMod, iUnit, -1, -1, -1, "=", 64188, dResDec, False)

        End If

    End Sub

End Class
