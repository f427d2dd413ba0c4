' Sets a window's "Base Price" price modifier from a fixed table keyed by frame height, by whether
' the sill is all PVC, and by the base jamb depth answer. Four dispatcher methods each test frame
' height against 81.1875 or 81.5, depending on the IsAllPVCSill custom condition, and call one of
' two leaf methods: one for the lower height band and one for the higher. Each leaf matches the
' jamb depth answer against two pairs of strings, writes the matching amount into the
' PriceModContainer and records the step with AddPricingHistory. The IsAllPVCSill result is cached
' on winProps through CF_IsAllPVCSill and CFNotSet_IsAllPVCSill, so once any of these methods
' evaluates it, the others reuse it.
Option Strict Off
Option Explicit On

Imports System
Imports Microsoft.VisualBasic
Imports ZALDETIA.DataAccessInterface.Interface
Imports ZALDETIA.DataAccessInterface.ClassLibrary.DataAbstraction
Imports ZALDETIA.DataAccessInterface.ClassLibrary
Imports WeltaRia


Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Leaf rule that sets "Base Price" to 4956 for a 5 3/8" or 5 1/2" jamb depth and to 5072 for a
    ''' 6 5/8" or 7 1/4" depth. Any other answer, including an empty one, leaves the container
    ''' untouched, so any Base Price already stored there stays in place.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R82749(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Single holds every amount in this file exactly, because each is a whole number far below
        ' the 2^24 limit for exact integers in Single.
        Dim PMBaseVal, PMRetVal As Single
        ' The comparison is an exact string match that includes the trailing inch mark, so an
        ' answer with extra spaces or a different inch symbol matches neither block.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            ' Resetting before the += makes the pair act as a plain assignment of the table
            ' amount, so nothing carries over from an earlier block in the same call.
            PMBaseVal = 0

            PMBaseVal += 4956

            ' No adjustment is applied between base and result, so both values passed to the
            ' history are equal.
            PMRetVal = PMBaseVal

            ' Overwrites this window's "Base Price" entry with the table amount rather than adding
            ' to it.
            winPMC.SetPriceModValue("Base Price", PMBaseVal)


            ' Logs the step for unit iUnit with the "=" operator string, the base value, the
            ' result and a constant that is different in every branch of this file. The -1
            ' arguments are the same in every call here.
            AddPricingHistory("Base Price", PMBaseVal, iUnit, -1, -1, -1, "=", 63283, PMRetVal, False)
        End If

        ' Separate If rather than ElseIf, but one answer cannot equal strings from both pairs, so
        ' at most one block runs. For example, "7 1/4"" skips the block above and sets 5072 here.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            PMBaseVal = 0

            PMBaseVal += 5072

            PMRetVal = PMBaseVal

            winPMC.SetPriceModValue("Base Price", PMBaseVal)


            AddPricingHistory("Base Price", PMBaseVal, iUnit, -1, -1, -1, "=", 64444, PMRetVal, False)
        End If

    End Sub

    ''' <summary>
    ''' Same shape as the rule above, with 7607 for the 5 3/8" and 5 1/2" depths and 7742 for the 6
    ''' 5/8" and 7 1/4" depths.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R82750(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim PMBaseVal, PMRetVal As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            PMBaseVal = 0

            PMBaseVal += 7607

            PMRetVal = PMBaseVal

            winPMC.SetPriceModValue("Base Price", PMBaseVal)


            ' This history constant and the one in the second block differ, which keeps the two
            ' depth branches apart in the pricing history.
            AddPricingHistory("Base Price", PMBaseVal, iUnit, -1, -1, -1, "=", 74920, PMRetVal, False)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            PMBaseVal = 0

            PMBaseVal += 7742

            PMRetVal = PMBaseVal

            winPMC.SetPriceModValue("Base Price", PMBaseVal)


            AddPricingHistory("Base Price", PMBaseVal, iUnit, -1, -1, -1, "=", 74921, PMRetVal, False)
        End If

    End Sub

    ''' <summary>
    ''' Dispatcher that picks the lower-band price (R82751) or the higher-band price (R82756). The
    ''' band edge depends on the sill: 81.1875 when the sill is not all PVC, 81.5 when it is. When
    ''' the frame height field is not visible, neither leaf runs, and Base Price is not set here.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R64446(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' The height test comes first, and AndAlso short-circuits, so the custom condition is only
        ' evaluated for windows whose height is already in range.
        Dim bApplies As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
        If bApplies Then
            ' Lazy evaluation: the condition is computed once, stored on winProps, and the flag is
            ' cleared so later checks in this and the sibling dispatchers read the stored value.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Non-PVC sills qualify for the lower band only up to 81.1875.
            bApplies = Not winProps.CF_IsAllPVCSill
        End If
        ' Fallback for all-PVC sills, which get the wider lower band up to 81.5. A window that
        ' already qualified above never reaches this test.
        If Not bApplies Then
            bApplies = winProps.DV24_FrameHeightValue <= 81.5 AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
            If bApplies Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' Example: height 81.3 with an all-PVC sill fails the first test (81.3 > 81.1875)
                ' but passes here (81.3 <= 81.5 and IsAllPVCSill true), so it gets the lower-band
                ' price.
                bApplies = winProps.CF_IsAllPVCSill
            End If
        End If
        If bApplies Then
            ' Runs before the higher-band check, but the two conditions cannot both hold for one
            ' window, so at most one leaf writes Base Price.
            GeneratePriceMods_PB7_R82751(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Mirror image of the lower-band test. Non-PVC sills move to the higher band above
        ' 81.1875, and PVC sills move only above 81.5.
        bApplies = winProps.DV24_FrameHeightValue > 81.1875 AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
        If bApplies Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bApplies = Not winProps.CF_IsAllPVCSill
        End If
        If Not bApplies Then
            ' Example: height 81.3 with a non-PVC sill already qualified above (81.3 > 81.1875,
            ' not PVC), so this fallback is skipped. With a PVC sill, 81.3 is not above 81.5, so
            ' the higher band does not apply, which matches the lower-band choice made earlier.
            bApplies = winProps.DV24_FrameHeightValue > 81.5 AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
            If bApplies Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' Requires the PVC sill here, so a non-PVC window above 81.5 does not pass both
                ' halves twice. It has already qualified through the 81.1875 test.
                bApplies = winProps.CF_IsAllPVCSill
            End If
        End If
        If bApplies Then
            ' Higher-band leaf. For a height exactly at 81.5 with a PVC sill, this branch is not
            ' taken, because the comparison is strictly greater.
            GeneratePriceMods_PB7_R82756(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Lower-band leaf for R64446, with 5221 for the 5 3/8" and 5 1/2" depths and 5341 for the 6
    ''' 5/8" and 7 1/4" depths. An unmatched answer writes nothing.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R82751(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim PMBaseVal, PMRetVal As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            PMBaseVal = 0

            PMBaseVal += 5221

            PMRetVal = PMBaseVal

            winPMC.SetPriceModValue("Base Price", PMBaseVal)


            ' Logs the table amount with its own per-branch constant; both the base and result
            ' arguments carry the same value.
            AddPricingHistory("Base Price", PMBaseVal, iUnit, -1, -1, -1, "=", 64447, PMRetVal, False)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            PMBaseVal = 0

            PMBaseVal += 5341

            PMRetVal = PMBaseVal

            winPMC.SetPriceModValue("Base Price", PMBaseVal)


            AddPricingHistory("Base Price", PMBaseVal, iUnit, -1, -1, -1, "=", 64445, PMRetVal, False)
        End If

    End Sub

    ''' <summary>
    ''' Higher-band leaf for R64446, priced above the lower band: 6052 for the shallower depth pair
    ''' and 6186 for the deeper pair.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R82756(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim PMBaseVal, PMRetVal As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            PMBaseVal = 0

            PMBaseVal += 6052

            PMRetVal = PMBaseVal

            winPMC.SetPriceModValue("Base Price", PMBaseVal)


            ' History entry for the shallower depth pair in the higher height band.
            AddPricingHistory("Base Price", PMBaseVal, iUnit, -1, -1, -1, "=", 74922, PMRetVal, False)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            PMBaseVal = 0

            PMBaseVal += 6186

            PMRetVal = PMBaseVal

            winPMC.SetPriceModValue("Base Price", PMBaseVal)


            AddPricingHistory("Base Price", PMBaseVal, iUnit, -1, -1, -1, "=", 74923, PMRetVal, False)
        End If

    End Sub

    ''' <summary>
    ''' Dispatcher with the same height and PVC-sill logic as R64446, choosing between R82752 for
    ''' the lower band and R82755 for the higher band. At most one leaf runs, and none runs when the
    ''' frame height field is hidden.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R64449(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Non-PVC lower band: height up to 81.1875 with a visible height field. The cached sill
        ' condition is filled in only when this height test passes.
        Dim bApplies As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
        If bApplies Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bApplies = Not winProps.CF_IsAllPVCSill
        End If
        ' PVC fallback: the lower band extends to 81.5 for all-PVC sills. For example, a height of
        ' 81.4 with a PVC sill qualifies here.
        If Not bApplies Then
            bApplies = winProps.DV24_FrameHeightValue <= 81.5 AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
            If bApplies Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bApplies = winProps.CF_IsAllPVCSill
            End If
        End If
        If bApplies Then
            ' Lower-band price for this rule.
            GeneratePriceMods_PB7_R82752(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Higher band: above 81.1875 for non-PVC sills, or above 81.5 for PVC sills, using the
        ' same cached condition as the tests above.
        bApplies = winProps.DV24_FrameHeightValue > 81.1875 AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
        If bApplies Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bApplies = Not winProps.CF_IsAllPVCSill
        End If
        If Not bApplies Then
            bApplies = winProps.DV24_FrameHeightValue > 81.5 AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
            If bApplies Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bApplies = winProps.CF_IsAllPVCSill
            End If
        End If
        If bApplies Then
            ' Higher-band price for this rule.
            GeneratePriceMods_PB7_R82755(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Lower-band leaf for R64449: 5770 for the 5 3/8" and 5 1/2" depths, 5905 for the 6 5/8" and 7
    ''' 1/4" depths.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R82752(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim PMBaseVal, PMRetVal As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            PMBaseVal = 0

            PMBaseVal += 5770

            PMRetVal = PMBaseVal

            winPMC.SetPriceModValue("Base Price", PMBaseVal)


            ' Per-branch history constant for the shallower depth pair.
            AddPricingHistory("Base Price", PMBaseVal, iUnit, -1, -1, -1, "=", 64450, PMRetVal, False)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            PMBaseVal = 0

            PMBaseVal += 5905

            PMRetVal = PMBaseVal

            winPMC.SetPriceModValue("Base Price", PMBaseVal)


            AddPricingHistory("Base Price", PMBaseVal, iUnit, -1, -1, -1, "=", 64448, PMRetVal, False)
        End If

    End Sub

    ''' <summary>
    ''' Higher-band leaf for R64449: 9041 for the shallower depth pair and 9188 for the deeper pair.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R82755(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim PMBaseVal, PMRetVal As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            PMBaseVal = 0

            PMBaseVal += 9041

            PMRetVal = PMBaseVal

            winPMC.SetPriceModValue("Base Price", PMBaseVal)


            ' History entry mirrors the value just written to the container.
            AddPricingHistory("Base Price", PMBaseVal, iUnit, -1, -1, -1, "=", 74924, PMRetVal, False)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            PMBaseVal = 0

            PMBaseVal += 9188

            PMRetVal = PMBaseVal

            winPMC.SetPriceModValue("Base Price", PMBaseVal)


            AddPricingHistory("Base Price", PMBaseVal, iUnit, -1, -1, -1, "=", 74925, PMRetVal, False)
        End If

    End Sub

    ''' <summary>
    ''' Dispatcher with the same band rules as the two above, choosing R82753 for the lower band and
    ''' R82754 for the higher band. The sill condition may already be cached by an earlier
    ''' dispatcher on the same winProps, in which case it is not recomputed.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R64452(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' First lower-band test, for non-PVC sills up to 81.1875.
        Dim bApplies As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
        If bApplies Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bApplies = Not winProps.CF_IsAllPVCSill
        End If
        ' Second lower-band test, for PVC sills up to 81.5, reached only when the first test
        ' failed.
        If Not bApplies Then
            bApplies = winProps.DV24_FrameHeightValue <= 81.5 AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
            If bApplies Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bApplies = winProps.CF_IsAllPVCSill
            End If
        End If
        If bApplies Then
            ' Lower-band price for this rule.
            GeneratePriceMods_PB7_R82753(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Higher-band tests mirror the lower ones with strict greater-than comparisons, so heights
        ' exactly at 81.1875 or 81.5 stay in the lower band.
        bApplies = winProps.DV24_FrameHeightValue > 81.1875 AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
        If bApplies Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bApplies = Not winProps.CF_IsAllPVCSill
        End If
        If Not bApplies Then
            bApplies = winProps.DV24_FrameHeightValue > 81.5 AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
            If bApplies Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bApplies = winProps.CF_IsAllPVCSill
            End If
        End If
        If bApplies Then
            ' Higher-band price for this rule.
            GeneratePriceMods_PB7_R82754(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Lower-band leaf for R64452: 6284 for the 5 3/8" and 5 1/2" depths, 6419 for the 6 5/8" and 7
    ''' 1/4" depths.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R82753(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim PMBaseVal, PMRetVal As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            PMBaseVal = 0

            PMBaseVal += 6284

            PMRetVal = PMBaseVal

            winPMC.SetPriceModValue("Base Price", PMBaseVal)


            ' Per-branch history constant for the shallower depth pair.
            AddPricingHistory("Base Price", PMBaseVal, iUnit, -1, -1, -1, "=", 64453, PMRetVal, False)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            PMBaseVal = 0

            PMBaseVal += 6419

            PMRetVal = PMBaseVal

            winPMC.SetPriceModValue("Base Price", PMBaseVal)


            AddPricingHistory("Base Price", PMBaseVal, iUnit, -1, -1, -1, "=", 64451, PMRetVal, False)
        End If

    End Sub

    ''' <summary>
    ''' Higher-band leaf for R64452: 7326 for the shallower depth pair and 7473 for the deeper pair.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R82754(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim PMBaseVal, PMRetVal As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            PMBaseVal = 0

            PMBaseVal += 7326

            PMRetVal = PMBaseVal

            winPMC.SetPriceModValue("Base Price", PMBaseVal)


            ' Records the same value that was just written to the container.
            AddPricingHistory("Base Price", PMBaseVal, iUnit, -1, -1, -1, "=", 74926, PMRetVal, False)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            PMBaseVal = 0

            PMBaseVal += 7473

            PMRetVal = PMBaseVal

            winPMC.SetPriceModValue("Base Price", PMBaseVal)


            AddPricingHistory("Base Price", PMBaseVal, iUnit, -1, -1, -1, "=", 74927, PMRetVal, False)
        End If

    End Sub

    ''' <summary>
    ''' Dispatcher with the same height and PVC-sill band rules, choosing R80370 for the lower band
    ''' and R80369 for the higher band.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R80366(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Lower band for non-PVC sills: up to 81.1875 with the height field visible.
        Dim bApplies As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
        If bApplies Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bApplies = Not winProps.CF_IsAllPVCSill
        End If
        ' PVC fallback up to 81.5, using the cached IsAllPVCSill value.
        If Not bApplies Then
            bApplies = winProps.DV24_FrameHeightValue <= 81.5 AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
            If bApplies Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bApplies = winProps.CF_IsAllPVCSill
            End If
        End If
        If bApplies Then
            ' Lower-band price for this rule.
            GeneratePriceMods_PB7_R80370(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Higher band, using the same thresholds as the other dispatchers. For example, a height
        ' of 82 qualifies here for either sill type.
        bApplies = winProps.DV24_FrameHeightValue > 81.1875 AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
        If bApplies Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bApplies = Not winProps.CF_IsAllPVCSill
        End If
        If Not bApplies Then
            bApplies = winProps.DV24_FrameHeightValue > 81.5 AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
            If bApplies Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bApplies = winProps.CF_IsAllPVCSill
            End If
        End If
        If bApplies Then
            ' Higher-band price for this rule.
            GeneratePriceMods_PB7_R80369(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Lower-band leaf for R80366: 10780 for the 5 3/8" and 5 1/2" depths, 10927 for the 6 5/8" and
    ''' 7 1/4" depths.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R80370(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim PMBaseVal, PMRetVal As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            PMBaseVal = 0

            PMBaseVal += 10780

            PMRetVal = PMBaseVal

            winPMC.SetPriceModValue("Base Price", PMBaseVal)


            ' History entry for the shallower depth pair.
            AddPricingHistory("Base Price", PMBaseVal, iUnit, -1, -1, -1, "=", 80365, PMRetVal, False)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            PMBaseVal = 0

            PMBaseVal += 10927

            PMRetVal = PMBaseVal

            winPMC.SetPriceModValue("Base Price", PMBaseVal)


            AddPricingHistory("Base Price", PMBaseVal, iUnit, -1, -1, -1, "=", 80368, PMRetVal, False)
        End If

    End Sub

    ''' <summary>
    ''' Higher-band leaf for R80366, the largest amounts in this file: 12250 for the shallower depth
    ''' pair and 12397 for the deeper pair.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R80369(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim PMBaseVal, PMRetVal As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            PMBaseVal = 0

            PMBaseVal += 12250

            PMRetVal = PMBaseVal

            winPMC.SetPriceModValue("Base Price", PMBaseVal)


            ' Per-branch history constant for the shallower depth pair.
            AddPricingHistory("Base Price", PMBaseVal, iUnit, -1, -1, -1, "=", 80367, PMRetVal, False)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            PMBaseVal = 0

            PMBaseVal += 12397

            PMRetVal = PMBaseVal

            winPMC.SetPriceModValue("Base Price", PMBaseVal)


            ' History entry for the deeper depth pair in the higher band.
            AddPricingHistory("Base Price", PMBaseVal, iUnit, -1, -1, -1, "=", 80364, PMRetVal, False)
        End If

    End Sub


End Class
