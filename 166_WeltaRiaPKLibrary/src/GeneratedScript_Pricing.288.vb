' Sets a window unit's "Base Price" price modifier from a fixed table of constants. The constant
' is chosen by the glazing-method answer and the frame height, and for one entry point also by the
' frame width. One entry point branches on glazing method alone. The other first picks a
' frame-width band and then branches on glazing method. Each leaf method compares the frame height
' with 81, writes one constant into the PriceModContainer passed in, and records the same figure
' through AddPricingHistory. All methods take the same five arguments and pass them on unchanged,
' wsProps and gaProps are not read here, and a question that IsVisible reports as hidden
' contributes no price.
Imports System
Imports VB = Microsoft.VisualBasic
Imports WeltaRia.DataAccess
Imports Math = System.Math
Imports System.Data.SqlClient.SqlConnection
Imports System.Data.SqlClient.SqlCommand

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


    ''' <summary>
    ''' Glazing-method dispatch with no width check. "Single Exterior &amp; Interior" goes to
    ''' R77821, "Thermo Exterior &amp; Interior" goes to R77822, and five set-only or mixed answers
    ''' share R77823. The answer can equal at most one literal, so at most one leaf runs. Any other
    ''' answer, or a hidden glazing question, leaves the base price unset by this code.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77811(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Each test pairs the exact answer text with the visibility of the glazing question, so an
        ' answer left on a hidden question is ignored.
        If winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77821(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77822(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' AndAlso binds tighter than OrElse, so each line is read as its own pair of "answer
        ' matches AndAlso question visible". Adding another answer means adding another full pair,
        ' not just another string.
        If winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
        OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
        OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
        OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
        OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77823(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Leaf for single glazing on both sides, with no width band: heights above 81 price at 7823,
    ''' and heights up to and including 81 price at 4390. When the height question is visible,
    ''' exactly one of the two branches runs, because &gt; 81 and &lt;= 81 split the range. When it
    ''' is hidden, neither runs.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77821(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The height is the only test at this level, so this table applies to any frame width that
        ' reached it through R77811.
        If winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            ' The local starts at zero and one constant is added, so the result is just that
            ' constant. calcPrice is then copied from it unchanged, because no option adjustment
            ' is applied between the two steps.
            Dim price825848 As Single = 0.0!
            Dim calcPrice825848 As Single 'Price after option adjustments
            price825848 = 0.0
            price825848 += 7823
            calcPrice825848 = price825848
            ' The same value goes to the container under the "Base Price" key and to the history
            ' entry as both the raw and the adjusted figure. Editing the += constant therefore
            ' changes all three together.
            winPMC.SetPriceModValue("Base Price", price825848)
            ' The history call tags the entry with this unit index, the "=" operator and an
            ' integer. Each branch in the file passes its own integer, distinct from every other
            ' branch here.
            AddPricingHistory("Base Price", price825848, iUnit, -1, WeltaRia.SubUnitTypes.NULL, -1, "=", 78915, calcPrice825848, False)
        End If
        ' Example: a frame height of exactly 81 fails the > 81 test above and lands here, giving a
        ' base price of 4390.
        If winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim price825849 As Single = 0.0!
            Dim calcPrice825849 As Single 'Price after option adjustments
            price825849 = 0.0
            price825849 += 4390
            calcPrice825849 = price825849
            winPMC.SetPriceModValue("Base Price", price825849)
            AddPricingHistory("Base Price", price825849, iUnit, -1, WeltaRia.SubUnitTypes.NULL, -1, "=", 78916, calcPrice825849, False)
        End If
    End Sub
    ''' <summary>
    ''' Leaf for "Thermo Exterior &amp; Interior" in the width-independent path. It sets 11177 above
    ''' a height of 81 and 6306 at or below 81, following the same two-branch pattern as R77821.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77822(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim price825850 As Single = 0.0!
            Dim calcPrice825850 As Single 'Price after option adjustments
            price825850 = 0.0
            price825850 += 11177
            calcPrice825850 = price825850
            winPMC.SetPriceModValue("Base Price", price825850)
            AddPricingHistory("Base Price", price825850, iUnit, -1, WeltaRia.SubUnitTypes.NULL, -1, "=", 78917, calcPrice825850, False)
        End If
        If winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim price825851 As Single = 0.0!
            Dim calcPrice825851 As Single 'Price after option adjustments
            price825851 = 0.0
            price825851 += 6306
            calcPrice825851 = price825851
            winPMC.SetPriceModValue("Base Price", price825851)
            AddPricingHistory("Base Price", price825851, iUnit, -1, WeltaRia.SubUnitTypes.NULL, -1, "=", 78918, calcPrice825851, False)
        End If
    End Sub
    ''' <summary>
    ''' Leaf shared by the five set-only and mixed glazing answers in the width-independent path. It
    ''' sets 8925 above a height of 81 and 5020 at or below.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77823(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim price825852 As Single = 0.0!
            Dim calcPrice825852 As Single 'Price after option adjustments
            price825852 = 0.0
            price825852 += 8925
            calcPrice825852 = price825852
            winPMC.SetPriceModValue("Base Price", price825852)
            AddPricingHistory("Base Price", price825852, iUnit, -1, WeltaRia.SubUnitTypes.NULL, -1, "=", 78919, calcPrice825852, False)
        End If
        If winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim price825853 As Single = 0.0!
            Dim calcPrice825853 As Single 'Price after option adjustments
            price825853 = 0.0
            price825853 += 5020
            calcPrice825853 = price825853
            winPMC.SetPriceModValue("Base Price", price825853)
            AddPricingHistory("Base Price", price825853, iUnit, -1, WeltaRia.SubUnitTypes.NULL, -1, "=", 78920, calcPrice825853, False)
        End If
    End Sub
    ''' <summary>
    ''' Width-banded entry point: it picks one of three glazing dispatchers from the frame width,
    ''' and each then branches on glazing method and finally on height. The bands are half-open: (0,
    ''' 102.5625], (102.5625, 122.0625] and (122.0625, 138.375]. A boundary width therefore belongs
    ''' to the lower band, and at most one band matches. A width of 0 or less, a width above
    ''' 138.375, or a hidden width question selects no band and sets no price here.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77806(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Example: a width of exactly 102.5625 passes the <= test here and fails the > test of the
        ' next band, so it is priced in the narrowest band.
        If winProps.DV9_FrameWidthValue > 0.0 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 102.5625 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            GeneratePriceMods_PB9_R77827(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Example: a width of 110 skips the first band because 110 > 102.5625. It matches here
        ' because 110 <= 122.0625, so R77828 decides the price.
        If winProps.DV9_FrameWidthValue > 102.5625 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 122.0625 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            GeneratePriceMods_PB9_R77828(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The widest band stops at 138.375, and anything wider falls through all three tests.
        If winProps.DV9_FrameWidthValue > 122.0625 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 138.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            GeneratePriceMods_PB9_R77829(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Glazing dispatch for widths up to 102.5625. Single glazing on both sides goes to R77830, the
    ''' five set-only or mixed answers go to R77831, and thermo on both sides goes to R77832. Its
    ''' leaves carry their own constants, which differ from those of the width-independent leaves
    ''' R77821 to R77823.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77827(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77830(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' These are the same five answers as in R77811's grouped test, listed in a different
        ' order. The order does not matter because the pairs are joined with OrElse.
        If winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
        OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
        OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
        OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
        OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77831(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Here the thermo branch is tested last, unlike in the other dispatchers. The answers are
        ' mutually exclusive, so the test order does not change which leaf runs.
        If winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77832(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Narrow-band leaf for single glazing: 8021 above a height of 81 and 4503 at or below.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77830(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim price825880 As Single = 0.0!
            Dim calcPrice825880 As Single 'Price after option adjustments
            price825880 = 0.0
            price825880 += 8021
            calcPrice825880 = price825880
            winPMC.SetPriceModValue("Base Price", price825880)
            AddPricingHistory("Base Price", price825880, iUnit, -1, WeltaRia.SubUnitTypes.NULL, -1, "=", 78921, calcPrice825880, False)
        End If
        If winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim price825881 As Single = 0.0!
            Dim calcPrice825881 As Single 'Price after option adjustments
            price825881 = 0.0
            price825881 += 4503
            calcPrice825881 = price825881
            winPMC.SetPriceModValue("Base Price", price825881)
            AddPricingHistory("Base Price", price825881, iUnit, -1, WeltaRia.SubUnitTypes.NULL, -1, "=", 78922, calcPrice825881, False)
        End If
    End Sub
    ''' <summary>
    ''' Narrow-band leaf for the five set-only or mixed answers: 8920 above a height of 81 and 5018
    ''' at or below.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77831(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim price825882 As Single = 0.0!
            Dim calcPrice825882 As Single 'Price after option adjustments
            price825882 = 0.0
            price825882 += 8920
            calcPrice825882 = price825882
            winPMC.SetPriceModValue("Base Price", price825882)
            AddPricingHistory("Base Price", price825882, iUnit, -1, WeltaRia.SubUnitTypes.NULL, -1, "=", 78933, calcPrice825882, False)
        End If
        If winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim price825883 As Single = 0.0!
            Dim calcPrice825883 As Single 'Price after option adjustments
            price825883 = 0.0
            price825883 += 5018
            calcPrice825883 = price825883
            winPMC.SetPriceModValue("Base Price", price825883)
            AddPricingHistory("Base Price", price825883, iUnit, -1, WeltaRia.SubUnitTypes.NULL, -1, "=", 78934, calcPrice825883, False)
        End If
    End Sub
    ''' <summary>
    ''' Narrow-band thermo leaf: 9979 above a height of 81 and 5623 at or below.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77832(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim price825884 As Single = 0.0!
            Dim calcPrice825884 As Single 'Price after option adjustments
            price825884 = 0.0
            price825884 += 9979
            calcPrice825884 = price825884
            winPMC.SetPriceModValue("Base Price", price825884)
            AddPricingHistory("Base Price", price825884, iUnit, -1, WeltaRia.SubUnitTypes.NULL, -1, "=", 78927, calcPrice825884, False)
        End If
        If winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim price825885 As Single = 0.0!
            Dim calcPrice825885 As Single 'Price after option adjustments
            price825885 = 0.0
            price825885 += 5623
            calcPrice825885 = price825885
            winPMC.SetPriceModValue("Base Price", price825885)
            AddPricingHistory("Base Price", price825885, iUnit, -1, WeltaRia.SubUnitTypes.NULL, -1, "=", 78928, calcPrice825885, False)
        End If
    End Sub
    ''' <summary>
    ''' Glazing dispatch for widths over 102.5625 and up to 122.0625. Single glazing goes to R77833,
    ''' thermo goes to R77834, and the five grouped answers go to R77835.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77828(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77833(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77834(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The grouped answers here match those in R77827 and R77829, so all three width bands
        ' treat these five answers as one price tier.
        If winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
        OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
        OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
        OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
        OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77835(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Middle-band leaf for single glazing: 8796 above a height of 81 and 4947 at or below.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77833(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim price825886 As Single = 0.0!
            Dim calcPrice825886 As Single 'Price after option adjustments
            price825886 = 0.0
            price825886 += 8796
            calcPrice825886 = price825886
            winPMC.SetPriceModValue("Base Price", price825886)
            AddPricingHistory("Base Price", price825886, iUnit, -1, WeltaRia.SubUnitTypes.NULL, -1, "=", 78923, calcPrice825886, False)
        End If
        If winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim price825887 As Single = 0.0!
            Dim calcPrice825887 As Single 'Price after option adjustments
            price825887 = 0.0
            price825887 += 4947
            calcPrice825887 = price825887
            winPMC.SetPriceModValue("Base Price", price825887)
            AddPricingHistory("Base Price", price825887, iUnit, -1, WeltaRia.SubUnitTypes.NULL, -1, "=", 78924, calcPrice825887, False)
        End If
    End Sub
    ''' <summary>
    ''' Middle-band thermo leaf: 11042 above a height of 81 and 6230 at or below. Example: a unit
    ''' with width 110, height 81 and answer "Thermo Exterior &amp; Interior" goes from R77806 to
    ''' R77828 to here. It takes the second branch, so the base price is 6230.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77834(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim price825888 As Single = 0.0!
            Dim calcPrice825888 As Single 'Price after option adjustments
            price825888 = 0.0
            price825888 += 11042
            calcPrice825888 = price825888
            winPMC.SetPriceModValue("Base Price", price825888)
            AddPricingHistory("Base Price", price825888, iUnit, -1, WeltaRia.SubUnitTypes.NULL, -1, "=", 78929, calcPrice825888, False)
        End If
        If winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim price825889 As Single = 0.0!
            Dim calcPrice825889 As Single 'Price after option adjustments
            price825889 = 0.0
            price825889 += 6230
            calcPrice825889 = price825889
            winPMC.SetPriceModValue("Base Price", price825889)
            AddPricingHistory("Base Price", price825889, iUnit, -1, WeltaRia.SubUnitTypes.NULL, -1, "=", 78930, calcPrice825889, False)
        End If
    End Sub
    ''' <summary>
    ''' Middle-band leaf for the five grouped answers: 5601 at or below a height of 81 and 9942
    ''' above.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77835(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Unlike the other leaves, this one tests the <= 81 case first. The two branches are
        ' exclusive, so the order does not affect the result.
        If winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim price825890 As Single = 0.0!
            Dim calcPrice825890 As Single 'Price after option adjustments
            price825890 = 0.0
            price825890 += 5601
            calcPrice825890 = price825890
            winPMC.SetPriceModValue("Base Price", price825890)
            AddPricingHistory("Base Price", price825890, iUnit, -1, WeltaRia.SubUnitTypes.NULL, -1, "=", 78935, calcPrice825890, False)
        End If
        If winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim price825891 As Single = 0.0!
            Dim calcPrice825891 As Single 'Price after option adjustments
            price825891 = 0.0
            price825891 += 9942
            calcPrice825891 = price825891
            winPMC.SetPriceModValue("Base Price", price825891)
            AddPricingHistory("Base Price", price825891, iUnit, -1, WeltaRia.SubUnitTypes.NULL, -1, "=", 78936, calcPrice825891, False)
        End If
    End Sub
    ''' <summary>
    ''' Glazing dispatch for widths over 122.0625 and up to 138.375. Single glazing goes to R77836,
    ''' thermo goes to R77837, and the five grouped answers go to R77838, each receiving the same
    ''' five arguments.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77829(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77836(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77837(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Same five-answer group as in the other two width bands, with each answer again paired
        ' with the visibility check on the glazing question.
        If winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
        OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
        OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
        OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
        OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77838(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Wide-band leaf for single glazing: 10880 above a height of 81 and 6137 at or below. Both
    ''' figures are above the single-glazing figures of the narrow band (8021 and 4503) and the
    ''' middle band (8796 and 4947).
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77836(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim price825892 As Single = 0.0!
            Dim calcPrice825892 As Single 'Price after option adjustments
            price825892 = 0.0
            price825892 += 10880
            calcPrice825892 = price825892
            winPMC.SetPriceModValue("Base Price", price825892)
            AddPricingHistory("Base Price", price825892, iUnit, -1, WeltaRia.SubUnitTypes.NULL, -1, "=", 78925, calcPrice825892, False)
        End If
        ' Example: a wide frame with a height of 60 and single glazing on both sides takes this
        ' branch and sets a base price of 6137.
        If winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            Dim price825893 As Single = 0.0!
            Dim calcPrice825893 As Single 'Price after option adjustments
            price825893 = 0.0
            price825893 += 6137
            calcPrice825893 = price825893
            winPMC.SetPriceModValue("Base Price", price825893)
            AddPricingHistory("Base Price", price825893, iUnit, -1, WeltaRia.SubUnitTypes.NULL, -1, "=", 78926, calcPrice825893, False)
        End If
    End Sub

End Class
