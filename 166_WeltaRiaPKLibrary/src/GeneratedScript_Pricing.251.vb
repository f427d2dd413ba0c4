Imports WeltaRia.PKLibrary.NonCS_Pricing
Imports WeltaRia.PKLibrary.GeneratedScript_Pricing


Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Price Book PB9"

    ''' <summary>
    ''' Sets the base price for one frame from its jamb depth. The two depth pairs exclude each
    ''' other, so at most one block runs. Any other answer leaves the base price untouched and
    ''' writes no history entry. The doubled quote in each literal stands for the inch mark, so the
    ''' stored answer must carry that mark to match.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R82679(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, _
                                             ByVal winPMC As GeneratedScript_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim fValue As Single
        Dim fPriceModValue As Single
        'Add Price Modifier for: Window
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse _
            winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            ' The value is reset before adding, so it never carries over from an earlier block or
            ' an earlier call.
            fPriceModValue = 0

            'Add Price Modifier for: Jamb Depth of 5 1/2 to 7 1/4 custom
            'AV 536-53
            fPriceModValue += 4040

            ' fValue is passed to the history separately from the modifier, and here the two are
            ' always equal.
            fValue = fPriceModValue
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            ' The history entry is written only after the container is updated, so the history
            ' records only values that have been applied.
            AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, SubUnitTypeNone, -1, "=", 78347, fValue, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
            winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fPriceModValue = 0

            'Add Price Modifier for: Jamb Depth of 5 1/2 to 7 1/4 custom
            'AV 536-53
            fPriceModValue += 4212

            fValue = fPriceModValue
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, SubUnitTypeNone, -1, "=", 78348, fValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Same shape as R82679, with different amounts for each depth pair.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R82680(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, _
                                             ByVal winPMC As GeneratedScript_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim fValue As Single
        Dim fPriceModValue As Single
        'Add Price Modifier for: Window
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse _
            winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            fPriceModValue = 0

            'Add Price Modifier for: Jamb Depth of 5 1/2 to 7 1/4 custom
            'AV 536-53
            fPriceModValue += 5667

            fValue = fPriceModValue
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, SubUnitTypeNone, -1, "=", 78349, fValue, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
            winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fPriceModValue = 0

            'Add Price Modifier for: Jamb Depth of 5 1/2 to 7 1/4 custom
            'AV 536-53
            fPriceModValue += 5838

            fValue = fPriceModValue
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, SubUnitTypeNone, -1, "=", 78350, fValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Entry point for the operating-panel layout. AndAlso binds tighter than OrElse, so each
    ''' layout answer counts only while the question is visible. A hidden question adds nothing,
    ''' even when an answer is stored.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77254(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, _
                                             ByVal winPMC As GeneratedScript_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'Add output setting for QuestionValue Unit Type to Operating Panels
        'Add input setting for QuestionValue Unit Type to Left & Right Operating Panels
        If winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) OrElse _
            winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) OrElse _
            winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) Then
            ' The three side-panel layouts share one price path, which then splits by frame width.
            GeneratePriceMods_PB9_R77335(wsProps, winProps, gaProps, winPMC, iUnit) 'Add Price Modifier for: Window
        End If

        'Add output setting for QuestionValue Unit Type to Operating Panels
        'Add input setting for QuestionValue Unit Type to Center Panel Operating Left
        If winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) OrElse _
            winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) Then
            ' Both center-panel layouts share a single price path.
            GeneratePriceMods_PB9_R77336(wsProps, winProps, gaProps, winPMC, iUnit) 'Add Price Modifier for: Window
        End If
    End Sub

    ''' <summary>
    ''' Each width band excludes its lower bound and includes its upper bound, so the bands touch
    ''' without overlapping and at most one runs. Example: a width of 104.1875 falls in the second
    ''' band and 104.19 in the third. A width of zero or less, a width over 140, or a hidden width
    ''' field sets no size modifier here.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77335(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, _
                                             ByVal winPMC As GeneratedScript_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'Add Price Modifier for: Window Sizes
        'Width Runs
        ' w>0  thru w<=87.6875
        ' w>87.6875  thru w<=104.1875
        ' w>104.1875  thru w<=123.6875
        ' w>123.6875  thru w<=140

        'Add input setting for Window.Width <= 87.6875
        If winProps.DV9_FrameWidthValue > 0F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso _
            winProps.DV9_FrameWidthValue <= 87.6875F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            GeneratePriceMods_PB9_R77521(wsProps, winProps, gaProps, winPMC, iUnit) 'Add Price Modifier for: Window Sizes
        End If

        'Add input setting for Window.Width <= 104.1875
        If winProps.DV9_FrameWidthValue > 87.6875F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso _
            winProps.DV9_FrameWidthValue <= 104.1875F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            GeneratePriceMods_PB9_R77522(wsProps, winProps, gaProps, winPMC, iUnit) 'Add Price Modifier for: Window Sizes
        End If

        'Add input setting for Window.Width <= 123.6875
        If winProps.DV9_FrameWidthValue <= 123.6875F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso _
            winProps.DV9_FrameWidthValue > 104.1875F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            GeneratePriceMods_PB9_R77523(wsProps, winProps, gaProps, winPMC, iUnit) 'Add Price Modifier for: Window Sizes
        End If

        'Add input setting for Window.Width <= 140
        If winProps.DV9_FrameWidthValue <= 140F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso _
            winProps.DV9_FrameWidthValue > 123.6875F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            GeneratePriceMods_PB9_R77524(wsProps, winProps, gaProps, winPMC, iUnit) 'Add Price Modifier for: Window Sizes
        End If

    End Sub

    ''' <summary>
    ''' Splits the narrowest width band by height. The cut is 81.188 for a frame without an all-PVC
    ''' sill and 81.5 for a frame with one. The second test is the exact complement of the first, so
    ''' while the height field is visible exactly one of R82681 and R82682 runs. Example: a height
    ''' of 81.25 goes to R82681 with an all-PVC sill and to R82682 without one.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77521(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, _
                                             ByVal winPMC As GeneratedScript_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim bCondition As Boolean
        'Add Price Modifier for: Window Sizes

        'Add input setting for Window.Height <= 81.1875
        bCondition = winProps.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            ' The sill result is cached on winProps. CustomCondition runs only the first time a
            ' height test passes, and every later check reuses the value while the flag stays
            ' cleared. The flag is cleared only after the value is stored, so if CustomCondition
            ' throws, the next check evaluates it again instead of reading an unset value.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' True only for a frame at or under 81.188 without an all-PVC sill.
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' Reached when the height is over 81.188 or the sill is all PVC. The 81.5 cut then admits
        ' only all-PVC sills, so a frame without one that lies between the two cuts falls through
        ' to the taller band below.
        If Not bCondition Then
            bCondition = winProps.DV3_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82681(wsProps, winProps, gaProps, winPMC, iUnit) 'Add Price Modifier for: Window
        End If

        'Add input setting for Window.Height > 81.1875
        bCondition = winProps.DV3_FrameHeightValue > 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            ' Because a non-PVC frame over 81.188 already passed at the test above, this branch
            ' only settles the all-PVC case.
            bCondition = winProps.DV3_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82682(wsProps, winProps, gaProps, winPMC, iUnit) 'Add Price Modifier for: Window
        End If

    End Sub

    ''' <summary>
    ''' Lower height band of the narrowest width band. It keeps the same jamb-depth split as R82679.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R82681(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, _
                                             ByVal winPMC As GeneratedScript_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim fValue As Single
        Dim fPriceModValue As Single
        'Add Price Modifier for: Window
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse _
            winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            ' Each block starts from zero, so only its own constant is applied.
            fPriceModValue = 0

            'Add Price Modifier for: Jamb Depth of 5 1/2 to 7 1/4 custom
            'AV 536-43
            fPriceModValue += 4341

            fValue = fPriceModValue
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, SubUnitTypeNone, -1, "=", 78044, fValue, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
            winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fPriceModValue = 0

            'Add Price Modifier for: Jamb Depth of 5 1/2 to 7 1/4 custom
            'AV 536-43
            fPriceModValue += 4513

            fValue = fPriceModValue
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, SubUnitTypeNone, -1, "=", 78046, fValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Taller height band of the narrowest width band. It keeps the same jamb-depth split.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R82682(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, _
                                             ByVal winPMC As GeneratedScript_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim fValue As Single
        Dim fPriceModValue As Single
        'Add Price Modifier for: Window
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse _
            winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            fPriceModValue = 0

            'Add Price Modifier for: Jamb Depth of 5 1/2 to 7 1/4 custom
            'AV 536-43
            fPriceModValue += 6490

            fValue = fPriceModValue
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, SubUnitTypeNone, -1, "=", 78045, fValue, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
            winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fPriceModValue = 0

            'Add Price Modifier for: Jamb Depth of 5 1/2 to 7 1/4 custom
            'AV 536-43
            fPriceModValue += 6662

            fValue = fPriceModValue
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, SubUnitTypeNone, -1, "=", 78047, fValue, False)
        End If
    End Sub

    ''' <summary>
    ''' The second width band uses the same sill-dependent height split as R77521, routing to
    ''' R82683 for the lower height band and to R82684 for the taller one.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77522(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, _
                                             ByVal winPMC As GeneratedScript_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim bCondition As Boolean
        'Add Price Modifier for: Window Sizes

        'Add input setting for Window.Height <= 81.1875
        bCondition = winProps.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV3_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        ' R82683 takes the lower height band and R82684 the taller one. Each sets the base price
        ' and writes its own history entry.
        If bCondition Then
            GeneratePriceMods_PB9_R82683(wsProps, winProps, gaProps, winPMC, iUnit) 'Add Price Modifier for: Window
        End If

        'Add input setting for Window.Height > 81.1875
        bCondition = winProps.DV3_FrameHeightValue > 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV3_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82684(wsProps, winProps, gaProps, winPMC, iUnit) 'Add Price Modifier for: Window
        End If

    End Sub

    ''' <summary>
    ''' AndAlso binds tighter than OrElse, so the height test applies separately to the 5 1/2"
    ''' answer and to the 5 3/8" answer. The 6 5/8" and 7 1/4" block has no height test of its own.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R82683(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, _
                                             ByVal winPMC As GeneratedScript_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim fValue As Single
        Dim fPriceModValue As Single
        'Add Price Modifier for: Window
        If winProps.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso _
            winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse _
            winProps.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso _
            winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            ' Starts from zero, so the amount below stands alone for this depth pair.
            fPriceModValue = 0

            'Add Price Modifier for: Jamb Depth of 5 1/2 to 7 1/4 custom
            'AV 536-66
            fPriceModValue += 4650

            fValue = fPriceModValue
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, SubUnitTypeNone, -1, "=", 78355, fValue, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
            winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fPriceModValue = 0

            'Add Price Modifier for: Jamb Depth of 5 1/2 to 7 1/4 custom
            'AV 536-66
            fPriceModValue += 4844

            fValue = fPriceModValue
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, SubUnitTypeNone, -1, "=", 78357, fValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Taller height band of the second width band. It keeps the same jamb-depth split.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R82684(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, _
                                             ByVal winPMC As GeneratedScript_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim fValue As Single
        Dim fPriceModValue As Single
        'Add Price Modifier for: Window
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse _
            winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            fPriceModValue = 0

            'Add Price Modifier for: Jamb Depth of 5 1/2 to 7 1/4 custom
            'AV 536-66
            fPriceModValue += 7237

            fValue = fPriceModValue
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, SubUnitTypeNone, -1, "=", 78356, fValue, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
            winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fPriceModValue = 0

            'Add Price Modifier for: Jamb Depth of 5 1/2 to 7 1/4 custom
            'AV 536-66
            fPriceModValue += 7431

            fValue = fPriceModValue
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, SubUnitTypeNone, -1, "=", 78358, fValue, False)
        End If
    End Sub

    ''' <summary>
    ''' The third width band uses the same split as R77521, routing to R82685 for the lower height
    ''' band and to R82686 for the taller one. Both calls can never run for the same frame.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77523(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, _
                                             ByVal winPMC As GeneratedScript_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim bCondition As Boolean
        'Add Price Modifier for: Window Sizes

        'Add input setting for Window.Height <= 81.1875
        bCondition = winProps.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV3_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82685(wsProps, winProps, gaProps, winPMC, iUnit) 'Add Price Modifier for: Window
        End If

        'Add input setting for Window.Height > 81.1875
        bCondition = winProps.DV3_FrameHeightValue > 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV3_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82686(wsProps, winProps, gaProps, winPMC, iUnit) 'Add Price Modifier for: Window
        End If

    End Sub

    ''' <summary>
    ''' Lower height band of the third width band. It keeps the same jamb-depth split.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R82685(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, _
                                             ByVal winPMC As GeneratedScript_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim fValue As Single
        Dim fPriceModValue As Single
        'Add Price Modifier for: Window
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse _
            winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            fPriceModValue = 0

            'Add Price Modifier for: Jamb Depth of 5 1/2 to 7 1/4 custom
            'AC 536-90
            fPriceModValue += 5348

            fValue = fPriceModValue
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, SubUnitTypeNone, -1, "=", 78367, fValue, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
            winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fPriceModValue = 0

            'Add Price Modifier for: Jamb Depth of 5 1/2 to 7 1/4 custom
            'AC 536-90
            fPriceModValue += 5542

            fValue = fPriceModValue
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, SubUnitTypeNone, -1, "=", 78369, fValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Taller height band of the third width band. It keeps the same jamb-depth split.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R82686(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, _
                                             ByVal winPMC As GeneratedScript_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim fValue As Single
        Dim fPriceModValue As Single
        'Add Price Modifier for: Window
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse _
            winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            fPriceModValue = 0

            'Add Price Modifier for: Jamb Depth of 5 1/2 to 7 1/4 custom
            'AC 536-90
            fPriceModValue += 8389

            fValue = fPriceModValue
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, SubUnitTypeNone, -1, "=", 78368, fValue, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
            winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fPriceModValue = 0

            'Add Price Modifier for: Jamb Depth of 5 1/2 to 7 1/4 custom
            'AC 536-90
            fPriceModValue += 8582

            fValue = fPriceModValue
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, SubUnitTypeNone, -1, "=", 78370, fValue, False)
        End If
    End Sub

#End Region

End Class
