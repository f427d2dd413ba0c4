' Picks a window's "Base Price" price modifier through a tree of private methods, using its frame
' width, frame height, an all-PVC-sill custom condition and its base jamb depth answer. A width
' dispatcher picks one of four width tiers. Each tier method then picks one of two height tiers,
' with a cut-over that moves when the sill is all PVC. Each leaf method writes one fixed amount
' into the price mod container and logs it to pricing history. All levels read the same winProps
' object, and the all-PVC-sill result is worked out on first need and then reused through a
' not-set flag stored on winProps.
Option Strict Off
Option Explicit On
Imports ZALDETIA.Interface
Imports ZALDETIA.DataAccessInterface

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Leaf rule: sets "Base Price" to 6150 for a 5 1/2 or 5 3/8 answer and to 6297 for a 6 5/8 or
    ''' 7 1/4 answer. Each branch passes its own fixed number (65498 or 65497) to AddPricingHistory,
    ''' so the two outcomes can be told apart in the history.
    ''' </summary>
    <JitInPKCachingAttribute()> _
Private Sub GeneratePriceMods_PB7_R79445(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
' Single holds these amounts exactly, because every one of them is a whole number far below the
' point where Single loses integer precision, so no rounding enters the stored price.
Dim dPriceModValue As Single
' Keeps the amount before any adjustment. These rules apply no adjustment, so when it is logged it
' always equals dPriceModValue.
Dim dPriceModOrigValue As Single
        ' Exact string comparison, with the inch mark written as a doubled quote inside the
        ' literal. Any other answer, including empty text or different spacing, matches neither
        ' branch and leaves the container's "Base Price" as it was.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            'Set the Base Price Modifier
            dPriceModValue = 0

            'Price Mod Terms
            dPriceModValue = dPriceModValue + 6150

            'Get the UNMODIFIED PriceModValue
            dPriceModOrigValue = dPriceModValue

            'Set the Price Mod back to the Container
            winPMC.SetPriceModValue("Base Price", dPriceModValue)

            'AddHistoryLineItem
            Me.AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, -1, -1, "=", 65498, dPriceModOrigValue, False)

        End If

        ' The two depth groups share no value, so at most one branch writes per call. This branch
        ' resets the accumulator to zero itself instead of relying on the branch above.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            'Set the Base Price Modifier
            dPriceModValue = 0

            'Price Mod Terms
            dPriceModValue = dPriceModValue + 6297

            'Get the UNMODIFIED PriceModValue
            dPriceModOrigValue = dPriceModValue

            'Set the Price Mod back to the Container
            winPMC.SetPriceModValue("Base Price", dPriceModValue)

            'AddHistoryLineItem
            Me.AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, -1, -1, "=", 65497, dPriceModOrigValue, False)

        End If

    End Sub

    ''' <summary>
    ''' Leaf rule with 8232 for the two shallower answers and 8406 for the two deeper ones. These
    ''' amounts equal R79443's, but the history numbers 79439 and 79438 differ, so the entries in
    ''' pricing history stay distinct.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79440(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dPriceModValue As Single
        Dim dPriceModOrigValue As Single
        ' Same four-value depth test as the other leaves. An unmatched answer writes nothing.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            'Set the Base Price Modifier
            dPriceModValue = 0

            'Price Mod Terms
            dPriceModValue = dPriceModValue + 8232

            'Get the UNMODIFIED PriceModValue
            dPriceModOrigValue = dPriceModValue

            'Set the Price Mod back to the Container
            winPMC.SetPriceModValue("Base Price", dPriceModValue)

            'AddHistoryLineItem
            Me.AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, -1, -1, "=", 79439, dPriceModOrigValue, False)

        End If

        ' The deeper group overwrites "Base Price" with its own amount. It never adds to a value
        ' set elsewhere.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            'Set the Base Price Modifier
            dPriceModValue = 0

            'Price Mod Terms
            dPriceModValue = dPriceModValue + 8406

            'Get the UNMODIFIED PriceModValue
            dPriceModOrigValue = dPriceModValue

            'Set the Price Mod back to the Container
            winPMC.SetPriceModValue("Base Price", dPriceModValue)

            'AddHistoryLineItem
            Me.AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, -1, -1, "=", 79438, dPriceModOrigValue, False)

        End If
    End Sub

    ''' <summary>
    ''' Height dispatcher that calls R79444 or R79443. The cut-over is 81.1875 without an all-PVC
    ''' sill and 81.5 with one. Example: height 81.3 with an all-PVC sill fails the first test,
    ''' passes the 81.5 retry with the condition true, and calls R79444. Later, Not True blocks the
    ''' upper test and the 81.5 retry fails, so R79443 is skipped. The two calls therefore never
    ''' both run.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R65502(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' bSatisfied is reused for both tier decisions and is fully recomputed before the second
        ' one, so the first result cannot carry over into it.
        Dim bSatisfied As Boolean
        ' Needs the height to be visible as well as low enough. If the height is not visible,
        ' every test here fails, neither rule runs and CustomCondition is never called.
        If (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            bSatisfied = True
        Else
            bSatisfied = False
        End If
        If bSatisfied Then
            ' Works out IsAllPVCSill lazily and stores it on winProps. Clearing the not-set flag
            ' after storing the value lets the later checks, and the other dispatchers that get
            ' the same winProps, reuse it without calling CustomCondition again.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", _
            New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Under the 81.1875 limit, the lower tier counts only for a sill that is not all PVC.
            bSatisfied = Not winProps.CF_IsAllPVCSill
        End If
        ' Fallback for heights up to 81.5, which counts only for an all-PVC sill. With height 81.3
        ' and no all-PVC sill, this gives false, so the upper tier below takes the window.
        If Not bSatisfied Then
            If (winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
                bSatisfied = True
            Else
                bSatisfied = False
            End If
            If bSatisfied Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", _
                New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' Example: height 81.0 with an all-PVC sill reaches this line after the first test
                ' gave Not True, and it still qualifies through the 81.5 limit.
                bSatisfied = winProps.CF_IsAllPVCSill
            End If
        End If

        ' Lower tier: writes 6946 or 7120, depending on the jamb depth answer.
        If bSatisfied Then
            Call GeneratePriceMods_PB7_R79444(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The upper tier mirrors the lower one with a strict greater-than, so a height exactly at
        ' 81.1875 (no all-PVC sill) or 81.5 (all-PVC sill) stays in the lower tier.
        If (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            bSatisfied = True
        Else
            bSatisfied = False
        End If
        If bSatisfied Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", _
            New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Without an all-PVC sill, any visible height above 81.1875 qualifies. With one, this
            ' gives false and the 81.5 retry below decides.
            bSatisfied = Not winProps.CF_IsAllPVCSill
        End If
        If Not bSatisfied Then
            ' An all-PVC-sill window with a height between 81.1875 and 81.5 fails this test, and
            ' it was already priced by the lower tier above.
            If (winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
                bSatisfied = True
            Else
                bSatisfied = False
            End If
            If bSatisfied Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", _
                New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bSatisfied = winProps.CF_IsAllPVCSill
            End If
        End If

        ' Upper tier: writes 8232 or 8406.
        If bSatisfied Then
            Call GeneratePriceMods_PB7_R79443(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Lower-height leaf of R65502: 6946 for the 5 1/2 or 5 3/8 answers and 7120 for 6 5/8 or 7
    ''' 1/4, logged as 65501 and 65500.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79444(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dPriceModValue As Single
        Dim dPriceModOrigValue As Single
        ' When the height tier matched but the depth answer is none of the four listed values,
        ' this rule leaves "Base Price" unchanged.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            'Set the Base Price Modifier
            dPriceModValue = 0

            'Price Mod Terms
            dPriceModValue = dPriceModValue + 6946

            'Get the UNMODIFIED PriceModValue
            dPriceModOrigValue = dPriceModValue

            'Set the Price Mod back to the Container
            winPMC.SetPriceModValue("Base Price", dPriceModValue)

            'AddHistoryLineItem
            Me.AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, -1, -1, "=", 65501, dPriceModOrigValue, False)

        End If

        ' Deeper-jamb branch; it resets the accumulator before adding its own amount.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            'Set the Base Price Modifier
            dPriceModValue = 0

            'Price Mod Terms
            dPriceModValue = dPriceModValue + 7120

            'Get the UNMODIFIED PriceModValue
            dPriceModOrigValue = dPriceModValue

            'Set the Price Mod back to the Container
            winPMC.SetPriceModValue("Base Price", dPriceModValue)

            'AddHistoryLineItem
            Me.AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, -1, -1, "=", 65500, dPriceModOrigValue, False)

        End If
    End Sub

    ''' <summary>
    ''' Upper-height leaf of R65502: 8232 or 8406, logged as 79442 and 79441.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79443(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dPriceModValue As Single
        Dim dPriceModOrigValue As Single
        ' The shallower pair is tested first, but the pairs cannot overlap, so the order does not
        ' change the result.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            'Set the Base Price Modifier
            dPriceModValue = 0

            'Price Mod Terms
            dPriceModValue = dPriceModValue + 8232

            'Get the UNMODIFIED PriceModValue
            dPriceModOrigValue = dPriceModValue

            'Set the Price Mod back to the Container
            winPMC.SetPriceModValue("Base Price", dPriceModValue)

            'AddHistoryLineItem
            Me.AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, -1, -1, "=", 79442, dPriceModOrigValue, False)

        End If

        ' Deeper pair; it writes the larger of this rule's two amounts.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            'Set the Base Price Modifier
            dPriceModValue = 0

            'Price Mod Terms
            dPriceModValue = dPriceModValue + 8406

            'Get the UNMODIFIED PriceModValue
            dPriceModOrigValue = dPriceModValue

            'Set the Price Mod back to the Container
            winPMC.SetPriceModValue("Base Price", dPriceModValue)

            'AddHistoryLineItem
            Me.AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, -1, -1, "=", 79441, dPriceModOrigValue, False)

        End If
    End Sub

    ''' <summary>
    ''' Width dispatcher with four tiers: (0, 89.125] goes to R65515, (89.125, 105.625] to R65512,
    ''' (105.625, 125.125] to R65509 and (125.125, 141.5] to R65506. Each range excludes its lower
    ''' bound and includes its upper bound, so a width lands in at most one tier; 105.625, for
    ''' example, goes to R65512. A width of zero or less, above 141.5, or not visible calls nothing.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R65505(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bSatisfied As Boolean
        ' Only the first tier has an explicit positive floor. Each later tier gets its floor from
        ' the previous tier's upper bound.
        If (winProps.DV5_FrameWidthValue > 0 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
            bSatisfied = True
        Else
            bSatisfied = False
        End If
        ' bSatisfied carries the floor and the AndAlso adds the 89.125 ceiling, with visibility
        ' checked on both sides.
        If bSatisfied AndAlso (winProps.DV5_FrameWidthValue <= 89.125 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
            Call GeneratePriceMods_PB7_R65515(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' From this tier on the order is reversed: bSatisfied holds the upper bound and the
        ' AndAlso supplies the lower one.
        If (winProps.DV5_FrameWidthValue <= 105.625 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
            bSatisfied = True
        Else
            bSatisfied = False
        End If
        ' Example: width 95 passes the 105.625 ceiling and the 89.125 floor, so only R65512 runs
        ' for it.
        If bSatisfied AndAlso (winProps.DV5_FrameWidthValue > 89.125 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
            Call GeneratePriceMods_PB7_R65512(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' bSatisfied is recomputed for each tier, so an earlier tier's result never decides a
        ' later tier.
        If (winProps.DV5_FrameWidthValue <= 125.125 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
            bSatisfied = True
        Else
            bSatisfied = False
        End If
        ' A width of exactly 125.125 fails this strict floor check in the next tier, so it stays
        ' in R65509.
        If bSatisfied AndAlso (winProps.DV5_FrameWidthValue > 105.625 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
            Call GeneratePriceMods_PB7_R65509(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The widest tier's ceiling, 141.5, is the largest width this dispatcher prices.
        If (winProps.DV5_FrameWidthValue <= 141.5 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
            bSatisfied = True
        Else
            bSatisfied = False
        End If
        ' Example: width 150 fails the 141.5 test, and no tier method is called for it.
        If bSatisfied AndAlso (winProps.DV5_FrameWidthValue > 125.125 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
            Call GeneratePriceMods_PB7_R65506(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Height split for the narrowest width tier. It uses the same PVC-sill-dependent cut-over as
    ''' R65502 (81.1875 or 81.5) and sends lower heights to R79448 and higher heights to R79449.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R65515(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bSatisfied As Boolean
        ' The IsAllPVCSill cache lives on winProps and is shared with the other dispatchers, so
        ' whichever dispatcher reaches the condition first makes the CustomCondition call.
        If (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            bSatisfied = True
        Else
            bSatisfied = False
        End If
        If bSatisfied Then
            ' The condition receives the price mod container and this instance's price book ID.
            ' Its stored result is the one computed the first time it was needed.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", _
            New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bSatisfied = Not winProps.CF_IsAllPVCSill
        End If
        ' Entered whenever the first test gave false, whether because the height was too large,
        ' not visible, or the sill is all PVC.
        If Not bSatisfied Then
            If (winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
                bSatisfied = True
            Else
                bSatisfied = False
            End If
            If bSatisfied Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", _
                New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bSatisfied = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Example: width 80 and height 70 with no all-PVC sill gives Not False, which is True,
        ' above, so this call writes 5206 or 5341.
        If bSatisfied Then
            Call GeneratePriceMods_PB7_R79448(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The upper test is built the same way, with strict greater-than limits, so no height
        ' reaches both tiers.
        If (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            bSatisfied = True
        Else
            bSatisfied = False
        End If
        If bSatisfied Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", _
            New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bSatisfied = Not winProps.CF_IsAllPVCSill
        End If
        If Not bSatisfied Then
            If (winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
                bSatisfied = True
            Else
                bSatisfied = False
            End If
            If bSatisfied Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", _
                New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bSatisfied = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Upper-height tier for narrow windows: writes 6297 or 6431.
        If bSatisfied Then
            Call GeneratePriceMods_PB7_R79449(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Lower-height leaf for the narrowest width tier: 5206 for the shallower depth pair and 5341
    ''' for the deeper pair, logged as 79447 and 79446.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79448(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dPriceModValue As Single
        Dim dPriceModOrigValue As Single
        ' An unmatched depth answer leaves "Base Price" as it was before this call.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            'Set the Base Price Modifier
            dPriceModValue = 0

            'Price Mod Terms
            dPriceModValue = dPriceModValue + 5206

            'Get the UNMODIFIED PriceModValue
            dPriceModOrigValue = dPriceModValue

            'Set the Price Mod back to the Container
            winPMC.SetPriceModValue("Base Price", dPriceModValue)

            'AddHistoryLineItem
            Me.AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, -1, -1, "=", 79447, dPriceModOrigValue, False)

        End If

        ' The deeper pair's amount is 135 above the shallower pair's in this rule.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            'Set the Base Price Modifier
            dPriceModValue = 0

            'Price Mod Terms
            dPriceModValue = dPriceModValue + 5341

            'Get the UNMODIFIED PriceModValue
            dPriceModOrigValue = dPriceModValue

            'Set the Price Mod back to the Container
            winPMC.SetPriceModValue("Base Price", dPriceModValue)

            'AddHistoryLineItem
            Me.AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, -1, -1, "=", 79446, dPriceModOrigValue, False)

        End If
    End Sub

    ''' <summary>
    ''' Upper-height leaf for the narrowest width tier: 6297 or 6431, logged as 65514 and 65513.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79449(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dPriceModValue As Single
        Dim dPriceModOrigValue As Single
        ' The same literal answers are compared in every leaf, so a change to how the answer is
        ' spelled must be matched in each one.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            'Set the Base Price Modifier
            dPriceModValue = 0

            'Price Mod Terms
            dPriceModValue = dPriceModValue + 6297

            'Get the UNMODIFIED PriceModValue
            dPriceModOrigValue = dPriceModValue

            'Set the Price Mod back to the Container
            winPMC.SetPriceModValue("Base Price", dPriceModValue)

            'AddHistoryLineItem
            Me.AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, -1, -1, "=", 65514, dPriceModOrigValue, False)

        End If

        ' Deeper pair; it overwrites rather than adds to "Base Price".
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            'Set the Base Price Modifier
            dPriceModValue = 0

            'Price Mod Terms
            dPriceModValue = dPriceModValue + 6431

            'Get the UNMODIFIED PriceModValue
            dPriceModOrigValue = dPriceModValue

            'Set the Price Mod back to the Container
            winPMC.SetPriceModValue("Base Price", dPriceModValue)

            'AddHistoryLineItem
            Me.AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, -1, -1, "=", 65513, dPriceModOrigValue, False)

        End If
    End Sub

    ''' <summary>
    ''' Height split for the second width tier (above 89.125, up to 105.625). It uses the same
    ''' PVC-sill-dependent cut-over and calls R79453 for lower heights and R79452 for higher ones.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R65512(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bSatisfied As Boolean
        If (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            bSatisfied = True
        Else
            bSatisfied = False
        End If
        If bSatisfied Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", _
            New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bSatisfied = Not winProps.CF_IsAllPVCSill
        End If
        ' Second chance for the lower tier: a height up to 81.5 qualifies only when the cached
        ' all-PVC-sill result is true.
        If Not bSatisfied Then
            If (winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
                bSatisfied = True
            Else
                bSatisfied = False
            End If
            If bSatisfied Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", _
                New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bSatisfied = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Lower tier for this width range: writes 5481 or 5628.
        If bSatisfied Then
            Call GeneratePriceMods_PB7_R79453(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            bSatisfied = True
        Else
            bSatisfied = False
        End If
        If bSatisfied Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", _
            New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bSatisfied = Not winProps.CF_IsAllPVCSill
        End If
        If Not bSatisfied Then
            ' Example: height 82 with an all-PVC sill fails the first upper test through Not True,
            ' then passes this 81.5 limit and the condition, so R79452 runs.
            If (winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
                bSatisfied = True
            Else
                bSatisfied = False
            End If
            If bSatisfied Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", _
                New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bSatisfied = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Upper tier for this width range: writes 6676 or 6823.
        If bSatisfied Then
            Call GeneratePriceMods_PB7_R79452(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Lower-height leaf of R65512: 5481 for the shallower depths and 5628 for the deeper ones,
    ''' logged as 65511 and 65510.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79453(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dPriceModValue As Single
        Dim dPriceModOrigValue As Single
        ' If the answer is none of the four values, nothing is written or logged.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            'Set the Base Price Modifier
            dPriceModValue = 0

            'Price Mod Terms
            dPriceModValue = dPriceModValue + 5481

            'Get the UNMODIFIED PriceModValue
            dPriceModOrigValue = dPriceModValue

            'Set the Price Mod back to the Container
            winPMC.SetPriceModValue("Base Price", dPriceModValue)

            'AddHistoryLineItem
            Me.AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, -1, -1, "=", 65511, dPriceModOrigValue, False)

        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            'Set the Base Price Modifier
            dPriceModValue = 0

            'Price Mod Terms
            dPriceModValue = dPriceModValue + 5628

            'Get the UNMODIFIED PriceModValue
            dPriceModOrigValue = dPriceModValue

            'Set the Price Mod back to the Container
            winPMC.SetPriceModValue("Base Price", dPriceModValue)

            'AddHistoryLineItem
            Me.AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, -1, -1, "=", 65510, dPriceModOrigValue, False)

        End If
    End Sub

    ''' <summary>
    ''' Upper-height leaf of R65512: 6676 or 6823, logged as 79451 and 79450.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79452(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dPriceModValue As Single
        Dim dPriceModOrigValue As Single
        ' The original value is taken after the only term is added, so the history records the
        ' same figure twice.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            'Set the Base Price Modifier
            dPriceModValue = 0

            'Price Mod Terms
            dPriceModValue = dPriceModValue + 6676

            'Get the UNMODIFIED PriceModValue
            dPriceModOrigValue = dPriceModValue

            'Set the Price Mod back to the Container
            winPMC.SetPriceModValue("Base Price", dPriceModValue)

            'AddHistoryLineItem
            Me.AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, -1, -1, "=", 79451, dPriceModOrigValue, False)

        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            'Set the Base Price Modifier
            dPriceModValue = 0

            'Price Mod Terms
            dPriceModValue = dPriceModValue + 6823

            'Get the UNMODIFIED PriceModValue
            dPriceModOrigValue = dPriceModValue

            'Set the Price Mod back to the Container
            winPMC.SetPriceModValue("Base Price", dPriceModValue)

            'AddHistoryLineItem
            Me.AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, -1, -1, "=", 79450, dPriceModOrigValue, False)

        End If
    End Sub

    ''' <summary>
    ''' Height split for the third width tier (above 105.625, up to 125.125). It has the same
    ''' PVC-sill-dependent cut-over as the other splits and calls R79457 for lower heights and
    ''' R79456 for higher ones.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R65509(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bSatisfied As Boolean
        ' An invisible height fails both tiers, so a window in this width range gets no base price
        ' from this method.
        If (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            bSatisfied = True
        Else
            bSatisfied = False
        End If
        If bSatisfied Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", _
            New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bSatisfied = Not winProps.CF_IsAllPVCSill
        End If
        If Not bSatisfied Then
            If (winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
                bSatisfied = True
            Else
                bSatisfied = False
            End If
            If bSatisfied Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", _
                New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bSatisfied = winProps.CF_IsAllPVCSill
            End If
        End If
        If bSatisfied Then
            ' Lower-height tier for this width range.
            Call GeneratePriceMods_PB7_R79457(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
            bSatisfied = True
        Else
            bSatisfied = False
        End If
        If bSatisfied Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", _
            New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bSatisfied = Not winProps.CF_IsAllPVCSill
        End If
        If Not bSatisfied Then
            ' With an all-PVC sill, only heights above 81.5 reach the upper tier.
            If (winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then
                bSatisfied = True
            Else
                bSatisfied = False
            End If
            If bSatisfied Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", _
                New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bSatisfied = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Upper-height tier for this width range.
        If bSatisfied Then
            Call GeneratePriceMods_PB7_R79456(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

End Class
