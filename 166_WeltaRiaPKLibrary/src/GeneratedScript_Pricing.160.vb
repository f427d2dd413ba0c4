' Picks a window's Base Price by walking a tree of nested rule methods, each taking the same five
' arguments and passing them unchanged to the next level. GeneratePriceMods_PB7_R81949 branches on
' the operating-panel answer, R81959 on a frame width band, R81967 to R81969 on frame height
' against a limit set by the IsAllPVCSill condition, and the leaf methods on the base jamb depth
' answer. A matching leaf writes a fixed figure under the key "Base Price" in winPMC and passes it
' with a rule number to AddPricingHistory. IsAllPVCSill is computed only while
' winProps.CFNotSet_IsAllPVCSill is True, and that flag is cleared right after, so the result is
' cached on winProps and shared across methods. When no branch matches, this code makes no
' SetPriceModValue call.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Leaf rule that sets Base Price from the jamb depth answer alone: 14279 for 5 3/8" or 5 1/2",
    ''' and 14426 for 6 5/8" or 7 1/4". One answer string cannot equal both pairs, so at most one
    ''' block runs. Any other answer sets nothing here.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R82596(ByVal wsProps As WindowSetInfo_PB7, _
ByVal winProps As WindowInfo_PB7, _
ByVal gaProps As GrilleAppInfo_PB7, _
ByVal winPMC As PriceModContainer, _
ByVal iUnit As Integer)
        '---------------------------------------------------------------

        Dim fRuleBasePrice As Single
        ' Keeps the price as first computed so AddPricingHistory receives it beside
        ' fRuleBasePrice; nothing alters the price between the two, so both arguments carry the
        ' same number.
        Dim fOrigPriceModValue As Single

        '--- Sale: if Base Jamb Depth = 5 3/8" OR 5 1/2" then Base Price = 14279 

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            ' The test compares the whole answer text, including the trailing inch mark that the
            ' literal writes as a doubled quote, so 5 3/8 without the mark would not match.
            ' Resetting to zero before adding means the figure never builds on a value left by the
            ' other rule; the result is exactly 14279.
            fRuleBasePrice = 0.0!
            fRuleBasePrice += 14279.0!
            fOrigPriceModValue = fRuleBasePrice
            ' Writes under "Base Price", the same key every leaf in this class uses.
            winPMC.SetPriceModValue("Base Price", fRuleBasePrice)
            ' Passes "=" as the operator text and 82594 as the rule number. The rule number is not
            ' the R82596 in the method name, so history entries cannot be traced back by the
            ' method suffix.
            AddPricingHistory("Base Price", fRuleBasePrice, iUnit, -1.0!, SubUnitTypes.NotSpecified, -1.0!, "=", 82594, fOrigPriceModValue, False)
        End If

        '------

        '--- Sale: if Base Jamb Depth = 6 5/8" OR 7 1/4" then Base Price = 14426 

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            ' Same pattern for the deeper jamb depths. For example, an answer of 7 1/4" skips the
            ' block above and gives 0 + 14426 = 14426.
            fRuleBasePrice = 0.0!
            fRuleBasePrice += 14426.0!
            fOrigPriceModValue = fRuleBasePrice
            winPMC.SetPriceModValue("Base Price", fRuleBasePrice)
            ' The history for this case uses rule number 82593.
            AddPricingHistory("Base Price", fRuleBasePrice, iUnit, -1.0!, SubUnitTypes.NotSpecified, -1.0!, "=", 82593, fOrigPriceModValue, False)
        End If

        '------

        Exit Sub

        '---------------------------------------------------------------

    End Sub

    ''' <summary>
    ''' Leaf rule built like R82596 but with higher figures: 16224 for 5 3/8" or 5 1/2" jamb depth,
    ''' and 16371 for 6 5/8" or 7 1/4". No method in this class calls it.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R82598(ByVal wsProps As WindowSetInfo_PB7, _
ByVal winProps As WindowInfo_PB7, _
ByVal gaProps As GrilleAppInfo_PB7, _
ByVal winPMC As PriceModContainer, _
ByVal iUnit As Integer)
        '---------------------------------------------------------------

        Dim fRuleBasePrice As Single
        ' Both locals are reassigned inside each matching block before use. Their default zero is
        ' never passed on.
        Dim fOrigPriceModValue As Single

        '--- Sale: if Base Jamb Depth = 5 3/8" OR 5 1/2" then Base Price = 16224 

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            ' A 5 1/2" answer yields 0 + 16224 = 16224, and the second rule below then fails.
            fRuleBasePrice = 0.0!
            fRuleBasePrice += 16224.0!
            fOrigPriceModValue = fRuleBasePrice
            winPMC.SetPriceModValue("Base Price", fRuleBasePrice)
            ' The history for this case uses rule number 82589.
            AddPricingHistory("Base Price", fRuleBasePrice, iUnit, -1.0!, SubUnitTypes.NotSpecified, -1.0!, "=", 82589, fOrigPriceModValue, False)
        End If

        '------

        '--- Sale: if Base Jamb Depth = 6 5/8" OR 7 1/4" then Base Price = 16371 

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            ' The deeper jamb depths give 16371. The difference from the shallow case is 147, the
            ' same step as in R82596.
            fRuleBasePrice = 0.0!
            fRuleBasePrice += 16371.0!
            fOrigPriceModValue = fRuleBasePrice
            winPMC.SetPriceModValue("Base Price", fRuleBasePrice)
            ' The history for this case uses rule number 82588.
            AddPricingHistory("Base Price", fRuleBasePrice, iUnit, -1.0!, SubUnitTypes.NotSpecified, -1.0!, "=", 82588, fOrigPriceModValue, False)
        End If

        '------

        Exit Sub

        '---------------------------------------------------------------

    End Sub

    ''' <summary>
    ''' Entry of the tree shown here. It reads the operating-panel question and hands off to R81959
    ''' for the side-panel layouts and to R81960 for the centre-panel layouts. A hidden question or
    ''' any other answer calls neither method, and this method sets no price itself.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R81949(ByVal wsProps As WindowSetInfo_PB7, _
ByVal winProps As WindowInfo_PB7, _
ByVal gaProps As GrilleAppInfo_PB7, _
ByVal winPMC As PriceModContainer, _
ByVal iUnit As Integer)
        '---------------------------------------------------------------


        '--- Sale: if (UnitType_OperatingPanelExteriorView* = "Left & Right Operating Panels" OR UnitType_OperatingPanelExteriorView* = "Left Operating Panel (Exterior View 3LITE)" OR UnitType_OperatingPanelExteriorView* = "Right Operating Panel (Exterior View 3LITE)") and UnitType_OperatingPanelExteriorView* = Visible 

        If winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) OrElse _
            winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) OrElse _
            winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) Then
            ' VB's AndAlso binds tighter than OrElse, so each of the three answers is paired with
            ' its own visibility check. If the question is hidden, all three fail even when the
            ' stored answer text matches.
            GeneratePriceMods_PB7_R81959(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        '------

        '--- Sale: if (UnitType_OperatingPanelExteriorView* = "Center Panel Operating Left" OR UnitType_OperatingPanelExteriorView* = "Center Panel Operating Right") and UnitType_OperatingPanelExteriorView* = Visible 

        If winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) OrElse _
            winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) Then
            ' These answer texts differ from the three above, so for any one answer at most one of
            ' the two calls runs.
            GeneratePriceMods_PB7_R81960(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        '------

        Exit Sub

        '---------------------------------------------------------------

    End Sub

    ''' <summary>
    ''' Routes by frame width into four bands, each open below and closed above: (0, 86.125],
    ''' (86.125, 102.625], (102.625, 122.125] and (122.125, 138.5]. For example, 86.125 reaches only
    ''' R81967 and 86.2 only R81968. A width at or below zero, above 138.5, or in a hidden field
    ''' calls nothing. The bands do not overlap, so at most one call runs.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R81959(ByVal wsProps As WindowSetInfo_PB7, _
ByVal winProps As WindowInfo_PB7, _
ByVal gaProps As GrilleAppInfo_PB7, _
ByVal winPMC As PriceModContainer, _
ByVal iUnit As Integer)
        '---------------------------------------------------------------


        '--- Sale: if FrameWidthValue* <= 86.125 and FrameWidthValue* > 0 and FrameWidth* = Visible 

        If winProps.DV5_FrameWidthValue <= 86.125! AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue > 0.0! AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            ' Narrowest band. The > 0 test keeps a zero width from an unanswered field out of this
            ' band.
            GeneratePriceMods_PB7_R81967(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        '------

        '--- Sale: if FrameWidthValue* <= 102.625 and FrameWidthValue* > 86.125 and FrameWidth* = Visible 

        If winProps.DV5_FrameWidthValue <= 102.625! AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue > 86.125! AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            ' The lower bound is exclusive, so a width of exactly 86.125 stays in the previous
            ' band.
            GeneratePriceMods_PB7_R81968(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        '------

        '--- Sale: if FrameWidthValue* > 102.625 and FrameWidthValue* <= 122.125 and FrameWidth* = Visible 

        If winProps.DV5_FrameWidthValue > 102.625! AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 122.125! AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            ' Same width and visibility tests written in a different order. Under AndAlso the
            ' order changes only which test fails first.
            GeneratePriceMods_PB7_R81969(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        '------

        '--- Sale: if FrameWidthValue* <= 138.5 and FrameWidthValue* > 122.125 and FrameWidth* = Visible 

        If winProps.DV5_FrameWidthValue <= 138.5! AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue > 122.125! AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            ' Widest band handled here. Widths above 138.5 fall through and this method sets no
            ' price for them.
            GeneratePriceMods_PB7_R81970(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        '------

        Exit Sub

        '---------------------------------------------------------------

    End Sub

    ''' <summary>
    ''' Within the narrowest width band, this chooses a short-frame or a tall-frame leaf by frame
    ''' height. The dividing height is 81.1875 when IsAllPVCSill is false and 81.5 when it is true.
    ''' Each rule is an OR of two cases held in bRuleMatch, and the second case is tried only when
    ''' the first one fails.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R81967(ByVal wsProps As WindowSetInfo_PB7, _
ByVal winProps As WindowInfo_PB7, _
ByVal gaProps As GrilleAppInfo_PB7, _
ByVal winPMC As PriceModContainer, _
ByVal iUnit As Integer)
        '---------------------------------------------------------------

        Dim bRuleMatch As Boolean

        '--- Sale: if (FrameHeightValue* <= 81.1875 and FrameHeight* = Visible and not IsAllPVCSill) OR (FrameHeightValue* <= 81.5 and FrameHeight* = Visible and IsAllPVCSill) 

        bRuleMatch = winProps.DV24_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D24_FrameHeightFree)
        ' The sill condition is looked up only after a height test has passed, so a hidden height
        ' field never triggers CustomCondition.
        If bRuleMatch Then
            ' Lazy cache on winProps. The first check to get here evaluates IsAllPVCSill with
            ' winPMC and the price book ID, stores the result in CF_IsAllPVCSill and clears
            ' CFNotSet_IsAllPVCSill. Later checks in this and other methods then reuse the stored
            ' value on the same winProps.
            If winProps.CFNotSet_IsAllPVCSill Then : winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False : End If
            ' This case applies only to sills that are not all PVC. With a PVC sill it turns False
            ' and leaves the second case to decide.
            bRuleMatch = Not winProps.CF_IsAllPVCSill
        End If
        ' Second case of the OR. Worked example with a PVC sill and height 81.3: the first case
        ' fails because 81.3 > 81.1875, while here 81.3 <= 81.5 and the cached flag is True, so
        ' R82290 is called.
        If Not bRuleMatch Then
            bRuleMatch = winProps.DV24_FrameHeightValue <= 81.5! AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bRuleMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then : winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False : End If
                ' The cache was set above only if the first height test passed. This line sets it
                ' again when the first test failed and the looser 81.5 test passed.
                bRuleMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        ' For a sill that is not all PVC at height 81.3, this stays False: the first case fails on
        ' height and the second on the flag.
        If bRuleMatch Then
            GeneratePriceMods_PB7_R82290(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        '------

        '--- Sale: if (FrameHeightValue* > 81.1875 and FrameHeight* = Visible and not IsAllPVCSill) OR (FrameHeightValue* > 81.5 and FrameHeight* = Visible and IsAllPVCSill) 

        bRuleMatch = winProps.DV24_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D24_FrameHeightFree)
        ' Mirror of the first rule using > tests. For any visible height the two rules pick
        ' exactly one leaf. For example, a non-PVC height of 81.3 passes here because 81.3 >
        ' 81.1875.
        If bRuleMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then : winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False : End If
            bRuleMatch = Not winProps.CF_IsAllPVCSill
        End If
        ' A PVC sill at height 81.3 fails here as well, since 81.3 is not above 81.5, so only the
        ' short leaf runs for it.
        If Not bRuleMatch Then
            bRuleMatch = winProps.DV24_FrameHeightValue > 81.5! AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bRuleMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then : winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False : End If
                bRuleMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        ' At most one of R82290 and R82304 is reached from this method.
        If bRuleMatch Then
            GeneratePriceMods_PB7_R82304(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        '------

        Exit Sub

        '---------------------------------------------------------------

    End Sub

    ''' <summary>
    ''' Short-frame leaf for the narrowest width band, reached from R81967. It sets Base Price to
    ''' 9139 for 5 3/8" or 5 1/2" jamb depth and to 9273 for 6 5/8" or 7 1/4".
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R82290(ByVal wsProps As WindowSetInfo_PB7, _
ByVal winProps As WindowInfo_PB7, _
ByVal gaProps As GrilleAppInfo_PB7, _
ByVal winPMC As PriceModContainer, _
ByVal iUnit As Integer)
        '---------------------------------------------------------------

        Dim fRuleBasePrice As Single
        ' Set together with fRuleBasePrice in each block, and used only for the history call.
        Dim fOrigPriceModValue As Single

        '--- Sale: if Base Jamb Depth* = 5 3/8" OR 5 1/2" then Base Price = 9139 

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            ' A width of 80 and a non-PVC height of 80 with a 5 3/8" answer arrive here and get
            ' 9139.
            fRuleBasePrice = 0.0!
            fRuleBasePrice += 9139.0!
            fOrigPriceModValue = fRuleBasePrice
            winPMC.SetPriceModValue("Base Price", fRuleBasePrice)
            ' The history for this case uses rule number 81946.
            AddPricingHistory("Base Price", fRuleBasePrice, iUnit, -1.0!, SubUnitTypes.NotSpecified, -1.0!, "=", 81946, fOrigPriceModValue, False)
        End If

        '------

        '--- Sale: if Base Jamb Depth* = 6 5/8" OR 7 1/4" then Base Price = 9273 

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            ' The deeper jamb depths add 134 over the shallow figure.
            fRuleBasePrice = 0.0!
            fRuleBasePrice += 9273.0!
            fOrigPriceModValue = fRuleBasePrice
            winPMC.SetPriceModValue("Base Price", fRuleBasePrice)
            ' The history for this case uses rule number 82322, which is not sequential with the
            ' 81946 above.
            AddPricingHistory("Base Price", fRuleBasePrice, iUnit, -1.0!, SubUnitTypes.NotSpecified, -1.0!, "=", 82322, fOrigPriceModValue, False)
        End If

        '------

        Exit Sub

        '---------------------------------------------------------------

    End Sub

    ''' <summary>
    ''' Tall-frame leaf for the narrowest width band, reached from R81967 when the height is above
    ''' the sill-dependent limit. It sets 13598 for the shallow jamb depths and 13745 for the deep
    ''' ones.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R82304(ByVal wsProps As WindowSetInfo_PB7, _
ByVal winProps As WindowInfo_PB7, _
ByVal gaProps As GrilleAppInfo_PB7, _
ByVal winPMC As PriceModContainer, _
ByVal iUnit As Integer)
        '---------------------------------------------------------------

        Dim fRuleBasePrice As Single
        ' Same two locals as in the other leaves. Each block reassigns both before use.
        Dim fOrigPriceModValue As Single

        '--- Sale: if Base Jamb Depth* = 5 3/8" OR 5 1/2" then Base Price = 13598 

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            ' A width of 80 and a non-PVC height of 90 with a 5 1/2" answer give 13598.
            fRuleBasePrice = 0.0!
            fRuleBasePrice += 13598.0!
            fOrigPriceModValue = fRuleBasePrice
            winPMC.SetPriceModValue("Base Price", fRuleBasePrice)
            ' The history for this case uses rule number 82280.
            AddPricingHistory("Base Price", fRuleBasePrice, iUnit, -1.0!, SubUnitTypes.NotSpecified, -1.0!, "=", 82280, fOrigPriceModValue, False)
        End If

        '------

        '--- Sale: if Base Jamb Depth* = 6 5/8" OR 7 1/4" then Base Price = 13745 

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            ' The deeper jamb depths give 13745, which is 147 more.
            fRuleBasePrice = 0.0!
            fRuleBasePrice += 13745.0!
            fOrigPriceModValue = fRuleBasePrice
            winPMC.SetPriceModValue("Base Price", fRuleBasePrice)
            ' The history for this case uses rule number 82323.
            AddPricingHistory("Base Price", fRuleBasePrice, iUnit, -1.0!, SubUnitTypes.NotSpecified, -1.0!, "=", 82323, fOrigPriceModValue, False)
        End If

        '------

        Exit Sub

        '---------------------------------------------------------------

    End Sub

    ''' <summary>
    ''' Same height split as R81967, but for widths in (86.125, 102.625], feeding R82291 and R82305.
    ''' Worked boundary: at height exactly 81.5, a PVC sill takes the short leaf (81.5 &lt;= 81.5),
    ''' while a non-PVC sill takes the tall leaf (81.5 &gt; 81.1875).
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R81968(ByVal wsProps As WindowSetInfo_PB7, _
ByVal winProps As WindowInfo_PB7, _
ByVal gaProps As GrilleAppInfo_PB7, _
ByVal winPMC As PriceModContainer, _
ByVal iUnit As Integer)
        '---------------------------------------------------------------

        Dim bRuleMatch As Boolean

        '--- Sale: if (FrameHeightValue* <= 81.1875 and FrameHeight* = Visible and not IsAllPVCSill) OR (FrameHeightValue* <= 81.5 and FrameHeight* = Visible and IsAllPVCSill) 

        bRuleMatch = winProps.DV24_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D24_FrameHeightFree)
        ' Gate on the stricter non-PVC limit first; the flag lookup follows only when the height
        ' passes.
        If bRuleMatch Then
            ' Shares the cache with R81967 and R81969, since all of them read and write the same
            ' winProps fields.
            If winProps.CFNotSet_IsAllPVCSill Then : winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False : End If
            bRuleMatch = Not winProps.CF_IsAllPVCSill
        End If
        ' Reached when either the height exceeded 81.1875 or the sill is all PVC. The looser 81.5
        ' limit is tried here.
        If Not bRuleMatch Then
            bRuleMatch = winProps.DV24_FrameHeightValue <= 81.5! AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bRuleMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then : winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False : End If
                bRuleMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Calls the short-frame leaf for this width band.
        If bRuleMatch Then
            GeneratePriceMods_PB7_R82291(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        '------

        '--- Sale: if (FrameHeightValue* > 81.1875 and FrameHeight* = Visible and not IsAllPVCSill) OR (FrameHeightValue* > 81.5 and FrameHeight* = Visible and IsAllPVCSill) 

        bRuleMatch = winProps.DV24_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D24_FrameHeightFree)
        ' Tall-frame rule. It is the complement of the rule above for any visible height.
        If bRuleMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then : winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False : End If
            bRuleMatch = Not winProps.CF_IsAllPVCSill
        End If
        ' A PVC sill between 81.1875 and 81.5 fails both cases, because it already matched the
        ' short rule.
        If Not bRuleMatch Then
            bRuleMatch = winProps.DV24_FrameHeightValue > 81.5! AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bRuleMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then : winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False : End If
                bRuleMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Calls the tall-frame leaf for this width band.
        If bRuleMatch Then
            GeneratePriceMods_PB7_R82305(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        '------

        Exit Sub

        '---------------------------------------------------------------

    End Sub

    ''' <summary>
    ''' Short-frame leaf for widths in (86.125, 102.625], reached from R81968. It sets 9788 for the
    ''' shallow jamb depths and 9935 for the deep ones.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R82291(ByVal wsProps As WindowSetInfo_PB7, _
ByVal winProps As WindowInfo_PB7, _
ByVal gaProps As GrilleAppInfo_PB7, _
ByVal winPMC As PriceModContainer, _
ByVal iUnit As Integer)
        '---------------------------------------------------------------

        Dim fRuleBasePrice As Single
        ' Same two locals as in the other leaves. Each block reassigns both before use.
        Dim fOrigPriceModValue As Single

        '--- Sale: if Base Jamb Depth* = 5 3/8" OR 5 1/2" then Base Price = 9788 

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            ' A width of 90 and a height of 80 with a 5 1/2" answer give 9788.
            fRuleBasePrice = 0.0!
            fRuleBasePrice += 9788.0!
            fOrigPriceModValue = fRuleBasePrice
            winPMC.SetPriceModValue("Base Price", fRuleBasePrice)
            ' The history for this case uses rule number 81964.
            AddPricingHistory("Base Price", fRuleBasePrice, iUnit, -1.0!, SubUnitTypes.NotSpecified, -1.0!, "=", 81964, fOrigPriceModValue, False)
        End If

        '------

        '--- Sale: if Base Jamb Depth* = 6 5/8" OR 7 1/4" then Base Price = 9935 

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            ' The deep jamb depths give 9935, which is 147 more.
            fRuleBasePrice = 0.0!
            fRuleBasePrice += 9935.0!
            fOrigPriceModValue = fRuleBasePrice
            winPMC.SetPriceModValue("Base Price", fRuleBasePrice)
            ' The history for this case uses rule number 82324.
            AddPricingHistory("Base Price", fRuleBasePrice, iUnit, -1.0!, SubUnitTypes.NotSpecified, -1.0!, "=", 82324, fOrigPriceModValue, False)
        End If

        '------

        Exit Sub

        '---------------------------------------------------------------

    End Sub

    ''' <summary>
    ''' Tall-frame leaf for widths in (86.125, 102.625], reached from R81968. It sets 11356 for the
    ''' shallow jamb depths and 11503 for the deep ones.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R82305(ByVal wsProps As WindowSetInfo_PB7, _
ByVal winProps As WindowInfo_PB7, _
ByVal gaProps As GrilleAppInfo_PB7, _
ByVal winPMC As PriceModContainer, _
ByVal iUnit As Integer)
        '---------------------------------------------------------------

        Dim fRuleBasePrice As Single
        ' Same two locals as in the other leaves. Each block reassigns both before use.
        Dim fOrigPriceModValue As Single

        '--- Sale: if Base Jamb Depth* = 5 3/8" OR 5 1/2" then Base Price = 11356 

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            ' A width of 95 and a non-PVC height of 82 with a 5 3/8" answer give 11356.
            fRuleBasePrice = 0.0!
            fRuleBasePrice += 11356.0!
            fOrigPriceModValue = fRuleBasePrice
            winPMC.SetPriceModValue("Base Price", fRuleBasePrice)
            ' The history for this case uses rule number 82281.
            AddPricingHistory("Base Price", fRuleBasePrice, iUnit, -1.0!, SubUnitTypes.NotSpecified, -1.0!, "=", 82281, fOrigPriceModValue, False)
        End If

        '------

        '--- Sale: if Base Jamb Depth* = 6 5/8" OR 7 1/4" then Base Price = 11503 

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            ' The deep jamb depths give 11503.
            fRuleBasePrice = 0.0!
            fRuleBasePrice += 11503.0!
            fOrigPriceModValue = fRuleBasePrice
            winPMC.SetPriceModValue("Base Price", fRuleBasePrice)
            ' The history for this case uses rule number 82325.
            AddPricingHistory("Base Price", fRuleBasePrice, iUnit, -1.0!, SubUnitTypes.NotSpecified, -1.0!, "=", 82325, fOrigPriceModValue, False)
        End If

        '------

        Exit Sub

        '---------------------------------------------------------------

    End Sub

    ''' <summary>
    ''' Same height split for widths in (102.625, 122.125], feeding R82292 and R82306. If the height
    ''' field is hidden, all four height cases fail, neither leaf runs and IsAllPVCSill is not
    ''' evaluated by this method.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R81969(ByVal wsProps As WindowSetInfo_PB7, _
ByVal winProps As WindowInfo_PB7, _
ByVal gaProps As GrilleAppInfo_PB7, _
ByVal winPMC As PriceModContainer, _
ByVal iUnit As Integer)
        '---------------------------------------------------------------

        Dim bRuleMatch As Boolean

        '--- Sale: if (FrameHeightValue* <= 81.1875 and FrameHeight* = Visible and not IsAllPVCSill) OR (FrameHeightValue* <= 81.5 and FrameHeight* = Visible and IsAllPVCSill) 

        bRuleMatch = winProps.DV24_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D24_FrameHeightFree)
        ' The IsVisible check short-circuits, so a hidden height leaves bRuleMatch False without
        ' touching the cache.
        If bRuleMatch Then
            ' Same lazy evaluation as the other height methods. The cached value is reused if an
            ' earlier method already computed it.
            If winProps.CFNotSet_IsAllPVCSill Then : winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False : End If
            bRuleMatch = Not winProps.CF_IsAllPVCSill
        End If
        ' Retry with the PVC-sill limit.
        If Not bRuleMatch Then
            bRuleMatch = winProps.DV24_FrameHeightValue <= 81.5! AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bRuleMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then : winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False : End If
                bRuleMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Calls the short-frame leaf for this width band.
        If bRuleMatch Then
            GeneratePriceMods_PB7_R82292(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        '------

        '--- Sale: if (FrameHeightValue* > 81.1875 and FrameHeight* = Visible and not IsAllPVCSill) OR (FrameHeightValue* > 81.5 and FrameHeight* = Visible and IsAllPVCSill) 

        bRuleMatch = winProps.DV24_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D24_FrameHeightFree)
        ' Tall-frame rule using the same limits as above.
        If bRuleMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then : winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False : End If
            bRuleMatch = Not winProps.CF_IsAllPVCSill
        End If
        ' Retry with the PVC-sill limit for the tall case.
        If Not bRuleMatch Then
            bRuleMatch = winProps.DV24_FrameHeightValue > 81.5! AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bRuleMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then : winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID)) : winProps.CFNotSet_IsAllPVCSill = False : End If
                bRuleMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Calls the tall-frame leaf for this width band.
        If bRuleMatch Then
            GeneratePriceMods_PB7_R82306(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        '------

        Exit Sub

        '---------------------------------------------------------------

    End Sub

    ''' <summary>
    ''' Short-frame leaf for widths in (102.625, 122.125], reached from R81969. It sets 10898 for
    ''' the shallow jamb depths and 11045 for the deep ones.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R82292(ByVal wsProps As WindowSetInfo_PB7, _
ByVal winProps As WindowInfo_PB7, _
ByVal gaProps As GrilleAppInfo_PB7, _
ByVal winPMC As PriceModContainer, _
ByVal iUnit As Integer)
        '---------------------------------------------------------------

        Dim fRuleBasePrice As Single
        ' Same two locals as in the other leaves. Each block reassigns both before use.
        Dim fOrigPriceModValue As Single

        '--- Sale: if Base Jamb Depth* = 5 3/8" OR 5 1/2" then Base Price = 10898 

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            ' A width of 110 and a height of 80 with a 5 3/8" answer give 10898.
            fRuleBasePrice = 0.0!
            fRuleBasePrice += 10898.0!
            fOrigPriceModValue = fRuleBasePrice
            winPMC.SetPriceModValue("Base Price", fRuleBasePrice)
            ' The history for this case uses rule number 81965.
            AddPricingHistory("Base Price", fRuleBasePrice, iUnit, -1.0!, SubUnitTypes.NotSpecified, -1.0!, "=", 81965, fOrigPriceModValue, False)
        End If

        '------

        '--- Sale: if Base Jamb Depth* = 6 5/8" OR 7 1/4" then Base Price = 11045 

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            ' The deep jamb depths give 11045, which is 147 more.
            fRuleBasePrice = 0.0!
            fRuleBasePrice += 11045.0!
            fOrigPriceModValue = fRuleBasePrice
            winPMC.SetPriceModValue("Base Price", fRuleBasePrice)
            ' The history for this case uses rule number 82326.
            AddPricingHistory("Base Price", fRuleBasePrice, iUnit, -1.0!, SubUnitTypes.NotSpecified, -1.0!, "=", 82326, fOrigPriceModValue, False)
        End If

        '------

        Exit Sub

        '---------------------------------------------------------------

    End Sub

    ''' <summary>
    ''' Tall-frame leaf for widths in (102.625, 122.125], reached from R81969. It sets 16878 for the
    ''' shallow jamb depths and 17052 for the deep ones.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R82306(ByVal wsProps As WindowSetInfo_PB7, _
ByVal winProps As WindowInfo_PB7, _
ByVal gaProps As GrilleAppInfo_PB7, _
ByVal winPMC As PriceModContainer, _
ByVal iUnit As Integer)
        '---------------------------------------------------------------

        Dim fRuleBasePrice As Single
        ' Same two locals as in the other leaves. Each block reassigns both before use.
        Dim fOrigPriceModValue As Single

        '--- Sale: if Base Jamb Depth* = 5 3/8" OR 5 1/2" then Base Price = 16878 

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            ' A width of 120 and a PVC-sill height of 90 with a 5 1/2" answer give 16878.
            fRuleBasePrice = 0.0!
            fRuleBasePrice += 16878.0!
            fOrigPriceModValue = fRuleBasePrice
            winPMC.SetPriceModValue("Base Price", fRuleBasePrice)
            ' The history for this case uses rule number 82289.
            AddPricingHistory("Base Price", fRuleBasePrice, iUnit, -1.0!, SubUnitTypes.NotSpecified, -1.0!, "=", 82289, fOrigPriceModValue, False)
        End If

        '------

        '--- Sale: if Base Jamb Depth* = 6 5/8" OR 7 1/4" then Base Price = 17052 

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            ' The deep jamb depths give 17052, a step of 174 rather than the 147 used in most
            ' other leaves.
            fRuleBasePrice = 0.0!
            fRuleBasePrice += 17052.0!
            fOrigPriceModValue = fRuleBasePrice
            winPMC.SetPriceModValue("Base Price", fRuleBasePrice)
            ' The history for this case uses rule number 82327.
            AddPricingHistory("Base Price", fRuleBasePrice, iUnit, -1.0!, SubUnitTypes.NotSpecified, -1.0!, "=", 82327, fOrigPriceModValue, False)
        End If

        '------

        Exit Sub

        '---------------------------------------------------------------

    End Sub


End Class
