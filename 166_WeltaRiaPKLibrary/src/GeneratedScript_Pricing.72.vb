' Sets and scales named price modifiers in a window's PriceModContainer, based on the answers and
' frame dimensions held in a WindowInfo_PB4. Each method tests conditions on winProps and computes
' a Single amount in one of three ways: a fixed constant, a constant factor times the value
' already stored, or a lookup keyed on the containing unit's width. It writes that amount with
' SetPriceModValue and logs it with AddPricingHistory, together with an operator ("=" or "x") and
' a rule number. Several blocks write the same key, so the last write wins, and the multiplying
' method depends on values set before it runs. Some methods only pick which other method to call
' from an answer string, and custom-condition results are cached on winProps between calls. The
' WeltaRia.Data import is compiled only when Pocket_PC is not defined.
#If Not Pocket_PC Then
Imports WeltaRia.Data
#End If

Partial Public Class GeneratedScript_Pricing
    Inherits WeltaRia.PKLibrary.NonCS_Pricing

#Region "Generated Pricing Methods"

    ''' <summary>
    ''' Sets Base Price from a stepped width table of six bands. Each band is open at the bottom and
    ''' closed at the top: (0, 59.375], (59.375, 70.375], (70.375, 83.375], (83.375, 94.25], (94.25,
    ''' 102.4375] and (102.4375, 121.9375]. The bands do not overlap, so at most one block runs.
    ''' Widths at or below 0 or above 121.9375, or a hidden width question, match no band, and Base
    ''' Price keeps whatever value it already had. For example, width 83.375 gives 1700 and width
    ''' 83.4 gives 1919.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R61120(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'CONDITIONAL PRICING
        If ((winProps.DV9_FrameWidthValue <= 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree))) AndAlso (winProps.DV9_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) Then
            'TYPE: 
            'VALUE1:  16
            'PRICENUM: 61114
            'VIRTUAL: True
            'Category: FIXED TYPE
            'Dimension Code: WIN.DV9_FrameWidthValue
            Dim dFixAL As Single
            ' dFixBL builds the amount and dFixAL keeps a copy for the history record; in these
            ' fixed "=" blocks the two always end up equal.
            Dim dFixBL As Single

            ' Starting from 0 and then adding the constant is the same shape the multiply blocks
            ' use, so the constant alone becomes the amount here.
            dFixBL = 0

            ' Width 59.375 itself lands in this first band, because the next band's lower bound is
            ' strict (> 59.375).
            dFixBL += 1209


            ' Copies the amount before any further change, so the history receives the value that
            ' was written.
            dFixAL = dFixBL
            ' An "=" block replaces any Base Price stored earlier instead of adding to it.
            winPMC.SetPriceModValue("Base Price", dFixBL)
            ' Records the key, the amount, the unit index, the "=" operator, rule 61114 and the
            ' copied amount; the three -1 arguments are fixed in every call in this file.
            Me.AddPricingHistory("Base Price", dFixBL, iUnit, -1, -1, -1, "=", 61114, dFixAL, False)
        End If

        'CONDITIONAL PRICING
        If ((winProps.DV9_FrameWidthValue <= 70.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree))) AndAlso (winProps.DV9_FrameWidthValue > 59.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) Then
            'TYPE: 
            'VALUE1:  16
            'PRICENUM: 61115
            'VIRTUAL: True
            'Category: FIXED TYPE
            'Dimension Code: WIN.DV9_FrameWidthValue
            Dim dFixAL As Single
            ' Covers widths above 59.375 up to and including 70.375; a width of 65 gets 1296.
            Dim dFixBL As Single

            dFixBL = 0

            ' All band limits in this method are multiples of 1/16, so they are exact in binary
            ' floating point and rounding of the constants cannot shift a boundary.
            dFixBL += 1296


            dFixAL = dFixBL
            winPMC.SetPriceModValue("Base Price", dFixBL)
            Me.AddPricingHistory("Base Price", dFixBL, iUnit, -1, -1, -1, "=", 61115, dFixAL, False)
        End If

        'CONDITIONAL PRICING
        If ((winProps.DV9_FrameWidthValue <= 83.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree))) AndAlso (winProps.DV9_FrameWidthValue > 70.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) Then
            'TYPE: 
            'VALUE1:  16
            'PRICENUM: 61116
            'VIRTUAL: True
            'Category: FIXED TYPE
            'Dimension Code: WIN.DV9_FrameWidthValue
            Dim dFixAL As Single
            Dim dFixBL As Single

            dFixBL = 0

            ' Example: a width of 75.5 falls in (70.375, 83.375] and gets 1700.
            dFixBL += 1700


            dFixAL = dFixBL
            winPMC.SetPriceModValue("Base Price", dFixBL)
            Me.AddPricingHistory("Base Price", dFixBL, iUnit, -1, -1, -1, "=", 61116, dFixAL, False)
        End If

        'CONDITIONAL PRICING
        If ((winProps.DV9_FrameWidthValue <= 94.25) AndAlso (IsVisible(winProps.D9_FrameWidthFree))) AndAlso (winProps.DV9_FrameWidthValue > 83.375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) Then
            'TYPE: 
            'VALUE1:  16
            'PRICENUM: 61111
            'VIRTUAL: True
            'Category: FIXED TYPE
            'Dimension Code: WIN.DV9_FrameWidthValue
            Dim dFixAL As Single
            Dim dFixBL As Single

            dFixBL = 0

            ' A width of 94.25 still gets 1919, because this band's upper limit is inclusive.
            dFixBL += 1919


            dFixAL = dFixBL
            winPMC.SetPriceModValue("Base Price", dFixBL)
            Me.AddPricingHistory("Base Price", dFixBL, iUnit, -1, -1, -1, "=", 61111, dFixAL, False)
        End If

        'CONDITIONAL PRICING
        If ((winProps.DV9_FrameWidthValue <= 102.4375) AndAlso (IsVisible(winProps.D9_FrameWidthFree))) AndAlso (winProps.DV9_FrameWidthValue > 94.25) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) Then
            'TYPE: 
            'VALUE1:  16
            'PRICENUM: 61112
            'VIRTUAL: True
            'Category: FIXED TYPE
            'Dimension Code: WIN.DV9_FrameWidthValue
            Dim dFixAL As Single
            Dim dFixBL As Single

            dFixBL = 0

            ' Covers (94.25, 102.4375]; a width of 100 gets 2271.
            dFixBL += 2271


            dFixAL = dFixBL
            winPMC.SetPriceModValue("Base Price", dFixBL)
            Me.AddPricingHistory("Base Price", dFixBL, iUnit, -1, -1, -1, "=", 61112, dFixAL, False)
        End If

        'CONDITIONAL PRICING
        If ((winProps.DV9_FrameWidthValue <= 121.9375) AndAlso (IsVisible(winProps.D9_FrameWidthFree))) AndAlso (winProps.DV9_FrameWidthValue > 102.4375) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) Then
            'TYPE: 
            'VALUE1:  16
            'PRICENUM: 61113
            'VIRTUAL: True
            'Category: FIXED TYPE
            'Dimension Code: WIN.DV9_FrameWidthValue
            Dim dFixAL As Single
            Dim dFixBL As Single

            dFixBL = 0

            ' This is the top band. Any width above 121.9375 matches no block in this method and
            ' leaves Base Price unchanged.
            dFixBL += 2538


            dFixAL = dFixBL
            winPMC.SetPriceModValue("Base Price", dFixBL)
            ' The rule number here differs from the other five blocks; each band logs its own
            ' number so the history shows which band matched.
            Me.AddPricingHistory("Base Price", dFixBL, iUnit, -1, -1, -1, "=", 61113, dFixAL, False)
        End If


    End Sub

    ''' <summary>
    ''' Picks a size-price grid from the base jamb depth answer. "5 3/8" uses one grid, while "6
    ''' 5/8" and "7 1/4" share the other.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R61122(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The doubled quote puts an inch mark inside the string literal. The comparison is an
        ' exact string match, so any other answer, including an empty one, calls neither grid.
        If (winProps.QV7_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            GeneratePriceMods_PB4_R61123(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' A single answer cannot equal two different literals, so at most one of the two calls in
        ' this method runs.
        If (winProps.QV7_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV7_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            GeneratePriceMods_PB4_R61128(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Sets Base Price only for four exact sizes: widths 59.375 or 70.375 combined with heights
    ''' 79.1875 or 81.1875. These are equality tests, not ranges. A stored size such as 59.3749, or
    ''' any other width or height, matches no block and leaves Base Price untouched.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R61123(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'CONDITIONAL PRICING

        If ((winProps.DV9_FrameWidthValue = 59.375) AndAlso (winProps.DV8_FrameHeightValue = 79.1875)) Then
            'TYPE: 
            'VALUE1:  9
            'PRICENUM: 61121
            'VIRTUAL: True
            'Category: FIXED TYPE
            'Dimension Code: WIN.DV9_FrameWidthValue
            Dim dFixAL As Single
            Dim dFixBL As Single

            dFixBL = 0

            ' Example: width 59.375 and height 79.1875 give 1726.
            dFixBL += 1726


            dFixAL = dFixBL
            winPMC.SetPriceModValue("Base Price", dFixBL)
            Me.AddPricingHistory("Base Price", dFixBL, iUnit, -1, -1, -1, "=", 61121, dFixAL, False)
        End If

        'CONDITIONAL PRICING

        If ((winProps.DV9_FrameWidthValue = 70.375) AndAlso (winProps.DV8_FrameHeightValue = 79.1875)) Then
            'TYPE: 
            'VALUE1:  9
            'PRICENUM: 61124
            'VIRTUAL: True
            'Category: FIXED TYPE
            'Dimension Code: WIN.DV9_FrameWidthValue
            Dim dFixAL As Single
            Dim dFixBL As Single

            dFixBL = 0

            ' Example: width 70.375 and height 79.1875 give 1925. Only the width differs from the
            ' previous block.
            dFixBL += 1925


            dFixAL = dFixBL
            winPMC.SetPriceModValue("Base Price", dFixBL)
            Me.AddPricingHistory("Base Price", dFixBL, iUnit, -1, -1, -1, "=", 61124, dFixAL, False)
        End If

        'CONDITIONAL PRICING

        If ((winProps.DV9_FrameWidthValue = 59.375) AndAlso (winProps.DV8_FrameHeightValue = 81.1875)) Then
            'TYPE: 
            'VALUE1:  9
            'PRICENUM: 61043
            'VIRTUAL: True
            'Category: FIXED TYPE
            'Dimension Code: WIN.DV9_FrameWidthValue
            Dim dFixAL As Single
            Dim dFixBL As Single

            dFixBL = 0

            ' The width matches the first block, but the height 81.1875 selects this one instead,
            ' giving 1742.
            dFixBL += 1742


            dFixAL = dFixBL
            winPMC.SetPriceModValue("Base Price", dFixBL)
            Me.AddPricingHistory("Base Price", dFixBL, iUnit, -1, -1, -1, "=", 61043, dFixAL, False)
        End If

        'CONDITIONAL PRICING

        If ((winProps.DV9_FrameWidthValue = 70.375) AndAlso (winProps.DV8_FrameHeightValue = 81.1875)) Then
            'TYPE: 
            'VALUE1:  9
            'PRICENUM: 61044
            'VIRTUAL: True
            'Category: FIXED TYPE
            'Dimension Code: WIN.DV9_FrameWidthValue
            Dim dFixAL As Single
            Dim dFixBL As Single

            dFixBL = 0

            ' Example: width 70.375 and height 81.1875 give 1941. The four blocks test distinct
            ' pairs, so at most one of them runs.
            dFixBL += 1941


            dFixAL = dFixBL
            winPMC.SetPriceModValue("Base Price", dFixBL)
            Me.AddPricingHistory("Base Price", dFixBL, iUnit, -1, -1, -1, "=", 61044, dFixAL, False)
        End If


    End Sub

    ''' <summary>
    ''' Uses the same four-size grid as the 5 3/8 method, for the 6 5/8 and 7 1/4 depths. Each price
    ''' is 24 higher than its counterpart there: 1750 against 1726, 1949 against 1925, 1766 against
    ''' 1742 and 1965 against 1941.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R61128(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'CONDITIONAL PRICING

        If ((winProps.DV9_FrameWidthValue = 59.375) AndAlso (winProps.DV8_FrameHeightValue = 79.1875)) Then
            'TYPE: 
            'VALUE1:  9
            'PRICENUM: 61127
            'VIRTUAL: True
            'Category: FIXED TYPE
            'Dimension Code: WIN.DV9_FrameWidthValue
            Dim dFixAL As Single
            Dim dFixBL As Single

            dFixBL = 0

            ' Example: a 6 5/8 jamb at width 59.375 and height 79.1875 gives 1750.
            dFixBL += 1750


            dFixAL = dFixBL
            winPMC.SetPriceModValue("Base Price", dFixBL)
            Me.AddPricingHistory("Base Price", dFixBL, iUnit, -1, -1, -1, "=", 61127, dFixAL, False)
        End If

        'CONDITIONAL PRICING

        If ((winProps.DV9_FrameWidthValue = 70.375) AndAlso (winProps.DV8_FrameHeightValue = 79.1875)) Then
            'TYPE: 
            'VALUE1:  9
            'PRICENUM: 61129
            'VIRTUAL: True
            'Category: FIXED TYPE
            'Dimension Code: WIN.DV9_FrameWidthValue
            Dim dFixAL As Single
            Dim dFixBL As Single

            dFixBL = 0

            ' Example: width 70.375 and height 79.1875 give 1949.
            dFixBL += 1949


            dFixAL = dFixBL
            winPMC.SetPriceModValue("Base Price", dFixBL)
            Me.AddPricingHistory("Base Price", dFixBL, iUnit, -1, -1, -1, "=", 61129, dFixAL, False)
        End If

        'CONDITIONAL PRICING

        If ((winProps.DV9_FrameWidthValue = 59.375) AndAlso (winProps.DV8_FrameHeightValue = 81.1875)) Then
            'TYPE: 
            'VALUE1:  9
            'PRICENUM: 61048
            'VIRTUAL: True
            'Category: FIXED TYPE
            'Dimension Code: WIN.DV9_FrameWidthValue
            Dim dFixAL As Single
            Dim dFixBL As Single

            dFixBL = 0

            ' Example: width 59.375 and height 81.1875 give 1766.
            dFixBL += 1766


            dFixAL = dFixBL
            winPMC.SetPriceModValue("Base Price", dFixBL)
            Me.AddPricingHistory("Base Price", dFixBL, iUnit, -1, -1, -1, "=", 61048, dFixAL, False)
        End If

        'CONDITIONAL PRICING

        If ((winProps.DV9_FrameWidthValue = 70.375) AndAlso (winProps.DV8_FrameHeightValue = 81.1875)) Then
            'TYPE: 
            'VALUE1:  9
            'PRICENUM: 61049
            'VIRTUAL: True
            'Category: FIXED TYPE
            'Dimension Code: WIN.DV9_FrameWidthValue
            Dim dFixAL As Single
            Dim dFixBL As Single

            dFixBL = 0

            ' Example: width 70.375 and height 81.1875 give 1965. Sizes outside the grid set
            ' nothing here either.
            dFixBL += 1965


            dFixAL = dFixBL
            winPMC.SetPriceModValue("Base Price", dFixBL)
            Me.AddPricingHistory("Base Price", dFixBL, iUnit, -1, -1, -1, "=", 61049, dFixAL, False)
        End If


    End Sub

    ''' <summary>
    ''' Multiplies 21 named modifiers by 1.35 with no condition, because the test is literally True.
    ''' Each key is handled on its own: read, multiply, write back, log. It scales whatever values
    ''' are stored at call time, so any setter that runs later is not scaled. Running this method
    ''' twice compounds the factor to about 1.8225.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R59476(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'CONDITIONAL PRICING
        If (True) Then
            'TYPE: 
            'VALUE1:  10
            'PRICENUM: 59475
            'VIRTUAL: False
            'Category: FIXED TYPE
            'Dimension Code: WIN.QV1_WindowTagAnswer
            Dim dFixAL As Single
            Dim dFixBL As Single

            dFixBL = 0

            ' The F suffix makes the factor a Single literal, which matches the Single
            ' accumulator.
            dFixBL += 1.35F


            ' dFixAL is captured before the multiply. The history therefore gets the factor 1.35
            ' as dFixAL and the product as dFixBL, unlike the "=" blocks where both are the same.
            dFixAL = dFixBL
            ' Reads the current Base Price. For example, 1296 from the width table becomes about
            ' 1749.6, with Single rounding.
            dFixBL *= winPMC.GetPriceModValue("Base Price")
            winPMC.SetPriceModValue("Base Price", dFixBL)
            ' The "x" operator marks this entry as a multiplication of the existing value, not a
            ' replacement.
            Me.AddPricingHistory("Base Price", dFixBL, iUnit, -1, -1, -1, "x", 59475, dFixAL, False)

            'TYPE: 
            'VALUE1:  10
            'PRICENUM: 59477
            'VIRTUAL: False
            'Category: FIXED TYPE
            'Dimension Code: WIN.QV1_WindowTagAnswer
            dFixBL = 0

            dFixBL += 1.35F


            dFixAL = dFixBL
            ' Brickmould is scaled separately from Base Price. Any Brickmould value written later,
            ' for example by the brickmould method below, is not multiplied by this call.
            dFixBL *= winPMC.GetPriceModValue("Brickmould")
            winPMC.SetPriceModValue("Brickmould", dFixBL)
            Me.AddPricingHistory("Brickmould", dFixBL, iUnit, -1, -1, -1, "x", 59477, dFixAL, False)

            'TYPE: 
            'VALUE1:  10
            'PRICENUM: 59478
            'VIRTUAL: False
            'Category: FIXED TYPE
            'Dimension Code: WIN.QV1_WindowTagAnswer
            dFixBL = 0

            dFixBL += 1.35F


            dFixAL = dFixBL
            dFixBL *= winPMC.GetPriceModValue("Bronze Glass")
            winPMC.SetPriceModValue("Bronze Glass", dFixBL)
            Me.AddPricingHistory("Bronze Glass", dFixBL, iUnit, -1, -1, -1, "x", 59478, dFixAL, False)

            'TYPE: 
            'VALUE1:  10
            'PRICENUM: 59479
            'VIRTUAL: False
            'Category: FIXED TYPE
            'Dimension Code: WIN.QV1_WindowTagAnswer
            dFixBL = 0

            dFixBL += 1.35F


            dFixAL = dFixBL
            dFixBL *= winPMC.GetPriceModValue("Color Options")
            winPMC.SetPriceModValue("Color Options", dFixBL)
            Me.AddPricingHistory("Color Options", dFixBL, iUnit, -1, -1, -1, "x", 59479, dFixAL, False)

            'TYPE: 
            'VALUE1:  10
            'PRICENUM: 59482
            'VIRTUAL: False
            'Category: FIXED TYPE
            'Dimension Code: WIN.QV1_WindowTagAnswer
            dFixBL = 0

            dFixBL += 1.35F


            dFixAL = dFixBL
            dFixBL *= winPMC.GetPriceModValue("Exterior Capping")
            winPMC.SetPriceModValue("Exterior Capping", dFixBL)
            Me.AddPricingHistory("Exterior Capping", dFixBL, iUnit, -1, -1, -1, "x", 59482, dFixAL, False)

            'TYPE: 
            'VALUE1:  10
            'PRICENUM: 59483
            'VIRTUAL: False
            'Category: FIXED TYPE
            'Dimension Code: WIN.QV1_WindowTagAnswer
            dFixBL = 0

            dFixBL += 1.35F


            dFixAL = dFixBL
            dFixBL *= winPMC.GetPriceModValue("Garden Panel")
            winPMC.SetPriceModValue("Garden Panel", dFixBL)
            Me.AddPricingHistory("Garden Panel", dFixBL, iUnit, -1, -1, -1, "x", 59483, dFixAL, False)

            'TYPE: 
            'VALUE1:  10
            'PRICENUM: 60584
            'VIRTUAL: False
            'Category: FIXED TYPE
            'Dimension Code: WIN.QV1_WindowTagAnswer
            dFixBL = 0

            dFixBL += 1.35F


            dFixAL = dFixBL
            ' Embossed Garden Panel and Garden Panel are separate keys, and each is multiplied
            ' once.
            dFixBL *= winPMC.GetPriceModValue("Embossed Garden Panel")
            winPMC.SetPriceModValue("Embossed Garden Panel", dFixBL)
            Me.AddPricingHistory("Embossed Garden Panel", dFixBL, iUnit, -1, -1, -1, "x", 60584, dFixAL, False)

            'TYPE: 
            'VALUE1:  10
            'PRICENUM: 59484
            'VIRTUAL: False
            'Category: FIXED TYPE
            'Dimension Code: WIN.QV1_WindowTagAnswer
            dFixBL = 0

            dFixBL += 1.35F


            dFixAL = dFixBL
            dFixBL *= winPMC.GetPriceModValue("Grey Glass")
            winPMC.SetPriceModValue("Grey Glass", dFixBL)
            Me.AddPricingHistory("Grey Glass", dFixBL, iUnit, -1, -1, -1, "x", 59484, dFixAL, False)

            'TYPE: 
            'VALUE1:  10
            'PRICENUM: 59485
            'VIRTUAL: False
            'Category: FIXED TYPE
            'Dimension Code: WIN.QV1_WindowTagAnswer
            dFixBL = 0

            dFixBL += 1.35F


            dFixAL = dFixBL
            ' Grille Price is scaled like the other keys; this method does not treat it
            ' differently.
            dFixBL *= winPMC.GetPriceModValue("Grille Price")
            winPMC.SetPriceModValue("Grille Price", dFixBL)
            Me.AddPricingHistory("Grille Price", dFixBL, iUnit, -1, -1, -1, "x", 59485, dFixAL, False)

            'TYPE: 
            'VALUE1:  10
            'PRICENUM: 59486
            'VIRTUAL: False
            'Category: FIXED TYPE
            'Dimension Code: WIN.QV1_WindowTagAnswer
            dFixBL = 0

            dFixBL += 1.35F


            dFixAL = dFixBL
            dFixBL *= winPMC.GetPriceModValue("Interior Capping")
            winPMC.SetPriceModValue("Interior Capping", dFixBL)
            Me.AddPricingHistory("Interior Capping", dFixBL, iUnit, -1, -1, -1, "x", 59486, dFixAL, False)

            'TYPE: 
            'VALUE1:  10
            'PRICENUM: 59487
            'VIRTUAL: False
            'Category: FIXED TYPE
            'Dimension Code: WIN.QV1_WindowTagAnswer
            dFixBL = 0

            dFixBL += 1.35F


            dFixAL = dFixBL
            dFixBL *= winPMC.GetPriceModValue("Interior Frame Extension")
            winPMC.SetPriceModValue("Interior Frame Extension", dFixBL)
            Me.AddPricingHistory("Interior Frame Extension", dFixBL, iUnit, -1, -1, -1, "x", 59487, dFixAL, False)

            'TYPE: 
            'VALUE1:  10
            'PRICENUM: 59488
            'VIRTUAL: False
            'Category: FIXED TYPE
            'Dimension Code: WIN.QV1_WindowTagAnswer
            dFixBL = 0

            dFixBL += 1.35F


            dFixAL = dFixBL
            dFixBL *= winPMC.GetPriceModValue("Interior PVC J Trim")
            winPMC.SetPriceModValue("Interior PVC J Trim", dFixBL)
            Me.AddPricingHistory("Interior PVC J Trim", dFixBL, iUnit, -1, -1, -1, "x", 59488, dFixAL, False)

            'TYPE: 
            'VALUE1:  10
            'PRICENUM: 59489
            'VIRTUAL: False
            'Category: FIXED TYPE
            'Dimension Code: WIN.QV1_WindowTagAnswer
            dFixBL = 0

            dFixBL += 1.35F


            dFixAL = dFixBL
            dFixBL *= winPMC.GetPriceModValue("Laminated Glass")
            winPMC.SetPriceModValue("Laminated Glass", dFixBL)
            Me.AddPricingHistory("Laminated Glass", dFixBL, iUnit, -1, -1, -1, "x", 59489, dFixAL, False)

            'TYPE: 
            'VALUE1:  10
            'PRICENUM: 59490
            'VIRTUAL: False
            'Category: FIXED TYPE
            'Dimension Code: WIN.QV1_WindowTagAnswer
            dFixBL = 0

            dFixBL += 1.35F


            dFixAL = dFixBL
            dFixBL *= winPMC.GetPriceModValue("Low E Argon Glass")
            winPMC.SetPriceModValue("Low E Argon Glass", dFixBL)
            Me.AddPricingHistory("Low E Argon Glass", dFixBL, iUnit, -1, -1, -1, "x", 59490, dFixAL, False)

            'TYPE: 
            'VALUE1:  10
            'PRICENUM: 59827
            'VIRTUAL: False
            'Category: FIXED TYPE
            'Dimension Code: WIN.QV1_WindowTagAnswer
            dFixBL = 0

            dFixBL += 1.35F


            dFixAL = dFixBL
            ' Rule numbers are not in key order (59827 sits between 59490 and 59491), but each key
            ' still logs its own number.
            dFixBL *= winPMC.GetPriceModValue("Reinforcement")
            winPMC.SetPriceModValue("Reinforcement", dFixBL)
            Me.AddPricingHistory("Reinforcement", dFixBL, iUnit, -1, -1, -1, "x", 59827, dFixAL, False)

            'TYPE: 
            'VALUE1:  10
            'PRICENUM: 59491
            'VIRTUAL: False
            'Category: FIXED TYPE
            'Dimension Code: WIN.QV1_WindowTagAnswer
            dFixBL = 0

            dFixBL += 1.35F


            dFixAL = dFixBL
            dFixBL *= winPMC.GetPriceModValue("Nail Fin")
            winPMC.SetPriceModValue("Nail Fin", dFixBL)
            Me.AddPricingHistory("Nail Fin", dFixBL, iUnit, -1, -1, -1, "x", 59491, dFixAL, False)

            'TYPE: 
            'VALUE1:  10
            'PRICENUM: 59494
            'VIRTUAL: False
            'Category: FIXED TYPE
            'Dimension Code: WIN.QV1_WindowTagAnswer
            dFixBL = 0

            dFixBL += 1.35F


            dFixAL = dFixBL
            dFixBL *= winPMC.GetPriceModValue("Sill Extension")
            winPMC.SetPriceModValue("Sill Extension", dFixBL)
            Me.AddPricingHistory("Sill Extension", dFixBL, iUnit, -1, -1, -1, "x", 59494, dFixAL, False)

            'TYPE: 
            'VALUE1:  10
            'PRICENUM: 59828
            'VIRTUAL: False
            'Category: FIXED TYPE
            'Dimension Code: WIN.QV1_WindowTagAnswer
            dFixBL = 0

            dFixBL += 1.35F


            dFixAL = dFixBL
            dFixBL *= winPMC.GetPriceModValue("Screen")
            winPMC.SetPriceModValue("Screen", dFixBL)
            ' Screen uses its own rule number, 59828, which is distinct from Reinforcement's
            ' 59827.
            Me.AddPricingHistory("Screen", dFixBL, iUnit, -1, -1, -1, "x", 59828, dFixAL, False)

            'TYPE: 
            'VALUE1:  10
            'PRICENUM: 59495
            'VIRTUAL: False
            'Category: FIXED TYPE
            'Dimension Code: WIN.QV1_WindowTagAnswer
            dFixBL = 0

            dFixBL += 1.35F


            dFixAL = dFixBL
            dFixBL *= winPMC.GetPriceModValue("Sill Finish")
            winPMC.SetPriceModValue("Sill Finish", dFixBL)
            Me.AddPricingHistory("Sill Finish", dFixBL, iUnit, -1, -1, -1, "x", 59495, dFixAL, False)

            'TYPE: 
            'VALUE1:  10
            'PRICENUM: 59496
            'VIRTUAL: False
            'Category: FIXED TYPE
            'Dimension Code: WIN.QV1_WindowTagAnswer
            dFixBL = 0

            dFixBL += 1.35F


            dFixAL = dFixBL
            dFixBL *= winPMC.GetPriceModValue("Triple Thermo")
            winPMC.SetPriceModValue("Triple Thermo", dFixBL)
            Me.AddPricingHistory("Triple Thermo", dFixBL, iUnit, -1, -1, -1, "x", 59496, dFixAL, False)

            'TYPE: 
            'VALUE1:  10
            'PRICENUM: 59497
            'VIRTUAL: False
            'Category: FIXED TYPE
            'Dimension Code: WIN.QV1_WindowTagAnswer
            dFixBL = 0

            dFixBL += 1.35F


            dFixAL = dFixBL
            ' V-Groove Glass is the last of the 21 keys. Any key not listed in this method keeps
            ' its value unscaled.
            dFixBL *= winPMC.GetPriceModValue("V-Groove Glass")
            winPMC.SetPriceModValue("V-Groove Glass", dFixBL)
            Me.AddPricingHistory("V-Groove Glass", dFixBL, iUnit, -1, -1, -1, "x", 59497, dFixAL, False)

        End If


    End Sub

    ''' <summary>
    ''' Sets Brickmould and Custom Glass Price from the frame and door-glazing answers. Brickmould
    ''' is then replaced by a width lookup for one specific PVC brickmould answer.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R62680(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'CONDITIONAL PRICING
        If ((winProps.QV21_Frame_BrickmouldorNailFinAnswer <> "None") AndAlso (IsVisible(winProps.Q21_Frame_BrickmouldorNailFin))) AndAlso (winProps.QV21_Frame_BrickmouldorNailFinAnswer <> "Unanswered") AndAlso (IsVisible(winProps.Q21_Frame_BrickmouldorNailFin)) Then
            'TYPE: 
            'VALUE1:  13
            'PRICENUM: 62679
            'VIRTUAL: False
            'Category: FIXED TYPE
            'Dimension Code: WIN.QV21_Frame_BrickmouldorNailFinAnswer
            Dim dFixAL As Single
            Dim dFixBL As Single

            dFixBL = 0

            ' Any visible brickmould or nail fin answer other than "None" or "Unanswered" sets
            ' Brickmould to the fixed value 999998.
            dFixBL += 999998


            dFixAL = dFixBL
            winPMC.SetPriceModValue("Brickmould", dFixBL)
            Me.AddPricingHistory("Brickmould", dFixBL, iUnit, -1, -1, -1, "=", 62679, dFixAL, False)
        End If

        'CONDITIONAL PRICING
        If ((winProps.QV49_DoorPanel_StandardGlazingTypeAnswer = "Custom Door Glass") AndAlso (IsVisible(winProps.Q49_DoorPanel_StandardGlazingType))) OrElse ((winProps.QV49_DoorPanel_StandardGlazingTypeAnswer = "Niagara") AndAlso (IsVisible(winProps.Q49_DoorPanel_StandardGlazingType))) OrElse ((winProps.QV49_DoorPanel_StandardGlazingTypeAnswer = "Chinchilla") AndAlso (IsVisible(winProps.Q49_DoorPanel_StandardGlazingType))) Then
            'TYPE: 
            'VALUE1:  13
            'PRICENUM: 62690
            'VIRTUAL: False
            'Category: FIXED TYPE
            'Dimension Code: WIN.QV49_DoorPanel_StandardGlazingTypeAnswer
            Dim dFixAL As Single
            ' Three glazing answers, "Custom Door Glass", "Niagara" and "Chinchilla", each paired
            ' with a visibility check on the same question, set Custom Glass Price to the fixed
            ' value 999998.
            Dim dFixBL As Single

            dFixBL = 0

            dFixBL += 999998


            dFixAL = dFixBL
            winPMC.SetPriceModValue("Custom Glass Price", dFixBL)
            Me.AddPricingHistory("Custom Glass Price", dFixBL, iUnit, -1, -1, -1, "=", 62690, dFixAL, False)
        End If

        'CONDITIONAL PRICING
        If ((winProps.QV21_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould, Ext Sill 1 1/4""") AndAlso (IsVisible(winProps.Q21_Frame_BrickmouldorNailFin))) Then
            'TYPE: STATIC LOOKUP
            'VALUE1:  13
            'PRICENUM: 62681
            'VIRTUAL: False
            'Category: FIXED TYPE
            'Dimension Code: WINWIDTH
            Dim dFixAL As Single
            ' This answer is neither "None" nor "Unanswered", and it needs the same visibility as
            ' the first block. So whenever this block runs, the first block has already written
            ' 999998, and this lookup replaces it; reordering the blocks would change the result.
            Dim dFixBL As Single

            'CLFP
            dFixBL = winPMC.ContainingUnit.Width 'PriceDimension
            ' Looks up the price from the "Transom Shaped - Brickmould" table using the unit
            ' width, "0", two zero arguments and the current price book ID, and the result
            ' replaces the width in dFixBL. DirectCast throws InvalidCastException if this object
            ' is not a VSAPKLibrary.
            dFixBL = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Shaped - Brickmould", "0", dFixBL, 0, 0, Me.m_iPriceBookID)
            'CLFP

            dFixAL = dFixBL
            ' The looked-up amount is written with "=", so it replaces the earlier Brickmould
            ' value rather than adding to it.
            winPMC.SetPriceModValue("Brickmould", dFixBL)
            Me.AddPricingHistory("Brickmould", dFixBL, iUnit, -1, -1, -1, "=", 62681, dFixAL, False)
        End If


    End Sub

    ''' <summary>
    ''' Sets Base Price from a width lookup chosen by one of two toplite jamb custom conditions. It
    ''' then calls further pricing methods according to the door glazing type, the glazing method
    ''' and the energetic glass answers.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R62484(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'CONDITIONAL PRICING
        If winProps.CFNotSet_isTopliteJamb55925 Then
            ' The result is evaluated only while the NotSet flag is true and is then stored on
            ' winProps. Later calls with the same winProps reuse the stored value without calling
            ' CustomCondition again.
            winProps.CF_isTopliteJamb55925 = CustomCondition("isTopliteJamb(5.5|9.25)", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
            ' Clearing the flag after storing the result is what makes the caching work. Leaving
            ' the flag set would re-run the condition on every call.
            winProps.CFNotSet_isTopliteJamb55925 = False
        End If

        ' Uses the stored result, so this test is valid on both the first call and the cached
        ' calls.
        If (winProps.CF_isTopliteJamb55925) Then
            'TYPE: STATIC LOOKUP
            'VALUE1:  5
            'PRICENUM: 36573
            'VIRTUAL: False
            'Category: FIXED TYPE
            'Dimension Code: WINWIDTH
            Dim dFixAL As Single
            Dim dFixBL As Single

            'CLFP
            dFixBL = winPMC.ContainingUnit.Width 'PriceDimension
            ' Looks up Base Price from the "Transom Half Moon 5-9" table by unit width. This
            ' replaces any Base Price value stored earlier.
            dFixBL = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Half Moon 5-9", "0", dFixBL, 0, 0, Me.m_iPriceBookID)
            'CLFP

            dFixAL = dFixBL
            winPMC.SetPriceModValue("Base Price", dFixBL)
            Me.AddPricingHistory("Base Price", dFixBL, iUnit, -1, -1, -1, "=", 36573, dFixAL, False)
        End If

        'CONDITIONAL PRICING
        If winProps.CFNotSet_isTopliteJamb9261225 Then
            ' The second range condition has its own flag and stored result, cached in the same
            ' way as the first.
            winProps.CF_isTopliteJamb9261225 = CustomCondition("isTopliteJamb(9.26|12.25)", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
            winProps.CFNotSet_isTopliteJamb9261225 = False
        End If

        If (winProps.CF_isTopliteJamb9261225) Then
            'TYPE: STATIC LOOKUP
            'VALUE1:  5
            'PRICENUM: 62588
            'VIRTUAL: False
            'Category: FIXED TYPE
            'Dimension Code: WINWIDTH
            Dim dFixAL As Single
            Dim dFixBL As Single

            'CLFP
            dFixBL = winPMC.ContainingUnit.Width 'PriceDimension
            ' Looks up Base Price from the "Transom Half Moon 9-12" table by unit width.
            dFixBL = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Transom Half Moon 9-12", "0", dFixBL, 0, 0, Me.m_iPriceBookID)
            'CLFP

            dFixAL = dFixBL
            ' Both conditions are evaluated independently. If both were true, this write would
            ' replace the 5-9 lookup, because it runs later.
            winPMC.SetPriceModValue("Base Price", dFixBL)
            Me.AddPricingHistory("Base Price", dFixBL, iUnit, -1, -1, -1, "=", 62588, dFixAL, False)

        End If

        'CONDITIONAL PRICING
        If ((winProps.QV49_DoorPanel_StandardGlazingTypeAnswer = "Pinhead") AndAlso (IsVisible(winProps.Q49_DoorPanel_StandardGlazingType))) Then
            ' The "Pinhead", "Glue Chip", "Grey", "Sandblast" and "Bronze" tests compare the same
            ' answer against different literals, so at most one of these glazing-type calls runs.
            GeneratePriceMods_PB4_R62607(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'CONDITIONAL PRICING
        If ((winProps.QV49_DoorPanel_StandardGlazingTypeAnswer = "Glue Chip") AndAlso (IsVisible(winProps.Q49_DoorPanel_StandardGlazingType))) Then
            ' "Glue Chip" dispatches to its own method. The visibility check comes after the
            ' string test and is skipped when the string does not match.
            GeneratePriceMods_PB4_R62606(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'CONDITIONAL PRICING
        If ((winProps.QV49_DoorPanel_StandardGlazingTypeAnswer = "Grey") AndAlso (IsVisible(winProps.Q49_DoorPanel_StandardGlazingType))) Then
            ' "Grey" dispatches only when the door glazing question is visible.
            GeneratePriceMods_PB4_R62601(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'CONDITIONAL PRICING
        If ((winProps.QV50_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit") AndAlso (IsVisible(winProps.Q50_DoorPanel_StandardGlazingMethod))) AndAlso ((winProps.QV51_DoorPanel_EnergeticGlassAnswer = "Low E/Argon") AndAlso (IsVisible(winProps.Q51_DoorPanel_EnergeticGlass))) Then
            ' Tests two other questions, so this call can run in addition to one glazing-type
            ' call. It needs both "Double Sealed Unit" and "Low E/Argon".
            GeneratePriceMods_PB4_R62592(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'CONDITIONAL PRICING
        If ((winProps.QV49_DoorPanel_StandardGlazingTypeAnswer = "Sandblast") AndAlso (IsVisible(winProps.Q49_DoorPanel_StandardGlazingType))) Then
            ' "Sandblast" dispatches to its own method under the same visibility rule.
            GeneratePriceMods_PB4_R62602(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'CONDITIONAL PRICING
        If ((winProps.QV49_DoorPanel_StandardGlazingTypeAnswer = "Bronze") AndAlso (IsVisible(winProps.Q49_DoorPanel_StandardGlazingType))) Then
            ' "Bronze" is the last of the glazing-type branches.
            GeneratePriceMods_PB4_R62603(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'CONDITIONAL PRICING
        If ((winProps.QV51_DoorPanel_EnergeticGlassAnswer = "Low E/Argon") AndAlso (IsVisible(winProps.Q51_DoorPanel_EnergeticGlass))) AndAlso ((winProps.QV50_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit") AndAlso (IsVisible(winProps.Q50_DoorPanel_StandardGlazingMethod))) Then
            ' Needs "Triple Sealed Unit" in place of "Double Sealed Unit". The glazing method
            ' answer can match only one of these literals, so at most one of the two Low E/Argon
            ' calls runs.
            GeneratePriceMods_PB4_R62743(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


    End Sub

#End Region


End Class
