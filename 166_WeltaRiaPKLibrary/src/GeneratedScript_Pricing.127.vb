' Chooses and records a window's Base Price for price book PB7 by walking a tree of rule methods.
' Dispatcher methods test frame width, frame height, door model or product type and pass the same
' five arguments down to the matching branch. Leaf methods compare the base jamb depth answer and
' write a fixed amount into winPMC under "Base Price", then add a pricing-history entry.
' Frame-height branches depend on an IsAllPVCSill custom condition that is computed the first time
' it is needed and cached on winProps through the CF_IsAllPVCSill and CFNotSet_IsAllPVCSill pair,
' so every rule sharing that winProps reuses one evaluation. Each leaf writes at most once per
' call, and inputs that match no branch leave Base Price untouched.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "PB7"
    ''' <summary>
    ''' Splits on frame height with a limit that depends on the sill. The first test is true for a
    ''' height at or below 81.1875 without an all-PVC sill, or at or below 81.5 with one. The second
    ''' test is its exact complement among visible heights. For example, 81.3 goes to R82781 with an
    ''' all-PVC sill but to R82782 without one. When the height field is not visible, neither branch
    ''' runs.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64424(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Every test also checks visibility, so a hidden height field never triggers the custom
        ' condition or any price.
        Dim bCondition As Boolean = (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bCondition Then
            ' IsAllPVCSill is evaluated only once per winProps, and the flag is cleared right
            ' after so later blocks and other rules read the cached CF_IsAllPVCSill. The cache is
            ' not keyed on winPMC or the price book, so the first result stands until the flag is
            ' set back to True.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' A non-PVC sill uses the 81.1875 limit; a PVC sill makes this false and falls through
            ' to the 81.5 test below.
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            ' Reached for heights above 81.1875, for PVC sills at or below it, or when the field
            ' is hidden. Only a PVC sill at or below 81.5 passes: 81.4 with a PVC sill passes,
            ' while 81.4 without one stays false.
            bCondition = (winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        ' At most one of this call and the one at the end of the method runs, because the second
        ' test covers exactly the visible heights this one rejects.
        If bCondition Then
            GeneratePriceMods_PB7_R82781(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Mirror of the first test: true for a non-PVC sill above 81.1875 or a PVC sill above
        ' 81.5. A PVC sill at 81.3 fails both parts here because it belongs to the lower branch.
        bCondition = (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = (winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        ' When the height field is hidden, both tests are false and this method sets no Base Price
        ' at all.
        If bCondition Then
            GeneratePriceMods_PB7_R82782(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for the lower-height branch of R64424. It maps the base jamb depth answer to a flat
    ''' Base Price: 8075 for 5 3/8 or 5 1/2 inch, 8222 for 7 1/4 or 6 5/8 inch. Answers are compared
    ''' as exact strings including the inch mark, so any other text, Nothing included, sets no
    ''' price.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82781(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fltTempPrice As Single
        Dim fltPrice As Single
        ' The doubled quote inside each literal is a single inch-mark character, so the stored
        ' answer must end with a double quote to match.
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            fltPrice = 0
            ' Adding onto zero leaves fltPrice equal to the constant; whole amounts of this size
            ' stay exact in a Single.
            fltPrice += 8075                        'PriceColumn4
            ' fltTempPrice passes the same amount a second time to AddPricingHistory, so both
            ' logged amounts match what was set.
            fltTempPrice = fltPrice
            ' The two jamb depth tests cannot both hold, so only one SetPriceModValue and one
            ' history entry happen per call.
            winPMC.SetPriceModValue("Base Price", fltPrice)
            ' The -1 arguments and the "=" operator are the same for every entry. The integer
            ' before fltTempPrice differs per branch (64425 here, 64423 below), which is what
            ' tells the entries apart in the history.
            AddPricingHistory("Base Price", fltPrice, iUnit, -1, -1, -1, "=", 64425, fltTempPrice, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") Then
            fltPrice = 0
            fltPrice += 8222                        'PriceColumn4
            fltTempPrice = fltPrice
            winPMC.SetPriceModValue("Base Price", fltPrice)
            AddPricingHistory("Base Price", fltPrice, iUnit, -1, -1, -1, "=", 64423, fltTempPrice, False)
        End If
    End Sub

    ''' <summary>
    ''' Upper-height leaf of R64424, with the same jamb depth split as R82781 but amounts of 10557
    ''' and 10731. A non-PVC sill at height 81.3 with a 6 5/8 inch answer is sent here by R64424 and
    ''' gets a Base Price of 10731.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82782(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fltTempPrice As Single
        Dim fltPrice As Single
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            fltPrice = 0
            fltPrice += 10557                   'PriceColumn4
            fltTempPrice = fltPrice
            winPMC.SetPriceModValue("Base Price", fltPrice)
            AddPricingHistory("Base Price", fltPrice, iUnit, -1, -1, -1, "=", 75002, fltTempPrice, False)
        End If

        If (winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""") Then
            fltPrice = 0
            fltPrice += 10731                           'PriceColumn4
            fltTempPrice = fltPrice
            winPMC.SetPriceModValue("Base Price", fltPrice)
            AddPricingHistory("Base Price", fltPrice, iUnit, -1, -1, -1, "=", 75003, fltTempPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Same sill-dependent height split as R64424, but the lower branch goes to R82784 and the
    ''' upper one to R82783. The limits 81.1875 and 81.5 are repeated in each copy rather than
    ''' shared.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64430(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bCondition As Boolean = (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bCondition Then
            ' Shares the cache with R64424, so if both run on the same winProps, whichever first
            ' reaches a visible-height test evaluates the custom condition.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = (winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R82784(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The upper test mirrors the lower one, so for a visible height exactly one of R82784 and
        ' R82783 is called.
        bCondition = (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = (winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R82783(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Lower-height leaf of R64430: 9043 for the 5 3/8 or 5 1/2 inch answers and 9217 for 6 5/8 or
    ''' 7 1/4 inch. The pairs are listed in the opposite order to R82781, but the OrElse test is
    ''' equivalent.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82784(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fltTempPrice As Single
        Dim fltPrice As Single

        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            fltPrice = 0
            fltPrice += 9043                        'PriceColumn4
            fltTempPrice = fltPrice
            winPMC.SetPriceModValue("Base Price", fltPrice)
            AddPricingHistory("Base Price", fltPrice, iUnit, -1, -1, -1, "=", 64432, fltTempPrice, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            fltPrice = 0
            fltPrice += 9217                            'PriceColumn4
            fltTempPrice = fltPrice
            winPMC.SetPriceModValue("Base Price", fltPrice)
            AddPricingHistory("Base Price", fltPrice, iUnit, -1, -1, -1, "=", 64433, fltTempPrice, False)
        End If
    End Sub

    ''' <summary>
    ''' Upper-height leaf of R64430, with the same amounts as R82782 (10557 and 10731) but its own
    ''' history numbers 75004 and 75005, so the log still shows which rule fired.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82783(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fltTempPrice As Single
        Dim fltPrice As Single
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            fltPrice = 0
            fltPrice += 10557                   'PriceColumn4
            fltTempPrice = fltPrice
            winPMC.SetPriceModValue("Base Price", fltPrice)
            AddPricingHistory("Base Price", fltPrice, iUnit, -1, -1, -1, "=", 75004, fltTempPrice, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            fltPrice = 0
            fltPrice += 10731                               'PriceColumn4
            fltTempPrice = fltPrice
            winPMC.SetPriceModValue("Base Price", fltPrice)
            AddPricingHistory("Base Price", fltPrice, iUnit, -1, -1, -1, "=", 75005, fltTempPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Width dispatcher that runs before any height test. Widths above 0 and up to 116.1875 go to
    ''' R64437; widths above 116.1875 and up to 138.1875 go to R64440. A width of 120 picks R64440,
    ''' while zero, negative or over-138.1875 widths call neither and leave Base Price unchanged.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64436(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The > 0 guard keeps a width of zero or less from being priced as the narrow size.
        If (winProps.DV5_FrameWidthValue <= 116.1875 AndAlso winProps.DV5_FrameWidthValue > 0) Then
            GeneratePriceMods_PB7_R64437(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The ranges share the 116.1875 boundary, with <= on the lower side and > on the upper, so
        ' 116.1875 itself belongs to R64437 and no width reaches both.
        If (winProps.DV5_FrameWidthValue > 116.1875 AndAlso winProps.DV5_FrameWidthValue <= 138.1875) Then
            GeneratePriceMods_PB7_R64440(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Narrow-width copy of the sill-dependent height split: lower heights go to R82785 and upper
    ''' ones to R82786.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64437(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bCondition As Boolean = (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = (winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R82785(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Together with the block above, this complementary upper test gives each visible height
        ' exactly one of the two leaves.
        bCondition = (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = (winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R82786(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for narrow width and lower height, setting 9597 or 9744. Width 100 and height 80 with a
    ''' non-PVC sill and a 5 1/2 inch jamb depth arrive here through R64436 and R64437 and set Base
    ''' Price to 9597.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82785(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fltTempPrice As Single
        Dim fltPrice As Single
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            fltPrice = 0
            fltPrice += 9597                        'PriceColumn4
            fltTempPrice = fltPrice
            winPMC.SetPriceModValue("Base Price", fltPrice)
            AddPricingHistory("Base Price", fltPrice, iUnit, -1, -1, -1, "=", 64435, fltTempPrice, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            fltPrice = 0
            fltPrice += 9744                        'PriceColumn4
            fltTempPrice = fltPrice
            winPMC.SetPriceModValue("Base Price", fltPrice)
            AddPricingHistory("Base Price", fltPrice, iUnit, -1, -1, -1, "=", 64438, fltTempPrice, False)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for narrow width and upper height, setting 13201 for the 5 3/8 or 5 1/2 inch answers
    ''' and 13348 for 6 5/8 or 7 1/4 inch.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82786(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fltTempPrice As Single
        Dim fltPrice As Single
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            fltPrice = 0
            fltPrice += 13201                      'PriceColumn4
            fltTempPrice = fltPrice
            winPMC.SetPriceModValue("Base Price", fltPrice)
            AddPricingHistory("Base Price", fltPrice, iUnit, -1, -1, -1, "=", 75006, fltTempPrice, False)
        End If

        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            fltPrice = 0
            fltPrice += 13348                             'PriceColumn4
            fltTempPrice = fltPrice
            winPMC.SetPriceModValue("Base Price", fltPrice)
            AddPricingHistory("Base Price", fltPrice, iUnit, -1, -1, -1, "=", 75007, fltTempPrice, False)
        End If
    End Sub

    ''' <summary>
    ''' Wider-width copy of the height split, leading to R82787 below the limit and R82788 above it.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64440(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bCondition As Boolean = (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = (winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R82787(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' As in the other copies, a PVC sill between 81.1875 and 81.5 fails this test and is
        ' priced by the lower leaf instead.
        bCondition = (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = (winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R82788(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for wider width and lower height: 10096 for the shallower jamb pair and 10270 for the 6
    ''' 5/8 or 7 1/4 inch pair.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82787(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fltTempPrice As Single
        Dim fltPrice As Single
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            fltPrice = 0
            fltPrice += 10096                              'PriceColumn4
            fltTempPrice = fltPrice
            winPMC.SetPriceModValue("Base Price", fltPrice)
            AddPricingHistory("Base Price", fltPrice, iUnit, -1, -1, -1, "=", 64439, fltTempPrice, False)
        End If
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            fltPrice = 0
            fltPrice += 10270                              'PriceColumn4
            fltTempPrice = fltPrice
            winPMC.SetPriceModValue("Base Price", fltPrice)
            AddPricingHistory("Base Price", fltPrice, iUnit, -1, -1, -1, "=", 64441, fltTempPrice, False)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for wider width and upper height: 11726 and 11900, logged with 75008 and 75009.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82788(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fltTempPrice As Single
        Dim fltPrice As Single
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            fltPrice = 0
            fltPrice += 11726                   'PriceColumn4
            fltTempPrice = fltPrice
            winPMC.SetPriceModValue("Base Price", fltPrice)
            AddPricingHistory("Base Price", fltPrice, iUnit, -1, -1, -1, "=", 75008, fltTempPrice, False)
        End If

        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            fltPrice = 0
            fltPrice += 11900                             'PriceColumn4
            fltTempPrice = fltPrice
            winPMC.SetPriceModValue("Base Price", fltPrice)
            AddPricingHistory("Base Price", fltPrice, iUnit, -1, -1, -1, "=", 75009, fltTempPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Sets Base Price to 999998 on every call; the jamb depth answer and every other input are
    ''' ignored.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63004(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fltTempPrice As Single
        Dim fltPrice As Single
        ' Always taken; the block only keeps the same layout as the conditional leaves.
        If True Then
            fltPrice = 0
            fltPrice += 999998                   'PriceColumn4
            fltTempPrice = fltPrice
            winPMC.SetPriceModValue("Base Price", fltPrice)
            AddPricingHistory("Base Price", fltPrice, iUnit, -1, -1, -1, "=", 63665, fltTempPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Door model dispatcher whose two tests are exact complements, so every call reaches exactly
    ''' one of R62934 and R62935. Any answer other than "Cambered Top" or "Round Top", Nothing
    ''' included, goes to R62934.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R62983(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV38_Garden_DoorModelAnswer <> "Cambered Top" AndAlso winProps.QV38_Garden_DoorModelAnswer <> "Round Top" Then
            GeneratePriceMods_PB7_R62934(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV38_Garden_DoorModelAnswer = "Round Top" OrElse winProps.QV38_Garden_DoorModelAnswer = "Cambered Top" Then
            GeneratePriceMods_PB7_R62935(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Splits the remaining models by product type: CH_FentonCoreBuilding goes to R63035 and every
    ''' other type to R63034. The = and &lt;&gt; tests guarantee exactly one call.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R62934(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.iPType <> WeltaRia.ProductTypes.CH_FentonCoreBuilding Then
            GeneratePriceMods_PB7_R63034(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.iPType = WeltaRia.ProductTypes.CH_FentonCoreBuilding Then
            GeneratePriceMods_PB7_R63035(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
#End Region
End Class
