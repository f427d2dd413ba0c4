' Picks a window's "Base Price" through two levels of routines: frame height and sill type choose
' a leaf, and the leaf uses the jamb depth answer to choose a fixed amount. The dispatchers
' R79514, R79545, R79548 and R79551 compare the visible frame height with 81.1875 for sills that
' are not all-PVC and with 81.5 for all-PVC sills, then call the matching leaf. Each leaf tests
' the jamb depth answer against two pairs of strings, writes that pair's amount into winPMC and
' logs it with AddPricingHistory. The all-PVC result comes from CustomCondition only while
' CFNotSet_IsAllPVCSill is set, and is then kept on winProps for every later test. R79509 instead
' picks between two routines by frame width band.
Option Strict Off
Option Explicit On

Partial Public Class GeneratedScript_Pricing
    Inherits WeltaRia.PKLibrary.NonCS_Pricing

    ''' <summary>
    ''' Calls R79554 for a non-PVC sill with height up to 81.1875 or an all-PVC sill up to 81.5, and
    ''' R79565 for the two upper ranges. For example, height 81.3 with an all-PVC sill fails the
    ''' first test, passes the 81.5 test and reaches R79554; the same height without an all-PVC sill
    ''' reaches R79565.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R79514(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' If D24_FrameHeightFree is not visible, every test in this routine is False and neither
        ' leaf is called, whatever the stored height.
        Dim bMatch As Boolean = (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bMatch Then
            ' The CustomCondition result is computed once and stored on winProps. Clearing the
            ' NotSet flag lets every later check in this file reuse it for the same window.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' A match here is only for sills that are not all-PVC. An all-PVC sill turns bMatch
            ' False and falls to the wider 81.5 limit below.
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        ' Reached when the height is over 81.1875, the field is hidden, or the sill is all-PVC.
        If Not bMatch Then
            bMatch = (winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' This branch only keeps a match for all-PVC sills. A non-PVC sill between 81.1875
                ' and 81.5 has already failed the first test and fails this one too.
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R79554(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Mirrors the first band with ">" in place of "<=". For a given sill type and a visible
        ' height, exactly one of the two leaves runs. Height 81.1875 exactly stays in the lower
        ' band.
        bMatch = (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            ' An all-PVC sill at 81.4 gives False here and False above, so it is priced only by
            ' the lower-band leaf.
            bMatch = (winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Runs after the first band is settled. With a visible height, the two bands cannot both
        ' match, so only one leaf writes a price.
        If bMatch Then
            GeneratePriceMods_PB7_R79565(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Leaf for the lower height band of R79514: 5201 for the shallower jamb pair and 5336 for the
    ''' deeper pair.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R79554(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The comparison is an exact string match that includes the inch mark. An answer outside
        ' the four listed values sets no base price.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim dPrice As Single, dValue As Single
            ' Starts at zero and adds the table amount, so dValue ends equal to the constant, here
            ' 5201. Single holds these whole numbers exactly.
            dValue = 0
            dValue = dValue + 5201
            dPrice = dValue
            ' The same value is written to the container and passed below as both the value and
            ' the price argument of the history entry.
            winPMC.SetPriceModValue("Base Price", dValue)
            ' Each branch passes its own integer to AddPricingHistory, so the two jamb pairs make
            ' distinct history entries.
            AddPricingHistory("Base Price", dValue, iUnit, -1, SubUnitTypes.unitUndefined, -1, "=", 79553, dPrice, False)
        End If

        ' One answer string cannot equal both pairs, so only one of these two blocks runs per
        ' call.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim dPrice As Single, dValue As Single
            dValue = 0
            dValue = dValue + 5336
            dPrice = dValue
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, -1, SubUnitTypes.unitUndefined, -1, "=", 79552, dPrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Leaf for the upper height band of R79514: 6321 for the shallower jamb pair, 6456 for the
    ''' deeper pair. Each is 1120 more than the matching lower-band amount.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R79565(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim dPrice As Single, dValue As Single
            dValue = 0
            dValue = dValue + 6321
            dPrice = dValue
            ' Writes the upper-band amount under the same "Base Price" key that R79554 uses.
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, -1, SubUnitTypes.unitUndefined, -1, "=", 79512, dPrice, False)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim dPrice As Single, dValue As Single
            dValue = 0
            dValue = dValue + 6456
            dPrice = dValue
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, -1, SubUnitTypes.unitUndefined, -1, "=", 79511, dPrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Has the same height and sill tests as R79514 but passes control to R79557 and R79566. If
    ''' CustomCondition already ran for this window, the cached sill flag is reused here.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R79545(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bMatch As Boolean = (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' A non-PVC sill at or under 81.1875 matches here and goes to R79557.
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = (winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' Only an all-PVC sill whose height is over 81.1875 but no more than 81.5 reaches
                ' this point with a match.
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R79557(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' This is the upper band for this dispatcher and leads to R79566.
        bMatch = (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            ' An all-PVC sill needs a height strictly above 81.5 to reach R79566.
            bMatch = (winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R79566(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Leaf for the lower band of R79545: 5476 for the shallower jamb pair and 5623 for the deeper
    ''' pair, a 147 step.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R79557(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim dPrice As Single, dValue As Single
            dValue = 0
            dValue = dValue + 5476
            dPrice = dValue
            winPMC.SetPriceModValue("Base Price", dValue)
            ' The history integer differs from the one used by the deeper-pair branch below.
            AddPricingHistory("Base Price", dValue, iUnit, -1, SubUnitTypes.unitUndefined, -1, "=", 79556, dPrice, False)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim dPrice As Single, dValue As Single
            dValue = 0
            dValue = dValue + 5623
            dPrice = dValue
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, -1, SubUnitTypes.unitUndefined, -1, "=", 79555, dPrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Leaf for the upper band of R79545: 6713 and 6860, again 147 apart. If the jamb answer
    ''' matches neither pair, winPMC is left unchanged.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R79566(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim dPrice As Single, dValue As Single
            dValue = 0
            dValue = dValue + 6713
            dPrice = dValue
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, -1, SubUnitTypes.unitUndefined, -1, "=", 79544, dPrice, False)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim dPrice As Single, dValue As Single
            dValue = 0
            dValue = dValue + 6860
            dPrice = dValue
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, -1, SubUnitTypes.unitUndefined, -1, "=", 79543, dPrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Has the same two-band height and sill tests, with lower-band leaf R79561 and upper-band leaf
    ''' R79567.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R79548(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bMatch As Boolean = (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Inverting the cached flag sends non-PVC sills to the 81.1875 limit and all-PVC sills
            ' to the fallback test.
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = (winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        ' bMatch is reused for the second band, so its value here has no effect on the upper-band
        ' tests that follow.
        If bMatch Then
            GeneratePriceMods_PB7_R79561(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Height 82.0 with any sill type passes into R79567: either this test succeeds, or, for an
        ' all-PVC sill, the 81.5 test below does.
        bMatch = (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = (winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R79567(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Leaf for the lower band of R79548: 6162 for the shallower jamb pair, 6309 for the deeper
    ''' pair.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R79561(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim dPrice As Single, dValue As Single
            dValue = 0
            dValue = dValue + 6162
            dPrice = dValue
            winPMC.SetPriceModValue("Base Price", dValue)
            ' Both branches log with the "=" operator string, so the amount logged is the value
            ' that was set, not a change to it.
            AddPricingHistory("Base Price", dValue, iUnit, -1, SubUnitTypes.unitUndefined, -1, "=", 79560, dPrice, False)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim dPrice As Single, dValue As Single
            dValue = 0
            dValue = dValue + 6309
            dPrice = dValue
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, -1, SubUnitTypes.unitUndefined, -1, "=", 79559, dPrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Leaf for the upper band of R79548: 8313 and 8487. These are the same amounts R79568 sets,
    ''' but the history integers differ.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R79567(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim dPrice As Single, dValue As Single
            dValue = 0
            dValue = dValue + 8313
            dPrice = dValue
            ' Writes 8313 when the answer is in the shallower pair.
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, -1, SubUnitTypes.unitUndefined, -1, "=", 79547, dPrice, False)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim dPrice As Single, dValue As Single
            dValue = 0
            dValue = dValue + 8487
            dPrice = dValue
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, -1, SubUnitTypes.unitUndefined, -1, "=", 79546, dPrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Has the same height and sill tests as the other dispatchers, routing to R79564 below the
    ''' threshold and R79568 above it.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R79551(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bMatch As Boolean = (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Every dispatcher reads the shared CF_IsAllPVCSill. Resetting CFNotSet_IsAllPVCSill
            ' elsewhere would make the next check call CustomCondition again.
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = (winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R79564(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' A hidden height field fails this test and the 81.5 test alike, so no upper-band price is
        ' set.
        bMatch = (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            ' An all-PVC sill at exactly 81.5 fails here and was already priced by R79564.
            bMatch = (winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R79568(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Leaf for the lower band of R79551: 6983 for the shallower jamb pair and 7156 for the deeper
    ''' pair.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R79564(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim dPrice As Single, dValue As Single
            dValue = 0
            dValue = dValue + 6983
            dPrice = dValue
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, -1, SubUnitTypes.unitUndefined, -1, "=", 79563, dPrice, False)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim dPrice As Single, dValue As Single
            dValue = 0
            dValue = dValue + 7156
            dPrice = dValue
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, -1, SubUnitTypes.unitUndefined, -1, "=", 79562, dPrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Leaf for the upper band of R79551: 8313 and 8487, matching R79567's amounts but logged with
    ''' different integers.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R79568(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim dPrice As Single, dValue As Single
            dValue = 0
            dValue = dValue + 8313
            dPrice = dValue
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, -1, SubUnitTypes.unitUndefined, -1, "=", 79550, dPrice, False)
        End If

        ' A blank or unlisted jamb depth answer matches neither block, so this leaf adds no
        ' history entry.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim dPrice As Single, dValue As Single
            dValue = 0
            dValue = dValue + 8487
            dPrice = dValue
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, -1, SubUnitTypes.unitUndefined, -1, "=", 79549, dPrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Splits on frame width instead of height: greater than 0 up to 116.1875 goes to R79510, and
    ''' above that up to 138.1875 goes to R79517.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R79509(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The visibility check appears twice in this condition but has the same result. A width of
        ' 0 or less, or a hidden width field, calls nothing.
        If (winProps.DV5_FrameWidthValue <= 116.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso winProps.DV5_FrameWidthValue > 0 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            GeneratePriceMods_PB7_R79510(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' The lower bound is strict, so a width of exactly 116.1875 goes only to R79510. Widths
        ' over 138.1875 get no call from this routine. For example, 120 goes to R79517.
        If (winProps.DV5_FrameWidthValue <= 138.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso winProps.DV5_FrameWidthValue > 116.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            GeneratePriceMods_PB7_R79517(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

End Class
