' Chooses a window's base price from its frame height or width and its jamb depth. The height
' dispatchers compare the frame height against 81.1875 when the sill is not all PVC and against
' 81.5 when it is, then hand off to one of two leaf methods. The width dispatcher sends the frame
' width into one of four bands. Each leaf maps the jamb depth answer to a fixed amount, stores it
' as the "Base Price" mod on the container and logs it with AddPricingHistory. The IsAllPVCSill
' custom condition is asked only while CFNotSet_IsAllPVCSill is true and is then cached on
' winProps, so every dispatcher shares one answer per window.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Routes a window to R75170 or R75171 by frame height, with a cut-off that depends on the
    ''' sill: 81.1875 when IsAllPVCSill is false and 81.5 when it is true. While D24_FrameHeightFree
    ''' is visible, exactly one of the two leaves runs. When it is hidden, neither runs and the
    ''' custom condition is never asked here.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R65220(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
      ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' AndAlso short-circuits, so once the height exceeds 81.1875 the visibility check and the
        ' sill condition below are skipped for this test.
        Dim bMatch As Boolean = (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bMatch Then
            ' This is a lazy cache: CustomCondition is called only while the flag is set. The flag
            ' is cleared only after the answer is stored, so if CustomCondition throws, the next
            ' check asks again rather than reading an unset value.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' A non-PVC sill matches up to 81.1875. A PVC sill fails here and falls through to the
            ' 81.5 limit below.
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        ' This is the second chance for PVC sills: heights in (81.1875, 81.5] arrive here with
        ' bMatch False. For a non-PVC sill this test still passes the height check, but it ends
        ' False once CF_IsAllPVCSill is read.
        If Not bMatch Then
            bMatch = (winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' Example: height 81.25 with an all-PVC sill fails the 81.1875 test, passes the
                ' 81.5 test and matches here, so R75170 runs. The same height with a non-PVC sill
                ' ends False, and R75170 is skipped.
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R75170(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' This block mirrors the first: non-PVC sills match above 81.1875 and PVC sills above
        ' 81.5. Example: at 81.25, a non-PVC sill passes here and R75171 runs. With a PVC sill,
        ' Not True gives False and then 81.25 > 81.5 fails, so only R75170 ran.
        bMatch = (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = (winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        ' The two blocks are evaluated independently, but for a given sill their height ranges
        ' never overlap. So at most one leaf writes the base price per call, and a height exactly
        ' on a cut-off belongs to the lower leaf.
        If bMatch Then
            GeneratePriceMods_PB7_R75171(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' This is the lower-height leaf for R65220. It stores 7394 for jamb depths 5 1/2 or 5 3/8
    ''' inches and 7529 for 7 1/4 or 6 5/8 inches. Any other answer matches neither branch and
    ''' leaves the container's base price as it was.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R75170(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
      ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dBaseTotal As Single

        ' The answers are compared as exact strings, including the trailing inch mark. A value
        ' written without the quote, or as a decimal, matches neither branch.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            dBaseTotal = 0
            'Increaseing rule
            dBaseTotal += 7394

            ' SetPriceModValue receives the whole amount, which equals the constant because the
            ' local starts at zero. The depth groups share no strings, so only one value is
            ' written per call.
            winPMC.SetPriceModValue("Base Price", dBaseTotal)
            Dim dFinalPartialTotal As Single = dBaseTotal
            ' The history entry receives the same amount twice, once as the change and once as the
            ' partial total, along with "=" and a number that differs per branch. The omitted
            ' arguments take the method's optional defaults.
            AddPricingHistory("Base Price", dBaseTotal, iUnit, , , , "=", 75169, dFinalPartialTotal)
        End If

        ' This is tested with a separate If rather than ElseIf. That is harmless because no answer
        ' can satisfy both groups.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            dBaseTotal = 0
            'Increaseing rule
            dBaseTotal += 7529

            winPMC.SetPriceModValue("Base Price", dBaseTotal)
            Dim dFinalPartialTotal As Single = dBaseTotal
            AddPricingHistory("Base Price", dBaseTotal, iUnit, , , , "=", 75168, dFinalPartialTotal)
        End If
    End Sub

    ''' <summary>
    ''' This is the upper-height leaf for R65220, reached from its second block: 11157 for the 5 1/2
    ''' or 5 3/8 inch depths and 11292 for 7 1/4 or 6 5/8. Example: height 82 with the field visible
    ''' and any sill fails both lower tests and passes an upper one, so depth "7 1/4" stores 11292.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R75171(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
      ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dBaseTotal As Single

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            dBaseTotal = 0
            'Increaseing rule
            dBaseTotal += 11157

            winPMC.SetPriceModValue("Base Price", dBaseTotal)
            Dim dFinalPartialTotal As Single = dBaseTotal
            AddPricingHistory("Base Price", dBaseTotal, iUnit, , , , "=", 65217, dFinalPartialTotal)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            dBaseTotal = 0
            'Increaseing rule
            dBaseTotal += 11292

            winPMC.SetPriceModValue("Base Price", dBaseTotal)
            Dim dFinalPartialTotal As Single = dBaseTotal
            AddPricingHistory("Base Price", dBaseTotal, iUnit, , , , "=", 65216, dFinalPartialTotal)
        End If
    End Sub

    ''' <summary>
    ''' This uses the same height and sill routing as R65220, with identical thresholds and the
    ''' shared cache, but dispatches to R75174 at or below the cut-off and to R75175 above it. If
    ''' another dispatcher already asked IsAllPVCSill on this winProps, the flag is False and the
    ''' cached answer is reused without another CustomCondition call.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R65223(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
      ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bMatch As Boolean = (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = (winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R75174(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Upper band: non-PVC sills above 81.1875 and PVC sills above 81.5. A window whose
        ' D24_FrameHeightFree is hidden matches neither band, so no base price is set.
        bMatch = (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = (winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R75175(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' This is the lower-height leaf for R65223: 7955 for 5 1/2 or 5 3/8 inch jambs and 8102 for 7
    ''' 1/4 or 6 5/8 inch jambs, a gap of 147.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R75174(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
      ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dBaseTotal As Single

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            dBaseTotal = 0
            'Increaseing rule
            dBaseTotal += 7955

            winPMC.SetPriceModValue("Base Price", dBaseTotal)
            Dim dFinalPartialTotal As Single = dBaseTotal
            AddPricingHistory("Base Price", dBaseTotal, iUnit, , , , "=", 75173, dFinalPartialTotal)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            dBaseTotal = 0
            'Increaseing rule
            dBaseTotal += 8102

            winPMC.SetPriceModValue("Base Price", dBaseTotal)
            Dim dFinalPartialTotal As Single = dBaseTotal
            AddPricingHistory("Base Price", dBaseTotal, iUnit, , , , "=", 75172, dFinalPartialTotal)
        End If
    End Sub

    ''' <summary>
    ''' This is the upper-height leaf for R65223: 12493 or 12640 by the same depth groups, again a
    ''' gap of 147 between the groups.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R75175(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
      ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dBaseTotal As Single

        ' As in every leaf, the 5 1/2 and 5 3/8 inch answers share one amount and the 7 1/4 and 6
        ' 5/8 inch answers share the other.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            dBaseTotal = 0
            'Increaseing rule
            dBaseTotal += 12493

            winPMC.SetPriceModValue("Base Price", dBaseTotal)
            Dim dFinalPartialTotal As Single = dBaseTotal
            AddPricingHistory("Base Price", dBaseTotal, iUnit, , , , "=", 65226, dFinalPartialTotal)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            dBaseTotal = 0
            'Increaseing rule
            dBaseTotal += 12640

            winPMC.SetPriceModValue("Base Price", dBaseTotal)
            Dim dFinalPartialTotal As Single = dBaseTotal
            AddPricingHistory("Base Price", dBaseTotal, iUnit, , , , "=", 65225, dFinalPartialTotal)
        End If
    End Sub

    ''' <summary>
    ''' This third height dispatcher uses the same sill-dependent thresholds and cached condition,
    ''' routing to R75178 at or below the cut-off and to R75179 above it.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R65224(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
      ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Example: height 81.5 with a PVC sill fails the 81.1875 test and then passes the
        ' inclusive 81.5 test, so R75178 runs. In the second block, Not True and 81.5 > 81.5 both
        ' fail, so R75179 does not.
        Dim bMatch As Boolean = (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = (winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R75178(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' The strict > here pairs with the <= above, so each visible height lands in exactly one
        ' of the two leaves.
        bMatch = (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = (winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R75179(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' This is the lower-height leaf for R65224: 9212 for the 5 1/2 or 5 3/8 inch group and 9359
    ''' for the 7 1/4 or 6 5/8 inch group.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R75178(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
      ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dBaseTotal As Single

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            dBaseTotal = 0
            'Increaseing rule
            dBaseTotal += 9212

            winPMC.SetPriceModValue("Base Price", dBaseTotal)
            Dim dFinalPartialTotal As Single = dBaseTotal
            AddPricingHistory("Base Price", dBaseTotal, iUnit, , , , "=", 75177, dFinalPartialTotal)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            dBaseTotal = 0
            'Increaseing rule
            dBaseTotal += 9359

            winPMC.SetPriceModValue("Base Price", dBaseTotal)
            Dim dFinalPartialTotal As Single = dBaseTotal
            AddPricingHistory("Base Price", dBaseTotal, iUnit, , , , "=", 75176, dFinalPartialTotal)
        End If
    End Sub

    ''' <summary>
    ''' This is the upper-height leaf for R65224: 15959 or 16133 by jamb depth group, a gap of 174.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R75179(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
      ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dBaseTotal As Single

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            dBaseTotal = 0
            'Increaseing rule
            dBaseTotal += 15959

            winPMC.SetPriceModValue("Base Price", dBaseTotal)
            Dim dFinalPartialTotal As Single = dBaseTotal
            AddPricingHistory("Base Price", dBaseTotal, iUnit, , , , "=", 65222, dFinalPartialTotal)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            dBaseTotal = 0
            'Increaseing rule
            dBaseTotal += 16133

            winPMC.SetPriceModValue("Base Price", dBaseTotal)
            Dim dFinalPartialTotal As Single = dBaseTotal
            AddPricingHistory("Base Price", dBaseTotal, iUnit, , , , "=", 65221, dFinalPartialTotal)
        End If
    End Sub

    ''' <summary>
    ''' This fourth height dispatcher has the same thresholds and cached sill condition, and targets
    ''' R75182 and R75183.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R65229(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
      ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The lower band has no minimum. A zero or negative height with the field visible still
        ' selects R75182.
        Dim bMatch As Boolean = (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = (winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R75182(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        bMatch = (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = (winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R75183(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' This is the lower-height leaf for R65229: 10229 for 5 1/2 or 5 3/8 inch jambs and 10403 for
    ''' 7 1/4 or 6 5/8 inch jambs.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R75182(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
      ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dBaseTotal As Single

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            dBaseTotal = 0
            'Increaseing rule
            dBaseTotal += 10229

            winPMC.SetPriceModValue("Base Price", dBaseTotal)
            Dim dFinalPartialTotal As Single = dBaseTotal
            AddPricingHistory("Base Price", dBaseTotal, iUnit, , , , "=", 75181, dFinalPartialTotal)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            dBaseTotal = 0
            'Increaseing rule
            dBaseTotal += 10403

            winPMC.SetPriceModValue("Base Price", dBaseTotal)
            Dim dFinalPartialTotal As Single = dBaseTotal
            AddPricingHistory("Base Price", dBaseTotal, iUnit, , , , "=", 75180, dFinalPartialTotal)
        End If
    End Sub

    ''' <summary>
    ''' This is the upper-height leaf for R65229. It stores the same 15959 and 16133 amounts as
    ''' R75179 but logs them with its own history numbers.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R75183(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
      ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dBaseTotal As Single

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            dBaseTotal = 0
            'Increaseing rule
            dBaseTotal += 15959

            winPMC.SetPriceModValue("Base Price", dBaseTotal)
            Dim dFinalPartialTotal As Single = dBaseTotal
            AddPricingHistory("Base Price", dBaseTotal, iUnit, , , , "=", 65228, dFinalPartialTotal)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            dBaseTotal = 0
            'Increaseing rule
            dBaseTotal += 16133

            winPMC.SetPriceModValue("Base Price", dBaseTotal)
            Dim dFinalPartialTotal As Single = dBaseTotal
            AddPricingHistory("Base Price", dBaseTotal, iUnit, , , , "=", 65227, dFinalPartialTotal)
        End If
    End Sub

    ''' <summary>
    ''' Routes by frame width into four consecutive bands ending at 90.125, 106.625, 126.125 and
    ''' 142.5, each with its own handler. The bands are open on the left and closed on the right, so
    ''' at most one handler runs. A width of 0 or less, a width above 142.5, or a hidden
    ''' D5_FrameWidthFree runs none.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R65232(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
      ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Unlike the height dispatchers, this first band has a strict lower bound of 0. Example:
        ' width 90.125 satisfies <= 90.125 and goes to R65233 only.
        If (winProps.DV5_FrameWidthValue > 0 AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso _
            (winProps.DV5_FrameWidthValue <= 90.125 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
            GeneratePriceMods_PB7_R65233(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Example: width 100 passes > 90.125 and <= 106.625, so R65236 runs. Width 106.625 also
        ' lands here because the upper bound is inclusive.
        If (winProps.DV5_FrameWidthValue > 90.125 AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso _
            (winProps.DV5_FrameWidthValue <= 106.625 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
            GeneratePriceMods_PB7_R65236(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Example: widths 126 and 126.125 both go to R65239, while 126.2 moves on to the last
        ' band.
        If (winProps.DV5_FrameWidthValue > 106.625 AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso _
            (winProps.DV5_FrameWidthValue <= 126.125 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
            GeneratePriceMods_PB7_R65239(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' This is the last band. Nothing in this method handles widths above 142.5, so such
        ' windows leave the container unchanged here.
        If (winProps.DV5_FrameWidthValue > 126.125 AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso _
            (winProps.DV5_FrameWidthValue <= 142.5 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
            GeneratePriceMods_PB7_R65242(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

End Class
