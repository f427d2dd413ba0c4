' Sets the "Base Price" price mod for one unit by chaining private routines. Dispatch routines
' read the unit's answers on winProps (frame width and height bands, sill type, product type,
' series, jamb depth, operating panel) and pass the same five arguments down. Leaf routines write
' either a fixed amount or a width-based table lookup into winPMC with "=", replacing what was
' there, and log each write through AddPricingHistory. The sill-type test is computed once and
' cached on winProps. One series surcharge reads the current Base Price and adds to it, so it has
' to run after the routine that sets that price.
Option Strict Off
Imports WeltaRia.Data
Imports WeltaRia

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Sets Base Price to a fixed amount chosen by jamb depth: 6272 for the 5 3/8" and 5 1/2"
    ''' answers, and 6512 for 6 5/8" and 7 1/4". The two groups differ by 240.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82664(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim f As Single     'Only if 5 3/8" or 5 1/2" jam depth
        Dim winPriceMod As Single
        ' The two Select blocks test answers that can't both match, so at most one writes. Any
        ' other answer, including an empty one, leaves Base Price as it was.
        Select Case winProps.QV11_Frame_BaseJambDepthAnswer
            Case "5 3/8""", "5 1/2"""
                f = 0
                f = f + 6272
                ' winPriceMod is f itself rather than the current value plus f, so the write
                ' replaces the price: an earlier 500 becomes 6272. The "=" passed to
                ' AddPricingHistory records that it was a replacement.
                winPriceMod = f
                winPMC.SetPriceModValue("Base Price", winPriceMod)
                AddPricingHistory("Base Price", winPriceMod, iUnit, , , , "=", 78744, f, False)
        End Select

        'Only if 6 5/8" or 7 1/4" jam depth
        Select Case winProps.QV11_Frame_BaseJambDepthAnswer
            Case "6 5/8""", "7 1/4"""
                f = 0
                f = f + 6512
                winPriceMod = f
                winPMC.SetPriceModValue("Base Price", winPriceMod)
                AddPricingHistory("Base Price", winPriceMod, iUnit, , , , "=", 78746, f, False)
        End Select
    End Sub

    ''' <summary>
    ''' Same jamb-depth pattern as R82664, with higher amounts: 9910 for the shallower pair and
    ''' 10150 for the deeper pair.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82668(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim f As Single 'Only if 5 3/8" or 5 1/2" jam depth
        Dim winPriceMod As Single
        Select Case winProps.QV11_Frame_BaseJambDepthAnswer
            Case "5 3/8""", "5 1/2"""
                f = 0
                f = f + 9910
                winPriceMod = f
                winPMC.SetPriceModValue("Base Price", winPriceMod)
                AddPricingHistory("Base Price", winPriceMod, iUnit, , , , "=", 78745, f, False)
        End Select

        'Only if 6 5/8" or 7 1/4" jam depth
        Select Case winProps.QV11_Frame_BaseJambDepthAnswer
            Case "6 5/8""", "7 1/4"""
                f = 0
                f = f + 10150
                winPriceMod = f
                winPMC.SetPriceModValue("Base Price", winPriceMod)
                AddPricingHistory("Base Price", winPriceMod, iUnit, , , , "=", 78747, f, False)
        End Select
    End Sub

    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77571(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Chooses a width band and hands off to that band's routine. It has no effect unless the
        ' width field is visible.
        With winProps
            'Only if 0" < .DV9_FrameWidthValue <= 116.1875"
            If ((.DV9_FrameWidthValue > 0 AndAlso IsVisible(.D9_FrameWidthFree)) AndAlso (.DV9_FrameWidthValue <= 116.1875 AndAlso IsVisible(.D9_FrameWidthFree))) Then
                GeneratePriceMods_PB9_R77587(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

            'Only if 116.1875" < .DV9_FrameWidthValue <= 138.1875"
            If ((.DV9_FrameWidthValue > 116.1875 AndAlso IsVisible(.D9_FrameWidthFree)) AndAlso (.DV9_FrameWidthValue <= 138.1875 AndAlso IsVisible(.D9_FrameWidthFree))) Then
                GeneratePriceMods_PB9_R77588(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End With
    End Sub

    ''' <summary>
    ''' For the narrower width band, chooses between the R82669 and R82672 amounts by frame height.
    ''' The height cutoff depends on sill type: 81.188 when the sill is not all-PVC, 81.5 when it
    ''' is.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77587(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        With winProps
            ' This block and the three below pair each height test with one sill outcome. For any
            ' visible height exactly one pairing holds, so exactly one leaf runs. If the height
            ' field is hidden, none runs.
            If (.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(.D3_FrameHeightFree)) Then
                'only if sill nail fin
                If .CFNotSet_IsAllPVCSill Then
                    ' The sill condition is computed lazily by CustomCondition and stored on
                    ' winProps. Clearing CFNotSet_IsAllPVCSill stops every later block, and any
                    ' later call using the same winProps, from evaluating it again. Each block
                    ' repeats this guard because the block that runs first depends on the height.
                    .CF_IsAllPVCSill = CBool(CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)))
                    .CFNotSet_IsAllPVCSill = False
                End If
                If Not .CF_IsAllPVCSill Then GeneratePriceMods_PB9_R82669(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
            ' Example: a height of 81.3 with a PVC sill fails the block above (81.3 > 81.188),
            ' passes here, and calls R82669. The same height without a PVC sill is handled by the
            ' third block and calls R82672.
            If (.DV3_FrameHeightValue <= 81.5 AndAlso IsVisible(.D3_FrameHeightFree)) Then
                'only if pvc sill
                If .CFNotSet_IsAllPVCSill Then
                    .CF_IsAllPVCSill = CBool(CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)))
                    .CFNotSet_IsAllPVCSill = False
                End If
                If .CF_IsAllPVCSill Then GeneratePriceMods_PB9_R82669(wsProps, winProps, gaProps, winPMC, iUnit)
            End If


            ' A non-PVC sill above 81.188 takes the taller amounts. Both routines overwrite Base
            ' Price, so only one of them may run for a unit.
            If (.DV3_FrameHeightValue > 81.188F AndAlso IsVisible(.D3_FrameHeightFree)) Then
                'only if sill nail fin

                If .CFNotSet_IsAllPVCSill Then
                    .CF_IsAllPVCSill = CBool(CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)))
                    .CFNotSet_IsAllPVCSill = False
                End If
                If Not .CF_IsAllPVCSill Then GeneratePriceMods_PB9_R82672(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
            ' A PVC sill only moves to the taller amounts above 81.5. Between 81.188 and 81.5 it
            ' stays with R82669.
            If (.DV3_FrameHeightValue > 81.5 AndAlso IsVisible(.D3_FrameHeightFree)) Then
                'only if pvc sill
                If .CFNotSet_IsAllPVCSill Then
                    .CF_IsAllPVCSill = CBool(CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)))
                    .CFNotSet_IsAllPVCSill = False
                End If
                If .CF_IsAllPVCSill Then GeneratePriceMods_PB9_R82672(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Leaf for the narrower width band and shorter height: 6363 for the 5 3/8" and 5 1/2" jamb
    ''' answers, and 6556 for 6 5/8" and 7 1/4". Base Price is replaced.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82669(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim f As Single
        Dim winPriceMod As Single

        'Only if 5 3/8" or 5 1/2" jam depth
        Select Case winProps.QV11_Frame_BaseJambDepthAnswer
            Case "5 3/8""", "5 1/2"""
                f = 0
                f = f + 6363
                winPriceMod = f
                winPMC.SetPriceModValue("Base Price", winPriceMod)
                AddPricingHistory("Base Price", winPriceMod, iUnit, , , , "=", 78748, f, False)
        End Select

        'Only if 6 5/8" or 7 1/4" jam depth
        Select Case winProps.QV11_Frame_BaseJambDepthAnswer
            Case "6 5/8""", "7 1/4"""
                f = 0
                f = f + 6556
                winPriceMod = f
                winPMC.SetPriceModValue("Base Price", winPriceMod)
                AddPricingHistory("Base Price", winPriceMod, iUnit, , , , "=", 78750, f, False)
        End Select
    End Sub

    ''' <summary>
    ''' Leaf for the narrower width band and taller height: 9697 for the shallower jamb pair and
    ''' 9891 for the deeper pair. Other jamb answers write nothing.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82672(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim f As Single
        Dim winPriceMod As Single

        'Only if 5 3/8" or 5 1/2" jam depth
        Select Case winProps.QV11_Frame_BaseJambDepthAnswer
            Case "5 3/8""", "5 1/2"""
                f = 0
                f = f + 9697
                winPriceMod = f
                winPMC.SetPriceModValue("Base Price", winPriceMod)
                AddPricingHistory("Base Price", winPriceMod, iUnit, , , , "=", 78749, f, False)
        End Select

        'Only if 6 5/8" or 7 1/4" jam depth
        Select Case winProps.QV11_Frame_BaseJambDepthAnswer
            Case "6 5/8""", "7 1/4"""
                f = 0
                f = f + 9891
                winPriceMod = f
                winPMC.SetPriceModValue("Base Price", winPriceMod)
                AddPricingHistory("Base Price", winPriceMod, iUnit, , , , "=", 78751, f, False)
        End Select
    End Sub

    ''' <summary>
    ''' Same height-and-sill dispatch as R77587, with the same 81.188 and 81.5 cutoffs and the same
    ''' cached sill flag. It is used for widths above 116.1875 up to 138.1875 and leads to R82670
    ''' (shorter) or R82671 (taller).
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77588(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        With winProps
            If (.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(.D3_FrameHeightFree)) Then
                'only if sill nail fin
                If .CFNotSet_IsAllPVCSill Then
                    .CF_IsAllPVCSill = CBool(CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)))
                    .CFNotSet_IsAllPVCSill = False
                End If
                If Not .CF_IsAllPVCSill Then GeneratePriceMods_PB9_R82670(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
            If (.DV3_FrameHeightValue <= 81.5 AndAlso IsVisible(.D3_FrameHeightFree)) Then
                'only if pvc sill
                If .CFNotSet_IsAllPVCSill Then
                    .CF_IsAllPVCSill = CBool(CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)))
                    .CFNotSet_IsAllPVCSill = False
                End If
                If .CF_IsAllPVCSill Then GeneratePriceMods_PB9_R82670(wsProps, winProps, gaProps, winPMC, iUnit)
            End If


            If (.DV3_FrameHeightValue > 81.188F AndAlso IsVisible(.D3_FrameHeightFree)) Then
                'only if sill nail fin
                If .CFNotSet_IsAllPVCSill Then
                    .CF_IsAllPVCSill = CBool(CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)))
                    .CFNotSet_IsAllPVCSill = False
                End If
                If Not .CF_IsAllPVCSill Then GeneratePriceMods_PB9_R82671(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
            If (.DV3_FrameHeightValue > 81.5 AndAlso IsVisible(.D3_FrameHeightFree)) Then
                'only if pvc sill
                If .CFNotSet_IsAllPVCSill Then
                    .CF_IsAllPVCSill = CBool(CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)))
                    .CFNotSet_IsAllPVCSill = False
                End If
                If .CF_IsAllPVCSill Then GeneratePriceMods_PB9_R82671(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Leaf for the wider width band and shorter height: 6840 for the shallower jamb pair and 7081
    ''' for the deeper pair. Base Price is replaced.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82670(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim f As Single
        Dim winPriceMod As Single
        'Only if 5 3/8" or 5 1/2" jam depth
        Select Case winProps.QV11_Frame_BaseJambDepthAnswer
            Case "5 3/8""", "5 1/2"""
                f = 0
                f = f + 6840
                winPriceMod = f
                winPMC.SetPriceModValue("Base Price", winPriceMod)
                AddPricingHistory("Base Price", winPriceMod, iUnit, , , , "=", 78752, f, False)
        End Select

        'Only if 6 5/8" or 7 1/4" jam depth
        Select Case winProps.QV11_Frame_BaseJambDepthAnswer
            Case "6 5/8""", "7 1/4"""
                f = 0
                f = f + 7081
                winPriceMod = f
                winPMC.SetPriceModValue("Base Price", winPriceMod)
                AddPricingHistory("Base Price", winPriceMod, iUnit, , , , "=", 78754, f, False)
        End Select
    End Sub

    ''' <summary>
    ''' Leaf for the wider width band and taller height: 10861 for the shallower jamb pair and 11101
    ''' for the deeper pair.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82671(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim f As Single
        Dim winPriceMod As Single
        'Only if 5 3/8" or 5 1/2" jam depth
        Select Case winProps.QV11_Frame_BaseJambDepthAnswer
            Case "5 3/8""", "5 1/2"""
                f = 0
                f = f + 10861
                winPriceMod = f
                winPMC.SetPriceModValue("Base Price", winPriceMod)
                AddPricingHistory("Base Price", winPriceMod, iUnit, , , , "=", 78753, f, False)
        End Select

        'Only if 6 5/8" or 7 1/4" jam depth
        Select Case winProps.QV11_Frame_BaseJambDepthAnswer
            Case "6 5/8""", "7 1/4"""
                f = 0
                f = f + 11101
                winPriceMod = f
                winPMC.SetPriceModValue("Base Price", winPriceMod)
                AddPricingHistory("Base Price", winPriceMod, iUnit, , , , "=", 78755, f, False)
        End Select
    End Sub

    ''' <summary>
    ''' Sets Base Price to 999998 with no condition. Select Case True with Case True always runs, so
    ''' the amount replaces any earlier price on every call.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77568(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim f As Single = 0
        Dim winPriceMod As Single
        Select Case True
            Case True
                f = 0
                f = f + 999998
                winPriceMod = f
                winPMC.SetPriceModValue("Base Price", winPriceMod)
                AddPricingHistory("Base Price", winPriceMod, iUnit, , , , "=", 78939, f, False)
        End Select
    End Sub

    ''' <summary>
    ''' Sends the unit to a base-price routine by product type, then may add a series surcharge on
    ''' top of that price.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89413(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        With winProps
            ' iPType has a single value, so at most one of the three routines runs. Any type other
            ' than 24, 25 or 26 gets no base price here.
            If (.iPType = 24) Then
                GeneratePriceMods_PB9_R89414(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
            If (.iPType = 25) Then
                GeneratePriceMods_PB9_R89427(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
            If (.iPType = 26) Then
                GeneratePriceMods_PB9_R89420(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

            'Only if 2023 ODY Double Doors Compartment Doors Price Book
            If (.iSeriesID = 21 AndAlso .QV12_Frame_JambWidthFloatValue > 0 AndAlso IsVisible(.Q12_Frame_JambWidthFreeNumeric)) Then
                Dim f As Single
                Dim winPriceMod As Single
                f = 0
                f = f + 353
                ' This adds to the current price, so it must come after the type routine's "="
                ' write, which would otherwise wipe it out. Example: a looked-up base of 1200
                ' becomes 1553, logged with "+".
                winPriceMod = winPMC.GetPriceModValue("Base Price") + f
                winPMC.SetPriceModValue("Base Price", winPriceMod)
                AddPricingHistory("Base Price", winPriceMod, iUnit, , , , "+", 89448, f, False)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Chooses the width-lookup routine by jamb depth. Answers outside the four listed depths set
    ''' nothing.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89414(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        'Only when jamb is 5 1/2" or 5 3/8"
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" AndAlso IsVisible(winProps.Q11_Frame_BaseJambDepth)) OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            GeneratePriceMods_PB9_R89415(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


        'Only when jamb is 7 1/4" or 6 5/8"
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then
            GeneratePriceMods_PB9_R89417(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Looks up Base Price by unit width in one of two tables for the shallower jamb, chosen by
    ''' frame height.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89415(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim f As Single 'Price
        Dim eRC As PricingReturnCodes   'Lookup return codes
        Dim winPriceMod As Single

        With winProps
            'Only if ODY Double Door Vinyl 5.5 Double Strike
            If (.DV3_FrameHeightValue <= 81.5) Then
                ' The lookup key is the width of the unit that contains winPMC, converted to
                ' Single. The key is not the frame width from winProps.
                f = CType(winPMC.ContainingUnit.Width, Single)
                f = DataAccess.LookupPricingDim("2023 ODY Double Doors Base Price 5 610", "0", f, 0, eRC, m_iPriceBookID)
                winPriceMod = f
                ' The lookup result replaces Base Price directly and is logged with "=".
                winPMC.SetPriceModValue("Base Price", f)
                AddPricingHistory("Base Price", f, iUnit, , , , "=", 89412, f, False)
            End If
            'Only if ODY Double Door Vinyl 5.5 Sliding
            If (.DV3_FrameHeightValue > 81.5) Then
                f = CType(winPMC.ContainingUnit.Width, Single)
                f = DataAccess.LookupPricingDim("2023 ODY Double Doors Base Price 5 80", "0", f, 0, eRC, m_iPriceBookID)
                winPriceMod = f
                winPMC.SetPriceModValue("Base Price", f)
                AddPricingHistory("Base Price", f, iUnit, , , , "=", 89416, f, False)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Same height split and width lookup as R89415, using the two tables for the 7 1/4" and 6 5/8"
    ''' jamb depths.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89417(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim f As Single 'Price
        Dim eRC As PricingReturnCodes   'Lookup return codes
        Dim winPriceMod As Single

        With winProps
            'Only if ODY Double Door Vinyl 7 Double Strike
            If (.DV3_FrameHeightValue <= 81.5) Then
                f = CType(winPMC.ContainingUnit.Width, Single)
                f = DataAccess.LookupPricingDim("2023 ODY Double Doors Base Price 7 610", "0", f, 0.0F, eRC, m_iPriceBookID)
                winPriceMod = f
                winPMC.SetPriceModValue("Base Price", f)
                AddPricingHistory("Base Price", f, iUnit, , , , "=", 89418, f, False)
            End If
            'Only if 2023 ODY Double Door Vinyl 7 Sliding
            If (.DV3_FrameHeightValue > 81.5) Then
                f = CType(winPMC.ContainingUnit.Width, Single)
                f = DataAccess.LookupPricingDim("2023 ODY Double Doors Base Price 7 80", "0", f, 0.0F, eRC, m_iPriceBookID)
                winPriceMod = f
                winPMC.SetPriceModValue("Base Price", f)
                AddPricingHistory("Base Price", f, iUnit, , , , "=", 89419, f, False)
            End If
        End With
    End Sub

    ''' <summary>
    ''' Splits the type-25 units by which panel operates. Each branch then goes on to its own
    ''' jamb-depth dispatch.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89427(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        'Only if inner panel operating
        If winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating" OrElse winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" OrElse winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" Then
            GeneratePriceMods_PB9_R89428(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        'Only if inner panel fixed
        If winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating" Then
            GeneratePriceMods_PB9_R89431(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub
    ''' <summary>
    ''' Jamb-depth dispatch for units whose center panel operates. It follows the same rules as
    ''' R89414, including the visibility check on the 5 1/2" answer only, and leads to R89438 or
    ''' R89439.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89428(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        'Only when jamb is 5 1/2" or 5 3/8"
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" AndAlso IsVisible(winProps.Q11_Frame_BaseJambDepth)) OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            GeneratePriceMods_PB9_R89438(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


        'Only when jamb is 7 1/4" or 6 5/8"
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then
            GeneratePriceMods_PB9_R89439(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

End Class
