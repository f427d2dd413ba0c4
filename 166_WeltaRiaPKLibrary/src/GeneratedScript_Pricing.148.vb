' Prices a window frame by walking a tree of private rule methods that all take the same five
' arguments and pass them down unchanged. Dispatcher methods test product type, frame width or
' frame height and call the next level. Leaf methods compare the base jamb depth answer, write a
' fixed "Base Price" into winPMC and log it through AddPricingHistory. Height dispatchers share
' one lazily computed value on winProps, the IsAllPVCSill custom condition. Whenever its not-set
' flag is true, the condition is evaluated and the flag cleared, so later height checks on the
' same winProps reuse the stored result. Width and height bands use an exclusive lower and an
' inclusive upper bound, so a visible measurement reaches at most one child per level.
Option Strict Off
Imports System
Imports WeltaRia.DataAccess.Data.Enums
Imports ZALDETIA.Foundation.Utilities
Imports ZALDETIA.Language

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "PriceMods"

    ''' <summary>
    ''' Leaf rule that sets the base price from the jamb depth answer alone: 10344 for 5 1/2 or 5
    ''' 3/8 inch and 10518 for 6 5/8 or 7 1/4 inch, a step of 174. The two branches test disjoint
    ''' answers, so at most one runs. Any other answer, including an empty one, leaves winPMC and
    ''' the history untouched.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R75075(ByVal wsProps As WindowSetInfo_PB7, _
                                             ByVal winProps As WindowInfo_PB7, _
                                             ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, _
                                             ByVal iUnit As Integer)

        ' Single holds these whole-number prices exactly. Each branch resets it to zero first, so
        ' nothing carries over from the other branch.
        Dim dBasePrice As Single
        ' Value passed to AddPricingHistory in its previous-price position.
        Dim dPreviousPrice As Single

    'Rule R75075

    '  if {
    '       (
    '       Frame_BaseJambDepth = "5 1/2""
    '       OR
    '       Frame_BaseJambDepth = "5 3/8""
    '       )
    '     }


        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse _
                winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then

    '    // Frame (choose width) ( applying price to: )

    '    // Update the base price
            dBasePrice = 0 '0.00
            ' Zero plus the constant is the constant itself, so the price written is 10344
            ' whatever was in winPMC before.
            dBasePrice = dBasePrice + 10344
            ' Copied after the addition, so the history receives 10344 as both the new and the
            ' previous price.
            dPreviousPrice = dBasePrice

    '          => "Set the base price to:" (10344)
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            ' Passes the unit index, three -1 arguments, the "=" marker and this branch's code
            ' 65282; the same argument pattern appears in every leaf of this file.
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 65282, dPreviousPrice, False)

        End If

    'Rule R75075

    '  if {
    '       (
    '       Frame_BaseJambDepth = "6 5/8""
    '       OR
    '       Frame_BaseJambDepth = "7 1/4""
    '       )
    '     }


        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
                winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then

    '    // Frame (choose width) ( applying price to: )

    '    // Update the base price
            dBasePrice = 0 '0.00
            ' Same zero-then-add pattern gives 10518 for the deeper jamb answers.
            dBasePrice = dBasePrice + 10518
            ' Again taken after the addition, so both price positions in the history hold 10518.
            dPreviousPrice = dBasePrice

    '          => "Set the base price to:" (10518)
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            ' Logs code 65281, so this entry can be told apart from the 65282 entry of the first
            ' branch.
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 65281, dPreviousPrice, False)

        End If

    End Sub

    ''' <summary>
    ''' Width dispatcher. A visible frame width in (0, 116.1875] goes to R65287, and one in
    ''' (116.1875, 138.1875] goes to R65290. For example, 116.1875 takes the first call and 116.2
    ''' the second. A width of zero or less, a width above 138.1875, or a hidden width field reaches
    ''' neither child, so no base price is set along this path.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R65286(ByVal wsProps As WindowSetInfo_PB7, _
                                             ByVal winProps As WindowInfo_PB7, _
                                             ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, _
                                             ByVal iUnit As Integer)


    '  if {
    '       (
    '       (
    '       Frame_Width > 0.00
    '       AND
    '       VISIBLE : Frame_Width
    '       )
    '       AND
    '       (
    '       Frame_Width <= 116.1875
    '       AND
    '       VISIBLE : Frame_Width
    '       )
    '       )
    '     }


        If ((winProps.DV5_FrameWidthValue > 0 _
                AndAlso _
                IsVisible(winProps.D5_FrameWidthFree)) _
                AndAlso _
                (winProps.DV5_FrameWidthValue <= 116.1875 _
                AndAlso _
                IsVisible(winProps.D5_FrameWidthFree))) Then

            ' Both children split on frame height with the same thresholds. Only the prices in
            ' their leaves differ.
            GeneratePriceMods_PB7_R65287(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    '  if {
    '       (
    '       (
    '       Frame_Width > 116.1875
    '       AND
    '       VISIBLE : Frame_Width
    '       )
    '       AND
    '       (
    '       Frame_Width <= 138.1875
    '       AND
    '       VISIBLE : Frame_Width
    '       )
    '       )
    '     }


        If ((winProps.DV5_FrameWidthValue > 116.1875 _
                AndAlso _
                IsVisible(winProps.D5_FrameWidthFree)) _
                AndAlso _
                (winProps.DV5_FrameWidthValue <= 138.1875 _
                AndAlso _
                IsVisible(winProps.D5_FrameWidthFree))) Then

            ' This band's exclusive lower bound matches the inclusive upper bound above, so no
            ' width triggers both calls.
            GeneratePriceMods_PB7_R65290(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

    ''' <summary>
    ''' Height dispatcher for the narrower width band. It calls R75078 for a low frame and R75079
    ''' for a tall one. The cutoff is 81.1875, or 81.5 when the all-PVC sill condition holds. Each
    ''' test is a two-stage OR built in bCondition, and the sill condition is computed only when the
    ''' height part of a stage already passes.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R65287(ByVal wsProps As WindowSetInfo_PB7, _
                                             ByVal winProps As WindowInfo_PB7, _
                                             ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, _
                                             ByVal iUnit As Integer)

        ' Shared by both height tests; each test starts by overwriting it.
        Dim bCondition As Boolean

    '  if {
    '       (
    '       Frame_Height <= 81.1875
    '       AND
    '       VISIBLE : Frame_Height
    '       AND
    '       NOT CF:IsAllPVCSill
    '       )
    '       OR
    '       (
    '       Frame_Height <= 81.5
    '       AND
    '       VISIBLE : Frame_Height
    '       AND
    '       CF:IsAllPVCSill
    '       )
    '     }


        bCondition = (winProps.DV24_FrameHeightValue <= 81.1875 _
                AndAlso _
                IsVisible(winProps.D24_FrameHeightFree))
        ' Because the height test comes first, a failing height skips the custom condition, and
        ' CustomCondition is not called for a window that cannot match this stage.
        If bCondition Then
            ' The not-set flag gates a cache on winProps: the condition is evaluated once, and the
            ' stored result serves every later check on the same window, including checks in the
            ' other height dispatchers.
            If winProps.CFNotSet_IsAllPVCSill Then
                ' The container and m_iPriceBookID are wrapped into the parameter object passed
                ' with the condition name to CustomCondition.
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                ' Cleared only after the value is stored, so if CustomCondition throws, the flag
                ' stays set and the next check tries again.
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' First OR stage: low and no PVC sill. Example: height 81 without the sill gives True
            ' here, and the second stage is skipped.
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' Reached when the height is above 81.1875, the height field is hidden, or the sill
        ' condition is true. The second stage retries with the wider 81.5 limit.
        If Not bCondition Then
            ' Example: height 81.25 with a PVC sill fails the first stage but passes this height
            ' check.
            bCondition = (winProps.DV24_FrameHeightValue <= 81.5 _
                    AndAlso _
                    IsVisible(winProps.D24_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' The second stage needs the sill. Height 81.25 without it ends False here, so
                ' that window is priced by the tall call below instead.
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If

        ' For a visible height, exactly one of this call and the tall call below fires; a hidden
        ' height fires neither.
        If bCondition Then

            ' R75078 holds the lower prices for this width band.
            GeneratePriceMods_PB7_R75078(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    '  if {
    '       (
    '       Frame_Height > 81.1875
    '       AND
    '       VISIBLE : Frame_Height
    '       AND
    '       NOT CF:IsAllPVCSill
    '       )
    '       OR
    '       (
    '       Frame_Height > 81.5
    '       AND
    '       VISIBLE : Frame_Height
    '       AND
    '       CF:IsAllPVCSill
    '       )
    '     }


        bCondition = (winProps.DV24_FrameHeightValue > 81.1875 _
                AndAlso _
                IsVisible(winProps.D24_FrameHeightFree))
        ' Mirrors the test above with > in place of <=, so the two blocks split visible heights at
        ' the same sill-dependent cutoff.
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Example: height 81.25 without the sill passes here after failing the low block.
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' With the sill, height 81.25 fails both stages of this block, having already matched the
        ' low block; 81.6 with the sill passes the next stage.
        If Not bCondition Then
            bCondition = (winProps.DV24_FrameHeightValue > 81.5 _
                    AndAlso _
                    IsVisible(winProps.D24_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' The cached value is read here without a new evaluation if an earlier check
                ' already filled it.
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If

        If bCondition Then

            ' R75079 holds the higher prices for this width band.
            GeneratePriceMods_PB7_R75079(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

    ''' <summary>
    ''' Leaf for a narrow, low frame: base price 6277 for a 5 3/8 or 5 1/2 inch jamb depth and 6424
    ''' for 6 5/8 or 7 1/4 inch. Answers are matched as whole strings that include the inch mark, so
    ''' an answer without the trailing quote matches neither branch.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R75078(ByVal wsProps As WindowSetInfo_PB7, _
                                             ByVal winProps As WindowInfo_PB7, _
                                             ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, _
                                             ByVal iUnit As Integer)

        Dim dBasePrice As Single
        Dim dPreviousPrice As Single

    'Rule R75078

    '  if {
    '       (
    '       Frame_BaseJambDepth = "5 3/8""
    '       OR
    '       Frame_BaseJambDepth = "5 1/2""
    '       )
    '     }


        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
                winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then

    '    // Frame (choose width) ( applying price to: )

    '    // Update the base price
            dBasePrice = 0 '0.00
            ' 6277 is the whole price written, not an increment on an earlier value.
            dBasePrice = dBasePrice + 6277
            dPreviousPrice = dBasePrice

    '          => "Set the base price to:" (6277)
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            ' Logged with code 75077; the deeper-jamb branch below logs 75076.
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 75077, dPreviousPrice, False)

        End If

    'Rule R75078

    '  if {
    '       (
    '       Frame_BaseJambDepth = "6 5/8""
    '       OR
    '       Frame_BaseJambDepth = "7 1/4""
    '       )
    '     }


        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
                winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then

    '    // Frame (choose width) ( applying price to: )

    '    // Update the base price
            dBasePrice = 0 '0.00
            ' 6424 sits 147 above the shallower-jamb price of this leaf.
            dBasePrice = dBasePrice + 6424
            dPreviousPrice = dBasePrice

    '          => "Set the base price to:" (6424)
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            ' Code 75076 marks the deeper-jamb entry in the history.
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 75076, dPreviousPrice, False)

        End If

    End Sub

    ''' <summary>
    ''' Leaf for a narrow, tall frame: 10903 for the shallower jamb answers and 11050 for the deeper
    ''' ones, again 147 apart. At most one branch runs, because the two answer sets do not overlap.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R75079(ByVal wsProps As WindowSetInfo_PB7, _
                                             ByVal winProps As WindowInfo_PB7, _
                                             ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, _
                                             ByVal iUnit As Integer)

        Dim dBasePrice As Single
        Dim dPreviousPrice As Single

    'Rule R75079

    '  if {
    '       (
    '       Frame_BaseJambDepth = "5 3/8""
    '       OR
    '       Frame_BaseJambDepth = "5 1/2""
    '       )
    '     }


        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
                winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then

    '    // Frame (choose width) ( applying price to: )

    '    // Update the base price
            dBasePrice = 0 '0.00
            ' Written as a fixed amount; a window that reaches this leaf never gets the 6277 or
            ' 6424 from R75078, because its parent calls only one of them.
            dBasePrice = dBasePrice + 10903
            dPreviousPrice = dBasePrice

    '          => "Set the base price to:" (10903)
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            ' History code 65285 for the shallower-jamb branch.
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 65285, dPreviousPrice, False)

        End If

    'Rule R75079

    '  if {
    '       (
    '       Frame_BaseJambDepth = "6 5/8""
    '       OR
    '       Frame_BaseJambDepth = "7 1/4""
    '       )
    '     }


        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
                winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then

    '    // Frame (choose width) ( applying price to: )

    '    // Update the base price
            dBasePrice = 0 '0.00
            ' Deeper-jamb price of 11050.
            dBasePrice = dBasePrice + 11050
            dPreviousPrice = dBasePrice

    '          => "Set the base price to:" (11050)
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            ' History code 65284 for the deeper-jamb branch.
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 65284, dPreviousPrice, False)

        End If

    End Sub

    ''' <summary>
    ''' Height dispatcher for the wider width band (116.1875, 138.1875]. It runs the same
    ''' sill-dependent test as R65287 but calls R75082 for low frames and R75083 for tall ones.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R65290(ByVal wsProps As WindowSetInfo_PB7, _
                                             ByVal winProps As WindowInfo_PB7, _
                                             ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, _
                                             ByVal iUnit As Integer)

        ' Overwritten at the start of each of the two height tests.
        Dim bCondition As Boolean

    '  if {
    '       (
    '       Frame_Height <= 81.1875
    '       AND
    '       VISIBLE : Frame_Height
    '       AND
    '       NOT CF:IsAllPVCSill
    '       )
    '       OR
    '       (
    '       Frame_Height <= 81.5
    '       AND
    '       VISIBLE : Frame_Height
    '       AND
    '       CF:IsAllPVCSill
    '       )
    '     }


        bCondition = (winProps.DV24_FrameHeightValue <= 81.1875 _
                AndAlso _
                IsVisible(winProps.D24_FrameHeightFree))
        ' The sill condition is needed only once the height part passes. If R65287 or another
        ' height dispatcher already filled the cache for this window, the stored value is used.
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                ' Stores the result on winProps, so it outlives this call and is shared with every
                ' other height dispatcher.
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Example: height 80 without the sill makes bCondition True, and R75082 runs.
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' Second chance for heights up to 81.5, valid only when the sill condition is true.
        If Not bCondition Then
            bCondition = (winProps.DV24_FrameHeightValue <= 81.5 _
                    AndAlso _
                    IsVisible(winProps.D24_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' Example: height 81.4 with the sill ends True here, so the low leaf is chosen
                ' despite being above 81.1875.
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If

        If bCondition Then

            ' Low-frame leaf for the wider band.
            GeneratePriceMods_PB7_R75082(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    '  if {
    '       (
    '       Frame_Height > 81.1875
    '       AND
    '       VISIBLE : Frame_Height
    '       AND
    '       NOT CF:IsAllPVCSill
    '       )
    '       OR
    '       (
    '       Frame_Height > 81.5
    '       AND
    '       VISIBLE : Frame_Height
    '       AND
    '       CF:IsAllPVCSill
    '       )
    '     }


        bCondition = (winProps.DV24_FrameHeightValue > 81.1875 _
                AndAlso _
                IsVisible(winProps.D24_FrameHeightFree))
        ' Tall test: above 81.1875 without the sill, or above 81.5 with it.
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Example: height 82 without the sill passes immediately.
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' With the sill, only heights above 81.5 can pass the second stage.
        If Not bCondition Then
            bCondition = (winProps.DV24_FrameHeightValue > 81.5 _
                    AndAlso _
                    IsVisible(winProps.D24_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' Example: height 81.4 with the sill ends False here, matching the low result
                ' above.
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If

        If bCondition Then

            ' Tall-frame leaf for the wider band.
            GeneratePriceMods_PB7_R75083(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

    ''' <summary>
    ''' Leaf for a wide, low frame: 6713 for the shallower jamb answers and 6887 for the deeper
    ''' ones, 174 apart.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R75082(ByVal wsProps As WindowSetInfo_PB7, _
                                             ByVal winProps As WindowInfo_PB7, _
                                             ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, _
                                             ByVal iUnit As Integer)

        Dim dBasePrice As Single
        Dim dPreviousPrice As Single

    'Rule R75082

    '  if {
    '       (
    '       Frame_BaseJambDepth = "5 3/8""
    '       OR
    '       Frame_BaseJambDepth = "5 1/2""
    '       )
    '     }


        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
                winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then

    '    // Frame (choose width) ( applying price to: )

    '    // Update the base price
            dBasePrice = 0 '0.00
            ' Fixed price of 6713.
            dBasePrice = dBasePrice + 6713
            dPreviousPrice = dBasePrice

    '          => "Set the base price to:" (6713)
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            ' History code 75081 for this branch.
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 75081, dPreviousPrice, False)

        End If

    'Rule R75082

    '  if {
    '       (
    '       Frame_BaseJambDepth = "6 5/8""
    '       OR
    '       Frame_BaseJambDepth = "7 1/4""
    '       )
    '     }


        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
                winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then

    '    // Frame (choose width) ( applying price to: )

    '    // Update the base price
            dBasePrice = 0 '0.00
            ' Fixed price of 6887.
            dBasePrice = dBasePrice + 6887
            dPreviousPrice = dBasePrice

    '          => "Set the base price to:" (6887)
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            ' History code 75080 for this branch.
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 75080, dPreviousPrice, False)

        End If

    End Sub

    ''' <summary>
    ''' Leaf for a wide, tall frame: 11799 for the shallower jamb answers and 11973 for the deeper
    ''' ones, 174 apart.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R75083(ByVal wsProps As WindowSetInfo_PB7, _
                                             ByVal winProps As WindowInfo_PB7, _
                                             ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, _
                                             ByVal iUnit As Integer)

        Dim dBasePrice As Single
        Dim dPreviousPrice As Single

    'Rule R75083

    '  if {
    '       (
    '       Frame_BaseJambDepth = "5 3/8""
    '       OR
    '       Frame_BaseJambDepth = "5 1/2""
    '       )
    '     }


        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
                winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then

    '    // Frame (choose width) ( applying price to: )

    '    // Update the base price
            dBasePrice = 0 '0.00
            ' Fixed price of 11799.
            dBasePrice = dBasePrice + 11799
            dPreviousPrice = dBasePrice

    '          => "Set the base price to:" (11799)
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            ' History code 65289 for this branch.
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 65289, dPreviousPrice, False)

        End If

    'Rule R75083

    '  if {
    '       (
    '       Frame_BaseJambDepth = "6 5/8""
    '       OR
    '       Frame_BaseJambDepth = "7 1/4""
    '       )
    '     }


        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
                winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then

    '    // Frame (choose width) ( applying price to: )

    '    // Update the base price
            dBasePrice = 0 '0.00
            ' Fixed price of 11973.
            dBasePrice = dBasePrice + 11973
            dPreviousPrice = dBasePrice

    '          => "Set the base price to:" (11973)
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            ' History code 65288 for this branch.
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 65288, dPreviousPrice, False)

        End If

    End Sub

    ''' <summary>
    ''' Product-type dispatcher. It compares winProps.iPType with three ProductTypes members, which
    ''' the rule comments give as 24, 25 and 26, and calls the matching chain. The tests are
    ''' separate Ifs rather than ElseIf, but one value equals at most one of three distinct members,
    ''' so at most one chain runs. Any other product type sets nothing here.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63081(ByVal wsProps As WindowSetInfo_PB7, _
                                             ByVal winProps As WindowInfo_PB7, _
                                             ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, _
                                             ByVal iUnit As Integer)


    '  if {
    '       PTYPE = 24
    '     }


        If (winProps.iPType = ProductTypes.CasementCH) Then

            ' The casement chain splits on frame width into four bands before splitting on height.
            GeneratePriceMods_PB7_R63168(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    '  if {
    '       PTYPE = 25
    '     }


        If (winProps.iPType = ProductTypes.AwningCH) Then

            ' Awning chain, entered only for the AwningCH type.
            GeneratePriceMods_PB7_R63169(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    '  if {
    '       PTYPE = 26
    '     }


        If (winProps.iPType = ProductTypes.HoppingCH) Then

            ' Chain for the HoppingCH type.
            GeneratePriceMods_PB7_R65353(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

    ''' <summary>
    ''' Width dispatcher with four contiguous bands: (0, 59.375], (59.375, 70.375], (70.375, 83.375]
    ''' and (83.375, 94.25], each with one child. Example: 70.375 goes to R63171 and 70.4 to R65321.
    ''' A width above 94.25, zero or less, or hidden matches no band.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63168(ByVal wsProps As WindowSetInfo_PB7, _
                                             ByVal winProps As WindowInfo_PB7, _
                                             ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, _
                                             ByVal iUnit As Integer)


    '  if {
    '       (
    '       Frame_Width <= 59.375
    '       AND
    '       VISIBLE : Frame_Width
    '       )
    '       AND
    '       (
    '       Frame_Width > 0.00
    '       AND
    '       VISIBLE : Frame_Width
    '       )
    '     }


        If ((winProps.DV5_FrameWidthValue <= 59.375 _
                AndAlso _
                IsVisible(winProps.D5_FrameWidthFree)) _
                AndAlso _
                (winProps.DV5_FrameWidthValue > 0 _
                AndAlso _
                IsVisible(winProps.D5_FrameWidthFree))) Then

            ' Narrowest band, up to and including 59.375.
            GeneratePriceMods_PB7_R63170(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    '  if {
    '       (
    '       Frame_Width <= 70.375
    '       AND
    '       VISIBLE : Frame_Width
    '       )
    '       AND
    '       (
    '       Frame_Width > 59.375
    '       AND
    '       VISIBLE : Frame_Width
    '       )
    '     }


        If ((winProps.DV5_FrameWidthValue <= 70.375 _
                AndAlso _
                IsVisible(winProps.D5_FrameWidthFree)) _
                AndAlso _
                (winProps.DV5_FrameWidthValue > 59.375 _
                AndAlso _
                IsVisible(winProps.D5_FrameWidthFree))) Then

            ' Example: width 65 lands here and nowhere else.
            GeneratePriceMods_PB7_R63171(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    '  if {
    '       (
    '       Frame_Width <= 83.375
    '       AND
    '       VISIBLE : Frame_Width
    '       )
    '       AND
    '       (
    '       Frame_Width > 70.375
    '       AND
    '       VISIBLE : Frame_Width
    '       )
    '     }


        If ((winProps.DV5_FrameWidthValue <= 83.375 _
                AndAlso _
                IsVisible(winProps.D5_FrameWidthFree)) _
                AndAlso _
                (winProps.DV5_FrameWidthValue > 70.375 _
                AndAlso _
                IsVisible(winProps.D5_FrameWidthFree))) Then

            ' The upper bound is inclusive, so 83.375 still lands here.
            GeneratePriceMods_PB7_R65321(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    '  if {
    '       (
    '       Frame_Width <= 94.25
    '       AND
    '       VISIBLE : Frame_Width
    '       )
    '       AND
    '       (
    '       Frame_Width > 83.375
    '       AND
    '       VISIBLE : Frame_Width
    '       )
    '     }


        If ((winProps.DV5_FrameWidthValue <= 94.25 _
                AndAlso _
                IsVisible(winProps.D5_FrameWidthFree)) _
                AndAlso _
                (winProps.DV5_FrameWidthValue > 83.375 _
                AndAlso _
                IsVisible(winProps.D5_FrameWidthFree))) Then

            ' Widest casement band; anything above 94.25 falls through without a call.
            GeneratePriceMods_PB7_R65324(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

    ''' <summary>
    ''' Height dispatcher for the narrowest casement band. It uses the same 81.1875 and 81.5
    ''' sill-dependent cutoff as R65287 and routes to R65311 for low frames and R65312 for tall
    ''' ones.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63170(ByVal wsProps As WindowSetInfo_PB7, _
                                             ByVal winProps As WindowInfo_PB7, _
                                             ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, _
                                             ByVal iUnit As Integer)

        ' Holds the result of each two-stage height test in turn.
        Dim bCondition As Boolean

    '  if {
    '       (
    '       Frame_Height <= 81.1875
    '       AND
    '       VISIBLE : Frame_Height
    '       AND
    '       NOT CF:IsAllPVCSill
    '       )
    '       OR
    '       (
    '       Frame_Height <= 81.5
    '       AND
    '       VISIBLE : Frame_Height
    '       AND
    '       CF:IsAllPVCSill
    '       )
    '     }


        bCondition = (winProps.DV24_FrameHeightValue <= 81.1875 _
                AndAlso _
                IsVisible(winProps.D24_FrameHeightFree))
        ' The sill condition is evaluated only after the height passes, and only if the cache on
        ' winProps is still unset.
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                ' The result is kept on winProps for every later check on this window.
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Example: height 78 without the sill gives True, and R65311 is called.
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' Falls through to the 81.5 stage for a sill window or a height over 81.1875.
        If Not bCondition Then
            bCondition = (winProps.DV24_FrameHeightValue <= 81.5 _
                    AndAlso _
                    IsVisible(winProps.D24_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' True only with the sill and a visible height of at most 81.5.
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If

        If bCondition Then

            ' Low-frame leaf for the narrowest casement band.
            GeneratePriceMods_PB7_R65311(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    '  if {
    '       (
    '       Frame_Height > 81.1875
    '       AND
    '       VISIBLE : Frame_Height
    '       AND
    '       NOT CF:IsAllPVCSill
    '       )
    '       OR
    '       (
    '       Frame_Height > 81.5
    '       AND
    '       VISIBLE : Frame_Height
    '       AND
    '       CF:IsAllPVCSill
    '       )
    '     }


        bCondition = (winProps.DV24_FrameHeightValue > 81.1875 _
                AndAlso _
                IsVisible(winProps.D24_FrameHeightFree))
        ' Tall test, the complement of the low test for any visible height.
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Example: height 84 without the sill is True here.
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' A sill window must clear 81.5 to count as tall.
        If Not bCondition Then
            bCondition = (winProps.DV24_FrameHeightValue > 81.5 _
                    AndAlso _
                    IsVisible(winProps.D24_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' Sill windows between 81.1875 and 81.5 end False here, because they were already
                ' priced as low.
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If

        If bCondition Then

            ' Tall-frame leaf for the narrowest casement band.
            GeneratePriceMods_PB7_R65312(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

    ''' <summary>
    ''' Leaf for a narrow, low casement frame: 4827 for the shallower jamb answers and 4942 for the
    ''' deeper ones, 115 apart. The history codes 65310 and 65309 match the rule numbers in the
    ''' comments above each branch.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R65311(ByVal wsProps As WindowSetInfo_PB7, _
                                             ByVal winProps As WindowInfo_PB7, _
                                             ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, _
                                             ByVal iUnit As Integer)

        Dim dBasePrice As Single
        Dim dPreviousPrice As Single

    'Rule R65310

    '  if {
    '       (
    '       Frame_BaseJambDepth = "5 3/8""
    '       OR
    '       Frame_BaseJambDepth = "5 1/2""
    '       )
    '     }


        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
                winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then

    '    // Frame (choose width) ( applying price to: )

    '    // Update the base price
            dBasePrice = 0 '0.00
            ' Fixed price of 4827.
            dBasePrice = dBasePrice + 4827
            dPreviousPrice = dBasePrice

    '          => "Set the base price to:" (4827)
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            ' History code 65310.
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 65310, dPreviousPrice, False)

        End If

    'Rule R65309

    '  if {
    '       (
    '       Frame_BaseJambDepth = "6 5/8""
    '       OR
    '       Frame_BaseJambDepth = "7 1/4""
    '       )
    '     }


        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
                winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then

    '    // Frame (choose width) ( applying price to: )

    '    // Update the base price
            dBasePrice = 0 '0.00
            ' Fixed price of 4942.
            dBasePrice = dBasePrice + 4942
            dPreviousPrice = dBasePrice

    '          => "Set the base price to:" (4942)
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            ' History code 65309.
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 65309, dPreviousPrice, False)

        End If

    End Sub

    ''' <summary>
    ''' Leaf for a narrow, tall casement frame: 6559 for the shallower jamb answers and 6693 for the
    ''' deeper ones, 134 apart. History codes 65304 and 65303 follow the branch rule comments.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R65312(ByVal wsProps As WindowSetInfo_PB7, _
                                             ByVal winProps As WindowInfo_PB7, _
                                             ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, _
                                             ByVal iUnit As Integer)

        Dim dBasePrice As Single
        Dim dPreviousPrice As Single

    'Rule R65304

    '  if {
    '       (
    '       Frame_BaseJambDepth = "5 3/8""
    '       OR
    '       Frame_BaseJambDepth = "5 1/2""
    '       )
    '     }


        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
                winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") Then

    '    // Frame (choose width) ( applying price to: )

    '    // Update the base price
            dBasePrice = 0 '0.00
            ' Fixed price of 6559.
            dBasePrice = dBasePrice + 6559
            dPreviousPrice = dBasePrice

    '          => "Set the base price to:" (6559)
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            ' History code 65304.
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 65304, dPreviousPrice, False)

        End If

    'Rule R65303

    '  if {
    '       (
    '       Frame_BaseJambDepth = "6 5/8""
    '       OR
    '       Frame_BaseJambDepth = "7 1/4""
    '       )
    '     }


        If (winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
                winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""") Then

    '    // Frame (choose width) ( applying price to: )

    '    // Update the base price
            dBasePrice = 0 '0.00
            ' Fixed price of 6693.
            dBasePrice = dBasePrice + 6693
            dPreviousPrice = dBasePrice

    '          => "Set the base price to:" (6693)
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            ' History code 65303.
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 65303, dPreviousPrice, False)

        End If

    End Sub

    ''' <summary>
    ''' Height dispatcher for the second casement width band (59.375, 70.375]. It uses the same
    ''' sill-dependent cutoff as the other height dispatchers and routes to R65317 for low frames
    ''' and R65318 for tall ones.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63171(ByVal wsProps As WindowSetInfo_PB7, _
                                             ByVal winProps As WindowInfo_PB7, _
                                             ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, _
                                             ByVal iUnit As Integer)

        ' Overwritten by each of the two height tests below.
        Dim bCondition As Boolean

    '  if {
    '       (
    '       Frame_Height <= 81.1875
    '       AND
    '       VISIBLE : Frame_Height
    '       AND
    '       NOT CF:IsAllPVCSill
    '       )
    '       OR
    '       (
    '       Frame_Height <= 81.5
    '       AND
    '       VISIBLE : Frame_Height
    '       AND
    '       CF:IsAllPVCSill
    '       )
    '     }


        bCondition = (winProps.DV24_FrameHeightValue <= 81.1875 _
                AndAlso _
                IsVisible(winProps.D24_FrameHeightFree))
        ' The height passed, so the sill condition is now needed; it is computed only if no
        ' earlier check filled the cache.
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Example: height 81.1875 exactly without the sill is True, because the bound is
            ' inclusive.
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' Second stage with the 81.5 limit, for sill windows only.
        If Not bCondition Then
            bCondition = (winProps.DV24_FrameHeightValue <= 81.5 _
                    AndAlso _
                    IsVisible(winProps.D24_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' Example: height 81.5 exactly with the sill is True, so the low leaf is chosen.
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If

        If bCondition Then

            ' Low-frame call for this band.
            GeneratePriceMods_PB7_R65317(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    '  if {
    '       (
    '       Frame_Height > 81.1875
    '       AND
    '       VISIBLE : Frame_Height
    '       AND
    '       NOT CF:IsAllPVCSill
    '       )
    '       OR
    '       (
    '       Frame_Height > 81.5
    '       AND
    '       VISIBLE : Frame_Height
    '       AND
    '       CF:IsAllPVCSill
    '       )
    '     }


        bCondition = (winProps.DV24_FrameHeightValue > 81.1875 _
                AndAlso _
                IsVisible(winProps.D24_FrameHeightFree))
        ' Tall test: the same two stages with > comparisons.
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Example: height 81.3 without the sill is True here.
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' Sill windows need a height above 81.5 to pass.
        If Not bCondition Then
            bCondition = (winProps.DV24_FrameHeightValue > 81.5 _
                    AndAlso _
                    IsVisible(winProps.D24_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' Example: height 81.5 with the sill ends False here, matching its low result
                ' above.
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If

        If bCondition Then

            ' Tall-frame call for this band; for a visible height it fires exactly when the low
            ' call above did not.
            GeneratePriceMods_PB7_R65318(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub
#End Region

End Class
