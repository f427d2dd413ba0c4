' Sets the "Base Price" price modifier on a sliding patio door unit by picking one pricing table
' and looking up the unit's width in it. GeneratePriceMods_PB9_R89591 routes on the product's
' track count. The three-track path is then split by the operating-panel answer. Jamb-depth
' dispatchers then pick a leaf method, and each leaf chooses between two tables by frame height.
' Every leaf reads the width from winPMC.ContainingUnit and uses the shared price book id
' m_iPriceBookID. It writes its result into winPMC and logs it through AddPricingHistory with a
' rule id unique to the branch taken.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Leaf for one triple-door table pair. It chooses a table by frame height, looks up the unit
    ''' width in it, stores the result as "Base Price" and records a history entry. dblLookup
    ''' receives the lookup's return code through the call.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89571(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
      Dim dblLookup As WeltaRia.Data.PricingReturnCodes
      Dim dblValue As Single
      Dim dblBasePriceValue As Single
      ' The two height tests are complementary at 81.5. A height of exactly 81.5 takes this first
      ' table, while 81.6 takes the second block below.
      If (winProps.DV3_FrameHeightValue <= 81.5) Then
        ' The unit width is the dimension looked up in the table. For a width of 72, the price
        ' stored is the table's entry for 72.
        dblBasePriceValue = winPMC.ContainingUnit.Width
        ' Looks up the width in the named table under the current price book. The "0" and 0
        ' arguments are passed unchanged by every leaf in this class.
        dblValue = DataAccess.LookupPricingDim("2023 BVE Triple Door Base Price OXO 5 610", "0", dblBasePriceValue, 0, dblLookup, m_iPriceBookID)
        ' The variable is reused, so from here on it holds the looked-up price rather than the
        ' width. The history call below therefore receives the price in both of its value slots.
        dblBasePriceValue = dblValue
        ' Writes the price into the container under the "Base Price" key, which every leaf in this
        ' class uses.
        winPMC.SetPriceModValue("Base Price", dblValue)
        ' Rule id 89572 marks this height branch in the pricing history, so the log shows which of
        ' the two tables was used.
        Me.AddPricingHistory("Base Price", dblValue, iUnit, -1, -1, -1, "=", 89572, dblBasePriceValue, False)
      End If
      ' Taller frames use the second table and log under id 89573 instead of 89572.
      If (winProps.DV3_FrameHeightValue > 81.5) Then
        dblBasePriceValue = winPMC.ContainingUnit.Width
        dblValue = DataAccess.LookupPricingDim("2023 BVE Triple Door Base Price OXO 5 80", "0", dblBasePriceValue, 0, dblLookup, m_iPriceBookID)
        dblBasePriceValue = dblValue
        winPMC.SetPriceModValue("Base Price", dblValue)
        Me.AddPricingHistory("Base Price", dblValue, iUnit, -1, -1, -1, "=", 89573, dblBasePriceValue, False)
      End If
    End Sub


    ''' <summary>
    ''' Same pattern as GeneratePriceMods_PB9_R89571, but with the deeper-jamb pair of triple-door
    ''' tables. It logs ids 89575 for heights up to 81.5 and 89576 above.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89574(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
      Dim dblLookup As WeltaRia.Data.PricingReturnCodes
      Dim dblValue As Single
      Dim dblBasePriceValue As Single
      If (winProps.DV3_FrameHeightValue <= 81.5) Then
        dblBasePriceValue = winPMC.ContainingUnit.Width
        dblValue = DataAccess.LookupPricingDim("2023 BVE Triple Door Base Price OXO 7 610", "0", dblBasePriceValue, 0, dblLookup, m_iPriceBookID)
        dblBasePriceValue = dblValue
        winPMC.SetPriceModValue("Base Price", dblValue)
        Me.AddPricingHistory("Base Price", dblValue, iUnit, -1, -1, -1, "=", 89575, dblBasePriceValue, False)
      End If
      If (winProps.DV3_FrameHeightValue > 81.5) Then
        dblBasePriceValue = winPMC.ContainingUnit.Width
        dblValue = DataAccess.LookupPricingDim("2023 BVE Triple Door Base Price OXO 7 80", "0", dblBasePriceValue, 0, dblLookup, m_iPriceBookID)
        dblBasePriceValue = dblValue
        winPMC.SetPriceModValue("Base Price", dblValue)
        Me.AddPricingHistory("Base Price", dblValue, iUnit, -1, -1, -1, "=", 89576, dblBasePriceValue, False)
      End If
    End Sub


    ''' <summary>
    ''' Routes on the jamb-depth answer to one of two leaf methods. The answer is a single string,
    ''' so at most one branch runs. An answer matching neither group leaves "Base Price" unset on
    ''' this path.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89577(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
      ' "5 1/2"" counts only while the jamb-depth question is visible, but "5 3/8"" counts
      ' whatever the visibility. With "5 1/2"" and the question hidden, neither branch runs.
      If (((winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") _
                  AndAlso IsVisible(winProps.Q11_Frame_BaseJambDepth)) _
                  OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""")) Then GeneratePriceMods_PB9_R89578(wsProps, winProps, gaProps, winPMC, iUnit)
      ' Visibility is not checked for the "7 1/4"" and "6 5/8"" answers.
      If (((winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") _
                  OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""")) _
                  ) Then GeneratePriceMods_PB9_R89581(wsProps, winProps, gaProps, winPMC, iUnit)
    End Sub


    ''' <summary>
    ''' Leaf reached from GeneratePriceMods_PB9_R89577 for the shallower jamb answers. It works like
    ''' GeneratePriceMods_PB9_R89571 with its own table pair and logs ids 89579 or 89580.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89578(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
      Dim dblLookup As WeltaRia.Data.PricingReturnCodes
      Dim dblValue As Single
      Dim dblBasePriceValue As Single
      If (winProps.DV3_FrameHeightValue <= 81.5) Then
        dblBasePriceValue = winPMC.ContainingUnit.Width
        dblValue = DataAccess.LookupPricingDim("2023 BVE Triple Door Base Price XOX 5 610", "0", dblBasePriceValue, 0, dblLookup, m_iPriceBookID)
        dblBasePriceValue = dblValue
        winPMC.SetPriceModValue("Base Price", dblValue)
        Me.AddPricingHistory("Base Price", dblValue, iUnit, -1, -1, -1, "=", 89579, dblBasePriceValue, False)
      End If
      If (winProps.DV3_FrameHeightValue > 81.5) Then
        dblBasePriceValue = winPMC.ContainingUnit.Width
        dblValue = DataAccess.LookupPricingDim("2023 BVE Triple Door Base Price XOX 5 80", "0", dblBasePriceValue, 0, dblLookup, m_iPriceBookID)
        dblBasePriceValue = dblValue
        winPMC.SetPriceModValue("Base Price", dblValue)
        Me.AddPricingHistory("Base Price", dblValue, iUnit, -1, -1, -1, "=", 89580, dblBasePriceValue, False)
      End If
    End Sub


    ''' <summary>
    ''' Leaf reached from GeneratePriceMods_PB9_R89577 for "7 1/4"" or "6 5/8"" jambs. It logs 89582
    ''' for heights up to 81.5 and 89583 above.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89581(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
      Dim dblLookup As WeltaRia.Data.PricingReturnCodes
      Dim dblValue As Single
      Dim dblBasePriceValue As Single
      If (winProps.DV3_FrameHeightValue <= 81.5) Then
        dblBasePriceValue = winPMC.ContainingUnit.Width
        dblValue = DataAccess.LookupPricingDim("2023 BVE Triple Door Base Price XOX 7 610", "0", dblBasePriceValue, 0, dblLookup, m_iPriceBookID)
        dblBasePriceValue = dblValue
        winPMC.SetPriceModValue("Base Price", dblValue)
        Me.AddPricingHistory("Base Price", dblValue, iUnit, -1, -1, -1, "=", 89582, dblBasePriceValue, False)
      End If
      If (winProps.DV3_FrameHeightValue > 81.5) Then
        dblBasePriceValue = winPMC.ContainingUnit.Width
        dblValue = DataAccess.LookupPricingDim("2023 BVE Triple Door Base Price XOX 7 80", "0", dblBasePriceValue, 0, dblLookup, m_iPriceBookID)
        dblBasePriceValue = dblValue
        winPMC.SetPriceModValue("Base Price", dblValue)
        Me.AddPricingHistory("Base Price", dblValue, iUnit, -1, -1, -1, "=", 89583, dblBasePriceValue, False)
      End If
    End Sub


    ''' <summary>
    ''' Same jamb-depth routing as GeneratePriceMods_PB9_R89577, including the visibility rule for
    ''' "5 1/2"", but it leads to the quad-door leaves.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89584(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
      If (((winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") _
                  AndAlso IsVisible(winProps.Q11_Frame_BaseJambDepth)) _
                  OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""")) Then GeneratePriceMods_PB9_R89585(wsProps, winProps, gaProps, winPMC, iUnit)
      If (((winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") _
                  OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""")) _
                  ) Then GeneratePriceMods_PB9_R89588(wsProps, winProps, gaProps, winPMC, iUnit)
    End Sub


    ''' <summary>
    ''' Quad-door leaf for the shallower jamb answers. Its width lookup, price write and history are
    ''' the same as in the other leaves, with ids 89586 and 89587.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89585(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
      Dim dblLookup As WeltaRia.Data.PricingReturnCodes
      Dim dblValue As Single
      Dim dblBasePriceValue As Single
      If (winProps.DV3_FrameHeightValue <= 81.5) Then
        dblBasePriceValue = winPMC.ContainingUnit.Width
        dblValue = DataAccess.LookupPricingDim("2023 BVE Quad Door Base Price 5 610", "0", dblBasePriceValue, 0, dblLookup, m_iPriceBookID)
        dblBasePriceValue = dblValue
        winPMC.SetPriceModValue("Base Price", dblValue)
        Me.AddPricingHistory("Base Price", dblValue, iUnit, -1, -1, -1, "=", 89586, dblBasePriceValue, False)
      End If
      If (winProps.DV3_FrameHeightValue > 81.5) Then
        dblBasePriceValue = winPMC.ContainingUnit.Width
        dblValue = DataAccess.LookupPricingDim("2023 BVE Quad Door Base Price 5 80", "0", dblBasePriceValue, 0, dblLookup, m_iPriceBookID)
        dblBasePriceValue = dblValue
        winPMC.SetPriceModValue("Base Price", dblValue)
        Me.AddPricingHistory("Base Price", dblValue, iUnit, -1, -1, -1, "=", 89587, dblBasePriceValue, False)
      End If
    End Sub


    ''' <summary>
    ''' Quad-door leaf for the deeper jamb answers, logging 89589 for heights up to 81.5 and 89590
    ''' above.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89588(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
      Dim dblLookup As WeltaRia.Data.PricingReturnCodes
      Dim dblValue As Single
      Dim dblBasePriceValue As Single
      ' As in every leaf, only one of the two blocks is expected to run for a given height, so the
      ' container ends up with a single "Base Price" written by this method.
      If (winProps.DV3_FrameHeightValue <= 81.5) Then
        dblBasePriceValue = winPMC.ContainingUnit.Width
        dblValue = DataAccess.LookupPricingDim("2023 BVE Quad Door Base Price 7 610", "0", dblBasePriceValue, 0, dblLookup, m_iPriceBookID)
        dblBasePriceValue = dblValue
        winPMC.SetPriceModValue("Base Price", dblValue)
        Me.AddPricingHistory("Base Price", dblValue, iUnit, -1, -1, -1, "=", 89589, dblBasePriceValue, False)
      End If
      If (winProps.DV3_FrameHeightValue > 81.5) Then
        dblBasePriceValue = winPMC.ContainingUnit.Width
        dblValue = DataAccess.LookupPricingDim("2023 BVE Quad Door Base Price 7 80", "0", dblBasePriceValue, 0, dblLookup, m_iPriceBookID)
        dblBasePriceValue = dblValue
        winPMC.SetPriceModValue("Base Price", dblValue)
        Me.AddPricingHistory("Base Price", dblValue, iUnit, -1, -1, -1, "=", 89590, dblBasePriceValue, False)
      End If
    End Sub


    ''' <summary>
    ''' Entry of the routing chain: it chooses the sub-tree by product type. A product type other
    ''' than these three track counts gets no base price from this method.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89591(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
      ' Two-track doors go straight to jamb-depth routing, with no operating-panel split.
      If (winProps.iPType = ProductTypes.itSlidingPatioDoor2Track) Then GeneratePriceMods_PB9_R89592(wsProps, winProps, gaProps, winPMC, iUnit)
      ' Only three-track doors are split by the operating-panel answer first, in
      ' GeneratePriceMods_PB9_R89599.
      If (winProps.iPType = ProductTypes.itSlidingPatioDoor3Track) Then GeneratePriceMods_PB9_R89599(wsProps, winProps, gaProps, winPMC, iUnit)
      If (winProps.iPType = ProductTypes.itSlidingPatioDoor4Track) Then GeneratePriceMods_PB9_R89614(wsProps, winProps, gaProps, winPMC, iUnit)
    End Sub


    ''' <summary>
    ''' Jamb-depth routing for two-track doors, with the same answer groups and visibility rule as
    ''' the other dispatchers here.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89592(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
      If (((winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") _
                  AndAlso IsVisible(winProps.Q11_Frame_BaseJambDepth)) _
                  OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""")) Then GeneratePriceMods_PB9_R89593(wsProps, winProps, gaProps, winPMC, iUnit)
      If (((winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") _
                  OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""")) _
                  ) Then GeneratePriceMods_PB9_R89596(wsProps, winProps, gaProps, winPMC, iUnit)
    End Sub


    ''' <summary>
    ''' Two-track leaf for the shallower jamb answers. It looks up the width in the table chosen by
    ''' height and logs 89594 or 89595.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89593(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
      Dim dblLookup As WeltaRia.Data.PricingReturnCodes
      Dim dblValue As Single
      Dim dblBasePriceValue As Single
      If (winProps.DV3_FrameHeightValue <= 81.5) Then
        dblBasePriceValue = winPMC.ContainingUnit.Width
        dblValue = DataAccess.LookupPricingDim("2023 BVP Double Doors Base Price 5 610", "0", dblBasePriceValue, 0, dblLookup, m_iPriceBookID)
        dblBasePriceValue = dblValue
        winPMC.SetPriceModValue("Base Price", dblValue)
        Me.AddPricingHistory("Base Price", dblValue, iUnit, -1, -1, -1, "=", 89594, dblBasePriceValue, False)
      End If
      If (winProps.DV3_FrameHeightValue > 81.5) Then
        dblBasePriceValue = winPMC.ContainingUnit.Width
        dblValue = DataAccess.LookupPricingDim("2023 BVP Double Doors Base Price 5 80", "0", dblBasePriceValue, 0, dblLookup, m_iPriceBookID)
        dblBasePriceValue = dblValue
        winPMC.SetPriceModValue("Base Price", dblValue)
        Me.AddPricingHistory("Base Price", dblValue, iUnit, -1, -1, -1, "=", 89595, dblBasePriceValue, False)
      End If
    End Sub


    ''' <summary>
    ''' Two-track leaf for the "7 1/4"" or "6 5/8"" jambs, logging 89597 for heights up to 81.5 and
    ''' 89598 above.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89596(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
      Dim dblLookup As WeltaRia.Data.PricingReturnCodes
      Dim dblValue As Single
      Dim dblBasePriceValue As Single
      If (winProps.DV3_FrameHeightValue <= 81.5) Then
        dblBasePriceValue = winPMC.ContainingUnit.Width
        dblValue = DataAccess.LookupPricingDim("2023 BVP Double Doors Base Price 7 610", "0", dblBasePriceValue, 0, dblLookup, m_iPriceBookID)
        dblBasePriceValue = dblValue
        winPMC.SetPriceModValue("Base Price", dblValue)
        Me.AddPricingHistory("Base Price", dblValue, iUnit, -1, -1, -1, "=", 89597, dblBasePriceValue, False)
      End If
      If (winProps.DV3_FrameHeightValue > 81.5) Then
        dblBasePriceValue = winPMC.ContainingUnit.Width
        dblValue = DataAccess.LookupPricingDim("2023 BVP Double Doors Base Price 7 80", "0", dblBasePriceValue, 0, dblLookup, m_iPriceBookID)
        dblBasePriceValue = dblValue
        winPMC.SetPriceModValue("Base Price", dblValue)
        Me.AddPricingHistory("Base Price", dblValue, iUnit, -1, -1, -1, "=", 89598, dblBasePriceValue, False)
      End If
    End Sub


    ''' <summary>
    ''' Splits three-track doors on the exterior-view operating-panel answer. The second test is the
    ''' exact negation of the first, so exactly one of the two routes runs.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89599(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
      ' Any of the three center-panel answers, for example "Center Panel Operating Left", goes to
      ' GeneratePriceMods_PB9_R89600.
      If ((winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating") _
                  OrElse (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") _
                  OrElse (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right")) Then GeneratePriceMods_PB9_R89600(wsProps, winProps, gaProps, winPMC, iUnit)
      ' Every other answer, including an empty one, goes to GeneratePriceMods_PB9_R89607.
      If ((Not (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left")) _
                  AndAlso (Not (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right")) _
                  AndAlso (Not (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating"))) Then GeneratePriceMods_PB9_R89607(wsProps, winProps, gaProps, winPMC, iUnit)
    End Sub


    ''' <summary>
    ''' Jamb-depth routing for center-panel three-track doors. An answer outside both groups writes
    ''' no base price.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89600(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
      If (((winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") _
                  AndAlso IsVisible(winProps.Q11_Frame_BaseJambDepth)) _
                  OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""")) Then GeneratePriceMods_PB9_R89601(wsProps, winProps, gaProps, winPMC, iUnit)
      If (((winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") _
                  OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""")) _
                  ) Then GeneratePriceMods_PB9_R89604(wsProps, winProps, gaProps, winPMC, iUnit)
    End Sub


    ''' <summary>
    ''' Leaf for center-panel three-track doors with the shallower jamb answers, logging 89602 or
    ''' 89603 by height.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89601(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
      Dim dblLookup As WeltaRia.Data.PricingReturnCodes
      Dim dblValue As Single
      Dim dblBasePriceValue As Single
      ' A frame height of 80 lands here and a height of 90 in the next block, with the width
      ' looked up in whichever table is chosen.
      If (winProps.DV3_FrameHeightValue <= 81.5) Then
        dblBasePriceValue = winPMC.ContainingUnit.Width
        dblValue = DataAccess.LookupPricingDim("2023 BVP Triple Door Base Price OXO 5 610", "0", dblBasePriceValue, 0, dblLookup, m_iPriceBookID)
        dblBasePriceValue = dblValue
        winPMC.SetPriceModValue("Base Price", dblValue)
        Me.AddPricingHistory("Base Price", dblValue, iUnit, -1, -1, -1, "=", 89602, dblBasePriceValue, False)
      End If
      If (winProps.DV3_FrameHeightValue > 81.5) Then
        dblBasePriceValue = winPMC.ContainingUnit.Width
        dblValue = DataAccess.LookupPricingDim("2023 BVP Triple Door Base Price OXO 5 80", "0", dblBasePriceValue, 0, dblLookup, m_iPriceBookID)
        dblBasePriceValue = dblValue
        winPMC.SetPriceModValue("Base Price", dblValue)
        Me.AddPricingHistory("Base Price", dblValue, iUnit, -1, -1, -1, "=", 89603, dblBasePriceValue, False)
      End If
    End Sub


    ''' <summary>
    ''' Leaf for center-panel three-track doors with "7 1/4"" or "6 5/8"" jambs, logging 89605 for
    ''' heights up to 81.5 and 89606 above.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89604(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
      Dim dblLookup As WeltaRia.Data.PricingReturnCodes
      Dim dblValue As Single
      Dim dblBasePriceValue As Single
      ' Same height split as the other leaves: 81.5 and below uses the first table.
      If (winProps.DV3_FrameHeightValue <= 81.5) Then
        dblBasePriceValue = winPMC.ContainingUnit.Width
        dblValue = DataAccess.LookupPricingDim("2023 BVP Triple Door Base Price OXO 7 610", "0", dblBasePriceValue, 0, dblLookup, m_iPriceBookID)
        dblBasePriceValue = dblValue
        winPMC.SetPriceModValue("Base Price", dblValue)
        Me.AddPricingHistory("Base Price", dblValue, iUnit, -1, -1, -1, "=", 89605, dblBasePriceValue, False)
      End If
      ' Above 81.5 the second table is used. The stored value and both history value slots receive
      ' the same looked-up price.
      If (winProps.DV3_FrameHeightValue > 81.5) Then
        dblBasePriceValue = winPMC.ContainingUnit.Width
        dblValue = DataAccess.LookupPricingDim("2023 BVP Triple Door Base Price OXO 7 80", "0", dblBasePriceValue, 0, dblLookup, m_iPriceBookID)
        dblBasePriceValue = dblValue
        winPMC.SetPriceModValue("Base Price", dblValue)
        Me.AddPricingHistory("Base Price", dblValue, iUnit, -1, -1, -1, "=", 89606, dblBasePriceValue, False)
      End If
    End Sub

  End Class
