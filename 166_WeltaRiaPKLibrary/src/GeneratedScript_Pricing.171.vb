' Computes price modifications for one window unit under price book PB7, writing named values into
' the unit's PriceModContainer and logging each one through AddPricingHistory with the unit index.
' Two dispatchers use frame height and an all-PVC-sill test to pick a base-price routine, and the
' chosen routine then sets "Base Price" from the frame jamb depth answer. The sill test comes from
' CustomCondition and is cached on the WindowInfo_PB7 through CF_IsAllPVCSill and its CFNotSet
' flag, so it is evaluated on first need and then reused while the flag stays cleared. Other
' routines set nail fin, keylock and footlock amounts. A paint dispatcher chooses among paint
' routines by finish choice and an "ST-" color prefix, then doubles the handle paint amount for
' some slider types. Many rules also require the question or dimension they read to be visible via
' IsVisible.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


#Region "    PB7 GENERATEPRICEMODS Functions"

#Region "GeneratePriceMods_PB7_R82089"
    ''' <summary>
    ''' Chooses between two base-price routines for the same window by frame height and whether the
    ''' sill is all PVC. R82092 covers a non-PVC sill up to 81.1875 or a PVC sill up to 81.5, and
    ''' R82093 covers heights above those limits. Example: height 81.25 with a PVC sill fails the
    ''' first test because of the PVC check, passes the second since 81.25 &lt;= 81.5 and calls
    ''' R82092, then fails both upper tests, so only one routine runs. If the frame height dimension
    ''' is not visible, neither routine runs and the sill condition is not evaluated here.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82089(ByVal wsProps As WindowSetInfo_PB7, _
                        ByVal winProps As WindowInfo_PB7, _
                        ByVal gaProps As GrilleAppInfo_PB7, _
                        ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim bCondition As Boolean

        ' First test is height at most 81.1875 with a visible height dimension; the sill condition
        ' is consulted only once the height part passes.
        bCondition = CBool(winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bCondition Then
            ' Lazily evaluate the sill condition and cache it on winProps; clearing the CFNotSet
            ' flag stops later checks, here and in R82090, from calling CustomCondition again.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' The 81.1875 limit applies only when the sill is not all PVC, so a PVC sill at this
            ' height falls through to the looser test below.
            bCondition = winProps.CF_IsAllPVCSill = False
        End If
        ' Fallback allows a PVC sill up to 81.5. A non-PVC sill between 81.1875 and 81.5 also
        ' reaches here but fails the True check, which leaves it to the upper band.
        If Not bCondition Then
            bCondition = CBool(winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill = True
            End If
        End If
        If bCondition Then

            GeneratePriceMods_PB7_R82092(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Upper band mirrors the lower one: a non-PVC sill above 81.1875 or a PVC sill above 81.5
        ' calls R82093. Example: non-PVC at 81.25 passes here, so each visible height lands in
        ' exactly one band.
        bCondition = CBool(winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = winProps.CF_IsAllPVCSill = False
        End If
        If Not bCondition Then
            bCondition = CBool(winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill = True
            End If
        End If
        If bCondition Then

            GeneratePriceMods_PB7_R82093(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
#End Region

#Region "GeneratePriceMods_PB7_R82092"
    ''' <summary>
    ''' Sets "Base Price" for the lower height band from the jamb depth answer: 9829 for 5 1/2 or 5
    ''' 3/8 inch, and 9976 for 6 5/8 or 7 1/4 inch. The two answer pairs are disjoint, so at most
    ''' one branch runs, and any other answer, including an empty one, leaves "Base Price"
    ''' untouched. The doubled quote in each literal is the VB escape for a single inch mark, so the
    ''' answer must end with that character to match.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82092(ByVal wsProps As WindowSetInfo_PB7, _
                        ByVal winProps As WindowInfo_PB7, _
                        ByVal gaProps As GrilleAppInfo_PB7, _
                        ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim fPrice As Single
        Dim fHistoryAmount As Single

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse _
                    winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then

            ' The price is reset and then the constant is added, so the stored price and the
            ' logged history amount both equal the constant exactly. The "=" operator string
            ' passed to the history differs from the "x" used below where a value is multiplied.
            fPrice = 0

            fPrice += 9829
            fHistoryAmount = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, -1, -1, "=", 82152, fHistoryAmount, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
                    winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            fPrice = 0

            fPrice += 9976
            fHistoryAmount = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, -1, -1, "=", 82055, fHistoryAmount, False)
        End If
    End Sub
#End Region

#Region "GeneratePriceMods_PB7_R82093"
    ''' <summary>
    ''' Upper-band counterpart of R82092 with the same jamb depth pairs: 14989 for 5 1/2 or 5 3/8
    ''' inch, and 15136 for 6 5/8 or 7 1/4 inch. Other answers set nothing.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82093(ByVal wsProps As WindowSetInfo_PB7, _
                        ByVal winProps As WindowInfo_PB7, _
                        ByVal gaProps As GrilleAppInfo_PB7, _
                        ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim fPrice As Single
        Dim fHistoryAmount As Single

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse _
                    winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then

            fPrice = 0

            ' Same reset-and-add pattern as R82092; only the constant and the integer passed to
            ' the history call differ.
            fPrice += 14989
            fHistoryAmount = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, -1, -1, "=", 82153, fHistoryAmount, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
                    winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            fPrice = 0

            fPrice += 15136
            fHistoryAmount = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, -1, -1, "=", 82091, fHistoryAmount, False)
        End If
    End Sub
