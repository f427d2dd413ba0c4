' Prices a window unit under price book 7 by walking a tree of rule methods. Parent rules test
' answers and dimensions on the window's properties object and call child rules. Leaf rules write
' one fixed "Base Price" into the unit's price-mod container and log the same value through
' AddPricingHistory. R64411 routes on the operating-panel layout, R64615 on frame width band, and
' R80412, R64412 and R64418 on frame height, where the height cutoff moves from 81.1875 to 81.5
' when the IsAllPVCSill custom condition holds. That condition is computed on first need and
' cached on the window object, so every rule that reads it shares one result for that window.
Imports WeltaRia.PKLibrary.NonCS_Pricing

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region " PriceBook 7 - Parent Rule Related Functions "
    ''' <summary>
    ''' Leaf rule that picks one of two fixed base prices from the jamb-depth answer. An answer
    ''' other than the four listed makes no call on the container and logs nothing. The answer is a
    ''' single string, so the two If blocks are disjoint and at most one of them writes.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R80362(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'RULE NO.:		80362


        Dim fltBaseValue As Single
        Dim fltValue As Single
        ' The doubled quote inside each literal is VB's escape, so the answer text being compared
        ' ends in a single inch mark.
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            'Expected result: 9555
            fltBaseValue = 0.0!
            'modify the base value according to conditions
            fltBaseValue = fltBaseValue + 9555
            ' Starting at zero and adding one constant means the result always equals that
            ' constant, 9555 here. fltValue only carries the same number into the history call's
            ' value slot.
            fltValue = fltBaseValue
            ' The price is stored under the key "Base Price", and the history call that follows
            ' logs the same number.
            winPMC.SetPriceModValue("Base Price", fltBaseValue)
            ' The history entry passes the unit index, the "=" operator and rule number 80361,
            ' which differs from this method's own 80362. Every history call in this file passes
            ' the three -1 arguments and False unchanged.
            Me.AddPricingHistory("Base Price", fltBaseValue, iUnit, -1, -1, -1, "=", 80361, fltValue, False)
        End If
        ' The deeper jamb pair costs 147 more than the shallower pair: 9702 against 9555.
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            'Expected result: 9702
            fltBaseValue = 0.0!
            'modify the base value according to conditions
            fltBaseValue = fltBaseValue + 9702
            fltValue = fltBaseValue
            winPMC.SetPriceModValue("Base Price", fltBaseValue)
            Me.AddPricingHistory("Base Price", fltBaseValue, iUnit, -1, -1, -1, "=", 80360, fltValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Same structure as R80362, with 10854 for the 5 3/8 or 5 1/2 inch answers and 11001 for 6 5/8
    ''' or 7 1/4, logged as 80359 or 80357. At the same depth, both prices are 1299 above R80362's.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R80363(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'RULE NO.:		80363


        Dim fltBaseValue As Single
        Dim fltValue As Single
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            'Expected result: 10854
            fltBaseValue = 0.0!
            'modify the base value according to conditions
            fltBaseValue = fltBaseValue + 10854
            fltValue = fltBaseValue
            winPMC.SetPriceModValue("Base Price", fltBaseValue)
            Me.AddPricingHistory("Base Price", fltBaseValue, iUnit, -1, -1, -1, "=", 80359, fltValue, False)
        End If
        ' Again the deeper pair adds 147: 10854 + 147 = 11001.
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            'Expected result: 11001
            fltBaseValue = 0.0!
            'modify the base value according to conditions
            fltBaseValue = fltBaseValue + 11001
            fltValue = fltBaseValue
            winPMC.SetPriceModValue("Base Price", fltBaseValue)
            Me.AddPricingHistory("Base Price", fltBaseValue, iUnit, -1, -1, -1, "=", 80357, fltValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Parent rule that picks one of two height-dependent prices: R80416 at or below the cutoff and
    ''' R80415 above it. The cutoff is 81.1875 for a sill that is not all PVC and 81.5 for an
    ''' all-PVC sill. If the free frame-height field is not visible, neither child runs. Example:
    ''' height 81.25 with an all-PVC sill fails the first test, passes the 81.5 fallback and runs
    ''' only R80416. The same height without an all-PVC sill runs only R80415.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R80412(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'RULE NO.:		80412


        Dim bCondResult As Boolean = False
        ' Scratch flags for the sub-conditions. bCondResult_79895 holds the negated sill test
        ' before it is folded back into bCondResult_79894.
        Dim bCondResult_79894 As Boolean = False
        Dim bCondResult_79895 As Boolean = False
        '|||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||
        bCondResult_79894 = (winProps.DV24_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D24_FrameHeightFree))
        ' The custom condition is consulted only after the height and visibility test passes, so a
        ' window failing that test makes no CustomCondition call from this branch.
        If bCondResult_79894 Then
            ' Lazy cache: the first test that needs IsAllPVCSill for this window computes it and
            ' then clears the not-set flag. Later tests here and in sibling rules reuse
            ' CF_IsAllPVCSill, and clearing the flag is what stops the call from repeating.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' The first alternative holds only for a sill that is not all PVC, which pairs that
            ' case with the lower 81.1875 cutoff.
            bCondResult_79895 = (Not winProps.CF_IsAllPVCSill)
            bCondResult_79894 = bCondResult_79895
        End If
        bCondResult = bCondResult_79894
        ' A hand-written OrElse: the second alternative is evaluated only when the first failed,
        ' and it reuses the same scratch flag.
        If Not bCondResult Then
            ' All-PVC sills get the looser 81.5 bound. A window without one at 81.3 passes this
            ' height test but then fails, because CF_IsAllPVCSill is false.
            bCondResult_79894 = (winProps.DV24_FrameHeightValue <= 81.5! AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bCondResult_79894 Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondResult_79894 = winProps.CF_IsAllPVCSill
            End If
            bCondResult = bCondResult_79894
        End If
        ' Runs the at-or-below-cutoff price.
        If bCondResult Then
            GeneratePriceMods_PB7_R80416(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '|||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||
        bCondResult_79894 = (winProps.DV24_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D24_FrameHeightFree))
        ' Mirror of the first test with > in place of <=, so for any visible height exactly one of
        ' the two children fires. At exactly 81.1875 without an all-PVC sill, the first block wins
        ' and this one does not.
        If bCondResult_79894 Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondResult_79895 = (Not winProps.CF_IsAllPVCSill)
            bCondResult_79894 = bCondResult_79895
        End If
        bCondResult = bCondResult_79894
        If Not bCondResult Then
            ' An all-PVC sill counts as tall only above 81.5, so a height of 81.4 with that sill
            ' fails both alternatives here.
            bCondResult_79894 = (winProps.DV24_FrameHeightValue > 81.5! AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bCondResult_79894 Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondResult_79894 = winProps.CF_IsAllPVCSill
            End If
            bCondResult = bCondResult_79894
        End If
        ' Runs the above-cutoff price.
        If bCondResult Then
            GeneratePriceMods_PB7_R80415(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Leaf price for the lower height band of R80412: 10903 for the shallower jamb depths and
    ''' 11050 for the deeper pair, logged as 80411 or 80410.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R80416(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'RULE NO.:		80416
        'Referenced by RULES:	80412


        Dim fltBaseValue As Single
        Dim fltValue As Single
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            'Expected result: 10903
            fltBaseValue = 0.0!
            'modify the base value according to conditions
            fltBaseValue = fltBaseValue + 10903
            fltValue = fltBaseValue
            winPMC.SetPriceModValue("Base Price", fltBaseValue)
            Me.AddPricingHistory("Base Price", fltBaseValue, iUnit, -1, -1, -1, "=", 80411, fltValue, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            'Expected result: 11050
            fltBaseValue = 0.0!
            'modify the base value according to conditions
            fltBaseValue = fltBaseValue + 11050
            fltValue = fltBaseValue
            winPMC.SetPriceModValue("Base Price", fltBaseValue)
            Me.AddPricingHistory("Base Price", fltBaseValue, iUnit, -1, -1, -1, "=", 80410, fltValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Leaf price for the taller band of R80412: 12348 or 12495 by jamb depth, logged as 80414 or
    ''' 80413. At the same depth it is 1445 above R80416, for example 12348 − 10903.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R80415(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'RULE NO.:		80415
        'Referenced by RULES:	80412


        Dim fltBaseValue As Single
        Dim fltValue As Single
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            'Expected result: 12348
            fltBaseValue = 0.0!
            'modify the base value according to conditions
            fltBaseValue = fltBaseValue + 12348
            fltValue = fltBaseValue
            winPMC.SetPriceModValue("Base Price", fltBaseValue)
            Me.AddPricingHistory("Base Price", fltBaseValue, iUnit, -1, -1, -1, "=", 80414, fltValue, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            'Expected result: 12495
            fltBaseValue = 0.0!
            'modify the base value according to conditions
            fltBaseValue = fltBaseValue + 12495
            fltValue = fltBaseValue
            winPMC.SetPriceModValue("Base Price", fltBaseValue)
            Me.AddPricingHistory("Base Price", fltBaseValue, iUnit, -1, -1, -1, "=", 80413, fltValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Routes on the exterior-view operating-panel answer, provided that question is visible.
    ''' Either single side panel operating, or both side panels operating, leads to R64615. Center
    ''' panel operating left or right leads to R64616. Any other answer, or a hidden question, runs
    ''' neither child.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64411(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'RULE NO.:		64411


        Dim bCondResult As Boolean = False
        '|||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||
        bCondResult = (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView))
        ' Each alternative is tried only if the earlier ones failed, which gives an OR over three
        ' exact string matches.
        If Not bCondResult Then
            '|||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||
            bCondResult = (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView))
        End If
        If Not bCondResult Then
            '|||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||
            bCondResult = (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView))
        End If
        If bCondResult Then
            GeneratePriceMods_PB7_R64615(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '|||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||
        bCondResult = (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView))
        ' The two center-panel answers cannot equal the three side-panel answers, so at most one
        ' of the two child calls runs.
        If Not bCondResult Then
            '|||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||
            bCondResult = (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView))
        End If
        If bCondResult Then
            GeneratePriceMods_PB7_R64616(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Splits on frame width into four contiguous bands, each open at the bottom and closed at the
    ''' top: (0, 86.125], (86.125, 102.625], (102.625, 122.125] and (122.125, 138.5]. The bands do
    ''' not overlap, so at most one child runs. A width of zero or less, or above 138.5, prices
    ''' nothing here. Example: 86.125 goes to R64412 because the upper bounds are inclusive, while
    ''' 86.13 goes to R64418.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64615(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'RULE NO.:		64615
        'Referenced by RULES:	64411


        Dim bCondResult As Boolean = False
        '|||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||
        bCondResult = (winProps.DV5_FrameWidthValue > 0! AndAlso winProps.DV5_FrameWidthValue <= 86.125!)
        If bCondResult Then
            GeneratePriceMods_PB7_R64412(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '|||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||
        bCondResult = (winProps.DV5_FrameWidthValue > 86.125! AndAlso winProps.DV5_FrameWidthValue <= 102.625!)
        ' The lower bound is strict, so this band picks up where the first one stops without
        ' sharing its endpoint.
        If bCondResult Then
            GeneratePriceMods_PB7_R64418(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '|||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||
        bCondResult = (winProps.DV5_FrameWidthValue <= 122.125! AndAlso winProps.DV5_FrameWidthValue > 102.625!)
        ' This is the same kind of band with its bounds written in the other order, which has no
        ' effect on the result.
        If bCondResult Then
            GeneratePriceMods_PB7_R64428(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '|||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||
        bCondResult = (winProps.DV5_FrameWidthValue > 122.125! AndAlso winProps.DV5_FrameWidthValue <= 138.5!)
        If bCondResult Then
            GeneratePriceMods_PB7_R64434(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Applies R80412's height split to the narrowest width band: 81.1875 cutoff, or 81.5 for an
    ''' all-PVC sill, and nothing if the height field is hidden. Low frames go to R82769 and tall
    ''' frames to R82770. If an earlier rule already cached IsAllPVCSill for this window, no
    ''' CustomCondition call is made here.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64412(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'RULE NO.:		64412
        'Referenced by RULES:	64615


        Dim bCondResult As Boolean = False
        Dim bCondResult_79894 As Boolean = False
        Dim bCondResult_79895 As Boolean = False
        '|||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||
        bCondResult_79894 = (winProps.DV24_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bCondResult_79894 Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondResult_79895 = (Not winProps.CF_IsAllPVCSill)
            bCondResult_79894 = bCondResult_79895
        End If
        bCondResult = bCondResult_79894
        ' Fallback alternative for all-PVC sills, with the looser 81.5 bound.
        If Not bCondResult Then
            bCondResult_79894 = (winProps.DV24_FrameHeightValue <= 81.5! AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bCondResult_79894 Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondResult_79894 = winProps.CF_IsAllPVCSill
            End If
            bCondResult = bCondResult_79894
        End If
        ' Narrow, low frame price.
        If bCondResult Then
            GeneratePriceMods_PB7_R82769(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '|||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||
        bCondResult_79894 = (winProps.DV24_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bCondResult_79894 Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondResult_79895 = (Not winProps.CF_IsAllPVCSill)
            bCondResult_79894 = bCondResult_79895
        End If
        bCondResult = bCondResult_79894
        If Not bCondResult Then
            bCondResult_79894 = (winProps.DV24_FrameHeightValue > 81.5! AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bCondResult_79894 Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondResult_79894 = winProps.CF_IsAllPVCSill
            End If
            bCondResult = bCondResult_79894
        End If
        ' Narrow, tall frame price; this never fires together with the previous call for the same
        ' window.
        If bCondResult Then
            GeneratePriceMods_PB7_R82770(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Leaf base price for narrow, low frames: 6571 for the shallower jamb pair or 6706 for the
    ''' deeper one, 135 more, logged as 64413 or 64410.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82769(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'RULE NO.:		82769
        'Referenced by RULES:	64412


        Dim fltBaseValue As Single
        Dim fltValue As Single
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            'Expected result: 6571
            fltBaseValue = 0.0!
            'modify the base value according to conditions
            fltBaseValue = fltBaseValue + 6571
            fltValue = fltBaseValue
            winPMC.SetPriceModValue("Base Price", fltBaseValue)
            Me.AddPricingHistory("Base Price", fltBaseValue, iUnit, -1, -1, -1, "=", 64413, fltValue, False)
        End If
        ' The operands are listed in the reverse order from the other leaf rules, but the same two
        ' answers are matched.
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") Then
            'Expected result: 6706
            fltBaseValue = 0.0!
            'modify the base value according to conditions
            fltBaseValue = fltBaseValue + 6706
            fltValue = fltBaseValue
            winPMC.SetPriceModValue("Base Price", fltBaseValue)
            Me.AddPricingHistory("Base Price", fltBaseValue, iUnit, -1, -1, -1, "=", 64410, fltValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Narrow, tall frames: 9599 or 9734, logged as 74990 or 74991. At the same depth this is 3028
    ''' above R82769, for example 9599 − 6571.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82770(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'RULE NO.:		82770
        'Referenced by RULES:	64412


        Dim fltBaseValue As Single
        Dim fltValue As Single
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            'Expected result: 9599
            fltBaseValue = 0.0!
            'modify the base value according to conditions
            fltBaseValue = fltBaseValue + 9599
            fltValue = fltBaseValue
            winPMC.SetPriceModValue("Base Price", fltBaseValue)
            Me.AddPricingHistory("Base Price", fltBaseValue, iUnit, -1, -1, -1, "=", 74990, fltValue, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") Then
            'Expected result: 9734
            fltBaseValue = 0.0!
            'modify the base value according to conditions
            fltBaseValue = fltBaseValue + 9734
            fltValue = fltBaseValue
            winPMC.SetPriceModValue("Base Price", fltBaseValue)
            Me.AddPricingHistory("Base Price", fltBaseValue, iUnit, -1, -1, -1, "=", 74991, fltValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Height split for the width band above 86.125 up to 102.625. It uses the same thresholds and
    ''' all-PVC rule as R64412, routing low frames to R82771 and tall frames to R82772.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64418(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'RULE NO.:		64418
        'Referenced by RULES:	64615


        Dim bCondResult As Boolean = False
        Dim bCondResult_79894 As Boolean = False
        Dim bCondResult_79895 As Boolean = False
        '|||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||
        bCondResult_79894 = (winProps.DV24_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bCondResult_79894 Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondResult_79895 = (Not winProps.CF_IsAllPVCSill)
            bCondResult_79894 = bCondResult_79895
        End If
        bCondResult = bCondResult_79894
        If Not bCondResult Then
            bCondResult_79894 = (winProps.DV24_FrameHeightValue <= 81.5! AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bCondResult_79894 Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondResult_79894 = winProps.CF_IsAllPVCSill
            End If
            bCondResult = bCondResult_79894
        End If
        ' Mid-width, low frame price.
        If bCondResult Then
            GeneratePriceMods_PB7_R82771(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '|||||||||||||||||||||||||||||||||||||||||||||||||||||||||||||
        bCondResult_79894 = (winProps.DV24_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bCondResult_79894 Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondResult_79895 = (Not winProps.CF_IsAllPVCSill)
            bCondResult_79894 = bCondResult_79895
        End If
        bCondResult = bCondResult_79894
        If Not bCondResult Then
            bCondResult_79894 = (winProps.DV24_FrameHeightValue > 81.5! AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bCondResult_79894 Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondResult_79894 = winProps.CF_IsAllPVCSill
            End If
            bCondResult = bCondResult_79894
        End If
        ' Mid-width, tall frame price.
        If bCondResult Then
            GeneratePriceMods_PB7_R82772(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' 7076 or 7223 by jamb depth, logged as 64419 or 64417. Against R82769 this is 505 more for
    ''' the shallower pair (7076 vs 6571) but 517 more for the deeper pair, since here the step
    ''' between depths is 147 rather than 135.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82771(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'RULE NO.:		82771
        'Referenced by RULES:	64418


        Dim fltBaseValue As Single
        Dim fltValue As Single
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            'Expected result: 7076
            fltBaseValue = 0.0!
            'modify the base value according to conditions
            fltBaseValue = fltBaseValue + 7076
            fltValue = fltBaseValue
            winPMC.SetPriceModValue("Base Price", fltBaseValue)
            Me.AddPricingHistory("Base Price", fltBaseValue, iUnit, -1, -1, -1, "=", 64419, fltValue, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") Then
            'Expected result: 7223
            fltBaseValue = 0.0!
            'modify the base value according to conditions
            fltBaseValue = fltBaseValue + 7223
            fltValue = fltBaseValue
            winPMC.SetPriceModValue("Base Price", fltBaseValue)
            Me.AddPricingHistory("Base Price", fltBaseValue, iUnit, -1, -1, -1, "=", 64417, fltValue, False)
        End If
    End Sub

    ''' <summary>
    ''' 8600 or 8747 by jamb depth, logged as 74992 or 74993. At either depth this is 1524 above
    ''' R82771, for example 8600 − 7076.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82772(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'RULE NO.:		82772
        'Referenced by RULES:	64418


        Dim fltBaseValue As Single
        Dim fltValue As Single
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            'Expected result: 8600
            fltBaseValue = 0.0!
            'modify the base value according to conditions
            fltBaseValue = fltBaseValue + 8600
            fltValue = fltBaseValue
            winPMC.SetPriceModValue("Base Price", fltBaseValue)
            Me.AddPricingHistory("Base Price", fltBaseValue, iUnit, -1, -1, -1, "=", 74992, fltValue, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") Then
            'Expected result: 8747
            fltBaseValue = 0.0!
            'modify the base value according to conditions
            fltBaseValue = fltBaseValue + 8747
            fltValue = fltBaseValue
            winPMC.SetPriceModValue("Base Price", fltBaseValue)
            Me.AddPricingHistory("Base Price", fltBaseValue, iUnit, -1, -1, -1, "=", 74993, fltValue, False)
        End If
    End Sub
#End Region

End Class
