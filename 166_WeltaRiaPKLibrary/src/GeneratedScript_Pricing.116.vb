' Chooses a door unit's base price by walking a tree of branch methods that test product type,
' operating-panel view, jamb depth, frame height and branding on the passed-in property objects.
' GeneratePriceMods_PB7_R88644 is the top of the tree here: it dispatches by product type,
' jamb-depth methods pick a family of tables, and leaf methods do the pricing. Each leaf uses the
' containing unit's width as the key into a dimension table chosen by frame height, stores the
' result as the "Base Price" mod on winPMC, and records it with AddPricingHistory against iUnit.
' When the branding answer matches, a second leaf runs afterward and writes the same mod again
' from a branded table. All methods share the same five arguments and read the price book from
' m_iPriceBookID.
Imports WeltaRia

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Leaf pricing for the quad-door tables. Frame height splits at 81.5: 81.5 or less uses the
    ''' first table and anything above uses the second, so for an ordinary height exactly one lookup
    ''' runs. Unlike most leaves here, it has no branding follow-up.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R88980(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        ' Heights up to and including 81.5 land here, so a frame of exactly 81.5 uses this table
        ' and not the one below.
        If winProps.DV24_FrameHeightValue <= 81.5 Then
            Dim dBasePrice As Single
            Dim dNewBasePrice As Single
            ' dBasePrice first holds the unit width, which is the key LookupPricingDim searches
            ' on, and is then overwritten with the price the table returns. NoRound asks for that
            ' price unrounded.
            dBasePrice = winPMC.ContainingUnit.Width
            dBasePrice = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("2023 BVENUA Quad Door Base Price 7 610", "0", dBasePrice, 0, WeltaRia.Data.PricingReturnCodes.NoRound, Me.m_iPriceBookID)
            ' Old and new values recorded in history are the same number, because the mod is set
            ' outright (the "=" operator) rather than adjusted from an earlier price.
            dNewBasePrice = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            ' Each branch passes its own distinct integer here, so the history shows which branch
            ' produced the price.
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 88979, dNewBasePrice, False)
        End If

        ' Strictly greater than 81.5, e.g. 81.6, selects the second table.
        If winProps.DV24_FrameHeightValue > 81.5 Then
            Dim dBasePrice As Single
            Dim dNewBasePrice As Single
            dBasePrice = winPMC.ContainingUnit.Width
            dBasePrice = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("2023 BVENUA Quad Door Base Price 7 80", "0", dBasePrice, 0, WeltaRia.Data.PricingReturnCodes.NoRound, Me.m_iPriceBookID)
            dNewBasePrice = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 88978, dNewBasePrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Dispatches by product type to the branch for each door or window-set kind. The tests are
    ''' independent Ifs, not ElseIf, so a sliding window set whose window is also a matching door
    ''' type runs two branches in turn; each writes the same Base Price mod, so call order decides
    ''' which value is written last.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R88644(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        ' Double-door units go to the jamb-depth split for double doors.
        If winProps.iPType = WeltaRia.ProductTypes.ptLH_DoubleDoors Then
            GeneratePriceMods_PB7_R88645(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        'SlidingWindowSet

        If wsProps.iWSPType = WeltaRia.ProductTypes.ptSlidingWindowSet Then
            ' This test reads the window-set's type from wsProps, not the window's, so it is
            ' checked regardless of the two door checks.
            GeneratePriceMods_PB7_R88659(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        'TripleDoorUnit

        If winProps.iPType = WeltaRia.ProductTypes.ptTripleDoorUnit Then
            ' Triple-door units go to their own pricing branch.
            GeneratePriceMods_PB7_R88652(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Chooses the double-door table family by jamb depth. The two tests use different answer
    ''' values, so at most one branch runs; any other depth answer leaves the Base Price mod
    ''' untouched here.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R88645(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        ' AndAlso binds tighter than OrElse, so this reads (5 1/2" and the question visible) or 5
        ' 3/8". A 5 3/8" answer qualifies even when the question is hidden, but 5 1/2" needs
        ' IsVisible to be true.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" AndAlso IsVisible(winProps.Q39_Frame_BaseJambDepth) OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            GeneratePriceMods_PB7_R88646(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' No visibility check on this side: either of the deeper answers qualifies on its value
        ' alone.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Or winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            GeneratePriceMods_PB7_R88649(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Leaf for double doors at the shallower jamb depths: prices by width from one of two tables
    ''' split at a frame height of 81.5, then hands off to the branded variant when branding
    ''' matches.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R88646(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        If winProps.DV24_FrameHeightValue <= 81.5 Then
            Dim dBasePrice As Single
            Dim dNewBasePrice As Single
            dBasePrice = winPMC.ContainingUnit.Width
            dBasePrice = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("2023 BVP Double Doors Base Price 5 610", "0", dBasePrice, 0, WeltaRia.Data.PricingReturnCodes.NoRound, Me.m_iPriceBookID)
            dNewBasePrice = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 88647, dNewBasePrice, False)
        End If

        ' Above 81.5 the second table is used; the two height tests are complementary.
        If winProps.DV24_FrameHeightValue > 81.5 Then
            Dim dBasePrice As Single
            Dim dNewBasePrice As Single
            dBasePrice = winPMC.ContainingUnit.Width
            dBasePrice = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("2023 BVP Double Doors Base Price 5 80", "0", dBasePrice, 0, WeltaRia.Data.PricingReturnCodes.NoRound, Me.m_iPriceBookID)
            dNewBasePrice = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 88648, dNewBasePrice, False)
        End If

        ' Runs after the standard lookup, so the branded leaf writes the Base Price mod a second
        ' time; keep this call last if the branded value is meant to be the final one written.
        If winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance" Then
            GeneratePriceMods_PB7_R88839(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Branded counterpart of the shallow-jamb double-door leaf: same width key and same 81.5
    ''' height split, different tables, and it repeats the write to the Base Price mod and the
    ''' history record.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R88839(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        If winProps.DV24_FrameHeightValue <= 81.5 Then
            Dim dBasePrice As Single
            Dim dNewBasePrice As Single
            dBasePrice = winPMC.ContainingUnit.Width
            dBasePrice = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("2023 BVPNUA Double Doors Base Price 5 610", "0", dBasePrice, 0, WeltaRia.Data.PricingReturnCodes.NoRound, Me.m_iPriceBookID)
            dNewBasePrice = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 88838, dNewBasePrice, False)
        End If

        If winProps.DV24_FrameHeightValue > 81.5 Then
            Dim dBasePrice As Single
            Dim dNewBasePrice As Single
            dBasePrice = winPMC.ContainingUnit.Width
            dBasePrice = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("2023 BVPNUA Double Doors Base Price 5 80", "0", dBasePrice, 0, WeltaRia.Data.PricingReturnCodes.NoRound, Me.m_iPriceBookID)
            dNewBasePrice = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 88837, dNewBasePrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Leaf for double doors at the deeper jamb depths; same structure as the shallow-jamb leaf,
    ''' with its own pair of tables and history integers.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R88649(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        If winProps.DV24_FrameHeightValue <= 81.5 Then
            Dim dBasePrice As Single
            Dim dNewBasePrice As Single
            dBasePrice = winPMC.ContainingUnit.Width
            dBasePrice = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("2023 BVP Double Doors Base Price 7 610", "0", dBasePrice, 0, WeltaRia.Data.PricingReturnCodes.NoRound, Me.m_iPriceBookID)
            dNewBasePrice = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 88650, dNewBasePrice, False)
        End If

        If winProps.DV24_FrameHeightValue > 81.5 Then
            Dim dBasePrice As Single
            Dim dNewBasePrice As Single
            dBasePrice = winPMC.ContainingUnit.Width
            dBasePrice = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("2023 BVP Double Doors Base Price 7 80", "0", dBasePrice, 0, WeltaRia.Data.PricingReturnCodes.NoRound, Me.m_iPriceBookID)
            dNewBasePrice = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 88651, dNewBasePrice, False)
        End If

        ' Branded override for the deeper jamb, run after the standard price has been set.
        If winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance" Then
            GeneratePriceMods_PB7_R88843(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Branded deeper-jamb double-door leaf. It sets the Base Price mod from the width lookup and,
    ''' when reached through the branch above, follows the standard lookup for the same unit.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R88843(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        If winProps.DV24_FrameHeightValue <= 81.5 Then
            Dim dBasePrice As Single
            Dim dNewBasePrice As Single
            dBasePrice = winPMC.ContainingUnit.Width
            dBasePrice = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("2023 BVPNUA Double Doors Base Price 7 610", "0", dBasePrice, 0, WeltaRia.Data.PricingReturnCodes.NoRound, Me.m_iPriceBookID)
            dNewBasePrice = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 88842, dNewBasePrice, False)
        End If

        If winProps.DV24_FrameHeightValue > 81.5 Then
            Dim dBasePrice As Single
            Dim dNewBasePrice As Single
            dBasePrice = winPMC.ContainingUnit.Width
            dBasePrice = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("2023 BVPNUA Double Doors Base Price 7 80", "0", dBasePrice, 0, WeltaRia.Data.PricingReturnCodes.NoRound, Me.m_iPriceBookID)
            dNewBasePrice = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 88841, dNewBasePrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Splits sliding window sets by operating-panel view. The first test is the exact negation of
    ''' the second (three "not equal" checks versus three "equal" checks), so exactly one branch
    ''' runs for any answer, including an empty or unexpected one, which falls to the non-center
    ''' branch.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R88659(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        ' Any view other than the three center-panel answers takes this path.
        If winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating" AndAlso winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" Then
            GeneratePriceMods_PB7_R88660(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Or is used instead of OrElse; every comparison is evaluated, which only costs time since
        ' string comparisons have no side effects.
        If winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating" Or winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" Or winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" Then
            GeneratePriceMods_PB7_R88667(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Chooses the non-center sliding table family by jamb depth. Unlike the double-door split, 5
    ''' 1/2" needs no visibility check here. Answers outside the four listed set nothing.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R88660(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Or winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            GeneratePriceMods_PB7_R88661(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Or winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            GeneratePriceMods_PB7_R88664(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Leaf for the non-center sliding layout at the shallower jambs. The height tests appear in
    ''' the reverse order from the other leaves, which changes nothing because only one can be true.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R88661(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        ' Above 81.5 here; for example 82 picks this table and 81.5 picks the one below.
        If winProps.DV24_FrameHeightValue > 81.5 Then
            Dim dBasePrice As Single
            Dim dNewBasePrice As Single
            dBasePrice = winPMC.ContainingUnit.Width
            dBasePrice = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("2023 BVP Triple Door Base Price XOX 5 80", "0", dBasePrice, 0, WeltaRia.Data.PricingReturnCodes.NoRound, Me.m_iPriceBookID)
            dNewBasePrice = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 88662, dNewBasePrice, False)
        End If

        If winProps.DV24_FrameHeightValue <= 81.5 Then
            Dim dBasePrice As Single
            Dim dNewBasePrice As Single
            dBasePrice = winPMC.ContainingUnit.Width
            dBasePrice = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("2023 BVP Triple Door Base Price XOX 5 610", "0", dBasePrice, 0, WeltaRia.Data.PricingReturnCodes.NoRound, Me.m_iPriceBookID)
            dNewBasePrice = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 88663, dNewBasePrice, False)
        End If

        ' Branded follow-up, run after the standard price so its write to the mod comes second.
        If winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance" Then
            GeneratePriceMods_PB7_R89668(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Branded leaf for the non-center sliding layout at the shallower jambs, using the width key
    ''' and the 81.5 height split into its own pair of tables.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R89668(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        If winProps.DV24_FrameHeightValue <= 81.5 Then
            Dim dBasePrice As Single
            Dim dNewBasePrice As Single
            dBasePrice = winPMC.ContainingUnit.Width
            dBasePrice = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("2023 BVPNUA Triple Door Base Price XOX 5 610", "0", dBasePrice, 0, WeltaRia.Data.PricingReturnCodes.NoRound, Me.m_iPriceBookID)
            dNewBasePrice = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 89669, dNewBasePrice, False)
        End If

        If winProps.DV24_FrameHeightValue > 81.5 Then
            Dim dBasePrice As Single
            Dim dNewBasePrice As Single
            dBasePrice = winPMC.ContainingUnit.Width
            dBasePrice = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("2023 BVPNUA Triple Door Base Price XOX 5 80", "0", dBasePrice, 0, WeltaRia.Data.PricingReturnCodes.NoRound, Me.m_iPriceBookID)
            dNewBasePrice = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 89670, dNewBasePrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Leaf for the non-center sliding layout at the deeper jambs, with the usual width key and
    ''' 81.5 height split.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R88664(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        If winProps.DV24_FrameHeightValue <= 81.5 Then
            Dim dBasePrice As Single
            Dim dNewBasePrice As Single
            dBasePrice = winPMC.ContainingUnit.Width
            dBasePrice = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("2023 BVP Triple Door Base Price XOX 7 610", "0", dBasePrice, 0, WeltaRia.Data.PricingReturnCodes.NoRound, Me.m_iPriceBookID)
            dNewBasePrice = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 88665, dNewBasePrice, False)
        End If

        If winProps.DV24_FrameHeightValue > 81.5 Then
            Dim dBasePrice As Single
            Dim dNewBasePrice As Single
            dBasePrice = winPMC.ContainingUnit.Width
            dBasePrice = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("2023 BVP Triple Door Base Price XOX 7 80", "0", dBasePrice, 0, WeltaRia.Data.PricingReturnCodes.NoRound, Me.m_iPriceBookID)
            dNewBasePrice = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 88666, dNewBasePrice, False)
        End If

        ' When branding matches, the branded deeper-jamb leaf reprices after this standard one.
        If winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance" Then
            GeneratePriceMods_PB7_R89671(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Branded deeper-jamb leaf for the non-center sliding layout; it writes the Base Price mod and
    ''' a history row with its own branch integers.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R89671(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        If winProps.DV24_FrameHeightValue <= 81.5 Then
            Dim dBasePrice As Single
            Dim dNewBasePrice As Single
            dBasePrice = winPMC.ContainingUnit.Width
            dBasePrice = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("2023 BVPNUA Triple Door Base Price XOX 7 610", "0", dBasePrice, 0, WeltaRia.Data.PricingReturnCodes.NoRound, Me.m_iPriceBookID)
            dNewBasePrice = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 89672, dNewBasePrice, False)
        End If

        If winProps.DV24_FrameHeightValue > 81.5 Then
            Dim dBasePrice As Single
            Dim dNewBasePrice As Single
            dBasePrice = winPMC.ContainingUnit.Width
            dBasePrice = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("2023 BVPNUA Triple Door Base Price XOX 7 80", "0", dBasePrice, 0, WeltaRia.Data.PricingReturnCodes.NoRound, Me.m_iPriceBookID)
            dNewBasePrice = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 89673, dNewBasePrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Chooses the center-panel sliding table family by jamb depth; as with the other splits, the
    ''' two answer groups are disjoint, so at most one branch runs.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R88667(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        ' Both shallower answers qualify without any visibility check.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Or winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            GeneratePriceMods_PB7_R88668(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Or winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            GeneratePriceMods_PB7_R88671(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Leaf for the center-panel sliding layout at the shallower jambs: a width lookup into one of
    ''' two tables split at a frame height of 81.5, followed by an optional branded reprice.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R88668(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        If winProps.DV24_FrameHeightValue <= 81.5 Then
            Dim dBasePrice As Single
            Dim dNewBasePrice As Single
            dBasePrice = winPMC.ContainingUnit.Width
            dBasePrice = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("2023 BVP Triple Door Base Price OXO 5 610", "0", dBasePrice, 0, WeltaRia.Data.PricingReturnCodes.NoRound, Me.m_iPriceBookID)
            dNewBasePrice = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 88669, dNewBasePrice, False)
        End If

        If winProps.DV24_FrameHeightValue > 81.5 Then
            Dim dBasePrice As Single
            Dim dNewBasePrice As Single
            dBasePrice = winPMC.ContainingUnit.Width
            dBasePrice = DirectCast(Me, WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("2023 BVP Triple Door Base Price OXO 5 80", "0", dBasePrice, 0, WeltaRia.Data.PricingReturnCodes.NoRound, Me.m_iPriceBookID)
            dNewBasePrice = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 88670, dNewBasePrice, False)
        End If

        ' Branded follow-up, placed after the standard lookup so the branded value is written
        ' last.
        If winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance" Then
            GeneratePriceMods_PB7_R89677(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

End Class
