' Builds price modifications for one window unit. Depending on glazing answers, it hands off to
' further pricing routines. It then picks a "Base Price" table by frame-height band and by a
' jamb-range custom condition, looks the price up by the containing unit's width, and finally sets
' "Interior Capping" when the interior material answer calls for it. Every price written goes to
' the passed PriceModContainer through SetPriceModValue and is then logged with AddPricingHistory
' under the same name. Custom conditions are evaluated lazily and cached on the WindowInfo_PB4
' object through paired CF_ and CFNotSet_ members, so that object carries state between blocks and
' across calls. All blocks are independent If statements run top to bottom, so block order decides
' the sequence of writes to the same price name.
Option Strict Off
Option Explicit On
Imports WeltaRia.Data
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


    ''' <summary>
    ''' All five parameters are forwarded unchanged to the glazing routines. Only winProps and
    ''' winPMC are read here, and iUnit only tags history entries. Results leave the method through
    ''' writes to winPMC and to the cached condition members on winProps, not through a return
    ''' value.
    ''' </summary>
    <JITInPKCaching()> Private Sub GeneratePriceMods_PB4_R62489(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Holds the value returned by each table lookup in single precision; in the fixed-capping
        ' block it ends up equal to the fixed amount.
        Dim dPrice As Single
        ' First holds the lookup input, the unit width, then is overwritten with the looked-up
        ' price so the same value can be passed as the last numeric argument of AddPricingHistory.
        Dim lPrice As Single
        Dim prcRetCode As ParadigmPlus.Data.PricingReturnCodes


        ' The five glazing-type checks compare one answer against different strings, so at most
        ' one of those routines runs per call. Each also requires the question to be visible, so
        ' an answer on a hidden question triggers nothing.
        If winProps.QV49_DoorPanel_StandardGlazingTypeAnswer = "Bronze" AndAlso IsVisible(winProps.Q49_DoorPanel_StandardGlazingType) Then

            GeneratePriceMods_PB4_R62550(wsProps, winProps, gaProps, winPMC, iUnit)

        End If


        ' Requires both the glazing-method and energetic-glass answers with both questions
        ' visible. This check and the Triple Sealed Unit check below test the same method answer,
        ' so at most one of the two runs, independently of the glazing-type dispatch.
        If winProps.QV50_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso IsVisible(winProps.Q50_DoorPanel_StandardGlazingMethod) AndAlso (winProps.QV51_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q51_DoorPanel_EnergeticGlass)) Then

            GeneratePriceMods_PB4_R62493(wsProps, winProps, gaProps, winPMC, iUnit)

        End If


        If winProps.QV49_DoorPanel_StandardGlazingTypeAnswer = "Grey" AndAlso IsVisible(winProps.Q49_DoorPanel_StandardGlazingType) Then

            GeneratePriceMods_PB4_R62548(wsProps, winProps, gaProps, winPMC, iUnit)

        End If


        If winProps.QV49_DoorPanel_StandardGlazingTypeAnswer = "Glue Chip" AndAlso IsVisible(winProps.Q49_DoorPanel_StandardGlazingType) Then

            GeneratePriceMods_PB4_R62529(wsProps, winProps, gaProps, winPMC, iUnit)

        End If


        If winProps.QV49_DoorPanel_StandardGlazingTypeAnswer = "Pinhead" AndAlso IsVisible(winProps.Q49_DoorPanel_StandardGlazingType) Then

            GeneratePriceMods_PB4_R62598(wsProps, winProps, gaProps, winPMC, iUnit)

        End If


        If winProps.QV49_DoorPanel_StandardGlazingTypeAnswer = "Sandblast" AndAlso IsVisible(winProps.Q49_DoorPanel_StandardGlazingType) Then

            GeneratePriceMods_PB4_R62516(wsProps, winProps, gaProps, winPMC, iUnit)

        End If


        ' Same energetic-glass requirement as the Double Sealed Unit check; only the method string
        ' differs.
        If winProps.QV50_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit" AndAlso IsVisible(winProps.Q50_DoorPanel_StandardGlazingMethod) AndAlso (winProps.QV51_DoorPanel_EnergeticGlassAnswer = "Low E/Argon" AndAlso IsVisible(winProps.Q51_DoorPanel_EnergeticGlass)) Then

            GeneratePriceMods_PB4_R62731(wsProps, winProps, gaProps, winPMC, iUnit)

        End If


        ' Height bands for the first jamb condition are lower-inclusive and upper-exclusive except
        ' the last: [10,13), [13,20), [20,28), [28,36]. A height of exactly 13.0 skips this block
        ' and uses the H12 table below. A height under 10 or over 36 gets no base price from any
        ' of these four blocks.
        If winProps.DV8_FrameHeightValue >= 10.0F AndAlso winProps.DV8_FrameHeightValue < 13.0F Then

            ' CustomCondition runs only while the not-set flag is True, and clearing the flag
            ' after storing the result makes later checks of the same condition reuse the cached
            ' answer. Keep the store before the reset: if CustomCondition throws, the flag stays
            ' True and the condition is evaluated again on the next check.
            If winProps.CFNotSet_isTopliteJamb055 Then
                ' The condition text, including its parenthesised range, is passed as written. A
                ' new CustomPricingConditionParam wraps the container and the current price book
                ' for each evaluation.
                winProps.CF_isTopliteJamb055 = CustomCondition("isTopliteJamb(0|5.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_isTopliteJamb055 = False
            End If
            If winProps.CF_isTopliteJamb055 Then

                ' The width is the dimension searched. The table it is searched in is chosen by
                ' this block's height band and jamb condition.
                lPrice = winPMC.ContainingUnit.Width
                ' The instance is cast to ParadigmPlus.VSAPKLibrary to reach DataAccess, and CType
                ' throws InvalidCastException if the runtime object is not of that type. The table
                ' name and price book select the data, and the width is the value looked up.
                dPrice = CType(Me, ParadigmPlus.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price PVC 4-5", "0", lPrice, 0, prcRetCode, m_iPriceBookID)
                lPrice = dPrice
                ' Every base-price block below writes under this same name. If more than one block
                ' fires in a call, their SetPriceModValue calls come in file order and each is
                ' logged separately.
                winPMC.SetPriceModValue("Base Price", dPrice)
                ' Each block passes its own distinct number just before lPrice, so history entries
                ' from different blocks carry different values there.
                AddPricingHistory("Base Price", dPrice, iUnit, -1, CType(-1, ParadigmPlus.SubUnitTypes), -1, "=", 36223, lPrice, False)

            End If
        End If


        ' Because the four bands do not overlap, only one block of this group reaches the
        ' condition check per call. The cache on winProps therefore matters mainly across calls
        ' that share the same window object.
        If winProps.DV8_FrameHeightValue >= 13.0F AndAlso winProps.DV8_FrameHeightValue < 20.0F Then

            If winProps.CFNotSet_isTopliteJamb055 Then
                winProps.CF_isTopliteJamb055 = CustomCondition("isTopliteJamb(0|5.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_isTopliteJamb055 = False
            End If
            If winProps.CF_isTopliteJamb055 Then

                lPrice = winPMC.ContainingUnit.Width
                dPrice = CType(Me, ParadigmPlus.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price PVC 4-5 H12", "0", lPrice, 0, prcRetCode, m_iPriceBookID)
                lPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", dPrice, iUnit, -1, CType(-1, ParadigmPlus.SubUnitTypes), -1, "=", 36224, lPrice, False)

            End If
        End If


        ' Third band, [20,28). For example, a height of 24 uses the H20 table.
        If winProps.DV8_FrameHeightValue >= 20.0F AndAlso winProps.DV8_FrameHeightValue < 28.0F Then

            If winProps.CFNotSet_isTopliteJamb055 Then
                winProps.CF_isTopliteJamb055 = CustomCondition("isTopliteJamb(0|5.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_isTopliteJamb055 = False
            End If
            If winProps.CF_isTopliteJamb055 Then

                lPrice = winPMC.ContainingUnit.Width
                dPrice = CType(Me, ParadigmPlus.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price PVC 4-5 H20", "0", lPrice, 0, prcRetCode, m_iPriceBookID)
                lPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", dPrice, iUnit, -1, CType(-1, ParadigmPlus.SubUnitTypes), -1, "=", 36225, lPrice, False)

            End If
        End If


        ' The last band includes 36 itself, so 36.0 prices from the H28 table while 36.01 falls
        ' through all four blocks.
        If winProps.DV8_FrameHeightValue >= 28.0F AndAlso winProps.DV8_FrameHeightValue <= 36.0F Then

            If winProps.CFNotSet_isTopliteJamb055 Then
                winProps.CF_isTopliteJamb055 = CustomCondition("isTopliteJamb(0|5.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_isTopliteJamb055 = False
            End If
            If winProps.CF_isTopliteJamb055 Then

                lPrice = winPMC.ContainingUnit.Width
                dPrice = CType(Me, ParadigmPlus.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price PVC 4-5 H28", "0", lPrice, 0, prcRetCode, m_iPriceBookID)
                lPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", dPrice, iUnit, -1, CType(-1, ParadigmPlus.SubUnitTypes), -1, "=", 62578, lPrice, False)

            End If
        End If


        ' Repeats the four height bands for a second jamb condition with the 6-7 tables. Its cache
        ' members are separate from the first condition's, so if both conditions hold, both groups
        ' write "Base Price" in the same call, this one after the first.
        If winProps.DV8_FrameHeightValue >= 10.0F AndAlso winProps.DV8_FrameHeightValue < 13.0F Then

            If winProps.CFNotSet_isTopliteJamb63758825 Then
                winProps.CF_isTopliteJamb63758825 = CustomCondition("isTopliteJamb(6.375|8.825)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_isTopliteJamb63758825 = False
            End If
            ' A false result skips the lookup, leaving any earlier base-price write as the latest
            ' one.
            If winProps.CF_isTopliteJamb63758825 Then

                lPrice = winPMC.ContainingUnit.Width
                dPrice = CType(Me, ParadigmPlus.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price PVC 6-7", "0", lPrice, 0, prcRetCode, m_iPriceBookID)
                lPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", dPrice, iUnit, -1, CType(-1, ParadigmPlus.SubUnitTypes), -1, "=", 36220, lPrice, False)

            End If
        End If


        If winProps.DV8_FrameHeightValue >= 13.0F AndAlso winProps.DV8_FrameHeightValue < 20.0F Then

            If winProps.CFNotSet_isTopliteJamb63758825 Then
                winProps.CF_isTopliteJamb63758825 = CustomCondition("isTopliteJamb(6.375|8.825)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_isTopliteJamb63758825 = False
            End If
            If winProps.CF_isTopliteJamb63758825 Then

                lPrice = winPMC.ContainingUnit.Width
                dPrice = CType(Me, ParadigmPlus.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price PVC 6-7 H12", "0", lPrice, 0, prcRetCode, m_iPriceBookID)
                lPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", dPrice, iUnit, -1, CType(-1, ParadigmPlus.SubUnitTypes), -1, "=", 36222, lPrice, False)

            End If
        End If


        If winProps.DV8_FrameHeightValue >= 20.0F AndAlso winProps.DV8_FrameHeightValue < 28.0F Then

            If winProps.CFNotSet_isTopliteJamb63758825 Then
                winProps.CF_isTopliteJamb63758825 = CustomCondition("isTopliteJamb(6.375|8.825)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_isTopliteJamb63758825 = False
            End If
            If winProps.CF_isTopliteJamb63758825 Then

                lPrice = winPMC.ContainingUnit.Width
                dPrice = CType(Me, ParadigmPlus.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price PVC 6-7 H20", "0", lPrice, 0, prcRetCode, m_iPriceBookID)
                lPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", dPrice, iUnit, -1, CType(-1, ParadigmPlus.SubUnitTypes), -1, "=", 36221, lPrice, False)

            End If
        End If


        If winProps.DV8_FrameHeightValue >= 28.0F AndAlso winProps.DV8_FrameHeightValue <= 36.0F Then

            If winProps.CFNotSet_isTopliteJamb63758825 Then
                winProps.CF_isTopliteJamb63758825 = CustomCondition("isTopliteJamb(6.375|8.825)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_isTopliteJamb63758825 = False
            End If
            If winProps.CF_isTopliteJamb63758825 Then

                lPrice = winPMC.ContainingUnit.Width
                dPrice = CType(Me, ParadigmPlus.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price PVC 6-7 H28", "0", lPrice, 0, prcRetCode, m_iPriceBookID)
                lPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", dPrice, iUnit, -1, CType(-1, ParadigmPlus.SubUnitTypes), -1, "=", 62579, lPrice, False)

            End If
        End If


        ' This third family also requires the free frame-height entry to be visible, which the
        ' first two families do not. With it hidden, none of the 9, 10-11 or 12-13 tables is used
        ' whatever the height. The band here is [10,13), expressed as two comparisons.
        If winProps.DV8_FrameHeightValue < 13.0F AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso (winProps.DV8_FrameHeightValue >= 10.0F AndAlso IsVisible(winProps.D8_FrameHeightFree)) Then

            ' This condition is shared by the four "PVC 9" blocks in the bands below and is
            ' computed once, then reused.
            If winProps.CFNotSet_isTopliteJamb9975 Then
                winProps.CF_isTopliteJamb9975 = CustomCondition("isTopliteJamb(9|9.75)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_isTopliteJamb9975 = False
            End If
            If winProps.CF_isTopliteJamb9975 Then

                lPrice = winPMC.ContainingUnit.Width
                dPrice = CType(Me, ParadigmPlus.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price PVC 9", "0", lPrice, 0, prcRetCode, m_iPriceBookID)
                lPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", dPrice, iUnit, -1, CType(-1, ParadigmPlus.SubUnitTypes), -1, "=", 62559, lPrice, False)

            End If
        End If


        If winProps.DV8_FrameHeightValue < 13.0F AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso (winProps.DV8_FrameHeightValue >= 10.0F AndAlso IsVisible(winProps.D8_FrameHeightFree)) Then

            ' Same band as the block above, tested with a different jamb condition. If both
            ' conditions hold, both blocks fire and the 10-11 write follows the 9 write.
            If winProps.CFNotSet_isTopliteJamb9825115 Then
                winProps.CF_isTopliteJamb9825115 = CustomCondition("isTopliteJamb(9.825|11.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_isTopliteJamb9825115 = False
            End If
            If winProps.CF_isTopliteJamb9825115 Then

                lPrice = winPMC.ContainingUnit.Width
                dPrice = CType(Me, ParadigmPlus.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price PVC 10-11", "0", lPrice, 0, prcRetCode, m_iPriceBookID)
                lPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", dPrice, iUnit, -1, CType(-1, ParadigmPlus.SubUnitTypes), -1, "=", 62564, lPrice, False)

            End If
        End If


        If winProps.DV8_FrameHeightValue < 13.0F AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso (winProps.DV8_FrameHeightValue >= 10.0F AndAlso IsVisible(winProps.D8_FrameHeightFree)) Then

            ' Third jamb condition in the [10,13) band, using the 12-13 table.
            If winProps.CFNotSet_isTopliteJamb11625135 Then
                winProps.CF_isTopliteJamb11625135 = CustomCondition("isTopliteJamb(11.625|13.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_isTopliteJamb11625135 = False
            End If
            If winProps.CF_isTopliteJamb11625135 Then

                lPrice = winPMC.ContainingUnit.Width
                dPrice = CType(Me, ParadigmPlus.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price PVC 12-13", "0", lPrice, 0, prcRetCode, m_iPriceBookID)
                lPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", dPrice, iUnit, -1, CType(-1, ParadigmPlus.SubUnitTypes), -1, "=", 62565, lPrice, False)

            End If
        End If


        ' Upper limits in this family are inclusive at 19.825 and 27.825, not exclusive at 20 and
        ' 28, so heights between those limits are not covered here. For example, a height of 19.9
        ' matches the first two families' [13,20) band but none of these three blocks.
        If winProps.DV8_FrameHeightValue <= 19.825F AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso (winProps.DV8_FrameHeightValue >= 13.0F AndAlso IsVisible(winProps.D8_FrameHeightFree)) Then

            If winProps.CFNotSet_isTopliteJamb9975 Then
                winProps.CF_isTopliteJamb9975 = CustomCondition("isTopliteJamb(9|9.75)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_isTopliteJamb9975 = False
            End If
            If winProps.CF_isTopliteJamb9975 Then

                lPrice = winPMC.ContainingUnit.Width
                dPrice = CType(Me, ParadigmPlus.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price PVC 9 H12", "0", lPrice, 0, prcRetCode, m_iPriceBookID)
                lPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", dPrice, iUnit, -1, CType(-1, ParadigmPlus.SubUnitTypes), -1, "=", 62561, lPrice, False)

            End If
        End If


        ' Same [13,19.825] band and visibility test as above, with the second of this family's
        ' jamb conditions.
        If winProps.DV8_FrameHeightValue <= 19.825F AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso (winProps.DV8_FrameHeightValue >= 13.0F AndAlso IsVisible(winProps.D8_FrameHeightFree)) Then

            If winProps.CFNotSet_isTopliteJamb9825115 Then
                winProps.CF_isTopliteJamb9825115 = CustomCondition("isTopliteJamb(9.825|11.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_isTopliteJamb9825115 = False
            End If
            If winProps.CF_isTopliteJamb9825115 Then

                lPrice = winPMC.ContainingUnit.Width
                dPrice = CType(Me, ParadigmPlus.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price PVC 10-11 H12", "0", lPrice, 0, prcRetCode, m_iPriceBookID)
                lPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", dPrice, iUnit, -1, CType(-1, ParadigmPlus.SubUnitTypes), -1, "=", 62566, lPrice, False)

            End If
        End If


        ' Same band, third jamb condition, using the 12-13 H12 table.
        If winProps.DV8_FrameHeightValue <= 19.825F AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso (winProps.DV8_FrameHeightValue >= 13.0F AndAlso IsVisible(winProps.D8_FrameHeightFree)) Then

            If winProps.CFNotSet_isTopliteJamb11625135 Then
                winProps.CF_isTopliteJamb11625135 = CustomCondition("isTopliteJamb(11.625|13.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_isTopliteJamb11625135 = False
            End If
            If winProps.CF_isTopliteJamb11625135 Then

                lPrice = winPMC.ContainingUnit.Width
                dPrice = CType(Me, ParadigmPlus.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price PVC 12-13 H12", "0", lPrice, 0, prcRetCode, m_iPriceBookID)
                lPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", dPrice, iUnit, -1, CType(-1, ParadigmPlus.SubUnitTypes), -1, "=", 62567, lPrice, False)

            End If
        End If


        ' Band [20,27.825]. For example, 27.9 passes the first two families' [20,28) test but none
        ' of these three blocks.
        If winProps.DV8_FrameHeightValue <= 27.825F AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso (winProps.DV8_FrameHeightValue >= 20.0F AndAlso IsVisible(winProps.D8_FrameHeightFree)) Then

            If winProps.CFNotSet_isTopliteJamb9975 Then
                winProps.CF_isTopliteJamb9975 = CustomCondition("isTopliteJamb(9|9.75)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_isTopliteJamb9975 = False
            End If
            If winProps.CF_isTopliteJamb9975 Then

                lPrice = winPMC.ContainingUnit.Width
                dPrice = CType(Me, ParadigmPlus.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price PVC 9 H20", "0", lPrice, 0, prcRetCode, m_iPriceBookID)
                lPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", dPrice, iUnit, -1, CType(-1, ParadigmPlus.SubUnitTypes), -1, "=", 62562, lPrice, False)

            End If
        End If


        If winProps.DV8_FrameHeightValue <= 27.825F AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso (winProps.DV8_FrameHeightValue >= 20.0F AndAlso IsVisible(winProps.D8_FrameHeightFree)) Then

            If winProps.CFNotSet_isTopliteJamb9825115 Then
                winProps.CF_isTopliteJamb9825115 = CustomCondition("isTopliteJamb(9.825|11.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_isTopliteJamb9825115 = False
            End If
            If winProps.CF_isTopliteJamb9825115 Then

                lPrice = winPMC.ContainingUnit.Width
                dPrice = CType(Me, ParadigmPlus.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price PVC 10-11 H20", "0", lPrice, 0, prcRetCode, m_iPriceBookID)
                lPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", dPrice, iUnit, -1, CType(-1, ParadigmPlus.SubUnitTypes), -1, "=", 62568, lPrice, False)

            End If
        End If


        If winProps.DV8_FrameHeightValue <= 27.825F AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso (winProps.DV8_FrameHeightValue >= 20.0F AndAlso IsVisible(winProps.D8_FrameHeightFree)) Then

            If winProps.CFNotSet_isTopliteJamb11625135 Then
                winProps.CF_isTopliteJamb11625135 = CustomCondition("isTopliteJamb(11.625|13.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_isTopliteJamb11625135 = False
            End If
            If winProps.CF_isTopliteJamb11625135 Then

                lPrice = winPMC.ContainingUnit.Width
                dPrice = CType(Me, ParadigmPlus.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price PVC 12-13 H20", "0", lPrice, 0, prcRetCode, m_iPriceBookID)
                lPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", dPrice, iUnit, -1, CType(-1, ParadigmPlus.SubUnitTypes), -1, "=", 62569, lPrice, False)

            End If
        End If


        ' Band [28,36], matching the last band of the first two families, so 36.0 is covered and
        ' 36.01 is not.
        If winProps.DV8_FrameHeightValue <= 36.0F AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso (winProps.DV8_FrameHeightValue >= 28.0F AndAlso IsVisible(winProps.D8_FrameHeightFree)) Then

            If winProps.CFNotSet_isTopliteJamb9975 Then
                winProps.CF_isTopliteJamb9975 = CustomCondition("isTopliteJamb(9|9.75)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_isTopliteJamb9975 = False
            End If
            If winProps.CF_isTopliteJamb9975 Then

                lPrice = winPMC.ContainingUnit.Width
                dPrice = CType(Me, ParadigmPlus.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price PVC 9 H28", "0", lPrice, 0, prcRetCode, m_iPriceBookID)
                lPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", dPrice, iUnit, -1, CType(-1, ParadigmPlus.SubUnitTypes), -1, "=", 62563, lPrice, False)

            End If
        End If


        ' Same [28,36] band with the 10-11 H28 table, cached condition reused from the lower
        ' bands.
        If winProps.DV8_FrameHeightValue <= 36.0F AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso (winProps.DV8_FrameHeightValue >= 28.0F AndAlso IsVisible(winProps.D8_FrameHeightFree)) Then

            If winProps.CFNotSet_isTopliteJamb9825115 Then
                winProps.CF_isTopliteJamb9825115 = CustomCondition("isTopliteJamb(9.825|11.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_isTopliteJamb9825115 = False
            End If
            If winProps.CF_isTopliteJamb9825115 Then

                lPrice = winPMC.ContainingUnit.Width
                dPrice = CType(Me, ParadigmPlus.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price PVC 10-11 H28", "0", lPrice, 0, prcRetCode, m_iPriceBookID)
                lPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", dPrice, iUnit, -1, CType(-1, ParadigmPlus.SubUnitTypes), -1, "=", 62570, lPrice, False)

            End If
        End If


        ' Last base-price block; when its condition holds, its write is the final "Base Price"
        ' call of the method.
        If winProps.DV8_FrameHeightValue <= 36.0F AndAlso IsVisible(winProps.D8_FrameHeightFree) AndAlso (winProps.DV8_FrameHeightValue >= 28.0F AndAlso IsVisible(winProps.D8_FrameHeightFree)) Then

            If winProps.CFNotSet_isTopliteJamb11625135 Then
                winProps.CF_isTopliteJamb11625135 = CustomCondition("isTopliteJamb(11.625|13.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_isTopliteJamb11625135 = False
            End If
            If winProps.CF_isTopliteJamb11625135 Then

                lPrice = winPMC.ContainingUnit.Width
                dPrice = CType(Me, ParadigmPlus.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Base Price PVC 12-13 H28", "0", lPrice, 0, prcRetCode, m_iPriceBookID)
                lPrice = dPrice
                winPMC.SetPriceModValue("Base Price", dPrice)
                AddPricingHistory("Base Price", dPrice, iUnit, -1, CType(-1, ParadigmPlus.SubUnitTypes), -1, "=", 62571, lPrice, False)

            End If
        End If


        ' Writes a fixed "Interior Capping" amount whenever that material is chosen and visible,
        ' before any jamb-based capping lookup. A unit matching neither capping condition below
        ' has only this fixed write recorded.
        If winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then

            ' Built by starting at zero and adding the constant. lPrice and dPrice end equal, so
            ' their swapped roles in the two calls below, compared with the lookup blocks, do not
            ' change the values passed.
            lPrice = 0
            lPrice += 999998
            dPrice = lPrice
            winPMC.SetPriceModValue("Interior Capping", lPrice)
            AddPricingHistory("Interior Capping", lPrice, iUnit, -1, CType(-1, ParadigmPlus.SubUnitTypes), -1, "=", 62577, dPrice, False)

        End If


        ' Same material test as above. When its condition also holds, this lookup runs after the
        ' fixed write, so its SetPriceModValue call comes later in the sequence.
        If winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then

            ' Evaluated lazily and cached like the base-price conditions, with its own pair of
            ' members.
            If winProps.CFNotSet_isTopliteJamb0975 Then
                winProps.CF_isTopliteJamb0975 = CustomCondition("isTopliteJamb(0|9.75)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_isTopliteJamb0975 = False
            End If
            If winProps.CF_isTopliteJamb0975 Then

                lPrice = winPMC.ContainingUnit.Width
                ' The unit width is searched in the capping-9 table. Unlike the base price, no
                ' frame-height band applies to capping.
                dPrice = CType(Me, ParadigmPlus.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Interior Capping 9", "0", lPrice, 0, prcRetCode, m_iPriceBookID)
                lPrice = dPrice
                winPMC.SetPriceModValue("Interior Capping", dPrice)
                AddPricingHistory("Interior Capping", dPrice, iUnit, -1, CType(-1, ParadigmPlus.SubUnitTypes), -1, "=", 62557, lPrice, False)

            End If
        End If


        If winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) Then

            ' Second capping rule with its own cached condition. If this and the previous
            ' condition both hold, two lookups run and two history entries are written, the 10-13
            ' one last.
            If winProps.CFNotSet_isTopliteJamb9825135 Then
                winProps.CF_isTopliteJamb9825135 = CustomCondition("isTopliteJamb(9.825|13.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_isTopliteJamb9825135 = False
            End If
            If winProps.CF_isTopliteJamb9825135 Then

                lPrice = winPMC.ContainingUnit.Width
                dPrice = CType(Me, ParadigmPlus.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Rect Interior Capping 10-13", "0", lPrice, 0, prcRetCode, m_iPriceBookID)
                lPrice = dPrice
                winPMC.SetPriceModValue("Interior Capping", dPrice)
                AddPricingHistory("Interior Capping", dPrice, iUnit, -1, CType(-1, ParadigmPlus.SubUnitTypes), -1, "=", 62558, lPrice, False)

            End If
        End If

    End Sub

End Class
