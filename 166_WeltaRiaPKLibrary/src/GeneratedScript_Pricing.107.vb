' Picks one fixed base price for an operating-panel window unit by walking a tree of tiered rules
' keyed on panel layout, frame width, frame height, an all-PVC-sill custom condition and base jamb
' depth. Control enters at GeneratePriceMods_PB7_R64954, which sends side-panel layouts to a width
' router and center-panel layouts to a separate handler; the width router picks one of four width
' bands, and each band's height router picks a short or a tall leaf. Leaf methods set "Base Price"
' on winPMC and log the same amount through AddPricingHistory. The all-PVC-sill result is cached
' on winProps behind the CFNotSet_IsAllPVCSill flag, so every height router shares it. A hidden
' width or height question, an out-of-band size or an unlisted jamb depth falls through without
' setting a price.
Option Explicit On
Option Strict On

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


    ''' <summary>
    ''' Entry point of this rule tree for one unit. In VB, AndAlso binds tighter than OrElse, so
    ''' each OrElse term pairs one answer with its own visibility check, and the operating-panel
    ''' question must be visible for either branch to fire. The two answer sets share no value, so
    ''' at most one of the two calls runs; any other answer makes this method do nothing.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
            Private Sub GeneratePriceMods_PB7_R64954(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Left-and-right, left-only and right-only operating-panel layouts all share the same
        ' width-tiered price table.
        If winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) OrElse winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) OrElse winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) Then
            GeneratePriceMods_PB7_R64967(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Both center-panel layouts, operating right or operating left, go to a rule set of their
        ' own instead of the width table below.
        If winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) OrElse winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) Then
            GeneratePriceMods_PB7_R64969(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Width router. The bands are (0, 86.125], (86.125, 102.625], (102.625, 122.125] and (122.125,
    ''' 138.5]: lower bound exclusive, upper bound inclusive, and each starts where the previous one
    ''' ends. A visible width in (0, 138.5] therefore hits exactly one band; for example, 86.125
    ''' lands in the first band and 86.13 in the second. A width of zero or less, a width above
    ''' 138.5, or a hidden width question calls nothing.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
            Private Sub GeneratePriceMods_PB7_R64967(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' First band. The "> 0" lower bound keeps an unset or zero width from being priced.
        If winProps.DV5_FrameWidthValue > 0F AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 86.125F AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            GeneratePriceMods_PB7_R64956(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Second band. Its leaves price from 6777 up to 10746.
        If winProps.DV5_FrameWidthValue <= 102.625F AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue > 86.125F AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            GeneratePriceMods_PB7_R64961(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Third band. Its leaves price from 7835 up to 12402.
        If winProps.DV5_FrameWidthValue <= 122.125F AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue > 102.625F AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            GeneratePriceMods_PB7_R64962(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Fourth and last band. Any width above 138.5 matches no band and gets no base price from
        ' this tree.
        If winProps.DV5_FrameWidthValue <= 138.5F AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue > 122.125F AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            GeneratePriceMods_PB7_R64963(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Height router for the first width band. The short leaf fires when (height &lt;= 81.1875 and
    ''' the sill is not all-PVC) or (height &lt;= 81.5 and the sill is all-PVC), so an all-PVC sill
    ''' raises the short limit by 0.3125. The tall leaf uses the same test with &gt; in place of
    ''' &lt;=, which makes the two leaves mutually exclusive for any visible height. If the height
    ''' question is hidden, both tests fail and no base price is set.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
            Private Sub GeneratePriceMods_PB7_R64956(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Short test, first part: this limit applies only to sills that are not all-PVC.
        Dim bCondition As Boolean = winProps.DV24_FrameHeightValue <= 81.1875F AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            ' Lazy, one-time evaluation: the flag guards the CustomCondition call and is cleared
            ' right after, so later tests here and in the other height routers reuse
            ' CF_IsAllPVCSill. The call is reached only after a height test passes, so a hidden
            ' height question never triggers it.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' A true all-PVC result fails this part, so the code falls through to the looser
            ' all-PVC limit below.
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            ' Second part: heights in (81.1875, 81.5] count as short only when the sill is
            ' all-PVC.
            bCondition = winProps.DV24_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R79896(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Tall test, with the same two-part shape. Example: a height of 81.3 with an all-PVC sill
        ' fails both parts here (not all-PVC is false, and 81.3 > 81.5 is false), so that unit
        ' stays short. At 81.3 without that sill, the first part passes and the unit goes tall.
        bCondition = winProps.DV24_FrameHeightValue > 81.1875F AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            ' Above 81.5, an all-PVC sill also counts as tall, which closes the gap the first part
            ' leaves for that sill.
            bCondition = winProps.DV24_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R79895(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Short-height leaf of the first width band. The two jamb-depth groups are disjoint, so at
    ''' most one block runs. Any other depth answer, an empty one included, neither sets a price nor
    ''' logs history. Example: "5 1/2"" gives 6306, and "7 1/4"" gives 6441.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
            Private Sub GeneratePriceMods_PB7_R79896(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim r_fBasePriceValue As Single
        Dim r_fBasePriceNew As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            ' Reset then add: the price comes out as the constant alone, and r_fBasePriceNew
            ' mirrors it for the history record.
            r_fBasePriceValue = 0F
            r_fBasePriceValue += 6306.0F
            r_fBasePriceNew = r_fBasePriceValue
            ' The container value is set first. The history entry then records the same amount
            ' with the "=" marker and this branch's own number, so the log matches what was set.
            winPMC.SetPriceModValue("Base Price", r_fBasePriceValue)
            AddPricingHistory("Base Price", r_fBasePriceValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "=", 64968, r_fBasePriceNew, False)
        End If
        ' The deeper jamb group costs 135 more in this leaf.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            r_fBasePriceValue = 0F
            r_fBasePriceValue += 6441.0F
            r_fBasePriceNew = r_fBasePriceValue
            winPMC.SetPriceModValue("Base Price", r_fBasePriceValue)
            AddPricingHistory("Base Price", r_fBasePriceValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "=", 64971, r_fBasePriceNew, False)
        End If
    End Sub

    ''' <summary>
    ''' Tall-height leaf of the first width band. It prices at 9477 for the 5 3/8"/5 1/2" jambs and
    ''' at 9611 for the 6 5/8"/7 1/4" jambs, with the same set-then-log pattern as the short leaf.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
            Private Sub GeneratePriceMods_PB7_R79895(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim r_fBasePriceValue As Single
        Dim r_fBasePriceNew As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            r_fBasePriceValue = 0F
            r_fBasePriceValue += 9477.0F
            r_fBasePriceNew = r_fBasePriceValue
            winPMC.SetPriceModValue("Base Price", r_fBasePriceValue)
            AddPricingHistory("Base Price", r_fBasePriceValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "=", 74970, r_fBasePriceNew, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            r_fBasePriceValue = 0F
            r_fBasePriceValue += 9611.0F
            r_fBasePriceNew = r_fBasePriceValue
            winPMC.SetPriceModValue("Base Price", r_fBasePriceValue)
            AddPricingHistory("Base Price", r_fBasePriceValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "=", 74971, r_fBasePriceNew, False)
        End If
    End Sub

    ''' <summary>
    ''' Height router for the second width band. It uses the same short/tall split and the same
    ''' cached all-PVC-sill result as the first band's router. Example: width 95, height 81.3, no
    ''' all-PVC sill and a 6 5/8" jamb reach this router, fail the short test, pass the tall one,
    ''' and end at a base price of 10746.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
            Private Sub GeneratePriceMods_PB7_R64961(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim bCondition As Boolean = winProps.DV24_FrameHeightValue <= 81.1875F AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            ' The all-PVC allowance, with heights up to 81.5 still counting as short, applies in
            ' every band.
            bCondition = winProps.DV24_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R79897(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Because the tall test is the exact complement of the short one for a visible height,
        ' exactly one of the two leaves runs.
        bCondition = winProps.DV24_FrameHeightValue > 81.1875F AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R79898(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Short-height leaf of the second width band: 6777 for the shallower jamb group and 6924 for
    ''' the deeper one.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
            Private Sub GeneratePriceMods_PB7_R79897(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim r_fBasePriceValue As Single
        Dim r_fBasePriceNew As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            r_fBasePriceValue = 0F
            r_fBasePriceValue += 6777.0F
            r_fBasePriceNew = r_fBasePriceValue
            winPMC.SetPriceModValue("Base Price", r_fBasePriceValue)
            AddPricingHistory("Base Price", r_fBasePriceValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "=", 64974, r_fBasePriceNew, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            r_fBasePriceValue = 0F
            r_fBasePriceValue += 6924.0F
            r_fBasePriceNew = r_fBasePriceValue
            winPMC.SetPriceModValue("Base Price", r_fBasePriceValue)
            AddPricingHistory("Base Price", r_fBasePriceValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "=", 64972, r_fBasePriceNew, False)
        End If
    End Sub

    ''' <summary>
    ''' Tall-height leaf of the second width band: 10599 for the shallower jamb group and 10746 for
    ''' the deeper one.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
            Private Sub GeneratePriceMods_PB7_R79898(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim r_fBasePriceValue As Single
        Dim r_fBasePriceNew As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            r_fBasePriceValue = 0F
            r_fBasePriceValue += 10599.0F
            r_fBasePriceNew = r_fBasePriceValue
            winPMC.SetPriceModValue("Base Price", r_fBasePriceValue)
            AddPricingHistory("Base Price", r_fBasePriceValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "=", 74972, r_fBasePriceNew, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            r_fBasePriceValue = 0F
            r_fBasePriceValue += 10746.0F
            r_fBasePriceNew = r_fBasePriceValue
            winPMC.SetPriceModValue("Base Price", r_fBasePriceValue)
            AddPricingHistory("Base Price", r_fBasePriceValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "=", 74973, r_fBasePriceNew, False)
        End If
    End Sub

    ''' <summary>
    ''' Height router for the third width band, with the same two-part short and tall tests. If an
    ''' earlier call on the same winProps already cleared CFNotSet_IsAllPVCSill, no new
    ''' CustomCondition call happens here.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
            Private Sub GeneratePriceMods_PB7_R64962(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim bCondition As Boolean = winProps.DV24_FrameHeightValue <= 81.1875F AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            ' In this band, too, a height of exactly 81.5 counts as short only for an all-PVC
            ' sill.
            bCondition = winProps.DV24_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R79900(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        bCondition = winProps.DV24_FrameHeightValue > 81.1875F AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            ' Tall heights above 81.5 with an all-PVC sill route to the tall leaf here.
            bCondition = winProps.DV24_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R79899(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Short-height leaf of the third width band: 7835 for the shallower jamb group and 7982 for
    ''' the deeper one.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
            Private Sub GeneratePriceMods_PB7_R79900(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim r_fBasePriceValue As Single
        Dim r_fBasePriceNew As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            r_fBasePriceValue = 0F
            r_fBasePriceValue += 7835.0F
            r_fBasePriceNew = r_fBasePriceValue
            winPMC.SetPriceModValue("Base Price", r_fBasePriceValue)
            AddPricingHistory("Base Price", r_fBasePriceValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "=", 64959, r_fBasePriceNew, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            r_fBasePriceValue = 0F
            r_fBasePriceValue += 7982.0F
            r_fBasePriceNew = r_fBasePriceValue
            winPMC.SetPriceModValue("Base Price", r_fBasePriceValue)
            AddPricingHistory("Base Price", r_fBasePriceValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "=", 64965, r_fBasePriceNew, False)
        End If
    End Sub

    ''' <summary>
    ''' Tall-height leaf of the third width band: 12255 for the shallower jamb group and 12402 for
    ''' the deeper one.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
            Private Sub GeneratePriceMods_PB7_R79899(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim r_fBasePriceValue As Single
        Dim r_fBasePriceNew As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            r_fBasePriceValue = 0F
            r_fBasePriceValue += 12255.0F
            r_fBasePriceNew = r_fBasePriceValue
            winPMC.SetPriceModValue("Base Price", r_fBasePriceValue)
            AddPricingHistory("Base Price", r_fBasePriceValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "=", 74974, r_fBasePriceNew, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            r_fBasePriceValue = 0F
            r_fBasePriceValue += 12402.0F
            r_fBasePriceNew = r_fBasePriceValue
            winPMC.SetPriceModValue("Base Price", r_fBasePriceValue)
            AddPricingHistory("Base Price", r_fBasePriceValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "=", 74975, r_fBasePriceNew, False)
        End If
    End Sub

    ''' <summary>
    ''' Height router for the fourth width band. Short units go to GeneratePriceMods_PB7_R79902 and
    ''' tall units to GeneratePriceMods_PB7_R79901, under the same rules and cache as the other
    ''' bands.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
            Private Sub GeneratePriceMods_PB7_R64963(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim bCondition As Boolean = winProps.DV24_FrameHeightValue <= 81.1875F AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Example: width 130 with height 80 passes the short test whatever the sill. Without an
        ' all-PVC sill, the first part passes outright; with one, it fails and the second part
        ' passes.
        If bCondition Then
            GeneratePriceMods_PB7_R79902(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        bCondition = winProps.DV24_FrameHeightValue > 81.1875F AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        ' A tall result here calls GeneratePriceMods_PB7_R79901 with the same arguments as the
        ' short path.
        If bCondition Then
            GeneratePriceMods_PB7_R79901(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Short-height leaf of the fourth width band: 8688 for the 5 3/8"/5 1/2" jambs and 8862 for
    ''' the 6 5/8"/7 1/4" jambs. Example: width 130, height 80 and a 7 1/4" jamb end here with a
    ''' base price of 8862.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
            Private Sub GeneratePriceMods_PB7_R79902(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim r_fBasePriceValue As Single
        Dim r_fBasePriceNew As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            r_fBasePriceValue = 0F
            r_fBasePriceValue += 8688.0F
            r_fBasePriceNew = r_fBasePriceValue
            winPMC.SetPriceModValue("Base Price", r_fBasePriceValue)
            AddPricingHistory("Base Price", r_fBasePriceValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "=", 64960, r_fBasePriceNew, False)
        End If
        ' The deeper jamb group costs 174 more in this leaf, compared with 135 in the first band's
        ' short leaf.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            r_fBasePriceValue = 0F
            r_fBasePriceValue += 8862.0F
            r_fBasePriceNew = r_fBasePriceValue
            winPMC.SetPriceModValue("Base Price", r_fBasePriceValue)
            AddPricingHistory("Base Price", r_fBasePriceValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "=", 64966, r_fBasePriceNew, False)
        End If
    End Sub

End Class
