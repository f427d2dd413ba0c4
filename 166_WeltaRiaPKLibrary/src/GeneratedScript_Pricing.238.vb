' Sets a window's "Base Price" price mod from its frame width, its frame height, an all-PVC-sill
' custom condition and its base jamb depth answer. GeneratePriceMods_PB9_R77577 finds the width
' band and calls that band's height method. Each height method picks at most one of two leaf
' methods. Each leaf writes a fixed price for the jamb-depth group and logs it with
' AddPricingHistory. The all-PVC-sill result is stored on winProps in CF_IsAllPVCSill, guarded by
' CFNotSet_IsAllPVCSill, which all four height methods read and fill.
Imports System.Data.SqlClient
Imports WeltaRia
Imports ZALDETIA.PartnerPlus.InfoExpress
Imports ZALDETIA.ObjectModel.Interface
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing
    ''' <summary>
    ''' Leaf price method that uses only the jamb depth answer: 6272 for the 5 3/8" or 5 1/2" group
    ''' and 6512 for the 6 5/8" or 7 1/4" group. If the answer matches neither group, the container
    ''' is left untouched.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R82659(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' fNewPrice builds the value to store, and fPrevPrice is what the history call receives as
        ' the earlier value.
        Dim fNewPrice As Single
        Dim fPrevPrice As Single
        ' The comparison is an exact string match that includes the trailing inch mark, so an
        ' answer without the mark or with extra spaces falls through both groups and sets no
        ' price.
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") _
            OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""")) Then
            ' Starting from 0 and adding one constant makes the result equal that constant: 0 +
            ' 6272 = 6272.
            fNewPrice = 0.0!
            fNewPrice += 6272.0!
            ' fPrevPrice is copied after the addition, so the history entry gets the same number
            ' as both new and previous value, here 6272 and 6272.
            fPrevPrice = fNewPrice
            ' The price is stored in the window's container before it is logged, so the history
            ' call follows a value that is already set.
            winPMC.SetPriceModValue("Base Price", fNewPrice)
            ' The unit number is passed as a Single through CSng. Every leaf call here passes the
            ' same -1 arguments, SubUnitTypes.NotSpecified, "=" and False; only the price and the
            ' integer, here 78728, change from call to call.
            AddPricingHistory("Base Price", fNewPrice, CSng(iUnit), -1.0!, SubUnitTypes.NotSpecified, -1.0!, "=", 78728, fPrevPrice, False)
        End If
        ' The two groups share no answer, so at most one of the two blocks runs per call and Base
        ' Price is set at most once.
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") _
            OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            fNewPrice = 0.0!
            fNewPrice += 6512.0!
            fPrevPrice = fNewPrice
            winPMC.SetPriceModValue("Base Price", fNewPrice)
            AddPricingHistory("Base Price", fNewPrice, CSng(iUnit), -1.0!, SubUnitTypes.NotSpecified, -1.0!, "=", 78730, fPrevPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Same shape as the leaf above, with 9910 for the 5 3/8" or 5 1/2" group and 10150 for the 6
    ''' 5/8" or 7 1/4" group, each logged with its own integer.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R82660(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fNewPrice As Single
        Dim fPrevPrice As Single
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") _
            OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""")) Then
            fNewPrice = 0.0!
            fNewPrice += 9910.0!
            fPrevPrice = fNewPrice
            winPMC.SetPriceModValue("Base Price", fNewPrice)
            AddPricingHistory("Base Price", fNewPrice, CSng(iUnit), -1.0!, SubUnitTypes.NotSpecified, -1.0!, "=", 78729, fPrevPrice, False)
        End If
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") _
            OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            fNewPrice = 0.0!
            fNewPrice += 10150.0!
            fPrevPrice = fNewPrice
            winPMC.SetPriceModValue("Base Price", fNewPrice)
            AddPricingHistory("Base Price", fNewPrice, CSng(iUnit), -1.0!, SubUnitTypes.NotSpecified, -1.0!, "=", 78731, fPrevPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Width dispatcher: calls the height method for the band that holds DV9_FrameWidthValue, with
    ''' bands (0, 90.125], (90.125, 106.625], (106.625, 126.125] and (126.125, 142.5]. Every test
    ''' also needs IsVisible on D9_FrameWidthFree, so a hidden width field prices nothing. A width
    ''' of 0 or less, or above 142.5, also reaches no band.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77577(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The outer test sets the band's upper bound and the inner test its lower bound, so a
        ' band's method runs only when both hold.
        If ((winProps.DV9_FrameWidthValue <= 90.125!) _
                    AndAlso (IsVisible(winProps.D9_FrameWidthFree))) Then
            ' The lower bound is exclusive, so a width of exactly 0 is not priced.
            If ((winProps.DV9_FrameWidthValue > 0.0!) _
                        AndAlso (IsVisible(winProps.D9_FrameWidthFree))) Then
                GeneratePriceMods_PB9_R77583(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        ' Each band is exclusive below and inclusive above, so the bands cannot overlap: a width
        ' of exactly 90.125 goes to the first band only, and 90.13 goes to the second.
        If ((winProps.DV9_FrameWidthValue <= 106.625!) _
                    AndAlso (IsVisible(winProps.D9_FrameWidthFree))) Then
            If ((winProps.DV9_FrameWidthValue > 90.125!) _
                        AndAlso (IsVisible(winProps.D9_FrameWidthFree))) Then
                GeneratePriceMods_PB9_R77584(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        ' A width of 120, for example, passes only this pair of tests (over 106.625, at most
        ' 126.125) and is priced by GeneratePriceMods_PB9_R77585.
        If ((winProps.DV9_FrameWidthValue <= 126.125!) _
                    AndAlso (IsVisible(winProps.D9_FrameWidthFree))) Then
            If ((winProps.DV9_FrameWidthValue > 106.625!) _
                        AndAlso (IsVisible(winProps.D9_FrameWidthFree))) Then
                GeneratePriceMods_PB9_R77585(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        ' The last band ends at 142.5 inclusive, and any wider frame leaves Base Price as it was
        ' before this method ran.
        If ((winProps.DV9_FrameWidthValue <= 142.5!) _
                    AndAlso (IsVisible(winProps.D9_FrameWidthFree))) Then
            If ((winProps.DV9_FrameWidthValue > 126.125!) _
                        AndAlso (IsVisible(winProps.D9_FrameWidthFree))) Then
                GeneratePriceMods_PB9_R77586(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Height method for the first width band: calls GeneratePriceMods_PB9_R82661 for a short frame
    ''' and GeneratePriceMods_PB9_R82665 for a tall one. The height limit is 81.188 without the
    ''' all-PVC-sill condition and 81.5 with it. Both parts need D3_FrameHeightFree visible; with a
    ''' hidden height, neither leaf runs and the custom condition is never evaluated.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77583(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Short test, first try: a height up to 81.188 counts as short only when the frame is not
        ' all-PVC-sill.
        Dim bMatch As Boolean = ((winProps.DV3_FrameHeightValue <= 81.188!) _
                    AndAlso (IsVisible(winProps.D3_FrameHeightFree)))
        If bMatch Then
            ' Lazy cache: CustomCondition runs only while the NotSet flag is True, and the flag is
            ' cleared right after. Later checks here and in the other height methods then reuse
            ' CF_IsAllPVCSill for the same winProps object.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' For an all-PVC-sill frame, bMatch becomes False so the next step can try the wider
            ' 81.5 limit instead.
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        ' Second try: a height up to 81.5 counts as short only for an all-PVC-sill frame. With a
        ' height of 81.3, the first try fails because 81.3 > 81.188, and this one passes, so the
        ' short leaf runs only when IsAllPVCSill is True.
        If Not bMatch Then
            bMatch = ((winProps.DV3_FrameHeightValue <= 81.5!) _
                        AndAlso (IsVisible(winProps.D3_FrameHeightFree)))
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Here bMatch is True only for a visible height with either (height <= 81.188 and no PVC
        ' sill) or (height <= 81.5 and a PVC sill).
        If bMatch Then
            GeneratePriceMods_PB9_R82661(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The tall test mirrors the short one with the comparisons reversed, so each visible
        ' height picks exactly one leaf. Continuing the 81.3 example without a PVC sill: 81.3 >
        ' 81.188 and the sill is not PVC, so the tall leaf runs.
        bMatch = ((winProps.DV3_FrameHeightValue > 81.188!) _
                    AndAlso (IsVisible(winProps.D3_FrameHeightFree)))
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' For an all-PVC-sill frame this first try fails, and only heights above 81.5 count as
            ' tall.
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            ' With a height of 81.3 and an all-PVC-sill frame, the first try was cleared above and
            ' 81.3 > 81.5 is False, so no tall leaf runs and only the short leaf priced the frame.
            bMatch = ((winProps.DV3_FrameHeightValue > 81.5!) _
                        AndAlso (IsVisible(winProps.D3_FrameHeightFree)))
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        ' bMatch was reassigned before the tall test, so the short result does not carry into this
        ' decision.
        If bMatch Then
            GeneratePriceMods_PB9_R82665(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Short-frame leaf for the first width band: 4474 for the 5 3/8" or 5 1/2" group and 4645 for
    ''' the 6 5/8" or 7 1/4" group.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R82661(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fNewPrice As Single
        Dim fPrevPrice As Single
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") _
            OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""")) Then
            fNewPrice = 0.0!
            ' A 5 1/2" answer, for example, gives 0 + 4474 = 4474, stored as Base Price and logged
            ' with 78732.
            fNewPrice += 4474.0!
            fPrevPrice = fNewPrice
            winPMC.SetPriceModValue("Base Price", fNewPrice)
            AddPricingHistory("Base Price", fNewPrice, CSng(iUnit), -1.0!, SubUnitTypes.NotSpecified, -1.0!, "=", 78732, fPrevPrice, False)
        End If
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") _
            OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            fNewPrice = 0.0!
            fNewPrice += 4645.0!
            fPrevPrice = fNewPrice
            winPMC.SetPriceModValue("Base Price", fNewPrice)
            AddPricingHistory("Base Price", fNewPrice, CSng(iUnit), -1.0!, SubUnitTypes.NotSpecified, -1.0!, "=", 78734, fPrevPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Tall-frame leaf for the first width band: 6862 or 7034 by jamb-depth group, following the
    ''' same pattern as the other leaves.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R82665(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fNewPrice As Single
        Dim fPrevPrice As Single
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") _
            OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""")) Then
            fNewPrice = 0.0!
            fNewPrice += 6862.0!
            fPrevPrice = fNewPrice
            winPMC.SetPriceModValue("Base Price", fNewPrice)
            AddPricingHistory("Base Price", fNewPrice, CSng(iUnit), -1.0!, SubUnitTypes.NotSpecified, -1.0!, "=", 78733, fPrevPrice, False)
        End If
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") _
            OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            fNewPrice = 0.0!
            fNewPrice += 7034.0!
            fPrevPrice = fNewPrice
            winPMC.SetPriceModValue("Base Price", fNewPrice)
            AddPricingHistory("Base Price", fNewPrice, CSng(iUnit), -1.0!, SubUnitTypes.NotSpecified, -1.0!, "=", 78735, fPrevPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Height method for the second width band. Its tests match GeneratePriceMods_PB9_R77583, but
    ''' it calls GeneratePriceMods_PB9_R82662 for short frames and GeneratePriceMods_PB9_R82666 for
    ''' tall ones.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77584(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bMatch As Boolean = ((winProps.DV3_FrameHeightValue <= 81.188!) _
                    AndAlso (IsVisible(winProps.D3_FrameHeightFree)))
        If bMatch Then
            ' If CF_IsAllPVCSill was already filled for this winProps, the stored value is reused
            ' here and CustomCondition is not called again.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = ((winProps.DV3_FrameHeightValue <= 81.5!) _
                        AndAlso (IsVisible(winProps.D3_FrameHeightFree)))
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        ' For a visible height, only one of this call and the tall call below can run, because the
        ' two conditions are complements.
        If bMatch Then
            GeneratePriceMods_PB9_R82662(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The split matches the short test: a visible height of 81.4, for example, is tall for a
        ' non-PVC sill and short for an all-PVC sill.
        bMatch = ((winProps.DV3_FrameHeightValue > 81.188!) _
                    AndAlso (IsVisible(winProps.D3_FrameHeightFree)))
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = ((winProps.DV3_FrameHeightValue > 81.5!) _
                        AndAlso (IsVisible(winProps.D3_FrameHeightFree)))
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB9_R82666(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Short-frame leaf for the second width band: 4829 or 5023 by jamb-depth group.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R82662(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fNewPrice As Single
        Dim fPrevPrice As Single
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") _
            OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""")) Then
            fNewPrice = 0.0!
            fNewPrice += 4829.0!
            fPrevPrice = fNewPrice
            winPMC.SetPriceModValue("Base Price", fNewPrice)
            AddPricingHistory("Base Price", fNewPrice, CSng(iUnit), -1.0!, SubUnitTypes.NotSpecified, -1.0!, "=", 78736, fPrevPrice, False)
        End If
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") _
            OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            fNewPrice = 0.0!
            fNewPrice += 5023.0!
            fPrevPrice = fNewPrice
            winPMC.SetPriceModValue("Base Price", fNewPrice)
            AddPricingHistory("Base Price", fNewPrice, CSng(iUnit), -1.0!, SubUnitTypes.NotSpecified, -1.0!, "=", 78738, fPrevPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Tall-frame leaf for the second width band: 7713 or 7906 by jamb-depth group.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R82666(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fNewPrice As Single
        Dim fPrevPrice As Single
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") _
            OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""")) Then
            fNewPrice = 0.0!
            fNewPrice += 7713.0!
            fPrevPrice = fNewPrice
            winPMC.SetPriceModValue("Base Price", fNewPrice)
            AddPricingHistory("Base Price", fNewPrice, CSng(iUnit), -1.0!, SubUnitTypes.NotSpecified, -1.0!, "=", 78737, fPrevPrice, False)
        End If
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") _
            OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            fNewPrice = 0.0!
            fNewPrice += 7906.0!
            fPrevPrice = fNewPrice
            winPMC.SetPriceModValue("Base Price", fNewPrice)
            AddPricingHistory("Base Price", fNewPrice, CSng(iUnit), -1.0!, SubUnitTypes.NotSpecified, -1.0!, "=", 78739, fPrevPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Height method for the third width band, with the same height and sill rules:
    ''' GeneratePriceMods_PB9_R82663 for short frames and GeneratePriceMods_PB9_R82667 for tall
    ''' ones.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77585(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bMatch As Boolean = ((winProps.DV3_FrameHeightValue <= 81.188!) _
                    AndAlso (IsVisible(winProps.D3_FrameHeightFree)))
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = ((winProps.DV3_FrameHeightValue <= 81.5!) _
                        AndAlso (IsVisible(winProps.D3_FrameHeightFree)))
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB9_R82663(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Trace: width 120, height 90, no PVC sill. The short test fails, and 90 > 81.188 with a
        ' non-PVC sill makes this test pass, so GeneratePriceMods_PB9_R82667 runs.
        bMatch = ((winProps.DV3_FrameHeightValue > 81.188!) _
                    AndAlso (IsVisible(winProps.D3_FrameHeightFree)))
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = ((winProps.DV3_FrameHeightValue > 81.5!) _
                        AndAlso (IsVisible(winProps.D3_FrameHeightFree)))
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB9_R82667(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Short-frame leaf for the third width band: 5628 or 5821 by jamb-depth group.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R82663(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fNewPrice As Single
        Dim fPrevPrice As Single
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") _
            OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""")) Then
            fNewPrice = 0.0!
            fNewPrice += 5628.0!
            fPrevPrice = fNewPrice
            winPMC.SetPriceModValue("Base Price", fNewPrice)
            AddPricingHistory("Base Price", fNewPrice, CSng(iUnit), -1.0!, SubUnitTypes.NotSpecified, -1.0!, "=", 78740, fPrevPrice, False)
        End If
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") _
            OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            fNewPrice = 0.0!
            fNewPrice += 5821.0!
            fPrevPrice = fNewPrice
            winPMC.SetPriceModValue("Base Price", fNewPrice)
            AddPricingHistory("Base Price", fNewPrice, CSng(iUnit), -1.0!, SubUnitTypes.NotSpecified, -1.0!, "=", 78742, fPrevPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Tall-frame leaf for the third width band: 8962 or 9156. Continuing the width 120, height 90
    ''' trace with a 5 3/8" answer gives Base Price 8962, logged with 78741.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R82667(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fNewPrice As Single
        Dim fPrevPrice As Single
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") _
            OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""")) Then
            fNewPrice = 0.0!
            fNewPrice += 8962.0!
            fPrevPrice = fNewPrice
            winPMC.SetPriceModValue("Base Price", fNewPrice)
            AddPricingHistory("Base Price", fNewPrice, CSng(iUnit), -1.0!, SubUnitTypes.NotSpecified, -1.0!, "=", 78741, fPrevPrice, False)
        End If
        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") _
            OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            fNewPrice = 0.0!
            fNewPrice += 9156.0!
            fPrevPrice = fNewPrice
            winPMC.SetPriceModValue("Base Price", fNewPrice)
            AddPricingHistory("Base Price", fNewPrice, CSng(iUnit), -1.0!, SubUnitTypes.NotSpecified, -1.0!, "=", 78743, fPrevPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Height method for the fourth width band, above 126.125 up to 142.5, with the same height and
    ''' sill rules: GeneratePriceMods_PB9_R82664 for short frames and GeneratePriceMods_PB9_R82668
    ''' for tall ones.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77586(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bMatch As Boolean = ((winProps.DV3_FrameHeightValue <= 81.188!) _
                    AndAlso (IsVisible(winProps.D3_FrameHeightFree)))
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        ' The PVC-sill fallback uses the same 81.5 limit as in the other bands, so the short/tall
        ' boundary does not depend on width.
        If Not bMatch Then
            bMatch = ((winProps.DV3_FrameHeightValue <= 81.5!) _
                        AndAlso (IsVisible(winProps.D3_FrameHeightFree)))
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB9_R82664(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        bMatch = ((winProps.DV3_FrameHeightValue > 81.188!) _
                    AndAlso (IsVisible(winProps.D3_FrameHeightFree)))
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        ' An all-PVC-sill frame counts as tall here only above 81.5; a height of 81.5 exactly
        ' stays short.
        If Not bMatch Then
            bMatch = ((winProps.DV3_FrameHeightValue > 81.5!) _
                        AndAlso (IsVisible(winProps.D3_FrameHeightFree)))
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB9_R82668(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
End Class