#End Region

#Region "GeneratePriceMods_PB7_R82090"
    ''' <summary>
    ''' Applies the same height and sill banding as R82089 and reuses the cached sill condition, but
    ''' routes to R82095 for the lower band and R82096 for the upper band. Example: a non-PVC sill
    ''' at exactly 81.1875 passes the first test and reaches R82095, while at 81.2 it fails both
    ''' lower tests and reaches R82096.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82090(ByVal wsProps As WindowSetInfo_PB7, _
                        ByVal winProps As WindowInfo_PB7, _
                        ByVal gaProps As GrilleAppInfo_PB7, _
                        ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim bCondition As Boolean

        bCondition = CBool(winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bCondition Then
            ' Whichever of R82089 or R82090 runs first on this window makes the CustomCondition
            ' call; the other reads the cached value.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = winProps.CF_IsAllPVCSill = False
        End If
        If Not bCondition Then
            bCondition = CBool(winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill = True
            End If
        End If
        If bCondition Then

            GeneratePriceMods_PB7_R82095(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        bCondition = CBool(winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = winProps.CF_IsAllPVCSill = False
        End If
        ' A PVC sill counts as upper band only above 81.5, which matches the lower band's 81.5
        ' ceiling, so no height is covered twice.
        If Not bCondition Then
            bCondition = CBool(winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill = True
            End If
        End If
        If bCondition Then

            GeneratePriceMods_PB7_R82096(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
#End Region

#Region "GeneratePriceMods_PB7_R82095"
    ''' <summary>
    ''' Lower-band base price for this dispatcher: 10533 for 5 1/2 or 5 3/8 inch jamb depth, and
    ''' 10707 for 6 5/8 or 7 1/4 inch. An unmatched answer leaves "Base Price" as it was.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82095(ByVal wsProps As WindowSetInfo_PB7, _
                        ByVal winProps As WindowInfo_PB7, _
                        ByVal gaProps As GrilleAppInfo_PB7, _
                        ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim fPrice As Single
        Dim fHistoryAmount As Single

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse _
                    winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then

            fPrice = 0

            fPrice += 10533
            fHistoryAmount = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, -1, -1, "=", 82154, fHistoryAmount, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
                    winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            fPrice = 0

            fPrice += 10707
            fHistoryAmount = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, -1, -1, "=", 82088, fHistoryAmount, False)
        End If
    End Sub
#End Region

#Region "GeneratePriceMods_PB7_R82096"
    ''' <summary>
    ''' Upper-band base price for this dispatcher: 16714 for 5 1/2 or 5 3/8 inch jamb depth, and
    ''' 16888 for 6 5/8 or 7 1/4 inch. As in the other base-price routines, the jamb depth answer is
    ''' compared without a visibility check.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82096(ByVal wsProps As WindowSetInfo_PB7, _
                        ByVal winProps As WindowInfo_PB7, _
                        ByVal gaProps As GrilleAppInfo_PB7, _
                        ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim fPrice As Single
        Dim fHistoryAmount As Single

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse _
                    winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then

            fPrice = 0

            fPrice += 16714
            fHistoryAmount = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, -1, -1, "=", 82155, fHistoryAmount, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
                    winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            fPrice = 0

            fPrice += 16888
            fHistoryAmount = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, -1, -1, "=", 82094, fHistoryAmount, False)
        End If
    End Sub
#End Region

