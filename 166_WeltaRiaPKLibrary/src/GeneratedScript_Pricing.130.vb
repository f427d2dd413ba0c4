' Selects a window's base price in price book PB7 from its frame width, frame height, sill type
' and jamb depth answer. The width method sends a visible frame width into one of four bands. Each
' band method splits by height at a cutoff that moves from 81.1875 to 81.5 when the sill is all
' PVC, and calls one of two leaf methods. The chosen leaf writes a fixed "Base Price" into the
' PriceModContainer based on the jamb depth answer and logs it through AddPricingHistory. Every
' height test shares one sill answer on the WindowInfo_PB7 object: CustomCondition runs only while
' CFNotSet_IsAllPVCSill is True, which the call then clears, so later tests reuse CF_IsAllPVCSill.
Option Strict Off
Option Explicit On

Imports WeltaRia.Interface
Imports WeltaRia.DataAccessInterface

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Component PriceMod Generation - PriceBook: PB7"

    ''' <summary>
    ''' Picks one of two base-price leaves by frame height. The cutoff is 81.1875 when the sill is
    ''' not all PVC and 81.5 when it is. With the height visible, exactly one leaf runs; with it
    ''' hidden, neither does. Example: height 81.25 goes to R79695 for a non-PVC sill but to R79694
    ''' for an all-PVC sill.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64334(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        'Three Wide 103

        Dim bCondition As Boolean = (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        ' The sill condition is consulted only after the height test passes, so a hidden or
        ' out-of-range height never triggers CustomCondition.
        If bCondition Then
            ' Lazy cache: CustomCondition runs only while the not-set flag is True. Clearing the
            ' flag makes every later sill check on the same winProps, here or in any other method
            ' in this region, reuse the stored answer.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' At or below 81.1875, a non-PVC sill qualifies immediately. An all-PVC sill falls
            ' through to the wider 81.5 test below, which also lets it pass.
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' Reached when the height exceeds 81.1875, is hidden, or the sill is all PVC. Heights
        ' above 81.1875 and up to 81.5 qualify only for an all-PVC sill, so 81.3 passes with PVC
        ' and fails without it.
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

        ' Net rule for the shorter tier: visible height <= 81.1875 for a non-PVC sill, or <= 81.5
        ' for an all-PVC sill.
        If bCondition Then

            'Create Explicit pricing for Charge 64335
            GeneratePriceMods_PB7_R79694(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Mirrors the first test with the comparisons reversed, so for a visible height this
        ' result is True exactly when the first one was False.
        bCondition = (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Above 81.1875, a non-PVC sill qualifies at once, while an all-PVC sill still has to
            ' clear 81.5 below.
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            ' An all-PVC sill between 81.1875 and 81.5 fails here because it already took the
            ' shorter tier. A non-PVC sill at or under 81.1875 fails because 81.5 is not exceeded
            ' either.
            bCondition = (winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If

        ' Net rule for the taller tier: visible height > 81.1875 for a non-PVC sill, or > 81.5 for
        ' an all-PVC sill.
        If bCondition Then

            'Create Explicit pricing for Charge 64335
            GeneratePriceMods_PB7_R79695(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Writes a fixed "Base Price" chosen by the jamb depth answer: 8698 for the 5 1/2 or 5 3/8
    ''' inch answers, 8871 for 6 5/8 or 7 1/4. The answer is compared as an exact string including
    ''' the inch mark, so any other text leaves the container untouched and records no history.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R79694(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Passed to the history as the previous amount; it is set equal to the new amount just
        ' before logging.
        Dim fltPreviousPM As Single
        ' Single holds these whole-number amounts exactly, since all of them are far below 2^24.
        Dim fltMod As Single


        'PriceLevel5 Formula: 8698

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then

            ' Resetting before the add makes the result exactly the constant rather than a sum
            ' carried over from an earlier branch.
            fltMod = 0

            fltMod += 8698

            ' Copying fltMod here means the history call receives the same number as both the new
            ' and the previous value.
            fltPreviousPM = fltMod
            winPMC.SetPriceModValue("Base Price", fltMod)

            ' Logs the amount with the "=" operator and id 64335. The -1 arguments and
            ' mbrUnspecified are passed unchanged by every leaf in this region.
            AddPricingHistory("Base Price", fltMod, iUnit, -1, SubUnitTypes.mbrUnspecified, -1, "=", 64335, fltPreviousPM, False)

        End If

        ' This is an independent If rather than ElseIf, but one answer can equal only one of the
        ' four strings, so at most one branch runs per call.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            fltMod = 0

            fltMod += 8871

            fltPreviousPM = fltMod
            winPMC.SetPriceModValue("Base Price", fltMod)

            AddPricingHistory("Base Price", fltMod, iUnit, -1, SubUnitTypes.mbrUnspecified, -1, "=", 64333, fltPreviousPM, False)

        End If

    End Sub


    ''' <summary>
    ''' Leaf for the taller height tier reached from R64334, with the same shape as R79694. It sets
    ''' 10199 for 5 1/2 or 5 3/8 inch jambs and 10373 for 6 5/8 or 7 1/4, logged under ids 75016 and
    ''' 75017.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R79695(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim fltPreviousPM As Single
        Dim fltMod As Single


        'PriceLevel15 Formula: 10199

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then

            ' Starting from zero and adding 10199 gives exactly 10199, which is both stored and
            ' logged.
            fltMod = 0

            fltMod += 10199

            fltPreviousPM = fltMod
            winPMC.SetPriceModValue("Base Price", fltMod)

            AddPricingHistory("Base Price", fltMod, iUnit, -1, SubUnitTypes.mbrUnspecified, -1, "=", 75016, fltPreviousPM, False)

        End If

        ' A deeper jamb answer replaces the shallower amount with a higher one. Any answer other
        ' than the four listed strings skips both branches.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            fltMod = 0

            fltMod += 10373

            fltPreviousPM = fltMod
            winPMC.SetPriceModValue("Base Price", fltMod)

            AddPricingHistory("Base Price", fltMod, iUnit, -1, SubUnitTypes.mbrUnspecified, -1, "=", 75017, fltPreviousPM, False)

        End If

    End Sub


    ''' <summary>
    ''' Routes a visible frame width into at most one of four half-open bands: (0, 89.125], (89.125,
    ''' 105.625], (105.625, 125.125] and (125.125, 141.5]. Each band hands off to a method that
    ''' applies the height and sill split. A width of exactly 89.125 takes the first band and 89.13
    ''' the second. A width of 0 or less, above 141.5, or hidden gets no call.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64610(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        'Optioned 0-89.125 (avail 0-104)

        If (winProps.DV5_FrameWidthValue <= 89.125 AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso _
             (winProps.DV5_FrameWidthValue > 0 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then

            'Create Explicit pricing for Charge 64315
            GeneratePriceMods_PB7_R64315(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        'Optioned 89.125-105.625 (avail 104-120)

        If (winProps.DV5_FrameWidthValue <= 105.625 AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso _
             (winProps.DV5_FrameWidthValue > 89.125 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then

            'Create Explicit pricing for Charge 64325
            GeneratePriceMods_PB7_R64325(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        'Optioned 105.625-125.125 (avail 121-141)

        If (winProps.DV5_FrameWidthValue > 105.625 AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso _
             (winProps.DV5_FrameWidthValue <= 125.125 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then

            'Create Explicit pricing for Charge 64328
            GeneratePriceMods_PB7_R64328(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        'Optioned 125.125-141.5 (avail over 141)

        If (winProps.DV5_FrameWidthValue > 125.125 AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso _
             (winProps.DV5_FrameWidthValue <= 141.5 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then

            'Create Explicit pricing for Charge 64337
            GeneratePriceMods_PB7_R64337(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub


    ''' <summary>
    ''' Band method for widths up to 89.125. It applies the same height and sill split as R64334,
    ''' sending the shorter tier to R79696 and the taller tier to R79697. If the sill answer is
    ''' already cached on winProps, CustomCondition is not called again here.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64315(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        'Three Wide 103

        Dim bCondition As Boolean = (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        ' Heights up to 81.1875 qualify here for a non-PVC sill. An all-PVC sill is settled by the
        ' 81.5 test that follows.
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            ' Reached for a hidden height too; IsVisible then keeps bCondition False and the sill
            ' check is skipped.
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

            'Create Explicit pricing for Charge 64316
            GeneratePriceMods_PB7_R79696(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Taller tier: height 81.4 lands here for a non-PVC sill, but in the shorter tier for an
        ' all-PVC sill.
        bCondition = (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            ' Only an all-PVC sill taller than 81.5 can turn the result True at this point.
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

            'Create Explicit pricing for Charge 64316
            GeneratePriceMods_PB7_R79697(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Shorter-tier leaf for the narrowest band. It sets 6088 for 5 1/2 or 5 3/8 inch jambs and
    ''' 6223 for 6 5/8 or 7 1/4, logged under ids 63458 and 64316.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R79696(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        Dim fltPreviousPM As Single
        Dim fltMod As Single


        'PriceLevel5 Formula: 6088

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then

            fltMod = 0

            fltMod += 6088

            fltPreviousPM = fltMod
            ' The container receives the amount before the history entry is written, so both see
            ' 6088.
            winPMC.SetPriceModValue("Base Price", fltMod)

            AddPricingHistory("Base Price", fltMod, iUnit, -1, SubUnitTypes.mbrUnspecified, -1, "=", 63458, fltPreviousPM, False)

        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            fltMod = 0

            fltMod += 6223

            fltPreviousPM = fltMod
            winPMC.SetPriceModValue("Base Price", fltMod)

            AddPricingHistory("Base Price", fltMod, iUnit, -1, SubUnitTypes.mbrUnspecified, -1, "=", 64316, fltPreviousPM, False)

        End If

    End Sub


    ''' <summary>
    ''' Taller-tier leaf for the narrowest band. It sets 7891 for 5 1/2 or 5 3/8 inch jambs and 8026
    ''' for 6 5/8 or 7 1/4, logged under ids 75018 and 75019.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R79697(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        Dim fltPreviousPM As Single
        Dim fltMod As Single


        'PriceLevel15 Formula: 7891

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then

            fltMod = 0

            fltMod += 7891

            fltPreviousPM = fltMod
            winPMC.SetPriceModValue("Base Price", fltMod)

            AddPricingHistory("Base Price", fltMod, iUnit, -1, SubUnitTypes.mbrUnspecified, -1, "=", 75018, fltPreviousPM, False)

        End If

        ' Same exact-string test as the other leaves; a trailing space or a missing inch mark
        ' matches neither branch.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            fltMod = 0

            fltMod += 8026

            fltPreviousPM = fltMod
            winPMC.SetPriceModValue("Base Price", fltMod)

            AddPricingHistory("Base Price", fltMod, iUnit, -1, SubUnitTypes.mbrUnspecified, -1, "=", 75019, fltPreviousPM, False)

        End If

    End Sub


    ''' <summary>
    ''' Band method for widths above 89.125 up to 105.625. The shorter height tier goes to R79698
    ''' and the taller tier to R79699, using the shared cached sill answer.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64325(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        'Three Wide 103

        Dim bCondition As Boolean = (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        ' Up to 81.1875, a non-PVC sill qualifies directly; an all-PVC sill is left to the 81.5
        ' test.
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            ' For example, height 81.5 with an all-PVC sill passes this test and takes the shorter
            ' tier.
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

            'Create Explicit pricing for Charge 64326
            GeneratePriceMods_PB7_R79698(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Complement of the shorter-tier test: for a visible height, exactly one of the two leaves
        ' below runs.
        bCondition = (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            ' Height 81.5 with an all-PVC sill fails here, because the comparison is strictly
            ' greater than.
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

            'Create Explicit pricing for Charge 64326
            GeneratePriceMods_PB7_R79699(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Shorter-tier leaf for the second width band. It sets 6836 for 5 1/2 or 5 3/8 inch jambs and
    ''' 6983 for 6 5/8 or 7 1/4, logged under ids 64326 and 64324.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R79698(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        Dim fltPreviousPM As Single
        Dim fltMod As Single


        'PriceLevel5 Formula: 6836

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then

            fltMod = 0

            fltMod += 6836

            fltPreviousPM = fltMod
            winPMC.SetPriceModValue("Base Price", fltMod)

            AddPricingHistory("Base Price", fltMod, iUnit, -1, SubUnitTypes.mbrUnspecified, -1, "=", 64326, fltPreviousPM, False)

        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            fltMod = 0

            fltMod += 6983

            fltPreviousPM = fltMod
            winPMC.SetPriceModValue("Base Price", fltMod)

            AddPricingHistory("Base Price", fltMod, iUnit, -1, SubUnitTypes.mbrUnspecified, -1, "=", 64324, fltPreviousPM, False)

        End If

    End Sub

    ''' <summary>
    ''' Taller-tier leaf for the second width band. It sets 8357 for 5 1/2 or 5 3/8 inch jambs and
    ''' 8504 for 6 5/8 or 7 1/4, logged under ids 75021 and 75020.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R79699(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        Dim fltPreviousPM As Single
        Dim fltMod As Single


        'PriceLevel15 Formula: 8357

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then

            fltMod = 0

            fltMod += 8357

            fltPreviousPM = fltMod
            winPMC.SetPriceModValue("Base Price", fltMod)

            AddPricingHistory("Base Price", fltMod, iUnit, -1, SubUnitTypes.mbrUnspecified, -1, "=", 75021, fltPreviousPM, False)

        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            fltMod = 0

            fltMod += 8504

            fltPreviousPM = fltMod
            winPMC.SetPriceModValue("Base Price", fltMod)

            AddPricingHistory("Base Price", fltMod, iUnit, -1, SubUnitTypes.mbrUnspecified, -1, "=", 75020, fltPreviousPM, False)

        End If

    End Sub


    ''' <summary>
    ''' Band method for widths above 105.625 up to 125.125. The shorter height tier goes to R79700
    ''' and the taller tier to R79701.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64328(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        'Three Wide 103

        Dim bCondition As Boolean = (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        ' The sill answer is fetched only if this height test passes and nothing is cached yet on
        ' winProps.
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

            'Create Explicit pricing for Charge 64327
            GeneratePriceMods_PB7_R79700(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Non-PVC sills taller than 81.1875 qualify here at once; all-PVC sills must exceed 81.5.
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

            'Create Explicit pricing for Charge 64327
            GeneratePriceMods_PB7_R79701(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Shorter-tier leaf for the third width band. It sets 7666 for 5 1/2 or 5 3/8 inch jambs and
    ''' 7813 for 6 5/8 or 7 1/4, logged under ids 64327 and 64329.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R79700(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        Dim fltPreviousPM As Single
        Dim fltMod As Single


        'PriceLevel5 Formula: 7666

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then

            fltMod = 0

            fltMod += 7666

            fltPreviousPM = fltMod
            winPMC.SetPriceModValue("Base Price", fltMod)

            AddPricingHistory("Base Price", fltMod, iUnit, -1, SubUnitTypes.mbrUnspecified, -1, "=", 64327, fltPreviousPM, False)

        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            fltMod = 0

            fltMod += 7813

            fltPreviousPM = fltMod
            winPMC.SetPriceModValue("Base Price", fltMod)

            AddPricingHistory("Base Price", fltMod, iUnit, -1, SubUnitTypes.mbrUnspecified, -1, "=", 64329, fltPreviousPM, False)

        End If

    End Sub


    ''' <summary>
    ''' Taller-tier leaf for the third width band. It sets 10199 for 5 1/2 or 5 3/8 inch jambs and
    ''' 10373 for 6 5/8 or 7 1/4, logged under ids 75022 and 75023.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R79701(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        Dim fltPreviousPM As Single
        Dim fltMod As Single


        'PriceLevel15 Formula: 10199

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then

            fltMod = 0

            fltMod += 10199

            fltPreviousPM = fltMod
            winPMC.SetPriceModValue("Base Price", fltMod)

            AddPricingHistory("Base Price", fltMod, iUnit, -1, SubUnitTypes.mbrUnspecified, -1, "=", 75022, fltPreviousPM, False)

        End If

        ' As in every leaf here, the deeper jamb answers carry the higher amount, and unmatched
        ' answers set nothing.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            fltMod = 0

            fltMod += 10373

            fltPreviousPM = fltMod
            winPMC.SetPriceModValue("Base Price", fltMod)

            AddPricingHistory("Base Price", fltMod, iUnit, -1, SubUnitTypes.mbrUnspecified, -1, "=", 75023, fltPreviousPM, False)

        End If

    End Sub

#End Region

End Class
