' Picks a single "Base Price" for a window from its frame width, frame height, a custom
' all-PVC-sill condition and its base jamb depth answer, then writes that price into the window's
' price-mod container and into the pricing history. Control enters at
' GeneratePriceMods_PB7_R82086, which sorts the width into one of four bands and calls the
' matching band method. Each band method splits on frame height, using a cut-off that moves from
' 81.1875 to 81.5 when the sill condition holds, and calls one of two leaf methods. Each leaf sets
' the price for one of two pairs of jamb depth answers. The sill condition is looked up at most
' once per call of R82086: the CFNotSet_IsAllPVCSill flag guards the call, and CF_IsAllPVCSill
' caches the result.
Partial Public Class GeneratedScript_Pricing
    Inherits WeltaRia.PKLibrary.NonCS_Pricing

    ''' <summary>
    ''' Attribute: JitInPKCachingAttribute
    ''' </summary>


    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R82086(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        ' Width bands are tested only while the width field is visible: (0, 87.6875] goes to
        ' R82101, (87.6875, 104.1875] to R82102, (104.1875, 123.6875] to R82103 and (123.6875,
        ' 140] to R82104. The bands share no values, so at most one band method runs. A width of
        ' zero or less, a width above 140, or a hidden width adds no price here.
        If winProps.DV5_FrameWidthValue > 0 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then

            ' The upper edge is inclusive, so a width of exactly 87.6875 is priced in this band
            ' and not in the next one.
            If winProps.DV5_FrameWidthValue <= 87.6875 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then

                GeneratePriceMods_PB7_R82101(wsProps, winProps, gaProps, winPMC, iUnit)

            End If

        End If

        ' The lower edge is exclusive, to match the inclusive upper edge above. A width of 100
        ' passes both tests and reaches R82102, and so does exactly 104.1875.
        If winProps.DV5_FrameWidthValue > 87.6875 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then

            If winProps.DV5_FrameWidthValue <= 104.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then

                GeneratePriceMods_PB7_R82102(wsProps, winProps, gaProps, winPMC, iUnit)

            End If

        End If

        ' This band tests its upper bound in the outer If and its lower bound in the inner one,
        ' the reverse of the bands above. The result is still the half-open range (104.1875,
        ' 123.6875], so a width of 104.19 lands here.
        If winProps.DV5_FrameWidthValue <= 123.6875 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then

            If winProps.DV5_FrameWidthValue > 104.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then

                GeneratePriceMods_PB7_R82103(wsProps, winProps, gaProps, winPMC, iUnit)

            End If

        End If

        ' This is the last band and it ends at 140 inclusive. A width of 130 is priced by R82104,
        ' and a width of 140.5 gets no Base Price from this method.
        If winProps.DV5_FrameWidthValue <= 140 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then

            If winProps.DV5_FrameWidthValue > 123.6875 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then

                GeneratePriceMods_PB7_R82104(wsProps, winProps, gaProps, winPMC, iUnit)

            End If

        End If

    End Sub
    ''' <summary>
    ''' Attribute: JitInPKCachingAttribute
    ''' </summary>


    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R82101(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Band (0, 87.6875]. The low-height rule is (height <= 81.1875 without the all-PVC sill)
        ' or (height <= 81.5 with it), and the high-height rule is its mirror. For a visible
        ' height exactly one of R82136 or R82137 runs; for a hidden height neither runs.
        Dim bRuleMet As Boolean

        ' The height test comes first, and AndAlso short-circuits, so the custom condition is
        ' looked up only when the height could match.
        bRuleMet = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)

        If bRuleMet Then

            ' Lazy cache: CustomCondition is called only while CFNotSet_IsAllPVCSill is True. The
            ' result is stored and the flag is cleared, so the later sill checks in this method
            ' reuse the stored value instead of calling again.
            If winProps.CFNotSet_IsAllPVCSill Then
                ' The condition is looked up by name with a parameter built from this window's
                ' price-mod container and m_iPriceBookID; what it tests is decided inside
                ' CustomCondition.
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", _
                                                    New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))

                winProps.CFNotSet_IsAllPVCSill = False

            End If

            ' The first branch is for windows without the all-PVC sill. A sill window sets
            ' bRuleMet to False here, which lets the looser 81.5 branch below take over.
            bRuleMet = winProps.CF_IsAllPVCSill = False

        End If

        ' This fallback runs whenever the first branch failed, whether from the height, the
        ' visibility or the sill result.
        If Not bRuleMet Then

            ' 81.5 is the cut-off for sill windows. Example: a height of 81.25 with the sill
            ' condition True fails 81.1875 above, passes here, and is priced as low.
            bRuleMet = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)

            If bRuleMet Then

                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", _
                                                        New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))

                    winProps.CFNotSet_IsAllPVCSill = False

                End If

                ' For a non-sill window this resets bRuleMet to False even though the height
                ' passed. A non-sill window at 81.25 is therefore not priced as low.
                bRuleMet = winProps.CF_IsAllPVCSill

            End If
        End If

        If bRuleMet Then

            GeneratePriceMods_PB7_R82136(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        ' The same two-branch pattern with every comparison flipped, so this rule is the exact
        ' complement of the one above for visible heights. At 81.25, a sill window fails here
        ' (81.25 > 81.5 is false) and a non-sill window passes.
        bRuleMet = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)

        If bRuleMet Then

            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", _
                                                    New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))

                winProps.CFNotSet_IsAllPVCSill = False

            End If

            ' A non-sill window above 81.1875 is accepted at once. A sill window falls through to
            ' the stricter 81.5 test below.
            bRuleMet = winProps.CF_IsAllPVCSill = False

        End If

        If Not bRuleMet Then

            ' Example: a sill window at 81.75 passes this test and reaches R82137; a sill window
            ' at 81.4 does not, because it was already priced as low.
            bRuleMet = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)

            If bRuleMet Then

                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", _
                                                        New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))

                    winProps.CFNotSet_IsAllPVCSill = False

                End If

                bRuleMet = winProps.CF_IsAllPVCSill

            End If
        End If

        If bRuleMet Then

            GeneratePriceMods_PB7_R82137(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub
    ''' <summary>
    ''' Attribute: JitInPKCachingAttribute
    ''' </summary>


    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R82136(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Leaf for the narrowest band with a low height. Jamb depth 5 1/2" or 5 3/8" gives 7134,
        ' and 6 5/8" or 7 1/4" gives 7269. The two answer pairs share nothing, so at most one
        ' block runs; any other answer sets no price and writes no history.
        Dim dTotalAdditions As Single
        Dim dTotal As Single
        ' The doubled quote is the VB escape, so each answer text ends in an inch mark and must
        ' match the stored answer exactly, including that mark.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then

            ' The total is reset to 0 and then the constant is added, so it always equals the
            ' constant. dTotal mirrors it for the history entry, and Single holds these whole
            ' numbers exactly.
            dTotalAdditions = 0

            dTotalAdditions = dTotalAdditions + 7134

            dTotal = dTotalAdditions

            ' The price-mod value is written first, then a history entry with the same value, the
            ' unit number, "=" and 82053. The other block passes 82112, so entries from the two
            ' blocks can be told apart.
            winPMC.SetPriceModValue("Base Price", dTotalAdditions)
            AddPricingHistory("Base Price", dTotalAdditions, iUnit, -1, SubUnitTypes.NotSpecified, -1, _
                            "=", 82053, dTotal, False)

        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            dTotalAdditions = 0

            dTotalAdditions = dTotalAdditions + 7269

            dTotal = dTotalAdditions

            winPMC.SetPriceModValue("Base Price", dTotalAdditions)
            AddPricingHistory("Base Price", dTotalAdditions, iUnit, -1, SubUnitTypes.NotSpecified, -1, _
                            "=", 82112, dTotal, False)

        End If

    End Sub
    ''' <summary>
    ''' Attribute: JitInPKCachingAttribute
    ''' </summary>


    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R82137(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Narrowest band, high height. Example: width 80, height 84, no all-PVC sill and jamb
        ' depth 7 1/4" give 11027; jamb depth 5 3/8" would give 10893.
        Dim dTotalAdditions As Single
        Dim dTotal As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then

            dTotalAdditions = 0

            dTotalAdditions = dTotalAdditions + 10893

            dTotal = dTotalAdditions

            ' The history entry passes 82121 here and 82120 in the second block; the value passed
            ' equals the price just set.
            winPMC.SetPriceModValue("Base Price", dTotalAdditions)
            AddPricingHistory("Base Price", dTotalAdditions, iUnit, -1, SubUnitTypes.NotSpecified, -1, _
                            "=", 82121, dTotal, False)

        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            dTotalAdditions = 0

            dTotalAdditions = dTotalAdditions + 11027

            dTotal = dTotalAdditions

            winPMC.SetPriceModValue("Base Price", dTotalAdditions)
            AddPricingHistory("Base Price", dTotalAdditions, iUnit, -1, SubUnitTypes.NotSpecified, -1, _
                            "=", 82120, dTotal, False)

        End If

    End Sub
    ''' <summary>
    ''' Attribute: JitInPKCachingAttribute
    ''' </summary>


    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R82102(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Band (87.6875, 104.1875]. The height and sill rules match R82101 exactly; only the
        ' leaves differ: R82138 for low heights and R82139 for high ones.
        Dim bRuleMet As Boolean

        bRuleMet = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)

        If bRuleMet Then

            ' The sill result is cached on winProps, so the four checks in this method make at
            ' most one CustomCondition call between them.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", _
                                                    New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))

                winProps.CFNotSet_IsAllPVCSill = False

            End If

            bRuleMet = winProps.CF_IsAllPVCSill = False

        End If

        If Not bRuleMet Then

            ' Example: a sill window at exactly 81.5 passes here, since the comparison is
            ' inclusive, and is priced by R82138.
            bRuleMet = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)

            If bRuleMet Then

                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", _
                                                        New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))

                    winProps.CFNotSet_IsAllPVCSill = False

                End If

                bRuleMet = winProps.CF_IsAllPVCSill

            End If
        End If

        If bRuleMet Then

            GeneratePriceMods_PB7_R82138(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        ' The complementary high-height rule. A non-sill window at 81.2 passes at once, while a
        ' sill window needs more than 81.5.
        bRuleMet = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)

        If bRuleMet Then

            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", _
                                                    New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))

                winProps.CFNotSet_IsAllPVCSill = False

            End If

            bRuleMet = winProps.CF_IsAllPVCSill = False

        End If

        If Not bRuleMet Then

            bRuleMet = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)

            If bRuleMet Then

                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", _
                                                        New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))

                    winProps.CFNotSet_IsAllPVCSill = False

                End If

                bRuleMet = winProps.CF_IsAllPVCSill

            End If
        End If

        ' A visible height meets exactly one of the two rules, so R82138 and R82139 never both run
        ' for the same window.
        If bRuleMet Then

            GeneratePriceMods_PB7_R82139(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub
    ''' <summary>
    ''' Attribute: JitInPKCachingAttribute
    ''' </summary>


    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R82138(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Second band, low height: 7676 for 5 1/2" or 5 3/8", and 7823 for 6 5/8" or 7 1/4". An
        ' unmatched answer leaves Base Price unset by this method.
        Dim dTotalAdditions As Single
        Dim dTotal As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then

            dTotalAdditions = 0

            dTotalAdditions = dTotalAdditions + 7676

            dTotal = dTotalAdditions

            ' The history number is 82129 here and 82128 in the second block.
            winPMC.SetPriceModValue("Base Price", dTotalAdditions)
            AddPricingHistory("Base Price", dTotalAdditions, iUnit, -1, SubUnitTypes.NotSpecified, -1, _
                            "=", 82129, dTotal, False)

        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            dTotalAdditions = 0

            dTotalAdditions = dTotalAdditions + 7823

            dTotal = dTotalAdditions

            winPMC.SetPriceModValue("Base Price", dTotalAdditions)
            AddPricingHistory("Base Price", dTotalAdditions, iUnit, -1, SubUnitTypes.NotSpecified, -1, _
                            "=", 82128, dTotal, False)

        End If

    End Sub
    ''' <summary>
    ''' Attribute: JitInPKCachingAttribute
    ''' </summary>


    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R82139(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Second band, high height: 12199 for 5 1/2" or 5 3/8", and 12346 for 6 5/8" or 7 1/4".
        ' Example: width 95, height 90 and jamb 5 1/2" give 12199.
        Dim dTotalAdditions As Single
        Dim dTotal As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then

            dTotalAdditions = 0

            dTotalAdditions = dTotalAdditions + 12199

            dTotal = dTotalAdditions

            ' The history entries use 82099 here and 82113 in the second block.
            winPMC.SetPriceModValue("Base Price", dTotalAdditions)
            AddPricingHistory("Base Price", dTotalAdditions, iUnit, -1, SubUnitTypes.NotSpecified, -1, _
                            "=", 82099, dTotal, False)

        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            dTotalAdditions = 0

            dTotalAdditions = dTotalAdditions + 12346

            dTotal = dTotalAdditions

            winPMC.SetPriceModValue("Base Price", dTotalAdditions)
            AddPricingHistory("Base Price", dTotalAdditions, iUnit, -1, SubUnitTypes.NotSpecified, -1, _
                            "=", 82113, dTotal, False)

        End If

    End Sub
    ''' <summary>
    ''' Attribute: JitInPKCachingAttribute
    ''' </summary>


    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R82103(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Band (104.1875, 123.6875]. It uses the same height and sill split as the other band
        ' methods and hands off to R82140 for low heights and R82141 for high ones.
        Dim bRuleMet As Boolean

        bRuleMet = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)

        If bRuleMet Then

            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", _
                                                    New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))

                winProps.CFNotSet_IsAllPVCSill = False

            End If

            bRuleMet = winProps.CF_IsAllPVCSill = False

        End If

        If Not bRuleMet Then

            ' Example: width 110, height 81.3 and a sill window pass here and reach R82140; the
            ' same window without the sill fails this test.
            bRuleMet = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)

            If bRuleMet Then

                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", _
                                                        New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))

                    winProps.CFNotSet_IsAllPVCSill = False

                End If

                bRuleMet = winProps.CF_IsAllPVCSill

            End If
        End If

        If bRuleMet Then

            GeneratePriceMods_PB7_R82140(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        ' The mirror rule. A width-110 window at height 81.3 without the sill passes here and is
        ' priced by R82141.
        bRuleMet = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)

        If bRuleMet Then

            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", _
                                                    New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))

                winProps.CFNotSet_IsAllPVCSill = False

            End If

            bRuleMet = winProps.CF_IsAllPVCSill = False

        End If

        If Not bRuleMet Then

            ' Only sill windows reach this test with a height above 81.1875, because non-sill
            ' windows were accepted already; the test needs more than 81.5.
            bRuleMet = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)

            If bRuleMet Then

                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", _
                                                        New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))

                    winProps.CFNotSet_IsAllPVCSill = False

                End If

                bRuleMet = winProps.CF_IsAllPVCSill

            End If
        End If

        If bRuleMet Then

            GeneratePriceMods_PB7_R82141(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub
    ''' <summary>
    ''' Attribute: JitInPKCachingAttribute
    ''' </summary>


    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R82140(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Third band, low height: 8901 for 5 1/2" or 5 3/8", and 9048 for 6 5/8" or 7 1/4".
        Dim dTotalAdditions As Single
        Dim dTotal As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then

            dTotalAdditions = 0

            dTotalAdditions = dTotalAdditions + 8901

            dTotal = dTotalAdditions

            ' The history numbers are 82133 here and 82132 in the second block.
            winPMC.SetPriceModValue("Base Price", dTotalAdditions)
            AddPricingHistory("Base Price", dTotalAdditions, iUnit, -1, SubUnitTypes.NotSpecified, -1, _
                            "=", 82133, dTotal, False)

        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            dTotalAdditions = 0

            dTotalAdditions = dTotalAdditions + 9048

            dTotal = dTotalAdditions

            winPMC.SetPriceModValue("Base Price", dTotalAdditions)
            AddPricingHistory("Base Price", dTotalAdditions, iUnit, -1, SubUnitTypes.NotSpecified, -1, _
                            "=", 82132, dTotal, False)

        End If

    End Sub
    ''' <summary>
    ''' Attribute: JitInPKCachingAttribute
    ''' </summary>


    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R82141(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Third band, high height: 15641 for 5 1/2" or 5 3/8", and 15815 for 6 5/8" or 7 1/4".
        ' R82143 sets the same two prices but records different history numbers.
        Dim dTotalAdditions As Single
        Dim dTotal As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then

            dTotalAdditions = 0

            dTotalAdditions = dTotalAdditions + 15641

            dTotal = dTotalAdditions

            ' The history entry passes 82097 here and 82114 in the second block.
            winPMC.SetPriceModValue("Base Price", dTotalAdditions)
            AddPricingHistory("Base Price", dTotalAdditions, iUnit, -1, SubUnitTypes.NotSpecified, -1, _
                            "=", 82097, dTotal, False)

        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            dTotalAdditions = 0

            dTotalAdditions = dTotalAdditions + 15815

            dTotal = dTotalAdditions

            winPMC.SetPriceModValue("Base Price", dTotalAdditions)
            AddPricingHistory("Base Price", dTotalAdditions, iUnit, -1, SubUnitTypes.NotSpecified, -1, _
                            "=", 82114, dTotal, False)

        End If

    End Sub
    ''' <summary>
    ''' Attribute: JitInPKCachingAttribute
    ''' </summary>


    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R82104(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Band (123.6875, 140]. It applies the same height and sill rules and hands off to R82142
        ' for low heights and R82143 for high ones.
        Dim bRuleMet As Boolean

        bRuleMet = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)

        If bRuleMet Then

            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", _
                                                    New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))

                winProps.CFNotSet_IsAllPVCSill = False

            End If

            bRuleMet = winProps.CF_IsAllPVCSill = False

        End If

        If Not bRuleMet Then

            bRuleMet = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)

            If bRuleMet Then

                ' Reached only after the 81.1875 branch failed. If that branch already fetched the
                ' sill result, the flag is now False and the stored value is reused.
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", _
                                                        New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))

                    winProps.CFNotSet_IsAllPVCSill = False

                End If

                bRuleMet = winProps.CF_IsAllPVCSill

            End If
        End If

        If bRuleMet Then

            GeneratePriceMods_PB7_R82142(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        ' Example: width 130, height 82 and no sill pass here at once; with the sill, 82 > 81.5
        ' also passes.
        bRuleMet = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)

        If bRuleMet Then

            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", _
                                                    New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))

                winProps.CFNotSet_IsAllPVCSill = False

            End If

            bRuleMet = winProps.CF_IsAllPVCSill = False

        End If

        If Not bRuleMet Then

            bRuleMet = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)

            If bRuleMet Then

                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", _
                                                        New WeltaRia.PKLibrary.NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))

                    winProps.CFNotSet_IsAllPVCSill = False

                End If

                bRuleMet = winProps.CF_IsAllPVCSill

            End If
        End If

        ' As in the other band methods, this rule and the one above are mutually exclusive for
        ' visible heights.
        If bRuleMet Then

            GeneratePriceMods_PB7_R82143(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub
    ''' <summary>
    ''' Attribute: JitInPKCachingAttribute
    ''' </summary>


    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R82142(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Widest band, low height: 9854 for 5 1/2" or 5 3/8", and 10028 for 6 5/8" or 7 1/4".
        ' Example: width 135, height 80 and jamb 6 5/8" give 10028.
        Dim dTotalAdditions As Single
        Dim dTotal As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then

            dTotalAdditions = 0

            dTotalAdditions = dTotalAdditions + 9854

            dTotal = dTotalAdditions

            ' The history numbers are 82135 here and 82134 in the second block.
            winPMC.SetPriceModValue("Base Price", dTotalAdditions)
            AddPricingHistory("Base Price", dTotalAdditions, iUnit, -1, SubUnitTypes.NotSpecified, -1, _
                            "=", 82135, dTotal, False)

        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            dTotalAdditions = 0

            dTotalAdditions = dTotalAdditions + 10028

            dTotal = dTotalAdditions

            winPMC.SetPriceModValue("Base Price", dTotalAdditions)
            AddPricingHistory("Base Price", dTotalAdditions, iUnit, -1, SubUnitTypes.NotSpecified, -1, _
                            "=", 82134, dTotal, False)

        End If

    End Sub
    ''' <summary>
    ''' Attribute: JitInPKCachingAttribute
    ''' </summary>


    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R82143(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Widest band, high height. It sets the same prices as R82141, 15641 and 15815, so the
        ' third and fourth bands cost the same above the height cut-off.
        Dim dTotalAdditions As Single
        Dim dTotal As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then

            dTotalAdditions = 0

            dTotalAdditions = dTotalAdditions + 15641

            dTotal = dTotalAdditions

            ' The history entries use 82100 here and 82115 in the second block, which tells them
            ' apart from R82141's entries with the same prices.
            winPMC.SetPriceModValue("Base Price", dTotalAdditions)
            AddPricingHistory("Base Price", dTotalAdditions, iUnit, -1, SubUnitTypes.NotSpecified, -1, _
                            "=", 82100, dTotal, False)

        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            dTotalAdditions = 0

            dTotalAdditions = dTotalAdditions + 15815

            dTotal = dTotalAdditions

            winPMC.SetPriceModValue("Base Price", dTotalAdditions)
            AddPricingHistory("Base Price", dTotalAdditions, iUnit, -1, SubUnitTypes.NotSpecified, -1, _
                            "=", 82115, dTotal, False)

        End If

    End Sub

End Class
