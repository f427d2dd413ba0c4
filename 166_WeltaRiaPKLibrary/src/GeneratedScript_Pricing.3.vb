' Computes one stage of a door order's price modifiers: custom height and width slab charges, post
' or astragal charges, frame thickness and prep, interior and exterior capping, brickmould,
' moulding, swing, Polyflex strip and wood exterior extension. The work alternates between
' per-unit passes and whole-order steps. Per-unit passes loop over every window in m_Common and
' write into that unit's container in m_lUnitPriceMods. Whole-order steps read only the first
' unit's answers and write into m_CommonPriceMods. Each charge is a fixed amount, a table value
' from DataAccess.LookupPricingAttr, or a multiple of a value set earlier under the same name, and
' each write is paired with an AddPricingHistory entry. Since later blocks rewrite the same names,
' block order decides which rule's value is kept.
Option Strict Off
Option Explicit On

Imports PKLibrary4 = WeltaRia
Imports PKLibrary3 = WeltaRia.PKLibrary
Imports PKLibrary2 = WeltaRia.PKLibrary
Imports PKLibrary1 = WeltaRia.PKLibrary

Partial Public Class GeneratedScript_Pricing
Inherits NonCS_Pricing

''' <summary>
''' lWinInfos, lGaInfos and m_lUnitPriceMods are indexed by unit position, so each must hold at
''' least m_Common.Windows.Count entries. lWinInfos, lGaInfos and lWsInfos also need an element 0
''' even when there are no windows, because the whole-order steps read index 0 directly. wrapProps
''' carries the cached IsFrameExtended result shared by the capping and extension checks near the
''' end.
''' </summary>
<JitInPKCachingAttribute()> _
Private Sub GeneratePriceMods_PB1_S2(ByVal wrapProps As WrapInfo_PB1, ByVal lWsInfos() As WindowSetInfo_PB1, ByVal lWinInfos() As WindowInfo_PB1, ByVal lGaInfos() As GrilleAppInfo_PB1, ByVal lGlassInfos()() As GlassInfo_PB1)
    ' Holds the operand that goes into the history entry. For fixed charges it is the amount, for
    ' multiplier blocks it is the factor (captured before multiplying), and for table lookups it
    ' is the final value.
    Dim fltTmpVal As Single
    ' Running value of the charge being built. Fixed-amount blocks reset it to zero first, so no
    ' value leaks from one block into the next.
    Dim fltCalcVal As Single
    Dim oGaInfo As GrilleAppInfo_PB1
    ' sBaseProdType, sPC and sPCGroup are the three key parts passed to LookupPricingAttr. Each
    ' lookup block assigns all three before the call.
    Dim sBaseProdType As String = ""
    Dim sPC As String = ""
    Dim sPCGroup As String = ""
    ' Collects the result of the staged conditions in the capping and extension section, where a
    ' plain condition may be followed by a cached custom condition and by fallback alternatives.
    Dim bConditionMet As Boolean
    Dim oPMC As PKLibrary1.NonCS_Pricing.PriceModContainer
    Dim oWInfo As WindowInfo_PB1
    ' Starts as Nothing and is not cleared between units, so a unit whose window is in no window
    ' set keeps the previous unit's set info.
    Dim oWsInfo As WindowSetInfo_PB1 = Nothing

    ' First per-unit pass: sets the custom door height charge, then scales it by a product-type
    ' factor.
    For iUnit As Integer = 0 To m_Common.Windows.Count - 1

        ' The unit's price mod container; every per-unit write in this pass goes into it.
        oPMC = m_lUnitPriceMods(iUnit)
        oWInfo = lWinInfos(iUnit)

        oGaInfo = lGaInfos(iUnit)

        ' The loop bound comes from m_lWindowsetPriceMods but the loop indexes lWsInfos, so
        ' lWsInfos must be at least as long. The first set whose window list contains this unit's
        ' window is taken.
        For iWS As Integer = 0 To m_lWindowsetPriceMods.Count - 1
            If lWsInfos(iWS).windowSet.Windows.Contains(oWInfo.oWindow) Then
                oWsInfo = lWsInfos(iWS)
                Exit For
            End If
        Next

        ' In VB, AndAlso binds tighter than OrElse, so this reads as (height below -10 and door
        ' answer "Cut Slab") or (height below -10 and sidelite answer "Cut Slab" and the sidelite
        ' question visible). A height of -12 with a Cut Slab door gives 45. A height of exactly
        ' -10 fails the strict test.
        If oWInfo.DV1_CallHeightValue < -10 AndAlso oWInfo.QV3_DoorPanel_CustomSlabMadeToOrderAnswer = "Cut Slab" OrElse oWInfo.DV1_CallHeightValue < -10 AndAlso oWInfo.QV5_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer = "Cut Slab" AndAlso IsVisible(oWInfo.Q5_SidelitePanel_SideliteCustomSlabMadeToOrder) Then

            ' Built from zero so that the logged value equals the fixed amount alone.
            fltCalcVal = 0.0!
            ' get the value
            fltCalcVal = fltCalcVal + CSng(45)
            fltTmpVal = fltCalcVal

            ' set the price mod name
            oPMC.SetPriceModValue("Custom Door Height", fltCalcVal)

            ' track the operations used in the formula history
            Call AddPricingHistory("Custom Door Height", CSng(fltCalcVal), iUnit, -1, SubUnitTypes.Undefined, -1, "=", 8757, fltTmpVal, False)

        End If

        ' Only a call height below -10 qualifies, as in the block above. A standard height of 0
        ' gives no charge. If this and the block above both match, this 280 replaces
        ' the 45, because the same price mod name is set again.
        If oWInfo.DV1_CallHeightValue < -10 AndAlso oWInfo.QV3_DoorPanel_CustomSlabMadeToOrderAnswer = "Custom Made Slab" OrElse oWInfo.DV1_CallHeightValue < -10 AndAlso oWInfo.QV5_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer = "Custom Made Slab" AndAlso IsVisible(oWInfo.Q5_SidelitePanel_SideliteCustomSlabMadeToOrder) Then

            fltCalcVal = 0.0!
            ' get the value
            fltCalcVal = fltCalcVal + CSng(280)
            fltTmpVal = fltCalcVal

            ' set the price mod name
            oPMC.SetPriceModValue("Custom Door Height", fltCalcVal)

            ' track the operations used in the formula history
            Call AddPricingHistory("Custom Door Height", CSng(fltCalcVal), iUnit, -1, SubUnitTypes.Undefined, -1, "=", 56338, fltTmpVal, False)

        End If

        ' These three product types share factor 2, and iPType can match only one of the
        ' multiplier blocks below. Example: a StormWoodDoor with a Custom Made Slab and height -12
        ' holds 280, so 2 x 280 = 560 is stored back. The block must run after the blocks that set
        ' the height charge. Otherwise it multiplies whatever value the container held before.
        If oWInfo.iPType = ProductTypes.FSDoor OrElse oWInfo.iPType = ProductTypes.StormMetalDoor OrElse oWInfo.iPType = ProductTypes.StormWoodDoor Then

            fltCalcVal = 0.0!
            ' get the value
            fltCalcVal = fltCalcVal + CSng(2)
            ' Captured before the multiply, so the history line records the factor 2 with operator
            ' "x", next to the product.
            fltTmpVal = fltCalcVal

            fltCalcVal *= oPMC.GetPriceModValue("Custom Door Height")
            ' set the price mod name
            oPMC.SetPriceModValue("Custom Door Height", fltCalcVal)

            ' track the operations used in the formula history
            Call AddPricingHistory("Custom Door Height", CSng(fltCalcVal), iUnit, -1, SubUnitTypes.Undefined, -1, "x", 8758, fltTmpVal, False)

        End If

        ' Factor 3 for this type. A Cut Slab door charged 45 becomes 3 x 45 = 135.
        If oWInfo.iPType = ProductTypes.PatioSgdWoodDoor Then

            fltCalcVal = 0.0!
            ' get the value
            fltCalcVal = fltCalcVal + CSng(3)
            fltTmpVal = fltCalcVal

            fltCalcVal *= oPMC.GetPriceModValue("Custom Door Height")
            ' set the price mod name
            oPMC.SetPriceModValue("Custom Door Height", fltCalcVal)

            ' track the operations used in the formula history
            Call AddPricingHistory("Custom Door Height", CSng(fltCalcVal), iUnit, -1, SubUnitTypes.Undefined, -1, "x", 8759, fltTmpVal, False)

        End If

        ' Factor 4 for this type. A Custom Made Slab charged 280 becomes 4 x 280 = 1120.
        If oWInfo.iPType = ProductTypes.PatioSgdMetalDoor Then

            fltCalcVal = 0.0!
            ' get the value
            fltCalcVal = fltCalcVal + CSng(4)
            fltTmpVal = fltCalcVal

            fltCalcVal *= oPMC.GetPriceModValue("Custom Door Height")
            ' set the price mod name
            oPMC.SetPriceModValue("Custom Door Height", fltCalcVal)

            ' track the operations used in the formula history
            Call AddPricingHistory("Custom Door Height", CSng(fltCalcVal), iUnit, -1, SubUnitTypes.Undefined, -1, "x", 8760, fltTmpVal, False)

        End If

    Next

    ' From here to the next loop, only unit 0's answers are read. Results go to m_CommonPriceMods,
    ' and the history entries use unit index -1.
    oWInfo = lWinInfos(0)
    oGaInfo = lGaInfos(0)
    oWsInfo = lWsInfos(0)

    ' Posts are excluded. This block and the next one split on whether iPConf is NoConfig, so at
    ' most one of them runs. Without a configuration, the key is the base product type with an
    ' empty sPC.
    If oWInfo.iPType <> ProductTypes.Post AndAlso oWInfo.iPConf = ProductConfigurations.NoConfig AndAlso oWInfo.DV1_CallHeightValue < -10 Then

            sBaseProdType = CStr(oWInfo.iBasePType)
            sPC = String.Empty
            sPCGroup = "Custom Height Post or Astragal"

            ' Looks up the charge in the "Custom Height Post or Astragal" group for the current
            ' price book. The value is stored as it comes back, with no fixed amount added.
            fltCalcVal = DataAccess.LookupPricingAttr(sPCGroup, "0", sBaseProdType, sPC, m_iPriceBookID)

            fltTmpVal = fltCalcVal

            m_CommonPriceMods.SetPriceModValue("Custom Height Astragal Or Post", fltCalcVal)

            AddPricingHistory("Custom Height Astragal Or Post", fltCalcVal, -1, -1, SubUnitTypes.Undefined, -1, "=", 8761, fltTmpVal, False)

    End If

    ' With a configuration, the key slots swap: the configuration goes in the base slot and the
    ' base product type goes in sPC. A separate table group is used.
    If oWInfo.iPType <> ProductTypes.Post AndAlso oWInfo.iPConf <> ProductConfigurations.NoConfig AndAlso oWInfo.DV1_CallHeightValue < -10 Then

            sBaseProdType = CStr(oWInfo.iPConf)
            sPC = CStr(oWInfo.iBasePType)
            sPCGroup = "Custom Height Post or Astragal w.Sidelite"

            fltCalcVal = DataAccess.LookupPricingAttr(sPCGroup, "0", sBaseProdType, sPC, m_iPriceBookID)

            fltTmpVal = fltCalcVal

            m_CommonPriceMods.SetPriceModValue("Custom Height Astragal Or Post", fltCalcVal)

            AddPricingHistory("Custom Height Astragal Or Post", fltCalcVal, -1, -1, SubUnitTypes.Undefined, -1, "=", 8762, fltTmpVal, False)

    End If

    ' Second per-unit pass: the custom slab width charge. Several blocks below write the same
    ' name, so the last matching block sets the value before the multipliers run.
    For iUnit As Integer = 0 To m_Common.Windows.Count - 1

        oPMC = m_lUnitPriceMods(iUnit)
        oWInfo = lWinInfos(iUnit)

        oGaInfo = lGaInfos(iUnit)

        For iWS As Integer = 0 To m_lWindowsetPriceMods.Count - 1
            If lWsInfos(iWS).windowSet.Windows.Contains(oWInfo.oWindow) Then
                oWsInfo = lWsInfos(iWS)
                Exit For
            End If
        Next

        ' Needs a call width below -1 and a visible free-width field. This block and the next test
        ' the same condition and split only on the full-panel flag: 86 when not full panel, 171
        ' when full panel.
        If oWInfo.DV6_CallWidthValue < -1 AndAlso IsVisible(oWInfo.D6_CallWidthFree) Then

            ' Evaluates IsUsingFullPanel at most once per unit and caches it on the WindowInfo.
            ' Clearing the not-set flag lets the checks at 199, 238 and 262 reuse the result
            ' instead of calling CustomCondition again.
            If oWInfo.CFNotSet_IsUsingFullPanel Then
                oWInfo.CF_IsUsingFullPanel = CustomCondition("IsUsingFullPanel", New CustomPricingConditionParam(oPMC, m_iPriceBookID))
                oWInfo.CFNotSet_IsUsingFullPanel = False
            End If

            If Not oWInfo.CF_IsUsingFullPanel Then

                fltCalcVal = 0.0!
                ' get the value
                fltCalcVal = fltCalcVal + CSng(86)
                fltTmpVal = fltCalcVal

                ' set the price mod name
                oPMC.SetPriceModValue("Custom Slab Width", fltCalcVal)

                ' track the operations used in the formula history
                Call AddPricingHistory("Custom Slab Width", CSng(fltCalcVal), iUnit, -1, SubUnitTypes.Undefined, -1, "=", 34942, fltTmpVal, False)

            End If

        End If

        ' Complement of the block above. A unit meeting the width test gets exactly one of 86 or
        ' 171 here.
        If oWInfo.DV6_CallWidthValue < -1 AndAlso IsVisible(oWInfo.D6_CallWidthFree) Then

            If oWInfo.CFNotSet_IsUsingFullPanel Then
                oWInfo.CF_IsUsingFullPanel = CustomCondition("IsUsingFullPanel", New CustomPricingConditionParam(oPMC, m_iPriceBookID))
                oWInfo.CFNotSet_IsUsingFullPanel = False
            End If

            ' Full-panel case: the width charge is 171 instead of 86.
            If oWInfo.CF_IsUsingFullPanel Then

                fltCalcVal = 0.0!
                ' get the value
                fltCalcVal = fltCalcVal + CSng(171)
                fltTmpVal = fltCalcVal

                ' set the price mod name
                oPMC.SetPriceModValue("Custom Slab Width", fltCalcVal)

                ' track the operations used in the formula history
                Call AddPricingHistory("Custom Slab Width", CSng(fltCalcVal), iUnit, -1, SubUnitTypes.Undefined, -1, "=", 34943, fltTmpVal, False)

            End If

        End If

        ' A custom sidelite width on a "Direct Set Sidelite" unit sets 86. If an earlier width
        ' block matched, this value replaces it.
        If oWInfo.DV7_SideliteCallWidthAnswer = "Custom" AndAlso oWInfo.QV9_UnitType_OperationVentingAnswer = "Direct Set Sidelite" Then

            fltCalcVal = 0.0!
            ' get the value
            fltCalcVal = fltCalcVal + CSng(86)
            fltTmpVal = fltCalcVal

            ' set the price mod name
            oPMC.SetPriceModValue("Custom Slab Width", fltCalcVal)

            ' track the operations used in the formula history
            Call AddPricingHistory("Custom Slab Width", CSng(fltCalcVal), iUnit, -1, SubUnitTypes.Undefined, -1, "=", 42233, fltTmpVal, False)

        End If

        ' Same 86 and 171 split as above, but for vinyl sidelites with a custom sidelite call
        ' width. It reuses the same cached full-panel flag.
        If oWInfo.iPType = ProductTypes.VinylSidelites AndAlso oWInfo.DV10_SideliteCallWidthValue < -1 AndAlso IsVisible(oWInfo.D10_SideliteCallWidthFree) Then

            If oWInfo.CFNotSet_IsUsingFullPanel Then
                oWInfo.CF_IsUsingFullPanel = CustomCondition("IsUsingFullPanel", New CustomPricingConditionParam(oPMC, m_iPriceBookID))
                oWInfo.CFNotSet_IsUsingFullPanel = False
            End If

            If Not oWInfo.CF_IsUsingFullPanel Then

                fltCalcVal = 0.0!
                ' get the value
                fltCalcVal = fltCalcVal + CSng(86)
                fltTmpVal = fltCalcVal

                ' set the price mod name
                oPMC.SetPriceModValue("Custom Slab Width", fltCalcVal)

                ' track the operations used in the formula history
                Call AddPricingHistory("Custom Slab Width", CSng(fltCalcVal), iUnit, -1, SubUnitTypes.Undefined, -1, "=", 34555, fltTmpVal, False)

            End If

        End If

        If oWInfo.iPType = ProductTypes.VinylSidelites AndAlso oWInfo.DV10_SideliteCallWidthValue < -1 AndAlso IsVisible(oWInfo.D10_SideliteCallWidthFree) Then

            If oWInfo.CFNotSet_IsUsingFullPanel Then
                oWInfo.CF_IsUsingFullPanel = CustomCondition("IsUsingFullPanel", New CustomPricingConditionParam(oPMC, m_iPriceBookID))
                oWInfo.CFNotSet_IsUsingFullPanel = False
            End If

            If oWInfo.CF_IsUsingFullPanel Then

                fltCalcVal = 0.0!
                ' get the value
                fltCalcVal = fltCalcVal + CSng(171)
                fltTmpVal = fltCalcVal

                ' set the price mod name
                oPMC.SetPriceModValue("Custom Slab Width", fltCalcVal)

                ' track the operations used in the formula history
                Call AddPricingHistory("Custom Slab Width", CSng(fltCalcVal), iUnit, -1, SubUnitTypes.Undefined, -1, "=", 35351, fltTmpVal, False)

            End If

        End If

        ' The threshold here is below 0, not below -1. A width of -0.5 skips the blocks above but
        ' still gets 280 here when either slab answer is "Custom Made Slab". It replaces any
        ' earlier width charge.
        If oWInfo.DV6_CallWidthValue < 0 AndAlso oWInfo.QV3_DoorPanel_CustomSlabMadeToOrderAnswer = "Custom Made Slab" OrElse oWInfo.DV6_CallWidthValue < 0 AndAlso oWInfo.QV5_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer = "Custom Made Slab" Then

            fltCalcVal = 0.0!
            ' get the value
            fltCalcVal = fltCalcVal + CSng(280)
            fltTmpVal = fltCalcVal

            ' set the price mod name
            oPMC.SetPriceModValue("Custom Slab Width", fltCalcVal)

            ' track the operations used in the formula history
            Call AddPricingHistory("Custom Slab Width", CSng(fltCalcVal), iUnit, -1, SubUnitTypes.Undefined, -1, "=", 56403, fltTmpVal, False)

        End If

        ' Sets the width charge to 0 under three alternatives. Because it runs after the 280
        ' block, a Custom Made Slab with both width and height below 0 ends with a width charge of
        ' 0, while the height charge from the first pass stays. The third alternative zeroes the
        ' charge for any visible vinyl sidelite option other than "Steel Sidelite", whatever the
        ' width.
        If oWInfo.DV6_CallWidthValue < 0 AndAlso oWInfo.DV1_CallHeightValue < 0 AndAlso oWInfo.QV3_DoorPanel_CustomSlabMadeToOrderAnswer = "Custom Made Slab" OrElse oWInfo.DV6_CallWidthValue < 0 AndAlso oWInfo.DV1_CallHeightValue < 0 AndAlso oWInfo.QV5_SidelitePanel_SideliteCustomSlabMadeToOrderAnswer = "Custom Made Slab" OrElse oWInfo.iPType = ProductTypes.VinylSidelites AndAlso oWInfo.QV11_UnitType_DirectSetSideliteOptionsAnswer <> "Steel Sidelite" AndAlso IsVisible(oWInfo.Q11_UnitType_DirectSetSideliteOptions) Then

            ' No amount is added, so the stored value and the logged operand are both 0.
            fltCalcVal = 0.0!
            ' get the value
            fltTmpVal = fltCalcVal

            ' set the price mod name
            oPMC.SetPriceModValue("Custom Slab Width", fltCalcVal)

            ' track the operations used in the formula history
            Call AddPricingHistory("Custom Slab Width", CSng(fltCalcVal), iUnit, -1, SubUnitTypes.Undefined, -1, "=", 56404, fltTmpVal, False)

        End If

        ' Same product-type factors as in the height pass, now applied to the width charge. A
        ' full-panel 171 on an FSDoor becomes 342. A width charge zeroed above stays 0.
        If oWInfo.iPType = ProductTypes.FSDoor OrElse oWInfo.iPType = ProductTypes.StormMetalDoor OrElse oWInfo.iPType = ProductTypes.StormWoodDoor Then

            fltCalcVal = 0.0!
            ' get the value
            fltCalcVal = fltCalcVal + CSng(2)
            fltTmpVal = fltCalcVal

            ' Reads the width charge set earlier in this pass for the same unit, so these blocks
            ' must stay after every width-setting block.
            fltCalcVal *= oPMC.GetPriceModValue("Custom Slab Width")
            ' set the price mod name
            oPMC.SetPriceModValue("Custom Slab Width", fltCalcVal)

            ' track the operations used in the formula history
            Call AddPricingHistory("Custom Slab Width", CSng(fltCalcVal), iUnit, -1, SubUnitTypes.Undefined, -1, "x", 56409, fltTmpVal, False)

        End If

        If oWInfo.iPType = ProductTypes.PatioSgdWoodDoor Then

            fltCalcVal = 0.0!
            ' get the value
            fltCalcVal = fltCalcVal + CSng(3)
            fltTmpVal = fltCalcVal

            fltCalcVal *= oPMC.GetPriceModValue("Custom Slab Width")
            ' set the price mod name
            oPMC.SetPriceModValue("Custom Slab Width", fltCalcVal)

            ' track the operations used in the formula history
            Call AddPricingHistory("Custom Slab Width", CSng(fltCalcVal), iUnit, -1, SubUnitTypes.Undefined, -1, "x", 56410, fltTmpVal, False)

        End If

        If oWInfo.iPType = ProductTypes.PatioSgdMetalDoor Then

            fltCalcVal = 0.0!
            ' get the value
            fltCalcVal = fltCalcVal + CSng(4)
            fltTmpVal = fltCalcVal

            fltCalcVal *= oPMC.GetPriceModValue("Custom Slab Width")
            ' set the price mod name
            oPMC.SetPriceModValue("Custom Slab Width", fltCalcVal)

            ' track the operations used in the formula history
            Call AddPricingHistory("Custom Slab Width", CSng(fltCalcVal), iUnit, -1, SubUnitTypes.Undefined, -1, "x", 56411, fltTmpVal, False)

        End If

    Next

    ' Back to whole-order charges, read from unit 0.
    oWInfo = lWinInfos(0)
    oGaInfo = lGaInfos(0)
    oWsInfo = lWsInfos(0)

    ' Five alternatives test case-insensitive substrings: "Semi", "Passive" or "SA" in the visible
    ' Q12 answer, and "Passive" or "Semi" in the visible Q9 answer. Any match gives a fixed 115
    ' astragal charge. The IsNullOrEmpty test comes first in each alternative, so IndexOf is never
    ' called on Nothing.
    If (Not String.IsNullOrEmpty(oWInfo.QV12_UnitType_ConfigurationOperationVentingAnswer) AndAlso oWInfo.QV12_UnitType_ConfigurationOperationVentingAnswer.IndexOf("Semi", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(oWInfo.Q12_UnitType_ConfigurationOperationVenting)) OrElse (Not String.IsNullOrEmpty(oWInfo.QV12_UnitType_ConfigurationOperationVentingAnswer) AndAlso oWInfo.QV12_UnitType_ConfigurationOperationVentingAnswer.IndexOf("Passive", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(oWInfo.Q12_UnitType_ConfigurationOperationVenting)) OrElse (Not String.IsNullOrEmpty(oWInfo.QV12_UnitType_ConfigurationOperationVentingAnswer) AndAlso oWInfo.QV12_UnitType_ConfigurationOperationVentingAnswer.IndexOf("SA", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(oWInfo.Q12_UnitType_ConfigurationOperationVenting)) OrElse (Not String.IsNullOrEmpty(oWInfo.QV9_UnitType_OperationVentingAnswer) AndAlso oWInfo.QV9_UnitType_OperationVentingAnswer.IndexOf("Passive", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(oWInfo.Q9_UnitType_OperationVenting)) OrElse (Not String.IsNullOrEmpty(oWInfo.QV9_UnitType_OperationVentingAnswer) AndAlso oWInfo.QV9_UnitType_OperationVentingAnswer.IndexOf("Semi", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(oWInfo.Q9_UnitType_OperationVenting)) Then

        fltCalcVal = 0.0!
        ' get the value
        fltCalcVal = fltCalcVal + CSng(115)
        fltTmpVal = fltCalcVal

        ' set the price mod name
        m_CommonPriceMods.SetPriceModValue("Astragal Charge", fltCalcVal)

        ' track the operations used in the formula history
        Call AddPricingHistory("Astragal Charge", CSng(fltCalcVal), -1, -1, SubUnitTypes.Undefined, -1, "=", 8896, fltTmpVal, False)

    End If

    ' An exact string match that includes the inch mark (the doubled quote inside the literal).
    ' This block and the next are mutually exclusive: 1 1/2" costs 29 and 1 5/8" costs 39.
    If oWInfo.QV14_Frame_FrameThicknessAnswer = "1 1/2""" Then

            fltCalcVal = 0.0!
            ' get the value
            fltCalcVal = fltCalcVal + CSng(29)
            fltTmpVal = fltCalcVal

            ' set the price mod name
            m_CommonPriceMods.SetPriceModValue("Frame Thickness", fltCalcVal)

            ' track the operations used in the formula history
            Call AddPricingHistory("Frame Thickness", CSng(fltCalcVal), -1, -1, SubUnitTypes.Undefined, -1, "=", 7083, fltTmpVal, False)

    End If

    If oWInfo.QV14_Frame_FrameThicknessAnswer = "1 5/8""" Then

            fltCalcVal = 0.0!
            ' get the value
            fltCalcVal = fltCalcVal + CSng(39)
            fltTmpVal = fltCalcVal

            ' set the price mod name
            m_CommonPriceMods.SetPriceModValue("Frame Thickness", fltCalcVal)

            ' track the operations used in the formula history
            Call AddPricingHistory("Frame Thickness", CSng(fltCalcVal), -1, -1, SubUnitTypes.Undefined, -1, "=", 56339, fltTmpVal, False)

    End If

    ' Only the exact answer "Yes" triggers the fixed 29 charge. It is stored once for the whole
    ' order.
    If oWInfo.QV15_Frame_PrepGrooveFrameforBrickAnswer = "Yes" Then

            fltCalcVal = 0.0!
            ' get the value
            fltCalcVal = fltCalcVal + CSng(29)
            fltTmpVal = fltCalcVal

            ' set the price mod name
            m_CommonPriceMods.SetPriceModValue("Frame Prep for Brick", fltCalcVal)

            ' track the operations used in the formula history
            Call AddPricingHistory("Frame Prep for Brick", CSng(fltCalcVal), -1, -1, SubUnitTypes.Undefined, -1, "=", 8755, fltTmpVal, False)

    End If

    ' Third per-unit pass: storm door frame prep is charged per unit, so each unit answering "Yes"
    ' gets its own 29.
    For iUnit As Integer = 0 To m_Common.Windows.Count - 1

        oPMC = m_lUnitPriceMods(iUnit)
        oWInfo = lWinInfos(iUnit)

        oGaInfo = lGaInfos(iUnit)

        For iWS As Integer = 0 To m_lWindowsetPriceMods.Count - 1
            If lWsInfos(iWS).windowSet.Windows.Contains(oWInfo.oWindow) Then
                oWsInfo = lWsInfos(iWS)
                Exit For
            End If
        Next

        If oWInfo.QV16_Frame_PrepFrameforStormDoorAnswer = "Yes" Then

            fltCalcVal = 0.0!
            ' get the value
            fltCalcVal = fltCalcVal + CSng(29)
            fltTmpVal = fltCalcVal

            ' set the price mod name
            oPMC.SetPriceModValue("Frame Prep for Storm Door", fltCalcVal)

            ' track the operations used in the formula history
            Call AddPricingHistory("Frame Prep for Storm Door", CSng(fltCalcVal), iUnit, -1, SubUnitTypes.Undefined, -1, "=", 8756, fltTmpVal, False)

        End If

    Next

    ' Whole-order again. This stretch covers capping, brickmould, moulding and swing from unit 0.
    oWInfo = lWinInfos(0)
    oGaInfo = lGaInfos(0)
    oWsInfo = lWsInfos(0)

    ' Two alternatives, both needing a non-post unit with "PVC Capped Inside". Either the jamb
    ' width is answered and visible, or the custom interior jamb extension width is at most 0. The
    ' key is the base product type and configuration.
    If oWInfo.iPType <> ProductTypes.Post AndAlso oWInfo.QV17_Frame_JambWidthAnswer <> "Unanswered" AndAlso IsVisible(oWInfo.Q17_Frame_JambWidth) AndAlso oWInfo.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" OrElse oWInfo.iPType <> ProductTypes.Post AndAlso oWInfo.QV19_Frame_CustomInteriorJambExtensionWidthFloatValue <= 0 AndAlso oWInfo.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" Then

            sBaseProdType = CStr(oWInfo.iBasePType)
            sPC = CStr(oWInfo.iPConf)
            sPCGroup = "InteriorCappingPVC"

            fltCalcVal = DataAccess.LookupPricingAttr(sPCGroup, "0", sBaseProdType, sPC, m_iPriceBookID)

            fltTmpVal = fltCalcVal

            m_CommonPriceMods.SetPriceModValue("Interior Capping", fltCalcVal)

            AddPricingHistory("Interior Capping", fltCalcVal, -1, -1, SubUnitTypes.Undefined, -1, "=", 8769, fltTmpVal, False)

    End If

    ' Needs a non-post unit with a visible brickmould answer that is neither "Unanswered" nor
    ' "None". The key joins the answer and the configuration with "||", giving
    ' "<answer>||<configuration>", with the base product type in sPC.
    If oWInfo.iPType <> ProductTypes.Post AndAlso oWInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso IsVisible(oWInfo.Q20_Frame_BrickmouldorNailFin) AndAlso oWInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso IsVisible(oWInfo.Q20_Frame_BrickmouldorNailFin) Then

            sBaseProdType = oWInfo.QV20_Frame_BrickmouldorNailFinAnswer & "||" & CStr(oWInfo.iPConf)
            sPC = CStr(oWInfo.iBasePType)
            sPCGroup = "Brickmould"

            fltCalcVal = DataAccess.LookupPricingAttr(sPCGroup, "0", sBaseProdType, sPC, m_iPriceBookID)

            fltTmpVal = fltCalcVal

            m_CommonPriceMods.SetPriceModValue("Brickmould or Nail Fin Price", fltCalcVal)

            AddPricingHistory("Brickmould or Nail Fin Price", fltCalcVal, -1, -1, SubUnitTypes.Undefined, -1, "=", 9297, fltTmpVal, False)

    End If

    ' Storm-door prep variants reuse the same Brickmould lookup and overwrite its price with a
    ' multiple. Their base-type and configuration combinations do not overlap, so at most one of
    ' the three applies. None of them checks that the brickmould answer is visible. Example: a
    ' table value of 40 becomes 60 here, 80 in the next block and 100 in the one after.
    If oWInfo.iPType <> ProductTypes.Post AndAlso oWInfo.iBasePType = ProductTypes.PatioSgdMetalFrame AndAlso oWInfo.iPConf = ProductConfigurations.OneInToRight AndAlso oWInfo.QV21_Frame_PrepBrickmouldforStormDoorAnswer = "Yes" AndAlso IsVisible(oWInfo.Q21_Frame_PrepBrickmouldforStormDoor) Then

            sBaseProdType = oWInfo.QV20_Frame_BrickmouldorNailFinAnswer & "||" & CStr(oWInfo.iPConf)
            sPC = CStr(oWInfo.iBasePType)
            sPCGroup = "Brickmould"

            fltCalcVal = DataAccess.LookupPricingAttr(sPCGroup, "0", sBaseProdType, sPC, m_iPriceBookID)

            ' fltTmpVal is taken after this multiply, so the history entry shows operator "=" with
            ' the already-scaled value.
            fltCalcVal *= CSng(1.5)

            fltTmpVal = fltCalcVal

            m_CommonPriceMods.SetPriceModValue("Brickmould or Nail Fin Price", fltCalcVal)

            AddPricingHistory("Brickmould or Nail Fin Price", fltCalcVal, -1, -1, SubUnitTypes.Undefined, -1, "=", 65740, fltTmpVal, False)

    End If

    ' Factor 2 applies to a metal frame with OneInToLeft, and to an FSDoor or StormMetalDoor base
    ' with OneInToRight.
    If oWInfo.iPType <> ProductTypes.Post AndAlso oWInfo.iBasePType = ProductTypes.PatioSgdMetalFrame AndAlso oWInfo.iPConf = ProductConfigurations.OneInToLeft AndAlso oWInfo.QV21_Frame_PrepBrickmouldforStormDoorAnswer = "Yes" AndAlso IsVisible(oWInfo.Q21_Frame_PrepBrickmouldforStormDoor) OrElse oWInfo.iPType <> ProductTypes.Post AndAlso oWInfo.iBasePType = ProductTypes.FSDoor AndAlso oWInfo.iPConf = ProductConfigurations.OneInToRight AndAlso oWInfo.QV21_Frame_PrepBrickmouldforStormDoorAnswer = "Yes" AndAlso IsVisible(oWInfo.Q21_Frame_PrepBrickmouldforStormDoor) OrElse oWInfo.iPType <> ProductTypes.Post AndAlso oWInfo.iBasePType = ProductTypes.StormMetalDoor AndAlso oWInfo.iPConf = ProductConfigurations.OneInToRight AndAlso oWInfo.QV21_Frame_PrepBrickmouldforStormDoorAnswer = "Yes" AndAlso IsVisible(oWInfo.Q21_Frame_PrepBrickmouldforStormDoor) Then

            sBaseProdType = oWInfo.QV20_Frame_BrickmouldorNailFinAnswer & "||" & CStr(oWInfo.iPConf)
            sPC = CStr(oWInfo.iBasePType)
            sPCGroup = "Brickmould"

            fltCalcVal = DataAccess.LookupPricingAttr(sPCGroup, "0", sBaseProdType, sPC, m_iPriceBookID)

            fltCalcVal *= CSng(2)

            fltTmpVal = fltCalcVal

            m_CommonPriceMods.SetPriceModValue("Brickmould or Nail Fin Price", fltCalcVal)

            AddPricingHistory("Brickmould or Nail Fin Price", fltCalcVal, -1, -1, SubUnitTypes.Undefined, -1, "=", 65741, fltTmpVal, False)

    End If

    ' Factor 2.5 applies to FSDoor or StormMetalDoor with OneInToLeft and to PatioSgdWoodDoor with
    ' OneInToRight. The PatioSgdMetalDoor alternative has no configuration test, so it matches any
    ' configuration.
    If oWInfo.iPType <> ProductTypes.Post AndAlso oWInfo.iBasePType = ProductTypes.FSDoor AndAlso oWInfo.iPConf = ProductConfigurations.OneInToLeft AndAlso oWInfo.QV21_Frame_PrepBrickmouldforStormDoorAnswer = "Yes" AndAlso IsVisible(oWInfo.Q21_Frame_PrepBrickmouldforStormDoor) OrElse oWInfo.iPType <> ProductTypes.Post AndAlso oWInfo.iBasePType = ProductTypes.StormMetalDoor AndAlso oWInfo.iPConf = ProductConfigurations.OneInToLeft AndAlso oWInfo.QV21_Frame_PrepBrickmouldforStormDoorAnswer = "Yes" AndAlso IsVisible(oWInfo.Q21_Frame_PrepBrickmouldforStormDoor) OrElse oWInfo.iPType <> ProductTypes.Post AndAlso oWInfo.iBasePType = ProductTypes.PatioSgdWoodDoor AndAlso oWInfo.iPConf = ProductConfigurations.OneInToRight AndAlso oWInfo.QV21_Frame_PrepBrickmouldforStormDoorAnswer = "Yes" AndAlso IsVisible(oWInfo.Q21_Frame_PrepBrickmouldforStormDoor) OrElse oWInfo.iPType <> ProductTypes.Post AndAlso oWInfo.iBasePType = ProductTypes.PatioSgdMetalDoor AndAlso oWInfo.QV21_Frame_PrepBrickmouldforStormDoorAnswer = "Yes" AndAlso IsVisible(oWInfo.Q21_Frame_PrepBrickmouldforStormDoor) Then

            sBaseProdType = oWInfo.QV20_Frame_BrickmouldorNailFinAnswer & "||" & CStr(oWInfo.iPConf)
            sPC = CStr(oWInfo.iBasePType)
            sPCGroup = "Brickmould"

            fltCalcVal = DataAccess.LookupPricingAttr(sPCGroup, "0", sBaseProdType, sPC, m_iPriceBookID)

            fltCalcVal *= CSng(2.5)

            fltTmpVal = fltCalcVal

            m_CommonPriceMods.SetPriceModValue("Brickmould or Nail Fin Price", fltCalcVal)

            AddPricingHistory("Brickmould or Nail Fin Price", fltCalcVal, -1, -1, SubUnitTypes.Undefined, -1, "=", 65860, fltTmpVal, False)

    End If

    ' Two moulding answers share one lookup. Without a configuration, the answer itself goes in
    ' sPC and the base product type is the base key.
    If oWInfo.iPConf = ProductConfigurations.NoConfig AndAlso oWInfo.QV22_Frame_PVCMultipurposemouldingAnswer = "PVC Multipurpose moulding" OrElse oWInfo.iPConf = ProductConfigurations.NoConfig AndAlso oWInfo.QV22_Frame_PVCMultipurposemouldingAnswer = "Two Steps PVC Installation moulding with WS guard" Then

            sBaseProdType = CStr(oWInfo.iBasePType)
            sPC = oWInfo.QV22_Frame_PVCMultipurposemouldingAnswer
            sPCGroup = "PVC Multipurpose Moulding"

            fltCalcVal = DataAccess.LookupPricingAttr(sPCGroup, "0", sBaseProdType, sPC, m_iPriceBookID)

            fltTmpVal = fltCalcVal

            m_CommonPriceMods.SetPriceModValue("PVC Multipurpose Moulding", fltCalcVal)

            AddPricingHistory("PVC Multipurpose Moulding", fltCalcVal, -1, -1, SubUnitTypes.Undefined, -1, "=", 14846, fltTmpVal, False)

    End If

    ' With a configuration, the base key becomes "<base type>||<answer>" with the configuration in
    ' sPC, looked up in the "w. Sidelite" group. This block and the one above split on iPConf, so
    ' only one runs.
    If oWInfo.iPConf <> ProductConfigurations.NoConfig AndAlso oWInfo.QV22_Frame_PVCMultipurposemouldingAnswer = "PVC Multipurpose moulding" OrElse oWInfo.iPConf <> ProductConfigurations.NoConfig AndAlso oWInfo.QV22_Frame_PVCMultipurposemouldingAnswer = "Two Steps PVC Installation moulding with WS guard" Then

            sBaseProdType = CStr(oWInfo.iBasePType) & "||" & oWInfo.QV22_Frame_PVCMultipurposemouldingAnswer
            sPC = CStr(oWInfo.iPConf)
            sPCGroup = "PVC Multipurpose Moulding w. Sidelite"

            fltCalcVal = DataAccess.LookupPricingAttr(sPCGroup, "0", sBaseProdType, sPC, m_iPriceBookID)

            fltTmpVal = fltCalcVal

            m_CommonPriceMods.SetPriceModValue("PVC Multipurpose Moulding", fltCalcVal)

            AddPricingHistory("PVC Multipurpose Moulding", fltCalcVal, -1, -1, SubUnitTypes.Undefined, -1, "=", 14847, fltTmpVal, False)

    End If

    ' Uses the same table groups as the moulding blocks, but the "No Multipurpose Moulding" answer
    ' is stored as "Capping Clip", not as a moulding charge.
    If oWInfo.iPConf = ProductConfigurations.NoConfig AndAlso oWInfo.QV22_Frame_PVCMultipurposemouldingAnswer = "No Multipurpose Moulding" Then

            sBaseProdType = CStr(oWInfo.iBasePType)
            sPC = oWInfo.QV22_Frame_PVCMultipurposemouldingAnswer
            sPCGroup = "PVC Multipurpose Moulding"

            fltCalcVal = DataAccess.LookupPricingAttr(sPCGroup, "0", sBaseProdType, sPC, m_iPriceBookID)

            fltTmpVal = fltCalcVal

            m_CommonPriceMods.SetPriceModValue("Capping Clip", fltCalcVal)

            AddPricingHistory("Capping Clip", fltCalcVal, -1, -1, SubUnitTypes.Undefined, -1, "=", 34869, fltTmpVal, False)

    End If

    ' Configured counterpart of the capping clip lookup, with the same key layout as the
    ' configured moulding block.
    If oWInfo.iPConf <> ProductConfigurations.NoConfig AndAlso oWInfo.QV22_Frame_PVCMultipurposemouldingAnswer = "No Multipurpose Moulding" Then

            sBaseProdType = CStr(oWInfo.iBasePType) & "||" & oWInfo.QV22_Frame_PVCMultipurposemouldingAnswer
            sPC = CStr(oWInfo.iPConf)
            sPCGroup = "PVC Multipurpose Moulding w. Sidelite"

            fltCalcVal = DataAccess.LookupPricingAttr(sPCGroup, "0", sBaseProdType, sPC, m_iPriceBookID)

            fltTmpVal = fltCalcVal

            m_CommonPriceMods.SetPriceModValue("Capping Clip", fltCalcVal)

            AddPricingHistory("Capping Clip", fltCalcVal, -1, -1, SubUnitTypes.Undefined, -1, "=", 34868, fltTmpVal, False)

    End If

    ' A fixed whole-order charge of 30 when the visible swing answer is exactly "Outswing".
    If oWInfo.QV23_UnitType_SwingOrientationAnswer = "Outswing" AndAlso IsVisible(oWInfo.Q23_UnitType_SwingOrientation) Then

        fltCalcVal = 0.0!
        ' get the value
        fltCalcVal = fltCalcVal + CSng(30)
        fltTmpVal = fltCalcVal

        ' set the price mod name
        m_CommonPriceMods.SetPriceModValue("Outswing Charge", fltCalcVal)

        ' track the operations used in the formula history
        Call AddPricingHistory("Outswing Charge", CSng(fltCalcVal), -1, -1, SubUnitTypes.Undefined, -1, "=", 24372, fltTmpVal, False)

    End If

    ' Fourth per-unit pass: the Polyflex strip charge.
    For iUnit As Integer = 0 To m_Common.Windows.Count - 1

        oPMC = m_lUnitPriceMods(iUnit)
        oWInfo = lWinInfos(iUnit)

        oGaInfo = lGaInfos(iUnit)

        For iWS As Integer = 0 To m_lWindowsetPriceMods.Count - 1
            If lWsInfos(iWS).windowSet.Windows.Contains(oWInfo.oWindow) Then
                oWsInfo = lWsInfos(iWS)
                Exit For
            End If
        Next

        ' Always runs, so every unit gets an explicit 0 entry and a history line before the
        ' conditional amounts below may replace it.
        If True Then

            fltCalcVal = 0.0!
            ' get the value
            fltTmpVal = fltCalcVal

            ' set the price mod name
            oPMC.SetPriceModValue("Polyflex Strip", fltCalcVal)

            ' track the operations used in the formula history
            Call AddPricingHistory("Polyflex Strip", CSng(fltCalcVal), iUnit, -1, SubUnitTypes.Undefined, -1, "=", 60925, fltTmpVal, False)

        End If

        ' Inswing units with a visible Polyflex strip get 12, unless they are vinyl sidelites. The
        ' next block gives vinyl sidelites 8 under the same answers, and the iPType test keeps the
        ' two exclusive.
        If oWInfo.iPType <> ProductTypes.VinylSidelites AndAlso oWInfo.QV23_UnitType_SwingOrientationAnswer = "Inswing" AndAlso IsVisible(oWInfo.Q23_UnitType_SwingOrientation) AndAlso oWInfo.QV24_Frame_PolyflexStripAnswer = "Polyflex Strip" AndAlso IsVisible(oWInfo.Q24_Frame_PolyflexStrip) Then

            fltCalcVal = 0.0!
            ' get the value
            fltCalcVal = fltCalcVal + CSng(12)
            fltTmpVal = fltCalcVal

            ' set the price mod name
            oPMC.SetPriceModValue("Polyflex Strip", fltCalcVal)

            ' track the operations used in the formula history
            Call AddPricingHistory("Polyflex Strip", CSng(fltCalcVal), iUnit, -1, SubUnitTypes.Undefined, -1, "=", 60923, fltTmpVal, False)

        End If

        If oWInfo.iPType = ProductTypes.VinylSidelites AndAlso oWInfo.QV23_UnitType_SwingOrientationAnswer = "Inswing" AndAlso IsVisible(oWInfo.Q23_UnitType_SwingOrientation) AndAlso oWInfo.QV24_Frame_PolyflexStripAnswer = "Polyflex Strip" AndAlso IsVisible(oWInfo.Q24_Frame_PolyflexStrip) Then

            fltCalcVal = 0.0!
            ' get the value
            fltCalcVal = fltCalcVal + CSng(8)
            fltTmpVal = fltCalcVal

            ' set the price mod name
            oPMC.SetPriceModValue("Polyflex Strip", fltCalcVal)

            ' track the operations used in the formula history
            Call AddPricingHistory("Polyflex Strip", CSng(fltCalcVal), iUnit, -1, SubUnitTypes.Undefined, -1, "=", 60924, fltTmpVal, False)

        End If

    Next

    ' Final whole-order section: exterior capping and wood exterior extension, all driven by unit
    ' 0 and the shared IsFrameExtended result.
    oWInfo = lWinInfos(0)
    oGaInfo = lGaInfos(0)
    oWsInfo = lWsInfos(0)

    ' First alternative for PVC exterior capping: a standard, answered jamb width with a visible
    ' "PVC" exterior material. It passes only if the frame is not extended.
    bConditionMet = oWInfo.iPType <> ProductTypes.Post AndAlso oWInfo.QV17_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)" AndAlso oWInfo.QV17_Frame_JambWidthAnswer <> "Unanswered" AndAlso oWInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC" AndAlso IsVisible(oWInfo.Q25_Frame_ExteriorFrameMaterial)
    If bConditionMet Then
        ' Evaluates IsFrameExtended at most once, against the common price mods, and caches it on
        ' wrapProps. Every later capping and extension check reuses it.
        If wrapProps.CFNotSet_IsFrameExtended Then
            wrapProps.CF_IsFrameExtended = CustomCondition("IsFrameExtended", New CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
            wrapProps.CFNotSet_IsFrameExtended = False
        End If
        bConditionMet = Not wrapProps.CF_IsFrameExtended
    End If
    ' Fallback alternative: a custom jamb with an exterior extension depth of at most 0. Its jamb
    ' test excludes anything the first alternative accepted, so a unit rejected above only because
    ' the frame is extended does not pass here.
    If Not bConditionMet Then
        bConditionMet = oWInfo.iPType <> ProductTypes.Post AndAlso oWInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso oWInfo.QV26_Frame_CustomExteriorJambExtensionDepthFloatValue <= 0 AndAlso oWInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC" AndAlso IsVisible(oWInfo.Q25_Frame_ExteriorFrameMaterial)
        If bConditionMet Then
            If wrapProps.CFNotSet_IsFrameExtended Then
                wrapProps.CF_IsFrameExtended = CustomCondition("IsFrameExtended", New CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
                wrapProps.CFNotSet_IsFrameExtended = False
            End If
            bConditionMet = Not wrapProps.CF_IsFrameExtended
        End If
    End If

    ' Charged only when one alternative passed with the frame not extended. The key is the base
    ' product type and configuration.
    If bConditionMet Then

            sBaseProdType = CStr(oWInfo.iBasePType)
            sPC = CStr(oWInfo.iPConf)
            sPCGroup = "Ext Capping - PVC"

            fltCalcVal = DataAccess.LookupPricingAttr(sPCGroup, "0", sBaseProdType, sPC, m_iPriceBookID)

            fltTmpVal = fltCalcVal

            m_CommonPriceMods.SetPriceModValue("PVC Exterior Capping", fltCalcVal)

            AddPricingHistory("PVC Exterior Capping", fltCalcVal, -1, -1, SubUnitTypes.Undefined, -1, "=", 66095, fltTmpVal, False)

    End If

    ' The same staged test as the PVC capping, but for "Aluminum Capped Outside", and it feeds a
    ' different table group and price mod name.
    bConditionMet = oWInfo.iPType <> ProductTypes.Post AndAlso oWInfo.QV17_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)" AndAlso oWInfo.QV17_Frame_JambWidthAnswer <> "Unanswered" AndAlso oWInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside" AndAlso IsVisible(oWInfo.Q25_Frame_ExteriorFrameMaterial)
    If bConditionMet Then
        If wrapProps.CFNotSet_IsFrameExtended Then
            wrapProps.CF_IsFrameExtended = CustomCondition("IsFrameExtended", New CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
            wrapProps.CFNotSet_IsFrameExtended = False
        End If
        bConditionMet = Not wrapProps.CF_IsFrameExtended
    End If
    If Not bConditionMet Then
        bConditionMet = oWInfo.iPType <> ProductTypes.Post AndAlso oWInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso oWInfo.QV26_Frame_CustomExteriorJambExtensionDepthFloatValue <= 0 AndAlso oWInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside" AndAlso IsVisible(oWInfo.Q25_Frame_ExteriorFrameMaterial)
        If bConditionMet Then
            If wrapProps.CFNotSet_IsFrameExtended Then
                wrapProps.CF_IsFrameExtended = CustomCondition("IsFrameExtended", New CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
                wrapProps.CFNotSet_IsFrameExtended = False
            End If
            bConditionMet = Not wrapProps.CF_IsFrameExtended
        End If
    End If

    ' The value comes from the "Ext Capping - White ALUM" group, using the same key layout as the
    ' PVC capping.
    If bConditionMet Then

            sBaseProdType = CStr(oWInfo.iBasePType)
            sPC = CStr(oWInfo.iPConf)
            sPCGroup = "Ext Capping - White ALUM"

            fltCalcVal = DataAccess.LookupPricingAttr(sPCGroup, "0", sBaseProdType, sPC, m_iPriceBookID)

            fltTmpVal = fltCalcVal

            m_CommonPriceMods.SetPriceModValue("Aluminum Exterior Capping", fltCalcVal)

            AddPricingHistory("Aluminum Exterior Capping", fltCalcVal, -1, -1, SubUnitTypes.Undefined, -1, "=", 66096, fltTmpVal, False)

    End If

    ' Wood extension for units with no configuration, with three alternatives tried in order. Each
    ' alternative rejects a product type string containing "sliding" in any case, and an empty or
    ' missing type string counts as not sliding. The first alternative needs a custom jamb with an
    ' overall width of at most 9.25 extended fully to the exterior.
    bConditionMet = oWInfo.iPConf = ProductConfigurations.NoConfig AndAlso (String.IsNullOrEmpty(oWInfo.sPType) OrElse oWInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso oWInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso oWInfo.QV27_Frame_CustomJambOverallWidthFloatValue <= 9.25F AndAlso oWInfo.QV28_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior" AndAlso oWInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
    If Not bConditionMet Then
        ' Second alternative: an exterior extension depth of at most 2 with Wood. Unlike the
        ' capping checks, this one requires the frame to be extended.
        bConditionMet = oWInfo.iPConf = ProductConfigurations.NoConfig AndAlso (String.IsNullOrEmpty(oWInfo.sPType) OrElse oWInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso oWInfo.QV26_Frame_CustomExteriorJambExtensionDepthFloatValue <= 2 AndAlso oWInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
        If bConditionMet Then
            If wrapProps.CFNotSet_IsFrameExtended Then
                wrapProps.CF_IsFrameExtended = CustomCondition("IsFrameExtended", New CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
                wrapProps.CFNotSet_IsFrameExtended = False
            End If
            ' Not negated here. A depth of 1.5 passes only if IsFrameExtended returned True.
            bConditionMet = wrapProps.CF_IsFrameExtended
        End If
    End If
    If Not bConditionMet Then
        ' Third alternative: a custom jamb with a "Custom" width answer and a depth above 2, with
        ' no custom condition. A depth of 3 passes here even when the second alternative's
        ' threshold rejects it.
        bConditionMet = oWInfo.iPConf = ProductConfigurations.NoConfig AndAlso (String.IsNullOrEmpty(oWInfo.sPType) OrElse oWInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso oWInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso oWInfo.QV28_Frame_CustomExteriorJambExtensionWidthAnswer = "Custom" AndAlso oWInfo.QV26_Frame_CustomExteriorJambExtensionDepthFloatValue > 2 AndAlso oWInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
    End If

    ' The key is the base product type alone, with an empty sPC, in the "Ext Extension - Wood half
    ' to 2" group.
    If bConditionMet Then

            sBaseProdType = CStr(oWInfo.iBasePType)
            sPC = String.Empty
            sPCGroup = "Ext Extension - Wood half to 2"

            fltCalcVal = DataAccess.LookupPricingAttr(sPCGroup, "0", sBaseProdType, sPC, m_iPriceBookID)

            fltTmpVal = fltCalcVal

            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", fltCalcVal)

            AddPricingHistory("Exterior Frame Extension", fltCalcVal, -1, -1, SubUnitTypes.Undefined, -1, "=", 34753, fltTmpVal, False)

    End If

    ' Configured counterpart of the wood extension test. It has the same three alternatives in the
    ' same order, but requires a configuration.
    bConditionMet = oWInfo.iPConf <> ProductConfigurations.NoConfig AndAlso (String.IsNullOrEmpty(oWInfo.sPType) OrElse oWInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso oWInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso oWInfo.QV27_Frame_CustomJambOverallWidthFloatValue <= 9.25F AndAlso oWInfo.QV28_Frame_CustomExteriorJambExtensionWidthAnswer = "Extend all to the exterior" AndAlso oWInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
    If Not bConditionMet Then
        bConditionMet = oWInfo.iPConf <> ProductConfigurations.NoConfig AndAlso (String.IsNullOrEmpty(oWInfo.sPType) OrElse oWInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso oWInfo.QV26_Frame_CustomExteriorJambExtensionDepthFloatValue <= 2 AndAlso oWInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
        If bConditionMet Then
            If wrapProps.CFNotSet_IsFrameExtended Then
                wrapProps.CF_IsFrameExtended = CustomCondition("IsFrameExtended", New CustomPricingConditionParam(m_CommonPriceMods, m_iPriceBookID))
                wrapProps.CFNotSet_IsFrameExtended = False
            End If
            ' As in the unconfigured chain, the depth alternative needs the frame to be extended,
            ' not the reverse.
            bConditionMet = wrapProps.CF_IsFrameExtended
        End If
    End If
    If Not bConditionMet Then
        bConditionMet = oWInfo.iPConf <> ProductConfigurations.NoConfig AndAlso (String.IsNullOrEmpty(oWInfo.sPType) OrElse oWInfo.sPType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso oWInfo.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso oWInfo.QV28_Frame_CustomExteriorJambExtensionWidthAnswer = "Custom" AndAlso oWInfo.QV26_Frame_CustomExteriorJambExtensionDepthFloatValue > 2 AndAlso oWInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
    End If

    ' This writes the same "Exterior Frame Extension" name as the unconfigured block. The two
    ' chains split on iPConf, so only one can match.
    If bConditionMet Then

            sBaseProdType = CStr(oWInfo.iPConf)
            sPC = CStr(oWInfo.iBasePType)
            ' The group name ends in a space, and that space is part of the lookup key as written.
            ' The configuration goes in the base slot and the base product type goes in sPC.
            sPCGroup = "Ext Extension - Wood w.Sidelite under "

            fltCalcVal = DataAccess.LookupPricingAttr(sPCGroup, "0", sBaseProdType, sPC, m_iPriceBookID)

            fltTmpVal = fltCalcVal

            m_CommonPriceMods.SetPriceModValue("Exterior Frame Extension", fltCalcVal)

            AddPricingHistory("Exterior Frame Extension", fltCalcVal, -1, -1, SubUnitTypes.Undefined, -1, "=", 34839, fltTmpVal, False)

    End If

End Sub

End Class
