' Sets a window's "Base Price" price mod from its frame width band, its frame height band and its
' base jamb depth answer, and records each assignment in pricing history. Dispatcher methods
' choose the band: R77757 splits on width at 89.125, 105.625, 125.125 and 141.5, then R77758 to
' R77761 split on height at 81.1875, and R77764 does the same height split alone. Only the leaf
' methods hold prices. Each leaf sets one fixed amount for the "5 3/8"" / 5 1/2"" jamb group or a
' higher amount for the "6 5/8"" / 7 1/4"" group. A dimension takes part only when IsVisible
' reports its free-entry field visible.
Imports WeltaRia.PKLibrary.Script

Partial Public Class GeneratedScript_Pricing

    Inherits NonCS_Pricing


    ''' <summary>
    ''' Leaf price table: 3827 for the 5 3/8" or 5 1/2" jamb answers, 3935 for the 6 5/8" or 7 1/4"
    ''' answers. Any other answer, including an empty one, matches neither test, so the container
    ''' and history are left as they were.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77768(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        'Material
        Dim fOptionPrice As Single
        Dim fNewPrice As Single

        'Fixed
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            ' Resetting to 0 and then adding the rate leaves fOptionPrice equal to the rate, 3827
            ' here. Single holds whole numbers of this size exactly, so no rounding enters.
            fOptionPrice = 0
            fOptionPrice += 3827.0
            ' fNewPrice copies the option price, so the history entry gets the same figure in both
            ' of its value arguments.
            fNewPrice = fOptionPrice
            winPMC.SetPriceModValue("Base Price", fOptionPrice)
            ' History is written inside the branch and right after the container update, so an
            ' entry exists only when a price was actually set. Each branch in the file passes its
            ' own record number, 79295 here.
            AddPricingHistory("Base Price", fOptionPrice, iUnit, -1, -1, -1, "=", 79295, fNewPrice, False)
        End If
        'Casement
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            ' The answer is compared by exact string equality, inch mark included, so it can match
            ' at most one group and at most one of the two branches runs per call.
            fOptionPrice = 0
            fOptionPrice += 3935.0
            fNewPrice = fOptionPrice
            winPMC.SetPriceModValue("Base Price", fOptionPrice)
            AddPricingHistory("Base Price", fOptionPrice, iUnit, -1, -1, -1, "=", 79296, fNewPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Leaf price table: 6853 for the 5 3/8" or 5 1/2" jamb answers, 6960 for the 6 5/8" or 7 1/4"
    ''' answers. The step between the two groups is 107, against 108 in R77768.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77769(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        'Material
        Dim fOptionPrice As Single
        Dim fNewPrice As Single

        'Fixed
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            fOptionPrice = 0
            fOptionPrice += 6853.0
            fNewPrice = fOptionPrice
            winPMC.SetPriceModValue("Base Price", fOptionPrice)
            ' Record number 79297 ties this entry to the narrow-jamb branch of this table. The
            ' wide-jamb branch below uses 79298.
            AddPricingHistory("Base Price", fOptionPrice, iUnit, -1, -1, -1, "=", 79297, fNewPrice, False)
        End If
        'Casement
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fOptionPrice = 0
            fOptionPrice += 6960.0
            fNewPrice = fOptionPrice
            winPMC.SetPriceModValue("Base Price", fOptionPrice)
            AddPricingHistory("Base Price", fOptionPrice, iUnit, -1, -1, -1, "=", 79298, fNewPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Height split without a width band. A visible height at or below 81.1875 goes to R77770, and
    ''' one above it goes to R77771.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77764(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' The two tests are complementary on the same value, so a visible height reaches exactly
        ' one leaf. For example, 81.1875 itself goes to R77770 because the test is <=, and 81.25
        ' goes to R77771.
        If winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77770(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' When IsVisible is false for the height field, both tests fail and this method sets no
        ' price at all.
        If winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77771(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


    End Sub
    ''' <summary>
    ''' Short-frame leaf reached from R77764: 4469 for the narrow jamb answers, 4577 for the wide
    ''' ones. The same pair appears in R77778 under different record numbers.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77770(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        'Material
        Dim fOptionPrice As Single
        Dim fNewPrice As Single

        'Fixed
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            fOptionPrice = 0
            ' The narrow-jamb rate for heights at or below 81.1875 in this path.
            fOptionPrice += 4469.0
            fNewPrice = fOptionPrice
            winPMC.SetPriceModValue("Base Price", fOptionPrice)
            AddPricingHistory("Base Price", fOptionPrice, iUnit, -1, -1, -1, "=", 79299, fNewPrice, False)
        End If
        'Casement
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fOptionPrice = 0
            ' The wide-jamb rate is 108 above the narrow one in this table.
            fOptionPrice += 4577.0
            fNewPrice = fOptionPrice
            winPMC.SetPriceModValue("Base Price", fOptionPrice)
            AddPricingHistory("Base Price", fOptionPrice, iUnit, -1, -1, -1, "=", 79300, fNewPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Tall-frame leaf reached from R77764: 7936 for the narrow jamb answers, 8043 for the wide
    ''' ones. The same pair appears in R77779 with records 79317 and 79318.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77771(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        'Material
        Dim fOptionPrice As Single
        Dim fNewPrice As Single

        'Fixed
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            fOptionPrice = 0
            ' The rate for heights above 81.1875 with a narrow jamb. It takes the place of the
            ' 4469 used by R77770 for shorter frames.
            fOptionPrice += 7936.0
            fNewPrice = fOptionPrice
            winPMC.SetPriceModValue("Base Price", fOptionPrice)
            AddPricingHistory("Base Price", fOptionPrice, iUnit, -1, -1, -1, "=", 79301, fNewPrice, False)
        End If
        'Casement
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fOptionPrice = 0
            fOptionPrice += 8043.0
            fNewPrice = fOptionPrice
            winPMC.SetPriceModValue("Base Price", fOptionPrice)
            AddPricingHistory("Base Price", fOptionPrice, iUnit, -1, -1, -1, "=", 79302, fNewPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Sets a base price from the jamb answer first (5640 narrow, 5767 wide). It then lets R77773
    ''' set the price again for visible heights above 81.1875.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77765(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        'Material
        Dim fOptionPrice As Single
        Dim fNewPrice As Single

        'Fixed
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            fOptionPrice = 0
            ' For frames at or under 81.1875, or with the height field hidden, this 5640 is the
            ' last value this method passes for "Base Price".
            fOptionPrice += 5640.0
            fNewPrice = fOptionPrice
            winPMC.SetPriceModValue("Base Price", fOptionPrice)
            AddPricingHistory("Base Price", fOptionPrice, iUnit, -1, -1, -1, "=", 79303, fNewPrice, False)
        End If
        'Casement
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fOptionPrice = 0
            fOptionPrice += 5767.0
            fNewPrice = fOptionPrice
            winPMC.SetPriceModValue("Base Price", fOptionPrice)
            AddPricingHistory("Base Price", fOptionPrice, iUnit, -1, -1, -1, "=", 79304, fNewPrice, False)
        End If
        ' This runs after the assignments above, so for a tall frame R77773 passes 9349 or 9477 to
        ' the same "Base Price" key last. Both the first and second assignments get their own
        ' history records.
        If winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then

            GeneratePriceMods_PB9_R77773(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub
    ''' <summary>
    ''' Tall-frame rates used by R77765: 9349 for the narrow jamb answers, 9477 for the wide ones.
    ''' Because a second call to SetPriceModValue follows the first, these figures are the final
    ''' ones sent to the container for that path.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77773(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        'Material
        Dim fOptionPrice As Single
        Dim fNewPrice As Single

        'Fixed
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            fOptionPrice = 0
            ' For example, a visible height of 90 with a 5 1/2" answer leads R77765 to pass 5640
            ' first and then this 9349.
            fOptionPrice += 9349.0
            fNewPrice = fOptionPrice
            winPMC.SetPriceModValue("Base Price", fOptionPrice)
            AddPricingHistory("Base Price", fOptionPrice, iUnit, -1, -1, -1, "=", 79305, fNewPrice, False)
        End If
        'Casement
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fOptionPrice = 0
            fOptionPrice += 9477.0
            fNewPrice = fOptionPrice
            winPMC.SetPriceModValue("Base Price", fOptionPrice)
            AddPricingHistory("Base Price", fOptionPrice, iUnit, -1, -1, -1, "=", 79306, fNewPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Width dispatcher. It sends a visible frame width to one of four band methods, each of which
    ''' then splits on height.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77757(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Band 1 is greater than 0 and at most 89.125. Without the lower bound, a zero or negative
        ' width would be priced as band 1; instead it matches no band.
        If winProps.DV9_FrameWidthValue <= 89.125! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            GeneratePriceMods_PB9_R77758(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Band 2 is above 89.125 and at most 105.625. For example, a width of 100 fails the band 1
        ' test and passes this one, so R77759 runs.
        If winProps.DV9_FrameWidthValue > 89.125! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 105.625! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            GeneratePriceMods_PB9_R77759(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Band 3 is above 105.625 and at most 125.125. Its bounds meet bands 2 and 4 exactly, so
        ' no positive width up to 141.5 falls between bands.
        If winProps.DV9_FrameWidthValue > 105.625! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 125.125! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            GeneratePriceMods_PB9_R77760(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Band 4 is above 125.125 and at most 141.5, with the tests written in the reverse order.
        ' A width above 141.5, or a hidden width field, matches no band and sets no price here.
        If winProps.DV9_FrameWidthValue <= 141.5! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 125.125! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            GeneratePriceMods_PB9_R77761(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Height split for width band 1. Heights at or below 81.1875 go to R77774 and taller ones to
    ''' R77775.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77758(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Both this test and the next one need the height field visible, so a hidden height leaves
        ' band 1 unpriced even when the width matched.
        If winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77774(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77775(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


    End Sub
    ''' <summary>
    ''' Band 1 short-frame leaf: 3557 for the narrow jamb answers, 3655 for the wide ones.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77774(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        'Material
        Dim fOptionPrice As Single
        Dim fNewPrice As Single

        'Fixed
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            fOptionPrice = 0
            ' 3557 is the lowest narrow-jamb rate in this file, and it applies to the smallest
            ' width and height band.
            fOptionPrice += 3557.0
            fNewPrice = fOptionPrice
            winPMC.SetPriceModValue("Base Price", fOptionPrice)
            AddPricingHistory("Base Price", fOptionPrice, iUnit, -1, -1, -1, "=", 79307, fNewPrice, False)
        End If
        'Casement
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fOptionPrice = 0
            fOptionPrice += 3655.0
            fNewPrice = fOptionPrice
            winPMC.SetPriceModValue("Base Price", fOptionPrice)
            AddPricingHistory("Base Price", fOptionPrice, iUnit, -1, -1, -1, "=", 79308, fNewPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Band 1 tall-frame leaf: 6341 for the narrow jamb answers, 6439 for the wide ones. The step
    ''' of 98 between the groups matches R77774.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77775(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        'Material
        Dim fOptionPrice As Single
        Dim fNewPrice As Single

        'Fixed
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            fOptionPrice = 0
            ' For example, width 80 and height 85 with a 5 3/8" answer lead R77757 to R77758 and
            ' then to this 6341.
            fOptionPrice += 6341.0
            fNewPrice = fOptionPrice
            winPMC.SetPriceModValue("Base Price", fOptionPrice)
            AddPricingHistory("Base Price", fOptionPrice, iUnit, -1, -1, -1, "=", 79309, fNewPrice, False)
        End If
        'Casement
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fOptionPrice = 0
            fOptionPrice += 6439.0
            fNewPrice = fOptionPrice
            winPMC.SetPriceModValue("Base Price", fOptionPrice)
            AddPricingHistory("Base Price", fOptionPrice, iUnit, -1, -1, -1, "=", 79310, fNewPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Height split for width band 2, from above 89.125 up to 105.625, with the same 81.1875
    ''' breakpoint as the other bands.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77759(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Heights at or below 81.1875 route to R77776; the next test sends taller frames to
        ' R77777.
        If winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77776(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77777(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


    End Sub
    ''' <summary>
    ''' Band 2 short-frame leaf. Its rates, 3827 and 3935, equal those in R77768, but its history
    ''' records are 79311 and 79312.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77776(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        'Material
        Dim fOptionPrice As Single
        Dim fNewPrice As Single

        'Fixed
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            fOptionPrice = 0
            ' The narrow-jamb rate for band 2 at heights at or below 81.1875.
            fOptionPrice += 3827.0
            fNewPrice = fOptionPrice
            winPMC.SetPriceModValue("Base Price", fOptionPrice)
            AddPricingHistory("Base Price", fOptionPrice, iUnit, -1, -1, -1, "=", 79311, fNewPrice, False)
        End If
        'Casement
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fOptionPrice = 0
            fOptionPrice += 3935.0
            fNewPrice = fOptionPrice
            winPMC.SetPriceModValue("Base Price", fOptionPrice)
            AddPricingHistory("Base Price", fOptionPrice, iUnit, -1, -1, -1, "=", 79312, fNewPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Band 2 tall-frame leaf. Its rates, 6853 and 6960, equal those in R77769, and its records are
    ''' 79313 and 79314.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77777(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        'Material
        Dim fOptionPrice As Single
        Dim fNewPrice As Single

        'Fixed
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            fOptionPrice = 0
            ' For example, width 100 and height 90 with a 5 1/2" answer pass through R77757 and
            ' R77759 to reach this 6853.
            fOptionPrice += 6853.0
            fNewPrice = fOptionPrice
            winPMC.SetPriceModValue("Base Price", fOptionPrice)
            AddPricingHistory("Base Price", fOptionPrice, iUnit, -1, -1, -1, "=", 79313, fNewPrice, False)
        End If
        'Casement
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fOptionPrice = 0
            fOptionPrice += 6960.0
            fNewPrice = fOptionPrice
            winPMC.SetPriceModValue("Base Price", fOptionPrice)
            AddPricingHistory("Base Price", fOptionPrice, iUnit, -1, -1, -1, "=", 79314, fNewPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Height split for width band 3, from above 105.625 up to 125.125. Short frames go to R77778
    ''' and tall ones to R77779.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77760(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' As in the other splits, a hidden height field fails both tests, so no price is set for
        ' this band.
        If winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77778(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77779(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


    End Sub
    ''' <summary>
    ''' Band 3 short-frame leaf: 4469 for the narrow jamb answers, 4577 for the wide ones, the same
    ''' pair as R77770.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77778(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        'Material
        Dim fOptionPrice As Single
        Dim fNewPrice As Single

        'Fixed
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            fOptionPrice = 0
            ' The narrow-jamb rate for band 3 at heights at or below 81.1875.
            fOptionPrice += 4469.0
            fNewPrice = fOptionPrice
            winPMC.SetPriceModValue("Base Price", fOptionPrice)
            AddPricingHistory("Base Price", fOptionPrice, iUnit, -1, -1, -1, "=", 79315, fNewPrice, False)
        End If
        'Casement
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fOptionPrice = 0
            fOptionPrice += 4577.0
            fNewPrice = fOptionPrice
            winPMC.SetPriceModValue("Base Price", fOptionPrice)
            AddPricingHistory("Base Price", fOptionPrice, iUnit, -1, -1, -1, "=", 79316, fNewPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Band 3 tall-frame leaf: 7936 for the narrow jamb answers, 8043 for the wide ones, the same
    ''' pair as R77771.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77779(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        'Material
        Dim fOptionPrice As Single
        Dim fNewPrice As Single

        'Fixed
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            fOptionPrice = 0
            ' For example, width 120 and height 82 with a 5 3/8" answer reach this 7936 through
            ' R77760.
            fOptionPrice += 7936.0
            fNewPrice = fOptionPrice
            winPMC.SetPriceModValue("Base Price", fOptionPrice)
            AddPricingHistory("Base Price", fOptionPrice, iUnit, -1, -1, -1, "=", 79317, fNewPrice, False)
        End If
        'Casement
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fOptionPrice = 0
            fOptionPrice += 8043.0
            fNewPrice = fOptionPrice
            winPMC.SetPriceModValue("Base Price", fOptionPrice)
            AddPricingHistory("Base Price", fOptionPrice, iUnit, -1, -1, -1, "=", 79318, fNewPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Height split for width band 4, from above 125.125 up to 141.5. Heights at or below 81.1875
    ''' go to R77780 and taller ones to R77781.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77761(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' The shared height breakpoint is 81.1875. A frame of exactly that height counts as short
        ' here, as in every other split in the file.
        If winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77780(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77781(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

End Class
