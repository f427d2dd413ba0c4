' Prices mullion frame base jamb depth upcharges for one window unit in price book 9 by walking a
' tree of condition methods. R77330 sorts the frame width into bands and hands off to a
' height-splitting method; each of those (R77531 through R77534 here) splits on frame height, with
' the cut-off at 81.188 for units without an all-PVC sill and at 81.5 for units with one, and
' calls one of two leaf methods. Each leaf reads the jamb depth answer, sets the "Base Price"
' modifier on the shared PriceModContainer and records a matching pricing history entry. The
' all-PVC sill flag is computed through CustomCondition only while CFNotSet_IsAllPVCSill is set,
' then stored on winProps, so later checks anywhere in the tree reuse the same value.
Option Strict Off
Option Explicit On

Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports WeltaRia.Interface
Imports WeltaRia.DataAccess.Interface

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing
    'BASE PRICE BOOK GENERATED CODE FOR 135000 SERIES

    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R82635(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Leaf pricer for the left mullion: the two QV11 tests check disjoint pairs of answers, so
        ' at most one branch runs, and any answer outside the four listed strings leaves the
        ' container and the history untouched. The match is a string comparison that includes the
        ' trailing inch mark.
        Dim sglPrice As Single, sglTotalPrice As Single

        'QV11
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" _
                     OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            'Add Upcharge for Mullion Left F.O. Frame Base Jamb Depth
            sglPrice = 0
            ' The If True guard never fails, so after the reset to 0 the price is exactly the
            ' constant: 5473 for the 5 3/8 or 5 1/2 answers.
            If True Then sglPrice += 5473
            ' Only one charge is added in this branch, so the total is the same value as the
            ' price; both are handed to AddPricingHistory.
            sglTotalPrice = sglPrice
            ' The result reaches the caller through the container it passed in, under the "Base
            ' Price" key, since the method returns nothing.
            winPMC.SetPriceModValue("Base Price", sglPrice)
            ' Logs the same amount with the unit number converted to Single; the numeric argument
            ' differs per branch (78006 here, 78008 below), so the two possible entries can be
            ' told apart.
            AddPricingHistory("Base Price", sglPrice, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 78006, sglTotalPrice, False)
        End If
        'QV11
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" _
                     OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            'Add Upcharge for Mullion Left F.O. Frame Base Jamb Depth
            sglPrice = 0
            ' The 6 5/8 or 7 1/4 answers carry the higher charge, 5667 instead of 5473.
            If True Then sglPrice += 5667
            sglTotalPrice = sglPrice
            winPMC.SetPriceModValue("Base Price", sglPrice)
            AddPricingHistory("Base Price", sglPrice, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 78008, sglTotalPrice, False)
        End If

    End Sub


    ''' <summary>
    ''' Chooses between two right mullion leaves by frame height and sill type. The first half calls
    ''' R82627 when the height is at most 81.188 without an all-PVC sill, or at most 81.5 with one;
    ''' the second half calls R82634 when the height is above those same limits. For any ordinary
    ''' height with a visible height field exactly one leaf runs; if IsVisible fails for
    ''' D3_FrameHeightFree, neither does.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77531(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' bApply is reused for both halves; each half assigns it afresh before testing, so the
        ' first result does not leak into the second.
        Dim bApply As Boolean

        'DV3
        bApply = winProps.DV3_FrameHeightValue <= 81.188F _
                       AndAlso IsVisible(winProps.D3_FrameHeightFree)
        ' The sill condition is consulted only after the height limit passes; AndAlso also keeps
        ' IsVisible from running when the height test already fails.
        If bApply Then

            'IsAllPVCSill
            If winProps.CFNotSet_IsAllPVCSill Then
                ' The sill condition is evaluated lazily and stored on winProps; clearing the
                ' NotSet flag below makes every later check, here and in sibling methods that
                ' receive the same winProps, reuse the stored answer.
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", _
                    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If

            ' Negated because this first test covers units without an all-PVC sill; an all-PVC
            ' unit fails here and gets a second chance against the wider 81.5 limit.
            bApply = Not winProps.CF_IsAllPVCSill
        End If
        ' Example: height 81.3 with an all-PVC sill fails 81.3 <= 81.188, then passes 81.3 <= 81.5
        ' and the sill check below, so R82627 runs. The same height without the sill fails both
        ' tests and is priced by the second half instead.
        If Not bApply Then

            'DV3
            bApply = winProps.DV3_FrameHeightValue <= 81.5F _
                           AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bApply Then

                'IsAllPVCSill
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", _
                        New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If

                ' Not negated here: the 81.5 allowance applies only to all-PVC sills.
                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        If bApply Then
            GeneratePriceMods_PB9_R82627(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'DV3
        bApply = winProps.DV3_FrameHeightValue > 81.188F _
                       AndAlso IsVisible(winProps.D3_FrameHeightFree)
        ' The second half mirrors the first with > in place of <=, so the two halves split the
        ' height range at the same cut-offs.
        If bApply Then

            'IsAllPVCSill
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", _
                    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If

            bApply = Not winProps.CF_IsAllPVCSill
        End If
        ' Example: height 81.3 without an all-PVC sill passes 81.3 > 81.188 and the negated sill
        ' check, so bApply is already True and this fallback is skipped. An all-PVC unit at 81.3
        ' fails here as well, since 81.3 is not above 81.5.
        If Not bApply Then

            'DV3
            bApply = winProps.DV3_FrameHeightValue > 81.5F _
                           AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bApply Then

                'IsAllPVCSill
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", _
                        New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If

                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        If bApply Then
            ' R82634 carries the larger charges of the two right mullion leaves: 6338 or 6532,
            ' against 4557 or 4751 in R82627.
            GeneratePriceMods_PB9_R82634(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Right mullion leaf for units at or under the height cut-off: 4557 for the 5 3/8 or 5 1/2
    ''' answer, 4751 for 6 5/8 or 7 1/4. Each amount is set as "Base Price" and logged with its own
    ''' number.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R82627(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim sglPrice As Single, sglTotalPrice As Single

        'QV11
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" _
                      OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            'Add Upcharge for Mullion Right F.O. Frame Base Jamb Depth
            sglPrice = 0
            If True Then sglPrice += 4557
            sglTotalPrice = sglPrice
            winPMC.SetPriceModValue("Base Price", sglPrice)
            AddPricingHistory("Base Price", sglPrice, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 78387, sglTotalPrice, False)
        End If
        'QV11
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" _
                      OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            'Add Upcharge for Mullion Right F.O. Frame Base Jamb Depth
            sglPrice = 0
            If True Then sglPrice += 4751
            sglTotalPrice = sglPrice
            winPMC.SetPriceModValue("Base Price", sglPrice)
            AddPricingHistory("Base Price", sglPrice, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 78389, sglTotalPrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Right mullion leaf for units above the height cut-off; same shape as R82627, with 6338 and
    ''' 6532 logged as 78388 and 78390.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R82634(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim sglPrice As Single, sglTotalPrice As Single

        'QV11
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" _
                      OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            'Add Upcharge for Mullion Right F.O. Frame Base Jamb Depth
            sglPrice = 0
            If True Then sglPrice += 6338
            sglTotalPrice = sglPrice
            winPMC.SetPriceModValue("Base Price", sglPrice)
            AddPricingHistory("Base Price", sglPrice, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 78388, sglTotalPrice, False)
        End If
        'QV11
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" _
                      OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            'Add Upcharge for Mullion Right F.O. Frame Base Jamb Depth
            sglPrice = 0
            If True Then sglPrice += 6532
            sglTotalPrice = sglPrice
            winPMC.SetPriceModValue("Base Price", sglPrice)
            AddPricingHistory("Base Price", sglPrice, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 78390, sglTotalPrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Same height and sill split as R77531, but it feeds the left mullion leaves: R82628 at or
    ''' below the cut-off and R82633 above it.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77532(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bApply As Boolean

        'DV3
        bApply = winProps.DV3_FrameHeightValue <= 81.188F _
                       AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bApply Then

            'IsAllPVCSill
            If winProps.CFNotSet_IsAllPVCSill Then
                ' If an earlier method has already cleared CFNotSet_IsAllPVCSill on this winProps,
                ' this block is skipped and the stored flag decides.
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", _
                    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If

            bApply = Not winProps.CF_IsAllPVCSill
        End If
        If Not bApply Then

            'DV3
            bApply = winProps.DV3_FrameHeightValue <= 81.5F _
                           AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bApply Then

                'IsAllPVCSill
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", _
                        New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If

                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        If bApply Then
            GeneratePriceMods_PB9_R82628(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'DV3
        bApply = winProps.DV3_FrameHeightValue > 81.188F _
                       AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bApply Then

            'IsAllPVCSill
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", _
                    New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If

            bApply = Not winProps.CF_IsAllPVCSill
        End If
        If Not bApply Then

            'DV3
            bApply = winProps.DV3_FrameHeightValue > 81.5F _
                           AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bApply Then

                'IsAllPVCSill
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", _
                       New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If

                ' With an all-PVC sill and a height of, say, 81.6, this fallback passes 81.6 >
                ' 81.5, so R82633 runs; at 81.4 it fails and R82628 has already run above.
                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        If bApply Then
            GeneratePriceMods_PB9_R82633(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Left mullion leaf for the lower height band: 5081 or 5321 by jamb depth answer, logged as
    ''' 78399 or 78401.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R82628(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim sglPrice As Single, sglTotalPrice As Single

        'QV11
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" _
                      OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            'Add Upcharge for Mullion Left F.O. Frame Base Jamb Depth
            sglPrice = 0
            If True Then sglPrice += 5081
            sglTotalPrice = sglPrice
            winPMC.SetPriceModValue("Base Price", sglPrice)
            AddPricingHistory("Base Price", sglPrice, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 78399, sglTotalPrice, False)
        End If
        'QV11
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" _
                      OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            'Add Upcharge for Mullion Left F.O. Frame Base Jamb Depth
            sglPrice = 0
            If True Then sglPrice += 5321
            sglTotalPrice = sglPrice
            winPMC.SetPriceModValue("Base Price", sglPrice)
            AddPricingHistory("Base Price", sglPrice, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 78401, sglTotalPrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Left mullion leaf for the upper height band: 7470 or 7710, logged as 78400 or 78402; an
    ''' unmatched answer adds nothing.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R82633(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim sglPrice As Single, sglTotalPrice As Single

        'QV11
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" _
                      OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            'Add Upcharge for Mullion Left F.O. Frame Base Jamb Depth
            sglPrice = 0
            If True Then sglPrice += 7470
            sglTotalPrice = sglPrice
            winPMC.SetPriceModValue("Base Price", sglPrice)
            AddPricingHistory("Base Price", sglPrice, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 78400, sglTotalPrice, False)
        End If
        'QV11
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" _
                      OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            'Add Upcharge for Mullion Left F.O. Frame Base Jamb Depth
            sglPrice = 0
            If True Then sglPrice += 7710
            sglTotalPrice = sglPrice
            winPMC.SetPriceModValue("Base Price", sglPrice)
            AddPricingHistory("Base Price", sglPrice, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 78402, sglTotalPrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Routes by frame width to one band method, passing the arguments through unchanged: (0,
    ''' 89.125] to R77533, (89.125, 105.625] to R77534, (105.625, 125.125] to R77535 and (125.125,
    ''' 141.5] to R77536. Widths of 0 or less, widths above 141.5 and a width field that fails
    ''' IsVisible match no band, so no upcharge is produced. Each boundary value belongs to the
    ''' lower band; for example, 105.625 goes to R77534.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77330(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'DV9
        If winProps.DV9_FrameWidthValue <= 89.125F _
                       AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            'DV9
            If winProps.DV9_FrameWidthValue > 0.0F _
                           AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

                ' Both nested tests must hold: the outer one caps the width and the inner one
                ' excludes zero and negative widths.
                GeneratePriceMods_PB9_R77533(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        'DV9
        If winProps.DV9_FrameWidthValue > 89.125F _
                       AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            'DV9
            If winProps.DV9_FrameWidthValue <= 105.625F _
                           AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

                ' Example: width 100 is above 89.125 and at most 105.625, so only this call runs.
                GeneratePriceMods_PB9_R77534(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        'DV9
        If winProps.DV9_FrameWidthValue > 105.625F _
                       AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            'DV9
            If winProps.DV9_FrameWidthValue <= 125.125F _
                           AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

                GeneratePriceMods_PB9_R77535(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        'DV9
        If winProps.DV9_FrameWidthValue <= 141.5F _
                       AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

            'DV9
            If winProps.DV9_FrameWidthValue > 125.125F _
                           AndAlso IsVisible(winProps.D9_FrameWidthFree) Then

                ' This band tests its bounds in the reverse order, upper limit outside and lower
                ' limit inside, which gives the same range as the other bands' layout.
                GeneratePriceMods_PB9_R77536(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Height and sill split for the narrowest width band; it calls the X-Mull/Double Mull leaves,
    ''' R82629 at or below the cut-off and R82630 above it.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77533(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bApply As Boolean

        'DV3
        bApply = winProps.DV3_FrameHeightValue <= 81.188F _
                       AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bApply Then

            'IsAllPVCSill
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", _
                   New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If

            bApply = Not winProps.CF_IsAllPVCSill
        End If
        If Not bApply Then

            'DV3
            bApply = winProps.DV3_FrameHeightValue <= 81.5F _
                           AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bApply Then

                'IsAllPVCSill
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", _
                       New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If

                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        If bApply Then
            ' Reached for a non-PVC unit at or below 81.188, or an all-PVC unit at or below 81.5.
            GeneratePriceMods_PB9_R82629(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'DV3
        bApply = winProps.DV3_FrameHeightValue > 81.188F _
                       AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bApply Then

            'IsAllPVCSill
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", _
                   New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If

            bApply = Not winProps.CF_IsAllPVCSill
        End If
        If Not bApply Then

            'DV3
            bApply = winProps.DV3_FrameHeightValue > 81.5F _
                           AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bApply Then

                'IsAllPVCSill
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", _
                        New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If

                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        If bApply Then
            GeneratePriceMods_PB9_R82630(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' X-Mull/Double Mull leaf for the lower height band: 3560 or 3731. The second test lists 7 1/4
    ''' before 6 5/8, but with OrElse the order does not matter, and the same two answers match as
    ''' in the other leaves.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R82629(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim sglPrice As Single, sglTotalPrice As Single

        'QV11
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" _
                      OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            'Add Upcharge for Mullion X-Mull/Double Mull Frame Base Jamb Depth
            sglPrice = 0
            If True Then sglPrice += 3560
            sglTotalPrice = sglPrice
            winPMC.SetPriceModValue("Base Price", sglPrice)
            AddPricingHistory("Base Price", sglPrice, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 78001, sglTotalPrice, False)
        End If
        'QV11
        If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" _
                      OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then

            'Add Upcharge for Mullion X-Mull/Double Mull Frame Base Jamb Depth
            sglPrice = 0
            If True Then sglPrice += 3731
            sglTotalPrice = sglPrice
            winPMC.SetPriceModValue("Base Price", sglPrice)
            AddPricingHistory("Base Price", sglPrice, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 78003, sglTotalPrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Upper height band counterpart of R82629, with 5047 or 5219 logged as 78002 or 78004.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R82630(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim sglPrice As Single, sglTotalPrice As Single

        'QV11
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" _
                      OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            'Add Upcharge for Mullion X-Mull/Double Mull Frame Base Jamb Depth
            sglPrice = 0
            If True Then sglPrice += 5047
            sglTotalPrice = sglPrice
            winPMC.SetPriceModValue("Base Price", sglPrice)
            AddPricingHistory("Base Price", sglPrice, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 78002, sglTotalPrice, False)
        End If
        'QV11
        If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" _
                      OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then

            'Add Upcharge for Mullion X-Mull/Double Mull Frame Base Jamb Depth
            sglPrice = 0
            If True Then sglPrice += 5219
            sglTotalPrice = sglPrice
            winPMC.SetPriceModValue("Base Price", sglPrice)
            AddPricingHistory("Base Price", sglPrice, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 78004, sglTotalPrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Split for the band above 89.125 and up to 105.625 wide; it calls R82631 for the lower height
    ''' band and R82632 for the upper one.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R77534(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bApply As Boolean

        'DV3
        bApply = winProps.DV3_FrameHeightValue <= 81.188F _
                       AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bApply Then

            'IsAllPVCSill
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", _
                   New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If

            bApply = Not winProps.CF_IsAllPVCSill
        End If
        If Not bApply Then

            'DV3
            bApply = winProps.DV3_FrameHeightValue <= 81.5F _
                           AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bApply Then

                'IsAllPVCSill
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", _
                       New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If

                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        If bApply Then
            ' Uses the Active variant of the X-Mull/Double Mull leaf, unlike R77533, which calls
            ' R82629 for the same height band.
            GeneratePriceMods_PB9_R82631(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'DV3
        bApply = winProps.DV3_FrameHeightValue > 81.188F _
                       AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bApply Then

            'IsAllPVCSill
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", _
                   New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If

            bApply = Not winProps.CF_IsAllPVCSill
        End If
        If Not bApply Then

            'DV3
            bApply = winProps.DV3_FrameHeightValue > 81.5F _
                           AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bApply Then

                'IsAllPVCSill
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", _
                        New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If

                bApply = winProps.CF_IsAllPVCSill
            End If
        End If
        If bApply Then
            GeneratePriceMods_PB9_R82632(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Active X-Mull/Double Mull leaf for the lower height band of the second width band: 3873 or
    ''' 4067, logged as 78383 or 78385.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB9_R82631(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim sglPrice As Single, sglTotalPrice As Single

        'QV11
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" _
                      OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            'Add Upcharge for Mullion X-Mull/Double Mull Active Frame Base Jamb Depth
            sglPrice = 0
            If True Then sglPrice += 3873
            sglTotalPrice = sglPrice
            winPMC.SetPriceModValue("Base Price", sglPrice)
            AddPricingHistory("Base Price", sglPrice, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 78383, sglTotalPrice, False)
        End If
        'QV11
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" _
                      OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            'Add Upcharge for Mullion X-Mull/Double Mull Active Frame Base Jamb Depth
            sglPrice = 0
            ' As in every leaf, the price and the total are the same constant; 4067 applies to the
            ' 6 5/8 and 7 1/4 answers.
            If True Then sglPrice += 4067
            sglTotalPrice = sglPrice
            winPMC.SetPriceModValue("Base Price", sglPrice)
            AddPricingHistory("Base Price", sglPrice, CType(iUnit, Single), -1, CType(-1, SubUnitTypes), -1, "=", 78385, sglTotalPrice, False)
        End If

    End Sub

End Class
