' Computes price book 9 price modifiers for one unit and writes them into a PriceModContainer,
' logging each write through AddPricingHistory. The main rule method first sends non-Window
' products to a dispatch method, which forwards to series-specific rule methods. It then applies
' its own rules in a fixed order: it zeroes two mods, adds to Base Price, and assigns panel,
' glass, brickmould and grille prices chosen by frame width band and question answers. Grille
' rules share a custom condition, computed lazily and cached on the WindowInfo_PB9 object through
' its not-set flag.
Imports WeltaRia.PKLibrary.GeneratedScript_Pricing
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "****************** PRICE BOOK # 9 ******************"

    '====GeneratePriceMods_PB9_R77091====
    'Description: Formula for (D9<=59.375)*D9*AW[29]
    'Target Object: Frame
    'In Equation: = 
    '7E8172F9877A011B0C854F5BD3F7777E42457C118B00380EDE3ED9AC921E2F37
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77091(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' MyNewPriceModValue holds only this rule's own contribution, while fDelta holds the value
        ' actually stored. The two differ only for the additive Base Price rule.
        Dim MyNewPriceModValue As Single
        Dim fDelta As Single
        ' Carries the result of the grille OR-chains, where each alternative is tried only while
        ' no earlier one has matched.
        Dim bApplies As Boolean

        ' The dispatch runs before every assignment below. For any mod that a later "=" rule sets,
        ' the value left by the dispatched rules is replaced. Base Price is the exception, because
        ' it is added to here and so keeps what the dispatch left.
        If Not (winProps.iPType = ProductTypes.Window) Then
            Call GeneratePriceMods_PB9_R77280(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' CBool(True) blocks always run. These two mods are reset to 0 for every unit, whatever
        ' the callee above stored for them.
        If CBool(True) Then
            ' Current value of the price mod we are calculating
            fDelta = 0
            MyNewPriceModValue = fDelta
            winPMC.SetPriceModValue("Nail Fin", fDelta)
            AddPricingHistory("Nail Fin", fDelta, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78092, MyNewPriceModValue, False)
        End If

        If CBool(True) Then
            ' Current value of the price mod we are calculating
            fDelta = 0
            MyNewPriceModValue = fDelta
            winPMC.SetPriceModValue("Security Bar", fDelta)
            AddPricingHistory("Security Bar", fDelta, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78093, MyNewPriceModValue, False)
        End If

        ' This is the only additive rule in the method, and its history entry uses the "+"
        ' operator. For example, if Base Price is already 500, fDelta becomes 147 + 500 = 647 and
        ' is stored, while MyNewPriceModValue records 147.
        If CBool(True) Then
            ' Current value of the price mod we are calculating
            fDelta = 0
            fDelta += 147
            MyNewPriceModValue = fDelta
            ' Reading the current value before SetPriceModValue makes the rule accumulate rather
            ' than overwrite. Running the method twice on the same container adds 147 twice.
            fDelta += winPMC.GetPriceModValue("Base Price")
            winPMC.SetPriceModValue("Base Price", fDelta)
            AddPricingHistory("Base Price", fDelta, iUnit, -1, SubUnitTypes.NotSpecified, -1, "+", 78094, MyNewPriceModValue, False)
        End If

        ' Width bands are 59.375 and below, then above 59.375 up to 70.375. A width of exactly
        ' 59.375 falls in the lower band and gets 421, while 60 gets 446. Widths above 70.375
        ' match no banded rule, so those mods are left as they were. This lower band has no "> 0"
        ' test, unlike the glass, brickmould and grille rules.
        If CBool((winProps.DV9_FrameWidthValue <= 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.QV20_Garden_DoorModelAnswer = "Embossed") AndAlso (IsVisible(winProps.Q20_Garden_DoorModel))) Then
            ' Current value of the price mod we are calculating
            fDelta = 0
            fDelta += 421
            MyNewPriceModValue = fDelta
            winPMC.SetPriceModValue("Embossed Garden Panel", fDelta)
            AddPricingHistory("Embossed Garden Panel", fDelta, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78099, MyNewPriceModValue, False)
        End If

        ' The two width conditions are disjoint, so at most one Embossed Garden Panel assignment
        ' fires. An answer cannot be both "Embossed" and "Flat", so the panel rules do not compete
        ' either.
        If CBool((winProps.DV9_FrameWidthValue > 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 70.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.QV20_Garden_DoorModelAnswer = "Embossed") AndAlso (IsVisible(winProps.Q20_Garden_DoorModel))) Then
            ' Current value of the price mod we are calculating
            fDelta = 0
            fDelta += 446
            MyNewPriceModValue = fDelta
            winPMC.SetPriceModValue("Embossed Garden Panel", fDelta)
            AddPricingHistory("Embossed Garden Panel", fDelta, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78100, MyNewPriceModValue, False)
        End If

        ' Flat answers price a separate "Garden Panel" mod and leave "Embossed Garden Panel"
        ' untouched, and vice versa. Each condition also requires the question and the width field
        ' to be visible, so a hidden answer never triggers a charge.
        If CBool((winProps.DV9_FrameWidthValue <= 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.QV20_Garden_DoorModelAnswer = "Flat") AndAlso (IsVisible(winProps.Q20_Garden_DoorModel))) Then
            ' Current value of the price mod we are calculating
            fDelta = 0
            fDelta += 353
            MyNewPriceModValue = fDelta
            winPMC.SetPriceModValue("Garden Panel", fDelta)
            AddPricingHistory("Garden Panel", fDelta, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78101, MyNewPriceModValue, False)
        End If

        If CBool((winProps.DV9_FrameWidthValue > 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 70.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.QV20_Garden_DoorModelAnswer = "Flat") AndAlso (IsVisible(winProps.Q20_Garden_DoorModel))) Then
            ' Current value of the price mod we are calculating
            fDelta = 0
            fDelta += 382
            MyNewPriceModValue = fDelta
            winPMC.SetPriceModValue("Garden Panel", fDelta)
            AddPricingHistory("Garden Panel", fDelta, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78102, MyNewPriceModValue, False)
        End If

        ' The glass answer must be non-empty and contain "Low-E" in any letter case. It must also
        ' not be exactly "V-Groove, Low-E/Argon". For example, "Clear, LOW-E/Argon" matches, while
        ' an empty or null answer is rejected by IsNullOrEmpty before IndexOf runs.
        If CBool((winProps.DV9_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso Not (String.IsNullOrEmpty(winProps.QV2_Glass_GlassTypeAnswer) OrElse winProps.QV2_Glass_GlassTypeAnswer.IndexOf("Low-E", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso (IsVisible(winProps.Q2_Glass_GlassType)) AndAlso (winProps.QV2_Glass_GlassTypeAnswer <> "V-Groove, Low-E/Argon") AndAlso (IsVisible(winProps.Q2_Glass_GlassType))) Then
            ' Current value of the price mod we are calculating
            fDelta = 0
            fDelta += 191
            MyNewPriceModValue = fDelta
            winPMC.SetPriceModValue("Low E Argon Glass", fDelta)
            AddPricingHistory("Low E Argon Glass", fDelta, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78103, MyNewPriceModValue, False)
        End If

        ' This is the same glass test for the middle width band, priced at 230 instead of 191.
        ' Because the bands do not overlap, only one of the two glass rules can set "Low E Argon
        ' Glass".
        If CBool((winProps.DV9_FrameWidthValue > 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 70.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso Not (String.IsNullOrEmpty(winProps.QV2_Glass_GlassTypeAnswer) OrElse winProps.QV2_Glass_GlassTypeAnswer.IndexOf("Low-E", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso (IsVisible(winProps.Q2_Glass_GlassType)) AndAlso (winProps.QV2_Glass_GlassTypeAnswer <> "V-Groove, Low-E/Argon") AndAlso (IsVisible(winProps.Q2_Glass_GlassType))) Then
            ' Current value of the price mod we are calculating
            fDelta = 0
            fDelta += 230
            MyNewPriceModValue = fDelta
            winPMC.SetPriceModValue("Low E Argon Glass", fDelta)
            AddPricingHistory("Low E Argon Glass", fDelta, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78104, MyNewPriceModValue, False)
        End If

        ' Any of three exact brickmould answers qualifies, each with a width above 0 and up to
        ' 59.375. The comparison is against the literal text, including the doubled quote that
        ' stands for the inch mark, so any change in the answer wording stops the match.
        If CBool(((winProps.DV9_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.QV27_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould, Ext Sill 1 1/4""") AndAlso (IsVisible(winProps.Q27_Frame_BrickmouldorNailFin))) OrElse ((winProps.DV9_FrameWidthValue <= 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.QV27_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""") AndAlso (IsVisible(winProps.Q27_Frame_BrickmouldorNailFin))) OrElse ((winProps.DV9_FrameWidthValue <= 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.QV27_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""") AndAlso (IsVisible(winProps.Q27_Frame_BrickmouldorNailFin)))) Then
            ' Current value of the price mod we are calculating
            fDelta = 0
            fDelta += 152
            MyNewPriceModValue = fDelta
            winPMC.SetPriceModValue("Brickmould", fDelta)
            AddPricingHistory("Brickmould", fDelta, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78105, MyNewPriceModValue, False)
        End If

        ' These are the same three brickmould answers for the middle band, priced at 162. The
        ' order of the alternatives differs from the rule above, but with OrElse the result is the
        ' same.
        If CBool(((winProps.DV9_FrameWidthValue > 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 70.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.QV27_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""") AndAlso (IsVisible(winProps.Q27_Frame_BrickmouldorNailFin))) OrElse ((winProps.DV9_FrameWidthValue > 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 70.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.QV27_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""") AndAlso (IsVisible(winProps.Q27_Frame_BrickmouldorNailFin))) OrElse ((winProps.DV9_FrameWidthValue > 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 70.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.QV27_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould, Ext Sill 1 1/4""") AndAlso (IsVisible(winProps.Q27_Frame_BrickmouldorNailFin)))) Then
            ' Current value of the price mod we are calculating
            fDelta = 0
            fDelta += 162
            MyNewPriceModValue = fDelta
            winPMC.SetPriceModValue("Brickmould", fDelta)
            AddPricingHistory("Brickmould", fDelta, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78106, MyNewPriceModValue, False)
        End If

        ' The cheap width and index tests run first. CustomCondition is reached only when they
        ' pass, so the custom check is never computed for units that could not match anyway.
        bApplies = (winProps.DV9_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (gaProps.iGAI = 1) AndAlso (winProps.iGPI = 1)
        If bApplies Then
            ' The custom condition is evaluated at most once while the not-set flag stays False.
            ' Every later grille check in this method, and any other code sharing this winProps,
            ' reuses the cached CF_IsTypicalGrillePattern value.
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                ' The condition receives the container and the current price book ID. Its result
                ' therefore reflects the mods set so far, and the cache keeps that first answer
                ' even if later rules change the container.
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bApplies = winProps.CF_IsTypicalGrillePattern
        End If
        ' This tries the next iGAI/iGPI pair only if no earlier alternative succeeded. All four
        ' alternatives share the same cached custom result. The whole chain therefore reduces to:
        ' width above 0 and up to 59.375, iGAI of 1 or 2, iGPI of 1 or 2, and a typical grille
        ' pattern.
        If Not bApplies Then
            bApplies = (winProps.DV9_FrameWidthValue <= 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (gaProps.iGAI = 1) AndAlso (winProps.iGPI = 2)
            If bApplies Then
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                bApplies = winProps.CF_IsTypicalGrillePattern
            End If
        End If
        If Not bApplies Then
            bApplies = (winProps.DV9_FrameWidthValue <= 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (gaProps.iGAI = 2) AndAlso (winProps.iGPI = 1)
            If bApplies Then
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                bApplies = winProps.CF_IsTypicalGrillePattern
            End If
        End If
        If Not bApplies Then
            bApplies = (winProps.DV9_FrameWidthValue <= 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (gaProps.iGAI = 2) AndAlso (winProps.iGPI = 2)
            If bApplies Then
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                bApplies = winProps.CF_IsTypicalGrillePattern
            End If
        End If
        ' For example, a width of 40 with iGAI 2, iGPI 1 and a typical pattern gives a Grille
        ' Price of 191. If the pattern is not typical, the Grille Price stays unchanged.
        If bApplies Then
            ' Current value of the price mod we are calculating
            fDelta = 0
            fDelta += 191
            MyNewPriceModValue = fDelta
            winPMC.SetPriceModValue("Grille Price", fDelta)
            AddPricingHistory("Grille Price", fDelta, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78107, MyNewPriceModValue, False)
        End If

        ' This is the same four-way grille chain for the band above 59.375 up to 70.375, priced at
        ' 230. Because the bands are disjoint, this rule and the 191 rule never both fire.
        bApplies = (winProps.DV9_FrameWidthValue > 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 70.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (gaProps.iGAI = 1) AndAlso (winProps.iGPI = 1)
        If bApplies Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bApplies = winProps.CF_IsTypicalGrillePattern
        End If
        If Not bApplies Then
            bApplies = (winProps.DV9_FrameWidthValue <= 70.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue > 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (gaProps.iGAI = 1) AndAlso (winProps.iGPI = 2)
            If bApplies Then
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                bApplies = winProps.CF_IsTypicalGrillePattern
            End If
        End If
        If Not bApplies Then
            bApplies = (winProps.DV9_FrameWidthValue <= 70.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue > 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (gaProps.iGAI = 2) AndAlso (winProps.iGPI = 1)
            If bApplies Then
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                bApplies = winProps.CF_IsTypicalGrillePattern
            End If
        End If
        If Not bApplies Then
            bApplies = (winProps.DV9_FrameWidthValue <= 70.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue > 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (gaProps.iGAI = 2) AndAlso (winProps.iGPI = 2)
            If bApplies Then
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                bApplies = winProps.CF_IsTypicalGrillePattern
            End If
        End If
        If bApplies Then
            ' Current value of the price mod we are calculating
            fDelta = 0
            fDelta += 230
            MyNewPriceModValue = fDelta
            winPMC.SetPriceModValue("Grille Price", fDelta)
            AddPricingHistory("Grille Price", fDelta, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78108, MyNewPriceModValue, False)
        End If

        ' This grille pattern index 3 chain accepts iGPI 1 or 2 in the lower width band. Any
        ' earlier grille rule cannot have fired, because iGAI was 1 or 2 there.
        bApplies = (winProps.DV9_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (gaProps.iGAI = 3) AndAlso (winProps.iGPI = 1)
        If bApplies Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bApplies = winProps.CF_IsTypicalGrillePattern
        End If
        If Not bApplies Then
            bApplies = (winProps.DV9_FrameWidthValue <= 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (gaProps.iGAI = 3) AndAlso (winProps.iGPI = 2)
            If bApplies Then
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                bApplies = winProps.CF_IsTypicalGrillePattern
            End If
        End If
        ' The rule assigns with "=", so a match sets Grille Price to 370 regardless of any value
        ' left by the dispatched rules.
        If bApplies Then
            ' Current value of the price mod we are calculating
            fDelta = 0
            fDelta += 370
            MyNewPriceModValue = fDelta
            winPMC.SetPriceModValue("Grille Price", fDelta)
            AddPricingHistory("Grille Price", fDelta, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78109, MyNewPriceModValue, False)
        End If

        ' Unlike the lower band, the middle band with iGAI 3 accepts only iGPI 1. An iGPI of 2 at
        ' a width of 65 therefore leaves Grille Price unset by this method.
        bApplies = (winProps.DV9_FrameWidthValue > 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 70.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (gaProps.iGAI = 3) AndAlso (winProps.iGPI = 1)
        If bApplies Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bApplies = winProps.CF_IsTypicalGrillePattern
        End If
        If bApplies Then
            ' Current value of the price mod we are calculating
            fDelta = 0
            fDelta += 439
            MyNewPriceModValue = fDelta
            winPMC.SetPriceModValue("Grille Price", fDelta)
            AddPricingHistory("Grille Price", fDelta, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78110, MyNewPriceModValue, False)
        End If

        ' iGAI 4 is priced only in the lower band and only with iGPI 1. Widths above 59.375 with
        ' iGAI 4 match no grille rule here.
        bApplies = (winProps.DV9_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (gaProps.iGAI = 4) AndAlso (winProps.iGPI = 1)
        If bApplies Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bApplies = winProps.CF_IsTypicalGrillePattern
        End If
        ' This is the last rule in the method. Grille rules are mutually exclusive by band and
        ' iGAI, so at most one of the five grille assignments runs per call.
        If bApplies Then
            ' Current value of the price mod we are calculating
            fDelta = 0
            fDelta += 480
            MyNewPriceModValue = fDelta
            winPMC.SetPriceModValue("Grille Price", fDelta)
            AddPricingHistory("Grille Price", fDelta, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78111, MyNewPriceModValue, False)
        End If

    End Sub

    '====GeneratePriceMods_PB9_R77280====
    'Target Object: Unit
    'In Equation: = 
    'DE09FDC82C5C6582422B08BFFD60F75F2796D1F13BDEDA9FB3AC6550C9546626
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77280(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' This method sets no mods itself. It only picks series-specific rule methods using the
        ' series ID and the branding answer.
        If CBool(winProps.iSeriesID = 5) Then
            Call GeneratePriceMods_PB9_R77294(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Series 6 is forwarded only when the branding answer is exactly "Classic". Other series 6
        ' brandings, and series other than 5 and 6, fall through with no rules applied. The two
        ' conditions need different series IDs, so at most one callee runs.
        If CBool((winProps.iSeriesID = 6) AndAlso (winProps.QV46_UnitType_ProductBrandingAnswer = "Classic")) Then
            Call GeneratePriceMods_PB9_R77295(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

#End Region

End Class
