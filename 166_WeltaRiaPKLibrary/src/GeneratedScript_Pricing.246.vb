' Sets a window's "Base Price" price mod from its frame height, whether its sill is all PVC, and
' its base jamb depth answer. Five selector methods each pick a lower or an upper height bracket
' and call the matching leaf method. Each leaf maps the jamb depth answer to a fixed amount,
' writes it into the PriceModContainer and logs it with AddPricingHistory. The IsAllPVCSill custom
' condition is evaluated only while CFNotSet_IsAllPVCSill is True and is then cached on winProps,
' so every selector working on the same winProps reuses one result.
Option Strict Off
Option Explicit On

Imports PK1.LanguageUtilities
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing
    ''' <summary>
    ''' Chooses R82721 for the lower bracket and R82722 for the upper one. The lower leaf runs when
    ''' the frame height field is visible and the height is at most 81.188, or at most 81.5 for an
    ''' all-PVC sill; the upper leaf covers the rest of the visible range. For a visible, non-NaN
    ''' height exactly one leaf runs. When the field is hidden, or the height is NaN, neither runs,
    ''' and the PVC condition is never evaluated.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77469(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' The non-PVC cutoff is tried first. AndAlso short-circuits, so IsVisible is consulted
        ' only when the height passes.
        Dim bMatch As Boolean = winProps.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bMatch Then
            ' The condition is evaluated on first need and stored on winProps. Clearing the flag
            ' keeps later checks, here and in the other selectors given the same winProps, from
            ' calling CustomCondition again.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' A non-PVC sill matches the lower bracket here. An all-PVC sill fails this test and
            ' gets a second chance against the wider 81.5 cutoff below.
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        ' Reached when the height is over 81.188, the field is hidden, or the sill is all PVC.
        ' Example: a height of 81.3 with an all-PVC sill fails the first test, passes 81.3 <= 81.5
        ' here and matches. The same height with a non-PVC sill fails, because CF_IsAllPVCSill is
        ' False.
        If Not bMatch Then
            bMatch = winProps.DV3_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bMatch Then
                ' The cache may still be unset here, because the first test can fail on height
                ' alone before the condition was ever needed.
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' Only an all-PVC sill may use the 81.5 cutoff. A non-PVC sill that already failed
                ' 81.188 must not match.
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        ' The lower-bracket leaf sets the base price from the jamb depth answer.
        If bMatch Then
            GeneratePriceMods_PB9_R82721(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The upper bracket mirrors the lower one with strict greater-than. A height of exactly
        ' 81.188 on a non-PVC sill, or 81.5 on an all-PVC sill, therefore stays in the lower
        ' bracket. bMatch is overwritten, so this test does not depend on the outcome above.
        bMatch = winProps.DV3_FrameHeightValue > 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Example: a non-PVC sill at 81.3 passes 81.3 > 81.188 and matches here.
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        ' Example: an all-PVC sill at 81.3 fails here and again at 81.3 > 81.5, so only the lower
        ' leaf ran for it. At 81.6 it passes and reaches the upper leaf.
        If Not bMatch Then
            bMatch = winProps.DV3_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' A non-PVC sill reaching this point was at or below 81.188, so it must not match
                ' even when the height is over 81.5.
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        ' The upper-bracket leaf overwrites nothing set above, because for one height only one of
        ' the two leaves is reached.
        If bMatch Then
            GeneratePriceMods_PB9_R82722(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Base price 3408 for a jamb depth answer of 5 3/8" or 5 1/2", and 3543 for 6 5/8" or 7 1/4".
    ''' The answers are compared as exact strings, trailing inch mark included. Any other answer
    ''' leaves the price mod untouched and logs nothing.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R82721(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim propFinalValue As Single
        Dim propIndividualValue As Single
        ' Both tests read the same string against disjoint values, so at most one branch runs per
        ' call.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" _
            OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            ' Starting at 0 and adding the amount makes the value equal the literal.
            ' propFinalValue copies it, so the history entry shows the same number as both the
            ' individual and the final value.
            propIndividualValue = 0
            propIndividualValue += 3408
            propFinalValue = propIndividualValue
            ' The amount goes into the container under the "Base Price" key before it is logged,
            ' so the container and the history agree.
            winPMC.SetPriceModValue("Base Price", propIndividualValue)
            ' The entry carries the unit index passed in, the "=" tag and a number that no other
            ' branch in this file uses.
            AddPricingHistory("Base Price", propIndividualValue, iUnit, -1, -1, -1, "=", 78411, propFinalValue, False)
        End If
        ' Same pattern for the deeper jamb answers, with 135 more than the branch above (3543 −
        ' 3408).
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" _
            OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            propIndividualValue = 0
            propIndividualValue += 3543
            propFinalValue = propIndividualValue
            winPMC.SetPriceModValue("Base Price", propIndividualValue)
            AddPricingHistory("Base Price", propIndividualValue, iUnit, -1, -1, -1, "=", 78412, propFinalValue, False)
        End If
    End Sub
    ''' <summary>
    ''' Upper-bracket leaf for R77469: 6000 for 5 3/8" or 5 1/2", and 6135 for 6 5/8" or 7 1/4".
    ''' Unmatched answers leave Base Price unset.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R82722(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim propFinalValue As Single
        Dim propIndividualValue As Single
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" _
            OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            propIndividualValue = 0
            propIndividualValue += 6000
            propFinalValue = propIndividualValue
            ' The container value and the logged value are the same amount, 6000 here.
            winPMC.SetPriceModValue("Base Price", propIndividualValue)
            AddPricingHistory("Base Price", propIndividualValue, iUnit, -1, -1, -1, "=", 78413, propFinalValue, False)
        End If
        ' The deeper answers add 135 over the branch above, the same gap as in R82721.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" _
            OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            propIndividualValue = 0
            propIndividualValue += 6135
            propFinalValue = propIndividualValue
            winPMC.SetPriceModValue("Base Price", propIndividualValue)
            AddPricingHistory("Base Price", propIndividualValue, iUnit, -1, -1, -1, "=", 78414, propFinalValue, False)
        End If
    End Sub
    ''' <summary>
    ''' Same bracket selection as R77469: lower leaf R82723 at up to 81.188 (non-PVC) or 81.5 (all
    ''' PVC), otherwise upper leaf R82724, when the height field is visible. It reads and fills the
    ''' same cached PVC flag on winProps.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77470(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim bMatch As Boolean = winProps.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Non-PVC sills match the lower bracket here; all-PVC sills fall through to the 81.5
            ' test.
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = winProps.DV3_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' Only an all-PVC sill may use the wider cutoff.
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB9_R82723(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Strict greater-than keeps boundary heights in the lower bracket, so a height of 81.188
        ' or 81.5 never reaches both leaves.
        bMatch = winProps.DV3_FrameHeightValue > 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = winProps.DV3_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' An all-PVC sill needs a height over 81.5 to reach the upper leaf.
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB9_R82724(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Lower-bracket leaf for R77470: 3633 for 5 3/8" or 5 1/2", and 3768 for 6 5/8" or 7 1/4".
    ''' Matching is exact on the answer string.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R82723(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim propFinalValue As Single
        Dim propIndividualValue As Single
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" _
            OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            propIndividualValue = 0
            propIndividualValue += 3633
            propFinalValue = propIndividualValue
            ' Last write wins only in the sense that the two branches are exclusive; a call sets
            ' Base Price at most once.
            winPMC.SetPriceModValue("Base Price", propIndividualValue)
            AddPricingHistory("Base Price", propIndividualValue, iUnit, -1, -1, -1, "=", 78415, propFinalValue, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" _
            OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            propIndividualValue = 0
            propIndividualValue += 3768
            propFinalValue = propIndividualValue
            winPMC.SetPriceModValue("Base Price", propIndividualValue)
            AddPricingHistory("Base Price", propIndividualValue, iUnit, -1, -1, -1, "=", 78416, propFinalValue, False)
        End If
    End Sub
    ''' <summary>
    ''' Upper-bracket leaf for R77470: 4988 for 5 3/8" or 5 1/2", and 5160 for 6 5/8" or 7 1/4".
    ''' Here the deeper answers add 172 rather than 135.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R82724(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim propFinalValue As Single
        Dim propIndividualValue As Single
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" _
            OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            propIndividualValue = 0
            propIndividualValue += 4988
            propFinalValue = propIndividualValue
            ' Logged with the same value as both individual and final amount, 4988 in this branch.
            winPMC.SetPriceModValue("Base Price", propIndividualValue)
            AddPricingHistory("Base Price", propIndividualValue, iUnit, -1, -1, -1, "=", 78417, propFinalValue, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" _
            OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            propIndividualValue = 0
            propIndividualValue += 5160
            propFinalValue = propIndividualValue
            winPMC.SetPriceModValue("Base Price", propIndividualValue)
            AddPricingHistory("Base Price", propIndividualValue, iUnit, -1, -1, -1, "=", 78418, propFinalValue, False)
        End If
    End Sub
    ''' <summary>
    ''' Bracket selection for the R82725/R82726 pair, with the same 81.188 and 81.5 cutoffs and the
    ''' same cached PVC flag on winProps. A hidden height field makes it a no-op.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77472(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim bMatch As Boolean = winProps.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Example: non-PVC at 80.0 matches here; all-PVC at 80.0 fails here and matches at
            ' 80.0 <= 81.5 below.
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = winProps.DV3_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB9_R82725(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Example: non-PVC at 81.4 matches here; all-PVC at 81.4 fails both this test and 81.4 >
        ' 81.5.
        bMatch = winProps.DV3_FrameHeightValue > 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = winProps.DV3_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB9_R82726(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Lower-bracket leaf for R77472: 4312 for 5 3/8" or 5 1/2", and 4459 for 6 5/8" or 7 1/4".
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R82725(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim propFinalValue As Single
        Dim propIndividualValue As Single
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" _
            OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            propIndividualValue = 0
            propIndividualValue += 4312
            propFinalValue = propIndividualValue
            ' The container value and the logged value are both 4312 in this branch.
            winPMC.SetPriceModValue("Base Price", propIndividualValue)
            AddPricingHistory("Base Price", propIndividualValue, iUnit, -1, -1, -1, "=", 78419, propFinalValue, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" _
            OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            propIndividualValue = 0
            propIndividualValue += 4459
            propFinalValue = propIndividualValue
            winPMC.SetPriceModValue("Base Price", propIndividualValue)
            AddPricingHistory("Base Price", propIndividualValue, iUnit, -1, -1, -1, "=", 78420, propFinalValue, False)
        End If
    End Sub
    ''' <summary>
    ''' Upper-bracket leaf for R77472: 5966 for 5 3/8" or 5 1/2", and 6137 for 6 5/8" or 7 1/4".
    ''' Other answers set nothing.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R82726(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim propFinalValue As Single
        Dim propIndividualValue As Single
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" _
            OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            propIndividualValue = 0
            propIndividualValue += 5966
            propFinalValue = propIndividualValue
            winPMC.SetPriceModValue("Base Price", propIndividualValue)
            AddPricingHistory("Base Price", propIndividualValue, iUnit, -1, -1, -1, "=", 78421, propFinalValue, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" _
            OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            propIndividualValue = 0
            propIndividualValue += 6137
            propFinalValue = propIndividualValue
            ' The container receives 6137 under "Base Price", the amount that is then logged.
            winPMC.SetPriceModValue("Base Price", propIndividualValue)
            AddPricingHistory("Base Price", propIndividualValue, iUnit, -1, -1, -1, "=", 78422, propFinalValue, False)
        End If
    End Sub
    ''' <summary>
    ''' Bracket selection for the R82727/R82728 pair; its logic matches the other selectors line for
    ''' line, including lazy evaluation of IsAllPVCSill only after a height test passes.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77473(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim bMatch As Boolean = winProps.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = winProps.DV3_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' True only for an all-PVC sill at a height over 81.188 and up to 81.5, or one at
                ' or below 81.188.
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB9_R82727(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The upper test is independent of the lower one; together they split visible heights into
        ' exactly one bracket.
        bMatch = winProps.DV3_FrameHeightValue > 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = winProps.DV3_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB9_R82728(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Lower-bracket leaf for R77473: 4706 for 5 3/8" or 5 1/2", and 4878 for 6 5/8" or 7 1/4".
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R82727(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim propFinalValue As Single
        Dim propIndividualValue As Single
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" _
            OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            propIndividualValue = 0
            propIndividualValue += 4706
            propFinalValue = propIndividualValue
            winPMC.SetPriceModValue("Base Price", propIndividualValue)
            AddPricingHistory("Base Price", propIndividualValue, iUnit, -1, -1, -1, "=", 78423, propFinalValue, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" _
            OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            propIndividualValue = 0
            propIndividualValue += 4878
            propFinalValue = propIndividualValue
            winPMC.SetPriceModValue("Base Price", propIndividualValue)
            AddPricingHistory("Base Price", propIndividualValue, iUnit, -1, -1, -1, "=", 78424, propFinalValue, False)
        End If
    End Sub
    ''' <summary>
    ''' Upper-bracket leaf for R77473: 6544 for 5 3/8" or 5 1/2", and 6691 for 6 5/8" or 7 1/4".
    ''' Exact string matching applies as in the other leaves.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R82728(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim propFinalValue As Single
        Dim propIndividualValue As Single
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" _
            OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            propIndividualValue = 0
            propIndividualValue += 6544
            propFinalValue = propIndividualValue
            winPMC.SetPriceModValue("Base Price", propIndividualValue)
            AddPricingHistory("Base Price", propIndividualValue, iUnit, -1, -1, -1, "=", 78425, propFinalValue, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" _
            OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            propIndividualValue = 0
            propIndividualValue += 6691
            propFinalValue = propIndividualValue
            ' The container receives 6691 under "Base Price", the amount that is then logged.
            winPMC.SetPriceModValue("Base Price", propIndividualValue)
            AddPricingHistory("Base Price", propIndividualValue, iUnit, -1, -1, -1, "=", 78426, propFinalValue, False)
        End If
    End Sub
    ''' <summary>
    ''' Same two-bracket selection, routing the lower bracket to R80383 and the upper to R80384. The
    ''' wsProps, gaProps, winPMC and iUnit arguments pass through unchanged.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R80380(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim bMatch As Boolean = winProps.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' The cached flag may already have been filled by an earlier selector on the same
            ' winProps, in which case CustomCondition is not called again.
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = winProps.DV3_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB9_R80383(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' A height exactly at a cutoff stays below, so for a visible, non-NaN height only one of
        ' R80383 and R80384 is called.
        bMatch = winProps.DV3_FrameHeightValue > 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = winProps.DV3_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' Only an all-PVC sill that already failed the 81.188 test can match here, and
                ' only when its height is over 81.5.
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB9_R80384(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
End Class
