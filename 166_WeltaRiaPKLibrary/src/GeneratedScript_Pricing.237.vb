' Sets a window's "Base Price" through a tree of rule methods. The entry routine branches on
' product type, the fixed-window branch on frame width band, each width band on frame height
' adjusted by a sill test, and each leaf on the jamb depth answer. Every method passes the same
' five arguments down unchanged, so winProps, the price-mod container winPMC and the unit number
' travel the whole path. The sill test runs at most once and is cached on winProps through the
' CFNotSet_IsAllPVCSill flag. A leaf writes one fixed amount under "Base Price" and logs it;
' inputs that match no band or answer get no price from these methods.
Imports WeltaRia.PriceModTypes
Imports WeltaRia.ProductCategories
Imports WeltaRia.PKProductTypes
Imports WeltaRia.ZALDETIAProductSeries
Imports WeltaRia.Manufacturers
Imports WeltaRia.PKComponentTypes
Imports WeltaRia.PKAttributeTypes
Imports WeltaRia.PKAttributeDataTypes
Imports WeltaRia.PKAttributeUOMTypes
Imports WeltaRia.ProductTypes
Imports WeltaRia.PKPriceBookCalculationTypes
Imports WeltaRia.PKComponentInsertTypes
Imports WeltaRia.PKComponentParamTypes
Imports WeltaRia.PKComponentClasses
Imports WeltaRia.HeightDirections
Imports WeltaRia.ProdSerLevels
Imports WeltaRia.PKDependencyDefClasses
Imports WeltaRia.ExtendedPriceModTypes

Partial Public Class GeneratedScript_Pricing
Inherits NonCS_Pricing

' JIT (Just In Time) compiled functions