#Region "GeneratePriceMods_PB7_R89682"
    ''' <summary>
    ''' Two independent add-ons that can both apply to the same window; each writes its own named
    ''' mod, so one never replaces the other.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R89682(ByVal wsProps As WindowSetInfo_PB7, _
                        ByVal winProps As WindowInfo_PB7, _
                        ByVal gaProps As GrilleAppInfo_PB7, _
                        ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim fPrice As Single
        Dim fHistoryAmount As Single

        ' The nail fin charge of 100 needs a visible frame width of at most 70.25 and a visible
        ' "Nail Fin Only" answer. Example: width 70.25 qualifies, while 70.3 sets nothing here.
        If CBool(winProps.DV5_FrameWidthValue <= 70.25 AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso _
            winProps.QV12_Frame_BrickmouldorNailFinAnswer = "Nail Fin Only" AndAlso IsVisible(winProps.Q12_Frame_BrickmouldorNailFin) Then

            fPrice = 0

            fPrice += 100
            fHistoryAmount = fPrice
            winPMC.SetPriceModValue("Nail Fin", fPrice)
            AddPricingHistory("Nail Fin", fPrice, iUnit, -1, -1, -1, "=", 89681, fHistoryAmount, False)
        End If
        ' The keylock charge of 120 needs both the "D" backplate lock and the keylock option
        ' answered and visible. The doubled quotes match a literal quote mark around D.
        If winProps.QV40_Hardware_LockTypeAnswer = "Standard w/ ""D"" Backplate" AndAlso IsVisible(winProps.Q40_Hardware_LockType) AndAlso _
            winProps.QV20_Hardware_KeyedOptionAnswer = "With Keylock" AndAlso IsVisible(winProps.Q20_Hardware_KeyedOption) Then

            fPrice = 0

            fPrice += 120
            fHistoryAmount = fPrice
            winPMC.SetPriceModValue("D With Keylock", fPrice)
            AddPricingHistory("D With Keylock", fPrice, iUnit, -1, -1, -1, "=", 89680, fHistoryAmount, False)
        End If
    End Sub
#End Region

#Region "GeneratePriceMods_PB7_R81836"
    ''' <summary>
    ''' Writes a Footlock value of 0 and logs it, with no condition on the window.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R81836(ByVal wsProps As WindowSetInfo_PB7, _
                        ByVal winProps As WindowInfo_PB7, _
                        ByVal gaProps As GrilleAppInfo_PB7, _
                        ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim fPrice As Single
        Dim fHistoryAmount As Single

        If True Then

            fPrice = 0

            fHistoryAmount = fPrice
            winPMC.SetPriceModValue("Footlock", fPrice)
            AddPricingHistory("Footlock", fPrice, iUnit, -1, -1, -1, "=", 81835, fHistoryAmount, False)
        End If
    End Sub
#End Region

#Region "GeneratePriceMods_PB7_R62987"
    ''' <summary>
    ''' Routes paint pricing by the paint answer and by whether the chosen color answer starts with
    ''' "ST-", compared case-insensitively under the invariant culture. A null or empty color counts
    ''' as not starting with "ST-". The IsNullOrEmpty test comes first, so short-circuiting keeps
    ''' StartsWith from running on Nothing. More than one routine can be called for a window, and
    ''' the handle step at the end runs after all of them.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R62987(ByVal wsProps As WindowSetInfo_PB7, _
                        ByVal winProps As WindowInfo_PB7, _
                        ByVal gaProps As GrilleAppInfo_PB7, _
                        ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' AndAlso binds tighter than OrElse, so this reads as Interior with a non-ST interior
        ' color, or Exterior with a non-ST exterior color. Each side needs its own color question
        ' visible.
        If winProps.QV48_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) AndAlso _
            (String.IsNullOrEmpty(winProps.QV49_ColorFinish_InteriorColorAnswer) OrElse Not CBool(winProps.QV49_ColorFinish_InteriorColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase))) AndAlso IsVisible(winProps.Q49_ColorFinish_InteriorColor) OrElse _
            winProps.QV48_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) AndAlso _
            (String.IsNullOrEmpty(winProps.QV50_ColorFinish_ExteriorColorAnswer) OrElse Not CBool(winProps.QV50_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase))) AndAlso IsVisible(winProps.Q50_ColorFinish_ExteriorColor) Then

            GeneratePriceMods_PB7_R64848(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' When both sides share a color, only the shared paint color answer is checked.
        If winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) AndAlso _
            (String.IsNullOrEmpty(winProps.QV52_ColorFinish_PaintColorAnswer) OrElse Not CBool(winProps.QV52_ColorFinish_PaintColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase))) AndAlso IsVisible(winProps.Q52_ColorFinish_PaintColor) Then

            GeneratePriceMods_PB7_R64850(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Different colors with neither one starting with "ST-". If just one of them does, this
        ' test fails and the ST rule further down applies instead.
        If winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) AndAlso _
            (String.IsNullOrEmpty(winProps.QV50_ColorFinish_ExteriorColorAnswer) OrElse Not CBool(winProps.QV50_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase))) AndAlso IsVisible(winProps.Q50_ColorFinish_ExteriorColor) AndAlso _
            (String.IsNullOrEmpty(winProps.QV49_ColorFinish_InteriorColorAnswer) OrElse Not CBool(winProps.QV49_ColorFinish_InteriorColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase))) AndAlso IsVisible(winProps.Q49_ColorFinish_InteriorColor) Then

            GeneratePriceMods_PB7_R64851(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' ST counterpart of the first rule: a present color starting with "ST-" on the chosen side
        ' calls R72376 instead of R64848. When that side's color question is visible, exactly one
        ' of the two runs.
        If winProps.QV48_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) AndAlso _
            (Not String.IsNullOrEmpty(winProps.QV49_ColorFinish_InteriorColorAnswer) AndAlso CBool(winProps.QV49_ColorFinish_InteriorColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase)) AndAlso IsVisible(winProps.Q49_ColorFinish_InteriorColor)) OrElse _
            winProps.QV48_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) AndAlso _
            (Not String.IsNullOrEmpty(winProps.QV50_ColorFinish_ExteriorColorAnswer) AndAlso CBool(winProps.QV50_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase)) AndAlso IsVisible(winProps.Q50_ColorFinish_ExteriorColor)) Then

            GeneratePriceMods_PB7_R72376(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' ST counterpart of the same-color rule, which calls R72379 where R64850 would otherwise
        ' apply.
        If (Not String.IsNullOrEmpty(winProps.QV52_ColorFinish_PaintColorAnswer) AndAlso CBool(winProps.QV52_ColorFinish_PaintColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase)) AndAlso IsVisible(winProps.Q52_ColorFinish_PaintColor)) AndAlso _
            winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) Then

            GeneratePriceMods_PB7_R72379(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' By precedence this reads as Different with an ST interior, or an ST exterior with
        ' Different, so either side starting with "ST-" is enough. Example: an exterior color
        ' starting with "ST-" and an empty interior fails R64851 above and calls R72380 here.
        If winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) AndAlso _
            (Not String.IsNullOrEmpty(winProps.QV49_ColorFinish_InteriorColorAnswer) AndAlso CBool(winProps.QV49_ColorFinish_InteriorColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase)) AndAlso IsVisible(winProps.Q49_ColorFinish_InteriorColor)) OrElse _
            (Not String.IsNullOrEmpty(winProps.QV50_ColorFinish_ExteriorColorAnswer) AndAlso CBool(winProps.QV50_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase)) AndAlso IsVisible(winProps.Q50_ColorFinish_ExteriorColor)) AndAlso _
            winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) Then

            GeneratePriceMods_PB7_R72380(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Precedence makes this a slider casement of any panel layout, or a slider whose visible
        ' operating-panel answer is "Left & Right Operating Panels".
        If winProps.iPType = ProductTypes.ptSliderCasement OrElse _
            winProps.iPType = ProductTypes.ptSlider AndAlso winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) Then

            Dim fPrice As Single
            Dim fHistoryAmount As Single

            ' Builds a factor of 2 and multiplies the current "Paint - Handle" value by it, so the
            ' handle paint amount is doubled in place; for example, 35 becomes 70. The history
            ' logs the factor 2 with operator "x". Because the value is read back, any step that
            ' sets "Paint - Handle" must run before this one for the doubling to include it.
            fPrice = 0
            fPrice += 2
            fHistoryAmount = fPrice
            fPrice *= winPMC.GetPriceModValue("Paint - Handle")
            winPMC.SetPriceModValue("Paint - Handle", fPrice)
            AddPricingHistory("Paint - Handle", fPrice, iUnit, -1, -1, -1, "x", 81826, fHistoryAmount, False)
        End If
    End Sub
#End Region

#End Region 'PB7 GENERATEPRICEMODS Functions

End Class
