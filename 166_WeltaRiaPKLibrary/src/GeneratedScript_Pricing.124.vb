' Chooses and records a window's base price from its frame height, whether its frame-height field
' is visible, its all-PVC-sill custom condition and its jamb depth answer. Each router method
' splits windows at a height of 81.1875, raised to 81.5 when the all-PVC-sill condition holds, and
' passes the same five arguments to one of two pricing methods. Each pricing method writes a fixed
' Base Price into the window's PriceModContainer and logs a matching pricing-history entry. The
' sill condition is cached on the WindowInfo_PB7 object behind a not-set flag, so it is computed
' once and later checks in any router read the stored result.
Partial Public Class GeneratedScript_Pricing
    Inherits WeltaRia.PKLibrary.NonCS_Pricing

    ''' <summary>
    ''' Routes a window to R79708 or R79709 by frame height, and a window whose frame-height field
    ''' is not visible reaches neither. The first pair of tests accepts height &lt;= 81.1875 without
    ''' an all-PVC sill and height &lt;= 81.5 with one. The second pair is its exact complement, so
    ''' a visible window reaches exactly one pricing method.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64397(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'Price Mod Page 
        Dim bApply As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        ' AndAlso short-circuits, so IsVisible is called only when the height test passes, and the
        ' sill condition is evaluated only when both pass.
        If bApply Then
            ' The sill condition is filled in lazily: the first check that needs it calls
            ' CustomCondition and clears the not-set flag, and later checks here and in the other
            ' routers read the cached CF_IsAllPVCSill.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Under 81.1875 the lower limit applies only to windows without an all-PVC sill, so
            ' for an all-PVC sill bApply turns false here, leaving the 81.5 test below to decide.
            bApply = Not winProps.CF_IsAllPVCSill
        End If
        ' This second chance uses the wider 81.5 limit and keeps only all-PVC-sill windows.
        ' Example: height 81.3 with an all-PVC sill fails the first test because 81.3 > 81.1875
        ' but passes here, so R79708 runs; the same height without that sill fails both tests and
        ' falls to the upper branch.
        If Not bApply Then
            bApply = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bApply Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        If bApply Then
            GeneratePriceMods_PB7_R79708(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' The upper branch mirrors the lower one with strict greater-than tests, so a height of
        ' exactly 81.1875 without the sill, or exactly 81.5 with it, stays in the lower branch.
        ' bApply is recomputed from scratch so the lower branch's result does not carry over.
        bApply = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bApply Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' An all-PVC-sill window above 81.1875 is rejected here and must also clear 81.5
            ' below; at 81.3 it fails both, which matches its selection by the lower branch.
            bApply = Not winProps.CF_IsAllPVCSill
        End If
        If Not bApply Then
            bApply = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bApply Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        If bApply Then
            GeneratePriceMods_PB7_R79709(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Sets the Base Price from the jamb depth answer. wsProps and gaProps are not read, and iUnit
    ''' is only passed on to the history entry. Answers of 5 3/8 or 5 1/2 inches give 4214, answers
    ''' of 6 5/8 or 7 1/4 inches give 4314, and any other answer leaves the container untouched and
    ''' adds no history.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R79708(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dModdedValue As Single
        Dim dBasePrice As Single

        'Price Mod Page - Base Price
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            ' Each literal ends in a doubled quote, which VB reads as one inch mark inside the
            ' string, so the answer must match that exact text, inch mark and spacing included.
            dBasePrice = 0

            ' Starting from zero and adding one constant makes the stored price equal that
            ' constant, 4214 in this branch.
            dBasePrice += 4214

            'Base Price: Base Price
            dModdedValue = dBasePrice
            ' dModdedValue equals dBasePrice because no modifier is applied. Both are logged with
            ' the = operator, the unit index and a number that differs in each branch, so the two
            ' branches leave distinguishable history entries.
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            'Pricing History: Base Price
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 63379, dModdedValue, False)
        End If
        ' These answers are disjoint from the ones above, so at most one branch runs per call.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            dBasePrice = 0

            ' The deeper jamb costs 100 more in this table: 4314 against 4214.
            dBasePrice += 4314

            'Base Price: Base Price
            dModdedValue = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            'Pricing History: Base Price
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 65782, dModdedValue, False)
        End If

    End Sub

    ''' <summary>
    ''' Same jamb-depth lookup as R79708 for the taller height range: 6000 for 5 3/8 or 5 1/2
    ''' inches, and 6135 for 6 5/8 or 7 1/4 inches.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R79709(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dModdedValue As Single
        Dim dBasePrice As Single

        'Price Mod Page - Base Price
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            dBasePrice = 0

            ' The price is only this constant, with no scaling by height, unit or grille
            ' properties.
            dBasePrice += 6000

            'Base Price: Base Price
            dModdedValue = dBasePrice
            ' Only a matched branch reaches SetPriceModValue, so a window with an unlisted depth
            ' keeps whatever Base Price the container already held.
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            'Pricing History: Base Price
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 65783, dModdedValue, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            dBasePrice = 0

            dBasePrice += 6135

            'Base Price: Base Price
            dModdedValue = dBasePrice
            ' The history number logged here differs from the one in the shallower branch, so the
            ' entry records which depth was priced.
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            'Pricing History: Base Price
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 64398, dModdedValue, False)
        End If

    End Sub

    ''' <summary>
    ''' Uses the same height and sill routing as R64397 but sends the lower range to R79710 and the
    ''' upper range to R79711. Because CF_IsAllPVCSill is cached on winProps, a window that already
    ''' went through another router reuses that answer here without a new CustomCondition call.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64400(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'Price Mod Page 
        Dim bApply As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bApply Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' This reads the cached value whether it was set just above or by an earlier router.
            bApply = Not winProps.CF_IsAllPVCSill
        End If
        If Not bApply Then
            ' Example: a height of exactly 81.5 with an all-PVC sill passes here and goes to
            ' R79710; without that sill it fails here and is picked up below, since 81.5 >
            ' 81.1875.
            bApply = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bApply Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        If bApply Then
            GeneratePriceMods_PB7_R79710(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' The strict > keeps the two ranges from overlapping, so R79711 never runs for a window
        ' that R79710 priced in the same call.
        bApply = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bApply Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bApply = Not winProps.CF_IsAllPVCSill
        End If
        If Not bApply Then
            bApply = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bApply Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        If bApply Then
            GeneratePriceMods_PB7_R79711(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Base Price lookup for the lower range of R64400: 4447 for the shallower jamb answers and
    ''' 4567 for the deeper ones, a gap of 120.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R79710(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dModdedValue As Single
        Dim dBasePrice As Single

        'Price Mod Page - Base Price
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            dBasePrice = 0

            dBasePrice += 4447

            'Base Price: Base Price
            dModdedValue = dBasePrice
            ' Setting the key "Base Price" is what the container receives; dModdedValue is used
            ' only for the history entry.
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            'Pricing History: Base Price
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 64399, dModdedValue, False)
        End If
        ' The deeper answers are checked after the shallower ones, but since the texts differ only
        ' one branch can match.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            dBasePrice = 0

            dBasePrice += 4567

            'Base Price: Base Price
            dModdedValue = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            'Pricing History: Base Price
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 64401, dModdedValue, False)
        End If

    End Sub

    ''' <summary>
    ''' Base Price lookup for the upper range of R64400: 5456 for 5 3/8 or 5 1/2 inches and 5591 for
    ''' 6 5/8 or 7 1/4 inches.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R79711(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dModdedValue As Single
        Dim dBasePrice As Single

        'Price Mod Page - Base Price
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            dBasePrice = 0

            ' Starting from 0, this leaves dBasePrice at exactly 5456.
            dBasePrice += 5456

            'Base Price: Base Price
            dModdedValue = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            'Pricing History: Base Price
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 64920, dModdedValue, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            dBasePrice = 0

            dBasePrice += 5591

            'Base Price: Base Price
            dModdedValue = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            'Pricing History: Base Price
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 64921, dModdedValue, False)
        End If

    End Sub

    ''' <summary>
    ''' Same routing as the routers above, sending the lower range to R79712 and the upper range to
    ''' R79713. If the frame-height field is not visible, no pricing method runs and CustomCondition
    ''' is not called on this path.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64404(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'Price Mod Page 
        Dim bApply As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bApply Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' A true sill condition excludes the window from the 81.1875 limit so that the 81.5
            ' limit below applies to it.
            bApply = Not winProps.CF_IsAllPVCSill
        End If
        If Not bApply Then
            bApply = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bApply Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        If bApply Then
            GeneratePriceMods_PB7_R79712(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Example: height 82 passes both upper thresholds, so R79713 runs whatever the sill
        ' condition, while height 81 goes to R79712 in either case.
        bApply = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bApply Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bApply = Not winProps.CF_IsAllPVCSill
        End If
        If Not bApply Then
            bApply = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bApply Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        If bApply Then
            GeneratePriceMods_PB7_R79713(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Base Price lookup for the lower range of R64404: 5018 or 5152 by jamb depth.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R79712(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dModdedValue As Single
        Dim dBasePrice As Single

        'Price Mod Page - Base Price
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            dBasePrice = 0

            dBasePrice += 5018

            'Base Price: Base Price
            dModdedValue = dBasePrice
            ' The value is stored as a Single, which holds these whole-number prices exactly.
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            'Pricing History: Base Price
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 64402, dModdedValue, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            dBasePrice = 0

            dBasePrice += 5152

            'Base Price: Base Price
            dModdedValue = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            'Pricing History: Base Price
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 64403, dModdedValue, False)
        End If

    End Sub

    ''' <summary>
    ''' Base Price lookup for the upper range of R64404: 6544 or 6691 by jamb depth.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R79713(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dModdedValue As Single
        Dim dBasePrice As Single

        'Price Mod Page - Base Price
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            dBasePrice = 0

            dBasePrice += 6544

            'Base Price: Base Price
            dModdedValue = dBasePrice
            ' The same prices appear in R79715, but the history numbers differ, so the entries
            ' still show which method set the price.
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            'Pricing History: Base Price
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 65781, dModdedValue, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            dBasePrice = 0

            dBasePrice += 6691

            'Base Price: Base Price
            dModdedValue = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            'Pricing History: Base Price
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 65780, dModdedValue, False)
        End If

    End Sub

    ''' <summary>
    ''' Same routing again, with R79714 for the lower range and R79715 for the upper range.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64406(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'Price Mod Page 
        Dim bApply As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bApply Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' The order matters: the sill condition is read only after the height and visibility
            ' test succeeds, so a window too tall for this branch never triggers the condition
            ' from here.
            bApply = Not winProps.CF_IsAllPVCSill
        End If
        If Not bApply Then
            bApply = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bApply Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        If bApply Then
            GeneratePriceMods_PB7_R79714(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' The upper pair is evaluated independently of the result above, so both calls at the end
        ' of this router are reached only through their own tests.
        bApply = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bApply Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bApply = Not winProps.CF_IsAllPVCSill
        End If
        If Not bApply Then
            bApply = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bApply Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        If bApply Then
            GeneratePriceMods_PB7_R79715(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Base Price lookup for the lower range of R64406: 5669 for the shallower answers and 5804 for
    ''' the deeper ones.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R79714(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dModdedValue As Single
        Dim dBasePrice As Single

        'Price Mod Page - Base Price
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            dBasePrice = 0

            dBasePrice += 5669

            'Base Price: Base Price
            dModdedValue = dBasePrice
            ' An unmatched jamb answer skips both branches, so this call and its history entry are
            ' the only effects of the method.
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            'Pricing History: Base Price
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 64405, dModdedValue, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            dBasePrice = 0

            dBasePrice += 5804

            'Base Price: Base Price
            dModdedValue = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            'Pricing History: Base Price
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 64407, dModdedValue, False)
        End If

    End Sub

    ''' <summary>
    ''' Base Price lookup for the upper range of R64406. Its prices, 6544 and 6691, equal those of
    ''' R79713, and only the history numbers 64408 and 64409 differ.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R79715(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dModdedValue As Single
        Dim dBasePrice As Single

        'Price Mod Page - Base Price
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            dBasePrice = 0

            dBasePrice += 6544

            'Base Price: Base Price
            dModdedValue = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            'Pricing History: Base Price
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 64408, dModdedValue, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            ' Resetting to zero before adding means no earlier value of dBasePrice can carry into
            ' the result.
            dBasePrice = 0

            dBasePrice += 6691

            'Base Price: Base Price
            dModdedValue = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            'Pricing History: Base Price
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 64409, dModdedValue, False)
        End If

    End Sub

    ''' <summary>
    ''' Same height and sill routing, sending the lower range to R80362 and the upper range to
    ''' R80363, both called with the same five arguments.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R80358(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'Price Mod Page 
        Dim bApply As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bApply Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bApply = Not winProps.CF_IsAllPVCSill
        End If
        If Not bApply Then
            bApply = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bApply Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Reached for a visible field with height <= 81.1875, or height <= 81.5 when the sill
        ' condition is true.
        If bApply Then
            GeneratePriceMods_PB7_R80362(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        bApply = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bApply Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bApply = Not winProps.CF_IsAllPVCSill
        End If
        If Not bApply Then
            bApply = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bApply Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Reached for a visible field with height above 81.1875, or above 81.5 when the sill
        ' condition is true.
        If bApply Then
            GeneratePriceMods_PB7_R80363(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

End Class
