' Prices a window by walking a tree of rule methods that all take the same five arguments and pass
' them down unchanged, until a leaf writes the "Base Price" entry of winPMC and logs it through
' AddPricingHistory. Branch methods pick their children by series ID, product type, frame width
' band and frame height band. Leaves pick a figure from the base jamb depth answer. Every height
' split reads one flag on winProps, CF_IsAllPVCSill, which is filled lazily through
' CustomCondition and marked done by clearing CFNotSet_IsAllPVCSill, so later splits reuse the
' stored answer instead of calling CustomCondition again.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Code that goes into the PKCaching Cache file"
    ''' <summary>
    ''' Splits on frame height and calls R82297 for the lower band or R82311 for the upper band. The
    ''' boundary depends on the sill: 81.1875 when CF_IsAllPVCSill is False and 81.5 when it is
    ''' True. The two tests below cannot both pass, and if the height field is not visible neither
    ''' passes, so no price is set.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R81977(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The lower band is true when the height is at most 81.1875 without an all-PVC sill, or at
        ' most 81.5 with one. For example, a height of 81.25 falls in the lower band only with an
        ' all-PVC sill.
        Dim bCondition As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            ' The custom condition is evaluated only the first time a height test passes for this
            ' window. Clearing the NotSet flag makes every later check, here and in the other
            ' split methods, reuse the cached result.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Inside 81.1875 the lower band applies directly unless the sill is all PVC. In that
            ' case bCondition turns False and the looser 81.5 test below decides.
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            ' A height of at most 81.1875 with an all-PVC sill lands here too and passes, because
            ' 81.5 is the larger limit.
            bCondition = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R82297(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The upper band mirrors the lower one. With a height of 81.25 and an all-PVC sill, this
        ' test gives Not True = False, the 81.5 test below also fails, and R82311 is skipped.
        bCondition = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            ' Above 81.5 every height is in the upper band whatever the sill, because this test
            ' sees True for an all-PVC sill and the test above already covered the rest.
            bCondition = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R82311(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for the lower height band of this width range. It sets Base Price to 11745 for a 5 3/8"
    ''' or 5 1/2" base jamb depth, or to 11919 for 6 5/8" or 7 1/4". Any other answer, including an
    ''' empty one, leaves Base Price as it was.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82297(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The answers are matched as exact strings, and the inch mark is part of each literal, so
        ' the text must match the stored answer exactly.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim dRunningPriceModValue_81971 As Single = 0
            ' Starting at 0 and adding the constant makes the running value equal the constant.
            ' Here it is 11745.
            dRunningPriceModValue_81971 += 11745
            Dim temp_running_81971 As Single = dRunningPriceModValue_81971
            ' SetPriceModValue replaces the entry rather than adding to it, so whatever Base Price
            ' held before is discarded.
            winPMC.SetPriceModValue("Base Price", dRunningPriceModValue_81971)
            ' The history entry records the new value with the "=" operator and the same number as
            ' the variable suffix, and the temp copy passes that value again as the last argument.
            AddPricingHistory("Base Price", dRunningPriceModValue_81971, iUnit, , , , "=", 81971, temp_running_81971)
        End If
        ' The deeper jamb pair costs 174 more than the shallower pair: 11919 - 11745 = 174. Every
        ' leaf in this file keeps the same 174 step.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim dRunningPriceModValue_82336 As Single = 0
            dRunningPriceModValue_82336 += 11919
            Dim temp_running_82336 As Single = dRunningPriceModValue_82336
            winPMC.SetPriceModValue("Base Price", dRunningPriceModValue_82336)
            AddPricingHistory("Base Price", dRunningPriceModValue_82336, iUnit, , , , "=", 82336, temp_running_82336)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for the upper height band. It sets 13644 for the shallower jamb pair and 13818 for the
    ''' deeper pair, with history logged the same way as the other leaves.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82311(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim dRunningPriceModValue_82285 As Single = 0
            dRunningPriceModValue_82285 += 13644
            Dim temp_running_82285 As Single = dRunningPriceModValue_82285
            winPMC.SetPriceModValue("Base Price", dRunningPriceModValue_82285)
            AddPricingHistory("Base Price", dRunningPriceModValue_82285, iUnit, , , , "=", 82285, temp_running_82285)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim dRunningPriceModValue_82337 As Single = 0
            dRunningPriceModValue_82337 += 13818
            Dim temp_running_82337 As Single = dRunningPriceModValue_82337
            winPMC.SetPriceModValue("Base Price", dRunningPriceModValue_82337)
            AddPricingHistory("Base Price", dRunningPriceModValue_82337, iUnit, , , , "=", 82337, temp_running_82337)
        End If
    End Sub

    ''' <summary>
    ''' Splits on frame width. A width in (0, 116.1875] goes to R81962 and a width in (116.1875,
    ''' 138.1875] goes to R81963. A width of zero or less, above 138.1875, or with the width field
    ''' hidden gets no price here.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R81950(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV5_FrameWidthValue > 0 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            ' Both bounds are inclusive at the top, so a width of exactly 116.1875 takes the
            ' narrower branch and the test below rejects it.
            If winProps.DV5_FrameWidthValue <= 116.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
                GeneratePriceMods_PB7_R81962(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        If winProps.DV5_FrameWidthValue > 116.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            If winProps.DV5_FrameWidthValue <= 138.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
                GeneratePriceMods_PB7_R81963(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same sill-dependent height split as R81977, applied to the narrower width range. It calls
    ''' R82298 for the lower band and R82312 for the upper band, and it shares the cached
    ''' CF_IsAllPVCSill flag.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R81962(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bCondition As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R82298(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The order matters only for the cache: whichever test first needs the sill flag triggers
        ' CustomCondition, and the rest read the stored value.
        bCondition = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R82312(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Lower-height leaf for widths up to 116.1875. It sets 12591 for the 5 3/8" or 5 1/2" jamb and
    ''' 12765 for the 6 5/8" or 7 1/4" jamb.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82298(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim dRunningPriceModValue_81947 As Single = 0
            dRunningPriceModValue_81947 += 12591
            Dim temp_running_81947 As Single = dRunningPriceModValue_81947
            winPMC.SetPriceModValue("Base Price", dRunningPriceModValue_81947)
            AddPricingHistory("Base Price", dRunningPriceModValue_81947, iUnit, , , , "=", 81947, temp_running_81947)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim dRunningPriceModValue_82338 As Single = 0
            dRunningPriceModValue_82338 += 12765
            Dim temp_running_82338 As Single = dRunningPriceModValue_82338
            winPMC.SetPriceModValue("Base Price", dRunningPriceModValue_82338)
            AddPricingHistory("Base Price", dRunningPriceModValue_82338, iUnit, , , , "=", 82338, temp_running_82338)
        End If
    End Sub

    ''' <summary>
    ''' Upper-height leaf for widths up to 116.1875. It sets 18520 for the shallower jamb pair and
    ''' 18694 for the deeper pair.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82312(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim dRunningPriceModValue_82284 As Single = 0
            dRunningPriceModValue_82284 += 18520
            Dim temp_running_82284 As Single = dRunningPriceModValue_82284
            winPMC.SetPriceModValue("Base Price", dRunningPriceModValue_82284)
            AddPricingHistory("Base Price", dRunningPriceModValue_82284, iUnit, , , , "=", 82284, temp_running_82284)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim dRunningPriceModValue_82339 As Single = 0
            dRunningPriceModValue_82339 += 18694
            Dim temp_running_82339 As Single = dRunningPriceModValue_82339
            winPMC.SetPriceModValue("Base Price", dRunningPriceModValue_82339)
            AddPricingHistory("Base Price", dRunningPriceModValue_82339, iUnit, , , , "=", 82339, temp_running_82339)
        End If
    End Sub

    ''' <summary>
    ''' Height split for widths in (116.1875, 138.1875]. It calls R82299 for the lower band and
    ''' R82313 for the upper band, using the same 81.1875 and 81.5 rule.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R81963(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bCondition As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R82299(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        bCondition = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R82313(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Lower-height leaf for the wider range. It sets 13130 or 13304 depending on the jamb depth
    ''' pair.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82299(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim dRunningPriceModValue_81961 As Single = 0
            dRunningPriceModValue_81961 += 13130
            Dim temp_running_81961 As Single = dRunningPriceModValue_81961
            winPMC.SetPriceModValue("Base Price", dRunningPriceModValue_81961)
            AddPricingHistory("Base Price", dRunningPriceModValue_81961, iUnit, , , , "=", 81961, temp_running_81961)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim dRunningPriceModValue_82340 As Single = 0
            dRunningPriceModValue_82340 += 13304
            Dim temp_running_82340 As Single = dRunningPriceModValue_82340
            winPMC.SetPriceModValue("Base Price", dRunningPriceModValue_82340)
            AddPricingHistory("Base Price", dRunningPriceModValue_82340, iUnit, , , , "=", 82340, temp_running_82340)
        End If
    End Sub

    ''' <summary>
    ''' Upper-height leaf for the wider range. It sets 15555 or 15729 depending on the jamb depth
    ''' pair.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82313(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim dRunningPriceModValue_82283 As Single = 0
            dRunningPriceModValue_82283 += 15555
            Dim temp_running_82283 As Single = dRunningPriceModValue_82283
            winPMC.SetPriceModValue("Base Price", dRunningPriceModValue_82283)
            AddPricingHistory("Base Price", dRunningPriceModValue_82283, iUnit, , , , "=", 82283, temp_running_82283)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim dRunningPriceModValue_82341 As Single = 0
            dRunningPriceModValue_82341 += 15729
            Dim temp_running_82341 As Single = dRunningPriceModValue_82341
            winPMC.SetPriceModValue("Base Price", dRunningPriceModValue_82341)
            AddPricingHistory("Base Price", dRunningPriceModValue_82341, iUnit, , , , "=", 82341, temp_running_82341)
        End If
    End Sub

    ''' <summary>
    ''' Entry of the second branch. Only a window whose iSeriesID equals 5 continues, and any other
    ''' series leaves winPMC untouched.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R79472(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.iSeriesID = 5 Then
            GeneratePriceMods_PB7_R79473(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Dispatches on product type first, so Base Price is already set by the matching subtree
    ''' before the glass adjustment reads it. It then resets the Low E Argon Glass entry and, for a
    ''' visible Low-E/Argon answer, subtracts that entry from Base Price.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R79473(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The three product-type tests are independent Ifs, but iPType can equal only one of these
        ' values, so at most one subtree runs.
        If winProps.iPType = ProductTypes.DoubleHung Then
            GeneratePriceMods_PB7_R79474(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.iPType = ProductTypes.Picture Then
            GeneratePriceMods_PB7_R79504(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.iPType = ProductTypes.Directset Then
            GeneratePriceMods_PB7_R79509(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The block always runs and writes 0 to Low E Argon Glass. Any earlier value of that entry
        ' is replaced before the subtraction below reads it.
        If True Then
            Dim dRunningPriceModValue_79734 As Single = 0
            Dim temp_running_79734 As Single = dRunningPriceModValue_79734
            winPMC.SetPriceModValue("Low E Argon Glass", dRunningPriceModValue_79734)
            AddPricingHistory("Low E Argon Glass", dRunningPriceModValue_79734, iUnit, , , , "=", 79734, temp_running_79734)
        End If
        ' The deduction runs only when the glass type question is visible and answered exactly
        ' "Low-E/Argon".
        If winProps.QV36_Glass_GlassTypeAnswer = "Low-E/Argon" AndAlso IsVisible(winProps.Q36_Glass_GlassType) Then
            ' The entry read back here is the 0 just written, so the subtraction leaves Base Price
            ' unchanged in value. For example, 13130 - 0 = 13130, and a history line is still
            ' recorded.
            Dim dRunningPriceModValue_LowE As Single = winPMC.GetPriceModValue("Low E Argon Glass")
            ' The temp copy keeps the subtracted amount, not the new base, and it is logged with
            ' the "-" operator beside the resulting Base Price.
            Dim temp_running_79577 As Single = dRunningPriceModValue_LowE
            dRunningPriceModValue_LowE = winPMC.GetPriceModValue("Base Price") - dRunningPriceModValue_LowE
            winPMC.SetPriceModValue("Base Price", dRunningPriceModValue_LowE)
            AddPricingHistory("Base Price", dRunningPriceModValue_LowE, iUnit, , , , "-", 79577, temp_running_79577)
        End If
    End Sub

    ''' <summary>
    ''' Double-hung width bands: (0, 59.375] goes to R79475, (59.375, 70.375] to R79483, (70.375,
    ''' 83.375] to R79486 and (83.375, 94.25] to R79489. The bands touch without overlapping, so one
    ''' width reaches at most one band, and a hidden width or one above 94.25 reaches none.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R79474(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV5_FrameWidthValue > 0 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            If winProps.DV5_FrameWidthValue <= 59.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
                GeneratePriceMods_PB7_R79475(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        ' The outer test checks the upper limit and the inner one the lower limit, the reverse of
        ' the first band. The result is the same half-open interval, and the > 59.375 test alone
        ' already excludes zero and negative widths.
        If winProps.DV5_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            If winProps.DV5_FrameWidthValue > 59.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
                GeneratePriceMods_PB7_R79483(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        If winProps.DV5_FrameWidthValue <= 83.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            If winProps.DV5_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
                GeneratePriceMods_PB7_R79486(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        ' Each upper bound is inclusive. A width of exactly 83.375 goes to R79486, and 83.5 goes
        ' to R79489.
        If winProps.DV5_FrameWidthValue > 83.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            If winProps.DV5_FrameWidthValue <= 94.25 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
                GeneratePriceMods_PB7_R79489(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Height split for double-hung windows no wider than 59.375. It applies the same 81.1875 and
    ''' 81.5 sill rule as the other splits, calling R79476 for the lower band and R79480 for the
    ''' upper band, and it reuses any CF_IsAllPVCSill value already cached on winProps.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R79475(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bCondition As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R79476(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' As in every split here, a height between 81.1875 and 81.5 with an all-PVC sill fails
        ' this block and is priced by the lower branch above.
        bCondition = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R79480(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

#End Region


End Class
