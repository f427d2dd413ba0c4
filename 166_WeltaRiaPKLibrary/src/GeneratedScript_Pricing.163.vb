' Sets a window's "Base Price" price mod from its frame height, its IsAllPVCSill custom condition
' and its jamb depth answer, and routes the window by frame width to further pricing methods. Four
' height dispatchers each compare the frame height to a limit that depends on the sill condition
' and call one of two leaf methods. Each leaf method picks one of two fixed prices by the jamb
' depth answer, writes it to the PriceModContainer, then logs it through AddPricingHistory. The
' sill condition is computed lazily and cached on winProps through the CFNotSet_IsAllPVCSill flag,
' so every dispatcher run for the same window shares one result. A separate width dispatcher sends
' the window to at most one of four width-band methods.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing
    ''' <summary>
    ''' Calls R79520 when the frame height falls in the low band and R79521 when it falls in the
    ''' high band. The band edge is 81.1875 for a window without an all-PVC sill and 81.5 for one
    ''' with it. For a visible height exactly one of the two is called; with the height field
    ''' hidden, neither is.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79506(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        
        Dim bCondition As Boolean
        
        ' The first test accepts only non-sill windows up to 81.1875. If the height passes, the
        ' sill answer decides, and a sill window falls through to the looser 81.5 test below.
        bCondition = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            ' Evaluates the IsAllPVCSill custom condition at most once per window. The result is
            ' stored in CF_IsAllPVCSill and the flag is cleared, so the later tests here and in
            ' the sibling dispatchers reuse it. Because every test first needs a visible height,
            ' the condition is never evaluated for a hidden height.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = _
                    CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' A non-sill window at or below 81.1875 selects the low band. A sill window is
            ' rejected here and retried against 81.5.
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' Reached when the height is over 81.1875, the field is hidden, or the window has a sill.
        ' Example: height 81.3 with a sill fails the first test, passes 81.3 <= 81.5 and ends
        ' True, calling R79520.
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = _
                        CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' A non-sill window between 81.1875 and 81.5 ends False here, because it already
                ' failed the tighter non-sill limit above.
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            Call GeneratePriceMods_PB7_R79520(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        
        ' The high band mirrors the low band with > so that the two bands are complementary.
        ' Example: height 81.3 without a sill passes 81.3 > 81.1875 and Not sill, so R79521 is
        ' called.
        bCondition = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = _
                    CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' A sill window is turned away here and accepted only by the > 81.5 test below. A sill
            ' window at 81.3 therefore stays in the low band and never reaches R79521.
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = _
                        CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            Call GeneratePriceMods_PB7_R79521(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        
    End Sub
    ''' <summary>
    ''' Writes one of two fixed base prices chosen by jamb depth: 5201 for 5 3/8" or 5 1/2", and
    ''' 5336 for 6 5/8" or 7 1/4". Any other answer text leaves the Base Price mod as it was and
    ''' adds no history entry.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79520(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        
        Dim fOriginalPriceModValue As Single
        Dim fPriceModValue As Single
        
        ' The answer is compared as exact text, inch mark included, so a differently formatted
        ' depth matches neither branch. No string can equal both groups, so at most one price is
        ' written.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            fPriceModValue = 0.0F
            ' The value is built as 0 plus the table price, so it equals that price exactly, 5201
            ' here.
            fPriceModValue = fPriceModValue + 5201
            ' The original value given to history equals the applied value, because nothing
            ' adjusts it between these steps.
            fOriginalPriceModValue = fPriceModValue
            
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            
            ' History is written after SetPriceModValue, with the same value as both current and
            ' original. It passes -1, NullSubUnitTypes and -1 between the unit and the "="
            ' operator, and a numeric argument that differs per branch: 79519 here and 79518
            ' below.
            Call AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.NullSubUnitTypes, -1, "=", 79519, fOriginalPriceModValue, False)
        End If
        
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fPriceModValue = 0.0F
            fPriceModValue = fPriceModValue + 5336
            fOriginalPriceModValue = fPriceModValue
            
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            
            ' This is the deeper-jamb counterpart of the branch above. Its price is 135 higher:
            ' 5336 - 5201 = 135.
            Call AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.NullSubUnitTypes, -1, "=", 79518, fOriginalPriceModValue, False)
        End If
        
    End Sub
    ''' <summary>
    ''' Uses the same jamb-depth choice as R79520 but with the high-band prices: 6321 for the two
    ''' shallower depths and 6456 for the two deeper ones. The step between them is again 135.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79521(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        
        Dim fOriginalPriceModValue As Single
        Dim fPriceModValue As Single
        
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            fPriceModValue = 0.0F
            fPriceModValue = fPriceModValue + 6321
            fOriginalPriceModValue = fPriceModValue
            
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            
            ' The numeric history argument is 79503 for this branch and 79502 for the deeper
            ' branch below.
            Call AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.NullSubUnitTypes, -1, "=", 79503, fOriginalPriceModValue, False)
        End If
        
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fPriceModValue = 0.0F
            fPriceModValue = fPriceModValue + 6456
            fOriginalPriceModValue = fPriceModValue
            
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            
            Call AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.NullSubUnitTypes, -1, "=", 79502, fOriginalPriceModValue, False)
        End If
        
    End Sub
    ''' <summary>
    ''' Dispatches by height and sill in the same way as R79506, but routes to R79533 for the low
    ''' band and R79540 for the high band. If an earlier dispatcher already cached the sill result
    ''' on winProps, CustomCondition is not called at all here.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79524(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        
        Dim bCondition As Boolean
        
        ' Example: height exactly 81.1875 without a sill passes this test and calls R79533. The
        ' same height with a sill also reaches the low band, through the 81.5 test.
        bCondition = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = _
                    CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = _
                        CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            Call GeneratePriceMods_PB7_R79533(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        
        ' At the boundary, height 81.5 with a sill fails > 81.5 and stays in the low band. Height
        ' 81.5001 with a sill passes and calls R79540.
        bCondition = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = _
                    CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = _
                        CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            Call GeneratePriceMods_PB7_R79540(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        
    End Sub
    ''' <summary>
    ''' Low-band prices for this route are 5476 for 5 3/8" or 5 1/2" and 5623 for 6 5/8" or 7 1/4",
    ''' a step of 147.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79533(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        
        Dim fOriginalPriceModValue As Single
        Dim fPriceModValue As Single
        
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            fPriceModValue = 0.0F
            fPriceModValue = fPriceModValue + 5476
            fOriginalPriceModValue = fPriceModValue
            
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            
            ' The history entry carries 79523 for the shallower group and 79522 for the deeper
            ' group below.
            Call AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.NullSubUnitTypes, -1, "=", 79523, fOriginalPriceModValue, False)
        End If
        
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fPriceModValue = 0.0F
            fPriceModValue = fPriceModValue + 5623
            fOriginalPriceModValue = fPriceModValue
            
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            
            Call AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.NullSubUnitTypes, -1, "=", 79522, fOriginalPriceModValue, False)
        End If
        
    End Sub
    ''' <summary>
    ''' High-band prices for the R79524 route are 6713 or 6860, again a step of 147, chosen by the
    ''' same exact jamb depth strings.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79540(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        
        Dim fOriginalPriceModValue As Single
        Dim fPriceModValue As Single
        
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            fPriceModValue = 0.0F
            fPriceModValue = fPriceModValue + 6713
            fOriginalPriceModValue = fPriceModValue
            
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            
            ' The history argument pair is 79532 for the shallower group and 79531 for the deeper
            ' group.
            Call AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.NullSubUnitTypes, -1, "=", 79532, fOriginalPriceModValue, False)
        End If
        
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fPriceModValue = 0.0F
            fPriceModValue = fPriceModValue + 6860
            fOriginalPriceModValue = fPriceModValue
            
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            
            Call AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.NullSubUnitTypes, -1, "=", 79531, fOriginalPriceModValue, False)
        End If
        
    End Sub
    ''' <summary>
    ''' Dispatches by height and sill in the same way as R79506, but calls R79536 for the low band
    ''' and R79541 for the high band.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79527(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        
        Dim bCondition As Boolean
        
        ' With a hidden height field every test in this method is False, so neither child runs and
        ' this method leaves the Base Price untouched.
        bCondition = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = _
                    CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = _
                        CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            Call GeneratePriceMods_PB7_R79536(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        
        ' Example: height 82 passes both > 81.1875 and > 81.5, so R79541 is called with or without
        ' a sill.
        bCondition = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = _
                    CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = _
                        CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            Call GeneratePriceMods_PB7_R79541(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        
    End Sub
    ''' <summary>
    ''' Low-band prices for the R79527 route are 6162 for the shallower depths and 6309 for the
    ''' deeper ones.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79536(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        
        Dim fOriginalPriceModValue As Single
        Dim fPriceModValue As Single
        
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            fPriceModValue = 0.0F
            fPriceModValue = fPriceModValue + 6162
            fOriginalPriceModValue = fPriceModValue
            
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            
            ' The history arguments are 79526 for this branch and 79525 for the deeper branch.
            Call AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.NullSubUnitTypes, -1, "=", 79526, fOriginalPriceModValue, False)
        End If
        
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fPriceModValue = 0.0F
            fPriceModValue = fPriceModValue + 6309
            fOriginalPriceModValue = fPriceModValue
            
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            
            Call AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.NullSubUnitTypes, -1, "=", 79525, fOriginalPriceModValue, False)
        End If
        
    End Sub
    ''' <summary>
    ''' High-band prices for the R79527 route are 8313 or 8487, a step of 174, chosen by the exact
    ''' jamb depth answer.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79541(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        
        Dim fOriginalPriceModValue As Single
        Dim fPriceModValue As Single
        
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            fPriceModValue = 0.0F
            fPriceModValue = fPriceModValue + 8313
            fOriginalPriceModValue = fPriceModValue
            
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            
            ' The history arguments are 79535 for this branch and 79534 for the deeper branch
            ' below.
            Call AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.NullSubUnitTypes, -1, "=", 79535, fOriginalPriceModValue, False)
        End If
        
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fPriceModValue = 0.0F
            fPriceModValue = fPriceModValue + 8487
            fOriginalPriceModValue = fPriceModValue
            
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            
            Call AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.NullSubUnitTypes, -1, "=", 79534, fOriginalPriceModValue, False)
        End If
        
    End Sub
    ''' <summary>
    ''' Dispatches by height and sill in the same way as R79506, but calls R79539 for the low band
    ''' and R79542 for the high band.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79530(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        
        Dim bCondition As Boolean
        
        bCondition = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = _
                    CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = _
                        CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            Call GeneratePriceMods_PB7_R79539(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        
        ' The sill result cached by any earlier test in this method is reused here, so the second
        ' band check adds no further CustomCondition call.
        bCondition = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = _
                    CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = _
                        CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            Call GeneratePriceMods_PB7_R79542(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        
    End Sub
    ''' <summary>
    ''' Low-band prices for the R79530 route are 6983 for 5 3/8" or 5 1/2" and 7156 for 6 5/8" or 7
    ''' 1/4".
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79539(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        
        Dim fOriginalPriceModValue As Single
        Dim fPriceModValue As Single
        
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            fPriceModValue = 0.0F
            fPriceModValue = fPriceModValue + 6983
            fOriginalPriceModValue = fPriceModValue
            
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            
            ' The history arguments are 79538 for this branch and 79537 for the deeper branch.
            Call AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.NullSubUnitTypes, -1, "=", 79538, fOriginalPriceModValue, False)
        End If
        
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fPriceModValue = 0.0F
            fPriceModValue = fPriceModValue + 7156
            fOriginalPriceModValue = fPriceModValue
            
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            
            Call AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.NullSubUnitTypes, -1, "=", 79537, fOriginalPriceModValue, False)
        End If
        
    End Sub
    ''' <summary>
    ''' High-band prices for the R79530 route are 8313 or 8487. The history arguments are 79529 and
    ''' 79528, which tell these entries apart from those written by R79541.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79542(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        
        Dim fOriginalPriceModValue As Single
        Dim fPriceModValue As Single
        
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            fPriceModValue = 0.0F
            fPriceModValue = fPriceModValue + 8313
            fOriginalPriceModValue = fPriceModValue
            
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            
            Call AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.NullSubUnitTypes, -1, "=", 79529, fOriginalPriceModValue, False)
        End If
        
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fPriceModValue = 0.0F
            fPriceModValue = fPriceModValue + 8487
            fOriginalPriceModValue = fPriceModValue
            
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            
            Call AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, WeltaRia.SubUnitTypes.NullSubUnitTypes, -1, "=", 79528, fOriginalPriceModValue, False)
        End If
        
    End Sub
    ''' <summary>
    ''' Picks at most one of four width bands and calls that band's method. The bands are (0,
    ''' 89.125], (89.125, 105.625], (105.625, 125.125] and (125.125, 141.5].
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79513(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        
        Dim bCondition As Boolean
        
        ' The first band needs a width above 0, so a zero or negative width matches nothing here.
        ' Both lines also need the width field to be visible.
        bCondition = winProps.DV5_FrameWidthValue <= 89.125 AndAlso IsVisible(winProps.D5_FrameWidthFree)
        bCondition = bCondition AndAlso winProps.DV5_FrameWidthValue > 0 AndAlso IsVisible(winProps.D5_FrameWidthFree)
        If bCondition Then
            Call GeneratePriceMods_PB7_R79514(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        
        ' Each band's lower edge is exclusive and its upper edge inclusive, so the bands meet
        ' without overlap. A width of exactly 89.125 goes to R79514, and 89.13 goes to R79545.
        bCondition = winProps.DV5_FrameWidthValue > 89.125 AndAlso IsVisible(winProps.D5_FrameWidthFree)
        bCondition = bCondition AndAlso winProps.DV5_FrameWidthValue <= 105.625 AndAlso IsVisible(winProps.D5_FrameWidthFree)
        If bCondition Then
            Call GeneratePriceMods_PB7_R79545(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        
        ' Example: width 120 fails the first two bands, passes 120 > 105.625 and 120 <= 125.125,
        ' and calls R79548.
        bCondition = winProps.DV5_FrameWidthValue > 105.625 AndAlso IsVisible(winProps.D5_FrameWidthFree)
        bCondition = bCondition AndAlso winProps.DV5_FrameWidthValue <= 125.125 AndAlso IsVisible(winProps.D5_FrameWidthFree)
        If bCondition Then
            Call GeneratePriceMods_PB7_R79548(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        
        ' This is the last band. A width above 141.5 or a hidden width field matches no band, so
        ' no method is called.
        bCondition = winProps.DV5_FrameWidthValue > 125.125 AndAlso IsVisible(winProps.D5_FrameWidthFree)
        bCondition = bCondition AndAlso winProps.DV5_FrameWidthValue <= 141.5 AndAlso IsVisible(winProps.D5_FrameWidthFree)
        If bCondition Then
            Call GeneratePriceMods_PB7_R79551(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        
    End Sub
End Class