<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB9_R77201(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    ' The two tests are exact complements on iPType, so each window goes down exactly one of the
    ' two branches.
    If winProps.iPType <> ProductTypes.WindowsDbHung Then
        'R77567
        GeneratePriceMods_PB9_R77567(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' Hung windows skip the fixed, customized and garden routing in R77567 entirely.
    If winProps.iPType = ProductTypes.WindowsDbHung Then
        'R77568
        GeneratePriceMods_PB9_R77568(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
End Sub


''' <summary>
''' Routes non-hung windows by product type. The three product types are distinct values compared
''' for equality, so at most one branch runs; any other non-hung type falls through with no price
''' set here.
''' </summary>
<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB9_R77567(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    If winProps.iPType = ProductTypes.WindowsDbFixed Then
        'R77569
        GeneratePriceMods_PB9_R77569(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    If winProps.iPType = ProductTypes.WindowsDbFixedCustomized Then
        'R77570
        GeneratePriceMods_PB9_R77570(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    If winProps.iPType = ProductTypes.WindowsDbGardenWindow Then
        'R77571
        GeneratePriceMods_PB9_R77571(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
End Sub


''' <summary>
''' Picks a frame width band and delegates to that band's height routine. The bands are (0, 59.375],
''' (59.375, 70.375], (70.375, 83.375] and (83.375, 94.25]; each boundary is inclusive on the upper
''' side only, so a width matches at most one band. A width of 0 or below, a width over 94.25, or a
''' hidden width field matches none.
''' </summary>
<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB9_R77569(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    ' Example: a width of exactly 59.375 passes the <= test here and fails the > test of the next
    ' band, so only R77572 runs.
    If winProps.DV9_FrameWidthValue <= 59.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 0F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then    'R77572
        GeneratePriceMods_PB9_R77572(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' A width of 65 lands only in this band and leads to the R82647 or R82648 prices.
    If winProps.DV9_FrameWidthValue > 59.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 70.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then    'R77573
        GeneratePriceMods_PB9_R77573(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' The upper bound 83.375 is included here, so a width of 83.375 is priced with the R82649 or
    ' R82650 amounts.
    If winProps.DV9_FrameWidthValue <= 83.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 70.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then    'R77574
        GeneratePriceMods_PB9_R77574(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' This is the widest band; anything above 94.25 gets no base price from this routine.
    If winProps.DV9_FrameWidthValue <= 94.25F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 83.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then    'R77575
        GeneratePriceMods_PB9_R77575(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
End Sub


''' <summary>
''' Splits on frame height for the narrowest band, with the split point depending on the sill test.
''' Windows without an all-PVC sill split at 81.188, windows with one split at 81.5. The two blocks
''' below are complements for a visible height, so exactly one of R82645 or R82646 runs; a hidden
''' height field runs neither.
''' </summary>
<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB9_R77572(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    ' Reused by both blocks; each block assigns it afresh before testing, so the first block's
    ' result never carries into the second.
    Dim bCondition As Boolean

    ' First half of the "short" test: height at or under 81.188 and, below, no all-PVC sill.
    bCondition = winProps.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
    If bCondition Then
        ' Lazy fill of the cached sill result. CustomCondition is only called once a height test
        ' has passed, and clearing the flag makes every later check on this winProps reuse the
        ' stored value instead of calling again.
        If winProps.CFNotSet_IsAllPVCSill Then
            ' The condition is evaluated against winPMC and the current price book, so its result
            ' depends on what the container holds at this point in the pricing run.
            winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsAllPVCSill = False
        End If
        ' If the sill is all-PVC, bCondition turns False here and the 81.5 threshold below gets
        ' its chance.
        bCondition = Not winProps.CF_IsAllPVCSill
    End If
    ' Reached when the height is over 81.188, the height is hidden, or the sill is all-PVC.
    If Not bCondition Then
        ' Example: height 81.3 with an all-PVC sill fails the 81.188 test above, passes this 81.5
        ' test, and bCondition becomes True from the sill value. Without the sill, the same height
        ' ends False here and is priced by the tall block instead.
        bCondition = winProps.DV3_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Only an all-PVC sill keeps the wider 81.5 limit; a non-PVC sill leaves bCondition
            ' False.
            bCondition = winProps.CF_IsAllPVCSill
        End If
    End If
    ' True means (height <= 81.188 and not all-PVC) or (height <= 81.5 and all-PVC).
    If bCondition Then
        'R82645
        GeneratePriceMods_PB9_R82645(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' Mirror of the short test: height over 81.188 and no all-PVC sill.
    bCondition = winProps.DV3_FrameHeightValue > 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
    If bCondition Then
        If winProps.CFNotSet_IsAllPVCSill Then
            winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsAllPVCSill = False
        End If
        ' For an all-PVC sill this turns False so the stricter 81.5 limit below decides instead.
        bCondition = Not winProps.CF_IsAllPVCSill
    End If
    ' The same cache is checked again here because this block can be the first to reach the sill
    ' test, for example when the height is over 81.188.
    If Not bCondition Then
        ' Example: height 81.3 with an all-PVC sill fails this test, so the window stays with the
        ' short price; at 81.6 it passes and gets the tall price.
        bCondition = winProps.DV3_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = winProps.CF_IsAllPVCSill
        End If
    End If
    ' True means (height > 81.188 and not all-PVC) or (height > 81.5 and all-PVC), the exact
    ' complement of the short test for a visible height.
    If bCondition Then
        'R82646
        GeneratePriceMods_PB9_R82646(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
End Sub


''' <summary>
''' Leaf price for the narrowest band with a short frame. The jamb depth answer is compared as an
''' exact string including the inch mark. "5 3/8"" and "5 1/2"" share one amount, "6 5/8"" and "7
''' 1/4"" share another, and any other answer sets nothing.
''' </summary>
<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB9_R82645(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim fTemp As Single
    Dim cfBasePrice As Single
    ' The two depth tests use disjoint literals, so at most one of the two blocks below runs per
    ' call.
    If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
        cfBasePrice = 0.0F
        ' The amount is built as zero plus a constant, so the result is just the constant, here
        ' 2837.
        cfBasePrice = (cfBasePrice + 2837.0F)

        ' fTemp holds the same value so the history entry receives the final amount in both value
        ' slots.
        fTemp = cfBasePrice
        winPMC.SetPriceModValue("Base Price", cfBasePrice)
        ' The history call follows the container update and passes the unit number and a rule
        ' number (78700 here) that differs for each price line.
        AddPricingHistory("Base Price", cfBasePrice, iUnit, -1, -1, -1, "=", 78700, fTemp, False)
    End If

    ' Example: a depth answer of "7 1/4"" skips the block above and sets a Base Price of 2972.
    If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
        cfBasePrice = 0.0F
        cfBasePrice = (cfBasePrice + 2972.0F)

        fTemp = cfBasePrice
        winPMC.SetPriceModValue("Base Price", cfBasePrice)
        AddPricingHistory("Base Price", cfBasePrice, iUnit, -1, -1, -1, "=", 78701, fTemp, False)
    End If
End Sub


''' <summary>
''' Leaf price for the narrowest band with a tall frame. It uses the same depth grouping as R82645
''' with larger amounts: 3932 for the 5-inch depths and 4104 for the 6 5/8 and 7 1/4 depths.
''' </summary>
<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB9_R82646(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim fTemp As Single
    Dim cfBasePrice As Single
    ' An answer written differently, such as without the inch mark, matches neither block and
    ' leaves the Base Price unset by this method.
    If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
        cfBasePrice = 0.0F
        cfBasePrice = (cfBasePrice + 3932.0F)

        fTemp = cfBasePrice
        winPMC.SetPriceModValue("Base Price", cfBasePrice)
        AddPricingHistory("Base Price", cfBasePrice, iUnit, -1, -1, -1, "=", 78702, fTemp, False)
    End If

    If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
        cfBasePrice = 0.0F
        cfBasePrice = (cfBasePrice + 4104.0F)

        fTemp = cfBasePrice
        winPMC.SetPriceModValue("Base Price", cfBasePrice)
        AddPricingHistory("Base Price", cfBasePrice, iUnit, -1, -1, -1, "=", 78703, fTemp, False)
    End If
End Sub


''' <summary>
''' Height split for widths over 59.375 up to 70.375. The logic is identical to R77572, including
''' the shared sill cache, and it differs only in the leaf routines it calls.
''' </summary>
<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB9_R77573(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim bCondition As Boolean

    ' Example: height 80 with no all-PVC sill gives True here, so R82647 runs and the tall block
    ' below ends False.
    bCondition = winProps.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
    If bCondition Then
        If winProps.CFNotSet_IsAllPVCSill Then
            winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsAllPVCSill = False
        End If
        bCondition = Not winProps.CF_IsAllPVCSill
    End If
    If Not bCondition Then
        bCondition = winProps.DV3_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = winProps.CF_IsAllPVCSill
        End If
    End If
    If bCondition Then
        'R82647
        GeneratePriceMods_PB9_R82647(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' Example: height 81.4 with no all-PVC sill passes this test and Not False keeps it True, so
    ' R82648 prices it.
    bCondition = winProps.DV3_FrameHeightValue > 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
    If bCondition Then
        If winProps.CFNotSet_IsAllPVCSill Then
            winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsAllPVCSill = False
        End If
        bCondition = Not winProps.CF_IsAllPVCSill
    End If
    If Not bCondition Then
        bCondition = winProps.DV3_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = winProps.CF_IsAllPVCSill
        End If
    End If
    If bCondition Then
        'R82648
        GeneratePriceMods_PB9_R82648(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
End Sub


''' <summary>
''' Leaf price for widths up to 70.375 with a short frame: 3063 for the 5 3/8 or 5 1/2 depth, 3197
''' for the 6 5/8 or 7 1/4 depth, logged under rules 78704 and 78705.
''' </summary>
<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB9_R82647(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim fTemp As Single
    Dim cfBasePrice As Single
    If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
        cfBasePrice = 0.0F
        cfBasePrice = (cfBasePrice + 3063.0F)

        fTemp = cfBasePrice
        winPMC.SetPriceModValue("Base Price", cfBasePrice)
        AddPricingHistory("Base Price", cfBasePrice, iUnit, -1, -1, -1, "=", 78704, fTemp, False)
    End If

    If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
        cfBasePrice = 0.0F
        cfBasePrice = (cfBasePrice + 3197.0F)

        fTemp = cfBasePrice
        winPMC.SetPriceModValue("Base Price", cfBasePrice)
        AddPricingHistory("Base Price", cfBasePrice, iUnit, -1, -1, -1, "=", 78705, fTemp, False)
    End If
End Sub


''' <summary>
''' Leaf price for widths up to 70.375 with a tall frame: 4417 or 4589 by depth group. Example:
''' width 65, height 82, depth "6 5/8"" takes R77573's tall branch and sets 4589.
''' </summary>
<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB9_R82648(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim fTemp As Single
    Dim cfBasePrice As Single
    If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
        cfBasePrice = 0.0F
        cfBasePrice = (cfBasePrice + 4417.0F)

        fTemp = cfBasePrice
        winPMC.SetPriceModValue("Base Price", cfBasePrice)
        AddPricingHistory("Base Price", cfBasePrice, iUnit, -1, -1, -1, "=", 78706, fTemp, False)
    End If

    If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
        cfBasePrice = 0.0F
        cfBasePrice = (cfBasePrice + 4589.0F)

        fTemp = cfBasePrice
        winPMC.SetPriceModValue("Base Price", cfBasePrice)
        AddPricingHistory("Base Price", cfBasePrice, iUnit, -1, -1, -1, "=", 78707, fTemp, False)
    End If
End Sub


''' <summary>
''' Height split for widths over 70.375 up to 83.375. Same complementary short and tall tests as the
''' other bands, with the 81.188 or 81.5 limit picked by the cached sill result.
''' </summary>
<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB9_R77574(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim bCondition As Boolean

    bCondition = winProps.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
    If bCondition Then
        If winProps.CFNotSet_IsAllPVCSill Then
            winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsAllPVCSill = False
        End If
        bCondition = Not winProps.CF_IsAllPVCSill
    End If
    If Not bCondition Then
        bCondition = winProps.DV3_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = winProps.CF_IsAllPVCSill
        End If
    End If
    If bCondition Then
        'R82649
        GeneratePriceMods_PB9_R82649(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    bCondition = winProps.DV3_FrameHeightValue > 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
    If bCondition Then
        If winProps.CFNotSet_IsAllPVCSill Then
            winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsAllPVCSill = False
        End If
        bCondition = Not winProps.CF_IsAllPVCSill
    End If
    If Not bCondition Then
        bCondition = winProps.DV3_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = winProps.CF_IsAllPVCSill
        End If
    End If
    If bCondition Then
        'R82650
        GeneratePriceMods_PB9_R82650(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
End Sub


''' <summary>
''' Leaf price for widths up to 83.375 with a short frame: 3741 for the 5-inch depth group, 3888 for
''' the 6 5/8 and 7 1/4 group.
''' </summary>
<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB9_R82649(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim fTemp As Single
    Dim cfBasePrice As Single
    If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
        cfBasePrice = 0.0F
        cfBasePrice = (cfBasePrice + 3741.0F)

        fTemp = cfBasePrice
        winPMC.SetPriceModValue("Base Price", cfBasePrice)
        AddPricingHistory("Base Price", cfBasePrice, iUnit, -1, -1, -1, "=", 78708, fTemp, False)
    End If

    If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
        cfBasePrice = 0.0F
        cfBasePrice = (cfBasePrice + 3888.0F)

        fTemp = cfBasePrice
        winPMC.SetPriceModValue("Base Price", cfBasePrice)
        AddPricingHistory("Base Price", cfBasePrice, iUnit, -1, -1, -1, "=", 78709, fTemp, False)
    End If
End Sub


''' <summary>
''' Leaf price for widths up to 83.375 with a tall frame: 5395 or 5566 by depth group, logged under
''' rules 78710 and 78711.
''' </summary>
<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB9_R82650(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim fTemp As Single
    Dim cfBasePrice As Single
    If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
        cfBasePrice = 0.0F
        cfBasePrice = (cfBasePrice + 5395.0F)

        fTemp = cfBasePrice
        winPMC.SetPriceModValue("Base Price", cfBasePrice)
        AddPricingHistory("Base Price", cfBasePrice, iUnit, -1, -1, -1, "=", 78710, fTemp, False)
    End If

    If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
        cfBasePrice = 0.0F
        cfBasePrice = (cfBasePrice + 5566.0F)

        fTemp = cfBasePrice
        winPMC.SetPriceModValue("Base Price", cfBasePrice)
        AddPricingHistory("Base Price", cfBasePrice, iUnit, -1, -1, -1, "=", 78711, fTemp, False)
    End If
End Sub


''' <summary>
''' Height split for the widest band, over 83.375 up to 94.25. The sill result may already be cached
''' by an earlier call on the same winProps, in which case CustomCondition is not called again.
''' </summary>
<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB9_R77575(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim bCondition As Boolean

    bCondition = winProps.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
    If bCondition Then
        If winProps.CFNotSet_IsAllPVCSill Then
            winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsAllPVCSill = False
        End If
        bCondition = Not winProps.CF_IsAllPVCSill
    End If
    If Not bCondition Then
        bCondition = winProps.DV3_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = winProps.CF_IsAllPVCSill
        End If
    End If
    ' Short frames in this band go to R82651.
    If bCondition Then
        'R82651
        GeneratePriceMods_PB9_R82651(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    bCondition = winProps.DV3_FrameHeightValue > 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
    If bCondition Then
        If winProps.CFNotSet_IsAllPVCSill Then
            winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsAllPVCSill = False
        End If
        bCondition = Not winProps.CF_IsAllPVCSill
    End If
    If Not bCondition Then
        bCondition = winProps.DV3_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = winProps.CF_IsAllPVCSill
        End If
    End If
    ' Tall frames in this band go to R82652.
    If bCondition Then
        'R82652
        GeneratePriceMods_PB9_R82652(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
End Sub


''' <summary>
''' Leaf price for the widest band with a short frame: 4136 for the 5 3/8 or 5 1/2 depth, 4307 for
''' the 6 5/8 or 7 1/4 depth. Example: width 90, height 81.5 with an all-PVC sill counts as short
''' and with depth "5 1/2"" sets 4136.
''' </summary>
<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB9_R82651(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim fTemp As Single
    Dim cfBasePrice As Single
    If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
        cfBasePrice = 0.0F
        cfBasePrice = (cfBasePrice + 4136.0F)

        fTemp = cfBasePrice
        winPMC.SetPriceModValue("Base Price", cfBasePrice)
        AddPricingHistory("Base Price", cfBasePrice, iUnit, -1, -1, -1, "=", 78712, fTemp, False)
    End If

    If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
        cfBasePrice = 0.0F
        cfBasePrice = (cfBasePrice + 4307.0F)

        fTemp = cfBasePrice
        winPMC.SetPriceModValue("Base Price", cfBasePrice)
        AddPricingHistory("Base Price", cfBasePrice, iUnit, -1, -1, -1, "=", 78713, fTemp, False)
    End If
End Sub


End Class
