' Picks a door unit's "Base Price" modifier by walking a fixed tree of rule methods, each named
' for its rule number. Branch methods test answers held on winProps (the operating panel view,
' base jamb depth and iPType) and pass the same five arguments on to the next rule. Leaf methods
' choose one of two dimension price tables by frame height and look the unit's width up in it.
' Each leaf writes the result into winPMC under "Base Price" and logs it through AddPricingHistory
' with its own rule number and iUnit. A branch whose tests all fail writes nothing itself.
Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Splits on the operating panel answer. The three "Center Panel Operating" variants go to
    ''' R89518, which leads to the OXO tables. Every other answer goes to R89525, which leads to the
    ''' XOX tables. The second test is the exact negation of the first, so exactly one child runs
    ''' per call. Nothing, or an empty answer, is unequal to all three strings and takes the second
    ''' path.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89517(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' R89518:        If QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating" OrElse QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" OrElse QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right"

        If winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating" OrElse winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" OrElse winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" Then
            ' Only these three exact strings select the centre-panel path; any other spelling
            ' falls through to the test below.
            Call GeneratePriceMods_PB9_R89518(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' R89525:        If Not (QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") AndAlso Not (QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") AndAlso Not (QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating")

        If Not (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") AndAlso Not (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") AndAlso Not (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating") Then
            ' Runs for every answer the test above rejected. A new centre-panel variant must be
            ' added to both conditions, or it would either run both children or shift paths.
            Call GeneratePriceMods_PB9_R89525(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Chooses between the OXO 5 and OXO 7 leaves by base jamb depth. 5 3/8" goes to R89519, and so
    ''' does 5 1/2" but only while the Q11 jamb-depth question is visible. 7 1/4" or 6 5/8" goes to
    ''' R89522. A hidden 5 1/2" answer, or any other depth, matches neither test, and no base price
    ''' is set on this path.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89518(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' R89519:        If (QV11_Frame_BaseJambDepthAnswer = "5 1/2""" AndAlso IsVisible(Q11_Frame_BaseJambDepth)) OrElse QV11_Frame_BaseJambDepthAnswer = "5 3/8"""

        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" AndAlso IsVisible(winProps.Q11_Frame_BaseJambDepth)) OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            ' The doubled quote in "5 1/2""" is VB escaping, so the compared text ends in a single
            ' inch mark. An answer can equal only one string, so at most one of the two calls in
            ' this method runs.
            Call GeneratePriceMods_PB9_R89519(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' R89522:        If QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse QV11_Frame_BaseJambDepthAnswer = "6 5/8"""

        If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            ' Unlike the test above, this one has no visibility check: 7 1/4" and 6 5/8" select
            ' the "7" tables whether or not the question is shown.
            Call GeneratePriceMods_PB9_R89522(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Leaf rule that looks the unit width up in one of two OXO 5 tables, split at a frame height
    ''' of 81.5, and stores the result as "Base Price". A height of exactly 81.5 satisfies &lt;= and
    ''' uses the "610" table; 81.51 uses the "80" table. For any ordinary number exactly one of the
    ''' two blocks runs.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89519(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' sngValue is reused: it holds the width going into the lookup, then the price coming out.
        ' sngModValue carries that same price into the history record.
        Dim sngModValue As Single, sngValue As Single
        ' Status value handed to LookupPricingDim; each block sets it back to code 0 before its
        ' own call.
        Dim eReturnCode As PricingReturnCodes

        ' R89520:        If DV3_FrameHeightValue <= 81.5 Then PriceMod("Base Price").Value = LookupPricingDim("2023 REN Triple Door Base Price OXO 5 610",0,DV3_UnitWidth,DV17_NoValue)

        If winProps.DV3_FrameHeightValue <= 81.5 Then
            ' The width comes from the unit that contains this price-mod container, not from
            ' winProps, and it is the only dimension that varies in the lookup.
            sngValue = winPMC.ContainingUnit.Width
            eReturnCode = CType(0, PricingReturnCodes)
            ' Arguments are the table name, a first key of "0", the width, a second dimension of
            ' 0, the status and the class field m_iPriceBookID.
            sngValue = DataAccess.LookupPricingDim("2023 REN Triple Door Base Price OXO 5 610", "0", sngValue, 0.0!, eReturnCode, m_iPriceBookID)
            sngModValue = sngValue
            ' The "=" logged on the next line records this as an assignment of the modifier, not
            ' an increment.
            winPMC.SetPriceModValue("Base Price", sngValue)
            ' The history entry carries the price, the unit index iUnit, -1 in the index and
            ' sub-unit type slots, the "=" operator and rule number 89520. That number ties the
            ' logged value back to this block.
            AddPricingHistory("Base Price", sngValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 89520, sngModValue, False)
        End If

        ' R89521:        If DV3_FrameHeightValue > 81.5 Then PriceMod("Base Price").Value = LookupPricingDim("2023 REN Triple Door Base Price OXO 5 80",0,DV3_UnitWidth,DV17_NoValue)

        If winProps.DV3_FrameHeightValue > 81.5 Then
            sngValue = winPMC.ContainingUnit.Width
            eReturnCode = CType(0, PricingReturnCodes)
            ' Same steps as the block above, for heights over 81.5. It reads the "80" table and
            ' logs rule 89521.
            sngValue = DataAccess.LookupPricingDim("2023 REN Triple Door Base Price OXO 5 80", "0", sngValue, 0.0!, eReturnCode, m_iPriceBookID)
            sngModValue = sngValue
            winPMC.SetPriceModValue("Base Price", sngValue)
            AddPricingHistory("Base Price", sngValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 89521, sngModValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Same leaf pattern as R89519, but for the OXO 7 tables, reached from R89518 for 7 1/4" and 6
    ''' 5/8" jambs. The 81.5 height split picks the "610" table (rule 89523) or the "80" table (rule
    ''' 89524).
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89522(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim sngModValue As Single, sngValue As Single
        Dim eReturnCode As PricingReturnCodes

        ' R89523:        If DV3_FrameHeightValue <= 81.5 Then PriceMod("Base Price").Value = LookupPricingDim("2023 REN Triple Door Base Price OXO 7 610",0,DV3_UnitWidth,DV17_NoValue)

        If winProps.DV3_FrameHeightValue <= 81.5 Then
            ' The width again comes from winPMC.ContainingUnit, so this price follows the
            ' containing unit's size.
            sngValue = winPMC.ContainingUnit.Width
            eReturnCode = CType(0, PricingReturnCodes)
            sngValue = DataAccess.LookupPricingDim("2023 REN Triple Door Base Price OXO 7 610", "0", sngValue, 0.0!, eReturnCode, m_iPriceBookID)
            sngModValue = sngValue
            winPMC.SetPriceModValue("Base Price", sngValue)
            AddPricingHistory("Base Price", sngValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 89523, sngModValue, False)
        End If

        ' R89524:        If DV3_FrameHeightValue > 81.5 Then PriceMod("Base Price").Value = LookupPricingDim("2023 REN Triple Door Base Price OXO 7 80",0,DV3_UnitWidth,DV17_NoValue)

        If winProps.DV3_FrameHeightValue > 81.5 Then
            sngValue = winPMC.ContainingUnit.Width
            eReturnCode = CType(0, PricingReturnCodes)
            ' Height above 81.5: the "80" table, logged as rule 89524; the block above handles
            ' 81.5 and below.
            sngValue = DataAccess.LookupPricingDim("2023 REN Triple Door Base Price OXO 7 80", "0", sngValue, 0.0!, eReturnCode, m_iPriceBookID)
            sngModValue = sngValue
            winPMC.SetPriceModValue("Base Price", sngValue)
            AddPricingHistory("Base Price", sngValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 89524, sngModValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Mirror of R89518 for units that are not centre-panel operating. It applies the same
    ''' jamb-depth tests, including the visibility condition on 5 1/2", but routes to the XOX leaves
    ''' R89526 and R89529.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89525(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' R89526:        If (QV11_Frame_BaseJambDepthAnswer = "5 1/2""" AndAlso IsVisible(Q11_Frame_BaseJambDepth)) OrElse QV11_Frame_BaseJambDepthAnswer = "5 3/8"""

        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" AndAlso IsVisible(winProps.Q11_Frame_BaseJambDepth)) OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            ' 5 3/8", or a visible 5 1/2", leads to the XOX 5 tables.
            Call GeneratePriceMods_PB9_R89526(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' R89529:        If QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse QV11_Frame_BaseJambDepthAnswer = "6 5/8"""

        If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            ' 7 1/4" or 6 5/8" leads to the XOX 7 tables. Any other depth leaves this path without
            ' a base price.
            Call GeneratePriceMods_PB9_R89529(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' XOX 5 leaf. It looks the containing unit's width up in the "610" table for heights up to
    ''' 81.5 (rule 89527) or in the "80" table above that (rule 89528), then stores the price as
    ''' "Base Price".
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89526(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim sngModValue As Single, sngValue As Single
        Dim eReturnCode As PricingReturnCodes

        ' R89527:        If DV3_FrameHeightValue <= 81.5 Then PriceMod("Base Price").Value = LookupPricingDim("2023 REN Triple Door Base Price XOX 5 610",0,DV3_UnitWidth,DV17_NoValue)

        If winProps.DV3_FrameHeightValue <= 81.5 Then
            sngValue = winPMC.ContainingUnit.Width
            eReturnCode = CType(0, PricingReturnCodes)
            ' The lookup key layout matches every other leaf here; only the table name differs
            ' from the OXO case.
            sngValue = DataAccess.LookupPricingDim("2023 REN Triple Door Base Price XOX 5 610", "0", sngValue, 0.0!, eReturnCode, m_iPriceBookID)
            sngModValue = sngValue
            winPMC.SetPriceModValue("Base Price", sngValue)
            AddPricingHistory("Base Price", sngValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 89527, sngModValue, False)
        End If

        ' R89528:        If DV3_FrameHeightValue > 81.5 Then PriceMod("Base Price").Value = LookupPricingDim("2023 REN Triple Door Base Price XOX 5 80",0,DV3_UnitWidth,DV17_NoValue)

        If winProps.DV3_FrameHeightValue > 81.5 Then
            sngValue = winPMC.ContainingUnit.Width
            eReturnCode = CType(0, PricingReturnCodes)
            ' Runs only when the block above did not, so "Base Price" receives one assignment per
            ' call.
            sngValue = DataAccess.LookupPricingDim("2023 REN Triple Door Base Price XOX 5 80", "0", sngValue, 0.0!, eReturnCode, m_iPriceBookID)
            sngModValue = sngValue
            winPMC.SetPriceModValue("Base Price", sngValue)
            AddPricingHistory("Base Price", sngValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 89528, sngModValue, False)
        End If
    End Sub

    ''' <summary>
    ''' XOX 7 leaf, reached for 7 1/4" and 6 5/8" jambs. The 81.5 height split selects the "610"
    ''' table (rule 89530) or the "80" table (rule 89531).
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89529(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim sngModValue As Single, sngValue As Single
        Dim eReturnCode As PricingReturnCodes

        ' R89530:        If DV3_FrameHeightValue <= 81.5 Then PriceMod("Base Price").Value = LookupPricingDim("2023 REN Triple Door Base Price XOX 7 610",0,DV3_UnitWidth,DV17_NoValue)

        If winProps.DV3_FrameHeightValue <= 81.5 Then
            sngValue = winPMC.ContainingUnit.Width
            eReturnCode = CType(0, PricingReturnCodes)
            ' The returned table price replaces the width held in sngValue before it is stored and
            ' logged.
            sngValue = DataAccess.LookupPricingDim("2023 REN Triple Door Base Price XOX 7 610", "0", sngValue, 0.0!, eReturnCode, m_iPriceBookID)
            sngModValue = sngValue
            winPMC.SetPriceModValue("Base Price", sngValue)
            AddPricingHistory("Base Price", sngValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 89530, sngModValue, False)
        End If

        ' R89531:        If DV3_FrameHeightValue > 81.5 Then PriceMod("Base Price").Value = LookupPricingDim("2023 REN Triple Door Base Price XOX 7 80",0,DV3_UnitWidth,DV17_NoValue)

        If winProps.DV3_FrameHeightValue > 81.5 Then
            sngValue = winPMC.ContainingUnit.Width
            eReturnCode = CType(0, PricingReturnCodes)
            ' Heights over 81.5 read the "80" table; 81.5 itself stays with the block above.
            sngValue = DataAccess.LookupPricingDim("2023 REN Triple Door Base Price XOX 7 80", "0", sngValue, 0.0!, eReturnCode, m_iPriceBookID)
            sngModValue = sngValue
            winPMC.SetPriceModValue("Base Price", sngValue)
            AddPricingHistory("Base Price", sngValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 89531, sngModValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Applies the same jamb-depth split as R89518 and R89525, routing to the Quad door leaves
    ''' R89533 and R89536. It has no operating panel test of its own.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89532(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' R89533:        If (QV11_Frame_BaseJambDepthAnswer = "5 1/2""" AndAlso IsVisible(Q11_Frame_BaseJambDepth)) OrElse QV11_Frame_BaseJambDepthAnswer = "5 3/8"""

        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" AndAlso IsVisible(winProps.Q11_Frame_BaseJambDepth)) OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            ' 5 3/8", or a visible 5 1/2", leads to the Quad door "5" tables.
            Call GeneratePriceMods_PB9_R89533(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' R89536:        If QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse QV11_Frame_BaseJambDepthAnswer = "6 5/8"""

        If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            ' 7 1/4" or 6 5/8" leads to the Quad door "7" tables.
            Call GeneratePriceMods_PB9_R89536(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Quad door "5" leaf. Heights up to 81.5 use the "610" table (rule 89534); greater heights use
    ''' the "80" table (rule 89535). The containing unit's width is the lookup dimension.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89533(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim sngModValue As Single, sngValue As Single
        Dim eReturnCode As PricingReturnCodes

        ' R89534:        If DV3_FrameHeightValue <= 81.5 Then PriceMod("Base Price").Value = LookupPricingDim("2023 REN Quad Door Base Price 5 610",0,DV3_UnitWidth,DV17_NoValue)

        If winProps.DV3_FrameHeightValue <= 81.5 Then
            sngValue = winPMC.ContainingUnit.Width
            eReturnCode = CType(0, PricingReturnCodes)
            sngValue = DataAccess.LookupPricingDim("2023 REN Quad Door Base Price 5 610", "0", sngValue, 0.0!, eReturnCode, m_iPriceBookID)
            sngModValue = sngValue
            winPMC.SetPriceModValue("Base Price", sngValue)
            ' Rule 89534 in the history marks the short-height Quad door table as the source of
            ' this price.
            AddPricingHistory("Base Price", sngValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 89534, sngModValue, False)
        End If

        ' R89535:    If DV3_FrameHeightValue > 81.5 Then PriceMod("Base Price").Value = LookupPricingDim("2023 REN Quad Door Base Price 5 80",0,DV3_UnitWidth,DV17_NoValue)

        If winProps.DV3_FrameHeightValue > 81.5 Then
            sngValue = winPMC.ContainingUnit.Width
            eReturnCode = CType(0, PricingReturnCodes)
            sngValue = DataAccess.LookupPricingDim("2023 REN Quad Door Base Price 5 80", "0", sngValue, 0.0!, eReturnCode, m_iPriceBookID)
            sngModValue = sngValue
            winPMC.SetPriceModValue("Base Price", sngValue)
            ' Rule 89535 marks the price as coming from the "80" Quad door table.
            AddPricingHistory("Base Price", sngValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 89535, sngModValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Quad door "7" leaf, with the same 81.5 height split: the "610" table logs rule 89537 and the
    ''' "80" table logs rule 89538.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89536(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim sngModValue As Single, sngValue As Single
        Dim eReturnCode As PricingReturnCodes

        ' R89537:        If DV3_FrameHeightValue <= 81.5 Then PriceMod("Base Price").Value = LookupPricingDim("2023 REN Quad Door Base Price 7 610",0,DV3_UnitWidth,DV17_NoValue)

        If winProps.DV3_FrameHeightValue <= 81.5 Then
            sngValue = winPMC.ContainingUnit.Width
            eReturnCode = CType(0, PricingReturnCodes)
            sngValue = DataAccess.LookupPricingDim("2023 REN Quad Door Base Price 7 610", "0", sngValue, 0.0!, eReturnCode, m_iPriceBookID)
            sngModValue = sngValue
            winPMC.SetPriceModValue("Base Price", sngValue)
            ' Logged with operator "=" and sngModValue equal to the stored price, like every other
            ' leaf.
            AddPricingHistory("Base Price", sngValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 89537, sngModValue, False)
        End If

        ' R89538:        If DV3_FrameHeightValue > 81.5 Then PriceMod("Base Price").Value = LookupPricingDim("2023 REN Quad Door Base Price 7 80",0,DV3_UnitWidth,DV17_NoValue)

        If winProps.DV3_FrameHeightValue > 81.5 Then
            sngValue = winPMC.ContainingUnit.Width
            eReturnCode = CType(0, PricingReturnCodes)
            ' For heights over 81.5 only, so this block and the one above never both assign "Base
            ' Price".
            sngValue = DataAccess.LookupPricingDim("2023 REN Quad Door Base Price 7 80", "0", sngValue, 0.0!, eReturnCode, m_iPriceBookID)
            sngModValue = sngValue
            winPMC.SetPriceModValue("Base Price", sngValue)
            AddPricingHistory("Base Price", sngValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 89538, sngModValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Routes by the product type code iPType. 24 goes to R89562, 25 to R89569 and 26 to R89584.
    ''' The tests use distinct values, so at most one child runs, and any other iPType value does
    ''' nothing here.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89561(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' R89562:        If iPType = 24

        If winProps.iPType = 24 Then
            ' Type 24 goes straight to the jamb-depth split for the BVE double door tables, with
            ' no operating panel test.
            Call GeneratePriceMods_PB9_R89562(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' R89569:        If iPType = 25

        If winProps.iPType = 25 Then
            ' Type 25 first splits on the operating panel answer in R89569.
            Call GeneratePriceMods_PB9_R89569(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' R89584:        If iPType = 26

        If winProps.iPType = 26 Then
            Call GeneratePriceMods_PB9_R89584(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Jamb-depth split for type 24, with the same tests and visibility condition as R89518. It
    ''' leads to the BVE double door leaves R89563 and R89566.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89562(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' R89563:        If (QV11_Frame_BaseJambDepthAnswer = "5 1/2""" AndAlso IsVisible(Q11_Frame_BaseJambDepth)) OrElse QV11_Frame_BaseJambDepthAnswer = "5 3/8"""

        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" AndAlso IsVisible(winProps.Q11_Frame_BaseJambDepth)) OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            ' 5 3/8", or a visible 5 1/2", selects the "5" tables.
            Call GeneratePriceMods_PB9_R89563(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' R89566:        If QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse QV11_Frame_BaseJambDepthAnswer = "6 5/8"""

        If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            ' 7 1/4" or 6 5/8" selects the "7" tables; a hidden 5 1/2" reaches neither call.
            Call GeneratePriceMods_PB9_R89566(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' BVE double door "5" leaf. The "610" table serves heights up to 81.5 (rule 89564) and the
    ''' "80" table serves taller frames (rule 89565). The width comes from the containing unit.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89563(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim sngModValue As Single, sngValue As Single
        Dim eReturnCode As PricingReturnCodes

        ' R89564:        If DV3_FrameHeightValue <= 81.5 Then PriceMod("Base Price").Value = LookupPricingDim("2023 BVE Double Doors Base Price 5 610",0,DV3_UnitWidth,DV17_NoValue)

        If winProps.DV3_FrameHeightValue <= 81.5 Then
            sngValue = winPMC.ContainingUnit.Width
            eReturnCode = CType(0, PricingReturnCodes)
            sngValue = DataAccess.LookupPricingDim("2023 BVE Double Doors Base Price 5 610", "0", sngValue, 0.0!, eReturnCode, m_iPriceBookID)
            sngModValue = sngValue
            winPMC.SetPriceModValue("Base Price", sngValue)
            ' Rule 89564 identifies the short-height double door table in the pricing history.
            AddPricingHistory("Base Price", sngValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 89564, sngModValue, False)
        End If

        ' R89565:        If DV3_FrameHeightValue > 81.5 Then PriceMod("Base Price").Value = LookupPricingDim("2023 BVE Double Doors Base Price 5 80",0,DV3_UnitWidth,DV17_NoValue)

        If winProps.DV3_FrameHeightValue > 81.5 Then
            sngValue = winPMC.ContainingUnit.Width
            eReturnCode = CType(0, PricingReturnCodes)
            sngValue = DataAccess.LookupPricingDim("2023 BVE Double Doors Base Price 5 80", "0", sngValue, 0.0!, eReturnCode, m_iPriceBookID)
            sngModValue = sngValue
            winPMC.SetPriceModValue("Base Price", sngValue)
            ' Rule 89565 identifies the "80" double door table in the pricing history.
            AddPricingHistory("Base Price", sngValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 89565, sngModValue, False)
        End If
    End Sub

    ''' <summary>
    ''' BVE double door "7" leaf. Heights up to 81.5 use the "610" table (rule 89567); greater
    ''' heights use the "80" table (rule 89568).
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89566(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim sngModValue As Single, sngValue As Single
        Dim eReturnCode As PricingReturnCodes

        ' R89567:        If DV3_FrameHeightValue <= 81.5 Then PriceMod("Base Price").Value = LookupPricingDim("2023 BVE Double Doors Base Price 7 610",0,DV3_UnitWidth,DV17_NoValue)

        If winProps.DV3_FrameHeightValue <= 81.5 Then
            sngValue = winPMC.ContainingUnit.Width
            eReturnCode = CType(0, PricingReturnCodes)
            ' The same key layout as the other leaves: "0", the width, then 0 for the second
            ' dimension.
            sngValue = DataAccess.LookupPricingDim("2023 BVE Double Doors Base Price 7 610", "0", sngValue, 0.0!, eReturnCode, m_iPriceBookID)
            sngModValue = sngValue
            winPMC.SetPriceModValue("Base Price", sngValue)
            AddPricingHistory("Base Price", sngValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 89567, sngModValue, False)
        End If

        ' R89568:        If DV3_FrameHeightValue > 81.5 Then PriceMod("Base Price").Value = LookupPricingDim("2023 BVE Double Doors Base Price 7 80",0,DV3_UnitWidth,DV17_NoValue)

        If winProps.DV3_FrameHeightValue > 81.5 Then
            sngValue = winPMC.ContainingUnit.Width
            eReturnCode = CType(0, PricingReturnCodes)
            ' For heights over 81.5; together with the block above, this covers every ordinary
            ' height exactly once.
            sngValue = DataAccess.LookupPricingDim("2023 BVE Double Doors Base Price 7 80", "0", sngValue, 0.0!, eReturnCode, m_iPriceBookID)
            sngModValue = sngValue
            winPMC.SetPriceModValue("Base Price", sngValue)
            AddPricingHistory("Base Price", sngValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 89568, sngModValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Operating panel split for type 25, repeating R89517's tests. The three centre-panel variants
    ''' go to R89570; every other answer goes to R89577. Exactly one child runs.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89569(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' R89570:        If QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating" OrElse QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" OrElse QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right"

        If winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating" OrElse winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" OrElse winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" Then
            ' Only these three exact answers take the centre-panel path for type 25.
            Call GeneratePriceMods_PB9_R89570(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' R89577:        If Not (QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") AndAlso Not (QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") AndAlso Not (QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating")

        If Not (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") AndAlso Not (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") AndAlso Not (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating") Then
            ' The complement of the test above. Both conditions must list the same three strings
            ' to stay exclusive.
            Call GeneratePriceMods_PB9_R89577(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Jamb-depth split on the type 25 centre-panel path. It uses the same tests as R89518,
    ''' including the visibility condition on 5 1/2", and routes to R89571 or R89574.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89570(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' R89571:        If (QV11_Frame_BaseJambDepthAnswer = "5 1/2""" AndAlso IsVisible(Q11_Frame_BaseJambDepth)) OrElse QV11_Frame_BaseJambDepthAnswer = "5 3/8"""

        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" AndAlso IsVisible(winProps.Q11_Frame_BaseJambDepth)) OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            ' 5 3/8", or a visible 5 1/2", selects R89571.
            Call GeneratePriceMods_PB9_R89571(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' R89574:        If QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse QV11_Frame_BaseJambDepthAnswer = "6 5/8"""

        If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            ' 7 1/4" or 6 5/8" selects R89574. Any other depth, or a hidden 5 1/2", calls neither.
            Call GeneratePriceMods_PB9_R89574(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

End Class
