' Computes the base price of door units: router subs choose a leaf sub from product type,
' jamb-depth answer and client group. Each leaf uses the unit width as the key into a dimension
' table, chosen by whether the frame height is at most 81.5. It stores the result as the "Base
' Price" mod in winPMC and logs it with AddPricingHistory. Several leaves end by calling a branded
' or client-group variant that repeats these steps against another table, so the later write
' replaces the earlier base price. Client-group tests run lazily through CustomCondition and are
' cached on winProps in paired CF_/CFNotSet_ fields that every sub shares, so call order decides
' which sub evaluates each condition first.
Imports WeltaRia.Data
Imports WeltaRia.Exceptions

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


    ''' <summary>
    ''' Prices a triple-door unit from one pair of tables, with width as the key and frame height
    ''' picking the table. With width 36 and height 80 the "...610" table is read at 36; with height
    ''' 82 the "...80" table is read at 36 instead.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R89677(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)
        Dim fPrice As Single
        Dim fFormula As Single

        ' The two height tests are complementary (<= 81.5 and > 81.5), so for any ordinary height
        ' exactly one branch sets the base price.
        If (winProps.DV24_FrameHeightValue <= 81.5) Then
            fFormula = winPMC.ContainingUnit.Width
            fPrice = DataAccess.LookupPricingDim("2023 BVPNUA Triple Door Base Price OXO 5 610", "0", fFormula, 0, Nothing, m_iPriceBookID)
            ' fFormula first carries the width as lookup key and is then overwritten with the
            ' looked-up price, so the history call receives the price, not the width, as its
            ' formula value.
            fFormula = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            ' Each branch passes its own fixed ID to AddPricingHistory, so the logged entry tells
            ' which height branch produced the price.
            AddPricingHistory("Base Price", fPrice, iUnit, -1, -1, -1, "=", 89678, fFormula, False)
        End If

        If (winProps.DV24_FrameHeightValue > 81.5) Then
            fFormula = winPMC.ContainingUnit.Width
            fPrice = DataAccess.LookupPricingDim("2023 BVPNUA Triple Door Base Price OXO 5 80", "0", fFormula, 0, Nothing, m_iPriceBookID)
            fFormula = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, -1, -1, "=", 89679, fFormula, False)
        End If
    End Sub

    ''' <summary>
    ''' Same height-split base price as the sub above but against the non-branded triple-door
    ''' tables, followed by a branding check that can replace the result.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R88671(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)
        Dim fPrice As Single
        Dim fFormula As Single

        If (winProps.DV24_FrameHeightValue <= 81.5) Then
            fFormula = winPMC.ContainingUnit.Width
            fPrice = DataAccess.LookupPricingDim("2023 BVP Triple Door Base Price OXO 7 610", "0", fFormula, 0, Nothing, m_iPriceBookID)
            fFormula = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, -1, -1, "=", 88672, fFormula, False)
        End If

        If (winProps.DV24_FrameHeightValue > 81.5) Then
            fFormula = winPMC.ContainingUnit.Width
            fPrice = DataAccess.LookupPricingDim("2023 BVP Triple Door Base Price OXO 7 80", "0", fFormula, 0, Nothing, m_iPriceBookID)
            fFormula = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, -1, -1, "=", 88673, fFormula, False)
        End If

        ' This check runs after the base price is stored, so when the branding answer matches,
        ' R89674 overwrites "Base Price" with its own table's value and AddPricingHistory is
        ' called a second time for the same unit. Moving the check above the lookups would let the
        ' unbranded price win instead.
        If (winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance") Then
            GeneratePriceMods_PB7_R89674(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Branded triple-door variant reached from R88671. It repeats the same width-keyed,
    ''' height-split lookup, and its write replaces the price its caller just set.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R89674(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)
        Dim fPrice As Single
        Dim fFormula As Single

        If (winProps.DV24_FrameHeightValue <= 81.5) Then
            fFormula = winPMC.ContainingUnit.Width
            fPrice = DataAccess.LookupPricingDim("2023 BVPNUA Triple Door Base Price OXO 7 610", "0", fFormula, 0, Nothing, m_iPriceBookID)
            fFormula = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, -1, -1, "=", 89675, fFormula, False)
        End If

        If (winProps.DV24_FrameHeightValue > 81.5) Then
            fFormula = winPMC.ContainingUnit.Width
            fPrice = DataAccess.LookupPricingDim("2023 BVPNUA Triple Door Base Price OXO 7 80", "0", fFormula, 0, Nothing, m_iPriceBookID)
            fFormula = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, -1, -1, "=", 89676, fFormula, False)
        End If
    End Sub

    ''' <summary>
    ''' Routes a unit to one of two quad-door pricing subs by the jamb-depth answer, compared as
    ''' exact strings that include the inch mark.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R88652(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)
        ' A "5 1/2" answer counts only when Q39_Frame_BaseJambDepth is visible. If that question
        ' is hidden, the ElseIf then tests for "5 3/8", which fails, so this group sets no price.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" AndAlso IsVisible(winProps.Q39_Frame_BaseJambDepth) Then
            GeneratePriceMods_PB7_R88653(wsProps, winProps, gaProps, winPMC, iUnit)
        ElseIf winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            GeneratePriceMods_PB7_R88653(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' All four answers tested across the two groups differ, so at most one of R88653 and
        ' R88656 runs. Any other answer, including an empty one, leaves the base price untouched
        ' here.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            GeneratePriceMods_PB7_R88656(wsProps, winProps, gaProps, winPMC, iUnit)
        ElseIf winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            GeneratePriceMods_PB7_R88656(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Quad-door base price for the shallower jamb-depth group, using the same lookup pattern,
    ''' after which the branding check can hand off to R88983.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R88653(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)
        Dim fPrice As Single
        Dim fFormula As Single

        If (winProps.DV24_FrameHeightValue <= 81.5) Then
            fFormula = winPMC.ContainingUnit.Width
            fPrice = DataAccess.LookupPricingDim("2023 BVP Quad Door Base Price 5 610", "0", fFormula, 0, Nothing, m_iPriceBookID)
            fFormula = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, -1, -1, "=", 88654, fFormula, False)
        End If

        If (winProps.DV24_FrameHeightValue > 81.5) Then
            fFormula = winPMC.ContainingUnit.Width
            fPrice = DataAccess.LookupPricingDim("2023 BVP Quad Door Base Price 5 80", "0", fFormula, 0, Nothing, m_iPriceBookID)
            fFormula = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, -1, -1, "=", 88655, fFormula, False)
        End If

        ' As in R88671, the branded sub runs last, so its value replaces the one just stored.
        If (winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance") Then
            GeneratePriceMods_PB7_R88983(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Branded counterpart of R88653, called only after R88653 has stored its own price, which this
    ''' sub overwrites.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R88983(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)
        Dim fPrice As Single
        Dim fFormula As Single

        If (winProps.DV24_FrameHeightValue <= 81.5) Then
            fFormula = winPMC.ContainingUnit.Width
            fPrice = DataAccess.LookupPricingDim("2023 BVPNUA Quad Door Base Price 5 610", "0", fFormula, 0, Nothing, m_iPriceBookID)
            fFormula = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, -1, -1, "=", 88982, fFormula, False)
        End If

        If (winProps.DV24_FrameHeightValue > 81.5) Then
            fFormula = winPMC.ContainingUnit.Width
            fPrice = DataAccess.LookupPricingDim("2023 BVPNUA Quad Door Base Price 5 80", "0", fFormula, 0, Nothing, m_iPriceBookID)
            fFormula = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, -1, -1, "=", 88981, fFormula, False)
        End If
    End Sub

    ''' <summary>
    ''' Quad-door base price for the deeper jamb-depth group ("7 1/4" or "6 5/8" from R88652), with
    ''' the same branded override through R88986.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R88656(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)
        Dim fPrice As Single
        Dim fFormula As Single

        If (winProps.DV24_FrameHeightValue <= 81.5) Then
            fFormula = winPMC.ContainingUnit.Width
            fPrice = DataAccess.LookupPricingDim("2023 BVP Quad Door Base Price 7 610", "0", fFormula, 0, Nothing, m_iPriceBookID)
            fFormula = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, -1, -1, "=", 88657, fFormula, False)
        End If

        If (winProps.DV24_FrameHeightValue > 81.5) Then
            fFormula = winPMC.ContainingUnit.Width
            fPrice = DataAccess.LookupPricingDim("2023 BVP Quad Door Base Price 7 80", "0", fFormula, 0, Nothing, m_iPriceBookID)
            fFormula = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, -1, -1, "=", 88658, fFormula, False)
        End If

        If (winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance") Then
            GeneratePriceMods_PB7_R88986(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Branded counterpart of R88656; its write replaces the base price R88656 just set.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R88986(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)
        Dim fPrice As Single
        Dim fFormula As Single

        If (winProps.DV24_FrameHeightValue <= 81.5) Then
            fFormula = winPMC.ContainingUnit.Width
            fPrice = DataAccess.LookupPricingDim("2023 BVPNUA Quad Door Base Price 7 610", "0", fFormula, 0, Nothing, m_iPriceBookID)
            fFormula = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, -1, -1, "=", 88985, fFormula, False)
        End If

        If (winProps.DV24_FrameHeightValue > 81.5) Then
            fFormula = winPMC.ContainingUnit.Width
            fPrice = DataAccess.LookupPricingDim("2023 BVPNUA Quad Door Base Price 7 80", "0", fFormula, 0, Nothing, m_iPriceBookID)
            fFormula = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, -1, -1, "=", 88984, fFormula, False)
        End If
    End Sub

    ''' <summary>
    ''' Router that dispatches by product type first and then, independently of that result, checks
    ''' client-group conditions and calls R89328 if any of them holds.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R88413(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)
        ' Dbl and Ren_Ext_Dbl are tested on the same field, so at most one of those two calls
        ' runs. The Slider test reads wsProps.iWSPType instead and can run in addition to either.
        If winProps.iPType = ProductTypes.Dbl Then
            GeneratePriceMods_PB7_R88566(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If wsProps.iWSPType = ProductTypes.Slider Then
            GeneratePriceMods_PB7_R88561(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.iPType = ProductTypes.Ren_Ext_Dbl Then
            GeneratePriceMods_PB7_R88607(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Lazy cache: CustomCondition is called only while the CFNotSet flag is True. The answer
        ' is stored on winProps and the flag cleared, so later subs pricing the same unit reuse
        ' the result instead of calling again.
        If (winProps.CFNotSet_IsClientGroupRONA) Then
            winProps.CF_IsClientGroupRONA = CustomCondition("IsClientGroupRONA", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsClientGroupRONA = False
        End If
        ' The first group that holds jumps straight to the label, so the remaining conditions are
        ' not evaluated here. They keep their NotSet flags for a later sub to compute.
        If winProps.CF_IsClientGroupRONA Then GoTo PLACE_R88619
        If (winProps.CFNotSet_IsClientGroupCOUPA) Then
            winProps.CF_IsClientGroupCOUPA = CustomCondition("IsClientGroupCOUPA", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsClientGroupCOUPA = False
        End If
        If winProps.CF_IsClientGroupCOUPA Then GoTo PLACE_R88619
        If (winProps.CFNotSet_IsClientGroupLOWES) Then
            winProps.CF_IsClientGroupLOWES = CustomCondition("IsClientGroupLOWES", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsClientGroupLOWES = False
        End If
        If winProps.CF_IsClientGroupLOWES Then GoTo PLACE_R88619
        If (winProps.CFNotSet_IsClientGroupRONAI) Then
            winProps.CF_IsClientGroupRONAI = CustomCondition("IsClientGroupRONA-I", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsClientGroupRONAI = False
        End If
        If winProps.CF_IsClientGroupRONAI Then GoTo PLACE_R88619
        ' Reached only when none of the four client-group conditions held, so R89328 is skipped.
        Return
PLACE_R88619:
        GeneratePriceMods_PB7_R89328(wsProps, winProps, gaProps, winPMC, iUnit)
    End Sub

    ''' <summary>
    ''' Same jamb-depth routing as R88652 but for double doors, and without the visibility check on
    ''' the "5 1/2" answer.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R88566(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            GeneratePriceMods_PB7_R88575(wsProps, winProps, gaProps, winPMC, iUnit)
        ElseIf winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            GeneratePriceMods_PB7_R88575(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            GeneratePriceMods_PB7_R88576(wsProps, winProps, gaProps, winPMC, iUnit)
        ElseIf winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            GeneratePriceMods_PB7_R88576(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Double-door base price for the shallower jamb group. The height tests come in the reverse
    ''' order from the triple and quad subs, which changes nothing because they are complementary.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R88575(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)
        Dim fPrice As Single
        Dim fFormula As Single

        If (winProps.DV24_FrameHeightValue > 81.5) Then
            fFormula = winPMC.ContainingUnit.Width
            fPrice = DataAccess.LookupPricingDim("2023 REN Double Doors Base Price 5 80", "0", fFormula, 0, Nothing, m_iPriceBookID)
            fFormula = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, -1, -1, "=", 88412, fFormula, False)
        End If

        If (winProps.DV24_FrameHeightValue <= 81.5) Then
            fFormula = winPMC.ContainingUnit.Width
            fPrice = DataAccess.LookupPricingDim("2023 REN Double Doors Base Price 5 610", "0", fFormula, 0, Nothing, m_iPriceBookID)
            fFormula = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, -1, -1, "=", 88414, fFormula, False)
        End If

        ' These client-group checks run in a different order and include a group that R88413 does
        ' not test. The flags live on winProps, so R88413 reads these results from the cache. On
        ' the Dbl path R88413 reaches this code through R88566 before its own checks, so these
        ' evaluations happen first.
        If (winProps.CFNotSet_IsClientGroupLOWES) Then
            winProps.CF_IsClientGroupLOWES = CustomCondition("IsClientGroupLOWES", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsClientGroupLOWES = False
        End If
        ' Any one matching group is enough; as in R88413, the conditions after the first match
        ' stay unevaluated.
        If winProps.CF_IsClientGroupLOWES Then GoTo PLACE_R88882
        If (winProps.CFNotSet_IsClientGroupRONAI) Then
            winProps.CF_IsClientGroupRONAI = CustomCondition("IsClientGroupRONA-I", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsClientGroupRONAI = False
        End If
        If winProps.CF_IsClientGroupRONAI Then GoTo PLACE_R88882
        If (winProps.CFNotSet_IsClientGroupRONA) Then
            winProps.CF_IsClientGroupRONA = CustomCondition("IsClientGroupRONA", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsClientGroupRONA = False
        End If
        If winProps.CF_IsClientGroupRONA Then GoTo PLACE_R88882
        If (winProps.CFNotSet_IsClientGroupRDQC) Then
            winProps.CF_IsClientGroupRDQC = CustomCondition("IsClientGroupRDQC", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsClientGroupRDQC = False
        End If
        If winProps.CF_IsClientGroupRDQC Then GoTo PLACE_R88882
        ' Without a matching group, the base price set above stands; with one, R88879 replaces it.
        Return
PLACE_R88882:
        GeneratePriceMods_PB7_R88879(wsProps, winProps, gaProps, winPMC, iUnit)
    End Sub

    ''' <summary>
    ''' Client-group variant of R88575's lookup, reached only through its label. It reads another
    ''' pair of width-keyed tables and overwrites the base price R88575 just stored.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R88879(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)
        Dim fPrice As Single
        Dim fFormula As Single

        If (winProps.DV24_FrameHeightValue > 81.5) Then
            fFormula = winPMC.ContainingUnit.Width
            fPrice = DataAccess.LookupPricingDim("2023 RENRONA Double Doors Base Price 5 80", "0", fFormula, 0, Nothing, m_iPriceBookID)
            fFormula = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, -1, -1, "=", 88880, fFormula, False)
        End If

        ' Like every leaf here, this branch logs through AddPricingHistory with its own ID, so the
        ' unit gets one call from R88575 and another from this sub.
        If (winProps.DV24_FrameHeightValue <= 81.5) Then
            fFormula = winPMC.ContainingUnit.Width
            fPrice = DataAccess.LookupPricingDim("2023 RENRONA Double Doors Base Price 5 610", "0", fFormula, 0, Nothing, m_iPriceBookID)
            fFormula = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, -1, -1, "=", 88881, fFormula, False)
        End If
    End Sub

End Class
