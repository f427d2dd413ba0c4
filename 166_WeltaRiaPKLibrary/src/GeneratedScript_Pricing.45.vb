' Picks a fixed base price for a window from its frame width, frame height, product type and jamb
' depth answer, then stores it in the window's PriceModContainer and logs it with
' AddPricingHistory. Dispatcher methods route by product type, then by jamb depth text, then by
' frame height, and end at leaf methods that test the frame width either against ranges or against
' exact values. Every method takes the same five arguments and forwards them unchanged to the next
' rule, so the only state touched is winPMC and the pricing history. Sibling tests within each
' method are disjoint, so each leaf writes at most one price per call, and input matching no
' branch leaves winPMC untouched.
Imports System.Math
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.Interface
Imports WeltaRia.PKLibrary.Enumerations
Imports cm = ZALDETIA.DataAccessInterface.CalendarModule
Imports ZALDETIA.ComponentModel

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Generated Code for Formula.. Group on PB4 Rule 60063"

    ''' <summary>
    ''' Prices by frame width in four bands that touch but do not overlap: (0, 32.8125], (32.8125,
    ''' 38.3125], (38.3125, 44.8125] and (44.8125, 50.25]. These give 620, 663.5, 871.5 and 979. A
    ''' width that is zero or less, above 50.25, or hidden by IsVisible sets no price.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60063(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The strict > 0 lower bound keeps a zero or negative width out of every band. A width of
        ' exactly 32.8125 lands here, because the next band needs a value above 32.8125.
        If winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 32.8125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim nOriginalPMValue As Single
                Dim nPriceModValue As Single

                ' Starting at zero and adding one constant makes the result equal that constant.
                ' The copy into nOriginalPMValue is taken before anything could change it, so the
                ' history records the same number as both the applied value and the original.
                nPriceModValue = 0.0

                nPriceModValue += 620

                nOriginalPMValue = nPriceModValue

                ' Stores the value under the name "Base Price" in this window's container. The
                ' same name string is passed to AddPricingHistory on the next line, so the log
                ' entry matches what was stored.
                winPMC.SetPriceModValue("Base Price", nPriceModValue)
                ' The rule number logged (60060) is the number of this band, not the method's own
                ' 60063. Each band logs its own number, so a history entry shows which width range
                ' produced the price.
                AddPricingHistory("Base Price", nPriceModValue, iUnit, -1, -1, -1, "=", 60060, nOriginalPMValue, False)

            End If

        End If

        ' For a width of 35 the first block fails its inner test (35 > 32.8125), and this block
        ' matches, because 35 > 32.8125 and 35 <= 38.3125. That gives 663.5, logged under 60064.
        If winProps.DV9_FrameWidthValue > 32.8125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 38.3125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim nOriginalPMValue As Single
                Dim nPriceModValue As Single

                nPriceModValue = 0.0

                nPriceModValue += 663.5

                nOriginalPMValue = nPriceModValue

                winPMC.SetPriceModValue("Base Price", nPriceModValue)
                AddPricingHistory("Base Price", nPriceModValue, iUnit, -1, -1, -1, "=", 60064, nOriginalPMValue, False)

            End If

        End If

        ' For a width of 40 only this block matches (38.3125 < 40 <= 44.8125), so the base price
        ' is 871.5, logged under 60065.
        If winProps.DV9_FrameWidthValue > 38.3125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 44.8125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim nOriginalPMValue As Single
                Dim nPriceModValue As Single

                nPriceModValue = 0.0

                nPriceModValue += 871.5

                nOriginalPMValue = nPriceModValue

                winPMC.SetPriceModValue("Base Price", nPriceModValue)
                AddPricingHistory("Base Price", nPriceModValue, iUnit, -1, -1, -1, "=", 60065, nOriginalPMValue, False)

            End If

        End If

        ' This is the top band, and 50.25 is the largest width this rule prices. A width of 51
        ' falls through every block and leaves winPMC unchanged.
        If winProps.DV9_FrameWidthValue > 44.8125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 50.25 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim nOriginalPMValue As Single
                Dim nPriceModValue As Single

                nPriceModValue = 0.0

                nPriceModValue += 979

                nOriginalPMValue = nPriceModValue

                winPMC.SetPriceModValue("Base Price", nPriceModValue)
                AddPricingHistory("Base Price", nPriceModValue, iUnit, -1, -1, -1, "=", 60066, nOriginalPMValue, False)

            End If

        End If
    End Sub
#End Region

#Region "Generated Code for Formula.. Group on PB4 Rule 60068"

    ''' <summary>
    ''' Uses the same four width bands as the rule above, with prices 625, 669.5, 871.5 and 979.
    ''' Only the two narrow bands differ from that rule, by 5 and 6; the two wide bands carry
    ''' identical prices.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60068(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The band bounds must stay identical to those in the other width-band rules. Otherwise a
        ' width could match two blocks, or none, and get a different price depending on which rule
        ' runs.
        If winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 32.8125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim nOriginalPMValue As Single
                Dim nPriceModValue As Single

                nPriceModValue = 0.0

                nPriceModValue += 625

                nOriginalPMValue = nPriceModValue

                winPMC.SetPriceModValue("Base Price", nPriceModValue)
                AddPricingHistory("Base Price", nPriceModValue, iUnit, -1, -1, -1, "=", 60067, nOriginalPMValue, False)

            End If

        End If

        If winProps.DV9_FrameWidthValue > 32.8125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 38.3125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim nOriginalPMValue As Single
                Dim nPriceModValue As Single

                nPriceModValue = 0.0

                nPriceModValue += 669.5

                nOriginalPMValue = nPriceModValue

                winPMC.SetPriceModValue("Base Price", nPriceModValue)
                AddPricingHistory("Base Price", nPriceModValue, iUnit, -1, -1, -1, "=", 60069, nOriginalPMValue, False)

            End If

        End If

        If winProps.DV9_FrameWidthValue > 38.3125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 44.8125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim nOriginalPMValue As Single
                Dim nPriceModValue As Single

                nPriceModValue = 0.0

                ' This price equals the one in the same band of the rule above. Only the logged
                ' rule number (60070) tells the two apart in the history.
                nPriceModValue += 871.5

                nOriginalPMValue = nPriceModValue

                winPMC.SetPriceModValue("Base Price", nPriceModValue)
                AddPricingHistory("Base Price", nPriceModValue, iUnit, -1, -1, -1, "=", 60070, nOriginalPMValue, False)

            End If

        End If

        If winProps.DV9_FrameWidthValue > 44.8125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 50.25 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim nOriginalPMValue As Single
                Dim nPriceModValue As Single

                nPriceModValue = 0.0

                nPriceModValue += 979

                nOriginalPMValue = nPriceModValue

                winPMC.SetPriceModValue("Base Price", nPriceModValue)
                AddPricingHistory("Base Price", nPriceModValue, iUnit, -1, -1, -1, "=", 60071, nOriginalPMValue, False)

            End If

        End If
    End Sub
#End Region

#Region "Generated Code for Formula.. Group on PB4 Rule 60073"

    ''' <summary>
    ''' Chooses a width-band price table by frame height, using the ranges (0, 79.1875] and
    ''' (79.1875, 81.1875]. A height of 80 goes to the 60079 table and a height of 79.1875 to the
    ''' 60074 table. A height above 81.1875, at or below zero, or not visible calls neither table,
    ''' so no price is set.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60073(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Both height tests need IsVisible on the height field, so a hidden height skips pricing
        ' even when its value is in range.
        If winProps.DV8_FrameHeightValue > 0 AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
            If winProps.DV8_FrameHeightValue <= 79.1875 AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
                GeneratePriceMods_PB4_R60074(wsProps, winProps, gaProps, winPMC, iUnit)

            End If
        End If

        ' The lower bound is strict, so the boundary height 79.1875 is handled only by the first
        ' branch, and at most one nested rule runs.
        If winProps.DV8_FrameHeightValue > 79.1875 AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
            If winProps.DV8_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
                GeneratePriceMods_PB4_R60079(wsProps, winProps, gaProps, winPMC, iUnit)

            End If
        End If
    End Sub
#End Region

#Region "Generated Code for Formula.. Group on PB4 Rule 60074"

    ''' <summary>
    ''' This is the lower-height price table, with width bands priced 631.5, 676, 883 and 991.5. For
    ''' a width of 45 only the last block matches (44.8125 &lt; 45 &lt;= 50.25), giving 991.5 under
    ''' rule 60077.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60074(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 32.8125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim nOriginalPMValue As Single
                Dim nPriceModValue As Single

                nPriceModValue = 0.0

                nPriceModValue += 631.5

                nOriginalPMValue = nPriceModValue

                winPMC.SetPriceModValue("Base Price", nPriceModValue)
                AddPricingHistory("Base Price", nPriceModValue, iUnit, -1, -1, -1, "=", 60072, nOriginalPMValue, False)

            End If

        End If

        If winProps.DV9_FrameWidthValue > 32.8125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 38.3125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim nOriginalPMValue As Single
                Dim nPriceModValue As Single

                nPriceModValue = 0.0

                nPriceModValue += 676

                nOriginalPMValue = nPriceModValue

                winPMC.SetPriceModValue("Base Price", nPriceModValue)
                AddPricingHistory("Base Price", nPriceModValue, iUnit, -1, -1, -1, "=", 60075, nOriginalPMValue, False)

            End If

        End If

        If winProps.DV9_FrameWidthValue > 38.3125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 44.8125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim nOriginalPMValue As Single
                Dim nPriceModValue As Single

                nPriceModValue = 0.0

                nPriceModValue += 883

                nOriginalPMValue = nPriceModValue

                winPMC.SetPriceModValue("Base Price", nPriceModValue)
                AddPricingHistory("Base Price", nPriceModValue, iUnit, -1, -1, -1, "=", 60076, nOriginalPMValue, False)

            End If

        End If

        If winProps.DV9_FrameWidthValue > 44.8125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 50.25 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim nOriginalPMValue As Single
                Dim nPriceModValue As Single

                nPriceModValue = 0.0

                nPriceModValue += 991.5

                nOriginalPMValue = nPriceModValue

                winPMC.SetPriceModValue("Base Price", nPriceModValue)
                AddPricingHistory("Base Price", nPriceModValue, iUnit, -1, -1, -1, "=", 60077, nOriginalPMValue, False)

            End If

        End If
    End Sub
#End Region

#Region "Generated Code for Formula.. Group on PB4 Rule 60079"

    ''' <summary>
    ''' This is the taller-height price table, with width bands priced 637.5, 681, 883 and 991.5.
    ''' Its two wide bands repeat the lower-height table's prices, so height changes the price only
    ''' for widths up to 38.3125.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60079(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 32.8125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim nOriginalPMValue As Single
                Dim nPriceModValue As Single

                nPriceModValue = 0.0

                nPriceModValue += 637.5

                nOriginalPMValue = nPriceModValue

                winPMC.SetPriceModValue("Base Price", nPriceModValue)
                AddPricingHistory("Base Price", nPriceModValue, iUnit, -1, -1, -1, "=", 60078, nOriginalPMValue, False)

            End If

        End If

        If winProps.DV9_FrameWidthValue > 32.8125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 38.3125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim nOriginalPMValue As Single
                Dim nPriceModValue As Single

                nPriceModValue = 0.0

                nPriceModValue += 681

                nOriginalPMValue = nPriceModValue

                winPMC.SetPriceModValue("Base Price", nPriceModValue)
                AddPricingHistory("Base Price", nPriceModValue, iUnit, -1, -1, -1, "=", 60080, nOriginalPMValue, False)

            End If

        End If

        If winProps.DV9_FrameWidthValue > 38.3125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 44.8125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim nOriginalPMValue As Single
                Dim nPriceModValue As Single

                nPriceModValue = 0.0

                nPriceModValue += 883

                nOriginalPMValue = nPriceModValue

                winPMC.SetPriceModValue("Base Price", nPriceModValue)
                AddPricingHistory("Base Price", nPriceModValue, iUnit, -1, -1, -1, "=", 60081, nOriginalPMValue, False)

            End If

        End If

        If winProps.DV9_FrameWidthValue > 44.8125 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 50.25 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                Dim nOriginalPMValue As Single
                Dim nPriceModValue As Single

                nPriceModValue = 0.0

                nPriceModValue += 991.5

                nOriginalPMValue = nPriceModValue

                winPMC.SetPriceModValue("Base Price", nPriceModValue)
                AddPricingHistory("Base Price", nPriceModValue, iUnit, -1, -1, -1, "=", 60082, nOriginalPMValue, False)

            End If

        End If
    End Sub
#End Region

#Region "Generated Code for Formula.. Group on PB4 Rule 59594"

    ''' <summary>
    ''' Splits on product type. The two tests are exact complements, so every call runs exactly one
    ''' of the nested rules: PE goes to 60084 and any other type goes to 60237.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R59594(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.iPType <> ProductTypes.PE Then
            GeneratePriceMods_PB4_R60237(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        If winProps.iPType = ProductTypes.PE Then
            GeneratePriceMods_PB4_R60084(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
    End Sub
#End Region

#Region "Generated Code for Formula.. Group on PB4 Rule 60237"

    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60237(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The comparison is an exact string match on the stored answer, inch mark included. An
        ' answer such as "5 3/8" without the trailing quote character matches neither test here
        ' and prices nothing.
        If winProps.QV7_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            GeneratePriceMods_PB4_R59595(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        ' The two deeper jamb answers share one price table. Choosing either one gives the same
        ' result.
        If winProps.QV7_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV7_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            GeneratePriceMods_PB4_R59601(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
    End Sub
#End Region

#Region "Generated Code for Formula.. Group on PB4 Rule 59595"

    ''' <summary>
    ''' Routes on exact height equality. Unlike the width tests in the leaf rules, this step does
    ''' not check IsVisible on the height field. A height between the two listed values, for example
    ''' 80, reaches no price table.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R59595(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV8_FrameHeightValue = 79.1875 Then
            GeneratePriceMods_PB4_R59596(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        If winProps.DV8_FrameHeightValue = 81.1875 Then
            GeneratePriceMods_PB4_R59602(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
    End Sub
#End Region

#Region "Generated Code for Formula.. Group on PB4 Rule 59596"

    ''' <summary>
    ''' Exact widths only. 59.375 gives 1790 and 70.375 gives 1989, a step of 199. Any other width,
    ''' for example 60, leaves winPMC unchanged because there is no range fallback in this rule.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R59596(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV9_FrameWidthValue = 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim nOriginalPMValue As Single
            Dim nPriceModValue As Single

            nPriceModValue = 0.0

            nPriceModValue += 1790

            nOriginalPMValue = nPriceModValue

            winPMC.SetPriceModValue("Base Price", nPriceModValue)
            AddPricingHistory("Base Price", nPriceModValue, iUnit, -1, -1, -1, "=", 59593, nOriginalPMValue, False)

        End If

        If winProps.DV9_FrameWidthValue = 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim nOriginalPMValue As Single
            Dim nPriceModValue As Single

            nPriceModValue = 0.0

            nPriceModValue += 1989

            nOriginalPMValue = nPriceModValue

            winPMC.SetPriceModValue("Base Price", nPriceModValue)
            AddPricingHistory("Base Price", nPriceModValue, iUnit, -1, -1, -1, "=", 59597, nOriginalPMValue, False)

        End If
    End Sub
#End Region

#Region "Generated Code for Formula.. Group on PB4 Rule 59602"

    ''' <summary>
    ''' This is the same width pair as the 79.1875 table, priced 16 higher at this height: 1806 =
    ''' 1790 + 16 and 2005 = 1989 + 16.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R59602(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV9_FrameWidthValue = 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim nOriginalPMValue As Single
            Dim nPriceModValue As Single

            nPriceModValue = 0.0

            nPriceModValue += 1806

            nOriginalPMValue = nPriceModValue

            winPMC.SetPriceModValue("Base Price", nPriceModValue)
            AddPricingHistory("Base Price", nPriceModValue, iUnit, -1, -1, -1, "=", 59598, nOriginalPMValue, False)

        End If

        If winProps.DV9_FrameWidthValue = 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim nOriginalPMValue As Single
            Dim nPriceModValue As Single

            nPriceModValue = 0.0

            nPriceModValue += 2005

            nOriginalPMValue = nPriceModValue

            winPMC.SetPriceModValue("Base Price", nPriceModValue)
            AddPricingHistory("Base Price", nPriceModValue, iUnit, -1, -1, -1, "=", 59599, nOriginalPMValue, False)

        End If
    End Sub
#End Region

#Region "Generated Code for Formula.. Group on PB4 Rule 59601"

    ''' <summary>
    ''' Mirrors the 5 3/8 height routing, but for the two deeper jamb answers. It sends 79.1875 and
    ''' 81.1875 to their own price tables and sends any other height nowhere.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R59601(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV8_FrameHeightValue = 79.1875 Then
            GeneratePriceMods_PB4_R59603(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        If winProps.DV8_FrameHeightValue = 81.1875 Then
            GeneratePriceMods_PB4_R59606(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
    End Sub
#End Region

#Region "Generated Code for Formula.. Group on PB4 Rule 59603"

    ''' <summary>
    ''' These prices are 24 above the shallower-jamb table at the same height (1814 = 1790 + 24 and
    ''' 2013 = 1989 + 24). The step between the two widths stays 199.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R59603(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV9_FrameWidthValue = 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim nOriginalPMValue As Single
            Dim nPriceModValue As Single

            nPriceModValue = 0.0

            nPriceModValue += 1814

            nOriginalPMValue = nPriceModValue

            winPMC.SetPriceModValue("Base Price", nPriceModValue)
            AddPricingHistory("Base Price", nPriceModValue, iUnit, -1, -1, -1, "=", 59600, nOriginalPMValue, False)

        End If

        If winProps.DV9_FrameWidthValue = 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim nOriginalPMValue As Single
            Dim nPriceModValue As Single

            nPriceModValue = 0.0

            nPriceModValue += 2013

            nOriginalPMValue = nPriceModValue

            winPMC.SetPriceModValue("Base Price", nPriceModValue)
            AddPricingHistory("Base Price", nPriceModValue, iUnit, -1, -1, -1, "=", 59607, nOriginalPMValue, False)

        End If
    End Sub
#End Region

#Region "Generated Code for Formula.. Group on PB4 Rule 59606"

    ''' <summary>
    ''' This is the deepest-jamb, taller-height table. Both its steps hold: 1830 is 16 above 1814
    ''' for height and 24 above 1806 for depth, and 2029 = 1830 + 199 for the wider frame.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R59606(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV9_FrameWidthValue = 59.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim nOriginalPMValue As Single
            Dim nPriceModValue As Single

            nPriceModValue = 0.0

            nPriceModValue += 1830

            nOriginalPMValue = nPriceModValue

            winPMC.SetPriceModValue("Base Price", nPriceModValue)
            AddPricingHistory("Base Price", nPriceModValue, iUnit, -1, -1, -1, "=", 59605, nOriginalPMValue, False)

        End If

        If winProps.DV9_FrameWidthValue = 70.375 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            Dim nOriginalPMValue As Single
            Dim nPriceModValue As Single

            nPriceModValue = 0.0

            nPriceModValue += 2029

            nOriginalPMValue = nPriceModValue

            winPMC.SetPriceModValue("Base Price", nPriceModValue)
            AddPricingHistory("Base Price", nPriceModValue, iUnit, -1, -1, -1, "=", 59604, nOriginalPMValue, False)

        End If
    End Sub
#End Region

#Region "Generated Code for Formula.. Group on PB4 Rule 60084"

    ''' <summary>
    ''' Applies the same jamb-depth string tests as rule 60237, but on the PE path. It routes 5 3/8
    ''' to 60085 and the two deeper answers to 60090.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60084(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV7_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            GeneratePriceMods_PB4_R60085(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        If winProps.QV7_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV7_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            GeneratePriceMods_PB4_R60090(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
    End Sub
#End Region

#Region "Generated Code for Formula.. Group on PB4 Rule 60085"

    ''' <summary>
    ''' Needs both width and height to equal one of four listed pairs, and needs both fields to be
    ''' visible. Widths 32.8125 and 38.3125 differ by 99.5. Height 81.1875 adds 8 over 79.1875, for
    ''' example 895 becomes 903.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60085(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' This combines width and height in one condition instead of nesting by height. A visible
        ' width of 32.8125 with a height of 80 therefore matches none of the four blocks.
        If winProps.DV9_FrameWidthValue = 32.8125 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV8_FrameHeightValue = 79.1875 AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
            Dim nOriginalPMValue As Single
            Dim nPriceModValue As Single

            nPriceModValue = 0.0

            nPriceModValue += 895

            nOriginalPMValue = nPriceModValue

            winPMC.SetPriceModValue("Base Price", nPriceModValue)
            AddPricingHistory("Base Price", nPriceModValue, iUnit, -1, -1, -1, "=", 60083, nOriginalPMValue, False)

        End If

        If winProps.DV9_FrameWidthValue = 38.3125 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV8_FrameHeightValue = 79.1875 AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
            Dim nOriginalPMValue As Single
            Dim nPriceModValue As Single

            nPriceModValue = 0.0

            nPriceModValue += 994.5

            nOriginalPMValue = nPriceModValue

            winPMC.SetPriceModValue("Base Price", nPriceModValue)
            AddPricingHistory("Base Price", nPriceModValue, iUnit, -1, -1, -1, "=", 60086, nOriginalPMValue, False)

        End If

        ' For width 32.8125 and height 81.1875, only this block matches. The base price is 903,
        ' logged under 60087.
        If winProps.DV9_FrameWidthValue = 32.8125 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV8_FrameHeightValue = 81.1875 AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
            Dim nOriginalPMValue As Single
            Dim nPriceModValue As Single

            nPriceModValue = 0.0

            nPriceModValue += 903

            nOriginalPMValue = nPriceModValue

            winPMC.SetPriceModValue("Base Price", nPriceModValue)
            AddPricingHistory("Base Price", nPriceModValue, iUnit, -1, -1, -1, "=", 60087, nOriginalPMValue, False)

        End If

        ' This is the largest pair in this table, 38.3125 by 81.1875, giving 1002.5. That is 994.5
        ' + 8 for the taller height.
        If winProps.DV9_FrameWidthValue = 38.3125 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV8_FrameHeightValue = 81.1875 AndAlso IsVisible(winProps.D8_FrameHeightFree) Then
            Dim nOriginalPMValue As Single
            Dim nPriceModValue As Single

            nPriceModValue = 0.0

            nPriceModValue += 1002.5

            nOriginalPMValue = nPriceModValue

            winPMC.SetPriceModValue("Base Price", nPriceModValue)
            AddPricingHistory("Base Price", nPriceModValue, iUnit, -1, -1, -1, "=", 60088, nOriginalPMValue, False)

        End If
    End Sub
#End Region
End Class
