' Sets the base price of one window unit in two stages. Each of five router methods tests the
' frame height against a cutoff that depends on the custom condition "IsAllPVCSill": 81.1875 when
' it is false and 81.5 when it is true. The router then passes its arguments unchanged to a
' lower-tier or an upper-tier pricing method, or to neither when the height field is not visible.
' Each pricing method matches the jamb-depth answer against two pairs of literal values, writes
' the chosen figure as the "Base Price" mod in winPMC and logs it through AddPricingHistory. The
' sill condition is cached on the WindowInfo_PB7 through the CF_/CFNotSet_ pair, so every block
' and router after the first reuses one evaluation.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Routes to R82277 for the lower height tier and to R82301 for the upper tier. For example, a
    ''' visible height of 81.25 with an all-PVC sill goes to R82277, while the same height without
    ''' one goes to R82301, because the PVC cutoff sits 0.3125 higher.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R81954(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bMatch As Boolean

        ' First lower-tier clause: a height at or below 81.1875 qualifies only when the sill
        ' condition is false. AndAlso short-circuits and the If guards the lookup, so
        ' CustomCondition is not called for a window whose height is too large or whose height
        ' field is hidden.
        bMatch = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bMatch Then
            ' This is a lazy cache. CustomCondition runs only while the not-set flag is True, and
            ' clearing the flag after storing the result lets the later blocks, and the other
            ' routers given the same winProps, read CF_IsAllPVCSill without evaluating it again.
            ' Without the reset, each block would call CustomCondition again.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Inverted here so that an all-PVC window fails this clause and falls through to the
            ' wider 81.5 cutoff below.
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        ' Second chance for windows that failed the first clause. The wider 81.5 cutoff counts
        ' only when the sill condition is true. A non-PVC window at 81.3 passes the height test
        ' here but ends with bMatch False, because CF_IsAllPVCSill is False.
        If Not bMatch Then
            bMatch = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        ' At most one pricing method per tier runs. Both tiers write the same "Base Price" key, so
        ' running both would leave only the later value in the container.
        If bMatch Then
            GeneratePriceMods_PB7_R82277(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' The upper-tier test is the exact complement of the lower one: above 81.1875 without a
        ' PVC sill, or above 81.5 with one. For a visible height exactly one of the two calls
        ' runs, unless the value is NaN, which fails every comparison. A hidden height field
        ' triggers neither call.
        bMatch = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        ' An all-PVC window at 81.4 passes the height part above but gets bMatch False from Not
        ' CF_IsAllPVCSill. Here 81.4 > 81.5 is false, so it stays out of the upper tier, which
        ' agrees with the lower-tier call made earlier.
        If Not bMatch Then
            bMatch = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R82301(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Lower-tier prices for router R81954. The two answer pairs are distinct string equalities, so
    ''' at most one branch fires. An answer outside the four literals leaves winPMC unchanged and
    ''' adds no history entry.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82277(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fBasePrice As Single
        Dim fTmpPrice As Single

        ' The literals include the trailing inch mark, so the answer must match one of them
        ' exactly. A value such as 5 3/8 without the mark matches neither pair.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" _
            OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            ' Starting at 0 and adding the constant gives fTmpPrice exactly the table figure,
            ' 6201. fBasePrice takes the same value and is passed to AddPricingHistory as a
            ' separate argument.
            fTmpPrice = 0
            fTmpPrice += 6201
            fBasePrice = fTmpPrice
            ' The container value is set first. The history entry then repeats the same figure
            ' twice, once as the price and once as the base, and tags it with the fixed number
            ' 81951 for this branch.
            winPMC.SetPriceModValue("Base Price", fTmpPrice)
            AddPricingHistory("Base Price", fTmpPrice, iUnit, _
                   -1.0F, -1, -1, "=", 81951, fBasePrice, False)
        End If

        ' Deeper jambs price higher. A "6 5/8"" answer sets 6321, which is 120 above the shallow
        ' pair, and is logged under 82316.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" _
            OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fTmpPrice = 0
            fTmpPrice += 6321
            fBasePrice = fTmpPrice
            winPMC.SetPriceModValue("Base Price", fTmpPrice)
            AddPricingHistory("Base Price", fTmpPrice, iUnit, _
                   -1.0F, -1, -1, "=", 82316, fBasePrice, False)
        End If
    End Sub

    ''' <summary>
    ''' Upper-tier prices for router R81954. The shallow pair sets 7142 (history number 82274) and
    ''' the deep pair sets 7277 (82317), a difference of 135.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82301(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fBasePrice As Single
        Dim fTmpPrice As Single

        ' Same exact-match rule as in the lower tier. The first pair matched here decides the
        ' price.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" _
            OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            fTmpPrice = 0
            fTmpPrice += 7142
            fBasePrice = fTmpPrice
            winPMC.SetPriceModValue("Base Price", fTmpPrice)
            AddPricingHistory("Base Price", fTmpPrice, iUnit, _
                   -1.0F, -1, -1, "=", 82274, fBasePrice, False)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" _
            OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fTmpPrice = 0
            fTmpPrice += 7277
            fBasePrice = fTmpPrice
            winPMC.SetPriceModValue("Base Price", fTmpPrice)
            AddPricingHistory("Base Price", fTmpPrice, iUnit, _
                   -1.0F, -1, -1, "=", 82317, fBasePrice, False)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same height and sill rules as R81954 but routes to R82278 for the lower tier and
    ''' R82302 for the upper tier. A cached sill result left on winProps by an earlier router is
    ''' reused here without another CustomCondition call.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R81956(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bMatch As Boolean

        bMatch = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        ' A non-PVC window between 81.1875 and 81.5 leaves this block with bMatch False, so it
        ' skips R82278 and is picked up by the upper-tier test below.
        If Not bMatch Then
            bMatch = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R82278(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' The upper tier is chosen only when the lower tier was not, so winPMC receives one "Base
        ' Price" from this router.
        bMatch = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R82302(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Lower-tier prices for router R81956. The shallow pair sets 6848 (history number 81952) and
    ''' the deep pair sets 6983 (82318). The step between jamb depths is 135, the same as in R82301.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82278(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fBasePrice As Single
        Dim fTmpPrice As Single

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" _
            OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            fTmpPrice = 0
            ' fTmpPrice is reset to 0 before the add, so the figure never carries over from an
            ' earlier branch or call.
            fTmpPrice += 6848
            fBasePrice = fTmpPrice
            winPMC.SetPriceModValue("Base Price", fTmpPrice)
            AddPricingHistory("Base Price", fTmpPrice, iUnit, _
                   -1.0F, -1, -1, "=", 81952, fBasePrice, False)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" _
            OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fTmpPrice = 0
            fTmpPrice += 6983
            fBasePrice = fTmpPrice
            winPMC.SetPriceModValue("Base Price", fTmpPrice)
            AddPricingHistory("Base Price", fTmpPrice, iUnit, _
                   -1.0F, -1, -1, "=", 82318, fBasePrice, False)
        End If
    End Sub

    ''' <summary>
    ''' Upper-tier prices for router R81956. The shallow pair sets 10658 (82275) and the deep pair
    ''' sets 10805 (82319), a difference of 147.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82302(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fBasePrice As Single
        Dim fTmpPrice As Single

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" _
            OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            fTmpPrice = 0
            fTmpPrice += 10658
            fBasePrice = fTmpPrice
            ' This overwrites any "Base Price" already in winPMC with this tier's figure.
            winPMC.SetPriceModValue("Base Price", fTmpPrice)
            AddPricingHistory("Base Price", fTmpPrice, iUnit, _
                   -1.0F, -1, -1, "=", 82275, fBasePrice, False)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" _
            OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fTmpPrice = 0
            fTmpPrice += 10805
            fBasePrice = fTmpPrice
            winPMC.SetPriceModValue("Base Price", fTmpPrice)
            AddPricingHistory("Base Price", fTmpPrice, iUnit, _
                   -1.0F, -1, -1, "=", 82319, fBasePrice, False)
        End If
    End Sub

    ''' <summary>
    ''' Third router with the same cutoffs. It sends lower-tier windows to R82279 and upper-tier
    ''' windows to R82303. A hidden height field skips both calls.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R81957(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bMatch As Boolean

        bMatch = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            ' Equality counts as inside the tier. An all-PVC window at exactly 81.5 passes here
            ' and goes to R82279.
            bMatch = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R82279(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        bMatch = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            ' Mirrors the boundary rule above: a strict greater-than sends an all-PVC window at
            ' exactly 81.5 to neither upper-tier clause.
            bMatch = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R82303(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Lower-tier prices for router R81957. The shallow pair sets 7460 (81955) and the deep pair
    ''' sets 7595 (82320), which is 135 more.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82279(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fBasePrice As Single
        Dim fTmpPrice As Single

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" _
            OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            fTmpPrice = 0
            fTmpPrice += 7460
            fBasePrice = fTmpPrice
            winPMC.SetPriceModValue("Base Price", fTmpPrice)
            AddPricingHistory("Base Price", fTmpPrice, iUnit, _
                   -1.0F, -1, -1, "=", 81955, fBasePrice, False)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" _
            OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fTmpPrice = 0
            fTmpPrice += 7595
            fBasePrice = fTmpPrice
            winPMC.SetPriceModValue("Base Price", fTmpPrice)
            AddPricingHistory("Base Price", fTmpPrice, iUnit, _
                   -1.0F, -1, -1, "=", 82320, fBasePrice, False)
        End If
    End Sub

    ''' <summary>
    ''' Upper-tier prices for router R81957. The shallow pair sets 8636 (82276) and the deep pair
    ''' sets 8783 (82321), a difference of 147.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82303(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fBasePrice As Single
        Dim fTmpPrice As Single

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" _
            OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            fTmpPrice = 0
            fTmpPrice += 8636
            fBasePrice = fTmpPrice
            winPMC.SetPriceModValue("Base Price", fTmpPrice)
            AddPricingHistory("Base Price", fTmpPrice, iUnit, _
                   -1.0F, -1, -1, "=", 82276, fBasePrice, False)
        End If

        ' Reached only when the shallow pair did not match. Both conditions test the same property
        ' against different literals.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" _
            OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fTmpPrice = 0
            fTmpPrice += 8783
            fBasePrice = fTmpPrice
            winPMC.SetPriceModValue("Base Price", fTmpPrice)
            AddPricingHistory("Base Price", fTmpPrice, iUnit, _
                   -1.0F, -1, -1, "=", 82321, fBasePrice, False)
        End If
    End Sub

    ''' <summary>
    ''' Fourth router with the same height and sill tests. It selects R82595 for the lower tier and
    ''' R82597 for the upper tier.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82587(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bMatch As Boolean

        bMatch = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R82595(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' The same complement holds as in the other routers. A non-PVC window at 81.2 fails the
        ' lower test and passes this one through Not CF_IsAllPVCSill.
        bMatch = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R82597(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Lower-tier prices for router R82587. The shallow pair sets 12681 (82592) and the deep pair
    ''' sets 12828 (82591), a step of 147. Here the deeper pair carries the smaller history number.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82595(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fBasePrice As Single
        Dim fTmpPrice As Single

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" _
            OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            fTmpPrice = 0
            fTmpPrice += 12681
            fBasePrice = fTmpPrice
            winPMC.SetPriceModValue("Base Price", fTmpPrice)
            AddPricingHistory("Base Price", fTmpPrice, iUnit, _
                   -1.0F, -1, -1, "=", 82592, fBasePrice, False)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" _
            OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fTmpPrice = 0
            fTmpPrice += 12828
            fBasePrice = fTmpPrice
            winPMC.SetPriceModValue("Base Price", fTmpPrice)
            AddPricingHistory("Base Price", fTmpPrice, iUnit, _
                   -1.0F, -1, -1, "=", 82591, fBasePrice, False)
        End If
    End Sub

    ''' <summary>
    ''' Upper-tier prices for router R82587. The shallow pair sets 14423 (82586) and the deep pair
    ''' sets 14570 (82585), again 147 apart.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82597(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fBasePrice As Single
        Dim fTmpPrice As Single

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" _
            OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            fTmpPrice = 0
            fTmpPrice += 14423
            fBasePrice = fTmpPrice
            winPMC.SetPriceModValue("Base Price", fTmpPrice)
            AddPricingHistory("Base Price", fTmpPrice, iUnit, _
                   -1.0F, -1, -1, "=", 82586, fBasePrice, False)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" _
            OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fTmpPrice = 0
            fTmpPrice += 14570
            fBasePrice = fTmpPrice
            winPMC.SetPriceModValue("Base Price", fTmpPrice)
            AddPricingHistory("Base Price", fTmpPrice, iUnit, _
                   -1.0F, -1, -1, "=", 82585, fBasePrice, False)
        End If
    End Sub

    ''' <summary>
    ''' Fifth router. It applies the same 81.1875 and 81.5 cutoffs and sill cache and hands the
    ''' unchanged arguments to R82596 for the lower tier or R82598 for the upper tier.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82590(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bMatch As Boolean

        bMatch = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R82596(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' For a visible height, only one of R82596 and R82598 is reached. The upper test below
        ' repeats the complementary logic so that heights between the two cutoffs are split by the
        ' cached sill result.
        bMatch = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R82598(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

End Class
