' Rule methods that price a window unit. Each method tests answers and dimensions on winProps and
' then either writes a named price modifier into winPMC and logs it with AddPricingHistory, or
' passes the same five arguments on to another rule method. For the base price, R64390 picks a
' frame-width band and calls R64391 or R64394. Those pick a frame-height band, whose limit depends
' on the IsAllPVCSill custom condition, and call one of four leaf methods. Each leaf method sets
' "Base Price" from the jamb depth answer. The custom condition result is cached on winProps, so
' every method in the chain shares it, while R84671 prices low-E glass by a width lookup and
' R64938/R64939 route by product type.
Option Strict Off
Option Explicit On

Imports System.Runtime.InteropServices
Imports ZALDETIA.Data
Imports WeltaRia.Data
Imports WeltaRia
Imports WeltaRia.MessageCodes
Imports WeltaRia.Enumerations
Imports ZALDETIA.Language
Imports ZALDETIA.Tracing

Partial Public Class GeneratedScript_Pricing
Inherits WeltaRia.PKLibrary.NonCS_Pricing


#Region "Rule Methods"
    ''' <summary>
    ''' Sets "Base Price" from the jamb depth answer alone: 5 3/8" or 5 1/2" gives 9357, and 6 5/8"
    ''' or 7 1/4" gives 9531. Any other answer leaves the modifier untouched.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R79675(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer) 'Generate price modifiers| #79675


        Dim bRuleConditionsSatisfied As Boolean
        Dim fRulePrice As Single
        Dim fInputModelNumberPrice As Single
        Dim fInputModelNumberOverrideAdjustment As Single
        ' The match is an exact string compare that includes the trailing inch mark. An empty
        ' answer, or Nothing (which VB compares as empty), matches neither block.
        If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""")) Then bRuleConditionsSatisfied = True Else bRuleConditionsSatisfied = False

        If bRuleConditionsSatisfied = True Then

            ' Calculate the price

            fRulePrice = 0
            fRulePrice = fRulePrice + 9357

            ' Adjust the price if needed based on input model number
            fInputModelNumberPrice = fRulePrice


            winPMC.SetPriceModValue("Base Price", fRulePrice)

            ' The same rule price is passed both as the price and as the model-number price. Each
            ' branch passes its own number, so the two outcomes produce different history entries.
            AddPricingHistory("Base Price", fRulePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 74964, fInputModelNumberPrice, False)

        End If


        ' The flag is reassigned here, not carried over. Because one answer cannot equal both sets
        ' of strings, at most one of the two blocks runs.
        If ((winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""")) Then bRuleConditionsSatisfied = True Else bRuleConditionsSatisfied = False

        If bRuleConditionsSatisfied = True Then

            ' Calculate the price

            fRulePrice = 0
            fRulePrice = fRulePrice + 9531

            ' Adjust the price if needed based on input model number
            fInputModelNumberPrice = fRulePrice


            winPMC.SetPriceModValue("Base Price", fRulePrice)

            AddPricingHistory("Base Price", fRulePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 74965, fInputModelNumberPrice, False)

        End If
    End Sub

    ''' <summary>
    ''' Splits on frame width. Widths in (0, 116 3/16] go to R64391, and widths in (116 3/16, 138
    ''' 3/16] go to R64394. A width of zero or less, a width over 138.1875, or a hidden width field
    ''' triggers neither, so no base price is set.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64390(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer) 'Generate price modifiers| #64390


        Dim bRuleConditionsSatisfied As Boolean
        ' VB's / is floating-point division, so 3/16 is 0.1875 and the limit is 116.1875 rather
        ' than 116.
        If (((winProps.DV5_FrameWidthValue <= (116 + (3 / 16))) AndAlso IsVisible(winProps.D5_FrameWidthFree))) Then bRuleConditionsSatisfied = True Else bRuleConditionsSatisfied = False
        ' Runs only when the upper-bound test passed, adding the lower bound width > 0. A width of
        ' exactly 116.1875 belongs to this band, not the next.
        If bRuleConditionsSatisfied = True Then bRuleConditionsSatisfied = ((winProps.DV5_FrameWidthValue > 0) AndAlso IsVisible(winProps.D5_FrameWidthFree))

        If bRuleConditionsSatisfied = True Then

            GeneratePriceMods_PB7_R64391(wsProps, winProps, gaProps, winPMC, iUnit)

        End If


        ' This band starts just above the first band's limit, so the two calls below never both
        ' run for one width.
        If (((winProps.DV5_FrameWidthValue > (116 + (3 / 16))) AndAlso IsVisible(winProps.D5_FrameWidthFree))) Then bRuleConditionsSatisfied = True Else bRuleConditionsSatisfied = False
        ' Caps the band at 138.1875. For example, a width of 120 passes both tests and goes to
        ' R64394, while 140 passes the first test but fails this one.
        If bRuleConditionsSatisfied = True Then bRuleConditionsSatisfied = ((winProps.DV5_FrameWidthValue <= (138 + (3 / 16))) AndAlso IsVisible(winProps.D5_FrameWidthFree))

        If bRuleConditionsSatisfied = True Then

            GeneratePriceMods_PB7_R64394(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
    End Sub

    ''' <summary>
    ''' Chooses the height band for the narrower widths and calls R79676 for short frames or R79677
    ''' for tall ones. The height limit is 81 3/16 when the sill is not all PVC and 81 1/2 when it
    ''' is, and the result is decided by two attempts per band.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64391(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer) 'Generate price modifiers| #64391


        Dim bRuleConditionsSatisfied As Boolean
        If (((winProps.DV24_FrameHeightValue <= (81 + (3 / 16))) AndAlso IsVisible(winProps.D24_FrameHeightFree))) Then bRuleConditionsSatisfied = True Else bRuleConditionsSatisfied = False
        If bRuleConditionsSatisfied = True Then
            ' The IsAllPVCSill custom condition is evaluated at most once per winProps. The
            ' CFNotSet flag is cleared after the first call, and later checks here or in R64394
            ' reuse the cached CF value. It is computed only when a height test has passed.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' First attempt: within the 81 3/16 limit, this band applies only when the sill is not
            ' all PVC.
            bRuleConditionsSatisfied = Not (winProps.CF_IsAllPVCSill)
        End If
        ' Second attempt, reached when the first failed for either reason. It uses the looser 81
        ' 1/2 limit but now requires an all-PVC sill.
        If Not bRuleConditionsSatisfied Then
            If (((winProps.DV24_FrameHeightValue <= (81 + (1 / 2))) AndAlso IsVisible(winProps.D24_FrameHeightFree))) Then bRuleConditionsSatisfied = True Else bRuleConditionsSatisfied = False
            If bRuleConditionsSatisfied = True Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bRuleConditionsSatisfied = winProps.CF_IsAllPVCSill
            End If
        End If

        ' For example, a height of 81.3 with an all-PVC sill fails the first attempt on height,
        ' then passes the second (81.3 ≤ 81.5 and the sill is PVC), so R79676 runs. Without a PVC
        ' sill, the second attempt yields False, and the tall band below takes it instead.
        If bRuleConditionsSatisfied = True Then

            GeneratePriceMods_PB7_R79676(wsProps, winProps, gaProps, winPMC, iUnit)

        End If


        ' This mirrors the short band with the comparisons reversed, so for a visible height
        ' exactly one of the two calls runs. With an all-PVC sill, heights in (81.1875, 81.5] stay
        ' in the short band.
        If (((winProps.DV24_FrameHeightValue > (81 + (3 / 16))) AndAlso IsVisible(winProps.D24_FrameHeightFree))) Then bRuleConditionsSatisfied = True Else bRuleConditionsSatisfied = False
        If bRuleConditionsSatisfied = True Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bRuleConditionsSatisfied = Not (winProps.CF_IsAllPVCSill)
        End If
        ' Fallback for all-PVC sills, which count as tall only above 81 1/2.
        If Not bRuleConditionsSatisfied Then
            If (((winProps.DV24_FrameHeightValue > (81 + (1 / 2))) AndAlso IsVisible(winProps.D24_FrameHeightFree))) Then bRuleConditionsSatisfied = True Else bRuleConditionsSatisfied = False
            If bRuleConditionsSatisfied = True Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bRuleConditionsSatisfied = winProps.CF_IsAllPVCSill
            End If
        End If

        If bRuleConditionsSatisfied = True Then

            GeneratePriceMods_PB7_R79677(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
    End Sub

    ''' <summary>
    ''' Leaf for the narrow, short band: 8141 for the 5 3/8" and 5 1/2" jamb depths, or 8288 for 6
    ''' 5/8" and 7 1/4". Other answers set nothing.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R79676(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer) 'Generate price modifiers| #79676


        Dim bRuleConditionsSatisfied As Boolean
        Dim fRulePrice As Single
        Dim fInputModelNumberPrice As Single
        Dim fInputModelNumberOverrideAdjustment As Single
        If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""")) Then bRuleConditionsSatisfied = True Else bRuleConditionsSatisfied = False

        If bRuleConditionsSatisfied = True Then

            ' Calculate the price

            fRulePrice = 0
            fRulePrice = fRulePrice + 8141

            ' Adjust the price if needed based on input model number
            fInputModelNumberPrice = fRulePrice


            winPMC.SetPriceModValue("Base Price", fRulePrice)

            AddPricingHistory("Base Price", fRulePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64392, fInputModelNumberPrice, False)

        End If


        If ((winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""")) Then bRuleConditionsSatisfied = True Else bRuleConditionsSatisfied = False

        If bRuleConditionsSatisfied = True Then

            ' Calculate the price

            fRulePrice = 0
            fRulePrice = fRulePrice + 8288

            ' Adjust the price if needed based on input model number
            fInputModelNumberPrice = fRulePrice


            winPMC.SetPriceModValue("Base Price", fRulePrice)

            AddPricingHistory("Base Price", fRulePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64389, fInputModelNumberPrice, False)

        End If
    End Sub

    ''' <summary>
    ''' Leaf for the narrow, tall band: 9528 for the 5 3/8" and 5 1/2" jamb depths, or 9675 for 6
    ''' 5/8" and 7 1/4".
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R79677(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer) 'Generate price modifiers| #79677


        Dim bRuleConditionsSatisfied As Boolean
        Dim fRulePrice As Single
        Dim fInputModelNumberPrice As Single
        Dim fInputModelNumberOverrideAdjustment As Single
        If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""")) Then bRuleConditionsSatisfied = True Else bRuleConditionsSatisfied = False

        If bRuleConditionsSatisfied = True Then

            ' Calculate the price

            fRulePrice = 0
            fRulePrice = fRulePrice + 9528

            ' Adjust the price if needed based on input model number
            fInputModelNumberPrice = fRulePrice


            winPMC.SetPriceModValue("Base Price", fRulePrice)

            AddPricingHistory("Base Price", fRulePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 74966, fInputModelNumberPrice, False)

        End If


        If ((winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""")) Then bRuleConditionsSatisfied = True Else bRuleConditionsSatisfied = False

        If bRuleConditionsSatisfied = True Then

            ' Calculate the price

            fRulePrice = 0
            fRulePrice = fRulePrice + 9675

            ' Adjust the price if needed based on input model number
            fInputModelNumberPrice = fRulePrice


            winPMC.SetPriceModValue("Base Price", fRulePrice)

            AddPricingHistory("Base Price", fRulePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 74967, fInputModelNumberPrice, False)

        End If
    End Sub

    ''' <summary>
    ''' Same height and sill split as R64391, applied to the wider band (116 3/16 to 138 3/16). It
    ''' calls R79678 for short frames and R79679 for tall ones, and shares the cached IsAllPVCSill
    ''' value on winProps.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64394(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer) 'Generate price modifiers| #64394


        Dim bRuleConditionsSatisfied As Boolean
        ' The limits match R64391: 81.1875 without an all-PVC sill and 81.5 with one.
        If (((winProps.DV24_FrameHeightValue <= (81 + (3 / 16))) AndAlso IsVisible(winProps.D24_FrameHeightFree))) Then bRuleConditionsSatisfied = True Else bRuleConditionsSatisfied = False
        If bRuleConditionsSatisfied = True Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bRuleConditionsSatisfied = Not (winProps.CF_IsAllPVCSill)
        End If
        If Not bRuleConditionsSatisfied Then
            If (((winProps.DV24_FrameHeightValue <= (81 + (1 / 2))) AndAlso IsVisible(winProps.D24_FrameHeightFree))) Then bRuleConditionsSatisfied = True Else bRuleConditionsSatisfied = False
            If bRuleConditionsSatisfied = True Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bRuleConditionsSatisfied = winProps.CF_IsAllPVCSill
            End If
        End If

        If bRuleConditionsSatisfied = True Then

            GeneratePriceMods_PB7_R79678(wsProps, winProps, gaProps, winPMC, iUnit)

        End If


        ' The tall band mirrors the short one, so at most one of R79678 and R79679 runs.
        If (((winProps.DV24_FrameHeightValue > (81 + (3 / 16))) AndAlso IsVisible(winProps.D24_FrameHeightFree))) Then bRuleConditionsSatisfied = True Else bRuleConditionsSatisfied = False
        If bRuleConditionsSatisfied = True Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bRuleConditionsSatisfied = Not (winProps.CF_IsAllPVCSill)
        End If
        If Not bRuleConditionsSatisfied Then
            If (((winProps.DV24_FrameHeightValue > (81 + (1 / 2))) AndAlso IsVisible(winProps.D24_FrameHeightFree))) Then bRuleConditionsSatisfied = True Else bRuleConditionsSatisfied = False
            If bRuleConditionsSatisfied = True Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bRuleConditionsSatisfied = winProps.CF_IsAllPVCSill
            End If
        End If

        If bRuleConditionsSatisfied = True Then

            GeneratePriceMods_PB7_R79679(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
    End Sub

    ''' <summary>
    ''' Leaf for the wide, short band: 8629 for the 5 3/8" and 5 1/2" jamb depths, or 8803 for 6
    ''' 5/8" and 7 1/4".
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R79678(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer) 'Generate price modifiers| #79678


        Dim bRuleConditionsSatisfied As Boolean
        Dim fRulePrice As Single
        Dim fInputModelNumberPrice As Single
        Dim fInputModelNumberOverrideAdjustment As Single
        If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""")) Then bRuleConditionsSatisfied = True Else bRuleConditionsSatisfied = False

        If bRuleConditionsSatisfied = True Then

            ' Calculate the price

            fRulePrice = 0
            fRulePrice = fRulePrice + 8629

            ' Adjust the price if needed based on input model number
            fInputModelNumberPrice = fRulePrice


            winPMC.SetPriceModValue("Base Price", fRulePrice)

            AddPricingHistory("Base Price", fRulePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64393, fInputModelNumberPrice, False)

        End If


        If ((winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""")) Then bRuleConditionsSatisfied = True Else bRuleConditionsSatisfied = False

        If bRuleConditionsSatisfied = True Then

            ' Calculate the price

            fRulePrice = 0
            fRulePrice = fRulePrice + 8803

            ' Adjust the price if needed based on input model number
            fInputModelNumberPrice = fRulePrice


            winPMC.SetPriceModValue("Base Price", fRulePrice)

            AddPricingHistory("Base Price", fRulePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64395, fInputModelNumberPrice, False)

        End If
    End Sub

    ''' <summary>
    ''' Leaf for the wide, tall band: 10145 for the 5 3/8" and 5 1/2" jamb depths, or 10319 for 6
    ''' 5/8" and 7 1/4", the highest of the four leaf prices.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R79679(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer) 'Generate price modifiers| #79679


        Dim bRuleConditionsSatisfied As Boolean
        Dim fRulePrice As Single
        Dim fInputModelNumberPrice As Single
        Dim fInputModelNumberOverrideAdjustment As Single
        If ((winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""")) Then bRuleConditionsSatisfied = True Else bRuleConditionsSatisfied = False

        If bRuleConditionsSatisfied = True Then

            ' Calculate the price

            fRulePrice = 0
            fRulePrice = fRulePrice + 10145

            ' Adjust the price if needed based on input model number
            fInputModelNumberPrice = fRulePrice


            winPMC.SetPriceModValue("Base Price", fRulePrice)

            AddPricingHistory("Base Price", fRulePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 74968, fInputModelNumberPrice, False)

        End If


        If ((winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""")) Then bRuleConditionsSatisfied = True Else bRuleConditionsSatisfied = False

        If bRuleConditionsSatisfied = True Then

            ' Calculate the price

            fRulePrice = 0
            fRulePrice = fRulePrice + 10319

            ' Adjust the price if needed based on input model number
            fInputModelNumberPrice = fRulePrice


            winPMC.SetPriceModValue("Base Price", fRulePrice)

            AddPricingHistory("Base Price", fRulePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 74969, fInputModelNumberPrice, False)

        End If
    End Sub

    ''' <summary>
    ''' Sets the "Low E Argon Glass" modifier. Each sliding product type gets its own width-based
    ''' lookup table, and the "V-Groove, Low-E/Argon" answer is excluded in every branch. A final
    ''' block records a zero price for series 5 tall Standard-branded units. The blocks are
    ''' independent checks run in order, so more than one can write the same modifier.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R84671(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer) 'Generate price modifiers| #84671


        Dim bRuleConditionsSatisfied As Boolean
        Dim fRulePrice As Single
        Dim fInputModelNumberPrice As Single
        Dim fInputModelNumberOverrideAdjustment As Single
        ' The exclusion is tested before the null guard. This is harmless because VB's <> treats
        ' Nothing as an empty string and does not throw.
        If ((winProps.iPType = ProductTypes.lanbenoSlider) AndAlso winProps.QV36_Glass_GlassTypeAnswer <> "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q36_Glass_GlassType)) Then bRuleConditionsSatisfied = True Else bRuleConditionsSatisfied = False
        ' String.IsNullOrEmpty must come before IndexOf, which would fail on Nothing. The
        ' ignore-case compare lets answers with "low-e" in any casing qualify.
        If bRuleConditionsSatisfied = True Then bRuleConditionsSatisfied = ((Not String.IsNullOrEmpty(winProps.QV36_Glass_GlassTypeAnswer) AndAlso winProps.QV36_Glass_GlassTypeAnswer.IndexOf("Low-E", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso IsVisible(winProps.Q36_Glass_GlassType))

        If bRuleConditionsSatisfied = True Then

            ' Calculate the price

            Dim Width As Single
            ' The price comes from the containing unit's width, not from the frame-width answer
            ' used by the base-price rules.
            Width = winPMC.ContainingUnit.Width
            ' The table is looked up by width with the second dimension passed as zero, under the
            ' current price book.
            fRulePrice = DataAccess.LookupPricingDim("Slider Ren S2 Glass Option Low E", "0", Width, 0.0F, 0, m_iPriceBookID)

            ' Adjust the price if needed based on input model number
            fInputModelNumberPrice = fRulePrice


            winPMC.SetPriceModValue("Low E Argon Glass", fRulePrice)

            AddPricingHistory("Low E Argon Glass", fRulePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 63315, fInputModelNumberPrice, False)

        End If


        ' Only two-panel sliders whose operating panel is neither center-left nor center-right
        ' reach the "triple" table. Unlike the single-slider block, no visibility test is made on
        ' the glass question.
        If ((winProps.iPType = ProductTypes.lanbenoTwoPanelSlider) AndAlso (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right")) Then bRuleConditionsSatisfied = True Else bRuleConditionsSatisfied = False
        ' This is chained rather than combined with the previous line, so each test runs only if
        ' the earlier ones passed.
        If bRuleConditionsSatisfied = True Then bRuleConditionsSatisfied = (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left")
        If bRuleConditionsSatisfied = True Then bRuleConditionsSatisfied = ((Not String.IsNullOrEmpty(winProps.QV36_Glass_GlassTypeAnswer) AndAlso winProps.QV36_Glass_GlassTypeAnswer.IndexOf("low-E", StringComparison.InvariantCultureIgnoreCase) >= 0))
        If bRuleConditionsSatisfied = True Then bRuleConditionsSatisfied = (winProps.QV36_Glass_GlassTypeAnswer <> "V-Groove, Low-E/Argon")

        If bRuleConditionsSatisfied = True Then

            ' Calculate the price

            Dim Width As Single
            Width = winPMC.ContainingUnit.Width
            fRulePrice = DataAccess.LookupPricingDim("Slider Ren S2 Glass Option Low E triple", "0", Width, 0.0F, 0, m_iPriceBookID)

            ' Adjust the price if needed based on input model number
            fInputModelNumberPrice = fRulePrice


            winPMC.SetPriceModValue("Low E Argon Glass", fRulePrice)

            AddPricingHistory("Low E Argon Glass", fRulePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 72975, fInputModelNumberPrice, False)

        End If


        ' Center-operating two-panel sliders use the "triple OXO" table instead. This block and
        ' the previous one split on the same answer, so at most one of them runs.
        If ((winProps.iPType = ProductTypes.lanbenoTwoPanelSlider) AndAlso (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left")) Then bRuleConditionsSatisfied = True Else bRuleConditionsSatisfied = False
        If bRuleConditionsSatisfied = True Then bRuleConditionsSatisfied = ((Not String.IsNullOrEmpty(winProps.QV36_Glass_GlassTypeAnswer) AndAlso winProps.QV36_Glass_GlassTypeAnswer.IndexOf("low-E", StringComparison.InvariantCultureIgnoreCase) >= 0))
        If bRuleConditionsSatisfied = True Then bRuleConditionsSatisfied = (winProps.QV36_Glass_GlassTypeAnswer <> "V-Groove, Low-E/Argon")
        ' Center-right is tried only when the center-left chain failed. Either side leads to the
        ' same lookup, with the same low-E and V-Groove tests.
        If Not bRuleConditionsSatisfied Then

            If ((winProps.iPType = ProductTypes.lanbenoTwoPanelSlider) AndAlso (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right")) Then bRuleConditionsSatisfied = True Else bRuleConditionsSatisfied = False
            If bRuleConditionsSatisfied = True Then bRuleConditionsSatisfied = ((Not String.IsNullOrEmpty(winProps.QV36_Glass_GlassTypeAnswer) AndAlso winProps.QV36_Glass_GlassTypeAnswer.IndexOf("low-E", StringComparison.InvariantCultureIgnoreCase) >= 0))
            If bRuleConditionsSatisfied = True Then bRuleConditionsSatisfied = (winProps.QV36_Glass_GlassTypeAnswer <> "V-Groove, Low-E/Argon")
        End If
        ' The flag is tested directly here, with no "= True". This is the same Boolean test the
        ' other blocks use.
        If bRuleConditionsSatisfied Then

            ' Calculate the price

            Dim Width As Single
            Width = winPMC.ContainingUnit.Width
            fRulePrice = DataAccess.LookupPricingDim("Slider Ren S2 Glass Option Low E triple OXO", "0", Width, 0.0F, 0, m_iPriceBookID)

            ' Adjust the price if needed based on input model number
            fInputModelNumberPrice = fRulePrice


            winPMC.SetPriceModValue("Low E Argon Glass", fRulePrice)

            AddPricingHistory("Low E Argon Glass", fRulePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 72974, fInputModelNumberPrice, False)

        End If


        ' Quad sliders require the glass question to be visible both here and in the V-Groove test
        ' on the next line.
        If ((winProps.iPType = ProductTypes.lanbenoQuadSlider) AndAlso (Not String.IsNullOrEmpty(winProps.QV36_Glass_GlassTypeAnswer) AndAlso winProps.QV36_Glass_GlassTypeAnswer.IndexOf("low-E", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso IsVisible(winProps.Q36_Glass_GlassType)) Then bRuleConditionsSatisfied = True Else bRuleConditionsSatisfied = False
        If bRuleConditionsSatisfied = True Then bRuleConditionsSatisfied = (winProps.QV36_Glass_GlassTypeAnswer <> "V-Groove, Low-E/Argon") AndAlso IsVisible(winProps.Q36_Glass_GlassType)

        If bRuleConditionsSatisfied = True Then

            ' Calculate the price

            Dim Width As Single
            Width = winPMC.ContainingUnit.Width
            fRulePrice = DataAccess.LookupPricingDim("Slider Ren S2 Glass Option Low E Quad", "0", Width, 0.0F, 0, m_iPriceBookID)

            ' Adjust the price if needed based on input model number
            fInputModelNumberPrice = fRulePrice


            winPMC.SetPriceModValue("Low E Argon Glass", fRulePrice)

            AddPricingHistory("Low E Argon Glass", fRulePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 66218, fInputModelNumberPrice, False)

        End If


        ' This block does not check product type, so it can match after one of the glass blocks
        ' above has already run. It requires series 5 with a visible frame height over 81 3/16.
        If ((winProps.iSeriesID = 5) AndAlso (winProps.DV24_FrameHeightValue > (81 + (3 / 16))) AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then bRuleConditionsSatisfied = True Else bRuleConditionsSatisfied = False
        ' Only the exact "Standard" branding answer, on a visible branding question, qualifies.
        If bRuleConditionsSatisfied = True Then bRuleConditionsSatisfied = (winProps.QV35_UnitType_ProductBrandingAnswer = "Standard") AndAlso IsVisible(winProps.Q35_UnitType_ProductBranding)

        If bRuleConditionsSatisfied = True Then

            ' Calculate the price

            fRulePrice = 0
            ' No lookup is made, so the modifier is written as zero. Since this is the method's
            ' last write, a matching unit leaves here with "Low E Argon Glass" at 0.
            fInputModelNumberPrice = fRulePrice


            winPMC.SetPriceModValue("Low E Argon Glass", fRulePrice)

            AddPricingHistory("Low E Argon Glass", fRulePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 83600, fInputModelNumberPrice, False)

        End If
    End Sub

    ''' <summary>
    ''' Sets "Base Price" to the fixed value 999998 with no real condition, and records it in the
    ''' history under its own number.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R62946(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer) 'Generate price modifiers| #62946


        Dim bRuleConditionsSatisfied As Boolean
        Dim fRulePrice As Single
        Dim fInputModelNumberPrice As Single
        Dim fInputModelNumberOverrideAdjustment As Single
        ' 1 = 1 is always true, so the block below runs on every call.
        If (1 = 1) Then bRuleConditionsSatisfied = True Else bRuleConditionsSatisfied = False

        If bRuleConditionsSatisfied = True Then

            ' Calculate the price

            fRulePrice = 0
            fRulePrice = fRulePrice + 999998

            ' Adjust the price if needed based on input model number
            fInputModelNumberPrice = fRulePrice


            winPMC.SetPriceModValue("Base Price", fRulePrice)

            AddPricingHistory("Base Price", fRulePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 63868, fInputModelNumberPrice, False)

        End If
    End Sub

    ''' <summary>
    ''' First routing step by product type. Transom pictures go to R65739, and every other type goes
    ''' to R64939.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64938(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer) 'Generate price modifiers| #64938


        Dim bRuleConditionsSatisfied As Boolean
        ' The two tests are exact complements, so exactly one of the two calls runs.
        If (winProps.iPType <> ProductTypes.lanbenoTransomPicture) Then bRuleConditionsSatisfied = True Else bRuleConditionsSatisfied = False

        If bRuleConditionsSatisfied = True Then

            GeneratePriceMods_PB7_R64939(wsProps, winProps, gaProps, winPMC, iUnit)

        End If


        If (winProps.iPType = ProductTypes.lanbenoTransomPicture) Then bRuleConditionsSatisfied = True Else bRuleConditionsSatisfied = False

        If bRuleConditionsSatisfied = True Then

            GeneratePriceMods_PB7_R65739(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
    End Sub

    ''' <summary>
    ''' Routes sliding products to their own rule methods: single sliders to R64940, two-panel
    ''' sliders to R64954, and quad sliders to R64982. Any other product type matches no branch, and
    ''' nothing is priced here.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64939(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer) 'Generate price modifiers| #64939


        Dim bRuleConditionsSatisfied As Boolean
        If (winProps.iPType = ProductTypes.lanbenoSlider) Then bRuleConditionsSatisfied = True Else bRuleConditionsSatisfied = False

        If bRuleConditionsSatisfied = True Then

            GeneratePriceMods_PB7_R64940(wsProps, winProps, gaProps, winPMC, iUnit)

        End If


        ' Each test reassigns the flag from the product type alone. Since iPType has one value, at
        ' most one call runs.
        If (winProps.iPType = ProductTypes.lanbenoTwoPanelSlider) Then bRuleConditionsSatisfied = True Else bRuleConditionsSatisfied = False

        If bRuleConditionsSatisfied = True Then

            GeneratePriceMods_PB7_R64954(wsProps, winProps, gaProps, winPMC, iUnit)

        End If


        ' Quad sliders are the last case. No default branch follows, so unmatched types return
        ' with winPMC unchanged by this method.
        If (winProps.iPType = ProductTypes.lanbenoQuadSlider) Then bRuleConditionsSatisfied = True Else bRuleConditionsSatisfied = False

        If bRuleConditionsSatisfied = True Then

            GeneratePriceMods_PB7_R64982(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
    End Sub
#End Region

End Class
