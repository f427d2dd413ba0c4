' Sets a fixed Base Price for one window unit based on its frame width, and each method carries
' its own amounts. Each method tests the width against two bands: above 0 up to 59.375, and above
' 59.375 up to 70.375. These tests apply only while the width field is visible. The matching band
' writes its amount into the unit's PriceModContainer and logs the same amount through
' AddPricingHistory, tagged with the unit index. Widths outside both bands leave the container
' untouched.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region " PB4 - Impact - Aluma (P109) "
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R62709(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The bands meet at 59.375 with <= here and > below, so a width of exactly 59.375 prices
        ' in this band and at most one branch runs.
        If winProps.DV9_FrameWidthValue <= 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim dblPrice As Single
            Dim dblNewPrice As Single
            'Price formula for Base Price
            dblPrice = 0
            dblPrice += 775
            dblNewPrice = dblPrice
            'Set price information
            winPMC.SetPriceModValue("Base Price", dblPrice)
            ' The old and new values logged are equal because the formula starts at zero and adds
            ' a single constant.
            AddPricingHistory("Base Price", dblPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 62714, dblNewPrice, False)
        End If
        ' Example: a width of 60 fails the first test and passes here, giving 836; a width over
        ' 70.375 matches neither, and no Base Price is set.
        If winProps.DV9_FrameWidthValue > 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim dblPrice As Single
            Dim dblNewPrice As Single
            'Price formula for Base Price
            dblPrice = 0
            dblPrice += 836
            dblNewPrice = dblPrice
            'Set price information
            winPMC.SetPriceModValue("Base Price", dblPrice)
            AddPricingHistory("Base Price", dblPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 62710, dblNewPrice, False)
        End If
    End Sub
#End Region

#Region " PB4 - Impact - Enhanced White (P109) "
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R62715(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' This method uses the same width bands as the one above, with 787 for the lower band.
        If winProps.DV9_FrameWidthValue <= 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim dblPrice As Single
            Dim dblNewPrice As Single
            'Price formula for Base Price
            dblPrice = 0
            dblPrice += 787
            dblNewPrice = dblPrice
            'Set price information
            winPMC.SetPriceModValue("Base Price", dblPrice)
            AddPricingHistory("Base Price", dblPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 61057, dblNewPrice, False)
        End If
        ' A width of 60 here yields 846.
        If winProps.DV9_FrameWidthValue > 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim dblPrice As Single
            Dim dblNewPrice As Single
            'Price formula for Base Price
            dblPrice = 0
            dblPrice += 846
            dblNewPrice = dblPrice
            'Set price information
            winPMC.SetPriceModValue("Base Price", dblPrice)
            AddPricingHistory("Base Price", dblPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 62716, dblNewPrice, False)
        End If
    End Sub
#End Region

End Class
