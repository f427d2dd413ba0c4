' Picks a fixed "Base Price" for one window unit by walking down a tree of private methods that
' all take the same five parameters. A dispatcher branches on winProps.iPType, the next level on
' frame width bands, the level below that on frame height, and the leaves on the base jamb depth
' answer. Only winProps is read for decisions; wsProps and gaProps are simply passed down. A leaf
' writes its constant into winPMC through SetPriceModValue and then logs the same value with
' AddPricingHistory for the given iUnit. A unit whose measures or answers fall outside every band
' reaches no leaf, so nothing is written for it here.
Imports System.Math
Imports WeltaRia.PKLibrary.DBAccess
Imports ZALDETIA.Foundation.Utilities
Imports WeltaRia.Interfaces
Imports WeltaRia.PKLibrary.DataClasses

Partial Public Class GeneratedScript_Pricing : Inherits NonCS_Pricing

#Region "Generated Scripts"


#Region "Price Add Does Exist Elements"

    ''' <summary>
    ''' This leaf makes no size tests of its own: the price depends only on the jamb depth answer.
    ''' It uses 9543 for the 5 3/8 or 5 1/2 inch depths and 9670 for 6 5/8 or 7 1/4 inch, and any
    ''' other answer leaves winPMC untouched.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77699(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' The comparison is an exact string match that includes the trailing inch mark, written as
        ' a doubled quote inside the literal, so an answer stored without the mark or with extra
        ' spaces falls through both blocks.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            ' Starting at zero and adding the constant leaves curVal equal to that constant, here
            ' 9543, and the history base value below is the same number, so the history call
            ' receives the price twice.
            Dim curVal_9543 As Single = 0.0
            curVal_9543 = curVal_9543 + 9543
            Dim sBaseValueForPriceHistory As Single = curVal_9543
            ' The price is set before the history entry is written, so the container already holds
            ' the value if the history call fails.
            winPMC.SetPriceModValue("Base Price", curVal_9543)
            ' The three -1 arguments, the -1.0! Single and the "=" string are identical in every
            ' leaf of this file; only the price and the integer after "=" change between branches.
            AddPricingHistory("Base Price", curVal_9543, iUnit, -1, -1, -1.0!, "=", 79169, sBaseValueForPriceHistory, False)
        End If

        ' The answer can equal only one string, so at most one of the two blocks runs and the
        ' price is set at most once per call.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim curVal_9670 As Single = 0.0
            curVal_9670 = curVal_9670 + 9670
            Dim sBaseValueForPriceHistory As Single = curVal_9670
            winPMC.SetPriceModValue("Base Price", curVal_9670)
            AddPricingHistory("Base Price", curVal_9670, iUnit, -1, -1, -1.0!, "=", 79170, sBaseValueForPriceHistory, False)
        End If

    End Sub

    ''' <summary>
    ''' Dispatches on iPType: 24 goes to the width banding in R77299, 25 to the operating-panel
    ''' split in R77301, and 26 to R77302, while any other value does nothing. The tests are
    ''' separate Ifs rather than ElseIf, which gives the same result because one integer matches at
    ''' most one of them.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77286(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If winProps.iPType = 24 Then

            GeneratePriceMods_PB9_R77299(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        If winProps.iPType = 25 Then

            GeneratePriceMods_PB9_R77301(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        If winProps.iPType = 26 Then

            GeneratePriceMods_PB9_R77302(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

    ''' <summary>
    ''' Splits frame width into four bands, each handled by a height-splitting method: up to 59.375,
    ''' then up to 70.375, 83.375 and 94.25. A boundary value belongs to the lower band because the
    ''' upper test is &lt;= and the lower test is &gt;, so a width of exactly 59.375 goes to R77364,
    ''' not R77365.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77299(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' A width only counts while the free-entry width field is visible; if IsVisible returns
        ' false for D9_FrameWidthFree, every band test fails and this method sets no price.
        If winProps.DV9_FrameWidthValue <= 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            ' The inner test excludes widths of zero or less, so the first band is really 0 <
            ' width <= 59.375, and a width above 94.25 matches no band at all.
            If winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

                GeneratePriceMods_PB9_R77364(wsProps, winProps, gaProps, winPMC, iUnit)

            End If

        End If

        If winProps.DV9_FrameWidthValue <= 70.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            If winProps.DV9_FrameWidthValue > 59.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

                GeneratePriceMods_PB9_R77365(wsProps, winProps, gaProps, winPMC, iUnit)

            End If

        End If

        If winProps.DV9_FrameWidthValue <= 83.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            If winProps.DV9_FrameWidthValue > 70.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

                GeneratePriceMods_PB9_R77366(wsProps, winProps, gaProps, winPMC, iUnit)

            End If

        End If

        If winProps.DV9_FrameWidthValue <= 94.25! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            If winProps.DV9_FrameWidthValue > 83.375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

                GeneratePriceMods_PB9_R77367(wsProps, winProps, gaProps, winPMC, iUnit)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Splits on frame height at 81.1875: heights up to and including it go to R77370, larger ones
    ''' to R77371, and both tests require the height field to be visible. The same split and
    ''' threshold repeat in R77365, R77366, R77367 and R77374.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77364(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then

            GeneratePriceMods_PB9_R77370(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        ' Pairing > here with <= above means every visible height reaches exactly one leaf; a zero
        ' or negative height still passes the <= test and is priced like a short unit.
        If winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then

            GeneratePriceMods_PB9_R77371(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

    ''' <summary>
    ''' Lowest width band with the lower heights: 2874 for the two shallower jamb depths and 2957
    ''' for the two deeper ones. In every leaf of this file the deeper pair gets the higher price.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77370(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim curVal_2874 As Single = 0.0
            curVal_2874 = curVal_2874 + 2874
            Dim sBaseValueForPriceHistory As Single = curVal_2874
            winPMC.SetPriceModValue("Base Price", curVal_2874)
            AddPricingHistory("Base Price", curVal_2874, iUnit, -1, -1, -1.0!, "=", 78813, sBaseValueForPriceHistory, False)
        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim curVal_2957 As Single = 0.0
            curVal_2957 = curVal_2957 + 2957
            Dim sBaseValueForPriceHistory As Single = curVal_2957
            winPMC.SetPriceModValue("Base Price", curVal_2957)
            AddPricingHistory("Base Price", curVal_2957, iUnit, -1, -1, -1.0!, "=", 78814, sBaseValueForPriceHistory, False)
        End If

    End Sub

    ''' <summary>
    ''' Same width band with a height above 81.1875, priced at 4956 or 5054 depending on jamb depth.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77371(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim curVal_4956 As Single = 0.0
            curVal_4956 = curVal_4956 + 4956
            Dim sBaseValueForPriceHistory As Single = curVal_4956
            winPMC.SetPriceModValue("Base Price", curVal_4956)
            AddPricingHistory("Base Price", curVal_4956, iUnit, -1, -1, -1.0!, "=", 78815, sBaseValueForPriceHistory, False)
        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim curVal_5054 As Single = 0.0
            curVal_5054 = curVal_5054 + 5054
            Dim sBaseValueForPriceHistory As Single = curVal_5054
            winPMC.SetPriceModValue("Base Price", curVal_5054)
            AddPricingHistory("Base Price", curVal_5054, iUnit, -1, -1, -1.0!, "=", 78816, sBaseValueForPriceHistory, False)
        End If

    End Sub

    ''' <summary>
    ''' Second width band (over 59.375 up to 70.375), split on height in the same way as R77364.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77365(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then

            GeneratePriceMods_PB9_R77372(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        If winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then

            GeneratePriceMods_PB9_R77373(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

    ''' <summary>
    ''' Worked path: iPType 24, width 65, height 80 and depth 6 5/8" go through R77299 into R77365
    ''' (59.375 &lt; 65 &lt;= 70.375), then to R77372 (80 &lt;= 81.1875). The second block here then
    ''' sets Base Price to 3180.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77372(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' The two strings are tested in the reverse order of R77370, which changes nothing because
        ' OrElse accepts either one.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            Dim curVal_3092 As Single = 0.0
            curVal_3092 = curVal_3092 + 3092
            Dim sBaseValueForPriceHistory As Single = curVal_3092
            winPMC.SetPriceModValue("Base Price", curVal_3092)
            AddPricingHistory("Base Price", curVal_3092, iUnit, -1, -1, -1.0!, "=", 78817, sBaseValueForPriceHistory, False)
        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            Dim curVal_3180 As Single = 0.0
            curVal_3180 = curVal_3180 + 3180
            Dim sBaseValueForPriceHistory As Single = curVal_3180
            winPMC.SetPriceModValue("Base Price", curVal_3180)
            AddPricingHistory("Base Price", curVal_3180, iUnit, -1, -1, -1.0!, "=", 78818, sBaseValueForPriceHistory, False)
        End If

    End Sub

    ''' <summary>
    ''' Second width band with taller heights: 5544 for the shallower depths, 5642 for the deeper.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77373(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            Dim curVal_5544 As Single = 0.0
            curVal_5544 = curVal_5544 + 5544
            Dim sBaseValueForPriceHistory As Single = curVal_5544
            winPMC.SetPriceModValue("Base Price", curVal_5544)
            AddPricingHistory("Base Price", curVal_5544, iUnit, -1, -1, -1.0!, "=", 78819, sBaseValueForPriceHistory, False)
        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            Dim curVal_5642 As Single = 0.0
            curVal_5642 = curVal_5642 + 5642
            Dim sBaseValueForPriceHistory As Single = curVal_5642
            winPMC.SetPriceModValue("Base Price", curVal_5642)
            AddPricingHistory("Base Price", curVal_5642, iUnit, -1, -1, -1.0!, "=", 78820, sBaseValueForPriceHistory, False)
        End If

    End Sub

    ''' <summary>
    ''' Third width band (over 70.375 up to 83.375), sent to R77700 or R77701 by the 81.1875 height
    ''' split.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77366(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then

            GeneratePriceMods_PB9_R77700(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        If winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then

            GeneratePriceMods_PB9_R77701(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

    ''' <summary>
    ''' Third width band at the lower heights: 3749 or 3847 depending on jamb depth.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77700(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            Dim curVal_3749 As Single = 0.0
            curVal_3749 = curVal_3749 + 3749
            Dim sBaseValueForPriceHistory As Single = curVal_3749
            winPMC.SetPriceModValue("Base Price", curVal_3749)
            AddPricingHistory("Base Price", curVal_3749, iUnit, -1, -1, -1.0!, "=", 78956, sBaseValueForPriceHistory, False)
        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            Dim curVal_3847 As Single = 0.0
            curVal_3847 = curVal_3847 + 3847
            Dim sBaseValueForPriceHistory As Single = curVal_3847
            winPMC.SetPriceModValue("Base Price", curVal_3847)
            AddPricingHistory("Base Price", curVal_3847, iUnit, -1, -1, -1.0!, "=", 78957, sBaseValueForPriceHistory, False)
        End If

    End Sub

    ''' <summary>
    ''' Third width band at heights above 81.1875: 6715 or 6813 depending on jamb depth.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77701(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            Dim curVal_6715 As Single = 0.0
            curVal_6715 = curVal_6715 + 6715
            Dim sBaseValueForPriceHistory As Single = curVal_6715
            winPMC.SetPriceModValue("Base Price", curVal_6715)
            AddPricingHistory("Base Price", curVal_6715, iUnit, -1, -1, -1.0!, "=", 78958, sBaseValueForPriceHistory, False)
        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            Dim curVal_6813 As Single = 0.0
            curVal_6813 = curVal_6813 + 6813
            Dim sBaseValueForPriceHistory As Single = curVal_6813
            winPMC.SetPriceModValue("Base Price", curVal_6813)
            AddPricingHistory("Base Price", curVal_6813, iUnit, -1, -1, -1.0!, "=", 78959, sBaseValueForPriceHistory, False)
        End If

    End Sub

    ''' <summary>
    ''' Fourth width band (over 83.375 up to 94.25), sent by height to R77702 or R77703.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77367(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then

            GeneratePriceMods_PB9_R77702(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        If winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then

            GeneratePriceMods_PB9_R77703(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

    ''' <summary>
    ''' Fourth width band at the lower heights: 4123 or 4221 depending on jamb depth.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77702(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            Dim curVal_4123 As Single = 0.0
            curVal_4123 = curVal_4123 + 4123
            Dim sBaseValueForPriceHistory As Single = curVal_4123
            winPMC.SetPriceModValue("Base Price", curVal_4123)
            AddPricingHistory("Base Price", curVal_4123, iUnit, -1, -1, -1.0!, "=", 78960, sBaseValueForPriceHistory, False)
        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            Dim curVal_4221 As Single = 0.0
            curVal_4221 = curVal_4221 + 4221
            Dim sBaseValueForPriceHistory As Single = curVal_4221
            winPMC.SetPriceModValue("Base Price", curVal_4221)
            AddPricingHistory("Base Price", curVal_4221, iUnit, -1, -1, -1.0!, "=", 78961, sBaseValueForPriceHistory, False)
        End If

    End Sub

    ''' <summary>
    ''' Widest and tallest combination reachable for iPType 24 in this tree, priced at 7343 or 7450.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77703(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            Dim curVal_7343 As Single = 0.0
            curVal_7343 = curVal_7343 + 7343
            Dim sBaseValueForPriceHistory As Single = curVal_7343
            winPMC.SetPriceModValue("Base Price", curVal_7343)
            AddPricingHistory("Base Price", curVal_7343, iUnit, -1, -1, -1.0!, "=", 78962, sBaseValueForPriceHistory, False)
        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            Dim curVal_7450 As Single = 0.0
            curVal_7450 = curVal_7450 + 7450
            Dim sBaseValueForPriceHistory As Single = curVal_7450
            winPMC.SetPriceModValue("Base Price", curVal_7450)
            AddPricingHistory("Base Price", curVal_7450, iUnit, -1, -1, -1.0!, "=", 78963, sBaseValueForPriceHistory, False)
        End If

    End Sub

    ''' <summary>
    ''' For iPType 25, routes by the operating-panel answer. The two-side and single-side 3LITE
    ''' choices go to R77368 and the two center-panel choices go to R77369. An answer in neither
    ''' set, or a hidden question, routes nowhere.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77301(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' AndAlso binds tighter than OrElse in Visual Basic, so each listed answer is paired with
        ' its own visibility check, and the three pairs are then joined by OrElse.
        If winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) OrElse winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) OrElse winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) Then

            GeneratePriceMods_PB9_R77368(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        ' These are literal string comparisons, so the stored answer must carry the same wording,
        ' parentheses and spacing to match; any other panel text skips both branches.
        If winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) OrElse winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) Then

            GeneratePriceMods_PB9_R77369(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

    ''' <summary>
    ''' Width bands for this panel layout run higher than for iPType 24: up to 86.125, then up to
    ''' 102.625, 122.125 and 138.5. The same rule applies that a boundary width belongs to the lower
    ''' band.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77368(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Here the > 0 test is the outer If and the upper limit the inner one, the reverse of the
        ' nesting in R77299. Both conditions must hold either way, so the order does not change
        ' which widths pass.
        If winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            If winProps.DV9_FrameWidthValue <= 86.125! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

                GeneratePriceMods_PB9_R77374(wsProps, winProps, gaProps, winPMC, iUnit)

            End If

        End If

        If winProps.DV9_FrameWidthValue <= 102.625! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            If winProps.DV9_FrameWidthValue > 86.125! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

                GeneratePriceMods_PB9_R77375(wsProps, winProps, gaProps, winPMC, iUnit)

            End If

        End If

        If winProps.DV9_FrameWidthValue <= 122.125! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            If winProps.DV9_FrameWidthValue > 102.625! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

                GeneratePriceMods_PB9_R77376(wsProps, winProps, gaProps, winPMC, iUnit)

            End If

        End If

        ' A width above 138.5 matches none of the four bands, so this method gives it no price.
        If winProps.DV9_FrameWidthValue <= 138.5! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            If winProps.DV9_FrameWidthValue > 122.125! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

                GeneratePriceMods_PB9_R77377(wsProps, winProps, gaProps, winPMC, iUnit)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Splits height at the same 81.1875 threshold: heights up to and including it go to R77704,
    ''' larger ones to R77705.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77374(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then

            GeneratePriceMods_PB9_R77704(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        If winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then

            GeneratePriceMods_PB9_R77705(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

#End Region 'Price Add Does Exist Elements

#End Region 'Generated Scripts

End Class
