' Computes a window's "Base Price" price modifier from its frame width, frame height, sill type
' and base jamb depth answer, through a tree of private rule methods. GeneratePriceMods_PB7_R65170
' picks one width band and calls that band's height dispatcher (R65181, R65178, R65175 or R65171);
' R65166 is a dispatcher of the same shape. Each dispatcher splits on frame height, with the
' cut-off at 81.1875 for sills that are not all PVC and at 81.5 for all-PVC sills, and calls one
' of two leaf methods. A leaf picks a fixed amount by jamb depth, stores it in winPMC under "Base
' Price" and logs it with a rule id through AddPricingHistory. The all-PVC sill answer is cached
' on winProps behind the CFNotSet_IsAllPVCSill flag, so the first method that needs it evaluates
' it and later ones reuse the stored result.
Imports WeltaRia

Partial Public Class GeneratedScript_Pricing
    Inherits WeltaRia.PKLibrary.NonCS_Pricing


#Region " PriceMod Functions "
    ''' <summary>
    ''' Leaf rule keyed only on the base jamb depth answer: 9898 for 5 3/8" or 5 1/2", 10072 for 6
    ''' 5/8" or 7 1/4", logged under rule ids 65161 and 65162. Matching is exact string equality,
    ''' trailing inch mark included, so any other answer text leaves winPMC and the history
    ''' untouched.
    ''' </summary>
    <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB7_R75099( _
       ByVal wsProps As WindowSetInfo_PB7, _
       ByVal winProps As WindowInfo_PB7, _
       ByVal gaProps As GrilleAppInfo_PB7, _
       ByVal winPMC As PriceModContainer, _
       ByVal iUnit As Integer)

        ' Both values are Single; the Rule copy is passed separately to AddPricingHistory
        ' alongside the applied value.
        Dim dPriceModValue As Single
        Dim dPriceModValueRule As Single

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
            winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" _
       Then ' "W/P Jamb Price (F)_5 3/8"" 5 1/2"""

            ' Resetting to zero before adding makes the result exactly the constant (0 + 9898 =
            ' 9898), with nothing carried over from an earlier block in the same call.
            dPriceModValue = 0.0
            dPriceModValueRule = 0.0

            dPriceModValue += 9898F
            dPriceModValueRule = dPriceModValue

            ' The value goes into the container first, then the same figure is written to the
            ' pricing history with the unit index, the operator text "=" and the rule id, so the
            ' history shows which rule set the price.
            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            Me.AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, -1, -1, "=", 65161, dPriceModValueRule, False)

        End If

        ' The four accepted answers are split between two disjoint pairs, so at most one of these
        ' blocks runs per call.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
            winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" _
       Then ' "W/P Jamb Price (F)_6 5/8"" 7 1/4"""

            dPriceModValue = 0.0
            dPriceModValueRule = 0.0

            dPriceModValue += 10072F
            dPriceModValueRule = dPriceModValue

            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            Me.AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, -1, -1, "=", 65162, dPriceModValueRule, False)

        End If

    End Sub 'GeneratePriceMods_PB7_R75099

    ''' <summary>
    ''' Height dispatcher: calls R75102 for shorter frames and R75103 for taller ones, where
    ''' "shorter" means height &lt;= 81.1875 without an all-PVC sill or height &lt;= 81.5 with one.
    ''' For a visible height field exactly one leaf runs; when the height field is not visible
    ''' neither runs.
    ''' </summary>
    <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB7_R65166( _
       ByVal wsProps As WindowSetInfo_PB7, _
       ByVal winProps As WindowInfo_PB7, _
       ByVal gaProps As GrilleAppInfo_PB7, _
       ByVal winPMC As PriceModContainer, _
       ByVal iUnit As Integer)

        ' One flag is reused for two independent decisions; each decision starts by reassigning
        ' it, so the first outcome never leaks into the second.
        Dim bCondition As Boolean

        ' AndAlso short-circuits, so a hidden height field yields False here and the custom sill
        ' condition is not evaluated on this pass.
        bCondition = winProps.DV24_FrameHeightValue <= 81.1875F AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then

            ' Lazy cache: CustomCondition runs only while the not-set flag is True, then the flag
            ' is cleared so every later check on this winProps reuses CF_IsAllPVCSill.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' The 81.1875 limit applies only to sills that are not all PVC; an all-PVC sill turns
            ' the flag False and falls through to the 81.5 test below.
            bCondition = Not winProps.CF_IsAllPVCSill

        End If

        ' Reached for all-PVC sills, or for heights above 81.1875 or hidden. Example: height 81.25
        ' with an all-PVC sill fails the first test on the sill, then passes 81.25 <= 81.5 with
        ' the flag True.
        If Not bCondition Then

            bCondition = winProps.DV24_FrameHeightValue <= 81.5F AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then

                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill

            End If

        End If

        ' Worked outcome: at height 81.25 an all-PVC sill reaches R75102 here, while a non-all-PVC
        ' sill skips it and is picked up by the taller branch below.
        If bCondition Then

            Me.GeneratePriceMods_PB7_R75102(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        ' Mirror of the first decision with the comparisons reversed, so for a given sill type the
        ' two branches cover complementary height ranges.
        bCondition = winProps.DV24_FrameHeightValue > 81.1875F AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then

            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill

        End If

        If Not bCondition Then

            ' For all-PVC sills the tall range starts above 81.5; a height of exactly 81.5 stays
            ' in the short branch.
            bCondition = winProps.DV24_FrameHeightValue > 81.5F AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then

                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill

            End If

        End If

        ' Example: height 82 with no all-PVC sill passes the first test (82 > 81.1875, Not False =
        ' True) and reaches R75103.
        If bCondition Then

            Me.GeneratePriceMods_PB7_R75103(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub 'GeneratePriceMods_PB7_R65166

    ''' <summary>
    ''' Leaf for the short-frame branch of R65166: 8281 for 5 3/8" or 5 1/2" jambs and 8455 for 6
    ''' 5/8" or 7 1/4", under rule ids 65164 and 65165. An unmatched answer sets nothing.
    ''' </summary>
    <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB7_R75102( _
       ByVal wsProps As WindowSetInfo_PB7, _
       ByVal winProps As WindowInfo_PB7, _
       ByVal gaProps As GrilleAppInfo_PB7, _
       ByVal winPMC As PriceModContainer, _
       ByVal iUnit As Integer)

        Dim dPriceModValue As Single
        Dim dPriceModValueRule As Single

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
            winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" _
       Then ' "W/P Jamb Price (F)_5 3/8"" 5 1/2"""

            dPriceModValue = 0.0
            dPriceModValueRule = 0.0

            ' The deeper-jamb amount is 174 higher (8455 − 8281); R75103 keeps the same step
            ' (10072 − 9898).
            dPriceModValue += 8281F
            dPriceModValueRule = dPriceModValue

            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            Me.AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, -1, -1, "=", 65164, dPriceModValueRule, False)

        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
            winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" _
       Then ' "W/P Jamb Price (F)_6 5/8"" 7 1/4"""

            dPriceModValue = 0.0
            dPriceModValueRule = 0.0

            dPriceModValue += 8455F
            dPriceModValueRule = dPriceModValue

            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            Me.AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, -1, -1, "=", 65165, dPriceModValueRule, False)

        End If

    End Sub 'GeneratePriceMods_PB7_R75102

    ''' <summary>
    ''' Leaf for the tall-frame branch of R65166. Its amounts equal R75099's (9898 and 10072), but
    ''' it logs rule ids 75100 and 75101, so the history tells the two paths apart.
    ''' </summary>
    <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB7_R75103( _
       ByVal wsProps As WindowSetInfo_PB7, _
       ByVal winProps As WindowInfo_PB7, _
       ByVal gaProps As GrilleAppInfo_PB7, _
       ByVal winPMC As PriceModContainer, _
       ByVal iUnit As Integer)

        Dim dPriceModValue As Single
        Dim dPriceModValueRule As Single

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
            winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" _
       Then ' "W/P Jamb Price (F)_5 3/8"" 5 1/2"""

            dPriceModValue = 0.0
            dPriceModValueRule = 0.0

            dPriceModValue += 9898F
            dPriceModValueRule = dPriceModValue

            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            Me.AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, -1, -1, "=", 75100, dPriceModValueRule, False)

        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
            winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" _
       Then ' "W/P Jamb Price (F)_6 5/8"" 7 1/4"""

            dPriceModValue = 0.0
            dPriceModValueRule = 0.0

            dPriceModValue += 10072F
            dPriceModValueRule = dPriceModValue

            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            Me.AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, -1, -1, "=", 75101, dPriceModValueRule, False)

        End If

    End Sub 'GeneratePriceMods_PB7_R75103

    ''' <summary>
    ''' Width-band selector: frame width in (0, 89.125] goes to R65181, (89.125, 105.625] to R65178,
    ''' (105.625, 125.125] to R65175 and (125.125, 141.5] to R65171. The bands do not overlap, so at
    ''' most one dispatcher runs. Widths of zero or less, widths above 141.5, or a hidden width
    ''' field set no Base Price here.
    ''' </summary>
    <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB7_R65170( _
       ByVal wsProps As WindowSetInfo_PB7, _
       ByVal winProps As WindowInfo_PB7, _
       ByVal gaProps As GrilleAppInfo_PB7, _
       ByVal winPMC As PriceModContainer, _
       ByVal iUnit As Integer)

        ' The lower bound is strict, so a width of exactly 0 falls into no band.
        If winProps.DV5_FrameWidthValue > 0.0F AndAlso Me.IsVisible(winProps.D5_FrameWidthFree) AndAlso _
            winProps.DV5_FrameWidthValue <= 89.125F AndAlso Me.IsVisible(winProps.D5_FrameWidthFree) _
       Then

            Me.GeneratePriceMods_PB7_R65181(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        ' Example: width 100 fails the first band (100 > 89.125) and matches this one (89.125 <
        ' 100 <= 105.625), so only R65178 runs.
        If winProps.DV5_FrameWidthValue <= 105.625F AndAlso Me.IsVisible(winProps.D5_FrameWidthFree) AndAlso _
            winProps.DV5_FrameWidthValue > 89.125F AndAlso Me.IsVisible(winProps.D5_FrameWidthFree) _
       Then

            Me.GeneratePriceMods_PB7_R65178(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        If winProps.DV5_FrameWidthValue <= 125.125F AndAlso Me.IsVisible(winProps.D5_FrameWidthFree) AndAlso _
            winProps.DV5_FrameWidthValue > 105.625F AndAlso Me.IsVisible(winProps.D5_FrameWidthFree) _
       Then

            Me.GeneratePriceMods_PB7_R65175(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        ' 141.5 is the highest width handled; 141.6 matches none of the four conditions.
        If winProps.DV5_FrameWidthValue > 125.125F AndAlso Me.IsVisible(winProps.D5_FrameWidthFree) AndAlso _
            winProps.DV5_FrameWidthValue <= 141.5F AndAlso Me.IsVisible(winProps.D5_FrameWidthFree) _
       Then

            Me.GeneratePriceMods_PB7_R65171(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub 'GeneratePriceMods_PB7_R65170

    ''' <summary>
    ''' Height dispatcher for the narrowest width band, same decision shape as R65166: short frames
    ''' (&lt;= 81.1875, or &lt;= 81.5 with an all-PVC sill) go to R75106 and tall frames go to
    ''' R75107.
    ''' </summary>
    <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB7_R65181( _
       ByVal wsProps As WindowSetInfo_PB7, _
       ByVal winProps As WindowInfo_PB7, _
       ByVal gaProps As GrilleAppInfo_PB7, _
       ByVal winPMC As PriceModContainer, _
       ByVal iUnit As Integer)

        Dim bCondition As Boolean

        bCondition = winProps.DV24_FrameHeightValue <= 81.1875F AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then

            ' If R65166 or another dispatcher already cached the sill answer on this winProps,
            ' this block is skipped.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill

        End If

        If Not bCondition Then

            bCondition = winProps.DV24_FrameHeightValue <= 81.5F AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then

                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill

            End If

        End If

        ' At most one of R75106 and R75107 is called per invocation, because the two height
        ' decisions are complementary for each sill type.
        If bCondition Then

            Me.GeneratePriceMods_PB7_R75106(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        bCondition = winProps.DV24_FrameHeightValue > 81.1875F AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then

            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill

        End If

        If Not bCondition Then

            ' Heights between 81.1875 and 81.5 land here only for all-PVC sills; other sills
            ' already passed the first tall test.
            bCondition = winProps.DV24_FrameHeightValue > 81.5F AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then

                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill

            End If

        End If

        If bCondition Then

            Me.GeneratePriceMods_PB7_R75107(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub 'GeneratePriceMods_PB7_R65181

    ''' <summary>
    ''' Leaf for narrow, short frames: 6108 for the shallower jamb pair and 6243 for the deeper
    ''' pair, logged as rule ids 65179 and 65180.
    ''' </summary>
    <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB7_R75106( _
       ByVal wsProps As WindowSetInfo_PB7, _
       ByVal winProps As WindowInfo_PB7, _
       ByVal gaProps As GrilleAppInfo_PB7, _
       ByVal winPMC As PriceModContainer, _
       ByVal iUnit As Integer)

        Dim dPriceModValue As Single
        Dim dPriceModValueRule As Single

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
            winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" _
       Then ' "W/P Jamb Price (F)_5 3/8"" 5 1/2"""

            dPriceModValue = 0.0
            dPriceModValueRule = 0.0

            dPriceModValue += 6108F
            dPriceModValueRule = dPriceModValue

            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            Me.AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, -1, -1, "=", 65179, dPriceModValueRule, False)

        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
            winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" _
       Then ' "W/P Jamb Price (F)_6 5/8"" 7 1/4"""

            dPriceModValue = 0.0
            dPriceModValueRule = 0.0

            ' Deeper jamb adds 135 over the shallower amount (6243 − 6108); R75107 keeps the same
            ' 135 step (7620 − 7485).
            dPriceModValue += 6243F
            dPriceModValueRule = dPriceModValue

            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            Me.AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, -1, -1, "=", 65180, dPriceModValueRule, False)

        End If

    End Sub 'GeneratePriceMods_PB7_R75106

    ''' <summary>
    ''' Leaf for narrow, tall frames: 7485 for 5 3/8" or 5 1/2" and 7620 for 6 5/8" or 7 1/4", under
    ''' rule ids 75104 and 75105.
    ''' </summary>
    <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB7_R75107( _
       ByVal wsProps As WindowSetInfo_PB7, _
       ByVal winProps As WindowInfo_PB7, _
       ByVal gaProps As GrilleAppInfo_PB7, _
       ByVal winPMC As PriceModContainer, _
       ByVal iUnit As Integer)

        Dim dPriceModValue As Single
        Dim dPriceModValueRule As Single

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
            winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" _
       Then ' "W/P Jamb Price (F)_5 3/8"" 5 1/2"""

            dPriceModValue = 0.0
            dPriceModValueRule = 0.0

            dPriceModValue += 7485F
            dPriceModValueRule = dPriceModValue

            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            Me.AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, -1, -1, "=", 75104, dPriceModValueRule, False)

        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
            winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" _
       Then ' "W/P Jamb Price (F)_6 5/8"" 7 1/4"""

            dPriceModValue = 0.0
            dPriceModValueRule = 0.0

            dPriceModValue += 7620F
            dPriceModValueRule = dPriceModValue

            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            Me.AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, -1, -1, "=", 75105, dPriceModValueRule, False)

        End If

    End Sub 'GeneratePriceMods_PB7_R75107

    ''' <summary>
    ''' Height dispatcher for the 89.125–105.625 width band, with the same sill-dependent cut-off as
    ''' R65181; short frames reach R75110 and tall frames reach R75111.
    ''' </summary>
    <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB7_R65178( _
       ByVal wsProps As WindowSetInfo_PB7, _
       ByVal winProps As WindowInfo_PB7, _
       ByVal gaProps As GrilleAppInfo_PB7, _
       ByVal winPMC As PriceModContainer, _
       ByVal iUnit As Integer)

        Dim bCondition As Boolean

        bCondition = winProps.DV24_FrameHeightValue <= 81.1875F AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then

            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill

        End If

        If Not bCondition Then

            ' Example: height 81.4 with an all-PVC sill fails the 81.1875 pass on the sill and is
            ' accepted here, sending the window to R75110.
            bCondition = winProps.DV24_FrameHeightValue <= 81.5F AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then

                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill

            End If

        End If

        If bCondition Then

            Me.GeneratePriceMods_PB7_R75110(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        bCondition = winProps.DV24_FrameHeightValue > 81.1875F AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then

            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill

        End If

        If Not bCondition Then

            ' For a non-all-PVC sill the first tall test already decided; this fallback changes
            ' the result only for all-PVC sills above 81.5.
            bCondition = winProps.DV24_FrameHeightValue > 81.5F AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then

                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill

            End If

        End If

        If bCondition Then

            Me.GeneratePriceMods_PB7_R75111(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub 'GeneratePriceMods_PB7_R65178

    ''' <summary>
    ''' Leaf for mid-width, short frames: 6451 for the shallower jamb pair and 6598 for the deeper
    ''' pair. The ids run in the opposite order from the other leaves: 75109 for the shallower pair
    ''' and 75108 for the deeper pair.
    ''' </summary>
    <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB7_R75110( _
       ByVal wsProps As WindowSetInfo_PB7, _
       ByVal winProps As WindowInfo_PB7, _
       ByVal gaProps As GrilleAppInfo_PB7, _
       ByVal winPMC As PriceModContainer, _
       ByVal iUnit As Integer)

        Dim dPriceModValue As Single
        Dim dPriceModValueRule As Single

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
            winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" _
       Then ' "W/P Jamb Price (F)_5 3/8"" 5 1/2"""

            dPriceModValue = 0.0
            dPriceModValueRule = 0.0

            dPriceModValue += 6451F
            dPriceModValueRule = dPriceModValue

            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            Me.AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, -1, -1, "=", 75109, dPriceModValueRule, False)

        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
            winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" _
       Then ' "W/P Jamb Price (F)_6 5/8"" 7 1/4"""

            dPriceModValue = 0.0
            dPriceModValueRule = 0.0

            ' Step between jamb depths here is 147 (6598 − 6451).
            dPriceModValue += 6598F
            dPriceModValueRule = dPriceModValue

            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            Me.AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, -1, -1, "=", 75108, dPriceModValueRule, False)

        End If

    End Sub 'GeneratePriceMods_PB7_R75110

    ''' <summary>
    ''' Leaf for mid-width, tall frames: 7955 for 5 3/8" or 5 1/2" and 8102 for 6 5/8" or 7 1/4",
    ''' logged as rule ids 65176 and 65177.
    ''' </summary>
    <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB7_R75111( _
       ByVal wsProps As WindowSetInfo_PB7, _
       ByVal winProps As WindowInfo_PB7, _
       ByVal gaProps As GrilleAppInfo_PB7, _
       ByVal winPMC As PriceModContainer, _
       ByVal iUnit As Integer)

        Dim dPriceModValue As Single
        Dim dPriceModValueRule As Single

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
            winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" _
       Then ' "W/P Jamb Price (F)_5 3/8"" 5 1/2"""

            dPriceModValue = 0.0
            dPriceModValueRule = 0.0

            dPriceModValue += 7955F
            dPriceModValueRule = dPriceModValue

            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            Me.AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, -1, -1, "=", 65176, dPriceModValueRule, False)

        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
            winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" _
       Then ' "W/P Jamb Price (F)_6 5/8"" 7 1/4"""

            dPriceModValue = 0.0
            dPriceModValueRule = 0.0

            dPriceModValue += 8102F
            dPriceModValueRule = dPriceModValue

            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            Me.AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, -1, -1, "=", 65177, dPriceModValueRule, False)

        End If

    End Sub 'GeneratePriceMods_PB7_R75111

    ''' <summary>
    ''' Height dispatcher for the 105.625–125.125 width band; short frames go to R75114, tall frames
    ''' to R75115, using the same 81.1875 / 81.5 sill-dependent split.
    ''' </summary>
    <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB7_R65175( _
       ByVal wsProps As WindowSetInfo_PB7, _
       ByVal winProps As WindowInfo_PB7, _
       ByVal gaProps As GrilleAppInfo_PB7, _
       ByVal winPMC As PriceModContainer, _
       ByVal iUnit As Integer)

        Dim bCondition As Boolean

        bCondition = winProps.DV24_FrameHeightValue <= 81.1875F AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then

            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill

        End If

        If Not bCondition Then

            ' As in the other dispatchers, this 81.5 pass can only succeed for an all-PVC sill,
            ' because it keeps the flag only when CF_IsAllPVCSill is True.
            bCondition = winProps.DV24_FrameHeightValue <= 81.5F AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then

                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill

            End If

        End If

        If bCondition Then

            Me.GeneratePriceMods_PB7_R75114(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        bCondition = winProps.DV24_FrameHeightValue > 81.1875F AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then

            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill

        End If

        If Not bCondition Then

            bCondition = winProps.DV24_FrameHeightValue > 81.5F AndAlso Me.IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then

                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = Me.CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill

            End If

        End If

        ' When the height field is hidden, both decisions are False, and this band adds no Base
        ' Price.
        If bCondition Then

            Me.GeneratePriceMods_PB7_R75115(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub 'GeneratePriceMods_PB7_R65175

    ''' <summary>
    ''' Leaf for the 105.625–125.125 band with short frames: 7289 for the shallower jamb pair and
    ''' 7436 for the deeper pair, under rule ids 75113 and 75112 respectively.
    ''' </summary>
    <JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB7_R75114( _
       ByVal wsProps As WindowSetInfo_PB7, _
       ByVal winProps As WindowInfo_PB7, _
       ByVal gaProps As GrilleAppInfo_PB7, _
       ByVal winPMC As PriceModContainer, _
       ByVal iUnit As Integer)

        Dim dPriceModValue As Single
        Dim dPriceModValueRule As Single

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
            winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" _
       Then ' "W/P Jamb Price (F)_5 3/8"" 5 1/2"""

            dPriceModValue = 0.0
            dPriceModValueRule = 0.0

            ' Starting from zero, the stored modifier is exactly 7289; any other jamb answer
            ' leaves both blocks skipped and winPMC unchanged by this method.
            dPriceModValue += 7289F
            dPriceModValueRule = dPriceModValue

            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            Me.AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, -1, -1, "=", 75113, dPriceModValueRule, False)

        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
            winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" _
       Then ' "W/P Jamb Price (F)_6 5/8"" 7 1/4"""

            dPriceModValue = 0.0
            dPriceModValueRule = 0.0

            dPriceModValue += 7436F
            dPriceModValueRule = dPriceModValue

            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            Me.AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, -1, -1, "=", 75112, dPriceModValueRule, False)

        End If

    End Sub 'GeneratePriceMods_PB7_R75114
#End Region

End Class
