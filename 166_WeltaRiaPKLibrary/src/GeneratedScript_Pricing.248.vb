' Sets a window's "Base Price" price modifier by walking a tree of private rule methods: a width
' dispatcher picks a frame-width band, each band method picks a height branch whose cutoff depends
' on whether the sill is all PVC, and each leaf method sets a fixed price chosen by the base jamb
' depth answer. Every method passes its five arguments down unchanged, and only the leaves write
' to winPMC and the pricing history. The all-PVC-sill result comes from CustomCondition and is
' cached on winProps behind the CFNotSet_IsAllPVCSill flag, so later checks reuse it. A window
' outside every band, with a frame height field that is not visible, or with an unlisted jamb
' answer gets no base price here.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing
    
    ''' <summary>
    ''' Chooses between two leaf rules by frame height, where the cutoff moves with the sill type: a
    ''' sill that is not all PVC uses 81.188 and an all-PVC sill uses 81.5. At most one leaf runs,
    ''' and neither runs when the frame height field is not visible. For example, height 81.3 goes
    ''' to R82734 when the sill is not all PVC, because it is above 81.188. The same height goes to
    ''' R82733 when the sill is all PVC, because it is still at or below 81.5.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()>  _
    Private Sub GeneratePriceMods_PB9_R77547(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The height test comes first so CustomCondition is only evaluated when the height already
        ' qualifies. AndAlso short-circuits, so IsVisible is skipped once the height fails.
        Dim bMatch As Boolean = (winProps.DV3_FrameHeightValue <= 81.188!) AndAlso (IsVisible(winProps.D3_FrameHeightFree) = True)
        If bMatch Then
            ' Evaluates the custom condition once and clears the not-set flag so every later check
            ' in this tree reads the cached CF_IsAllPVCSill instead of calling CustomCondition
            ' again.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' The first test only admits sills that are not all PVC. An all-PVC sill falls through
            ' to the wider 81.5 cutoff below.
            bMatch = (winProps.CF_IsAllPVCSill = False)
        End If
        ' This fallback only runs when the first test failed, for example height 81.3 with any
        ' sill, or any height up to 81.188 with an all-PVC sill. It then admits only all-PVC sills
        ' up to 81.5.
        If Not bMatch Then
            bMatch = (winProps.DV3_FrameHeightValue <= 81.5!) AndAlso (IsVisible(winProps.D3_FrameHeightFree) = True)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = (winProps.CF_IsAllPVCSill = True)
            End If
        End If
        ' Given a visible height field, this block and the one below are mutually exclusive for
        ' each combination of height and sill type. They are complementary, with one for
        ' at-or-below the cutoff and one for above it.
        If bMatch Then
            GeneratePriceMods_PB9_R82733(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' bMatch is reassigned from scratch, so the result of the first block has no effect on the
        ' upper branch.
        bMatch = (winProps.DV3_FrameHeightValue > 81.188!) AndAlso (IsVisible(winProps.D3_FrameHeightFree) = True)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Above 81.188, only a sill that is not all PVC matches directly. An all-PVC sill at
            ' 81.3 fails here and also fails the 81.5 test below, so it gets no upper price.
            bMatch = (winProps.CF_IsAllPVCSill = False)
        End If
        If Not bMatch Then
            ' All-PVC sills only reach the upper leaf once the height is strictly above 81.5.
            ' Exactly 81.5 stays with the lower leaf.
            bMatch = (winProps.DV3_FrameHeightValue > 81.5!) AndAlso (IsVisible(winProps.D3_FrameHeightFree) = True)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = (winProps.CF_IsAllPVCSill = True)
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB9_R82734(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    
    ''' <summary>
    ''' Leaf rule for the lower height branch reached from R77547. It sets a fixed base price picked
    ''' by the jamb depth answer: 6417 for 5 3/8" or 5 1/2", and 6610 for 7 1/4" or 6 5/8". Any
    ''' other answer sets nothing.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()>  _
    Private Sub GeneratePriceMods_PB9_R82733(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The answer is compared as an exact string, with the doubled quote yielding a trailing
        ' inch mark, so text with other spacing or no inch mark matches neither block.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim _tmpPrice As Single = 0
            
            _tmpPrice += 6417
            ' _orgPrice captures the price before any adjustment. Nothing adjusts it here, so it
            ' equals _tmpPrice and the history shows no change.
            Dim _orgPrice As Single = _tmpPrice
            
            winPMC.SetPriceModValue("Base Price", _tmpPrice)
            
            ' Records the assignment for unit iUnit with the "=" operator, this rule's fixed
            ' number and the before and after prices. The -1 arguments are passed as given, with
            ' one cast to SubUnitTypes.
            AddPricingHistory("Base Price", _tmpPrice, iUnit, -1, CType(-1,SubUnitTypes), -1, "=", 78448, _orgPrice, False)
        End If
        ' A single answer can equal only one of these strings, so at most one of the two blocks in
        ' this method runs.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            Dim _tmpPrice As Single = 0
            
            _tmpPrice += 6610
            Dim _orgPrice As Single = _tmpPrice
            
            winPMC.SetPriceModValue("Base Price", _tmpPrice)
            
            AddPricingHistory("Base Price", _tmpPrice, iUnit, -1, CType(-1,SubUnitTypes), -1, "=", 78450, _orgPrice, False)
        End If
    End Sub
    
    ''' <summary>
    ''' Leaf rule for the upper height branch of R77547, with the same answer grouping as R82733 but
    ''' higher prices: 9751 or 9945. Example: height 81.3, a sill that is not all PVC and a "5 1/2""
    ''' answer lead here and set 9751.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()>  _
    Private Sub GeneratePriceMods_PB9_R82734(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim _tmpPrice As Single = 0
            
            _tmpPrice += 9751
            Dim _orgPrice As Single = _tmpPrice
            
            winPMC.SetPriceModValue("Base Price", _tmpPrice)
            
            AddPricingHistory("Base Price", _tmpPrice, iUnit, -1, CType(-1,SubUnitTypes), -1, "=", 78449, _orgPrice, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            Dim _tmpPrice As Single = 0
            
            _tmpPrice += 9945
            Dim _orgPrice As Single = _tmpPrice
            
            winPMC.SetPriceModValue("Base Price", _tmpPrice)
            
            AddPricingHistory("Base Price", _tmpPrice, iUnit, -1, CType(-1,SubUnitTypes), -1, "=", 78451, _orgPrice, False)
        End If
    End Sub
    
    ''' <summary>
    ''' Applies the same height and sill tests as R77547, including the shared cached sill flag, but
    ''' routes to leaf pair R82735 and R82736 with their own prices.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()>  _
    Private Sub GeneratePriceMods_PB9_R77548(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bMatch As Boolean = (winProps.DV3_FrameHeightValue <= 81.188!) AndAlso (IsVisible(winProps.D3_FrameHeightFree) = True)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = (winProps.CF_IsAllPVCSill = False)
        End If
        If Not bMatch Then
            bMatch = (winProps.DV3_FrameHeightValue <= 81.5!) AndAlso (IsVisible(winProps.D3_FrameHeightFree) = True)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = (winProps.CF_IsAllPVCSill = True)
            End If
        End If
        ' The lower leaf, reached at or below 81.188 for sills that are not all PVC, or at or
        ' below 81.5 for all-PVC sills.
        If bMatch Then
            GeneratePriceMods_PB9_R82735(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        bMatch = (winProps.DV3_FrameHeightValue > 81.188!) AndAlso (IsVisible(winProps.D3_FrameHeightFree) = True)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = (winProps.CF_IsAllPVCSill = False)
        End If
        If Not bMatch Then
            bMatch = (winProps.DV3_FrameHeightValue > 81.5!) AndAlso (IsVisible(winProps.D3_FrameHeightFree) = True)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = (winProps.CF_IsAllPVCSill = True)
            End If
        End If
        ' The upper leaf, reached above 81.188 for sills that are not all PVC, or above 81.5 for
        ' all-PVC sills.
        If bMatch Then
            GeneratePriceMods_PB9_R82736(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    
    ''' <summary>
    ''' Lower-height leaf for R77548: 7061 for 5 3/8" or 5 1/2", and 7301 for 6 5/8" or 7 1/4". The
    ''' reversed order of the two strings in the second test does not change which answers match.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()>  _
    Private Sub GeneratePriceMods_PB9_R82735(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim _tmpPrice As Single = 0
            
            _tmpPrice += 7061
            Dim _orgPrice As Single = _tmpPrice
            
            winPMC.SetPriceModValue("Base Price", _tmpPrice)
            
            AddPricingHistory("Base Price", _tmpPrice, iUnit, -1, CType(-1,SubUnitTypes), -1, "=", 78456, _orgPrice, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim _tmpPrice As Single = 0
            
            _tmpPrice += 7301
            Dim _orgPrice As Single = _tmpPrice
            
            winPMC.SetPriceModValue("Base Price", _tmpPrice)
            
            AddPricingHistory("Base Price", _tmpPrice, iUnit, -1, CType(-1,SubUnitTypes), -1, "=", 78458, _orgPrice, False)
        End If
    End Sub
    
    ''' <summary>
    ''' Upper-height leaf for R77548: 10699 for 5 3/8" or 5 1/2", and 10939 for 6 5/8" or 7 1/4".
    ''' Unlisted answers set nothing.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()>  _
    Private Sub GeneratePriceMods_PB9_R82736(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim _tmpPrice As Single = 0
            
            _tmpPrice += 10699
            Dim _orgPrice As Single = _tmpPrice
            
            winPMC.SetPriceModValue("Base Price", _tmpPrice)
            
            AddPricingHistory("Base Price", _tmpPrice, iUnit, -1, CType(-1,SubUnitTypes), -1, "=", 78457, _orgPrice, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim _tmpPrice As Single = 0
            
            _tmpPrice += 10939
            Dim _orgPrice As Single = _tmpPrice
            
            winPMC.SetPriceModValue("Base Price", _tmpPrice)
            
            AddPricingHistory("Base Price", _tmpPrice, iUnit, -1, CType(-1,SubUnitTypes), -1, "=", 78459, _orgPrice, False)
        End If
    End Sub
    
    ''' <summary>
    ''' Dispatches on frame width into four half-open bands: (0, 90.125], (90.125, 106.625],
    ''' (106.625, 126.125] and (126.125, 142.5]. Each upper bound belongs to the lower band, so
    ''' 90.125 goes to R77549 and 90.2 to R77550. A width of 0 or less, or above 142.5, calls
    ''' nothing and leaves the base price unset.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()>  _
    Private Sub GeneratePriceMods_PB9_R77475(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The lower bound excludes zero and negative widths, so an unset width of 0 never enters
        ' the first band.
        If ((winProps.DV9_FrameWidthValue <= 90.125!) AndAlso (winProps.DV9_FrameWidthValue > 0!)) Then
            GeneratePriceMods_PB9_R77549(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If ((winProps.DV9_FrameWidthValue <= 106.625!) AndAlso (winProps.DV9_FrameWidthValue > 90.125!)) Then
            GeneratePriceMods_PB9_R77550(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If ((winProps.DV9_FrameWidthValue > 106.625!) AndAlso (winProps.DV9_FrameWidthValue <= 126.125!)) Then
            GeneratePriceMods_PB9_R77551(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If ((winProps.DV9_FrameWidthValue <= 142.5!) AndAlso (winProps.DV9_FrameWidthValue > 126.125!)) Then
            GeneratePriceMods_PB9_R77552(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    
    ''' <summary>
    ''' Height rule for the narrowest width band, using the same sill-dependent cutoffs of 81.188
    ''' and 81.5 as the other height rules. It sends lower heights to R82737 and upper heights to
    ''' R82738.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()>  _
    Private Sub GeneratePriceMods_PB9_R77549(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bMatch As Boolean = (winProps.DV3_FrameHeightValue <= 81.188!) AndAlso (IsVisible(winProps.D3_FrameHeightFree) = True)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' The cached flag may already have been filled by an earlier check on the same
            ' winProps, in which case this reads that value without calling CustomCondition.
            bMatch = (winProps.CF_IsAllPVCSill = False)
        End If
        If Not bMatch Then
            bMatch = (winProps.DV3_FrameHeightValue <= 81.5!) AndAlso (IsVisible(winProps.D3_FrameHeightFree) = True)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = (winProps.CF_IsAllPVCSill = True)
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB9_R82737(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The upper-branch test again starts fresh, so a lower-branch match above does not
        ' suppress or force this one.
        bMatch = (winProps.DV3_FrameHeightValue > 81.188!) AndAlso (IsVisible(winProps.D3_FrameHeightFree) = True)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = (winProps.CF_IsAllPVCSill = False)
        End If
        If Not bMatch Then
            bMatch = (winProps.DV3_FrameHeightValue > 81.5!) AndAlso (IsVisible(winProps.D3_FrameHeightFree) = True)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = (winProps.CF_IsAllPVCSill = True)
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB9_R82738(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    
    ''' <summary>
    ''' Lower-height price for the narrowest band: 4898 for 5 3/8" or 5 1/2", and 5069 for 7 1/4" or
    ''' 6 5/8".
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()>  _
    Private Sub GeneratePriceMods_PB9_R82737(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim _tmpPrice As Single = 0
            
            _tmpPrice += 4898
            Dim _orgPrice As Single = _tmpPrice
            
            winPMC.SetPriceModValue("Base Price", _tmpPrice)
            
            AddPricingHistory("Base Price", _tmpPrice, iUnit, -1, CType(-1,SubUnitTypes), -1, "=", 78432, _orgPrice, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            Dim _tmpPrice As Single = 0
            
            _tmpPrice += 5069
            Dim _orgPrice As Single = _tmpPrice
            
            winPMC.SetPriceModValue("Base Price", _tmpPrice)
            
            AddPricingHistory("Base Price", _tmpPrice, iUnit, -1, CType(-1,SubUnitTypes), -1, "=", 78434, _orgPrice, False)
        End If
    End Sub
    
    ''' <summary>
    ''' Upper-height price for the narrowest band: 9599 for 5 3/8" or 5 1/2", and 9734 for 7 1/4" or
    ''' 6 5/8". Example: width 80, height 82 and a "7 1/4"" answer pass through R77475, R77549 and
    ''' this method to set 9734, whatever the sill type.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()>  _
    Private Sub GeneratePriceMods_PB9_R82738(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim _tmpPrice As Single = 0
            
            _tmpPrice += 9599
            Dim _orgPrice As Single = _tmpPrice
            
            winPMC.SetPriceModValue("Base Price", _tmpPrice)
            
            AddPricingHistory("Base Price", _tmpPrice, iUnit, -1, CType(-1,SubUnitTypes), -1, "=", 78433, _orgPrice, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            Dim _tmpPrice As Single = 0
            
            _tmpPrice += 9734
            Dim _orgPrice As Single = _tmpPrice
            
            winPMC.SetPriceModValue("Base Price", _tmpPrice)
            
            AddPricingHistory("Base Price", _tmpPrice, iUnit, -1, CType(-1,SubUnitTypes), -1, "=", 78435, _orgPrice, False)
        End If
    End Sub
    
    ''' <summary>
    ''' Height rule for widths above 90.125 up to 106.625, with the same branch tests as R77549,
    ''' routing to R82739 and R82740.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()>  _
    Private Sub GeneratePriceMods_PB9_R77550(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bMatch As Boolean = (winProps.DV3_FrameHeightValue <= 81.188!) AndAlso (IsVisible(winProps.D3_FrameHeightFree) = True)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = (winProps.CF_IsAllPVCSill = False)
        End If
        If Not bMatch Then
            bMatch = (winProps.DV3_FrameHeightValue <= 81.5!) AndAlso (IsVisible(winProps.D3_FrameHeightFree) = True)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = (winProps.CF_IsAllPVCSill = True)
            End If
        End If
        ' Runs when the height is at or under the cutoff that applies to this sill type.
        If bMatch Then
            GeneratePriceMods_PB9_R82739(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        bMatch = (winProps.DV3_FrameHeightValue > 81.188!) AndAlso (IsVisible(winProps.D3_FrameHeightFree) = True)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = (winProps.CF_IsAllPVCSill = False)
        End If
        If Not bMatch Then
            bMatch = (winProps.DV3_FrameHeightValue > 81.5!) AndAlso (IsVisible(winProps.D3_FrameHeightFree) = True)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = (winProps.CF_IsAllPVCSill = True)
            End If
        End If
        ' Runs when the height is over the cutoff that applies to this sill type.
        If bMatch Then
            GeneratePriceMods_PB9_R82740(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    
    ''' <summary>
    ''' Lower-height price for the second width band: 5253 for 5 3/8" or 5 1/2", and 5446 for 7 1/4"
    ''' or 6 5/8".
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()>  _
    Private Sub GeneratePriceMods_PB9_R82739(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim _tmpPrice As Single = 0
            
            _tmpPrice += 5253
            Dim _orgPrice As Single = _tmpPrice
            
            winPMC.SetPriceModValue("Base Price", _tmpPrice)
            
            AddPricingHistory("Base Price", _tmpPrice, iUnit, -1, CType(-1,SubUnitTypes), -1, "=", 78440, _orgPrice, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            Dim _tmpPrice As Single = 0
            
            _tmpPrice += 5446
            Dim _orgPrice As Single = _tmpPrice
            
            winPMC.SetPriceModValue("Base Price", _tmpPrice)
            
            AddPricingHistory("Base Price", _tmpPrice, iUnit, -1, CType(-1,SubUnitTypes), -1, "=", 78442, _orgPrice, False)
        End If
    End Sub
    
    ''' <summary>
    ''' Upper-height price for the second width band: 8136 for 5 3/8" or 5 1/2", and 8330 for 7 1/4"
    ''' or 6 5/8". Example: width 100 and height 81.4 with an all-PVC sill stay in the lower branch
    ''' and get 5253 or 5446 instead. The same window with a sill that is not all PVC reaches this
    ''' leaf.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()>  _
    Private Sub GeneratePriceMods_PB9_R82740(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim _tmpPrice As Single = 0
            
            _tmpPrice += 8136
            Dim _orgPrice As Single = _tmpPrice
            
            winPMC.SetPriceModValue("Base Price", _tmpPrice)
            
            AddPricingHistory("Base Price", _tmpPrice, iUnit, -1, CType(-1,SubUnitTypes), -1, "=", 78441, _orgPrice, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            Dim _tmpPrice As Single = 0
            
            _tmpPrice += 8330
            Dim _orgPrice As Single = _tmpPrice
            
            winPMC.SetPriceModValue("Base Price", _tmpPrice)
            
            AddPricingHistory("Base Price", _tmpPrice, iUnit, -1, CType(-1,SubUnitTypes), -1, "=", 78443, _orgPrice, False)
        End If
    End Sub
End Class
