' Chooses a unit's base price by walking a tree of private Subs that test answers held in winProps
' and write the chosen figure into winPMC. Dispatch methods narrow the case step by step: first by
' operating-panel layout, then by frame width tier, then by frame height. A leaf method then picks
' one of two prices from the base jamb depth answer. Each leaf stores its result under the "Base
' Price" key and logs it through AddPricingHistory with the unit index. The all-PVC-sill custom
' condition is computed only when a height test first needs it, then reused from winProps while
' CFNotSet_IsAllPVCSill stays False.
Imports System
Imports System.Math
Imports ZALDETIA.ProductLibraryDT
Imports ZALDETIA.ProductLibraryDal
Imports System.Workflow.ComponentModel
Imports System.Workflow.ComponentModel.Compiler
Imports System.Workflow.Activities
Imports System.Windows.Forms
Imports System.ComponentModel.Design
Imports ZALDETIA.DataServiceClass
Imports System.Workflow.Runtime.Tracking
Imports System.Workflow.Activities.Rules
Imports ZALDETIA.FunctionTimer
Imports WeltaRia.PKLibrary.WindowModels

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Generated Price Modifier Script (Runs Once for Each Unit - Do not run this script manually)"

    ''' <summary>
    ''' Sets Base Price to 4574 for the 5 1/2 or 5 3/8 inch jamb depth answers and 4721 for 6 5/8 or
    ''' 7 1/4, the same pair R65485 sets, each logged with its own history number. Any other answer
    ''' leaves winPMC untouched.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R79429(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        ' fltResult only mirrors basePrice so the history entry can carry both the modifier value
        ' and the result.
        Dim fltResult As Single
        Dim basePrice As Single
        ' The answer literals end in an inch mark, written as a doubled quote inside the string,
        ' so the stored answer must match that exact text including the trailing mark.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            ' Resetting to zero before adding makes this an absolute assignment rather than an
            ' accumulation, so the value never depends on an earlier branch or call.
            basePrice = 0
            basePrice += 4574
            fltResult = basePrice
            winPMC.SetPriceModValue("Base Price", basePrice)
            ' basePrice and fltResult are equal here because the modifier is a single addition to
            ' zero, and the history entry records it with the "=" operator and the unit index
            ' iUnit.
            AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 79427, fltResult, False)
        End If
        ' This block tests a different set of literals from the one above, so at most one of the
        ' two blocks fires for a given answer.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            basePrice = 0
            basePrice += 4721
            fltResult = basePrice
            winPMC.SetPriceModValue("Base Price", basePrice)
            AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 65471, fltResult, False)
        End If
    End Sub
    ''' <summary>
    ''' Chooses between the short-frame leaf R65486 and the tall-frame leaf R65485 by frame height,
    ''' with a cutoff that depends on the sill: 81.1875 when IsAllPVCSill is false and 81.5 when it
    ''' is true. For example, a height of 81.3 reaches R65486 with an all-PVC sill but R65485
    ''' without one. If the height field is not visible, neither leaf runs and the custom condition
    ''' is never evaluated.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R65467(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        ' First short-tier test: a height at or below 81.1875 counts only when the sill is not all
        ' PVC.
        Dim blnCondition As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If blnCondition Then
            ' The custom condition is evaluated only after a height test has passed, and setting
            ' the flag to False makes every later check in these dispatchers reuse CF_IsAllPVCSill
            ' instead of calling CustomCondition again.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Inverted: True here means the height is within 81.1875 and the sill is not all PVC.
            blnCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' This fallback is reached when the height is above 81.1875, the field is hidden, or the
        ' sill is all PVC. It widens the short tier to 81.5, but only for an all-PVC sill.
        If Not blnCondition Then
            blnCondition = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If blnCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' A height of 81.5 with an all-PVC sill gives True and picks the short price; 81.6
                ' gives False here.
                blnCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If blnCondition Then
            GeneratePriceMods_PB7_R65486(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The tall tier mirrors the short tier with > in place of <=, so a visible height lands in
        ' exactly one tier: above 81.1875 without an all-PVC sill, or above 81.5 with one.
        blnCondition = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If blnCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            blnCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' Example: height 81.3 with an all-PVC sill fails the first test because the sill is PVC,
        ' and fails this one because 81.3 is not above 81.5, leaving blnCondition False.
        If Not blnCondition Then
            blnCondition = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If blnCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                blnCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If blnCondition Then
            GeneratePriceMods_PB7_R65485(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Short-tier leaf for the R65467 path: 3989 for the 5 1/2 or 5 3/8 inch jamb depth answers,
    ''' 4123 for 6 5/8 or 7 1/4, and nothing for any other answer.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R65486(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        Dim fltResult As Single
        Dim basePrice As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            basePrice = 0
            basePrice += 3989
            fltResult = basePrice
            winPMC.SetPriceModValue("Base Price", basePrice)
            AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 65474, fltResult, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            basePrice = 0
            basePrice += 4123
            fltResult = basePrice
            winPMC.SetPriceModValue("Base Price", basePrice)
            AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 65473, fltResult, False)
        End If
    End Sub
    ''' <summary>
    ''' Tall-tier leaf for the R65467 path: 4574 or 4721 by jamb depth, the same pair as R79429 but
    ''' logged with different history numbers.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R65485(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        Dim fltResult As Single
        Dim basePrice As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            basePrice = 0
            basePrice += 4574
            fltResult = basePrice
            winPMC.SetPriceModValue("Base Price", basePrice)
            AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 65484, fltResult, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            basePrice = 0
            basePrice += 4721
            fltResult = basePrice
            winPMC.SetPriceModValue("Base Price", basePrice)
            AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 65483, fltResult, False)
        End If
    End Sub
    ''' <summary>
    ''' Routes by operating-panel answer. The left, right and left-and-right layouts all go to the
    ''' width-tier dispatcher R65492, while both center-panel answers go to R65505. Each test also
    ''' requires the panel question to be visible, and the five literals are distinct, so at most
    ''' one call is made. An unmatched or hidden answer prices nothing here.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R65490(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        ' The match is an exact string comparison, so the literal text, including the
        ' parenthesised suffix, must equal the stored answer.
        If winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) Then
            GeneratePriceMods_PB7_R65492(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) Then
            GeneratePriceMods_PB7_R65492(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) Then
            GeneratePriceMods_PB7_R65492(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) Then
            GeneratePriceMods_PB7_R65505(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) Then
            GeneratePriceMods_PB7_R65505(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Sorts the frame width into four tiers, (0, 87.6875], (87.6875, 104.1875], (104.1875,
    ''' 123.6875] and (123.6875, 140], and calls the matching height dispatcher R65493, R65496,
    ''' R65499 or R65502. The tiers do not overlap, so at most one is called. A width of zero or
    ''' less, a width above 140, or a hidden width field calls none. For example, 104.1875 falls in
    ''' the second tier and 104.2 in the third.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R65492(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        ' The > 0 lower bound applies only to the first tier; each later tier takes its lower
        ' bound from the previous tier's upper edge.
        Dim blnCondition As Boolean = winProps.DV5_FrameWidthValue > 0 AndAlso IsVisible(winProps.D5_FrameWidthFree)
        ' Each tier is built in two steps, the second ANDed onto the first, so both bounds and
        ' visibility must hold.
        blnCondition = blnCondition AndAlso winProps.DV5_FrameWidthValue <= 87.6875 AndAlso IsVisible(winProps.D5_FrameWidthFree)
        If blnCondition Then
            GeneratePriceMods_PB7_R65493(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        blnCondition = winProps.DV5_FrameWidthValue <= 104.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree)
        blnCondition = blnCondition AndAlso winProps.DV5_FrameWidthValue > 87.6875 AndAlso IsVisible(winProps.D5_FrameWidthFree)
        If blnCondition Then
            GeneratePriceMods_PB7_R65496(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        blnCondition = winProps.DV5_FrameWidthValue <= 123.6875 AndAlso IsVisible(winProps.D5_FrameWidthFree)
        blnCondition = blnCondition AndAlso winProps.DV5_FrameWidthValue > 104.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree)
        If blnCondition Then
            GeneratePriceMods_PB7_R65499(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The last tier caps widths at 140; anything wider matches no tier and sets no base price
        ' through this path.
        blnCondition = winProps.DV5_FrameWidthValue > 123.6875 AndAlso IsVisible(winProps.D5_FrameWidthFree)
        blnCondition = blnCondition AndAlso winProps.DV5_FrameWidthValue <= 140 AndAlso IsVisible(winProps.D5_FrameWidthFree)
        If blnCondition Then
            GeneratePriceMods_PB7_R65502(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Height dispatcher for the narrowest width tier, applying the same sill-dependent cutoffs as
    ''' R65467: the short tier calls R79433 and the tall tier calls R79432. With a visible height
    ''' exactly one of the two runs; a hidden height runs neither and leaves the custom condition
    ''' unevaluated.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R65493(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        Dim blnCondition As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If blnCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' True here means the height is within 81.1875 and the sill is not all PVC; False
            ' sends control to the 81.5 fallback.
            blnCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' Example: height 81.4 with an all-PVC sill passes the first test on height but fails it
        ' on the sill, then passes this fallback, so the short price from R79433 applies.
        If Not blnCondition Then
            blnCondition = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If blnCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                blnCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If blnCondition Then
            GeneratePriceMods_PB7_R79433(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Tall tier for this width: above 81.1875 without an all-PVC sill, or above 81.5 with one,
        ' routing to R79432.
        blnCondition = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If blnCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            blnCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not blnCondition Then
            blnCondition = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If blnCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                blnCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If blnCondition Then
            GeneratePriceMods_PB7_R79432(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Short-tier leaf for widths up to 87.6875: 5206 for the 5 1/2 or 5 3/8 inch jamb depth
    ''' answers, 5341 for 6 5/8 or 7 1/4.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R79433(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        Dim fltResult As Single
        Dim basePrice As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            basePrice = 0
            basePrice += 5206
            fltResult = basePrice
            winPMC.SetPriceModValue("Base Price", basePrice)
            AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 65489, fltResult, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            basePrice = 0
            basePrice += 5341
            fltResult = basePrice
            winPMC.SetPriceModValue("Base Price", basePrice)
            AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 65488, fltResult, False)
        End If
    End Sub
    ''' <summary>
    ''' Tall-tier leaf for widths up to 87.6875: 6297 or 6431 by jamb depth. For example, a 6 5/8
    ''' inch answer resets basePrice to 0, adds 6431, and both stores and logs 6431.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R79432(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        Dim fltResult As Single
        Dim basePrice As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            basePrice = 0
            basePrice += 6297
            fltResult = basePrice
            winPMC.SetPriceModValue("Base Price", basePrice)
            AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 79431, fltResult, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            basePrice = 0
            basePrice += 6431
            fltResult = basePrice
            winPMC.SetPriceModValue("Base Price", basePrice)
            AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 79430, fltResult, False)
        End If
    End Sub
    ''' <summary>
    ''' Height dispatcher for widths above 87.6875 up to 104.1875, using the same cutoffs as R65467:
    ''' the short tier calls R79437 and the tall tier calls R79436.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R65496(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        ' CustomCondition is called in this method only if the flag has not already been computed
        ' for this winProps.
        Dim blnCondition As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If blnCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            blnCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not blnCondition Then
            blnCondition = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If blnCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                blnCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If blnCondition Then
            GeneratePriceMods_PB7_R79437(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        blnCondition = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If blnCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            blnCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not blnCondition Then
            blnCondition = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If blnCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                blnCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If blnCondition Then
            GeneratePriceMods_PB7_R79436(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    ''' <summary>
    ''' Short-tier leaf for the second width tier: 5481 or 5628 by jamb depth.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R79437(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        Dim fltResult As Single
        Dim basePrice As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            basePrice = 0
            basePrice += 5481
            fltResult = basePrice
            winPMC.SetPriceModValue("Base Price", basePrice)
            AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 65495, fltResult, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            basePrice = 0
            basePrice += 5628
            fltResult = basePrice
            winPMC.SetPriceModValue("Base Price", basePrice)
            AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 65494, fltResult, False)
        End If
    End Sub
    ''' <summary>
    ''' Tall-tier leaf for the second width tier: 6676 or 6823 by jamb depth. Unmatched answers
    ''' leave Base Price unset by this call.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R79436(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        Dim fltResult As Single
        Dim basePrice As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            basePrice = 0
            basePrice += 6676
            fltResult = basePrice
            winPMC.SetPriceModValue("Base Price", basePrice)
            AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 79435, fltResult, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            basePrice = 0
            basePrice += 6823
            fltResult = basePrice
            winPMC.SetPriceModValue("Base Price", basePrice)
            AddPricingHistory("Base Price", basePrice, iUnit, -1, -1, -1, "=", 79434, fltResult, False)
        End If
    End Sub
    ''' <summary>
    ''' Height dispatcher for widths above 104.1875 up to 123.6875, using the same sill-dependent
    ''' cutoffs: the short tier calls R79445 and the tall tier calls R79440.
    ''' </summary>
    <JitInPKCachingAttribute()>
    Private Sub GeneratePriceMods_PB7_R65499(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        Dim blnCondition As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If blnCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            blnCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not blnCondition Then
            blnCondition = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If blnCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                blnCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If blnCondition Then
            GeneratePriceMods_PB7_R79445(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' As in the other dispatchers, the tall-tier test reuses the cached sill flag, so
        ' CustomCondition runs at most once per call even though both tiers consult it.
        blnCondition = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If blnCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            blnCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not blnCondition Then
            blnCondition = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If blnCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                blnCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Reached only for a visible height above the sill-dependent cutoff, so at most one of
        ' R79445 and R79440 runs per call.
        If blnCondition Then
            GeneratePriceMods_PB7_R79440(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
#End Region

End Class
