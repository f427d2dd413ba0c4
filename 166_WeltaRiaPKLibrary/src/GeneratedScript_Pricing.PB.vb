' Sets and adjusts the window's "Base Price" price mod from its frame height, frame width,
' glazing-method answer, product type and series, and logs each change through AddPricingHistory.
' Only compiled when EXCLUDE_PB_PRODUCT is not defined. R65618 is the main chain: it branches on
' the glazing answer into one of two product-type dispatchers (R65623 or R65619). Those branch on
' iPType 24, 25 or 26 into width-band tables that overwrite Base Price with a fixed amount. Back
' in R65618, a 0.95 multiplier and a flat +154 are then applied to that result, so the overwrite
' steps must run before the "x" and "+" steps or the adjustments would be thrown away. R82050
' follows the same dispatch-then-add order with a +120.
#If Not EXCLUDE_PB_PRODUCT Then
Imports System
Imports System.Math
Imports ZALDETIA.DataServices
Imports ZALDETIA.Services
Imports ZALDETIA.DataLayer
Imports ZALDETIA.ProductLibrary.DataStructures
Imports ZALDETIA.ProductLibrary
Imports WeltaRia

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


    ' If ((DV24_FrameHeightValue <= 81) And (D24_FrameHeightFree))
    <JitInPKCaching()> _
     Private Sub GeneratePriceMods_PB7_R66246(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'If
        If ((winProps.DV24_FrameHeightValue <= 81) AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then

            ' Overwrites Base Price from frame height, but only when the height field is visible.
            ' A height of 81 or less gives 12414 and anything above 81 gives 14391. The two tests
            ' split the range with no gap or overlap, so exactly one branch fires when the field
            ' is visible. When it is not visible, Base Price keeps whatever value the container
            ' already held.
            Dim fRetval As Single
            Dim fOldVal As Single

            'then
            fRetval = 0
            ' The result starts at zero and the constant is added. fOldVal captures that operand
            ' before any combining, so the history entry records the rule's own amount next to the
            ' final value.
            fRetval += 12414
            fOldVal = fRetval

            ' SetPriceModValue replaces the stored value rather than adding to it, so any earlier
            ' Base Price is discarded. The "=" passed to AddPricingHistory marks the entry as an
            ' assignment, and 66239 is the rule number logged with it.
            winPMC.SetPriceModValue("Base Price", fRetval)
            AddPricingHistory("Base Price", fRetval, iUnit, -1, -1, -1, "=", 66239, fOldVal, False)
        End If


        ' If ((DV24_FrameHeightValue > 81) And (D24_FrameHeightFree))
        'then
        If ((winProps.DV24_FrameHeightValue > 81) AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            ' The complementary branch: a height of 81.5, for example, fails the first test and
            ' lands here, so Base Price becomes 14391.
            Dim fRetval As Single
            Dim fOldVal As Single

            fRetval = 0
            fRetval += 14391
            fOldVal = fRetval

            winPMC.SetPriceModValue("Base Price", fRetval)
            ' For this "=" step the logged result and fOldVal are the same number, because nothing
            ' from the container is combined in.
            AddPricingHistory("Base Price", fRetval, iUnit, -1, -1, -1, "=", 73542, fOldVal, False)
        End If

    End Sub

    ' If ((DV24_FrameHeightValue <= 81) And (D24_FrameHeightFree))
    <JitInPKCaching()> _
     Private Sub GeneratePriceMods_PB7_R66250(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'If
        If ((winProps.DV24_FrameHeightValue <= 81) AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then

            ' Same height split as R66246, with different amounts: height of 81 or less sets
            ' 14102, above 81 sets 17010. Nothing changes when the height field is not visible.
            Dim fRetval As Single
            Dim fOldVal As Single

            'then
            fRetval = 0
            fRetval += 14102
            fOldVal = fRetval

            winPMC.SetPriceModValue("Base Price", fRetval)
            AddPricingHistory("Base Price", fRetval, iUnit, -1, -1, -1, "=", 66245, fOldVal, False)
        End If


        ' If ((DV24_FrameHeightValue > 81) And (D24_FrameHeightFree))
        'then
        If ((winProps.DV24_FrameHeightValue > 81) AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            Dim fRetval As Single
            Dim fOldVal As Single

            fRetval = 0
            ' For a height of 90 with the field visible, the first branch is skipped and Base
            ' Price is set to 17010, logged under rule 73543.
            fRetval += 17010
            fOldVal = fRetval

            winPMC.SetPriceModValue("Base Price", fRetval)
            AddPricingHistory("Base Price", fRetval, iUnit, -1, -1, -1, "=", 73543, fOldVal, False)
        End If

    End Sub

    ' If ((DV24_FrameHeightValue <= 81) And (D24_FrameHeightFree))
    <JitInPKCaching()> _
     Private Sub GeneratePriceMods_PB7_R66248(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'If
        If ((winProps.DV24_FrameHeightValue <= 81) AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then

            ' Same height split again, here setting 12909 at or below 81 and 15411 above it. Each
            ' branch logs its own rule number, so the history shows which band was chosen.
            Dim fRetval As Single
            Dim fOldVal As Single

            'then
            fRetval = 0
            fRetval += 12909
            fOldVal = fRetval

            winPMC.SetPriceModValue("Base Price", fRetval)
            AddPricingHistory("Base Price", fRetval, iUnit, -1, -1, -1, "=", 66244, fOldVal, False)
        End If


        ' If ((DV24_FrameHeightValue > 81) And (D24_FrameHeightFree))
        'then
        If ((winProps.DV24_FrameHeightValue > 81) AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            Dim fRetval As Single
            Dim fOldVal As Single

            fRetval = 0
            ' A height of exactly 81 takes the first branch (12909), not this one, because this
            ' test is strictly greater than 81.
            fRetval += 15411
            fOldVal = fRetval

            winPMC.SetPriceModValue("Base Price", fRetval)
            AddPricingHistory("Base Price", fRetval, iUnit, -1, -1, -1, "=", 73544, fOldVal, False)
        End If

    End Sub


    ' If ((Q4_Glass_GlazingMethod) And (QV4_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior"))
    <JitInPKCaching()> _
     Private Sub GeneratePriceMods_PB7_R65618(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'If
        If ((winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior") AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) Then

            'then
            GeneratePriceMods_PB7_R65623(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


        ' If ((Q4_Glass_GlazingMethod) And (QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior"))
        'or
        'If ((Q4_Glass_GlazingMethod) And (QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single"))
        'or
        'If ((Q4_Glass_GlazingMethod) And (QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo"))
        'or
        'If ((Q4_Glass_GlazingMethod) And (QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo"))
        'or
        'If ((Q4_Glass_GlazingMethod) And (QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior"))
        'or
        'If ((Q4_Glass_GlazingMethod) And (QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single"))
        'then
        If ((winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior") AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse ((winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single") AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse ((winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo") AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse ((winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo") AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse ((winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior") AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse ((winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single") AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) Then

            'then
            GeneratePriceMods_PB7_R65619(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


        ' If ((iSeriesID = 1) And (Q4_Glass_GlazingMethod) And (QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior"))
        'then
        If ((winProps.iSeriesID = 1) AndAlso (winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior") AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
            ' Runs after the dispatch calls above, so it scales the table price they just set. It
            ' applies only to series 1 with the answer "Single Exterior & Interior" and a visible
            ' glazing question. Worked case: series 1, that answer, iPType 24, width 60. R65619
            ' routes to R65633, which sets 6546. This step makes 6546 × 0.95 = 6218.7, and the
            ' final step adds 154 for 6372.7.
            Dim fRetval As Single
            Dim fOldVal As Single

            fRetval = 0
            ' The 0.95 is stored as the operand before the multiply, so the "x" history entry
            ' records the factor rather than the product.
            fRetval += 0.95F
            fOldVal = fRetval
            ' Reads the Base Price currently in the container and multiplies it in. The arithmetic
            ' is in Single precision, so results such as 6218.7 carry float rounding.
            fRetval *= winPMC.GetPriceModValue("Base Price")

            winPMC.SetPriceModValue("Base Price", fRetval)
            AddPricingHistory("Base Price", fRetval, iUnit, -1, -1, -1, "x", 72274, fOldVal, False)
        End If


        'then

        If (True) Then
            ' The condition is always true, so 154 is added on every call. This includes calls
            ' where no glazing answer or width band matched; the result is then 154 plus whatever
            ' Base Price the container already held.
            Dim fRetval As Single
            Dim fOldVal As Single

            fRetval = 0
            fRetval += 154
            fOldVal = fRetval
            ' Adding the stored Base Price after saving fOldVal keeps the logged operand at 154,
            ' while fRetval becomes the new total written back below.
            fRetval += winPMC.GetPriceModValue("Base Price")

            winPMC.SetPriceModValue("Base Price", fRetval)
            AddPricingHistory("Base Price", fRetval, iUnit, -1, -1, -1, "+", 65702, fOldVal, False)
        End If

    End Sub

    ' If ((iPType = 24))
    <JitInPKCaching()> _
     Private Sub GeneratePriceMods_PB7_R65623(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Routes to a width table chosen by product type: 24, 25 and 26 each select one table.
        ' These tests exclude each other, so at most one table runs. Any other iPType leaves Base
        ' Price untouched. This dispatcher is reached only for the "Thermo Exterior & Interior"
        ' answer.
        If (winProps.iPType = 24) Then

            GeneratePriceMods_PB7_R65624(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


        ' If ((iPType = 25))
        If (winProps.iPType = 25) Then

            GeneratePriceMods_PB7_R65628(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


        ' If ((iPType = 26))
        If (winProps.iPType = 26) Then

            GeneratePriceMods_PB7_R65636(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ' If (D5_FrameWidthFree)
    ' AndIf ((DV5_FrameWidthValue > 0))
    ' If ((DV5_FrameWidthValue <= 59.375))
    <JitInPKCaching()> _
     Private Sub GeneratePriceMods_PB7_R65624(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'If
        If ((winProps.DV5_FrameWidthValue > 0) AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso ((winProps.DV5_FrameWidthValue <= 59.375) AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then

            ' Three width bands, each with its lower bound exclusive and upper bound inclusive:
            ' (0, 59.375] sets 6828, (59.375, 70.375] sets 7473, and (70.375, 83.375] sets 8869. A
            ' width of exactly 59.375 falls in the first band. A width of zero or below, a width
            ' above 83.375, or an invisible width field matches no band and leaves Base Price
            ' unchanged.
            Dim fRetval As Single
            Dim fOldVal As Single

            'then
            fRetval = 0
            fRetval += 6828
            fOldVal = fRetval

            winPMC.SetPriceModValue("Base Price", fRetval)
            AddPricingHistory("Base Price", fRetval, iUnit, -1, -1, -1, "=", 65622, fOldVal, False)
        End If


        ' If ((DV5_FrameWidthValue <= 70.375) And (DV5_FrameWidthValue > 59.375))
        'then
        If ((winProps.DV5_FrameWidthValue > 59.375) AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso ((winProps.DV5_FrameWidthValue <= 70.375) AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
            Dim fRetval As Single
            Dim fOldVal As Single

            fRetval = 0
            ' For a width of 65, the first band fails on the upper bound and this one matches, so
            ' Base Price becomes 7473.
            fRetval += 7473
            fOldVal = fRetval

            winPMC.SetPriceModValue("Base Price", fRetval)
            AddPricingHistory("Base Price", fRetval, iUnit, -1, -1, -1, "=", 65621, fOldVal, False)
        End If


        ' If ((DV5_FrameWidthValue <= 83.375) And (DV5_FrameWidthValue > 70.375))
        'then
        If ((winProps.DV5_FrameWidthValue > 70.375) AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso ((winProps.DV5_FrameWidthValue <= 83.375) AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
            Dim fRetval As Single
            Dim fOldVal As Single

            fRetval = 0
            ' The top band for this type; a width of 84 matches none of the three bands.
            fRetval += 8869
            fOldVal = fRetval

            winPMC.SetPriceModValue("Base Price", fRetval)
            AddPricingHistory("Base Price", fRetval, iUnit, -1, -1, -1, "=", 65620, fOldVal, False)
        End If

    End Sub

    ' If (D5_FrameWidthFree)
    ' AndIf ((DV5_FrameWidthValue > 0))
    ' If ((DV5_FrameWidthValue <= 91.625))
    <JitInPKCaching()> _
     Private Sub GeneratePriceMods_PB7_R65628(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'If
        If ((winProps.DV5_FrameWidthValue > 0) AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso ((winProps.DV5_FrameWidthValue <= 91.625) AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then

            ' Width table for iPType 25, using the same bound rules: (0, 91.625] sets 11184,
            ' (91.625, 102.625] sets 12010, and (102.625, 122.125] sets 13519. Widths outside (0,
            ' 122.125], or an invisible width field, change nothing.
            Dim fRetval As Single
            Dim fOldVal As Single

            'then
            fRetval = 0
            fRetval += 11184
            fOldVal = fRetval

            winPMC.SetPriceModValue("Base Price", fRetval)
            AddPricingHistory("Base Price", fRetval, iUnit, -1, -1, -1, "=", 65627, fOldVal, False)
        End If


        ' If ((DV5_FrameWidthValue <= 102.625) And (DV5_FrameWidthValue > 91.625))
        'then
        If ((winProps.DV5_FrameWidthValue > 91.625) AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso ((winProps.DV5_FrameWidthValue <= 102.625) AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
            Dim fRetval As Single
            Dim fOldVal As Single

            fRetval = 0
            fRetval += 12010
            fOldVal = fRetval

            winPMC.SetPriceModValue("Base Price", fRetval)
            AddPricingHistory("Base Price", fRetval, iUnit, -1, -1, -1, "=", 65626, fOldVal, False)
        End If


        ' If ((DV5_FrameWidthValue <= 122.125) And (DV5_FrameWidthValue > 102.625))
        'then
        If ((winProps.DV5_FrameWidthValue > 102.625) AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso ((winProps.DV5_FrameWidthValue <= 122.125) AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
            Dim fRetval As Single
            Dim fOldVal As Single

            fRetval = 0
            ' For a width of 110, the second band fails at 102.625 and this one matches, so Base
            ' Price becomes 13519.
            fRetval += 13519
            fOldVal = fRetval

            winPMC.SetPriceModValue("Base Price", fRetval)
            AddPricingHistory("Base Price", fRetval, iUnit, -1, -1, -1, "=", 65625, fOldVal, False)
        End If

    End Sub

    ' If (D5_FrameWidthFree)
    ' AndIf ((DV5_FrameWidthValue > 0))
    ' If ((DV5_FrameWidthValue <= 116.4375))
    <JitInPKCaching()> _
     Private Sub GeneratePriceMods_PB7_R65636(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'If
        If ((winProps.DV5_FrameWidthValue > 0) AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso ((winProps.DV5_FrameWidthValue <= 116.4375) AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then

            ' Width table for iPType 26 with only two bands: (0, 116.4375] sets 13328 and
            ' (116.4375, 138.4375] sets 14178. A width above 138.4375 leaves the prior Base Price
            ' in place.
            Dim fRetval As Single
            Dim fOldVal As Single

            'then
            fRetval = 0
            fRetval += 13328
            fOldVal = fRetval

            winPMC.SetPriceModValue("Base Price", fRetval)
            AddPricingHistory("Base Price", fRetval, iUnit, -1, -1, -1, "=", 65640, fOldVal, False)
        End If


        ' If ((DV5_FrameWidthValue <= 138.4375) And (DV5_FrameWidthValue > 116.4375))
        'then
        If ((winProps.DV5_FrameWidthValue > 116.4375) AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso ((winProps.DV5_FrameWidthValue <= 138.4375) AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
            Dim fRetval As Single
            Dim fOldVal As Single

            fRetval = 0
            ' A width of exactly 116.4375 stays in the first band at 13328; only widths strictly
            ' greater than it reach this 14178 step.
            fRetval += 14178
            fOldVal = fRetval

            winPMC.SetPriceModValue("Base Price", fRetval)
            AddPricingHistory("Base Price", fRetval, iUnit, -1, -1, -1, "=", 65639, fOldVal, False)
        End If

    End Sub

    ' If ((iPType = 24))
    <JitInPKCaching()> _
     Private Sub GeneratePriceMods_PB7_R65619(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Same product-type routing as R65623, but it selects the second set of width tables.
        ' R65618 sends here for the six glazing answers other than "Thermo Exterior & Interior".
        ' Types other than 24, 25 and 26 do nothing.
        If (winProps.iPType = 24) Then

            GeneratePriceMods_PB7_R65633(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


        ' If ((iPType = 25))
        If (winProps.iPType = 25) Then

            GeneratePriceMods_PB7_R65632(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


        ' If ((iPType = 26))
        If (winProps.iPType = 26) Then

            GeneratePriceMods_PB7_R65638(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ' If (D5_FrameWidthFree)
    ' AndIf ((DV5_FrameWidthValue > 0))
    ' If ((DV5_FrameWidthValue <= 59.375))
    <JitInPKCaching()> _
     Private Sub GeneratePriceMods_PB7_R65633(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'If
        If ((winProps.DV5_FrameWidthValue > 0) AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso ((winProps.DV5_FrameWidthValue <= 59.375) AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then

            ' iPType 24 table for those six answers, with the same band edges as R65624 but lower
            ' amounts: 5995, 6546 and 7774 in place of 6828, 7473 and 8869. Lower bounds are
            ' exclusive and upper bounds inclusive.
            Dim fRetval As Single
            Dim fOldVal As Single

            'then
            fRetval = 0
            fRetval += 5995
            fOldVal = fRetval

            winPMC.SetPriceModValue("Base Price", fRetval)
            AddPricingHistory("Base Price", fRetval, iUnit, -1, -1, -1, "=", 65617, fOldVal, False)
        End If


        ' If ((DV5_FrameWidthValue <= 70.375) And (DV5_FrameWidthValue > 59.375))
        'then
        If ((winProps.DV5_FrameWidthValue > 59.375) AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso ((winProps.DV5_FrameWidthValue <= 70.375) AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
            Dim fRetval As Single
            Dim fOldVal As Single

            fRetval = 0
            ' For a width of 70.375, the upper bound is inclusive, so this band matches and sets
            ' 6546.
            fRetval += 6546
            fOldVal = fRetval

            winPMC.SetPriceModValue("Base Price", fRetval)
            AddPricingHistory("Base Price", fRetval, iUnit, -1, -1, -1, "=", 65616, fOldVal, False)
        End If


        ' If ((DV5_FrameWidthValue <= 83.375) And (DV5_FrameWidthValue > 70.375))
        'then
        If ((winProps.DV5_FrameWidthValue > 70.375) AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso ((winProps.DV5_FrameWidthValue <= 83.375) AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
            Dim fRetval As Single
            Dim fOldVal As Single

            fRetval = 0
            fRetval += 7774
            fOldVal = fRetval

            winPMC.SetPriceModValue("Base Price", fRetval)
            AddPricingHistory("Base Price", fRetval, iUnit, -1, -1, -1, "=", 65615, fOldVal, False)
        End If

    End Sub

    ' If (D5_FrameWidthFree)
    ' AndIf ((DV5_FrameWidthValue > 0))
    ' If ((DV5_FrameWidthValue <= 91.625))
    <JitInPKCaching()> _
     Private Sub GeneratePriceMods_PB7_R65632(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'If
        If ((winProps.DV5_FrameWidthValue > 0) AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso ((winProps.DV5_FrameWidthValue <= 91.625) AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then

            ' iPType 25 table for the six answers, with the same edges as R65628: 9802 up to
            ' 91.625, 10540 up to 102.625, and 11863 up to 122.125.
            Dim fRetval As Single
            Dim fOldVal As Single

            'then
            fRetval = 0
            fRetval += 9802
            fOldVal = fRetval

            winPMC.SetPriceModValue("Base Price", fRetval)
            AddPricingHistory("Base Price", fRetval, iUnit, -1, -1, -1, "=", 65631, fOldVal, False)
        End If


        ' If ((DV5_FrameWidthValue <= 102.625) And (DV5_FrameWidthValue > 91.625))
        'then
        If ((winProps.DV5_FrameWidthValue > 91.625) AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso ((winProps.DV5_FrameWidthValue <= 102.625) AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
            Dim fRetval As Single
            Dim fOldVal As Single

            fRetval = 0
            fRetval += 10540
            fOldVal = fRetval

            winPMC.SetPriceModValue("Base Price", fRetval)
            AddPricingHistory("Base Price", fRetval, iUnit, -1, -1, -1, "=", 65630, fOldVal, False)
        End If


        ' If ((DV5_FrameWidthValue <= 122.125) And (DV5_FrameWidthValue > 102.625))
        'then
        If ((winProps.DV5_FrameWidthValue > 102.625) AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso ((winProps.DV5_FrameWidthValue <= 122.125) AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
            Dim fRetval As Single
            Dim fOldVal As Single

            fRetval = 0
            ' A width of 120 lands here. Any width over 122.125 matches no band, and Base Price
            ' keeps its earlier value.
            fRetval += 11863
            fOldVal = fRetval

            winPMC.SetPriceModValue("Base Price", fRetval)
            AddPricingHistory("Base Price", fRetval, iUnit, -1, -1, -1, "=", 65629, fOldVal, False)
        End If

    End Sub

    ' If (D5_FrameWidthFree)
    ' AndIf ((DV5_FrameWidthValue > 0))
    ' If ((DV5_FrameWidthValue <= 116.4375))
    <JitInPKCaching()> _
     Private Sub GeneratePriceMods_PB7_R65638(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'If
        If ((winProps.DV5_FrameWidthValue > 0) AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso ((winProps.DV5_FrameWidthValue <= 116.4375) AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then

            ' iPType 26 table for the six answers: 11691 for widths in (0, 116.4375] and 12436 for
            ' widths in (116.4375, 138.4375]. The same visibility requirement on the width field
            ' applies.
            Dim fRetval As Single
            Dim fOldVal As Single

            'then
            fRetval = 0
            fRetval += 11691
            fOldVal = fRetval

            winPMC.SetPriceModValue("Base Price", fRetval)
            AddPricingHistory("Base Price", fRetval, iUnit, -1, -1, -1, "=", 65635, fOldVal, False)
        End If


        ' If ((DV5_FrameWidthValue <= 138.4375) And (DV5_FrameWidthValue > 116.4375))
        'then
        If ((winProps.DV5_FrameWidthValue > 116.4375) AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso ((winProps.DV5_FrameWidthValue <= 138.4375) AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
            Dim fRetval As Single
            Dim fOldVal As Single

            fRetval = 0
            fRetval += 12436
            fOldVal = fRetval

            winPMC.SetPriceModValue("Base Price", fRetval)
            AddPricingHistory("Base Price", fRetval, iUnit, -1, -1, -1, "=", 65634, fOldVal, False)
        End If

    End Sub

    ' If ((iPType = 24))
    <JitInPKCaching()> _
     Private Sub GeneratePriceMods_PB7_R82050(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Dispatches on iPType 24, 25 or 26 to the matching routine first, then adds 120
        ' unconditionally. The add must come after the dispatch so it applies to whatever those
        ' routines left in Base Price; if no type matches, the 120 is still added to the existing
        ' value.
        If (winProps.iPType = 24) Then

            GeneratePriceMods_PB7_R82054(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


        ' If ((iPType = 25))
        If (winProps.iPType = 25) Then

            GeneratePriceMods_PB7_R82056(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


        ' If ((iPType = 26))
        If (winProps.iPType = 26) Then

            GeneratePriceMods_PB7_R82057(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


        'then

        If (True) Then
            Dim fRetval As Single
            Dim fOldVal As Single

            fRetval = 0
            fRetval += 120
            fOldVal = fRetval
            ' The stored Base Price is read after the dispatch calls, so, for example, a stored
            ' 6000 becomes 6120, with 120 logged as the "+" operand under rule 82342.
            fRetval += winPMC.GetPriceModValue("Base Price")

            winPMC.SetPriceModValue("Base Price", fRetval)
            AddPricingHistory("Base Price", fRetval, iUnit, -1, -1, -1, "+", 82342, fOldVal, False)
        End If

    End Sub

    ' If ((DV5_FrameWidthValue <= 59.375) And (D5_FrameWidthFree))
    'and
    'If ((DV5_FrameWidthValue > 0) And (D5_FrameWidthFree))
    <JitInPKCaching()> _
     Private Sub GeneratePriceMods_PB7_R82054(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'If
        If ((winProps.DV5_FrameWidthValue <= 59.375) AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso ((winProps.DV5_FrameWidthValue > 0) AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then

            'then
            GeneratePriceMods_PB7_R82058(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


        ' If ((DV5_FrameWidthValue > 59.375) And (D5_FrameWidthFree))
        'and
        'If ((DV5_FrameWidthValue <= 70.375) And (D5_FrameWidthFree))
        'then
        If ((winProps.DV5_FrameWidthValue > 59.375) AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso ((winProps.DV5_FrameWidthValue <= 70.375) AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
            ' Four width bands routed to four different routines: (0, 59.375], (59.375, 70.375],
            ' (70.375, 83.375] and (83.375, 94.25]. The bands do not overlap, so at most one call
            ' happens. In the first test the upper bound is checked before the lower one, but
            ' AndAlso makes the result the same. Widths of zero or below, above 94.25, or with an
            ' invisible width field trigger no call.
            GeneratePriceMods_PB7_R82062(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


        ' If ((DV5_FrameWidthValue > 70.375) And (D5_FrameWidthFree))
        'and
        'If ((DV5_FrameWidthValue <= 83.375) And (D5_FrameWidthFree))
        'then
        If ((winProps.DV5_FrameWidthValue > 70.375) AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso ((winProps.DV5_FrameWidthValue <= 83.375) AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
            ' For a width of 75, only this band matches.
            GeneratePriceMods_PB7_R82063(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


        ' If ((DV5_FrameWidthValue > 83.375) And (D5_FrameWidthFree))
        'and
        'If ((DV5_FrameWidthValue <= 94.25) And (D5_FrameWidthFree))
        'then
        If ((winProps.DV5_FrameWidthValue > 83.375) AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso ((winProps.DV5_FrameWidthValue <= 94.25) AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
            ' The top band ends at 94.25 inclusive, so a width of 94.3 matches nothing here.
            GeneratePriceMods_PB7_R82064(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

End Class
#End If
