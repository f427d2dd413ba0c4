' Sets one "Base Price" price modification for a PB9 window by walking a fixed decision tree of
' routing methods that test product type, frame width, frame height and base jamb depth.
' Dispatchers such as GeneratePriceMods_PB9_R77295, R77395 and R77398 each pick a branch from the
' window's properties and pass all five arguments on unchanged. Leaf methods then write a constant
' amount into the caller's PriceModContainer and log it through AddPricingHistory. The only state
' these methods touch is winPMC and the pricing history kept by the base class, and every leaf in
' this file writes at most one price per call. Inputs outside every band, or width and height
' fields that IsVisible rejects, leave the container as it was.
Imports ZALDETIA.DataAccessInterface
Imports WeltaRia
Imports WeltaRia.Interface


Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Leaf step that picks one of two fixed base prices from the jamb depth answer: 5640 for "5
    ''' 3/8" or "5 1/2", and 5767 for "6 5/8" or "7 1/4". The strings must match exactly, including
    ''' the trailing inch mark, so any other answer, such as an empty one or a differently spaced
    ''' value, sets no price.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77780(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        ' The two depth groups test different strings, so at most one of the two blocks runs on a
        ' call.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            ' dbl starts at zero and has one constant added, so it ends equal to that constant.
            ' For example, 0 + 5640 = 5640.
            Dim dbl As Single = 0.0F
            Dim dblOverride As Single

            dbl = dbl + 5640.0F
            ' dblOverride takes the same value, so the history call receives one number as both
            ' the computed amount and the override.
            dblOverride = dbl
            ' Stores the amount under the "Base Price" key of the container the caller passed in.
            ' The method returns nothing, so the price reaches the caller only through winPMC.
            winPMC.SetPriceModValue("Base Price", dbl)
            ' Logs the same amount with the unit index iUnit, -1 in the three index slots (one of
            ' them cast to SubUnitTypes), the "=" operator and a record number that is different
            ' for every branch in this file.
            AddPricingHistory("Base Price", dbl, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 79319, dblOverride, False)
        End If

        ' Deeper jamb depths take the second price, 5767 here, which is 127 more than the shallow
        ' price.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            Dim dbl As Single = 0.0F
            Dim dblOverride As Single

            dbl = dbl + 5767.0F
            dblOverride = dbl
            winPMC.SetPriceModValue("Base Price", dbl)
            AddPricingHistory("Base Price", dbl, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 79320, dblOverride, False)
        End If

    End Sub
    ''' <summary>
    ''' Same depth split as GeneratePriceMods_PB9_R77780 with larger amounts: 9349 for the shallow
    ''' depths and 9477 for the deep ones.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77781(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            Dim dbl As Single = 0.0F
            Dim dblOverride As Single

            dbl = dbl + 9349.0F
            dblOverride = dbl
            winPMC.SetPriceModValue("Base Price", dbl)
            AddPricingHistory("Base Price", dbl, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 79321, dblOverride, False)
        End If

        ' An answer such as "6 1/2" matches neither block, and any "Base Price" value already in
        ' winPMC is left untouched.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            Dim dbl As Single = 0.0F
            Dim dblOverride As Single

            dbl = dbl + 9477.0F
            dblOverride = dbl
            winPMC.SetPriceModValue("Base Price", dbl)
            AddPricingHistory("Base Price", dbl, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 79322, dblOverride, False)
        End If

    End Sub

    ''' <summary>
    ''' Routes by frame width into two bands. Widths in (0, 116.1875] go to
    ''' GeneratePriceMods_PB9_R77744 and widths in (116.1875, 138.1875] go to
    ''' GeneratePriceMods_PB9_R77745; each band then splits on height. Example: width 100 passes
    ''' both tests of the first block and goes to R77744, and 116.1875 itself also lands there
    ''' because the first test uses &lt;=.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77395(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        ' The width must also pass IsVisible on D9_FrameWidthFree. If it does not, neither band
        ' runs and no price is set.
        If winProps.DV9_FrameWidthValue <= 116.1875F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            ' The inner test excludes zero and negative widths, so a width of 0 produces no price.
            If winProps.DV9_FrameWidthValue > 0.0F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                GeneratePriceMods_PB9_R77744(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

        End If

        ' The two bands split at 116.1875 with <= on one side and > on the other, so no width can
        ' reach both.
        If winProps.DV9_FrameWidthValue > 116.1875F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            ' Widths above 138.1875 fail every test and set nothing.
            If winProps.DV9_FrameWidthValue <= 138.1875F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                GeneratePriceMods_PB9_R77745(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

        End If

    End Sub
    ''' <summary>
    ''' Splits the narrower width band by frame height: heights up to 81.1875 go to R77746 and
    ''' taller ones go to R77747. The height must also pass IsVisible on D3_FrameHeightFree, or
    ''' neither call runs.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77744(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        ' A height of exactly 81.1875 takes this branch because the test is <=. The next test uses
        ' >, so the two never both fire.
        If winProps.DV3_FrameHeightValue <= 81.1875F AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77746(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.DV3_FrameHeightValue > 81.1875F AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77747(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub
    ''' <summary>
    ''' Leaf for the narrower and shorter frame: 5003 for the shallow jamb depths and 5111 for the
    ''' deep ones. Example: width 100, height 80 and depth "7 1/4" reach this method through R77395
    ''' and R77744 and store 5111.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77746(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            Dim dbl As Single = 0.0F
            Dim dblOverride As Single

            dbl = dbl + 5003.0F
            dblOverride = dbl
            winPMC.SetPriceModValue("Base Price", dbl)
            AddPricingHistory("Base Price", dbl, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 79323, dblOverride, False)
        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            Dim dbl As Single = 0.0F
            Dim dblOverride As Single

            dbl = dbl + 5111.0F
            dblOverride = dbl
            winPMC.SetPriceModValue("Base Price", dbl)
            AddPricingHistory("Base Price", dbl, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 79324, dblOverride, False)
        End If

    End Sub
    ''' <summary>
    ''' Leaf for the narrower band with height above 81.1875: 8871 for shallow depths and 8979 for
    ''' deep ones.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77747(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            Dim dbl As Single = 0.0F
            Dim dblOverride As Single

            dbl = dbl + 8871.0F
            dblOverride = dbl
            winPMC.SetPriceModValue("Base Price", dbl)
            AddPricingHistory("Base Price", dbl, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 79325, dblOverride, False)
        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            Dim dbl As Single = 0.0F
            Dim dblOverride As Single

            dbl = dbl + 8979.0F
            dblOverride = dbl
            winPMC.SetPriceModValue("Base Price", dbl)
            AddPricingHistory("Base Price", dbl, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 79326, dblOverride, False)
        End If

    End Sub
    ''' <summary>
    ''' Height split for the wider band (116.1875, 138.1875]. It sends shorter frames to R77748 and
    ''' taller ones to R77749, using the same 81.1875 cutoff as R77744.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77745(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        If winProps.DV3_FrameHeightValue <= 81.1875F AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77748(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.DV3_FrameHeightValue > 81.1875F AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77749(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub
    ''' <summary>
    ''' Leaf for the wider and shorter frame: 5356 for shallow depths and 5483 for deep ones.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77748(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            Dim dbl As Single = 0.0F
            Dim dblOverride As Single

            dbl = dbl + 5356.0F
            dblOverride = dbl
            winPMC.SetPriceModValue("Base Price", dbl)
            AddPricingHistory("Base Price", dbl, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 79327, dblOverride, False)
        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            Dim dbl As Single = 0.0F
            Dim dblOverride As Single

            dbl = dbl + 5483.0F
            dblOverride = dbl
            winPMC.SetPriceModValue("Base Price", dbl)
            AddPricingHistory("Base Price", dbl, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 79328, dblOverride, False)
        End If

    End Sub
    ''' <summary>
    ''' Leaf for the wider and taller frame: 9543 for shallow depths and 9670 for deep ones. These
    ''' are the largest amounts reachable through R77395.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77749(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            Dim dbl As Single = 0.0F
            Dim dblOverride As Single

            dbl = dbl + 9543.0F
            dblOverride = dbl
            winPMC.SetPriceModValue("Base Price", dbl)
            AddPricingHistory("Base Price", dbl, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 79329, dblOverride, False)
        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            Dim dbl As Single = 0.0F
            Dim dblOverride As Single

            dbl = dbl + 9670.0F
            dblOverride = dbl
            winPMC.SetPriceModValue("Base Price", dbl)
            AddPricingHistory("Base Price", dbl, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 79330, dblOverride, False)
        End If

    End Sub

    ''' <summary>
    ''' Top-level dispatcher by product type alone, with no dimension checks. The pocket type goes
    ''' to R77398, the lock type to R77399 and the plain type to R77400. An iPType matching none of
    ''' the three sets no price.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77295(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        If winProps.iPType = ProductTypes.PB9_FibExtDoubleHungPocket Then
            GeneratePriceMods_PB9_R77398(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.iPType = ProductTypes.PB9_FibExtDoubleHungLock Then
            GeneratePriceMods_PB9_R77399(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.iPType = ProductTypes.PB9_FibExtDoubleHung Then
            GeneratePriceMods_PB9_R77400(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub
    ''' <summary>
    ''' Width bands for the pocket type are (0, 59.375], (59.375, 70.375], (70.375, 83.375] and
    ''' (83.375, 94.25], each forwarding to its own height split. Example: width 65 fails the first
    ''' band's &lt;= 59.375 test, passes 59.375 &lt; 65 &lt;= 70.375 and goes to R77421. Widths
    ''' above 94.25 set nothing.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77398(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        If winProps.DV9_FrameWidthValue <= 59.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            If winProps.DV9_FrameWidthValue > 0.0F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                GeneratePriceMods_PB9_R77420(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

        End If

        If winProps.DV9_FrameWidthValue > 59.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            If winProps.DV9_FrameWidthValue <= 70.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                GeneratePriceMods_PB9_R77421(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

        End If

        ' The last two bands test the upper bound in the outer If and the lower bound in the inner
        ' one, the reverse of the first two. Both conditions must hold either way, so the order
        ' does not change which band is chosen.
        If winProps.DV9_FrameWidthValue <= 83.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            If winProps.DV9_FrameWidthValue > 70.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                GeneratePriceMods_PB9_R77422(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

        End If

        If winProps.DV9_FrameWidthValue <= 94.25F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            If winProps.DV9_FrameWidthValue > 83.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                GeneratePriceMods_PB9_R77423(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

        End If

    End Sub
    ''' <summary>
    ''' Height split for the narrowest pocket band: R77427 for heights up to 81.1875 and R77428
    ''' above.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77420(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        If winProps.DV3_FrameHeightValue <= 81.1875F AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77427(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.DV3_FrameHeightValue > 81.1875F AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77428(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub
    ''' <summary>
    ''' Leaf for the narrowest and shorter pocket frame: 2874 for shallow depths and 2957 for deep
    ''' ones.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77427(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            Dim dbl As Single = 0.0F
            Dim dblOverride As Single

            dbl = dbl + 2874.0F
            dblOverride = dbl
            winPMC.SetPriceModValue("Base Price", dbl)
            AddPricingHistory("Base Price", dbl, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78835, dblOverride, False)
        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            Dim dbl As Single = 0.0F
            Dim dblOverride As Single

            dbl = dbl + 2957.0F
            dblOverride = dbl
            winPMC.SetPriceModValue("Base Price", dbl)
            AddPricingHistory("Base Price", dbl, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78836, dblOverride, False)
        End If

    End Sub
    ''' <summary>
    ''' Leaf for the narrowest pocket band with height above 81.1875: 4956 for shallow depths and
    ''' 5054 for deep ones.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77428(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            Dim dbl As Single = 0.0F
            Dim dblOverride As Single

            dbl = dbl + 4956.0F
            dblOverride = dbl
            winPMC.SetPriceModValue("Base Price", dbl)
            AddPricingHistory("Base Price", dbl, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78833, dblOverride, False)
        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            Dim dbl As Single = 0.0F
            Dim dblOverride As Single

            dbl = dbl + 5054.0F
            dblOverride = dbl
            winPMC.SetPriceModValue("Base Price", dbl)
            AddPricingHistory("Base Price", dbl, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78834, dblOverride, False)
        End If

    End Sub
    ''' <summary>
    ''' Height split for the second pocket band (59.375, 70.375], using the same 81.1875 cutoff.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77421(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        If winProps.DV3_FrameHeightValue <= 81.1875F AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77429(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.DV3_FrameHeightValue > 81.1875F AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77430(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub
    ''' <summary>
    ''' Leaf for the second pocket band and shorter frame: 3092 for shallow depths and 3180 for deep
    ''' ones.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77429(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            Dim dbl As Single = 0.0F
            Dim dblOverride As Single

            dbl = dbl + 3092.0F
            dblOverride = dbl
            winPMC.SetPriceModValue("Base Price", dbl)
            AddPricingHistory("Base Price", dbl, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78837, dblOverride, False)
        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            Dim dbl As Single = 0.0F
            Dim dblOverride As Single

            dbl = dbl + 3180.0F
            dblOverride = dbl
            winPMC.SetPriceModValue("Base Price", dbl)
            AddPricingHistory("Base Price", dbl, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78838, dblOverride, False)
        End If

    End Sub
    ''' <summary>
    ''' Leaf for the second pocket band with height above 81.1875. Example: pocket type, width 65,
    ''' height 90 and depth "5 1/2" route through R77398 and R77421 to here and store 5544. Deep
    ''' depths store 5642.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77430(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            Dim dbl As Single = 0.0F
            Dim dblOverride As Single

            dbl = dbl + 5544.0F
            dblOverride = dbl
            winPMC.SetPriceModValue("Base Price", dbl)
            AddPricingHistory("Base Price", dbl, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78839, dblOverride, False)
        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            Dim dbl As Single = 0.0F
            Dim dblOverride As Single

            dbl = dbl + 5642.0F
            dblOverride = dbl
            winPMC.SetPriceModValue("Base Price", dbl)
            AddPricingHistory("Base Price", dbl, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78840, dblOverride, False)
        End If

    End Sub
    ''' <summary>
    ''' Height split for the third pocket band (70.375, 83.375]: R77750 for heights up to 81.1875
    ''' and R77751 above.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77422(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        If winProps.DV3_FrameHeightValue <= 81.1875F AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77750(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.DV3_FrameHeightValue > 81.1875F AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77751(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub
    ''' <summary>
    ''' Leaf for the third pocket band and shorter frame: 3749 for shallow depths and 3847 for deep
    ''' ones.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77750(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            Dim dbl As Single = 0.0F
            Dim dblOverride As Single

            dbl = dbl + 3749.0F
            dblOverride = dbl
            winPMC.SetPriceModValue("Base Price", dbl)
            AddPricingHistory("Base Price", dbl, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 79347, dblOverride, False)
        End If

        ' As in every leaf, the deep-depth block only runs for an exact "6 5/8" or "7 1/4" answer.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            Dim dbl As Single = 0.0F
            Dim dblOverride As Single

            dbl = dbl + 3847.0F
            dblOverride = dbl
            winPMC.SetPriceModValue("Base Price", dbl)
            AddPricingHistory("Base Price", dbl, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 79348, dblOverride, False)
        End If

    End Sub

End Class
