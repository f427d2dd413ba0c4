' Sets the stock and non-stock LowE-Plus glass price modifiers for a window by walking a decision
' tree over its series ID, operating-panel answer, frame width and frame height. Control enters at
' the series dispatcher. For series 5, 4, 21 and 22 it passes through a panel-type split and a
' four-band width split, and ends in a leaf that picks one of two height bands and writes one
' fixed amount to both modifiers in winPMC. Each write is paired with an AddPricingHistory entry
' carrying the same amount, the "=" operator and an integer that differs per branch. The methods
' use only locals and read only winProps, and a branch fires only when the question or dimension
' it tests is visible.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Mulled Series"
    ''' <summary>
    ''' Prices both glass modifiers at a flat 809 in either height band, so the height test decides
    ''' only whether anything is written and which history integers are recorded.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R85883(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Height bands split at 81.1875: this <= test and the > test below are complementary, so a
        ' visible height matches exactly one of them, and a height of exactly 81.1875 belongs to
        ' the lower band.
        If winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
            Dim fPreviousPrice As Single
            Dim fTotalPrice As Single

            ' The total is reset to 0 before each modifier so the stock and non-stock amounts
            ' never accumulate; 0 + 809 gives 809.
            fTotalPrice = 0
            fTotalPrice += 809
            ' fPreviousPrice is captured after the addition, so it equals the amount just set (809
            ' here) and the history call receives the same figure twice.
            fPreviousPrice = fTotalPrice
            ' Because the height branches are exclusive, each modifier name is set at most once
            ' per call of this method.
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fTotalPrice)
            ' The integer argument (85884 here) is different in every AddPricingHistory call in
            ' this file, so the history shows which branch produced an amount even when two
            ' branches write the same value.
            AddPricingHistory("LowE-Plus Glass - Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 85884, fPreviousPrice, False)

            ' The non-stock modifier is built the same way from a fresh zero; in every leaf of
            ' this file it receives the same amount as the stock modifier.
            fTotalPrice = 0
            fTotalPrice += 809
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 85913, fPreviousPrice, False)
        End If
        ' Upper height band; here it repeats 809 and differs from the branch above only in the
        ' history integers 85885 and 85914.
        If winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
            Dim fPreviousPrice As Single
            Dim fTotalPrice As Single

            fTotalPrice = 0
            fTotalPrice += 809
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 85885, fPreviousPrice, False)

            fTotalPrice = 0
            fTotalPrice += 809
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 85914, fPreviousPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Same two-band height lookup with a height-dependent price: 887 up to 81.1875 and 1166 above
    ''' it. A height of 82, for example, fails the &lt;= test, passes the &gt; test and sets both
    ''' modifiers to 1166.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R85886(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
            Dim fPreviousPrice As Single
            Dim fTotalPrice As Single

            fTotalPrice = 0
            fTotalPrice += 887
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 85887, fPreviousPrice, False)

            fTotalPrice = 0
            fTotalPrice += 887
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 85915, fPreviousPrice, False)
        End If
        If winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
            Dim fPreviousPrice As Single
            Dim fTotalPrice As Single

            fTotalPrice = 0
            fTotalPrice += 1166
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 85888, fPreviousPrice, False)

            fTotalPrice = 0
            fTotalPrice += 1166
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 85916, fPreviousPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Entry point of the tree, routing on iSeriesID alone. The two ID sets share no member, so at
    ''' most one sub-tree runs, and any series ID outside both sets leaves winPMC and the pricing
    ''' history unchanged.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R85889(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 Then
            ' wsProps and gaProps are forwarded unchanged; the leaf methods below read only
            ' winProps.
            GeneratePriceMods_PB7_R86588(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 24 OrElse winProps.iSeriesID = 23 Then
            GeneratePriceMods_PB7_R86613(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
#End Region

#Region "Mulled Series"

    ''' <summary>
    ''' Chooses between the ordinary width table and the center-panel width table from the
    ''' operating-panel answer. Once the question is visible the two conditions are complements, so
    ''' exactly one sub-tree runs; if Q32_UnitType_OperatingPanelExteriorView is not visible,
    ''' neither runs and nothing is priced.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R86588(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Both parenthesised halves must hold, so any answer other than the two center-panel
        ' strings goes to the ordinary width table.
        If (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) AndAlso (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) Then
            GeneratePriceMods_PB7_R86586(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Either center-panel string is enough here, so left- and right-operating center panels
        ' share one price table.
        If (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) OrElse (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) Then
            GeneratePriceMods_PB7_R86590(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Four contiguous width bands with edges at 87.6875, 104.1875 and 123.6875, each lower bound
    ''' exclusive and each upper bound inclusive, so a visible width hits exactly one band. A width
    ''' of 100 fails the first test, passes the second (100 &gt; 87.6875 and 100 &lt;= 104.1875) and
    ''' is priced by GeneratePriceMods_PB7_R85893.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R86586(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' If D5_FrameWidthFree is not visible, none of the four bands fires and this path sets no
        ' glass modifier.
        If winProps.DV5_FrameWidthValue <= 87.6875 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            GeneratePriceMods_PB7_R85890(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.DV5_FrameWidthValue > 87.6875 AndAlso winProps.DV5_FrameWidthValue <= 104.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            GeneratePriceMods_PB7_R85893(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.DV5_FrameWidthValue > 104.1875 AndAlso winProps.DV5_FrameWidthValue <= 123.6875 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            GeneratePriceMods_PB7_R85896(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Open-ended top band: any visible width above 123.6875 goes to the 1330 / 1749 table.
        If winProps.DV5_FrameWidthValue > 123.6875 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            GeneratePriceMods_PB7_R85899(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

#End Region

#Region "Mulled Series"
    ''' <summary>
    ''' Narrowest ordinary-width band: 757 at or below height 81.1875 and 992 above.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R85890(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
            Dim fPreviousPrice As Single
            Dim fTotalPrice As Single

            fTotalPrice = 0
            fTotalPrice += 757
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 85891, fPreviousPrice, False)

            fTotalPrice = 0
            fTotalPrice += 757
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 85917, fPreviousPrice, False)
        End If
        ' A unit 80 wide and 85 high reaches this branch through the ordinary width table and gets
        ' 992 for both modifiers.
        If winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
            Dim fPreviousPrice As Single
            Dim fTotalPrice As Single

            fTotalPrice = 0
            fTotalPrice += 992
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 85892, fPreviousPrice, False)

            fTotalPrice = 0
            fTotalPrice += 992
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 85918, fPreviousPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Second ordinary-width band (above 87.6875 up to 104.1875): 902 for the lower height band and
    ''' 1176 above 81.1875.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R85893(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Continuing the width-100 example, a height of 70 passes this test and both modifiers
        ' become 902.
        If winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
            Dim fPreviousPrice As Single
            Dim fTotalPrice As Single

            fTotalPrice = 0
            fTotalPrice += 902
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 85894, fPreviousPrice, False)

            fTotalPrice = 0
            fTotalPrice += 902
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 85919, fPreviousPrice, False)
        End If
        ' Taller units in this width band cost 274 more, 1176 against 902.
        If winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
            Dim fPreviousPrice As Single
            Dim fTotalPrice As Single

            fTotalPrice = 0
            fTotalPrice += 1176
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 85895, fPreviousPrice, False)

            fTotalPrice = 0
            fTotalPrice += 1176
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 85920, fPreviousPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Third ordinary-width band (above 104.1875 up to 123.6875): both height bands carry 1213, so
    ''' for a visible height the amount does not depend on height.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R85896(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
            Dim fPreviousPrice As Single
            Dim fTotalPrice As Single

            fTotalPrice = 0
            fTotalPrice += 1213
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 85897, fPreviousPrice, False)

            fTotalPrice = 0
            fTotalPrice += 1213
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 85921, fPreviousPrice, False)
        End If
        ' Only the history integers 85898 and 85922, against 85897 and 85921 above, show that the
        ' taller band matched.
        If winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
            Dim fPreviousPrice As Single
            Dim fTotalPrice As Single

            fTotalPrice = 0
            fTotalPrice += 1213
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 85898, fPreviousPrice, False)

            fTotalPrice = 0
            fTotalPrice += 1213
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 85922, fPreviousPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Widest ordinary band (above 123.6875): 1330 at or below height 81.1875 and 1749 above.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R85899(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
            Dim fPreviousPrice As Single
            Dim fTotalPrice As Single

            fTotalPrice = 0
            fTotalPrice += 1330
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 85900, fPreviousPrice, False)

            fTotalPrice = 0
            fTotalPrice += 1330
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 85923, fPreviousPrice, False)
        End If
        ' The step between height bands here is 419 (1749 - 1330), the largest in the file; the
        ' others are 0, 235, 274 and 279.
        If winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
            Dim fPreviousPrice As Single
            Dim fTotalPrice As Single

            fTotalPrice = 0
            fTotalPrice += 1749
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 85901, fPreviousPrice, False)

            fTotalPrice = 0
            fTotalPrice += 1749
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 85924, fPreviousPrice, False)
        End If
    End Sub
#End Region

#Region "Mulled Series"

    ''' <summary>
    ''' Center-panel width table. Its edges, 89.125, 105.625 and 125.125, each sit 1.4375 above the
    ''' matching edge of the ordinary table in GeneratePriceMods_PB7_R86586. So a width of 88 lands
    ''' in the first band here but in the second ordinary band, 88 &gt; 87.6875. The bands are
    ''' contiguous and exclusive, and nothing fires when D5_FrameWidthFree is hidden.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R86590(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV5_FrameWidthValue <= 89.125 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            GeneratePriceMods_PB7_R86591(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Second center-panel band, from just above 89.125 to 105.625 inclusive.
        If winProps.DV5_FrameWidthValue > 89.125 AndAlso winProps.DV5_FrameWidthValue <= 105.625 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            GeneratePriceMods_PB7_R86598(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Third center-panel band, from just above 105.625 to 125.125 inclusive.
        If winProps.DV5_FrameWidthValue > 105.625 AndAlso winProps.DV5_FrameWidthValue <= 125.125 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            GeneratePriceMods_PB7_R86603(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Open-ended top band; a center-panel unit 126 wide reaches GeneratePriceMods_PB7_R86608.
        If winProps.DV5_FrameWidthValue > 125.125 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            GeneratePriceMods_PB7_R86608(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Narrowest center-panel band. The lower-height price of 757 and the taller-band price
    ''' of 992 match GeneratePriceMods_PB7_R85890. The
    ''' other three center-panel bands carry the same figures as their non-center-panel
    ''' counterparts.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R86591(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
            Dim fPreviousPrice As Single
            Dim fTotalPrice As Single

            fTotalPrice = 0
            fTotalPrice += 757
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fTotalPrice)
            ' The amount matches the ordinary table, but the history integer 86592 marks this as
            ' the center-panel path.
            AddPricingHistory("LowE-Plus Glass - Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 86592, fPreviousPrice, False)

            fTotalPrice = 0
            fTotalPrice += 757
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 86593, fPreviousPrice, False)
        End If
        ' For example, a center-panel unit 85 wide and 90 high lands here and is priced 992
        ' for both stock and non-stock glass.
        If winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
            Dim fPreviousPrice As Single
            Dim fTotalPrice As Single

            fTotalPrice = 0
            fTotalPrice += 992
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 86595, fPreviousPrice, False)

            fTotalPrice = 0
            fTotalPrice += 992
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 86597, fPreviousPrice, False)
        End If
    End Sub
#End Region

#Region "Mulled Series"
    ''' <summary>
    ''' Center-panel width above 89.125 up to 105.625: 902 at or below height 81.1875 and 1176
    ''' above.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R86598(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
            Dim fPreviousPrice As Single
            Dim fTotalPrice As Single

            fTotalPrice = 0
            fTotalPrice += 902
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 86599, fPreviousPrice, False)

            fTotalPrice = 0
            fTotalPrice += 902
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 86600, fPreviousPrice, False)
        End If
        ' A center-panel unit 104 wide and 100 high lands here, since 104 <= 105.625 and 100 >
        ' 81.1875, and gets 1176 for both modifiers.
        If winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
            Dim fPreviousPrice As Single
            Dim fTotalPrice As Single

            fTotalPrice = 0
            fTotalPrice += 1176
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 86601, fPreviousPrice, False)

            fTotalPrice = 0
            fTotalPrice += 1176
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 86602, fPreviousPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Center-panel width above 105.625 up to 125.125. Both height bands write 1213, so only the
    ''' history integers 86604/86605 versus 86606/86607 record which band matched.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R86603(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
            Dim fPreviousPrice As Single
            Dim fTotalPrice As Single

            fTotalPrice = 0
            fTotalPrice += 1213
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 86604, fPreviousPrice, False)

            fTotalPrice = 0
            fTotalPrice += 1213
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 86605, fPreviousPrice, False)
        End If
        If winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
            Dim fPreviousPrice As Single
            Dim fTotalPrice As Single

            fTotalPrice = 0
            fTotalPrice += 1213
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 86606, fPreviousPrice, False)

            fTotalPrice = 0
            fTotalPrice += 1213
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 86607, fPreviousPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Center-panel width above 125.125 with no upper limit: 1330 or 1749 by height.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R86608(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
            Dim fPreviousPrice As Single
            Dim fTotalPrice As Single

            fTotalPrice = 0
            fTotalPrice += 1330
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 86609, fPreviousPrice, False)

            fTotalPrice = 0
            fTotalPrice += 1330
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 86610, fPreviousPrice, False)
        End If
        ' A unit 130 wide and exactly 81.1875 high fails this strict > test, because the boundary
        ' belongs to the lower band, and is priced 1330.
        If winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
            Dim fPreviousPrice As Single
            Dim fTotalPrice As Single

            fTotalPrice = 0
            fTotalPrice += 1749
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 86611, fPreviousPrice, False)

            fTotalPrice = 0
            fTotalPrice += 1749
            fPreviousPrice = fTotalPrice
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", fTotalPrice)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", fTotalPrice, iUnit, -1, -1, -1, "=", 86612, fPreviousPrice, False)
        End If
    End Sub
#End Region
End Class
