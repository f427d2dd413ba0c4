' Sets a window's "Base Price" price mod from fixed price tables chosen by product type, base jamb
' depth answer, frame height and frame width. GeneratePriceMods_PB4_R56135 splits on whether the
' product is ORIX_PictureWindow, the jamb-depth methods pick a height method, and each leaf method
' walks contiguous width bands. A matching band writes one constant to winPMC and logs it through
' AddPricingHistory with its own rule number. GeneratePriceMods_PB4_R60051 is a separate leaf
' covering widths up to 50 with no height or jamb test. Inputs that fall outside every band leave
' the container and the history untouched, and wsProps and gaProps are passed along but never read
' here.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Prices frame widths up to 50 in four bands, and only while the free frame width field is
    ''' visible. In each block the outer If tests the band's upper cap and the inner If its floor,
    ''' so each band is the half-open range (floor, cap]. For example, a width of 40 fails the
    ''' 32.5625 and 38.0625 caps, passes the 44.5625 cap and the &gt; 38.0625 floor, and so sets
    ''' Base Price to 617. A width of exactly 32.5625 lands in the first band at 438, because the
    ''' second band needs a width strictly above 32.5625.
    ''' </summary>
    <JitInPKCaching()> _
Private Sub GeneratePriceMods_PB4_R60051(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' First band, (0, 32.5625]. The IsVisible test is repeated in both Ifs, so hiding the
        ' field skips the band whichever way the width compares. A width of zero or less passes
        ' this cap but fails the inner > 0 floor, so it sets nothing.
        If (((winProps.DV9_FrameWidthValue <= 32.5625) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
            Dim fPrevCalcVal As Single
            Dim fThisLogicPricing As Single
            If (((winProps.DV9_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
                ' The accumulator starts at zero and gets one constant added, so the band's price
                ' is that constant alone, and no earlier value in winPMC feeds into it.
                fThisLogicPricing = 0
                fThisLogicPricing = (fThisLogicPricing + 438) '  <>UnitRule<>ORIX-PriceModGroup<>ORIXRule<>Price<>GeneratePriceMods<>And IsVisible/Enabled & FrameWidth Logic<>Price<>
                ' Copied only after the sum is final, so the history entry carries the same figure
                ' as both the new value and the previous calculated value.
                fPrevCalcVal = fThisLogicPricing
                ' Uses the same "Base Price" key that is passed to AddPricingHistory on the next
                ' line, so the stored value and its logged entry stay paired.
                winPMC.SetPriceModValue("Base Price", fThisLogicPricing)
                ' iUnit is converted to Single for the history, "=" records the value as a direct
                ' assignment, and the numeric argument is different for each band, so the log
                ' shows which band fired.
                Me.AddPricingHistory("Base Price", fThisLogicPricing, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 60049, fPrevCalcVal)
            End If
        End If
        ' Second band, (32.5625, 38.0625]. Its floor must equal the previous band's cap. A smaller
        ' floor would let two blocks both set and log Base Price, and a larger one would leave a
        ' gap where nothing is priced.
        If (((winProps.DV9_FrameWidthValue <= 38.0625) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
            Dim fPrevCalcVal As Single
            Dim fThisLogicPricing As Single
            If (((winProps.DV9_FrameWidthValue > 32.5625) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
                fThisLogicPricing = 0
                fThisLogicPricing = (fThisLogicPricing + 471) '  <>UnitRule<>ORIX-PriceModGroup<>ORIXRule<>Price<>GeneratePriceMods<>And IsVisible/Enabled & FrameWidth Logic<>Price<>
                fPrevCalcVal = fThisLogicPricing
                winPMC.SetPriceModValue("Base Price", fThisLogicPricing)
                Me.AddPricingHistory("Base Price", fThisLogicPricing, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 60052, fPrevCalcVal)
            End If
        End If
        ' Third band, (38.0625, 44.5625], priced at 617.
        If (((winProps.DV9_FrameWidthValue <= 44.5625) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
            Dim fPrevCalcVal As Single
            Dim fThisLogicPricing As Single
            If (((winProps.DV9_FrameWidthValue > 38.0625) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
                fThisLogicPricing = 0
                fThisLogicPricing = (fThisLogicPricing + 617) '  <>UnitRule<>ORIX-PriceModGroup<>ORIXRule<>Price<>GeneratePriceMods<>And IsVisible/Enabled & FrameWidth Logic<>Price<>
                fPrevCalcVal = fThisLogicPricing
                winPMC.SetPriceModValue("Base Price", fThisLogicPricing)
                Me.AddPricingHistory("Base Price", fThisLogicPricing, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 60058, fPrevCalcVal)
            End If
        End If
        ' Last band, (44.5625, 50]. A width above 50, or a hidden free-width field, writes no Base
        ' Price and adds no history in this method.
        If (((winProps.DV9_FrameWidthValue <= 50) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
            Dim fPrevCalcVal As Single
            Dim fThisLogicPricing As Single
            If (((winProps.DV9_FrameWidthValue > 44.5625) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
                fThisLogicPricing = 0
                fThisLogicPricing = (fThisLogicPricing + 872) '  <>UnitRule<>ORIX-PriceModGroup<>ORIXRule<>Price<>GeneratePriceMods<>And IsVisible/Enabled & FrameWidth Logic<>Price<>
                fPrevCalcVal = fThisLogicPricing
                winPMC.SetPriceModValue("Base Price", fThisLogicPricing)
                Me.AddPricingHistory("Base Price", fThisLogicPricing, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 60054, fPrevCalcVal)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Routes on product type. The two conditions are exact complements, so exactly one branch
    ''' runs: ORIX_PictureWindow goes to R60061 and every other type goes to R60235. Both routes
    ''' receive the same five arguments unchanged.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R56135(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If (((Not (winProps.iPType = ProductTypes.ORIX_PictureWindow)))) Then
            GeneratePriceMods_PB4_R60235(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (((winProps.iPType = ProductTypes.ORIX_PictureWindow))) Then
            GeneratePriceMods_PB4_R60061(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Chooses the price tables for non-picture windows by base jamb depth. "5 3/8"" uses R59565,
    ''' and "6 5/8"" and "7 1/4"" share R59579. Any other answer matches neither If, so no Base
    ''' Price is set.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60235(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The doubled quote inside the literal is how Visual Basic writes one inch mark, so the
        ' stored answer must end with the inch mark to match.
        If (((winProps.QV7_Frame_BaseJambDepthAnswer = "5 3/8"""))) Then
            GeneratePriceMods_PB4_R59565(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (((winProps.QV7_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse ((winProps.QV7_Frame_BaseJambDepthAnswer = "7 1/4""")))) Then
            GeneratePriceMods_PB4_R59579(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Splits the 5 3/8 depth by frame height: (0, 79.1875] goes to R59564 and (79.1875, 81.1875]
    ''' goes to R59572. Unlike R60062, there is no IsVisible test on the height field here. A height
    ''' of zero or less, or above 81.1875, reaches no width table. For example, a height of 80 fails
    ''' the first range and passes the second, so R59572 prices the window.
    ''' </summary>
    <JitInPKCaching()> _
Private Sub GeneratePriceMods_PB4_R59565(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The floor and cap here must match those in R59579, since both methods use the same
        ' height split for their own depth tables.
        If (((winProps.DV8_FrameHeightValue > 0) AndAlso (winProps.DV8_FrameHeightValue <= 79.1875))) Then
            GeneratePriceMods_PB4_R59564(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (((winProps.DV8_FrameHeightValue > 79.1875) AndAlso (winProps.DV8_FrameHeightValue <= 81.1875))) Then
            GeneratePriceMods_PB4_R59572(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Six width bands for the shorter 5 3/8 frames. The nesting is the reverse of R60051: the
    ''' outer If tests the floor and the inner If the cap, but each band is still (floor, cap]. A
    ''' width of 59.375 prices at 1240, while 59.4 fails the first cap and passes the second floor,
    ''' giving 1327. Widths above 121.9375 set nothing.
    ''' </summary>
    <JitInPKCaching()> _
Private Sub GeneratePriceMods_PB4_R59564(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If (((winProps.DV9_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
            Dim fPrevCalcVal As Single
            Dim fThisLogicPricing As Single
            If (((winProps.DV9_FrameWidthValue <= 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
                fThisLogicPricing = 0
                fThisLogicPricing = (fThisLogicPricing + 1240) '  <>UnitRule<>ORIX-PriceModGroup<>ORIXRule<>Price<>GeneratePriceMods<>And IsVisible/Enabled & FrameWidth Logic<>Price<>
                fPrevCalcVal = fThisLogicPricing
                winPMC.SetPriceModValue("Base Price", fThisLogicPricing)
                Me.AddPricingHistory("Base Price", fThisLogicPricing, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 60234, fPrevCalcVal)
            End If
        End If
        ' The same six boundaries, 59.375 through 121.9375, appear in R59572, R59580 and R59587,
        ' where only the prices differ. A boundary moved here will not move in those methods.
        If (((winProps.DV9_FrameWidthValue > 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
            Dim fPrevCalcVal As Single
            Dim fThisLogicPricing As Single
            If (((winProps.DV9_FrameWidthValue <= 70.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
                fThisLogicPricing = 0
                fThisLogicPricing = (fThisLogicPricing + 1327) '  <>UnitRule<>ORIX-PriceModGroup<>ORIXRule<>Price<>GeneratePriceMods<>And IsVisible/Enabled & FrameWidth Logic<>Price<>
                fPrevCalcVal = fThisLogicPricing
                winPMC.SetPriceModValue("Base Price", fThisLogicPricing)
                Me.AddPricingHistory("Base Price", fThisLogicPricing, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 59566, fPrevCalcVal)
            End If
        End If
        ' Band (70.375, 83.375]. Its price of 1743 equals the matching band in R59572.
        If (((winProps.DV9_FrameWidthValue > 70.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
            Dim fPrevCalcVal As Single
            Dim fThisLogicPricing As Single
            If (((winProps.DV9_FrameWidthValue <= 83.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
                fThisLogicPricing = 0
                fThisLogicPricing = (fThisLogicPricing + 1743) '  <>UnitRule<>ORIX-PriceModGroup<>ORIXRule<>Price<>GeneratePriceMods<>And IsVisible/Enabled & FrameWidth Logic<>Price<>
                fPrevCalcVal = fThisLogicPricing
                winPMC.SetPriceModValue("Base Price", fThisLogicPricing)
                Me.AddPricingHistory("Base Price", fThisLogicPricing, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 59567, fPrevCalcVal)
            End If
        End If
        If (((winProps.DV9_FrameWidthValue > 83.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
            Dim fPrevCalcVal As Single
            Dim fThisLogicPricing As Single
            If (((winProps.DV9_FrameWidthValue <= 94.25) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
                fThisLogicPricing = 0
                fThisLogicPricing = (fThisLogicPricing + 1958) '  <>UnitRule<>ORIX-PriceModGroup<>ORIXRule<>Price<>GeneratePriceMods<>And IsVisible/Enabled & FrameWidth Logic<>Price<>
                fPrevCalcVal = fThisLogicPricing
                winPMC.SetPriceModValue("Base Price", fThisLogicPricing)
                Me.AddPricingHistory("Base Price", fThisLogicPricing, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 59568, fPrevCalcVal)
            End If
        End If
        ' Band (94.25, 102.4375], priced at 2399.
        If (((winProps.DV9_FrameWidthValue > 94.25) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
            Dim fPrevCalcVal As Single
            Dim fThisLogicPricing As Single
            If (((winProps.DV9_FrameWidthValue <= 102.4375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
                fThisLogicPricing = 0
                fThisLogicPricing = (fThisLogicPricing + 2399) '  <>UnitRule<>ORIX-PriceModGroup<>ORIXRule<>Price<>GeneratePriceMods<>And IsVisible/Enabled & FrameWidth Logic<>Price<>
                fPrevCalcVal = fThisLogicPricing
                winPMC.SetPriceModValue("Base Price", fThisLogicPricing)
                Me.AddPricingHistory("Base Price", fThisLogicPricing, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 59569, fPrevCalcVal)
            End If
        End If
        ' Top band, (102.4375, 121.9375]. There is no open-ended band above it, so wider frames
        ' get no Base Price from this table.
        If (((winProps.DV9_FrameWidthValue > 102.4375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
            Dim fPrevCalcVal As Single
            Dim fThisLogicPricing As Single
            If (((winProps.DV9_FrameWidthValue <= 121.9375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
                fThisLogicPricing = 0
                fThisLogicPricing = (fThisLogicPricing + 2683) '  <>UnitRule<>ORIX-PriceModGroup<>ORIXRule<>Price<>GeneratePriceMods<>And IsVisible/Enabled & FrameWidth Logic<>Price<>
                fPrevCalcVal = fThisLogicPricing
                winPMC.SetPriceModValue("Base Price", fThisLogicPricing)
                Me.AddPricingHistory("Base Price", fThisLogicPricing, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 59570, fPrevCalcVal)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Width table for 5 3/8 frames taller than 79.1875, up to 81.1875. Only the first two bands
    ''' cost more than in R59564 (1250 against 1240, and 1339 against 1327). The upper four prices,
    ''' from 1743 to 2683, are the same in both tables.
    ''' </summary>
    <JitInPKCaching()> _
Private Sub GeneratePriceMods_PB4_R59572(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Band (0, 59.375]. The > 0 floor is tested in the outer If here, so a zero width stops
        ' before the cap check.
        If (((winProps.DV9_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
            Dim fPrevCalcVal As Single
            Dim fThisLogicPricing As Single
            If (((winProps.DV9_FrameWidthValue <= 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
                fThisLogicPricing = 0
                fThisLogicPricing = (fThisLogicPricing + 1250) '  <>UnitRule<>ORIX-PriceModGroup<>ORIXRule<>Price<>GeneratePriceMods<>And IsVisible/Enabled & FrameWidth Logic<>Price<>
                fPrevCalcVal = fThisLogicPricing
                winPMC.SetPriceModValue("Base Price", fThisLogicPricing)
                Me.AddPricingHistory("Base Price", fThisLogicPricing, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 59573, fPrevCalcVal)
            End If
        End If
        If (((winProps.DV9_FrameWidthValue > 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
            Dim fPrevCalcVal As Single
            Dim fThisLogicPricing As Single
            If (((winProps.DV9_FrameWidthValue <= 70.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
                fThisLogicPricing = 0
                fThisLogicPricing = (fThisLogicPricing + 1339) '  <>UnitRule<>ORIX-PriceModGroup<>ORIXRule<>Price<>GeneratePriceMods<>And IsVisible/Enabled & FrameWidth Logic<>Price<>
                fPrevCalcVal = fThisLogicPricing
                winPMC.SetPriceModValue("Base Price", fThisLogicPricing)
                Me.AddPricingHistory("Base Price", fThisLogicPricing, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 59574, fPrevCalcVal)
            End If
        End If
        If (((winProps.DV9_FrameWidthValue > 70.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
            Dim fPrevCalcVal As Single
            Dim fThisLogicPricing As Single
            If (((winProps.DV9_FrameWidthValue <= 83.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
                fThisLogicPricing = 0
                fThisLogicPricing = (fThisLogicPricing + 1743) '  <>UnitRule<>ORIX-PriceModGroup<>ORIXRule<>Price<>GeneratePriceMods<>And IsVisible/Enabled & FrameWidth Logic<>Price<>
                fPrevCalcVal = fThisLogicPricing
                winPMC.SetPriceModValue("Base Price", fThisLogicPricing)
                Me.AddPricingHistory("Base Price", fThisLogicPricing, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 59575, fPrevCalcVal)
            End If
        End If
        If (((winProps.DV9_FrameWidthValue > 83.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
            Dim fPrevCalcVal As Single
            Dim fThisLogicPricing As Single
            If (((winProps.DV9_FrameWidthValue <= 94.25) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
                fThisLogicPricing = 0
                fThisLogicPricing = (fThisLogicPricing + 1958) '  <>UnitRule<>ORIX-PriceModGroup<>ORIXRule<>Price<>GeneratePriceMods<>And IsVisible/Enabled & FrameWidth Logic<>Price<>
                fPrevCalcVal = fThisLogicPricing
                winPMC.SetPriceModValue("Base Price", fThisLogicPricing)
                Me.AddPricingHistory("Base Price", fThisLogicPricing, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 59576, fPrevCalcVal)
            End If
        End If
        If (((winProps.DV9_FrameWidthValue > 94.25) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
            Dim fPrevCalcVal As Single
            Dim fThisLogicPricing As Single
            If (((winProps.DV9_FrameWidthValue <= 102.4375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
                fThisLogicPricing = 0
                fThisLogicPricing = (fThisLogicPricing + 2399) '  <>UnitRule<>ORIX-PriceModGroup<>ORIXRule<>Price<>GeneratePriceMods<>And IsVisible/Enabled & FrameWidth Logic<>Price<>
                fPrevCalcVal = fThisLogicPricing
                winPMC.SetPriceModValue("Base Price", fThisLogicPricing)
                Me.AddPricingHistory("Base Price", fThisLogicPricing, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 59571, fPrevCalcVal)
            End If
        End If
        If (((winProps.DV9_FrameWidthValue > 102.4375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
            Dim fPrevCalcVal As Single
            Dim fThisLogicPricing As Single
            If (((winProps.DV9_FrameWidthValue <= 121.9375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
                fThisLogicPricing = 0
                fThisLogicPricing = (fThisLogicPricing + 2683) '  <>UnitRule<>ORIX-PriceModGroup<>ORIXRule<>Price<>GeneratePriceMods<>And IsVisible/Enabled & FrameWidth Logic<>Price<>
                fPrevCalcVal = fThisLogicPricing
                winPMC.SetPriceModValue("Base Price", fThisLogicPricing)
                Me.AddPricingHistory("Base Price", fThisLogicPricing, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 59577, fPrevCalcVal)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Height split for the 6 5/8 and 7 1/4 depths. The conditions are written in a different order
    ''' from R59565, but they describe the same ranges: (0, 79.1875] goes to R59580 and (79.1875,
    ''' 81.1875] goes to R59587.
    ''' </summary>
    <JitInPKCaching()> _
Private Sub GeneratePriceMods_PB4_R59579(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If (((winProps.DV8_FrameHeightValue > 0) AndAlso (winProps.DV8_FrameHeightValue <= 79.1875))) Then
            GeneratePriceMods_PB4_R59580(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The cap comes first and the floor second in this line. Because AndAlso needs both, the
        ' range is still (79.1875, 81.1875].
        If (((winProps.DV8_FrameHeightValue <= 81.1875) AndAlso (winProps.DV8_FrameHeightValue > 79.1875))) Then
            GeneratePriceMods_PB4_R59587(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Width table for the deeper jambs on shorter frames. Every band here costs more than the same
    ''' band in R59564, for example 1263 against 1240 at widths up to 59.375, and 2710 against 2683
    ''' at the top band. The boundaries and nesting match R59564.
    ''' </summary>
    <JitInPKCaching()> _
Private Sub GeneratePriceMods_PB4_R59580(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Band (0, 59.375], priced at 1263.
        If (((winProps.DV9_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
            Dim fPrevCalcVal As Single
            Dim fThisLogicPricing As Single
            If (((winProps.DV9_FrameWidthValue <= 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
                fThisLogicPricing = 0
                fThisLogicPricing = (fThisLogicPricing + 1263) '  <>UnitRule<>ORIX-PriceModGroup<>ORIXRule<>Price<>GeneratePriceMods<>And IsVisible/Enabled & FrameWidth Logic<>Price<>
                fPrevCalcVal = fThisLogicPricing
                winPMC.SetPriceModValue("Base Price", fThisLogicPricing)
                Me.AddPricingHistory("Base Price", fThisLogicPricing, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 59578, fPrevCalcVal)
            End If
        End If
        If (((winProps.DV9_FrameWidthValue > 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
            Dim fPrevCalcVal As Single
            Dim fThisLogicPricing As Single
            If (((winProps.DV9_FrameWidthValue <= 70.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
                fThisLogicPricing = 0
                fThisLogicPricing = (fThisLogicPricing + 1352) '  <>UnitRule<>ORIX-PriceModGroup<>ORIXRule<>Price<>GeneratePriceMods<>And IsVisible/Enabled & FrameWidth Logic<>Price<>
                fPrevCalcVal = fThisLogicPricing
                winPMC.SetPriceModValue("Base Price", fThisLogicPricing)
                Me.AddPricingHistory("Base Price", fThisLogicPricing, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 59581, fPrevCalcVal)
            End If
        End If
        If (((winProps.DV9_FrameWidthValue > 70.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
            Dim fPrevCalcVal As Single
            Dim fThisLogicPricing As Single
            If (((winProps.DV9_FrameWidthValue <= 83.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
                fThisLogicPricing = 0
                fThisLogicPricing = (fThisLogicPricing + 1766) '  <>UnitRule<>ORIX-PriceModGroup<>ORIXRule<>Price<>GeneratePriceMods<>And IsVisible/Enabled & FrameWidth Logic<>Price<>
                fPrevCalcVal = fThisLogicPricing
                winPMC.SetPriceModValue("Base Price", fThisLogicPricing)
                Me.AddPricingHistory("Base Price", fThisLogicPricing, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 59582, fPrevCalcVal)
            End If
        End If
        If (((winProps.DV9_FrameWidthValue > 83.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
            Dim fPrevCalcVal As Single
            Dim fThisLogicPricing As Single
            If (((winProps.DV9_FrameWidthValue <= 94.25) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
                fThisLogicPricing = 0
                fThisLogicPricing = (fThisLogicPricing + 1983) '  <>UnitRule<>ORIX-PriceModGroup<>ORIXRule<>Price<>GeneratePriceMods<>And IsVisible/Enabled & FrameWidth Logic<>Price<>
                fPrevCalcVal = fThisLogicPricing
                winPMC.SetPriceModValue("Base Price", fThisLogicPricing)
                Me.AddPricingHistory("Base Price", fThisLogicPricing, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 59583, fPrevCalcVal)
            End If
        End If
        ' Band (94.25, 102.4375], priced at 2426.
        If (((winProps.DV9_FrameWidthValue > 94.25) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
            Dim fPrevCalcVal As Single
            Dim fThisLogicPricing As Single
            If (((winProps.DV9_FrameWidthValue <= 102.4375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
                fThisLogicPricing = 0
                fThisLogicPricing = (fThisLogicPricing + 2426) '  <>UnitRule<>ORIX-PriceModGroup<>ORIXRule<>Price<>GeneratePriceMods<>And IsVisible/Enabled & FrameWidth Logic<>Price<>
                fPrevCalcVal = fThisLogicPricing
                winPMC.SetPriceModValue("Base Price", fThisLogicPricing)
                Me.AddPricingHistory("Base Price", fThisLogicPricing, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 59584, fPrevCalcVal)
            End If
        End If
        If (((winProps.DV9_FrameWidthValue > 102.4375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
            Dim fPrevCalcVal As Single
            Dim fThisLogicPricing As Single
            If (((winProps.DV9_FrameWidthValue <= 121.9375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
                fThisLogicPricing = 0
                fThisLogicPricing = (fThisLogicPricing + 2710) '  <>UnitRule<>ORIX-PriceModGroup<>ORIXRule<>Price<>GeneratePriceMods<>And IsVisible/Enabled & FrameWidth Logic<>Price<>
                fPrevCalcVal = fThisLogicPricing
                winPMC.SetPriceModValue("Base Price", fThisLogicPricing)
                Me.AddPricingHistory("Base Price", fThisLogicPricing, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 59585, fPrevCalcVal)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Width table for the deeper jambs on taller frames. The first two bands cost 1275 and 1362,
    ''' above R59580's 1263 and 1352. From 70.375 upward the prices equal R59580's: 1766, 1983, 2426
    ''' and 2710.
    ''' </summary>
    <JitInPKCaching()> _
Private Sub GeneratePriceMods_PB4_R59587(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Band (0, 59.375], priced at 1275.
        If (((winProps.DV9_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
            Dim fPrevCalcVal As Single
            Dim fThisLogicPricing As Single
            If (((winProps.DV9_FrameWidthValue <= 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
                fThisLogicPricing = 0
                fThisLogicPricing = (fThisLogicPricing + 1275) '  <>UnitRule<>ORIX-PriceModGroup<>ORIXRule<>Price<>GeneratePriceMods<>And IsVisible/Enabled & FrameWidth Logic<>Price<>
                fPrevCalcVal = fThisLogicPricing
                winPMC.SetPriceModValue("Base Price", fThisLogicPricing)
                Me.AddPricingHistory("Base Price", fThisLogicPricing, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 59588, fPrevCalcVal)
            End If
        End If
        If (((winProps.DV9_FrameWidthValue > 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
            Dim fPrevCalcVal As Single
            Dim fThisLogicPricing As Single
            If (((winProps.DV9_FrameWidthValue <= 70.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
                fThisLogicPricing = 0
                fThisLogicPricing = (fThisLogicPricing + 1362) '  <>UnitRule<>ORIX-PriceModGroup<>ORIXRule<>Price<>GeneratePriceMods<>And IsVisible/Enabled & FrameWidth Logic<>Price<>
                fPrevCalcVal = fThisLogicPricing
                winPMC.SetPriceModValue("Base Price", fThisLogicPricing)
                Me.AddPricingHistory("Base Price", fThisLogicPricing, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 59589, fPrevCalcVal)
            End If
        End If
        If (((winProps.DV9_FrameWidthValue > 70.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
            Dim fPrevCalcVal As Single
            Dim fThisLogicPricing As Single
            If (((winProps.DV9_FrameWidthValue <= 83.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
                fThisLogicPricing = 0
                fThisLogicPricing = (fThisLogicPricing + 1766) '  <>UnitRule<>ORIX-PriceModGroup<>ORIXRule<>Price<>GeneratePriceMods<>And IsVisible/Enabled & FrameWidth Logic<>Price<>
                fPrevCalcVal = fThisLogicPricing
                winPMC.SetPriceModValue("Base Price", fThisLogicPricing)
                Me.AddPricingHistory("Base Price", fThisLogicPricing, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 59590, fPrevCalcVal)
            End If
        End If
        If (((winProps.DV9_FrameWidthValue > 83.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
            Dim fPrevCalcVal As Single
            Dim fThisLogicPricing As Single
            If (((winProps.DV9_FrameWidthValue <= 94.25) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
                fThisLogicPricing = 0
                fThisLogicPricing = (fThisLogicPricing + 1983) '  <>UnitRule<>ORIX-PriceModGroup<>ORIXRule<>Price<>GeneratePriceMods<>And IsVisible/Enabled & FrameWidth Logic<>Price<>
                fPrevCalcVal = fThisLogicPricing
                winPMC.SetPriceModValue("Base Price", fThisLogicPricing)
                Me.AddPricingHistory("Base Price", fThisLogicPricing, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 59591, fPrevCalcVal)
            End If
        End If
        If (((winProps.DV9_FrameWidthValue > 94.25) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
            Dim fPrevCalcVal As Single
            Dim fThisLogicPricing As Single
            If (((winProps.DV9_FrameWidthValue <= 102.4375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
                fThisLogicPricing = 0
                fThisLogicPricing = (fThisLogicPricing + 2426) '  <>UnitRule<>ORIX-PriceModGroup<>ORIXRule<>Price<>GeneratePriceMods<>And IsVisible/Enabled & FrameWidth Logic<>Price<>
                fPrevCalcVal = fThisLogicPricing
                winPMC.SetPriceModValue("Base Price", fThisLogicPricing)
                Me.AddPricingHistory("Base Price", fThisLogicPricing, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 59592, fPrevCalcVal)
            End If
        End If
        ' Top band, (102.4375, 121.9375]. Widths beyond it leave Base Price unset, as in the other
        ' width tables.
        If (((winProps.DV9_FrameWidthValue > 102.4375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
            Dim fPrevCalcVal As Single
            Dim fThisLogicPricing As Single
            If (((winProps.DV9_FrameWidthValue <= 121.9375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)))) Then
                fThisLogicPricing = 0
                fThisLogicPricing = (fThisLogicPricing + 2710) '  <>UnitRule<>ORIX-PriceModGroup<>ORIXRule<>Price<>GeneratePriceMods<>And IsVisible/Enabled & FrameWidth Logic<>Price<>
                fPrevCalcVal = fThisLogicPricing
                winPMC.SetPriceModValue("Base Price", fThisLogicPricing)
                Me.AddPricingHistory("Base Price", fThisLogicPricing, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 59586, fPrevCalcVal)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Jamb-depth routing for ORIX_PictureWindow. It matches the same three answer strings as
    ''' R60235 but sends them to R60062 and R60073 instead. An answer that matches neither literal
    ''' prices nothing.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60061(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If (((winProps.QV7_Frame_BaseJambDepthAnswer = "5 3/8"""))) Then
            GeneratePriceMods_PB4_R60062(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (((winProps.QV7_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse ((winProps.QV7_Frame_BaseJambDepthAnswer = "7 1/4""")))) Then
            GeneratePriceMods_PB4_R60073(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Height split for picture windows with the 5 3/8 depth. It uses the same 79.1875 and 81.1875
    ''' boundaries as R59565, but both branches also need the free frame height field to be visible.
    ''' When that field is hidden, neither R60063 nor R60068 is called, whatever the height value.
    ''' </summary>
    <JitInPKCaching()> _
Private Sub GeneratePriceMods_PB4_R60062(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' IsVisible(D8_FrameHeightFree) appears twice in one AndAlso chain. Testing it once would
        ' give the same result, because the field does not change between the two checks.
        If ((((winProps.DV8_FrameHeightValue <= 79.1875) AndAlso (IsVisible(winProps.D8_FrameHeightFree))) AndAlso ((winProps.DV8_FrameHeightValue > 0) AndAlso (IsVisible(winProps.D8_FrameHeightFree))))) Then
            GeneratePriceMods_PB4_R60063(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Taller range, (79.1875, 81.1875], also gated on height visibility. A visible height of
        ' 82 fails both this test and the one above, so nothing is priced.
        If ((((winProps.DV8_FrameHeightValue > 79.1875) AndAlso (IsVisible(winProps.D8_FrameHeightFree))) AndAlso ((winProps.DV8_FrameHeightValue <= 81.1875) AndAlso (IsVisible(winProps.D8_FrameHeightFree))))) Then
            GeneratePriceMods_PB4_R60068(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

End Class
