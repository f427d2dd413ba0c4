' Computes a window's "Base Price" price modifier through a chain of rule methods that each pass
' the same five arguments down unchanged. The operating panel answer picks a branch, frame width
' picks a band, and frame height together with an IsAllPVCSill condition picks a leaf. Each leaf
' maps the base jamb depth answer to a fixed amount, writes it into winPMC with SetPriceModValue
' and logs it through AddPricingHistory. The sill condition is cached on winProps through the
' CF_IsAllPVCSill / CFNotSet_IsAllPVCSill pair, so CustomCondition runs at most once per window
' object unless that pair is reset elsewhere. Width and height tests act only when the matching
' dimension is visible.
Imports System
Imports System.Web 
Imports ZALDETIA.Core
Imports ZALDETIA.Data
Imports ZALDETIA.Services
Imports ZALDETIA.Language
Imports ZALDETIA.Services.Common
Imports WeltaRia.Contracts
Imports ZALDETIA.Contracts.Data
Imports ZALDETIA.Contracts.Common
Imports ZALDETIA.Contracts.Common.Rules

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing
#Region "Price Models"

    ''' <summary>
    ''' Picks between two base-price leaves by frame height, but only for units whose IsAllPVCSill
    ''' condition is True. Heights up to and including 81.5 go to GeneratePriceMods_PB9_R82621, and
    ''' heights above 81.5 go to GeneratePriceMods_PB9_R82623. Units with a False sill condition, or
    ''' with the height dimension hidden, get no base price here. The two halves are independent
    ''' Ifs, but their inner tests (≤ 81.5 and &gt; 81.5) stop both from firing for one unit.
    ''' </summary>
    <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB9_R77327(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' The sill condition is evaluated lazily and cached. CustomCondition runs only while
        ' CFNotSet_IsAllPVCSill is True, and the same single-line If clears that flag, so later
        ' checks here and in the other height selectors reuse CF_IsAllPVCSill. Evaluation happens
        ' only for a visible height, so a hidden height never triggers CustomCondition.
        If ((winProps.DV3_FrameHeightValue <= 81.188F) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
            If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False

        End If
        ' The empty Then branch is where non-sill units with heights up to 81.188 leave unpriced.
        ' Sill units, and all heights above 81.188, reach the Else, where the 81.5 limit is
        ' tested.
        If ((winProps.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso (Not winProps.CF_IsAllPVCSill))) Then
        Else
            ' A height just above 81.188 and up to 81.5 skipped the evaluation above, so the
            ' condition has to be computed here before the next test reads it. Without this step,
            ' CF_IsAllPVCSill would still hold its value from before any evaluation.
            If ((winProps.DV3_FrameHeightValue <= 81.5) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
                If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False

            End If
            ' Example: height 81.3 with the sill condition True misses the 81.188 exit, passes
            ' this test and prices through GeneratePriceMods_PB9_R82621. With the condition False
            ' it passes neither test, and nothing is set.
            If ((winProps.DV3_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.CF_IsAllPVCSill)) Then
                GeneratePriceMods_PB9_R82621(wsProps, winProps, gaProps, winPMC, iUnit)


            End If
        End If

        ' The second half handles taller frames with the same pattern. It evaluates the cached
        ' sill condition if needed, exits for non-sill units, and otherwise tests the 81.5 limit.
        If ((winProps.DV3_FrameHeightValue > 81.188F) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
            If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False

        End If
        If ((winProps.DV3_FrameHeightValue > 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso (Not winProps.CF_IsAllPVCSill))) Then
        Else
            ' Sill units with heights between 81.188 and 81.5 reach this Else but fail the > 81.5
            ' test, so only the first half prices them.
            If ((winProps.DV3_FrameHeightValue > 81.5) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
                If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False

            End If
            ' Example: height 82 with the sill condition True fails every test in the first half
            ' and lands here, calling GeneratePriceMods_PB9_R82623. A height of exactly 81.5 goes
            ' to the first half instead.
            If ((winProps.DV3_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.CF_IsAllPVCSill)) Then
                GeneratePriceMods_PB9_R82623(wsProps, winProps, gaProps, winPMC, iUnit)

            End If
        End If
    End Sub


    ''' <summary>
    ''' Leaf for sill units up to 81.5 in height. It picks a fixed base price from the base jamb
    ''' depth answer, writes it as the "Base Price" modifier and records it in the pricing history.
    ''' Any answer other than the four listed leaves the modifier untouched here.
    ''' </summary>
    <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB9_R82621(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fFinalPrice As Single
        Dim fFinalAdder As Single
        ' This is a comparison against exact text, including the trailing inch mark, which is
        ' written as a doubled quote inside the literal. The 5 1/2 and 5 3/8 depths share one
        ' price.
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            fFinalPrice = 0.0F
            ' Starting from zero and adding a constant makes the result simply the constant, here
            ' 2884. A Single holds whole numbers of this size exactly.
            fFinalPrice = fFinalPrice + 2884.0

            ' The logged adder equals the full price, because nothing else is added on this path.
            fFinalAdder = fFinalPrice
            winPMC.SetPriceModValue("Base Price", fFinalPrice)
            ' The history entry repeats the amount as both price and adder. It also carries the
            ' unit index and a number that differs for each leaf branch: 77989 here and 77991 for
            ' the deeper jambs.
            AddPricingHistory("Base Price", fFinalPrice, iUnit, -1, -1, -1, "=", 77989, fFinalAdder, False)
        End If
        ' The two answer groups share no value, so at most one of these blocks runs. The 6 5/8 and
        ' 7 1/4 depths both price at 3055.
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            fFinalPrice = 0.0F
            fFinalPrice = fFinalPrice + 3055.0

            fFinalAdder = fFinalPrice
            winPMC.SetPriceModValue("Base Price", fFinalPrice)
            AddPricingHistory("Base Price", fFinalPrice, iUnit, -1, -1, -1, "=", 77991, fFinalAdder, False)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for sill units taller than 81.5 under GeneratePriceMods_PB9_R77327. It uses the same
    ''' depth grouping: 3614 for the 5 1/2 and 5 3/8 depths and 3785 for 6 5/8 and 7 1/4, logged as
    ''' 77990 and 77992.
    ''' </summary>
    <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB9_R82623(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fFinalPrice As Single
        Dim fFinalAdder As Single
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            fFinalPrice = 0.0F
            fFinalPrice = fFinalPrice + 3614.0

            fFinalAdder = fFinalPrice
            winPMC.SetPriceModValue("Base Price", fFinalPrice)
            AddPricingHistory("Base Price", fFinalPrice, iUnit, -1, -1, -1, "=", 77990, fFinalAdder, False)
        End If
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            fFinalPrice = 0.0F
            fFinalPrice = fFinalPrice + 3785.0

            fFinalAdder = fFinalPrice
            winPMC.SetPriceModValue("Base Price", fFinalPrice)
            AddPricingHistory("Base Price", fFinalPrice, iUnit, -1, -1, -1, "=", 77992, fFinalAdder, False)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same height and sill selection as GeneratePriceMods_PB9_R77327 but routes to a
    ''' different pair of leaves. Heights up to 81.5 go to GeneratePriceMods_PB9_R82622, and heights
    ''' above it go to GeneratePriceMods_PB9_R82624. The thresholds are repeated in each selector
    ''' rather than shared, so editing one leaves the others unchanged.
    ''' </summary>
    <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB9_R77328(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If ((winProps.DV3_FrameHeightValue <= 81.188F) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
            If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False

        End If
        ' Example: height 80 with the sill condition False stops at this empty branch. With the
        ' condition True, the Else runs and 80 ≤ 81.5 selects GeneratePriceMods_PB9_R82622.
        If ((winProps.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso (Not winProps.CF_IsAllPVCSill))) Then
        Else
            If ((winProps.DV3_FrameHeightValue <= 81.5) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
                If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False

            End If
            If ((winProps.DV3_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.CF_IsAllPVCSill)) Then
                GeneratePriceMods_PB9_R82622(wsProps, winProps, gaProps, winPMC, iUnit)


            End If
        End If

        ' The first half may already have set the flag. In that case the CFNotSet check skips a
        ' second CustomCondition call.
        If ((winProps.DV3_FrameHeightValue > 81.188F) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
            If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False

        End If
        If ((winProps.DV3_FrameHeightValue > 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso (Not winProps.CF_IsAllPVCSill))) Then
        Else
            If ((winProps.DV3_FrameHeightValue > 81.5) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
                If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False

            End If
            If ((winProps.DV3_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.CF_IsAllPVCSill)) Then
                GeneratePriceMods_PB9_R82624(wsProps, winProps, gaProps, winPMC, iUnit)

            End If
        End If
    End Sub


    ''' <summary>
    ''' Leaf that prices 3366 for the 5 1/2 and 5 3/8 depths and 3538 for 6 5/8 and 7 1/4, with
    ''' history numbers 77993 and 77995.
    ''' </summary>
    <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB9_R82622(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fFinalPrice As Single
        Dim fFinalAdder As Single
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            fFinalPrice = 0.0F
            fFinalPrice = fFinalPrice + 3366.0

            fFinalAdder = fFinalPrice
            winPMC.SetPriceModValue("Base Price", fFinalPrice)
            AddPricingHistory("Base Price", fFinalPrice, iUnit, -1, -1, -1, "=", 77993, fFinalAdder, False)
        End If
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            fFinalPrice = 0.0F
            fFinalPrice = fFinalPrice + 3538.0

            fFinalAdder = fFinalPrice
            winPMC.SetPriceModValue("Base Price", fFinalPrice)
            AddPricingHistory("Base Price", fFinalPrice, iUnit, -1, -1, -1, "=", 77995, fFinalAdder, False)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for the taller band of GeneratePriceMods_PB9_R77328. It prices 4770 or 4942 by depth
    ''' group, logged as 77994 and 77996.
    ''' </summary>
    <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB9_R82624(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fFinalPrice As Single
        Dim fFinalAdder As Single
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            fFinalPrice = 0.0F
            fFinalPrice = fFinalPrice + 4770.0

            fFinalAdder = fFinalPrice
            winPMC.SetPriceModValue("Base Price", fFinalPrice)
            AddPricingHistory("Base Price", fFinalPrice, iUnit, -1, -1, -1, "=", 77994, fFinalAdder, False)
        End If
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            fFinalPrice = 0.0F
            fFinalPrice = fFinalPrice + 4942.0

            fFinalAdder = fFinalPrice
            winPMC.SetPriceModValue("Base Price", fFinalPrice)
            AddPricingHistory("Base Price", fFinalPrice, iUnit, -1, -1, -1, "=", 77996, fFinalAdder, False)
        End If
    End Sub

    ''' <summary>
    ''' Routes by the operating panel answer, but only while that question is visible. The answer
    ''' strings in the two tests differ, so at most one branch runs for a given answer.
    ''' </summary>
    <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB9_R77157(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' AndAlso binds tighter than OrElse, so each answer is paired with its own visibility
        ' check. The condition reads as (left AND visible) OR (left & right AND visible) OR (right
        ' AND visible), and all three lead to the width-banded GeneratePriceMods_PB9_R77329.
        If (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)") AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) OrElse (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels") AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) OrElse (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)") AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) Then

            GeneratePriceMods_PB9_R77329(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        ' The two center-panel answers share GeneratePriceMods_PB9_R77330. An answer that matches
        ' neither list prices nothing here.
        If (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) OrElse (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) Then

            GeneratePriceMods_PB9_R77330(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

    ''' <summary>
    ''' Splits frame width into four bands, each closed at the top: (0, 87.6875], (87.6875,
    ''' 104.1875], (104.1875, 123.6875] and (123.6875, 140]. The bands do not overlap, so at most
    ''' one callee runs. A width of zero or less, a width above 140, or a hidden width dimension
    ''' selects none.
    ''' </summary>
    <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB9_R77329(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Example: width 87.6875 lands here because the upper bound is inclusive, while 87.7 goes
        ' to the next band.
        If ((winProps.DV9_FrameWidthValue > 0) AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso ((winProps.DV9_FrameWidthValue <= 87.6875) AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then

            GeneratePriceMods_PB9_R77529(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        If ((winProps.DV9_FrameWidthValue <= 104.1875) AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso ((winProps.DV9_FrameWidthValue > 87.6875) AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then

            GeneratePriceMods_PB9_R77530(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        ' Example: width 110 is above 104.1875 and no more than 123.6875, so
        ' GeneratePriceMods_PB9_R77531 runs.
        If ((winProps.DV9_FrameWidthValue <= 123.6875) AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso ((winProps.DV9_FrameWidthValue > 104.1875) AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then

            GeneratePriceMods_PB9_R77531(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        ' The top band ends at 140 inclusive, so wider frames get no call from this method.
        If ((winProps.DV9_FrameWidthValue > 123.6875) AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso ((winProps.DV9_FrameWidthValue <= 140) AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then

            GeneratePriceMods_PB9_R77532(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

    ''' <summary>
    ''' Height and sill selector for the narrowest width band. Sill units up to 81.5 go to
    ''' GeneratePriceMods_PB9_R82625, taller sill units go to GeneratePriceMods_PB9_R82636, and
    ''' non-sill units get nothing. It reuses the cached sill condition if an earlier selector
    ''' already evaluated it for this window.
    ''' </summary>
    <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB9_R77529(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If ((winProps.DV3_FrameHeightValue <= 81.188F) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
            If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False

        End If
        ' Empty branch where non-sill units with heights up to 81.188 end unpriced.
        If ((winProps.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso (Not winProps.CF_IsAllPVCSill))) Then
        Else
            If ((winProps.DV3_FrameHeightValue <= 81.5) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
                If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False

            End If
            ' Example: height 81.5 with the sill condition True passes this inclusive test and
            ' prices through GeneratePriceMods_PB9_R82625.
            If ((winProps.DV3_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.CF_IsAllPVCSill)) Then
                GeneratePriceMods_PB9_R82625(wsProps, winProps, gaProps, winPMC, iUnit)


            End If
        End If

        If ((winProps.DV3_FrameHeightValue > 81.188F) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
            If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False

        End If
        If ((winProps.DV3_FrameHeightValue > 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso (Not winProps.CF_IsAllPVCSill))) Then
        Else
            If ((winProps.DV3_FrameHeightValue > 81.5) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
                If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False

            End If
            ' Only sill units strictly taller than 81.5 reach GeneratePriceMods_PB9_R82636.
            If ((winProps.DV3_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.CF_IsAllPVCSill)) Then
                GeneratePriceMods_PB9_R82636(wsProps, winProps, gaProps, winPMC, iUnit)

            End If
        End If
    End Sub


    ''' <summary>
    ''' Narrow-band leaf for the lower heights. It prices 3560 for the 5 3/8 and 5 1/2 depths and
    ''' 3731 for 7 1/4 and 6 5/8, logged as 77997 and 77999. The answers inside each test appear in
    ''' a different order than in the earlier leaves, which does not change the result.
    ''' </summary>
    <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB9_R82625(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fFinalPrice As Single
        Dim fFinalAdder As Single
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            fFinalPrice = 0.0F
            fFinalPrice = fFinalPrice + 3560.0

            fFinalAdder = fFinalPrice
            winPMC.SetPriceModValue("Base Price", fFinalPrice)
            AddPricingHistory("Base Price", fFinalPrice, iUnit, -1, -1, -1, "=", 77997, fFinalAdder, False)
        End If
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then
            fFinalPrice = 0.0F
            fFinalPrice = fFinalPrice + 3731.0

            fFinalAdder = fFinalPrice
            winPMC.SetPriceModValue("Base Price", fFinalPrice)
            AddPricingHistory("Base Price", fFinalPrice, iUnit, -1, -1, -1, "=", 77999, fFinalAdder, False)
        End If
    End Sub

    ''' <summary>
    ''' Narrow-band leaf for heights above 81.5. It prices 5047 or 5219 by depth group, logged as
    ''' 77998 and 78000.
    ''' </summary>
    <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB9_R82636(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fFinalPrice As Single
        Dim fFinalAdder As Single
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            fFinalPrice = 0.0F
            fFinalPrice = fFinalPrice + 5047.0

            fFinalAdder = fFinalPrice
            winPMC.SetPriceModValue("Base Price", fFinalPrice)
            AddPricingHistory("Base Price", fFinalPrice, iUnit, -1, -1, -1, "=", 77998, fFinalAdder, False)
        End If
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then
            fFinalPrice = 0.0F
            fFinalPrice = fFinalPrice + 5219.0

            fFinalAdder = fFinalPrice
            winPMC.SetPriceModValue("Base Price", fFinalPrice)
            AddPricingHistory("Base Price", fFinalPrice, iUnit, -1, -1, -1, "=", 78000, fFinalAdder, False)
        End If
    End Sub

    ''' <summary>
    ''' Selector for the second width band (above 87.6875 up to 104.1875), using the same height and
    ''' sill logic. Heights up to 81.5 go to GeneratePriceMods_PB9_R82626, and heights above it go
    ''' to GeneratePriceMods_PB9_R82635.
    ''' </summary>
    <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB9_R77530(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If ((winProps.DV3_FrameHeightValue <= 81.188F) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
            If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False

        End If
        ' The empty Then skips only the rest of the first half, so the second half below is still
        ' reached. For a unit that exits here, every test in that second half fails.
        If ((winProps.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso (Not winProps.CF_IsAllPVCSill))) Then
        Else
            If ((winProps.DV3_FrameHeightValue <= 81.5) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
                If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False

            End If
            If ((winProps.DV3_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.CF_IsAllPVCSill)) Then
                GeneratePriceMods_PB9_R82626(wsProps, winProps, gaProps, winPMC, iUnit)


            End If
        End If

        If ((winProps.DV3_FrameHeightValue > 81.188F) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
            If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False

        End If
        If ((winProps.DV3_FrameHeightValue > 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso (Not winProps.CF_IsAllPVCSill))) Then
        Else
            If ((winProps.DV3_FrameHeightValue > 81.5) AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
                If winProps.CFNotSet_IsAllPVCSill Then winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False

            End If
            ' Example: height 90 with the sill condition True calls GeneratePriceMods_PB9_R82635.
            ' The same height with the condition False stops at the empty branch above.
            If ((winProps.DV3_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.CF_IsAllPVCSill)) Then
                GeneratePriceMods_PB9_R82635(wsProps, winProps, gaProps, winPMC, iUnit)

            End If
        End If
    End Sub


    ''' <summary>
    ''' Second-band leaf for heights up to 81.5. It prices 3873 for the 5 3/8 and 5 1/2 depths and
    ''' 4067 for 6 5/8 and 7 1/4, logged as 78005 and 78007. A depth answer outside these four sets
    ''' no base price here.
    ''' </summary>
    <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB9_R82626(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fFinalPrice As Single
        Dim fFinalAdder As Single
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
            fFinalPrice = 0.0F
            fFinalPrice = fFinalPrice + 3873.0

            fFinalAdder = fFinalPrice
            winPMC.SetPriceModValue("Base Price", fFinalPrice)
            AddPricingHistory("Base Price", fFinalPrice, iUnit, -1, -1, -1, "=", 78005, fFinalAdder, False)
        End If
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            fFinalPrice = 0.0F
            fFinalPrice = fFinalPrice + 4067.0

            fFinalAdder = fFinalPrice
            winPMC.SetPriceModValue("Base Price", fFinalPrice)
            AddPricingHistory("Base Price", fFinalPrice, iUnit, -1, -1, -1, "=", 78007, fFinalAdder, False)
        End If
    End Sub
#End Region
End Class
