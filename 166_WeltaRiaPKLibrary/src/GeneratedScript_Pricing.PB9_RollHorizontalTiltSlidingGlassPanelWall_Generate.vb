' Turns a window's frame width, frame height and base jamb depth answer into one "Base Price"
' price mod on the window's PriceModContainer, and adds a matching pricing history entry. Two
' dispatchers split frame width into bands. Each band method splits frame height at 81.1875, and
' each leaf picks one of two fixed prices by jamb depth answer. The width bands, the height split
' and the two answer groups never overlap, so one call sets at most one base price. Nothing is
' written when width or height is not visible, when width falls outside every band, or when the
' jamb depth answer matches none of the four listed strings.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing
    ''' <summary>
    ''' Routes by frame width into four bands, each with an inclusive upper limit: (0, 90.125],
    ''' (90.125, 106.625], (106.625, 126.125] and (126.125, 142.5]. For example, a width of exactly
    ''' 106.625 fails the third band's strict lower test and passes the second band's upper test, so
    ''' only R77417 runs. Widths of zero or below, widths above 142.5, and any width whose field is
    ''' not visible reach no band and leave winPMC untouched.
    ''' </summary>
    < ParadigmPlus.JitInPKCachingAttribute > _
    Private Sub GeneratePriceMods_PB9_R77410(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Only this first band needs an explicit positive-width test; each later band's own lower
        ' limit already keeps zero and negative widths out.
        If winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 90.125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                GeneratePriceMods_PB9_R77416(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        ' The lower test is strict, so 90.125 itself stays in the first band and cannot be priced
        ' twice.
        If winProps.DV9_FrameWidthValue > 90.125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 106.625 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                GeneratePriceMods_PB9_R77417(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        ' The third band starts just above 106.625, the inclusive top of the second band.
        If winProps.DV9_FrameWidthValue > 106.625 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 126.125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                GeneratePriceMods_PB9_R77418(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        ' This is the last band; a visible width above 142.5 passes its lower test but fails the
        ' upper one, and no price is set.
        If winProps.DV9_FrameWidthValue > 126.125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 142.5 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                GeneratePriceMods_PB9_R77419(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Splits the first width band by frame height. Heights up to and including 81.1875 go to
    ''' R77736, and taller ones go to R77737. No lower height limit is tested, so a zero or negative
    ''' height still takes the shorter branch as long as the height field is visible.
    ''' </summary>
    < ParadigmPlus.JitInPKCachingAttribute > _
    Private Sub GeneratePriceMods_PB9_R77416(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV3_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77736(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The strict greater-than makes this test the exact complement of the one above for
        ' visible heights, so exactly one leaf runs. If the height is not visible, neither leaf
        ' runs.
        If winProps.DV3_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77737(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Leaf for width (0, 90.125] and height up to 81.1875. It sets the base price to 4961 for the
    ''' shallower jamb group (5 3/8 or 5 1/2 inches) or 5059 for the deeper group (6 5/8 or 7 1/4
    ''' inches), a difference of 98. Any other answer, including an empty one, writes nothing.
    ''' </summary>
    < ParadigmPlus.JitInPKCachingAttribute > _
    Private Sub GeneratePriceMods_PB9_R77736(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim qualResult As Boolean
        ' In a VB string literal the doubled quote is a single quote character, so the answer must
        ' read 5 3/8 followed by an inch mark. The match is an exact string comparison, so 5 3/8
        ' without the mark matches neither group.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim floatPriceModValue As Single
            ' The total starts at zero and gets a single addition, so the base value equals the
            ' listed price. These variables live only inside this branch, and the second branch
            ' declares its own.
            Dim floatPriceAddModTotal As Single = 0
            Dim floatPriceModBaseValue As Single

            'PPR 48131 - Make non-customer facing
            'Set the Price Substitution
            floatPriceAddModTotal += 4961

            'Sum the PriceMod
            floatPriceModBaseValue = floatPriceAddModTotal
            ' No adjustment is applied between base and final value, so the value stored and both
            ' numeric history arguments are the same number.
            floatPriceModValue = floatPriceModBaseValue
            ' Stores the price under the key "Base Price". The history call that follows passes
            ' the same value, an "=" marker and this branch's own number, 79351; every branch in
            ' the file uses a different number.
            winPMC.SetPriceModValue("Base Price", floatPriceModValue)

            'Update the Pricing History
            AddPricingHistory("Base Price", floatPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.Undefined, -1, "=", 79351, floatPriceModBaseValue, qualResult)

        End If
        ' This is a separate If rather than ElseIf. The two groups share no string, so at most one
        ' of the two branches runs per call.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim floatPriceModValue As Single
            Dim floatPriceAddModTotal As Single = 0
            Dim floatPriceModBaseValue As Single

            'PPR 48131 - Make non-customer facing
            'Set the Price Substitution
            floatPriceAddModTotal += 5059

            'Sum the PriceMod
            floatPriceModBaseValue = floatPriceAddModTotal
            floatPriceModValue = floatPriceModBaseValue
            winPMC.SetPriceModValue("Base Price", floatPriceModValue)

            'Update the Pricing History
            AddPricingHistory("Base Price", floatPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.Undefined, -1, "=", 79352, floatPriceModBaseValue, qualResult)

        End If
    End Sub
    ''' <summary>
    ''' Leaf for width (0, 90.125] and height above 81.1875. It prices 8492 for the shallower jamb
    ''' group and 8590 for the deeper one, keeping the same 98 gap as the shorter-height leaf while
    ''' jumping by 3531 for the taller frame.
    ''' </summary>
    < ParadigmPlus.JitInPKCachingAttribute > _
    Private Sub GeneratePriceMods_PB9_R77737(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim qualResult As Boolean
        ' Same four exact strings as the other leaves, so a jamb depth answer outside them leaves
        ' this tall-frame size unpriced.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim floatPriceModValue As Single
            Dim floatPriceAddModTotal As Single = 0
            Dim floatPriceModBaseValue As Single

            'PPR 48131 - Make non-customer facing
            'Set the Price Substitution
            floatPriceAddModTotal += 8492

            'Sum the PriceMod
            floatPriceModBaseValue = floatPriceAddModTotal
            floatPriceModValue = floatPriceModBaseValue
            ' Writes the same "Base Price" key as every other leaf. Only one leaf runs per
            ' dispatch, so only this value is set on this path.
            winPMC.SetPriceModValue("Base Price", floatPriceModValue)

            'Update the Pricing History
            AddPricingHistory("Base Price", floatPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.Undefined, -1, "=", 79353, floatPriceModBaseValue, qualResult)

        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim floatPriceModValue As Single
            Dim floatPriceAddModTotal As Single = 0
            Dim floatPriceModBaseValue As Single

            'PPR 48131 - Make non-customer facing
            'Set the Price Substitution
            floatPriceAddModTotal += 8590

            'Sum the PriceMod
            floatPriceModBaseValue = floatPriceAddModTotal
            floatPriceModValue = floatPriceModBaseValue
            winPMC.SetPriceModValue("Base Price", floatPriceModValue)

            'Update the Pricing History
            AddPricingHistory("Base Price", floatPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.Undefined, -1, "=", 79354, floatPriceModBaseValue, qualResult)

        End If
    End Sub
    ''' <summary>
    ''' Height split for the second width band, (90.125, 106.625]. Worked example: a width of 100
    ''' passes the second band in R77410, and a height of 80 passes the 81.1875-or-less test here,
    ''' so R77738 runs. With a jamb depth answer of 6 5/8 inches, it sets Base Price to 5449 and
    ''' logs number 79356.
    ''' </summary>
    < ParadigmPlus.JitInPKCachingAttribute > _
    Private Sub GeneratePriceMods_PB9_R77417(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV3_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77738(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.DV3_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77739(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Leaf for width (90.125, 106.625] and height up to 81.1875. It prices 5341 for 5 3/8 or 5 1/2
    ''' inches and 5449 for 6 5/8 or 7 1/4 inches, a gap of 108.
    ''' </summary>
    < ParadigmPlus.JitInPKCachingAttribute > _
    Private Sub GeneratePriceMods_PB9_R77738(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim qualResult As Boolean
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim floatPriceModValue As Single
            Dim floatPriceAddModTotal As Single = 0
            Dim floatPriceModBaseValue As Single

            'PPR 48131 - Make non-customer facing
            'Set the Price Substitution
            floatPriceAddModTotal += 5341

            'Sum the PriceMod
            floatPriceModBaseValue = floatPriceAddModTotal
            floatPriceModValue = floatPriceModBaseValue
            ' Single holds whole numbers of this size exactly, so the stored price equals the
            ' literal added above.
            winPMC.SetPriceModValue("Base Price", floatPriceModValue)

            'Update the Pricing History
            AddPricingHistory("Base Price", floatPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.Undefined, -1, "=", 79355, floatPriceModBaseValue, qualResult)

        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim floatPriceModValue As Single
            Dim floatPriceAddModTotal As Single = 0
            Dim floatPriceModBaseValue As Single

            'PPR 48131 - Make non-customer facing
            'Set the Price Substitution
            floatPriceAddModTotal += 5449

            'Sum the PriceMod
            floatPriceModBaseValue = floatPriceAddModTotal
            floatPriceModValue = floatPriceModBaseValue
            winPMC.SetPriceModValue("Base Price", floatPriceModValue)

            'Update the Pricing History
            AddPricingHistory("Base Price", floatPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.Undefined, -1, "=", 79356, floatPriceModBaseValue, qualResult)

        End If
    End Sub
    ''' <summary>
    ''' Leaf for width (90.125, 106.625] and height above 81.1875. It prices 9518 or 9626 by jamb
    ''' group, again 108 apart. These are the history numbers 79357 and 79358.
    ''' </summary>
    < ParadigmPlus.JitInPKCachingAttribute > _
    Private Sub GeneratePriceMods_PB9_R77739(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim qualResult As Boolean
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim floatPriceModValue As Single
            Dim floatPriceAddModTotal As Single = 0
            Dim floatPriceModBaseValue As Single

            'PPR 48131 - Make non-customer facing
            'Set the Price Substitution
            floatPriceAddModTotal += 9518

            'Sum the PriceMod
            floatPriceModBaseValue = floatPriceAddModTotal
            floatPriceModValue = floatPriceModBaseValue
            winPMC.SetPriceModValue("Base Price", floatPriceModValue)

            'Update the Pricing History
            AddPricingHistory("Base Price", floatPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.Undefined, -1, "=", 79357, floatPriceModBaseValue, qualResult)

        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim floatPriceModValue As Single
            Dim floatPriceAddModTotal As Single = 0
            Dim floatPriceModBaseValue As Single

            'PPR 48131 - Make non-customer facing
            'Set the Price Substitution
            floatPriceAddModTotal += 9626

            'Sum the PriceMod
            floatPriceModBaseValue = floatPriceAddModTotal
            floatPriceModValue = floatPriceModBaseValue
            winPMC.SetPriceModValue("Base Price", floatPriceModValue)

            'Update the Pricing History
            AddPricingHistory("Base Price", floatPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.Undefined, -1, "=", 79358, floatPriceModBaseValue, qualResult)

        End If
    End Sub
    ''' <summary>
    ''' Height split for the third width band, (106.625, 126.125]. As in the other band methods, a
    ''' height exactly at 81.1875 takes the shorter leaf, R77740.
    ''' </summary>
    < ParadigmPlus.JitInPKCachingAttribute > _
    Private Sub GeneratePriceMods_PB9_R77418(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV3_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77740(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.DV3_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77741(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Leaf for width (106.625, 126.125] and height up to 81.1875. It prices 6199 or 6306 by jamb
    ''' group, a gap of 107 rather than the 108 used by the neighbouring leaves.
    ''' </summary>
    < ParadigmPlus.JitInPKCachingAttribute > _
    Private Sub GeneratePriceMods_PB9_R77740(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim qualResult As Boolean
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim floatPriceModValue As Single
            Dim floatPriceAddModTotal As Single = 0
            Dim floatPriceModBaseValue As Single

            'PPR 48131 - Make non-customer facing
            'Set the Price Substitution
            floatPriceAddModTotal += 6199

            'Sum the PriceMod
            floatPriceModBaseValue = floatPriceAddModTotal
            floatPriceModValue = floatPriceModBaseValue
            ' The price is set before the history entry is added, so the container and the history
            ' carry the same figure for this branch, 6199 with number 79359.
            winPMC.SetPriceModValue("Base Price", floatPriceModValue)

            'Update the Pricing History
            AddPricingHistory("Base Price", floatPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.Undefined, -1, "=", 79359, floatPriceModBaseValue, qualResult)

        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim floatPriceModValue As Single
            Dim floatPriceAddModTotal As Single = 0
            Dim floatPriceModBaseValue As Single

            'PPR 48131 - Make non-customer facing
            'Set the Price Substitution
            floatPriceAddModTotal += 6306

            'Sum the PriceMod
            floatPriceModBaseValue = floatPriceAddModTotal
            floatPriceModValue = floatPriceModBaseValue
            winPMC.SetPriceModValue("Base Price", floatPriceModValue)

            'Update the Pricing History
            AddPricingHistory("Base Price", floatPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.Undefined, -1, "=", 79360, floatPriceModBaseValue, qualResult)

        End If
    End Sub
    ''' <summary>
    ''' Leaf for width (106.625, 126.125] and height above 81.1875. It prices 11027 or 11135 by jamb
    ''' group, a gap of 108, with history numbers 79361 and 79362.
    ''' </summary>
    < ParadigmPlus.JitInPKCachingAttribute > _
    Private Sub GeneratePriceMods_PB9_R77741(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim qualResult As Boolean
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim floatPriceModValue As Single
            Dim floatPriceAddModTotal As Single = 0
            Dim floatPriceModBaseValue As Single

            'PPR 48131 - Make non-customer facing
            'Set the Price Substitution
            floatPriceAddModTotal += 11027

            'Sum the PriceMod
            floatPriceModBaseValue = floatPriceAddModTotal
            floatPriceModValue = floatPriceModBaseValue
            winPMC.SetPriceModValue("Base Price", floatPriceModValue)

            'Update the Pricing History
            AddPricingHistory("Base Price", floatPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.Undefined, -1, "=", 79361, floatPriceModBaseValue, qualResult)

        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim floatPriceModValue As Single
            Dim floatPriceAddModTotal As Single = 0
            Dim floatPriceModBaseValue As Single

            'PPR 48131 - Make non-customer facing
            'Set the Price Substitution
            floatPriceAddModTotal += 11135

            'Sum the PriceMod
            floatPriceModBaseValue = floatPriceAddModTotal
            floatPriceModValue = floatPriceModBaseValue
            winPMC.SetPriceModValue("Base Price", floatPriceModValue)

            'Update the Pricing History
            AddPricingHistory("Base Price", floatPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.Undefined, -1, "=", 79362, floatPriceModBaseValue, qualResult)

        End If
    End Sub
    ''' <summary>
    ''' Height split for the last width band of R77410, (126.125, 142.5]. It follows the same
    ''' 81.1875 boundary as the other three band methods.
    ''' </summary>
    < ParadigmPlus.JitInPKCachingAttribute > _
    Private Sub GeneratePriceMods_PB9_R77419(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV3_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77742(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.DV3_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77743(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Leaf for width (126.125, 142.5] and height up to 81.1875. It prices 6892 or 7019 by jamb
    ''' group, a gap of 127.
    ''' </summary>
    < ParadigmPlus.JitInPKCachingAttribute > _
    Private Sub GeneratePriceMods_PB9_R77742(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim qualResult As Boolean
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim floatPriceModValue As Single
            Dim floatPriceAddModTotal As Single = 0
            Dim floatPriceModBaseValue As Single

            'PPR 48131 - Make non-customer facing
            'Set the Price Substitution
            floatPriceAddModTotal += 6892

            'Sum the PriceMod
            floatPriceModBaseValue = floatPriceAddModTotal
            floatPriceModValue = floatPriceModBaseValue
            winPMC.SetPriceModValue("Base Price", floatPriceModValue)

            'Update the Pricing History
            AddPricingHistory("Base Price", floatPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.Undefined, -1, "=", 79363, floatPriceModBaseValue, qualResult)

        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim floatPriceModValue As Single
            Dim floatPriceAddModTotal As Single = 0
            Dim floatPriceModBaseValue As Single

            'PPR 48131 - Make non-customer facing
            'Set the Price Substitution
            floatPriceAddModTotal += 7019

            'Sum the PriceMod
            floatPriceModBaseValue = floatPriceAddModTotal
            floatPriceModValue = floatPriceModBaseValue
            winPMC.SetPriceModValue("Base Price", floatPriceModValue)

            'Update the Pricing History
            AddPricingHistory("Base Price", floatPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.Undefined, -1, "=", 79364, floatPriceModBaseValue, qualResult)

        End If
    End Sub
    ''' <summary>
    ''' Leaf for width (126.125, 142.5] and height above 81.1875. It prices 12177 or 12304 by jamb
    ''' group, again 127 apart. It is the highest pair reachable through R77410, with history
    ''' numbers 79365 and 79366.
    ''' </summary>
    < ParadigmPlus.JitInPKCachingAttribute > _
    Private Sub GeneratePriceMods_PB9_R77743(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim qualResult As Boolean
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim floatPriceModValue As Single
            Dim floatPriceAddModTotal As Single = 0
            Dim floatPriceModBaseValue As Single

            'PPR 48131 - Make non-customer facing
            'Set the Price Substitution
            floatPriceAddModTotal += 12177

            'Sum the PriceMod
            floatPriceModBaseValue = floatPriceAddModTotal
            floatPriceModValue = floatPriceModBaseValue
            winPMC.SetPriceModValue("Base Price", floatPriceModValue)

            'Update the Pricing History
            AddPricingHistory("Base Price", floatPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.Undefined, -1, "=", 79365, floatPriceModBaseValue, qualResult)

        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim floatPriceModValue As Single
            Dim floatPriceAddModTotal As Single = 0
            Dim floatPriceModBaseValue As Single

            'PPR 48131 - Make non-customer facing
            'Set the Price Substitution
            floatPriceAddModTotal += 12304

            'Sum the PriceMod
            floatPriceModBaseValue = floatPriceAddModTotal
            floatPriceModValue = floatPriceModBaseValue
            winPMC.SetPriceModValue("Base Price", floatPriceModValue)

            'Update the Pricing History
            AddPricingHistory("Base Price", floatPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.Undefined, -1, "=", 79366, floatPriceModBaseValue, qualResult)

        End If
    End Sub
    ''' <summary>
    ''' Second width dispatcher with two bands, (0, 116.1875] and (116.1875, 138.1875]. It tests the
    ''' upper limit first and the lower limit inside, the reverse of R77410, with the same effect. A
    ''' width of exactly 116.1875 passes the first band and fails the second band's strict lower
    ''' test, so only R77424 runs. Widths of zero or below, widths above 138.1875, and widths whose
    ''' field is not visible set nothing.
    ''' </summary>
    < ParadigmPlus.JitInPKCachingAttribute > _
    Private Sub GeneratePriceMods_PB9_R77400(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The visibility check is repeated in the inner test. When the outer test fails, the inner
        ' one is never evaluated.
        If winProps.DV9_FrameWidthValue <= 116.1875 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                GeneratePriceMods_PB9_R77424(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        ' A width up to 116.1875 also passes this upper test, but the inner strict lower test then
        ' rejects it, which keeps the two bands apart.
        If winProps.DV9_FrameWidthValue <= 138.1875 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue > 116.1875 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                GeneratePriceMods_PB9_R77425(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Height split for the first band of R77400. Up to 81.1875 goes to R77431, and above goes to
    ''' R77432; a height that is not visible reaches neither.
    ''' </summary>
    < ParadigmPlus.JitInPKCachingAttribute > _
    Private Sub GeneratePriceMods_PB9_R77424(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV3_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77431(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.DV3_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77432(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Leaf for width (0, 116.1875] under R77400 and height up to 81.1875. It prices 6990 or 7098
    ''' by jamb group, a gap of 108.
    ''' </summary>
    < ParadigmPlus.JitInPKCachingAttribute > _
    Private Sub GeneratePriceMods_PB9_R77431(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim qualResult As Boolean
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim floatPriceModValue As Single
            Dim floatPriceAddModTotal As Single = 0
            Dim floatPriceModBaseValue As Single

            'PPR 48131 - Make non-customer facing
            'Set the Price Substitution
            floatPriceAddModTotal += 6990

            'Sum the PriceMod
            floatPriceModBaseValue = floatPriceAddModTotal
            floatPriceModValue = floatPriceModBaseValue
            ' The key matches the one used by the R77410 leaves. Which dispatcher runs is decided
            ' outside this code, so this leaf's value is the one set on this path.
            winPMC.SetPriceModValue("Base Price", floatPriceModValue)

            'Update the Pricing History
            AddPricingHistory("Base Price", floatPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.Undefined, -1, "=", 79367, floatPriceModBaseValue, qualResult)

        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim floatPriceModValue As Single
            Dim floatPriceAddModTotal As Single = 0
            Dim floatPriceModBaseValue As Single

            'PPR 48131 - Make non-customer facing
            'Set the Price Substitution
            floatPriceAddModTotal += 7098

            'Sum the PriceMod
            floatPriceModBaseValue = floatPriceAddModTotal
            floatPriceModValue = floatPriceModBaseValue
            winPMC.SetPriceModValue("Base Price", floatPriceModValue)

            'Update the Pricing History
            AddPricingHistory("Base Price", floatPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.Undefined, -1, "=", 79368, floatPriceModBaseValue, qualResult)

        End If
    End Sub
    ''' <summary>
    ''' Leaf for width (0, 116.1875] under R77400 and height above 81.1875. It prices 11919 or 12027
    ''' by jamb group, a gap of 108, with history numbers 79369 and 79370.
    ''' </summary>
    < ParadigmPlus.JitInPKCachingAttribute > _
    Private Sub GeneratePriceMods_PB9_R77432(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim qualResult As Boolean
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim floatPriceModValue As Single
            Dim floatPriceAddModTotal As Single = 0
            Dim floatPriceModBaseValue As Single

            'PPR 48131 - Make non-customer facing
            'Set the Price Substitution
            floatPriceAddModTotal += 11919

            'Sum the PriceMod
            floatPriceModBaseValue = floatPriceAddModTotal
            floatPriceModValue = floatPriceModBaseValue
            winPMC.SetPriceModValue("Base Price", floatPriceModValue)

            'Update the Pricing History
            AddPricingHistory("Base Price", floatPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.Undefined, -1, "=", 79369, floatPriceModBaseValue, qualResult)

        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim floatPriceModValue As Single
            Dim floatPriceAddModTotal As Single = 0
            Dim floatPriceModBaseValue As Single

            'PPR 48131 - Make non-customer facing
            'Set the Price Substitution
            floatPriceAddModTotal += 12027

            'Sum the PriceMod
            floatPriceModBaseValue = floatPriceAddModTotal
            floatPriceModValue = floatPriceModBaseValue
            winPMC.SetPriceModValue("Base Price", floatPriceModValue)

            'Update the Pricing History
            AddPricingHistory("Base Price", floatPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.Undefined, -1, "=", 79370, floatPriceModBaseValue, qualResult)

        End If
    End Sub
    ''' <summary>
    ''' Height split for the second band of R77400, (116.1875, 138.1875]. Heights up to 81.1875 go
    ''' to R77754, and taller ones go to R77755.
    ''' </summary>
    < ParadigmPlus.JitInPKCachingAttribute > _
    Private Sub GeneratePriceMods_PB9_R77425(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV3_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77754(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.DV3_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            GeneratePriceMods_PB9_R77755(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Leaf for width (116.1875, 138.1875] and height up to 81.1875. It prices 7504 or 7632 by jamb
    ''' group, a gap of 128. For example, a width of 120, a height of 70 and an answer of 5 1/2
    ''' inches give Base Price 7504 with history number 79371.
    ''' </summary>
    < ParadigmPlus.JitInPKCachingAttribute > _
    Private Sub GeneratePriceMods_PB9_R77754(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim qualResult As Boolean
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim floatPriceModValue As Single
            Dim floatPriceAddModTotal As Single = 0
            Dim floatPriceModBaseValue As Single

            'PPR 48131 - Make non-customer facing
            'Set the Price Substitution
            floatPriceAddModTotal += 7504

            'Sum the PriceMod
            floatPriceModBaseValue = floatPriceAddModTotal
            floatPriceModValue = floatPriceModBaseValue
            winPMC.SetPriceModValue("Base Price", floatPriceModValue)

            'Update the Pricing History
            AddPricingHistory("Base Price", floatPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.Undefined, -1, "=", 79371, floatPriceModBaseValue, qualResult)

        End If
        ' The deeper group is checked last. Because its strings never equal the shallower group's,
        ' this branch runs only when the one above did not.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim floatPriceModValue As Single
            Dim floatPriceAddModTotal As Single = 0
            Dim floatPriceModBaseValue As Single

            'PPR 48131 - Make non-customer facing
            'Set the Price Substitution
            floatPriceAddModTotal += 7632

            'Sum the PriceMod
            floatPriceModBaseValue = floatPriceAddModTotal
            floatPriceModValue = floatPriceModBaseValue
            winPMC.SetPriceModValue("Base Price", floatPriceModValue)

            'Update the Pricing History
            AddPricingHistory("Base Price", floatPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.Undefined, -1, "=", 79372, floatPriceModBaseValue, qualResult)

        End If
    End Sub
End Class
