' Works out the "Base Price" mod for double and triple door units through a tree of small
' routines, each testing one configuration answer and calling the next. A triple-door entry
' routine branches on the operating-panel answer and then on jamb depth. The end routines pick one
' of two width-keyed tables by frame height, store the looked-up price and log a pricing-history
' entry. Several of them then resolve client-group conditions, caching each result on winProps so
' it is computed at most once per window. If any group matches, they call a twin routine that
' repeats the lookup against client-specific tables.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Prices a double-door unit: picks a width-keyed table by frame height and records the result.
    ''' It then resolves the client-group conditions and, if any holds, hands on to
    ''' GeneratePriceMods_PB7_R88882 for the client-specific price.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R88576(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps _
As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' sngBasePrice is reused. It first holds the width used as the lookup key, then the
        ' looked-up price, and that price is what AddPricingHistory gets as its second-to-last
        ' argument.
        Dim sngBasePrice, sngModValue As Single
        ' The two height tests are complements, so at most one branch runs: a height of 81.5 takes
        ' this branch and 81.6 takes the next. A NaN height fails both comparisons, which would
        ' leave no base price set here.
        If winProps.DV24_FrameHeightValue <= 81.5 Then
            sngBasePrice = winpmc.ContainingUnit.Width
            ' Only the width varies between lookups; the other key is fixed at "0" and 0.0F, and
            ' the price book comes from m_iPriceBookID on the shared instance.
            sngModValue = DataAccess.LookupPricingDim("2023 REN Double Doors Base Price 7 610", "0", sngBasePrice, 0.0F, Nothing, m_iPriceBookID)

            sngBasePrice = sngModValue
            winPMC.SetPriceModValue("Base Price", sngModValue)
            ' Each branch passes its own fixed number to the history, so the log shows which table
            ' produced the price.
            AddPricingHistory("Base Price", sngModValue, iUnit,  - 1, -1, - 1, "=", 88570, sngBasePrice, False)
        End If
        If winProps.DV24_FrameHeightValue > 81.5 Then
            sngBasePrice = winpmc.ContainingUnit.Width
            sngModValue = DataAccess.LookupPricingDim("2023 REN Double Doors Base Price 7 80", "0", sngBasePrice, 0.0F, Nothing, m_iPriceBookID)

            sngBasePrice = sngModValue
            winPMC.SetPriceModValue("Base Price", sngModValue)
            AddPricingHistory("Base Price", sngModValue, iUnit,  - 1, -1, - 1, "=", 88569, sngBasePrice, False)
        End If
        ' CFNotSet marks a condition not yet evaluated for this window. After the first
        ' CustomCondition call the result is kept in the CF flag, so later routines given the same
        ' winProps reuse it instead of calling again.
        If winProps.CFNotSet_IsClientGroupRONA Then
            winProps.CF_IsClientGroupRONA = CustomCondition("IsClientGroupRONA", New CustomPricingConditionParam(winpmc, m_iPriceBookID))
            winProps.CFNotSet_IsClientGroupRONA = False
        End If
        ' Groups are resolved in a fixed order, and each later condition is evaluated only while
        ' every earlier one is false. Once one group matches, the later flags stay unevaluated,
        ' and the OrElse test below never reads them because it stops at the first true flag.
        If Not winProps.CF_IsClientGroupRONA Then
            If winProps.CFNotSet_IsClientGroupCOUPA Then
                winProps.CF_IsClientGroupCOUPA = CustomCondition("IsClientGroupCOUPA", New CustomPricingConditionParam(winpmc, m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupCOUPA = False
            End If
        End If
        If Not winProps.CF_IsClientGroupRONA AndAlso Not winProps.CF_IsClientGroupCOUPA Then
            If winProps.CFNotSet_IsClientGroupLOWES Then
                winProps.CF_IsClientGroupLOWES = CustomCondition("IsClientGroupLOWES", New CustomPricingConditionParam(winpmc, m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupLOWES = False
            End If
        End If
        If Not winProps.CF_IsClientGroupRONA AndAlso Not winProps.CF_IsClientGroupCOUPA AndAlso Not winProps.CF_IsClientGroupLOWES Then
            If winProps.CFNotSet_IsClientGroupRONAI Then
                winProps.CF_IsClientGroupRONAI = CustomCondition("IsClientGroupRONA-I", New CustomPricingConditionParam(winpmc, m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupRONAI = False
            End If
        End If
        ' A match with any one group sends pricing to the client-specific routine. That routine
        ' sets "Base Price" again and adds a second history entry after the standard one written
        ' above.
        If winProps.CF_IsClientGroupRONA OrElse winProps.CF_IsClientGroupCOUPA OrElse winProps.CF_IsClientGroupLOWES OrElse winProps.CF_IsClientGroupRONAI Then
            GeneratePriceMods_PB7_R88882(wsProps, winProps, gaProps, winpmc, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Client-specific counterpart of GeneratePriceMods_PB7_R88576: the same height split and width
    ''' lookup against client tables, with no further conditions. It runs only after the standard
    ''' price has been set.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R88882(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps _
As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim sngBasePrice, sngModValue As Single
        ' As in the caller, a height of 81.5 or less uses the first table and anything above it
        ' uses the second.
        If winProps.DV24_FrameHeightValue <= 81.5 Then
            sngBasePrice = winpmc.ContainingUnit.Width
            sngModValue = DataAccess.LookupPricingDim("2023 RENRONA Double Doors Base Price 7 610", "0", sngBasePrice, 0.0F, Nothing, m_iPriceBookID)

            sngBasePrice = sngModValue
            ' Writes the same "Base Price" key the caller already set; SetPriceModValue decides
            ' which value remains.
            winPMC.SetPriceModValue("Base Price", sngModValue)
            ' The history keeps both entries, the standard one and this one, each with its own
            ' fixed number.
            AddPricingHistory("Base Price", sngModValue, iUnit,  - 1, -1, - 1, "=", 88883, sngBasePrice, False)
        End If
        If winProps.DV24_FrameHeightValue > 81.5 Then
            sngBasePrice = winpmc.ContainingUnit.Width
            sngModValue = DataAccess.LookupPricingDim("2023 RENRONA Double Doors Base Price 7 80", "0", sngBasePrice, 0.0F, Nothing, m_iPriceBookID)

            sngBasePrice = sngModValue
            winPMC.SetPriceModValue("Base Price", sngModValue)
            AddPricingHistory("Base Price", sngModValue, iUnit,  - 1, -1, - 1, "=", 88884, sngBasePrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Entry point for the triple-door routines. It routes on the operating-panel answer either to
    ''' the center-operating chain or to the other chain.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R88561(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps _
As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' This test is the exact negation of the next one, so exactly one of the two calls is
        ' made. Any answer other than the three center-operating strings, including an empty one,
        ' goes to GeneratePriceMods_PB7_R88580.
        If Not (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating") AndAlso Not (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = _
"Center Panel Operating Right") AndAlso Not (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") Then
            GeneratePriceMods_PB7_R88580(wsProps, winProps, gaProps, winpmc, iUnit)
        End If
        ' The answer must match one of these three strings exactly as written for the
        ' center-operating chain to run.
        If winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating" OrElse winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = _
"Center Panel Operating Left" OrElse winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" Then
            GeneratePriceMods_PB7_R88584(wsProps, winProps, gaProps, winpmc, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Chooses the jamb-depth routine for layouts that are not center-operating.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R88580(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps _
As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Each depth routine takes two answers. The doubled quote inside each literal is one quote
        ' character, so the stored answer ends with an inch mark. An answer in neither pair calls
        ' nothing, and no base price is set on this path.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            GeneratePriceMods_PB7_R88577(wsProps, winProps, gaProps, winpmc, iUnit)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            GeneratePriceMods_PB7_R88587(wsProps, winProps, gaProps, winpmc, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Prices the triple-door layout for the first depth pair, then resolves the client groups and
    ''' may hand on to GeneratePriceMods_PB7_R88885.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R88577(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps _
As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim sngBasePrice, sngModValue As Single
        ' The same complementary split as elsewhere: a frame height of 80 uses the first table, 90
        ' the second.
        If winProps.DV24_FrameHeightValue <= 81.5 Then
            sngBasePrice = winpmc.ContainingUnit.Width
            sngModValue = DataAccess.LookupPricingDim("2023 REN Triple Door Base Price XOX 5 610", "0", sngBasePrice, 0.0F, Nothing, m_iPriceBookID)

            sngBasePrice = sngModValue
            winPMC.SetPriceModValue("Base Price", sngModValue)
            AddPricingHistory("Base Price", sngModValue, iUnit,  - 1, -1, - 1, "=", 88579, sngBasePrice, False)
        End If
        If winProps.DV24_FrameHeightValue > 81.5 Then
            sngBasePrice = winpmc.ContainingUnit.Width
            sngModValue = DataAccess.LookupPricingDim("2023 REN Triple Door Base Price XOX 5 80", "0", sngBasePrice, 0.0F, Nothing, m_iPriceBookID)

            sngBasePrice = sngModValue
            winPMC.SetPriceModValue("Base Price", sngModValue)
            ' The value logged here is the looked-up price, not the width, because sngBasePrice
            ' was reassigned two lines above.
            AddPricingHistory("Base Price", sngModValue, iUnit,  - 1, -1, - 1, "=", 88562, sngBasePrice, False)
        End If
        ' The standard price is written before any condition is evaluated. If an earlier routine
        ' already resolved this window's groups, these blocks make no CustomCondition calls and
        ' reuse the cached flags.
        If winProps.CFNotSet_IsClientGroupRONA Then
            winProps.CF_IsClientGroupRONA = CustomCondition("IsClientGroupRONA", New CustomPricingConditionParam(winpmc, m_iPriceBookID))
            winProps.CFNotSet_IsClientGroupRONA = False
        End If
        If Not winProps.CF_IsClientGroupRONA Then
            If winProps.CFNotSet_IsClientGroupCOUPA Then
                winProps.CF_IsClientGroupCOUPA = CustomCondition("IsClientGroupCOUPA", New CustomPricingConditionParam(winpmc, m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupCOUPA = False
            End If
        End If
        If Not winProps.CF_IsClientGroupRONA AndAlso Not winProps.CF_IsClientGroupCOUPA Then
            If winProps.CFNotSet_IsClientGroupLOWES Then
                winProps.CF_IsClientGroupLOWES = CustomCondition("IsClientGroupLOWES", New CustomPricingConditionParam(winpmc, m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupLOWES = False
            End If
        End If
        If Not winProps.CF_IsClientGroupRONA AndAlso Not winProps.CF_IsClientGroupCOUPA AndAlso Not winProps.CF_IsClientGroupLOWES Then
            If winProps.CFNotSet_IsClientGroupRONAI Then
                winProps.CF_IsClientGroupRONAI = CustomCondition("IsClientGroupRONA-I", New CustomPricingConditionParam(winpmc, m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupRONAI = False
            End If
        End If
        ' The hand-off depends only on the cached flags, so a window matched to a client group
        ' gets the client price whatever its height or width.
        If winProps.CF_IsClientGroupRONA OrElse winProps.CF_IsClientGroupCOUPA OrElse winProps.CF_IsClientGroupLOWES OrElse winProps.CF_IsClientGroupRONAI Then
            GeneratePriceMods_PB7_R88885(wsProps, winProps, gaProps, winpmc, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Client-specific counterpart of GeneratePriceMods_PB7_R88577's lookup. It runs only after
    ''' that routine has recorded its own price.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R88885(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps _
As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim sngBasePrice, sngModValue As Single
        ' A height of exactly 81.5 stays in this branch and anything larger goes to the next,
        ' matching the split in the caller.
        If winProps.DV24_FrameHeightValue <= 81.5 Then
            sngBasePrice = winpmc.ContainingUnit.Width
            sngModValue = DataAccess.LookupPricingDim("2023 RENRONA Triple Door Base Price XOX 5 610", "0", sngBasePrice, 0.0F, Nothing, m_iPriceBookID)

            sngBasePrice = sngModValue
            winPMC.SetPriceModValue("Base Price", sngModValue)
            AddPricingHistory("Base Price", sngModValue, iUnit,  - 1, -1, - 1, "=", 88886, sngBasePrice, False)
        End If
        If winProps.DV24_FrameHeightValue > 81.5 Then
            sngBasePrice = winpmc.ContainingUnit.Width
            sngModValue = DataAccess.LookupPricingDim("2023 RENRONA Triple Door Base Price XOX 5 80", "0", sngBasePrice, 0.0F, Nothing, m_iPriceBookID)

            sngBasePrice = sngModValue
            winPMC.SetPriceModValue("Base Price", sngModValue)
            ' Adds a second history entry on top of the standard one from
            ' GeneratePriceMods_PB7_R88577.
            AddPricingHistory("Base Price", sngModValue, iUnit,  - 1, -1, - 1, "=", 88887, sngBasePrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Prices the same layout as GeneratePriceMods_PB7_R88577 for the second depth pair, with its
    ''' own tables, and follows the same client-group hand-off to GeneratePriceMods_PB7_R88888.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R88587(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps _
As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim sngBasePrice, sngModValue As Single
        If winProps.DV24_FrameHeightValue <= 81.5 Then
            sngBasePrice = winpmc.ContainingUnit.Width
            sngModValue = DataAccess.LookupPricingDim("2023 REN Triple Door Base Price XOX 7 610", "0", sngBasePrice, 0.0F, Nothing, m_iPriceBookID)

            sngBasePrice = sngModValue
            winPMC.SetPriceModValue("Base Price", sngModValue)
            ' The two history numbers in this routine differ from those of the first-depth
            ' routine, so the log tells the depth tables apart.
            AddPricingHistory("Base Price", sngModValue, iUnit,  - 1, -1, - 1, "=", 88586, sngBasePrice, False)
        End If
        If winProps.DV24_FrameHeightValue > 81.5 Then
            sngBasePrice = winpmc.ContainingUnit.Width
            sngModValue = DataAccess.LookupPricingDim("2023 REN Triple Door Base Price XOX 7 80", "0", sngBasePrice, 0.0F, Nothing, m_iPriceBookID)

            sngBasePrice = sngModValue
            winPMC.SetPriceModValue("Base Price", sngModValue)
            AddPricingHistory("Base Price", sngModValue, iUnit,  - 1, -1, - 1, "=", 88585, sngBasePrice, False)
        End If
        ' The client-group flags shared through winProps are the same ones the double-door
        ' routines use, so whichever routine runs first for a window makes the CustomCondition
        ' calls.
        If winProps.CFNotSet_IsClientGroupRONA Then
            winProps.CF_IsClientGroupRONA = CustomCondition("IsClientGroupRONA", New CustomPricingConditionParam(winpmc, m_iPriceBookID))
            winProps.CFNotSet_IsClientGroupRONA = False
        End If
        If Not winProps.CF_IsClientGroupRONA Then
            If winProps.CFNotSet_IsClientGroupCOUPA Then
                winProps.CF_IsClientGroupCOUPA = CustomCondition("IsClientGroupCOUPA", New CustomPricingConditionParam(winpmc, m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupCOUPA = False
            End If
        End If
        If Not winProps.CF_IsClientGroupRONA AndAlso Not winProps.CF_IsClientGroupCOUPA Then
            If winProps.CFNotSet_IsClientGroupLOWES Then
                winProps.CF_IsClientGroupLOWES = CustomCondition("IsClientGroupLOWES", New CustomPricingConditionParam(winpmc, m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupLOWES = False
            End If
        End If
        If Not winProps.CF_IsClientGroupRONA AndAlso Not winProps.CF_IsClientGroupCOUPA AndAlso Not winProps.CF_IsClientGroupLOWES Then
            If winProps.CFNotSet_IsClientGroupRONAI Then
                winProps.CF_IsClientGroupRONAI = CustomCondition("IsClientGroupRONA-I", New CustomPricingConditionParam(winpmc, m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupRONAI = False
            End If
        End If
        If winProps.CF_IsClientGroupRONA OrElse winProps.CF_IsClientGroupCOUPA OrElse winProps.CF_IsClientGroupLOWES OrElse winProps.CF_IsClientGroupRONAI Then
            GeneratePriceMods_PB7_R88888(wsProps, winProps, gaProps, winpmc, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Client-specific counterpart of GeneratePriceMods_PB7_R88587, called only when one of the
    ''' cached client-group flags is true.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R88888(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps _
As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim sngBasePrice, sngModValue As Single
        If winProps.DV24_FrameHeightValue <= 81.5 Then
            sngBasePrice = winpmc.ContainingUnit.Width
            sngModValue = DataAccess.LookupPricingDim("2023 RENRONA Triple Door Base Price XOX 7 610", "0", sngBasePrice, 0.0F, Nothing, m_iPriceBookID)

            sngBasePrice = sngModValue
            winPMC.SetPriceModValue("Base Price", sngModValue)
            ' Logged after the standard entry for the same unit, so the history shows both prices
            ' in call order.
            AddPricingHistory("Base Price", sngModValue, iUnit,  - 1, -1, - 1, "=", 88889, sngBasePrice, False)
        End If
        If winProps.DV24_FrameHeightValue > 81.5 Then
            sngBasePrice = winpmc.ContainingUnit.Width
            sngModValue = DataAccess.LookupPricingDim("2023 RENRONA Triple Door Base Price XOX 7 80", "0", sngBasePrice, 0.0F, Nothing, m_iPriceBookID)

            sngBasePrice = sngModValue
            winPMC.SetPriceModValue("Base Price", sngModValue)
            AddPricingHistory("Base Price", sngModValue, iUnit,  - 1, -1, - 1, "=", 88890, sngBasePrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Chooses the jamb-depth routine for the center-operating layouts. It uses the same two depth
    ''' pairs as GeneratePriceMods_PB7_R88580 but calls a different routine for each pair.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R88584(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps _
As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' As in GeneratePriceMods_PB7_R88580, an answer in neither pair calls nothing, and no base
        ' price is set on this path.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            GeneratePriceMods_PB7_R88675(wsProps, winProps, gaProps, winpmc, iUnit)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            GeneratePriceMods_PB7_R88674(wsProps, winProps, gaProps, winpmc, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Prices the center-operating triple-door layout for the first depth pair, then resolves the
    ''' client groups and may hand on to GeneratePriceMods_PB7_R88891.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R88675(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps _
As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim sngBasePrice, sngModValue As Single
        ' Same height split as the other end routines, but with the center-operating layout's own
        ' pair of tables.
        If winProps.DV24_FrameHeightValue <= 81.5 Then
            sngBasePrice = winpmc.ContainingUnit.Width
            sngModValue = DataAccess.LookupPricingDim("2023 REN Triple Door Base Price OXO 5 610", "0", sngBasePrice, 0.0F, Nothing, m_iPriceBookID)

            sngBasePrice = sngModValue
            winPMC.SetPriceModValue("Base Price", sngModValue)
            AddPricingHistory("Base Price", sngModValue, iUnit,  - 1, -1, - 1, "=", 88578, sngBasePrice, False)
        End If
        If winProps.DV24_FrameHeightValue > 81.5 Then
            sngBasePrice = winpmc.ContainingUnit.Width
            sngModValue = DataAccess.LookupPricingDim("2023 REN Triple Door Base Price OXO 5 80", "0", sngBasePrice, 0.0F, Nothing, m_iPriceBookID)

            sngBasePrice = sngModValue
            winPMC.SetPriceModValue("Base Price", sngModValue)
            AddPricingHistory("Base Price", sngModValue, iUnit,  - 1, -1, - 1, "=", 88563, sngBasePrice, False)
        End If
        ' Group flags are only computed, never reset, here. A window whose flags were resolved
        ' earlier keeps those results even if its conditions would now evaluate differently.
        If winProps.CFNotSet_IsClientGroupRONA Then
            winProps.CF_IsClientGroupRONA = CustomCondition("IsClientGroupRONA", New CustomPricingConditionParam(winpmc, m_iPriceBookID))
            winProps.CFNotSet_IsClientGroupRONA = False
        End If
        If Not winProps.CF_IsClientGroupRONA Then
            If winProps.CFNotSet_IsClientGroupCOUPA Then
                winProps.CF_IsClientGroupCOUPA = CustomCondition("IsClientGroupCOUPA", New CustomPricingConditionParam(winpmc, m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupCOUPA = False
            End If
        End If
        If Not winProps.CF_IsClientGroupRONA AndAlso Not winProps.CF_IsClientGroupCOUPA Then
            If winProps.CFNotSet_IsClientGroupLOWES Then
                winProps.CF_IsClientGroupLOWES = CustomCondition("IsClientGroupLOWES", New CustomPricingConditionParam(winpmc, m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupLOWES = False
            End If
        End If
        ' This last group is checked only when the three earlier flags are all false.
        If Not winProps.CF_IsClientGroupRONA AndAlso Not winProps.CF_IsClientGroupCOUPA AndAlso Not winProps.CF_IsClientGroupLOWES Then
            If winProps.CFNotSet_IsClientGroupRONAI Then
                winProps.CF_IsClientGroupRONAI = CustomCondition("IsClientGroupRONA-I", New CustomPricingConditionParam(winpmc, m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupRONAI = False
            End If
        End If
        ' Any one true flag is enough; the client routine makes no further condition checks.
        If winProps.CF_IsClientGroupRONA OrElse winProps.CF_IsClientGroupCOUPA OrElse winProps.CF_IsClientGroupLOWES OrElse winProps.CF_IsClientGroupRONAI Then
            GeneratePriceMods_PB7_R88891(wsProps, winProps, gaProps, winpmc, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Client-specific counterpart of GeneratePriceMods_PB7_R88675. It repeats the width lookup
    ''' against client tables and records the result after the standard price.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R88891(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps _
As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim sngBasePrice, sngModValue As Single
        ' A height of 81.5 or less uses the first client table and anything above uses the second.
        If winProps.DV24_FrameHeightValue <= 81.5 Then
            sngBasePrice = winpmc.ContainingUnit.Width
            sngModValue = DataAccess.LookupPricingDim("2023 RENRONA Triple Door Base Price OXO 5 610", "0", sngBasePrice, 0.0F, Nothing, m_iPriceBookID)

            sngBasePrice = sngModValue
            winPMC.SetPriceModValue("Base Price", sngModValue)
            AddPricingHistory("Base Price", sngModValue, iUnit,  - 1, -1, - 1, "=", 88892, sngBasePrice, False)
        End If
        If winProps.DV24_FrameHeightValue > 81.5 Then
            sngBasePrice = winpmc.ContainingUnit.Width
            sngModValue = DataAccess.LookupPricingDim("2023 RENRONA Triple Door Base Price OXO 5 80", "0", sngBasePrice, 0.0F, Nothing, m_iPriceBookID)

            sngBasePrice = sngModValue
            winPMC.SetPriceModValue("Base Price", sngModValue)
            ' The fixed number here is distinct from those in the standard routine, so the two
            ' base-price entries for one unit can be told apart.
            AddPricingHistory("Base Price", sngModValue, iUnit,  - 1, -1, - 1, "=", 88893, sngBasePrice, False)
        End If

    End Sub

End Class
