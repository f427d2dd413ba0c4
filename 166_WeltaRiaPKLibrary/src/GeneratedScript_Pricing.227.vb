' Computes one unit's price modifiers for price book 9. It reads the unit's series, product type,
' question answers and frame height from winProps, and writes named amounts into the container
' winPMC. Each rule either hands off to a dedicated GeneratePriceMods_PB9_R… routine, or sets,
' multiplies or subtracts one named mod and logs that step with AddPricingHistory. The order of
' the blocks matters: later rules read values through GetPriceModValue or overwrite values set
' earlier, so moving a block changes the totals. Two custom conditions are fetched at most once
' per winProps and cached in its CF_ fields, which lets the checks that follow reuse them.
Imports System.Threading
Imports WeltaRia.VSAPKLibrary.Data
Imports WeltaRia.PkAccess.Prompts
Partial Public Class GeneratedScript_Pricing
    Inherits WeltaRia.PKLibrary.NonCS_Pricing

    ''' <summary>
    ''' Runs every rule for one unit in a fixed sequence against the same winPMC. iUnit is passed
    ''' through only to the sub-routines and to AddPricingHistory, so each history row is tagged
    ''' with the unit it belongs to. Rules that use "=" replace a mod outright. Rules that use "x"
    ''' or "-" start from whatever the mod holds at that point, which may include values written by
    ''' the sub-routines called above them.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>
    Private Sub GeneratePriceMods_PB9_S1(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
            ' The operand recorded in the pricing history: the flat amount, the multiplier or the
            ' subtracted amount. For example, a doubling rule logs 2 here while fPriceValue
            ' carries the doubled total.
            Dim fByValue As Single
            Dim fPriceValue As Single
            ' Receives the status of the single dimension lookup in the sill-finish rule; nothing
            ' here reads it afterwards.
            Dim lookupResult As WeltaRia.Data.PricingReturnCodes
            ' Holds a condition built in stages, so a cached custom condition is only fetched when
            ' the cheaper test before it has already passed.
            Dim bCondition As Boolean

            ' These series blocks are not exclusive, and one series can run several routines.
            ' Series 21 runs R89454 and R77052; series 22 runs R89454 and R89509. They all run
            ' before the flat-amount rules below, so anything they write to winPMC is already
            ' present when later rules read or overwrite it.
            If ((winProps.iSeriesID = 21) OrElse (winProps.iSeriesID = 22) OrElse (winProps.iSeriesID = 23) OrElse (winProps.iSeriesID = 24)) Then
                'R89454:AT#14 Wrong Jamb - Swing Doors
                GeneratePriceMods_PB9_R89454(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

            ' Series 5, 6, 2, 4 and 19 share R77051, and each of them also gets a further routine
            ' further down: R77052, R77053 or R77054.
            If ((winProps.iSeriesID = 5) OrElse (winProps.iSeriesID = 6) OrElse (winProps.iSeriesID = 2) OrElse (winProps.iSeriesID = 4) OrElse (winProps.iSeriesID = 19)) Then
                'R77051:T#4 (5) ' RATE ' 
                GeneratePriceMods_PB9_R77051(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

            ' Series 5 and 6 come here after R77051; series 21 comes here after R89454.
            If ((winProps.iSeriesID = 5) OrElse (winProps.iSeriesID = 6) OrElse (winProps.iSeriesID = 21)) Then
                'R77052:T#5  (6)
                GeneratePriceMods_PB9_R77052(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

            ' Series 22, 23 and 24 each get their own routine, in addition to R89454 above.
            If ((winProps.iSeriesID = 22)) Then
                'R89509:T#15 
                GeneratePriceMods_PB9_R89509(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

            If ((winProps.iSeriesID = 23)) Then
                'R89561:T#15 
                GeneratePriceMods_PB9_R89561(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

            If ((winProps.iSeriesID = 24)) Then
                'R89591:T#15 
                GeneratePriceMods_PB9_R89591(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

            ' Series 2 and 19 share this routine, which runs after R77051.
            If ((winProps.iSeriesID = 2) OrElse (winProps.iSeriesID = 19)) Then
                'R77053:T#7 (2) RATE (19 stacker) 
                GeneratePriceMods_PB9_R77053(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

            ' Series 4 has its own routine, which runs after R77051.
            If ((winProps.iSeriesID = 4)) Then
                'R77054:T#9 (4) ' RATE (102 7/8)
                GeneratePriceMods_PB9_R77054(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

            ' A grille-application value of zero fails straight away, so the custom condition is
            ' never evaluated for units without one.
            bCondition = (gaProps.iGAI <> 0)
            If bCondition Then
                ' The CFNotSet flag makes IsTypicalGrillePattern evaluate at most once per
                ' winProps. The result stays in CF_IsTypicalGrillePattern, so a later call with
                ' the same winProps reuses it instead of calling CustomCondition again.
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                ' From here on, bCondition is true only when iGAI is non-zero and the pattern is
                ' typical.
                bCondition = winProps.CF_IsTypicalGrillePattern
            End If
            ' Grille application values 6, 7 and 8 are excluded even when the pattern is typical.
            If (bCondition AndAlso (gaProps.iGAI <> 7) AndAlso (gaProps.iGAI <> 8) AndAlso (gaProps.iGAI <> 6)) Then
                'R77055:T#34 If grille added
                GeneratePriceMods_PB9_R77055(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

            ' Sets a flat 59 for the security bar. The "=" in the history row marks a replacement
            ' rather than an adjustment.
            If (winProps.QV23_Hardware_SecurityBarAnswer = "Security Bar") Then
                '77971:T#35 SecurityBar  
                fPriceValue = 0
                fPriceValue += 59
                fByValue = fPriceValue
                winPMC.SetPriceModValue("Security Bar", fPriceValue)
                AddPricingHistory("Security Bar", fPriceValue, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 77971, fByValue, False)
            End If

            ' Doubles whatever "Security Bar" holds at this point, so it must stay after the block
            ' above. For an ftGiden unit with the bar selected, 59 becomes 118. The doubling runs
            ' for every ftGiden unit, whether or not the bar was chosen above.
            If (winProps.iPType = WeltaRia.ProductTypes.ftGiden) Then
                '77972:T#35 SecurityBar X2 
                fPriceValue = 0
                fPriceValue += 2
                fByValue = fPriceValue
                fPriceValue = fPriceValue * winPMC.GetPriceModValue("Security Bar")
                winPMC.SetPriceModValue("Security Bar", fPriceValue)
                AddPricingHistory("Security Bar", fPriceValue, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "x", 77972, fByValue, False)
            End If

            ' A footlock is charged only when its question is visible. An answer left on a hidden
            ' question adds nothing.
            If ((winProps.QV24_Hardware_FootlockAnswer = "Footlock") AndAlso (IsVisible(winProps.Q24_Hardware_Footlock))) Then
                '77973:T#36 Footlock  
                fPriceValue = 0
                fPriceValue += 59
                fByValue = fPriceValue
                winPMC.SetPriceModValue("Footlock", fPriceValue)
                AddPricingHistory("Footlock", fPriceValue, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 77973, fByValue, False)
            End If

            ' AndAlso binds tighter than OrElse, so this reads as one of two cases. The first is
            ' an ftMasterSliding unit whose visible exterior-view answer is neither center-panel
            ' option. The second is any ftGiden unit.
            If ((winProps.iPType = WeltaRia.ProductTypes.ftMasterSliding) AndAlso (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left") AndAlso (IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView))) AndAlso (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right") AndAlso (IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) OrElse (winProps.iPType = WeltaRia.ProductTypes.ftGiden) Then
                '77974:T#37 Footlock  x 2 
                fPriceValue = 0
                fPriceValue += 2
                fByValue = fPriceValue
                ' Multiplies the current footlock value, so a flat 59 from the block above becomes
                ' 118.
                fPriceValue = fPriceValue * winPMC.GetPriceModValue("Footlock")
                winPMC.SetPriceModValue("Footlock", fPriceValue)
                AddPricingHistory("Footlock", fPriceValue, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "x", 77974, fByValue, False)
            End If

            ' Each of the following pairs (R77176/R77177, R77178/R77179, R77211/R77212,
            ' R77215/R77216, R77217/R77218) splits on ftClassicSlider. Exactly one routine of each
            ' pair runs for any unit.
            If (winProps.iPType <> WeltaRia.ProductTypes.ftClassicSlider) Then
                '77176:T#39 PartitionHeadJamb Heights Over 8' - Grid 3 (Base) 
                GeneratePriceMods_PB9_R77176(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

            If (winProps.iPType = WeltaRia.ProductTypes.ftClassicSlider) Then
                '77177:R77176.1 
                GeneratePriceMods_PB9_R77177(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

            ' Applies only to series 19 or 24 with the exact sill answer "Clear Annodized". It
            ' sits between the R77177 and R77178 pair routines, so it sees whatever they have
            ' written by this point.
            If (((winProps.iSeriesID = 19) AndAlso (winProps.QV26_Frame_SillFinishAnswer = "Clear Annodized")) OrElse ((winProps.iSeriesID = 24) AndAlso (winProps.QV26_Frame_SillFinishAnswer = "Clear Annodized"))) Then
                '77975:T#39, R77177.2 
                fPriceValue = winPMC.ContainingUnit.Width
                fPriceValue = DataAccess.LookupPricingDim("Slider PVC Sill Clear Anodized", "0", fPriceValue, 0, lookupResult, m_iPriceBookID)
                fByValue = fPriceValue
                ' Subtracts the looked-up amount from the current "Sill Finish" mod. For example,
                ' a mod of 40 and a lookup of 15 leave 25, and the history row logs 15 with "-".
                fPriceValue = winPMC.GetPriceModValue("Sill Finish") - fPriceValue
                winPMC.SetPriceModValue("Sill Finish", fPriceValue)
                AddPricingHistory("Sill Finish", fPriceValue, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "-", 77975, fByValue, False)
            End If

            If (winProps.iPType <> WeltaRia.ProductTypes.ftClassicSlider) Then
                '77178:T#39, R77177.1 
                GeneratePriceMods_PB9_R77178(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

            If (winProps.iPType = WeltaRia.ProductTypes.ftClassicSlider) Then
                '77179:T#39, R77177.1 
                GeneratePriceMods_PB9_R77179(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

            If (winProps.iPType <> WeltaRia.ProductTypes.ftClassicSlider) Then
                '77211:R77176.2 - Minimum Head Height is dependent on Framed dimensions (Base) 
                GeneratePriceMods_PB9_R77211(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

            If (winProps.iPType = WeltaRia.ProductTypes.ftClassicSlider) Then
                '77212:R77176.2.1 
                GeneratePriceMods_PB9_R77212(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

            ' Only the exact answer for a jamb extension, on a visible question, triggers this
            ' routine.
            If ((winProps.QV29_Frame_JambWidthAnswer = "Other (Jamb Extension Included)") AndAlso (IsVisible(winProps.Q29_Frame_JambWidth))) Then
                '77059:T#40 JambExtension
                GeneratePriceMods_PB9_R77059(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

            If (winProps.iPType <> WeltaRia.ProductTypes.ftClassicSlider) Then
                '77215:T#41 RATE (Base) 
                GeneratePriceMods_PB9_R77215(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

            If (winProps.iPType = WeltaRia.ProductTypes.ftClassicSlider) Then
                '77216:R77215.1 
                GeneratePriceMods_PB9_R77216(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

            If (winProps.iPType <> WeltaRia.ProductTypes.ftClassicSlider) Then
                '77217:R77215.2 
                GeneratePriceMods_PB9_R77217(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

            If (winProps.iPType = WeltaRia.ProductTypes.ftClassicSlider) Then
                '77218:R77215.2.1 
                GeneratePriceMods_PB9_R77218(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

            ' Matches any lock type containing "Mortise" in any letter case. The null-or-empty
            ' check comes first so IndexOf is never called on Nothing. Together with "No Key
            ' Lock", this sets "Mortise No Keylock" to 147.
            If ((Not String.IsNullOrEmpty(winProps.QV14_Hardware_LockTypeAnswer)) AndAlso (winProps.QV14_Hardware_LockTypeAnswer.IndexOf("Mortise", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (IsVisible(winProps.Q14_Hardware_LockType))) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "No Key Lock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) Then
                '77977:T#45 Mortise Lock Cost Increase plus brass face plate 
                fPriceValue = 0
                fPriceValue += 147
                fByValue = fPriceValue
                winPMC.SetPriceModValue("Mortise No Keylock", fPriceValue)
                AddPricingHistory("Mortise No Keylock", fPriceValue, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 77977, fByValue, False)
            End If

            ' The doubled quotes in the literal stand for one quote character, so the answer must
            ' match exactly, including the quoted D.
            If ((winProps.QV14_Hardware_LockTypeAnswer = "Level 40 Handle w/ ""D"" Backplate") AndAlso (IsVisible(winProps.Q14_Hardware_LockType))) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) Then
                '77976:T#42 "D" Key Lock  
                fPriceValue = 0
                fPriceValue += 71
                fByValue = fPriceValue
                winPMC.SetPriceModValue("D With Keylock", fPriceValue)
                AddPricingHistory("D With Keylock", fPriceValue, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 77976, fByValue, False)
            End If

            ' Three alternatives joined by OrElse: ftMasterSliding with center panel operating
            ' left, ftMasterSliding with center panel operating right, or ftGiden. Each also needs
            ' a visible "Mortise One Point" with "No Key Lock".
            If ((winProps.iPType = WeltaRia.ProductTypes.ftMasterSliding) AndAlso (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") AndAlso (IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView))) AndAlso (winProps.QV14_Hardware_LockTypeAnswer = "Mortise One Point") AndAlso (IsVisible(winProps.Q14_Hardware_LockType)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "No Key Lock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) OrElse ((winProps.iPType = WeltaRia.ProductTypes.ftMasterSliding) AndAlso (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") AndAlso (IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView))) AndAlso (winProps.QV14_Hardware_LockTypeAnswer = "Mortise One Point") AndAlso (IsVisible(winProps.Q14_Hardware_LockType)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "No Key Lock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) OrElse ((winProps.iPType = WeltaRia.ProductTypes.ftGiden) AndAlso (winProps.QV14_Hardware_LockTypeAnswer = "Mortise One Point") AndAlso (IsVisible(winProps.Q14_Hardware_LockType)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "No Key Lock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption))) Then
                ' Removal of Mortise No-Keylocks (Cost increase)
                '77978:T#46a Mortise One Point w/o Keylock 
                fPriceValue = 0
                ' Sets the mod back to zero. Because this block runs after the 147 charge, these
                ' units end at 0 even though they also matched that earlier rule.
                fByValue = fPriceValue
                winPMC.SetPriceModValue("Mortise No Keylock", fPriceValue)
                AddPricingHistory("Mortise No Keylock", fPriceValue, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 77978, fByValue, False)
            End If

            ' Non-Prima garden door models with any visible mortise lock and a keylock get a flat
            ' 218. The blocks below may overwrite this amount or adjust it.
            If ((winProps.QV20_Garden_DoorModelAnswer <> "Prima") AndAlso (IsVisible(winProps.Q20_Garden_DoorModel))) AndAlso ((Not String.IsNullOrEmpty(winProps.QV14_Hardware_LockTypeAnswer)) AndAlso (winProps.QV14_Hardware_LockTypeAnswer.IndexOf("Mortise", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (IsVisible(winProps.Q14_Hardware_LockType))) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) Then
                '77979:T#46b Mortise Locks - Garden Door, Sterling Brass Plated zamac, 
                fPriceValue = 0
                fPriceValue += 218
                fByValue = fPriceValue
                winPMC.SetPriceModValue("Mortise With Keylock", fPriceValue)
                AddPricingHistory("Mortise With Keylock", fPriceValue, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 77979, fByValue, False)
            End If

            ' Fourteen alternatives that differ only in the lock color. Each needs a visible
            ' mortise lock type and "With Keylock". Only the "Brushed Chrome" branch also requires
            ' a visible non-Prima garden model. Any match sets the same 218 as the block above.
            If ((Not String.IsNullOrEmpty(winProps.QV14_Hardware_LockTypeAnswer)) AndAlso (winProps.QV14_Hardware_LockTypeAnswer.IndexOf("Mortise", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (IsVisible(winProps.Q14_Hardware_LockType))) AndAlso (winProps.QV16_Hardware_LockColorAnswer = "Brass") AndAlso (IsVisible(winProps.Q16_Hardware_LockColor)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) OrElse ((winProps.QV20_Garden_DoorModelAnswer <> "Prima") AndAlso (IsVisible(winProps.Q20_Garden_DoorModel))) AndAlso ((Not String.IsNullOrEmpty(winProps.QV14_Hardware_LockTypeAnswer)) AndAlso (winProps.QV14_Hardware_LockTypeAnswer.IndexOf("Mortise", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (IsVisible(winProps.Q14_Hardware_LockType))) AndAlso (winProps.QV16_Hardware_LockColorAnswer = "Brushed Chrome") AndAlso (IsVisible(winProps.Q16_Hardware_LockColor)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) OrElse ((Not String.IsNullOrEmpty(winProps.QV14_Hardware_LockTypeAnswer)) AndAlso (winProps.QV14_Hardware_LockTypeAnswer.IndexOf("Mortise", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (IsVisible(winProps.Q14_Hardware_LockType))) AndAlso (winProps.QV16_Hardware_LockColorAnswer = "Door Exterior Color / Brass Plated Interior") AndAlso (IsVisible(winProps.Q16_Hardware_LockColor)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) OrElse ((Not String.IsNullOrEmpty(winProps.QV14_Hardware_LockTypeAnswer)) AndAlso (winProps.QV14_Hardware_LockTypeAnswer.IndexOf("Mortise", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (IsVisible(winProps.Q14_Hardware_LockType))) AndAlso (winProps.QV16_Hardware_LockColorAnswer = "Oil Rubbed Bronze") AndAlso (IsVisible(winProps.Q16_Hardware_LockColor)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) OrElse ((Not String.IsNullOrEmpty(winProps.QV14_Hardware_LockTypeAnswer)) AndAlso (winProps.QV14_Hardware_LockTypeAnswer.IndexOf("Mortise", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (IsVisible(winProps.Q14_Hardware_LockType))) AndAlso (winProps.QV16_Hardware_LockColorAnswer = "Satin Nickel") AndAlso (IsVisible(winProps.Q16_Hardware_LockColor)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) OrElse ((Not String.IsNullOrEmpty(winProps.QV14_Hardware_LockTypeAnswer)) AndAlso (winProps.QV14_Hardware_LockTypeAnswer.IndexOf("Mortise", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (IsVisible(winProps.Q14_Hardware_LockType))) AndAlso (winProps.QV16_Hardware_LockColorAnswer = "White ext White Int") AndAlso (IsVisible(winProps.Q16_Hardware_LockColor)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) OrElse ((Not String.IsNullOrEmpty(winProps.QV14_Hardware_LockTypeAnswer)) AndAlso (winProps.QV14_Hardware_LockTypeAnswer.IndexOf("Mortise", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (IsVisible(winProps.Q14_Hardware_LockType))) AndAlso (winProps.QV16_Hardware_LockColorAnswer = "Black Ext White Int") AndAlso (IsVisible(winProps.Q16_Hardware_LockColor)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) OrElse ((Not String.IsNullOrEmpty(winProps.QV14_Hardware_LockTypeAnswer)) AndAlso (winProps.QV14_Hardware_LockTypeAnswer.IndexOf("Mortise", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (IsVisible(winProps.Q14_Hardware_LockType))) AndAlso (winProps.QV16_Hardware_LockColorAnswer = "Brown Ext White Int") AndAlso (IsVisible(winProps.Q16_Hardware_LockColor)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) OrElse ((Not String.IsNullOrEmpty(winProps.QV14_Hardware_LockTypeAnswer)) AndAlso (winProps.QV14_Hardware_LockTypeAnswer.IndexOf("Mortise", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (IsVisible(winProps.Q14_Hardware_LockType))) AndAlso (winProps.QV16_Hardware_LockColorAnswer = "Contemporary White Ext White Int") AndAlso (IsVisible(winProps.Q16_Hardware_LockColor)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) OrElse ((Not String.IsNullOrEmpty(winProps.QV14_Hardware_LockTypeAnswer)) AndAlso (winProps.QV14_Hardware_LockTypeAnswer.IndexOf("Mortise", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (IsVisible(winProps.Q14_Hardware_LockType))) AndAlso (winProps.QV16_Hardware_LockColorAnswer = "Contemporary Black Ext White Int") AndAlso (IsVisible(winProps.Q16_Hardware_LockColor)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) OrElse ((Not String.IsNullOrEmpty(winProps.QV14_Hardware_LockTypeAnswer)) AndAlso (winProps.QV14_Hardware_LockTypeAnswer.IndexOf("Mortise", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (IsVisible(winProps.Q14_Hardware_LockType))) AndAlso (winProps.QV16_Hardware_LockColorAnswer = "Contemporary Brown Ext White Int") AndAlso (IsVisible(winProps.Q16_Hardware_LockColor)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) OrElse ((Not String.IsNullOrEmpty(winProps.QV14_Hardware_LockTypeAnswer)) AndAlso (winProps.QV14_Hardware_LockTypeAnswer.IndexOf("Mortise", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (IsVisible(winProps.Q14_Hardware_LockType))) AndAlso (winProps.QV16_Hardware_LockColorAnswer = "Contemporary Oil Rubbed Bronze") AndAlso (IsVisible(winProps.Q16_Hardware_LockColor)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) OrElse ((Not String.IsNullOrEmpty(winProps.QV14_Hardware_LockTypeAnswer)) AndAlso (winProps.QV14_Hardware_LockTypeAnswer.IndexOf("Mortise", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (IsVisible(winProps.Q14_Hardware_LockType))) AndAlso (winProps.QV16_Hardware_LockColorAnswer = "Contemporary Satin Nickle") AndAlso (IsVisible(winProps.Q16_Hardware_LockColor)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) OrElse ((Not String.IsNullOrEmpty(winProps.QV14_Hardware_LockTypeAnswer)) AndAlso (winProps.QV14_Hardware_LockTypeAnswer.IndexOf("Mortise", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (IsVisible(winProps.Q14_Hardware_LockType))) AndAlso (winProps.QV16_Hardware_LockColorAnswer = "Euro Brushed Chrome") AndAlso (IsVisible(winProps.Q16_Hardware_LockColor)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) Then
                '77980:50.6 Change Margins (SII) - Changed Sill and Mortise cost for mortise lock/keylocks
                fPriceValue = 0
                fPriceValue += 218
                fByValue = fPriceValue
                winPMC.SetPriceModValue("Mortise With Keylock", fPriceValue)
                AddPricingHistory("Mortise With Keylock", fPriceValue, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 77980, fByValue, False)
            End If

            ' Brass PVD is handled separately and sets 725, replacing any 218 from the earlier
            ' rules, since they run first.
            If ((Not String.IsNullOrEmpty(winProps.QV14_Hardware_LockTypeAnswer)) AndAlso (winProps.QV14_Hardware_LockTypeAnswer.IndexOf("Mortise", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (IsVisible(winProps.Q14_Hardware_LockType))) AndAlso (winProps.QV16_Hardware_LockColorAnswer = "Brass PVD Finish") AndAlso (IsVisible(winProps.Q16_Hardware_LockColor)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) Then
                '77981:50.6 Change Margins (SIII)
                fPriceValue = 0
                fPriceValue += 725
                fByValue = fPriceValue
                winPMC.SetPriceModValue("Mortise With Keylock", fPriceValue)
                AddPricingHistory("Mortise With Keylock", fPriceValue, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 77981, fByValue, False)
            End If

            ' Same three unit shapes as the no-keylock reset, here with "With Keylock". Unlike
            ' that reset, this block subtracts rather than zeroes.
            If ((((winProps.iPType = WeltaRia.ProductTypes.ftMasterSliding) AndAlso (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") AndAlso (IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView))) AndAlso (winProps.QV14_Hardware_LockTypeAnswer = "Mortise One Point") AndAlso (IsVisible(winProps.Q14_Hardware_LockType))) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption))) OrElse ((((winProps.iPType = WeltaRia.ProductTypes.ftMasterSliding) AndAlso (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") AndAlso (IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView))) AndAlso (winProps.QV14_Hardware_LockTypeAnswer = "Mortise One Point") AndAlso (IsVisible(winProps.Q14_Hardware_LockType))) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption))) OrElse (((winProps.iPType = WeltaRia.ProductTypes.ftGiden) AndAlso (winProps.QV14_Hardware_LockTypeAnswer = "Mortise One Point") AndAlso (IsVisible(winProps.Q14_Hardware_LockType))) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption))) Then
                ' Removal of Mortise Keylocks (Cost increase)
                '77982:T#45 Remove Mortise Lock Cost Increase plus brass face plate 
                fPriceValue = 0
                fPriceValue += 147
                fByValue = fPriceValue
                ' Subtracts 147 from the current value. For example, 218 becomes 71 and 725
                ' becomes 578. If no earlier rule set the mod, the result depends on what
                ' GetPriceModValue returns for it.
                fPriceValue = winPMC.GetPriceModValue("Mortise With Keylock") - fPriceValue
                winPMC.SetPriceModValue("Mortise With Keylock", fPriceValue)
                AddPricingHistory("Mortise With Keylock", fPriceValue, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "-", 77982, fByValue, False)
            End If

            ' Series 2 or 19 with "Euro Brushed Chrome", a keylock and either exact mortise point
            ' option. It runs after the subtraction above, so these units end at 0 whatever was
            ' computed before.
            If ((winProps.iSeriesID = 2) AndAlso (winProps.QV14_Hardware_LockTypeAnswer = "Mortise One Point") AndAlso (IsVisible(winProps.Q14_Hardware_LockType))) AndAlso (winProps.QV16_Hardware_LockColorAnswer = "Euro Brushed Chrome") AndAlso (IsVisible(winProps.Q16_Hardware_LockColor)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) OrElse ((winProps.iSeriesID = 19) AndAlso (winProps.QV14_Hardware_LockTypeAnswer = "Mortise One Point") AndAlso (IsVisible(winProps.Q14_Hardware_LockType))) AndAlso (winProps.QV16_Hardware_LockColorAnswer = "Euro Brushed Chrome") AndAlso (IsVisible(winProps.Q16_Hardware_LockColor)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) OrElse ((winProps.iSeriesID = 19) AndAlso (winProps.QV14_Hardware_LockTypeAnswer = "Mortise Two Point") AndAlso (IsVisible(winProps.Q14_Hardware_LockType))) AndAlso (winProps.QV16_Hardware_LockColorAnswer = "Euro Brushed Chrome") AndAlso (IsVisible(winProps.Q16_Hardware_LockColor)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) OrElse ((winProps.iSeriesID = 2) AndAlso (winProps.QV14_Hardware_LockTypeAnswer = "Mortise Two Point") AndAlso (IsVisible(winProps.Q14_Hardware_LockType))) AndAlso (winProps.QV16_Hardware_LockColorAnswer = "Euro Brushed Chrome") AndAlso (IsVisible(winProps.Q16_Hardware_LockColor)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) Then
                '80286:Per Emailed Price Changes
                fPriceValue = 0
                fByValue = fPriceValue
                winPMC.SetPriceModValue("Mortise With Keylock", fPriceValue)
                AddPricingHistory("Mortise With Keylock", fPriceValue, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 80286, fByValue, False)
            End If

            ' Applies the same zeroing to series 23 and 24, with its own number in the history
            ' row.
            If ((winProps.iSeriesID = 23) AndAlso (winProps.QV14_Hardware_LockTypeAnswer = "Mortise One Point") AndAlso (IsVisible(winProps.Q14_Hardware_LockType))) AndAlso (winProps.QV16_Hardware_LockColorAnswer = "Euro Brushed Chrome") AndAlso (IsVisible(winProps.Q16_Hardware_LockColor)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) OrElse ((winProps.iSeriesID = 24) AndAlso (winProps.QV14_Hardware_LockTypeAnswer = "Mortise One Point") AndAlso (IsVisible(winProps.Q14_Hardware_LockType))) AndAlso (winProps.QV16_Hardware_LockColorAnswer = "Euro Brushed Chrome") AndAlso (IsVisible(winProps.Q16_Hardware_LockColor)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) OrElse ((winProps.iSeriesID = 24) AndAlso (winProps.QV14_Hardware_LockTypeAnswer = "Mortise Two Point") AndAlso (IsVisible(winProps.Q14_Hardware_LockType))) AndAlso (winProps.QV16_Hardware_LockColorAnswer = "Euro Brushed Chrome") AndAlso (IsVisible(winProps.Q16_Hardware_LockColor)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) OrElse ((winProps.iSeriesID = 23) AndAlso (winProps.QV14_Hardware_LockTypeAnswer = "Mortise Two Point") AndAlso (IsVisible(winProps.Q14_Hardware_LockType))) AndAlso (winProps.QV16_Hardware_LockColorAnswer = "Euro Brushed Chrome") AndAlso (IsVisible(winProps.Q16_Hardware_LockColor)) AndAlso (winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) Then
                '90015:T# removing prices
                fPriceValue = 0
                fByValue = fPriceValue
                winPMC.SetPriceModValue("Mortise With Keylock", fPriceValue)
                AddPricingHistory("Mortise With Keylock", fPriceValue, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 90015, fByValue, False)
            End If

            ' Kept in a separate "Mortise 2 Pt" mod, so this 270 is set alongside the keylock mods
            ' and does not replace them.
            If (winProps.QV14_Hardware_LockTypeAnswer = "Mortise Two Point") AndAlso (IsVisible(winProps.Q14_Hardware_LockType)) Then
                '77983:T#46 
                fPriceValue = 0
                fPriceValue += 270
                fByValue = fPriceValue
                winPMC.SetPriceModValue("Mortise 2 Pt", fPriceValue)
                AddPricingHistory("Mortise 2 Pt", fPriceValue, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 77983, fByValue, False)
            End If

            ' Adds a flat 37 for keyed alike, on a visible question only.
            If (winProps.QV33_Hardware_KeyedAlikeAnswer = "Keyed Alike") AndAlso (IsVisible(winProps.Q33_Hardware_KeyedAlike)) Then
                '77984:T#48 Keyed Alike Price Add to only one Active Unit. (Whichever one Holds this formula) 
                fPriceValue = 0
                fPriceValue += 37
                fByValue = fPriceValue
                winPMC.SetPriceModValue("Keyed Alike Price", fPriceValue)
                AddPricingHistory("Keyed Alike Price", fPriceValue, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 77984, fByValue, False)
            End If

            ' Only ftGiden units run the per-side recess routine.
            If (winProps.iPType = WeltaRia.ProductTypes.ftGiden) Then
                '77219:T#50 Recess per side 
                GeneratePriceMods_PB9_R77219(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

            ' The height threshold depends on the sill. A unit that is not all PVC sill qualifies
            ' above 81.188. The IsAllPVCSill custom condition is fetched only once the height test
            ' has passed.
            bCondition = (winProps.DV3_FrameHeightValue > 81.188F) AndAlso (IsVisible(winProps.D3_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = Not winProps.CF_IsAllPVCSill
            End If
            ' This second chance covers all-PVC-sill units, which need a height above 81.5. For
            ' example, a height of 81.3 with an all-PVC sill fails both tests, while 82 passes
            ' here. The cache means CustomCondition still runs at most once.
            If Not bCondition Then
                bCondition = (winProps.DV3_FrameHeightValue > 81.5F) AndAlso (IsVisible(winProps.D3_FrameHeightFree))
                If bCondition Then
                    If winProps.CFNotSet_IsAllPVCSill Then
                        winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                        winProps.CFNotSet_IsAllPVCSill = False
                    End If
                    bCondition = winProps.CF_IsAllPVCSill
                End If
            End If
            ' When either height case holds, five glass mods are each multiplied by 1.2. Each uses
            ' its own history number.
            If bCondition Then
                '78689:GlazingPrice by 1.2 - Tall Frame Heights
                fPriceValue = 0
                fPriceValue += 1.2F
                fByValue = fPriceValue
                ' For example, a "Grey Glass" value of 100 becomes 120. A mod that is zero stays
                ' zero.
                fPriceValue = fPriceValue * winPMC.GetPriceModValue("Grey Glass")
                winPMC.SetPriceModValue("Grey Glass", fPriceValue)
                AddPricingHistory("Grey Glass", fPriceValue, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "x", 78689, fByValue, False)

                fPriceValue = 0
                fPriceValue += 1.2F
                fByValue = fPriceValue
                ' Each glass block reads its own mod, so the order of these five blocks does not
                ' change the results.
                fPriceValue = fPriceValue * winPMC.GetPriceModValue("Laminated Glass")
                winPMC.SetPriceModValue("Laminated Glass", fPriceValue)
                AddPricingHistory("Laminated Glass", fPriceValue, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "x", 78690, fByValue, False)

                fPriceValue = 0
                fPriceValue += 1.2F
                fByValue = fPriceValue
                fPriceValue = fPriceValue * winPMC.GetPriceModValue("Sandblast Glass")
                winPMC.SetPriceModValue("Sandblast Glass", fPriceValue)
                AddPricingHistory("Sandblast Glass", fPriceValue, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "x", 78691, fByValue, False)

                fPriceValue = 0
                fPriceValue += 1.2F
                fByValue = fPriceValue
                ' The same factor applies to triple glazing; fByValue logs 1.2, not the product.
                fPriceValue = fPriceValue * winPMC.GetPriceModValue("Triple Thermo")
                winPMC.SetPriceModValue("Triple Thermo", fPriceValue)
                AddPricingHistory("Triple Thermo", fPriceValue, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "x", 78692, fByValue, False)

                fPriceValue = 0
                fPriceValue += 1.2F
                fByValue = fPriceValue
                ' The last multiplied mod. Anything added to winPMC after this block is not scaled
                ' by the 1.2 factor.
                fPriceValue = fPriceValue * winPMC.GetPriceModValue("V-Groove Glass")
                winPMC.SetPriceModValue("V-Groove Glass", fPriceValue)
                AddPricingHistory("V-Groove Glass", fPriceValue, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "x", 78693, fByValue, False)
            End If
    End Sub
End Class
