' Sets a window's "Base Price" price mod from a lookup tree of width bands, glazing-method answers
' and a height split, and records each value it sets with AddPricingHistory. The entry points
' R77077 and R77081 test DV9_FrameWidthValue against band limits and pass the same five arguments
' unchanged to a per-band method. For R77077 the band methods then test
' QV4_Glass_GlazingMethodAnswer and hand off to one of three leaf methods. Each leaf compares
' DV3_FrameHeightValue with 81, writes one of two fixed amounts to winPMC and logs it. Every test
' also requires the matching field to pass IsVisible, so a hidden width, glazing or height field
' ends the path with no base price set here; wsProps and gaProps are only passed along.
Imports System
Imports WeltaRia.PKLibrary.ContextBroker

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region " Pricing Script GeneratePriceMods_PB9_R77504 "


    ''' <summary>
    ''' Leaf rule that sets a base price of 11363 for frames taller than 81 and 6493 otherwise. The
    ''' two height tests are complementary (&gt; 81 and &lt;= 81), so at most one branch runs. If
    ''' the height field is hidden, neither branch runs and winPMC is left untouched.
    ''' </summary>
    <JitInPKCaching()> _
        Private Sub GeneratePriceMods_PB9_R77504(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        '69
        If winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then

            ' Holds the amount passed as AddPricingHistory's last argument. It always equals D1
            ' here, because nothing is added to D1 after this assignment.
            Dim dblAmountSetto As Single


            Dim D1 As Single

            ' Starting at zero and adding the constant gives exactly 11363. Single represents
            ' whole numbers below 2^24 exactly, so no rounding creeps in.
            D1 = 0

            D1 += 11363

            dblAmountSetto = D1

            ' The same value goes to winPMC here and to the history on the next line. If this
            ' amount is changed, both must stay in step.
            winPMC.SetPriceModValue("Base Price", D1)
            ' The skipped optional arguments take their defaults. The "=" and 78570 are passed as
            ' given, and the other branch passes 78571 in the same slot.
            AddPricingHistory("Base Price", D1, iUnit, , , , "=", 78570, dblAmountSetto)
        End If

        '70
        If winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then

            ' Heights of 81 or less, including exactly 81, land here. For example, a height of 81
            ' gives 6493.
            Dim dblAmountSetto As Single


            Dim D35 As Single

            D35 = 0

            D35 += 6493

            dblAmountSetto = D35

            winPMC.SetPriceModValue("Base Price", D35)
            AddPricingHistory("Base Price", D35, iUnit, , , , "=", 78571, dblAmountSetto)
        End If

    End Sub
#End Region

#Region " Pricing Script GeneratePriceMods_PB9_R77505 "


    ''' <summary>
    ''' Same height split as R77504, with its own amounts: 9112 above 81 and 5206 at or below 81.
    ''' </summary>
    <JitInPKCaching()> _
        Private Sub GeneratePriceMods_PB9_R77505(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        '69
        If winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then

            Dim dblAmountSetto As Single


            Dim D1 As Single

            D1 = 0

            ' The constant is the whole price for this branch, since nothing else is added to D1.
            D1 += 9112

            dblAmountSetto = D1

            winPMC.SetPriceModValue("Base Price", D1)
            AddPricingHistory("Base Price", D1, iUnit, , , , "=", 78556, dblAmountSetto)
        End If

        '70
        If winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then

            Dim dblAmountSetto As Single


            Dim D35 As Single

            D35 = 0

            ' Reached for heights up to and including 81, for example 60 or 81.
            D35 += 5206

            dblAmountSetto = D35

            winPMC.SetPriceModValue("Base Price", D35)
            AddPricingHistory("Base Price", D35, iUnit, , , , "=", 78557, dblAmountSetto)
        End If

    End Sub
#End Region

#Region " Pricing Script GeneratePriceMods_PB9_R77077 "


    ''' <summary>
    ''' Routes by frame width into three bands, each open at the bottom and closed at the top: (0,
    ''' 102.5625] goes to R77506, (102.5625, 122.0625] to R77507 and (122.0625, 138.375] to R77508.
    ''' For example, a width of exactly 102.5625 goes to R77506 and 102.6 goes to R77507. Widths of
    ''' 0 or less, or above 138.375, match no band, so nothing is priced.
    ''' </summary>
    <JitInPKCaching()> _
        Private Sub GeneratePriceMods_PB9_R77077(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ''32
        If winProps.DV9_FrameWidthValue <= 102.5625 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            ' The inner test keeps widths of zero or below out of the first band. Its visibility
            ' check repeats the outer one.
            If winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                GeneratePriceMods_PB9_R77506(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

        End If

        ''33
        If winProps.DV9_FrameWidthValue > 102.5625 AndAlso winProps.DV9_FrameWidthValue <= 122.0625 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            ' The lower limit is strict, so the boundary width 102.5625 has already gone to R77506
            ' and cannot match here as well.
            GeneratePriceMods_PB9_R77507(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        ''34
        If winProps.DV9_FrameWidthValue > 122.0625 AndAlso winProps.DV9_FrameWidthValue <= 138.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            ' This is the last band. A width above 138.375 falls through every test and leaves the
            ' base price unset.
            GeneratePriceMods_PB9_R77508(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub
#End Region

#Region " Pricing Script GeneratePriceMods_PB9_R77506 "


    ''' <summary>
    ''' First width band: chooses a leaf by the exact glazing answer. "Single Exterior &amp;
    ''' Interior" goes to R77509, "Thermo Exterior &amp; Interior" goes to R77510, and five other
    ''' answers go to R77511. Any other answer, or a hidden glazing question, calls nothing.
    ''' </summary>
    <JitInPKCaching()> _
        Private Sub GeneratePriceMods_PB9_R77506(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        '175
        If winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            ' The three If blocks test distinct strings, so at most one leaf runs for a given
            ' answer.
            GeneratePriceMods_PB9_R77509(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        '176
        If winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            ' "Thermo Exterior & Interior" has its own table, which is higher than the
            ' single-glazed one (10165 versus 8208 above height 81).
            GeneratePriceMods_PB9_R77510(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        '179
        If winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            ' This branch and the four ElseIf branches below all call R77511, so those five
            ' answers share one price table.
            GeneratePriceMods_PB9_R77511(wsProps, winProps, gaProps, winPMC, iUnit)

        ElseIf winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77511(wsProps, winProps, gaProps, winPMC, iUnit)

        ElseIf winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77511(wsProps, winProps, gaProps, winPMC, iUnit)

        ElseIf winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77511(wsProps, winProps, gaProps, winPMC, iUnit)

        ElseIf winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            ' This is the last listed answer. Adding a new glazing answer means adding a branch
            ' here, or it will price nothing.
            GeneratePriceMods_PB9_R77511(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
        '183
    End Sub
#End Region

#Region " Pricing Script GeneratePriceMods_PB9_R77509 "


    ''' <summary>
    ''' Price table for the first band with "Single Exterior &amp; Interior": 8208 above height 81
    ''' and 4689 at or below 81.
    ''' </summary>
    <JitInPKCaching()> _
        Private Sub GeneratePriceMods_PB9_R77509(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        '69
        If winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then

            Dim dblAmountSetto As Single


            Dim D1 As Single

            D1 = 0

            D1 += 8208

            dblAmountSetto = D1

            winPMC.SetPriceModValue("Base Price", D1)
            ' The integers 78538 and 78539 tie these two history entries to this method's
            ' branches.
            AddPricingHistory("Base Price", D1, iUnit, , , , "=", 78538, dblAmountSetto)
        End If

        '70
        If winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then

            Dim dblAmountSetto As Single


            Dim D35 As Single

            D35 = 0

            D35 += 4689

            dblAmountSetto = D35

            winPMC.SetPriceModValue("Base Price", D35)
            AddPricingHistory("Base Price", D35, iUnit, , , , "=", 78539, dblAmountSetto)
        End If

    End Sub
#End Region

#Region " Pricing Script GeneratePriceMods_PB9_R77510 "


    ''' <summary>
    ''' Price table for the first band with "Thermo Exterior &amp; Interior": 10165 above height 81
    ''' and 5809 at or below 81.
    ''' </summary>
    <JitInPKCaching()> _
        Private Sub GeneratePriceMods_PB9_R77510(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        '69
        If winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then

            Dim dblAmountSetto As Single


            Dim D1 As Single

            D1 = 0

            D1 += 10165

            dblAmountSetto = D1

            winPMC.SetPriceModValue("Base Price", D1)
            ' Records the same 10165 that was just written to winPMC.
            AddPricingHistory("Base Price", D1, iUnit, , , , "=", 78572, dblAmountSetto)
        End If

        '70
        If winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then

            Dim dblAmountSetto As Single


            Dim D35 As Single

            D35 = 0

            D35 += 5809

            dblAmountSetto = D35

            winPMC.SetPriceModValue("Base Price", D35)
            AddPricingHistory("Base Price", D35, iUnit, , , , "=", 78573, dblAmountSetto)
        End If

    End Sub
#End Region

#Region " Pricing Script GeneratePriceMods_PB9_R77511 "


    ''' <summary>
    ''' Price table shared by the five interior-only, exterior-only and mixed glazing answers in the
    ''' first band: 9107 above height 81 and 5204 at or below 81.
    ''' </summary>
    <JitInPKCaching()> _
        Private Sub GeneratePriceMods_PB9_R77511(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        '69
        If winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then

            Dim dblAmountSetto As Single


            Dim D1 As Single

            D1 = 0

            D1 += 9107

            dblAmountSetto = D1

            winPMC.SetPriceModValue("Base Price", D1)
            ' Every one of the five answers logs 78558 here, so the history does not show which
            ' answer led to this table.
            AddPricingHistory("Base Price", D1, iUnit, , , , "=", 78558, dblAmountSetto)
        End If

        '70
        If winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then

            Dim dblAmountSetto As Single


            Dim D35 As Single

            D35 = 0

            D35 += 5204

            dblAmountSetto = D35

            winPMC.SetPriceModValue("Base Price", D35)
            AddPricingHistory("Base Price", D35, iUnit, , , , "=", 78559, dblAmountSetto)
        End If

    End Sub
#End Region

#Region " Pricing Script GeneratePriceMods_PB9_R77507 "


    ''' <summary>
    ''' Second width band, (102.5625, 122.0625], uses the same answer split with its own leaves
    ''' R77512, R77513 and R77514. For example, width 110 with "Thermo Exterior &amp; Interior" and
    ''' height 90 reaches R77513 and sets a base price of 11228.
    ''' </summary>
    <JitInPKCaching()> _
        Private Sub GeneratePriceMods_PB9_R77507(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        '180
        If winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77512(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        '181
        If winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77513(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        '184
        If winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            ' The five answers again share one leaf, R77514, matching the grouping used in the
            ' first band.
            GeneratePriceMods_PB9_R77514(wsProps, winProps, gaProps, winPMC, iUnit)

        ElseIf winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77514(wsProps, winProps, gaProps, winPMC, iUnit)

        ElseIf winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77514(wsProps, winProps, gaProps, winPMC, iUnit)

        ElseIf winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77514(wsProps, winProps, gaProps, winPMC, iUnit)

        ElseIf winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77514(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
        '188
    End Sub
#End Region

#Region " Pricing Script GeneratePriceMods_PB9_R77512 "


    ''' <summary>
    ''' Second-band table for "Single Exterior &amp; Interior": 8982 above height 81 and 5133 at or
    ''' below 81.
    ''' </summary>
    <JitInPKCaching()> _
        Private Sub GeneratePriceMods_PB9_R77512(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        '69
        If winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then

            Dim dblAmountSetto As Single


            Dim D1 As Single

            D1 = 0

            D1 += 8982

            dblAmountSetto = D1

            winPMC.SetPriceModValue("Base Price", D1)
            AddPricingHistory("Base Price", D1, iUnit, , , , "=", 78546, dblAmountSetto)
        End If

        '70
        If winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then

            Dim dblAmountSetto As Single


            Dim D35 As Single

            D35 = 0

            D35 += 5133

            dblAmountSetto = D35

            winPMC.SetPriceModValue("Base Price", D35)
            AddPricingHistory("Base Price", D35, iUnit, , , , "=", 78547, dblAmountSetto)
        End If

    End Sub
#End Region

#Region " Pricing Script GeneratePriceMods_PB9_R77513 "


    ''' <summary>
    ''' Second-band table for "Thermo Exterior &amp; Interior": 11228 above height 81 and 6417 at or
    ''' below 81.
    ''' </summary>
    <JitInPKCaching()> _
        Private Sub GeneratePriceMods_PB9_R77513(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        '69
        If winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then

            Dim dblAmountSetto As Single


            Dim D1 As Single

            D1 = 0

            D1 += 11228

            dblAmountSetto = D1

            winPMC.SetPriceModValue("Base Price", D1)
            AddPricingHistory("Base Price", D1, iUnit, , , , "=", 78574, dblAmountSetto)
        End If

        '70
        If winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then

            Dim dblAmountSetto As Single


            Dim D35 As Single

            D35 = 0

            D35 += 6417

            dblAmountSetto = D35

            winPMC.SetPriceModValue("Base Price", D35)
            ' For example, width 110 with thermo glazing and height 81 ends here with 6417.
            AddPricingHistory("Base Price", D35, iUnit, , , , "=", 78575, dblAmountSetto)
        End If

    End Sub
#End Region

#Region " Pricing Script GeneratePriceMods_PB9_R77514 "


    ''' <summary>
    ''' Second-band table shared by the five remaining answers: 10128 above height 81 and 5787 at or
    ''' below 81.
    ''' </summary>
    <JitInPKCaching()> _
        Private Sub GeneratePriceMods_PB9_R77514(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        '69
        If winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then

            Dim dblAmountSetto As Single


            Dim D1 As Single

            D1 = 0

            D1 += 10128

            dblAmountSetto = D1

            winPMC.SetPriceModValue("Base Price", D1)
            AddPricingHistory("Base Price", D1, iUnit, , , , "=", 78560, dblAmountSetto)
        End If

        '70
        If winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then

            Dim dblAmountSetto As Single


            Dim D35 As Single

            D35 = 0

            D35 += 5787

            dblAmountSetto = D35

            winPMC.SetPriceModValue("Base Price", D35)
            AddPricingHistory("Base Price", D35, iUnit, , , , "=", 78561, dblAmountSetto)
        End If

    End Sub
#End Region

#Region " Pricing Script GeneratePriceMods_PB9_R77508 "


    ''' <summary>
    ''' Third width band, (122.0625, 138.375], again splits by answer, here into R77515, R77516 and
    ''' R77517. Its amounts are the highest of the three bands for each glazing group.
    ''' </summary>
    <JitInPKCaching()> _
        Private Sub GeneratePriceMods_PB9_R77508(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        '185
        If winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77515(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        '186
        If winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77516(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        '189
        If winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            ' As in the other bands, the five answers in this chain share the single leaf R77517.
            GeneratePriceMods_PB9_R77517(wsProps, winProps, gaProps, winPMC, iUnit)

        ElseIf winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77517(wsProps, winProps, gaProps, winPMC, iUnit)

        ElseIf winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77517(wsProps, winProps, gaProps, winPMC, iUnit)

        ElseIf winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77517(wsProps, winProps, gaProps, winPMC, iUnit)

        ElseIf winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            GeneratePriceMods_PB9_R77517(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
        '193
    End Sub
#End Region

#Region " Pricing Script GeneratePriceMods_PB9_R77515 "


    ''' <summary>
    ''' Third-band table for "Single Exterior &amp; Interior": 11473 above height 81 and 6323 at or
    ''' below 81.
    ''' </summary>
    <JitInPKCaching()> _
        Private Sub GeneratePriceMods_PB9_R77515(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        '69
        If winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then

            Dim dblAmountSetto As Single


            Dim D1 As Single

            D1 = 0

            D1 += 11473

            dblAmountSetto = D1

            winPMC.SetPriceModValue("Base Price", D1)
            AddPricingHistory("Base Price", D1, iUnit, , , , "=", 78548, dblAmountSetto)
        End If

        '70
        If winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then

            Dim dblAmountSetto As Single


            Dim D35 As Single

            D35 = 0

            D35 += 6323

            dblAmountSetto = D35

            winPMC.SetPriceModValue("Base Price", D35)
            AddPricingHistory("Base Price", D35, iUnit, , , , "=", 78549, dblAmountSetto)
        End If

    End Sub
#End Region

#Region " Pricing Script GeneratePriceMods_PB9_R77516 "


    ''' <summary>
    ''' Third-band table for "Thermo Exterior &amp; Interior": 13558 above height 81 and 7747 at or
    ''' below 81. These are the largest amounts in this group of tables.
    ''' </summary>
    <JitInPKCaching()> _
        Private Sub GeneratePriceMods_PB9_R77516(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        '69
        If winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then

            Dim dblAmountSetto As Single


            Dim D1 As Single

            D1 = 0

            D1 += 13558

            dblAmountSetto = D1

            winPMC.SetPriceModValue("Base Price", D1)
            ' The history call records 13558, the same value just written to winPMC.
            AddPricingHistory("Base Price", D1, iUnit, , , , "=", 78576, dblAmountSetto)
        End If

        '70
        If winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then

            Dim dblAmountSetto As Single


            Dim D35 As Single

            D35 = 0

            D35 += 7747

            dblAmountSetto = D35

            winPMC.SetPriceModValue("Base Price", D35)
            AddPricingHistory("Base Price", D35, iUnit, , , , "=", 78577, dblAmountSetto)
        End If

    End Sub
#End Region

#Region " Pricing Script GeneratePriceMods_PB9_R77517 "


    ''' <summary>
    ''' Third-band table shared by the five remaining answers: 12248 above height 81 and 7000 at or
    ''' below 81.
    ''' </summary>
    <JitInPKCaching()> _
        Private Sub GeneratePriceMods_PB9_R77517(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        '69
        If winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then

            Dim dblAmountSetto As Single


            Dim D1 As Single

            D1 = 0

            D1 += 12248

            dblAmountSetto = D1

            winPMC.SetPriceModValue("Base Price", D1)
            AddPricingHistory("Base Price", D1, iUnit, , , , "=", 78562, dblAmountSetto)
        End If

        '70
        If winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then

            Dim dblAmountSetto As Single


            Dim D35 As Single

            D35 = 0

            D35 += 7000

            dblAmountSetto = D35

            winPMC.SetPriceModValue("Base Price", D35)
            ' For example, width 130 with "Exterior Set Only, Single" and height 70 ends here and
            ' logs 7000.
            AddPricingHistory("Base Price", D35, iUnit, , , , "=", 78563, dblAmountSetto)
        End If

    End Sub
#End Region

#Region " Pricing Script GeneratePriceMods_PB9_R77081 "


    ''' <summary>
    ''' Second width router with different limits: (0, 116.5] goes to R77839 and (116.5, 138.5] goes
    ''' to R77840. Widths of 0 or less, or above 138.5, call neither method.
    ''' </summary>
    <JitInPKCaching()> _
        Private Sub GeneratePriceMods_PB9_R77081(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ''59
        If winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            ' The top limit is inclusive, so exactly 116.5 goes to R77839.
            If winProps.DV9_FrameWidthValue <= 116.5 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                GeneratePriceMods_PB9_R77839(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

        End If

        ''60
        If winProps.DV9_FrameWidthValue > 116.5 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            ' Because the outer test is strict, 116.5 itself never reaches this branch, while
            ' 116.51 up to 138.5 does.
            If winProps.DV9_FrameWidthValue <= 138.5 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                GeneratePriceMods_PB9_R77840(wsProps, winProps, gaProps, winPMC, iUnit)
            End If

        End If

    End Sub
#End Region


End Class
