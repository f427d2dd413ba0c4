' Sets a window's "Base Price" price mod from rules that test frame jamb depth, frame height, an
' all-PVC-sill custom condition, the operating-panel answer and frame width. Dispatcher methods
' test conditions on the WindowInfo_PB7 properties and call further GeneratePriceMods_PB7_
' methods. The leaf methods shown pick one of two fixed amounts by jamb-depth answer, store it in
' the PriceModContainer and log it through AddPricingHistory. The height dispatchers share a
' lazily filled IsAllPVCSill result on winProps: the first test that needs it runs CustomCondition
' and clears CFNotSet_IsAllPVCSill, and later tests reuse CF_IsAllPVCSill. A depth answer that
' matches no string, or a hidden question, leaves the container and history untouched.
Imports System.Math
Imports WeltaRia.Interface
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.Objects
Imports WeltaRia.XSLUtilities

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Generated PriceMods"

#Region "Module PVC Billet"

#Region "Framed Price (D829)"

#Region "Subsection Top Broadcast Modifiers (D830)"

#Region "Contributing PDRs for DRV: (DV831)"

#End Region ' Contributing PDRs for DRV: (DV831)

#Region "(R79476) If  (5 3/8"" )OR( 5 1/2"" ) (D834) OR (6 5/8"" )OR( 7 1/4"" )  (D835)"

    ''' <summary>
    ''' Leaf rule: sets "Base Price" to 3065 for a 5 3/8" or 5 1/2" jamb depth, and to 3180 for 6
    ''' 5/8" or 7 1/4"; any other answer sets nothing.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79476(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim QTY As Single, UNIT_AMT As Single
        ' Both branches compare the same answer against different strings, so at most one of them
        ' fires and the price is written once.
        If (winProps.QV39_Frame_BaseJambDepthAnswer = _
             "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = _
             "5 1/2""") Then
            ' The amount is rebuilt from zero each time rather than accumulated, so the recorded
            ' value is exactly the table figure.
            UNIT_AMT = 0
            UNIT_AMT += 3065
            ' QTY mirrors the amount and is passed to the history entry alongside it.
            QTY = UNIT_AMT
            winPMC.SetPriceModValue("Base Price", UNIT_AMT)
            ' The "=" operator and a branch-specific number are logged with the unit index, so
            ' each depth branch leaves its own history record.
            AddPricingHistory("Base Price", UNIT_AMT, iUnit, -1, -1, -1, "=", 79471, QTY, False)
        End If
        ' Second depth group; exact string match, so an answer with different spacing or quote
        ' characters falls through unpriced.
        If (winProps.QV39_Frame_BaseJambDepthAnswer = _
             "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = _
             "7 1/4""") Then
            UNIT_AMT = 0
            UNIT_AMT += 3180
            QTY = UNIT_AMT
            winPMC.SetPriceModValue("Base Price", UNIT_AMT)
            AddPricingHistory("Base Price", UNIT_AMT, iUnit, -1, -1, -1, "=", 79477, QTY, False)
        End If
    End Sub

#End Region

#Region "(R79480) If  (6 5/8"" )OR( 7 1/4"" )  (D836)"

    ''' <summary>
    ''' Leaf rule with the same shape as R79476 but higher figures: 3670 for 5 3/8" or 5 1/2", 3805
    ''' for 6 5/8" or 7 1/4".
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79480(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim QTY As Single, UNIT_AMT As Single
        If (winProps.QV39_Frame_BaseJambDepthAnswer = _
             "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = _
             "5 1/2""") Then
            UNIT_AMT = 0
            UNIT_AMT += 3670
            QTY = UNIT_AMT
            winPMC.SetPriceModValue("Base Price", UNIT_AMT)
            AddPricingHistory("Base Price", UNIT_AMT, iUnit, -1, -1, -1, "=", 79479, QTY, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = _
             "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = _
             "7 1/4""") Then
            UNIT_AMT = 0
            UNIT_AMT += 3805
            QTY = UNIT_AMT
            winPMC.SetPriceModValue("Base Price", UNIT_AMT)
            AddPricingHistory("Base Price", UNIT_AMT, iUnit, -1, -1, -1, "=", 79478, QTY, False)
        End If
    End Sub

#End Region

#Region "(R79483) If ( DV24_FrameHeightValue  ≤  81.1875 )AND(Is Visible: D24_FrameHeightFree) AND ( isallpvcsill )OR( DV24_FrameHeightValue  ≤  81.5 )AND(Is Visible: D24_FrameHeightFree) AND ( isallpvcsill )  (D838)"

    ''' <summary>
    ''' Chooses between R79492 and R79493 by frame height, where the cutoff depends on the sill:
    ''' 81.5 for an all-PVC sill and 81.1875 otherwise. Example: height 81.3, visible, all-PVC sill
    ''' gives R79492; the same height without it gives R79493. When the height field is hidden,
    ''' neither leaf runs.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79483(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Non-PVC half of the "fits" test: height at most 81.1875 with the height field visible.
        Dim bConditionalResult1 As Boolean = ((winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)))
        If (bConditionalResult1) Then
            ' Single-line If: both statements after Then run only when the cache flag is still
            ' set, so CustomCondition is called at most once while the flag stays cleared. It is
            ' reached only after the height test passes, so a hidden field never triggers the
            ' call.
            If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
            ' Inverting the sill flag keeps this branch for non-PVC sills; an all-PVC sill at 81.0
            ' turns it false here and falls to the 81.5 test below.
            bConditionalResult1 = Not (winProps.CF_IsAllPVCSill)
        End If
        ' Fallback to the all-PVC-sill branch, which allows up to 81.5. A non-PVC window between
        ' 81.1875 and 81.5 fails both halves.
        If Not (bConditionalResult1) Then
            bConditionalResult1 = ((winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)))
            If (bConditionalResult1) Then
                If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
                bConditionalResult1 = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Heights up to the cutoff for this sill type use the R79492 amounts.
        If (bConditionalResult1) Then
            GeneratePriceMods_PB7_R79492(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Mirror test for frames over the cutoff, built the same way so that exactly one of the
        ' two leaves runs for a visible height.
        Dim bConditionalResult3 As Boolean = ((winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)))
        If (bConditionalResult3) Then
            If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
            ' A non-PVC sill keeps the 81.1875 cutoff; an all-PVC sill sends the decision to the
            ' 81.5 check.
            bConditionalResult3 = Not (winProps.CF_IsAllPVCSill)
        End If
        ' Example: all-PVC sill at 81.4 fails the first half (sill is PVC) and this half (81.4 is
        ' not above 81.5), so R79493 is skipped.
        If Not (bConditionalResult3) Then
            bConditionalResult3 = ((winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)))
            If (bConditionalResult3) Then
                If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
                bConditionalResult3 = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Heights above the cutoff for this sill type use the higher R79493 amounts.
        If (bConditionalResult3) Then
            GeneratePriceMods_PB7_R79493(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

#End Region

#Region "(R79492) If  (5 3/8"" )OR( 5 1/2"" )  (D841)"

    ''' <summary>
    ''' Leaf for frames within the height cutoff: 3241 for 5 3/8" or 5 1/2" jamb depth, 3361 for 6
    ''' 5/8" or 7 1/4".
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79492(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim QTY As Single, UNIT_AMT As Single
        If (winProps.QV39_Frame_BaseJambDepthAnswer = _
             "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = _
             "5 1/2""") Then
            UNIT_AMT = 0
            UNIT_AMT += 3241
            QTY = UNIT_AMT
            winPMC.SetPriceModValue("Base Price", UNIT_AMT)
            AddPricingHistory("Base Price", UNIT_AMT, iUnit, -1, -1, -1, "=", 79491, QTY, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = _
             "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = _
             "7 1/4""") Then
            UNIT_AMT = 0
            UNIT_AMT += 3361
            QTY = UNIT_AMT
            winPMC.SetPriceModValue("Base Price", UNIT_AMT)
            AddPricingHistory("Base Price", UNIT_AMT, iUnit, -1, -1, -1, "=", 79490, QTY, False)
        End If
    End Sub

#End Region

#Region "(R79493) If  (6 5/8"" )OR( 7 1/4"" )  (D843)"

    ''' <summary>
    ''' Leaf for frames above the height cutoff: 3908 for 5 3/8" or 5 1/2", 4043 for 6 5/8" or 7
    ''' 1/4". Both branches sit in one method, so either depth group is priced here.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79493(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim QTY As Single, UNIT_AMT As Single
        If (winProps.QV39_Frame_BaseJambDepthAnswer = _
             "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = _
             "5 1/2""") Then
            UNIT_AMT = 0
            UNIT_AMT += 3908
            QTY = UNIT_AMT
            winPMC.SetPriceModValue("Base Price", UNIT_AMT)
            AddPricingHistory("Base Price", UNIT_AMT, iUnit, -1, -1, -1, "=", 79482, QTY, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = _
             "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = _
             "7 1/4""") Then
            UNIT_AMT = 0
            UNIT_AMT += 4043
            QTY = UNIT_AMT
            winPMC.SetPriceModValue("Base Price", UNIT_AMT)
            AddPricingHistory("Base Price", UNIT_AMT, iUnit, -1, -1, -1, "=", 79481, QTY, False)
        End If
    End Sub

#End Region

#End Region ' Subsection Top Broadcast Modifiers (D830)

#Region "Subsection Bottom (D847)"

#Region "Contributing PDRs for DRV: (DV848)"

#End Region ' Contributing PDRs for DRV: (DV848)

#Region "(R79486) If  (5 3/8"" )OR( 5 1/2"" )  (D851)"

    ''' <summary>
    ''' Same height and sill dispatch as R79483, routing to R79500 within the cutoff and R79496
    ''' above it; it shares the cached IsAllPVCSill result, so running after R79483 adds no further
    ''' CustomCondition call.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79486(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bConditionalResult1 As Boolean = ((winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)))
        If (bConditionalResult1) Then
            ' Reuses CF_IsAllPVCSill if any earlier dispatcher already evaluated it for this
            ' window.
            If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
            bConditionalResult1 = Not (winProps.CF_IsAllPVCSill)
        End If
        ' All-PVC-sill fallback with the 81.5 limit, as in R79483.
        If Not (bConditionalResult1) Then
            bConditionalResult1 = ((winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)))
            If (bConditionalResult1) Then
                If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
                bConditionalResult1 = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Within the cutoff: R79500 amounts.
        If (bConditionalResult1) Then
            GeneratePriceMods_PB7_R79500(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Example: non-PVC sill at 81.25 passes here (above 81.1875 and not all-PVC), so R79496
        ' runs.
        Dim bConditionalResult3 As Boolean = ((winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)))
        If (bConditionalResult3) Then
            If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
            bConditionalResult3 = Not (winProps.CF_IsAllPVCSill)
        End If
        ' Only all-PVC-sill windows above 81.5 reach R79496 through this half.
        If Not (bConditionalResult3) Then
            bConditionalResult3 = ((winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)))
            If (bConditionalResult3) Then
                If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
                bConditionalResult3 = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Above the cutoff: R79496 amounts.
        If (bConditionalResult3) Then
            GeneratePriceMods_PB7_R79496(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

#End Region

#Region "(R79500) If  (5 3/8"" )OR( 5 1/2"" )  (D854)"

    ''' <summary>
    ''' Leaf for the within-cutoff case: 3523 for the two shallower jamb depths, 3658 for 6 5/8" or
    ''' 7 1/4".
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79500(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim QTY As Single, UNIT_AMT As Single
        If (winProps.QV39_Frame_BaseJambDepthAnswer = _
             "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = _
             "5 1/2""") Then
            UNIT_AMT = 0
            UNIT_AMT += 3523
            QTY = UNIT_AMT
            winPMC.SetPriceModValue("Base Price", UNIT_AMT)
            AddPricingHistory("Base Price", UNIT_AMT, iUnit, -1, -1, -1, "=", 79485, QTY, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = _
             "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = _
             "7 1/4""") Then
            UNIT_AMT = 0
            UNIT_AMT += 3658
            QTY = UNIT_AMT
            winPMC.SetPriceModValue("Base Price", UNIT_AMT)
            AddPricingHistory("Base Price", UNIT_AMT, iUnit, -1, -1, -1, "=", 79484, QTY, False)
        End If
    End Sub

#End Region

#Region "(R79496) If  (5 3/8"" )OR( 5 1/2"" )  (D856)"

    ''' <summary>
    ''' Leaf for the above-cutoff case: 4613 for 5 3/8" or 5 1/2", 4760 for 6 5/8" or 7 1/4";
    ''' despite its region title, both depth groups are handled.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79496(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim QTY As Single, UNIT_AMT As Single
        If (winProps.QV39_Frame_BaseJambDepthAnswer = _
             "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = _
             "5 1/2""") Then
            UNIT_AMT = 0
            UNIT_AMT += 4613
            QTY = UNIT_AMT
            winPMC.SetPriceModValue("Base Price", UNIT_AMT)
            AddPricingHistory("Base Price", UNIT_AMT, iUnit, -1, -1, -1, "=", 79495, QTY, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = _
             "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = _
             "7 1/4""") Then
            UNIT_AMT = 0
            UNIT_AMT += 4760
            QTY = UNIT_AMT
            winPMC.SetPriceModValue("Base Price", UNIT_AMT)
            AddPricingHistory("Base Price", UNIT_AMT, iUnit, -1, -1, -1, "=", 79494, QTY, False)
        End If
    End Sub

#End Region

#End Region ' Subsection Bottom (D847)

#Region "Subsection Bottom Broadcast Modifiers (D852)"

#Region "Contributing PDRs for DRV: (DV853)"

#End Region ' Contributing PDRs for DRV: (DV853)

#Region "(R79489) If  (5 3/8"" )OR( 5 1/2"" )  (D857)"

    ''' <summary>
    ''' Third copy of the height and sill dispatch, routing to R79501 within the cutoff and R79499
    ''' above it.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79489(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bConditionalResult1 As Boolean = ((winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)))
        If (bConditionalResult1) Then
            ' Cached custom condition, filled by whichever dispatcher first needs it.
            If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
            bConditionalResult1 = Not (winProps.CF_IsAllPVCSill)
        End If
        ' All-PVC-sill windows may reach 81.5 before counting as above the cutoff.
        If Not (bConditionalResult1) Then
            bConditionalResult1 = ((winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)))
            If (bConditionalResult1) Then
                If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
                bConditionalResult1 = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Within the cutoff: R79501 amounts.
        If (bConditionalResult1) Then
            GeneratePriceMods_PB7_R79501(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Non-PVC branch of the above-cutoff test.
        Dim bConditionalResult3 As Boolean = ((winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)))
        If (bConditionalResult3) Then
            If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
            bConditionalResult3 = Not (winProps.CF_IsAllPVCSill)
        End If
        ' All-PVC branch of the above-cutoff test, with the 81.5 limit.
        If Not (bConditionalResult3) Then
            bConditionalResult3 = ((winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)))
            If (bConditionalResult3) Then
                If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False
                bConditionalResult3 = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Above the cutoff: R79499 amounts.
        If (bConditionalResult3) Then
            GeneratePriceMods_PB7_R79499(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

#End Region

#Region "(R79501) If  (5 3/8"" )OR( 5 1/2"" )  (D859)"

    ''' <summary>
    ''' Leaf: 4011 for 5 3/8" or 5 1/2" jamb depth, 4145 for 6 5/8" or 7 1/4".
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79501(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim QTY As Single, UNIT_AMT As Single
        If (winProps.QV39_Frame_BaseJambDepthAnswer = _
             "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = _
             "5 1/2""") Then
            UNIT_AMT = 0
            UNIT_AMT += 4011
            QTY = UNIT_AMT
            winPMC.SetPriceModValue("Base Price", UNIT_AMT)
            AddPricingHistory("Base Price", UNIT_AMT, iUnit, -1, -1, -1, "=", 79488, QTY, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = _
             "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = _
             "7 1/4""") Then
            UNIT_AMT = 0
            UNIT_AMT += 4145
            QTY = UNIT_AMT
            winPMC.SetPriceModValue("Base Price", UNIT_AMT)
            AddPricingHistory("Base Price", UNIT_AMT, iUnit, -1, -1, -1, "=", 79487, QTY, False)
        End If
    End Sub

#End Region

#Region "(R79499) If  (5 3/8"" )OR( 5 1/2"" )  (D861)"

    ''' <summary>
    ''' Leaf with the same figures as R79496 (4613 and 4760) but its own history numbers, so the two
    ''' paths stay distinct in the pricing history.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79499(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim QTY As Single, UNIT_AMT As Single
        If (winProps.QV39_Frame_BaseJambDepthAnswer = _
             "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = _
             "5 1/2""") Then
            UNIT_AMT = 0
            UNIT_AMT += 4613
            QTY = UNIT_AMT
            winPMC.SetPriceModValue("Base Price", UNIT_AMT)
            AddPricingHistory("Base Price", UNIT_AMT, iUnit, -1, -1, -1, "=", 79498, QTY, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = _
             "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = _
             "7 1/4""") Then
            UNIT_AMT = 0
            UNIT_AMT += 4760
            QTY = UNIT_AMT
            winPMC.SetPriceModValue("Base Price", UNIT_AMT)
            AddPricingHistory("Base Price", UNIT_AMT, iUnit, -1, -1, -1, "=", 79497, QTY, False)
        End If
    End Sub

#End Region

#End Region ' Subsection Bottom Broadcast Modifiers (D852)

#End Region ' Framed Price (D829)

#End Region ' Module PVC Billet

#End Region ' Generated PriceMods

#Region "Module 3LITE"

#Region "Left Operating Panel (Exterior View) (D1856)"

#Region "Contributing PDRs for DRV: (DV9526)"

#End Region ' Contributing PDRs for DRV: (DV9526)

#Region "(R79504) If Right Operating Panel (Exterior View 3LITE) = ""Yes"" AND ( Q. Right Operating Panel (Exterior View 3LITE)  )-OR-( Q. Left Operating Panel (Exterior View 3LITE)  )-OR-( Q. Left & Right Operating Panels  )-OR-( Q. Center Panel Operating Left  )(Note: Also Broadcast to this Quantity:) (D1857)"

    ''' <summary>
    ''' Routes by the operating-panel answer: right, left or left-and-right panels go to R79505, and
    ''' centre-panel answers go to R79513. The answer holds one string, so at most one target runs;
    ''' a hidden question or any other answer runs neither.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79504(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Each alternative is tested only while the earlier ones are false, the OrElse chain
        ' written out step by step.
        Dim bConditionalResult1 As Boolean = ((winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = _
              "Right Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)))
        If Not (bConditionalResult1) Then
            bConditionalResult1 = ((winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = _
               "Left Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)))
        End If
        If Not (bConditionalResult1) Then
            bConditionalResult1 = ((winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = _
               "Left & Right Operating Panels" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)))
        End If
        ' Side-panel layouts use width-banded pricing through R79505.
        If (bConditionalResult1) Then
            GeneratePriceMods_PB7_R79505(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Centre-panel layouts, left or right, share one target.
        Dim bConditionalResult2 As Boolean = ((winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = _
               "Center Panel Operating Left" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)))
        If Not (bConditionalResult2) Then
            bConditionalResult2 = ((winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = _
               "Center Panel Operating Right" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)))
        End If
        ' Centre-panel layouts go to R79513.
        If (bConditionalResult2) Then
            GeneratePriceMods_PB7_R79513(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

#End Region

#Region "(R79505) If DV5_FrameWidthValue ≤ 87.6875 AND ( Q. Right Operating Panel (Exterior View 3LITE)  )-OR-( Q. Left Operating Panel (Exterior View 3LITE)  )-OR-( Q. Left & Right Operating Panels  )-OR-( Q. Center Panel Operating Left  )(Note: Also Broadcast to this Quantity:) (D1859)"

    ''' <summary>
    ''' Splits frame width into four bands and calls one target per band: (0, 87.6875] R79506,
    ''' (87.6875, 104.1875] R79524, (104.1875, 123.6875] R79527, (123.6875, 140] R79530. Example:
    ''' width 100 lands in the second band. Widths at or below 0, above 140, or with a hidden width
    ''' field call nothing.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79505(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Upper bound first; the lower bound below is checked only when this holds.
        Dim bConditionalResult1 As Boolean = ((winProps.DV5_FrameWidthValue <= 87.6875 AndAlso IsVisible(winProps.D5_FrameWidthFree)))
        If (bConditionalResult1) Then
            ' Excludes zero or negative widths, so an unset width of 0 prices nothing.
            bConditionalResult1 = ((winProps.DV5_FrameWidthValue > 0 AndAlso IsVisible(winProps.D5_FrameWidthFree)))
        End If
        If (bConditionalResult1) Then
            GeneratePriceMods_PB7_R79506(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Lower bounds are strict and upper bounds inclusive, so a width of exactly 87.6875 falls
        ' in the first band, not this one.
        Dim bConditionalResult2 As Boolean = ((winProps.DV5_FrameWidthValue > 87.6875 AndAlso IsVisible(winProps.D5_FrameWidthFree)))
        If (bConditionalResult2) Then
            bConditionalResult2 = ((winProps.DV5_FrameWidthValue <= 104.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree)))
        End If
        If (bConditionalResult2) Then
            GeneratePriceMods_PB7_R79524(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Third band; 104.1875 itself belongs to the second band.
        Dim bConditionalResult3 As Boolean = ((winProps.DV5_FrameWidthValue > 104.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree)))
        If (bConditionalResult3) Then
            bConditionalResult3 = ((winProps.DV5_FrameWidthValue <= 123.6875 AndAlso IsVisible(winProps.D5_FrameWidthFree)))
        End If
        If (bConditionalResult3) Then
            GeneratePriceMods_PB7_R79527(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The bounds are checked in the reverse order here, which gives the same result because
        ' both must hold.
        Dim bConditionalResult4 As Boolean = ((winProps.DV5_FrameWidthValue <= 140 AndAlso IsVisible(winProps.D5_FrameWidthFree)))
        If (bConditionalResult4) Then
            ' Strict lower bound keeps 123.6875 in the third band, so adjacent bands never both
            ' fire.
            bConditionalResult4 = ((winProps.DV5_FrameWidthValue > 123.6875 AndAlso IsVisible(winProps.D5_FrameWidthFree)))
        End If
        If (bConditionalResult4) Then
            GeneratePriceMods_PB7_R79530(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

#End Region

#End Region ' Left Operating Panel (Exterior View) (D1856)

#End Region ' Module 3LITE

End Class
