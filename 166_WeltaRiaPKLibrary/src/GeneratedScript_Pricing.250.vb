' Computes price modifiers for hung windows by walking a tree of private Subs, each of which tests
' the window's answers and then either calls a deeper Sub or writes an amount into the
' PriceModContainer. Control enters at GeneratePriceMods_PB9_R77139, which dispatches on product
' type. GeneratePriceMods_PB9_R77253 then picks a frame width band, the width band Subs pick a
' height band adjusted by whether the sill is all PVC, and the leaf Subs set a fixed Base Price by
' jamb depth. Each write is a SetPriceModValue call followed by AddPricingHistory with the same
' key and amount. The sill test result is cached on winProps, so every height Sub here shares one
' evaluation for as long as CFNotSet_IsAllPVCSill stays False.
Option Strict Off
Option Explicit On

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Prices one window unit. It runs the sub-pricers whose product type matches, then adds a
    ''' V-Groove glass charge looked up by the unit's width. The first test reads iBasePType while
    ''' the others read iPType, so one unit can enter more than one branch if both fields match.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77139(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' fTmp carries the amount being built, and fTmpForHistory is a separate copy passed to
        ' AddPricingHistory alongside it.
        Dim fTmp As Single
        Dim fTmpForHistory As Single

        ' This branch leads into the width and height banded Base Price Subs further down in this
        ' class.
        If winProps.iBasePType = ProductTypes.Window_HungDoubleBase Then
            GeneratePriceMods_PB9_R77253(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.iPType = ProductTypes.Window_HungDouble Then
            GeneratePriceMods_PB9_R77254(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.iPType = ProductTypes.Window_HungTriple Then
            GeneratePriceMods_PB9_R77255(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' The charge applies only when the glass answer equals this exact string; any other answer
        ' adds nothing. The three blocks use different lookup table names but the same price mod
        ' key, and iPType holds one value, so at most one of them writes "V-Groove Glass".
        If winProps.iPType = ProductTypes.Window_HungDoubleBase AndAlso winProps.QV2_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon" Then
            ' The containing unit's width is the lookup input. A unit 36 wide passes 36, and fTmp
            ' is then replaced by whatever the table returns for 36.
            fTmp = winPMC.ContainingUnit.Width
            ' LookupPricingDim is reached by casting Me to VSAPKLibrary, so the runtime object
            ' must be of that type or DirectCast throws InvalidCastException.
            fTmp = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider Renaissance Glass Option V-Groove dbl", "0", fTmp, 0, 0, m_iPriceBookID)
            fTmpForHistory = fTmp
            ' The looked-up amount is stored under "V-Groove Glass". The history entry repeats
            ' that key and amount, with "=" and NoSubUnitType passed as fixed arguments.
            winPMC.SetPriceModValue("V-Groove Glass", fTmp)
            AddPricingHistory("V-Groove Glass", fTmp, iUnit, -1, SubUnitTypes.NoSubUnitType, -1, "=", 78039, fTmpForHistory, False)
        End If

        If winProps.iPType = ProductTypes.Window_HungDouble AndAlso winProps.QV2_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon" Then
            fTmp = winPMC.ContainingUnit.Width
            ' Same steps as the block above; only the table name and the numeric argument to
            ' AddPricingHistory differ.
            fTmp = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider Renaissance Glass Option V-Groove Tripl", "0", fTmp, 0, 0, m_iPriceBookID)
            fTmpForHistory = fTmp
            winPMC.SetPriceModValue("V-Groove Glass", fTmp)
            AddPricingHistory("V-Groove Glass", fTmp, iUnit, -1, SubUnitTypes.NoSubUnitType, -1, "=", 78040, fTmpForHistory, False)
        End If

        If winProps.iPType = ProductTypes.Window_HungTriple AndAlso winProps.QV2_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon" Then
            fTmp = winPMC.ContainingUnit.Width
            ' Last of the three glass blocks, reached only for Window_HungTriple.
            fTmp = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider Renaissance Glass Option V-Groove Quad", "0", fTmp, 0, 0, m_iPriceBookID)
            fTmpForHistory = fTmp
            winPMC.SetPriceModValue("V-Groove Glass", fTmp)
            AddPricingHistory("V-Groove Glass", fTmp, iUnit, -1, SubUnitTypes.NoSubUnitType, -1, "=", 78041, fTmpForHistory, False)
        End If

    End Sub

    ''' <summary>
    ''' Selects a Base Price sub-pricer by frame width band: up to 59.375, above 59.375 to 70.375,
    ''' above 70.375 to 83.375, and above 83.375 to 94.25. Each band's upper bound is inclusive and
    ''' the next band's lower bound is strict, so exactly one band runs for a visible width in (0,
    ''' 94.25]. For example, 70.375 falls in the second band and 70.4 in the third.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77253(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' The lower bound of > 0 keeps a zero or negative width from being priced as the smallest
        ' band.
        If winProps.DV9_FrameWidthValue <= 59.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 0.0F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            GeneratePriceMods_PB9_R77331(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.DV9_FrameWidthValue > 59.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 70.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            GeneratePriceMods_PB9_R77332(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.DV9_FrameWidthValue > 70.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 83.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            GeneratePriceMods_PB9_R77333(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Widths above 94.25 match no band, so this path leaves Base Price unset for them.
        If winProps.DV9_FrameWidthValue > 83.375F AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 94.25F AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            GeneratePriceMods_PB9_R77334(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Chooses between two height bands for widths up to 59.375. The height cutoff depends on the
    ''' sill: 81.188 when the sill is not all PVC and 81.5 when it is. Each band is tested as two
    ''' alternatives, non-PVC first and PVC second, and the cutoffs make the two bands exclusive for
    ''' any visible height.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77331(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bMatch As Boolean

        ' First alternative for the lower band is a height of at most 81.188 with a non-PVC sill.
        ' For example, a height of 81.0 with a non-PVC sill leaves bMatch True and selects the
        ' lower band.
        bMatch = winProps.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bMatch Then
            ' The sill condition is computed lazily. CustomCondition runs only while the not-set
            ' flag is True, and clearing that flag makes every later test in this Sub and in the
            ' sibling Subs reuse CF_IsAllPVCSill instead of calling again.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' bMatch is negated here because this alternative is for sills that are not all PVC.
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        ' The second alternative for the lower band is a height of at most 81.5 with an all PVC
        ' sill. A height of 81.3 fails the first test because it is above 81.188, but it passes
        ' here when the sill is all PVC; with a non-PVC sill it goes to the upper band instead.
        If Not bMatch Then
            bMatch = winProps.DV3_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        ' If the height field is hidden, both alternatives leave bMatch False, so no Base Price is
        ' set and CustomCondition is never called.
        If bMatch Then
            GeneratePriceMods_PB9_R82673(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' The upper band mirrors the lower one: above 81.188 for non-PVC sills and above 81.5 for
        ' all PVC sills. For an all PVC sill at 81.3, the first test fails on the sill and the
        ' second fails because 81.3 is not above 81.5, so only the lower band fires.
        bMatch = winProps.DV3_FrameHeightValue > 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        ' This is reached both when the height is at most 81.188 and when the sill is all PVC. The
        ' cached sill value from the earlier tests is reused here.
        If Not bMatch Then
            bMatch = winProps.DV3_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        ' The upper height band for this width sets the larger pair of Base Price amounts.
        If bMatch Then
            GeneratePriceMods_PB9_R82676(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Sets the fixed Base Price for the lowest width band and lower height band by jamb depth:
    ''' 2933 for 5 1/2 or 5 3/8, and 3067 for 6 5/8 or 7 1/4. Any other jamb depth answer matches
    ''' neither test and sets nothing.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82673(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fTmp As Single
        Dim fTmpForHistory As Single


        ' Answers are compared as exact strings, including the trailing inch mark written as a
        ' doubled quote, so an answer without that mark would not match.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            ' fTmp restarts at 0, so the amount passed on is exactly 2933 whatever fTmp held
            ' before.
            fTmp = 0
            fTmp = fTmp + 2933
            fTmpForHistory = fTmp
            ' Both branches write the same key, but the two answer groups do not overlap, so each
            ' call makes at most one write.
            winPMC.SetPriceModValue("Base Price", fTmp)
            AddPricingHistory("Base Price", fTmp, iUnit, -1, SubUnitTypes.NoSubUnitType, -1, "=", 78026, fTmpForHistory, False)
        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fTmp = 0
            fTmp = fTmp + 3067
            fTmpForHistory = fTmp
            winPMC.SetPriceModValue("Base Price", fTmp)
            AddPricingHistory("Base Price", fTmp, iUnit, -1, SubUnitTypes.NoSubUnitType, -1, "=", 78027, fTmpForHistory, False)
        End If

    End Sub


    ''' <summary>
    ''' Upper height band for the lowest width band: 3935 for the shallower jamb depths and 4106 for
    ''' the deeper ones.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82676(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fTmp As Single
        Dim fTmpForHistory As Single


        ' Same jamb depth grouping as the lower band Sub; only the amounts and the history number
        ' differ.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            fTmp = 0
            fTmp = fTmp + 3935
            fTmpForHistory = fTmp
            winPMC.SetPriceModValue("Base Price", fTmp)
            AddPricingHistory("Base Price", fTmp, iUnit, -1, SubUnitTypes.NoSubUnitType, -1, "=", 78028, fTmpForHistory, False)
        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fTmp = 0
            fTmp = fTmp + 4106
            fTmpForHistory = fTmp
            winPMC.SetPriceModValue("Base Price", fTmp)
            AddPricingHistory("Base Price", fTmp, iUnit, -1, SubUnitTypes.NoSubUnitType, -1, "=", 78029, fTmpForHistory, False)
        End If

    End Sub


    ''' <summary>
    ''' Second width band, above 59.375 to 70.375. It uses the same height and sill logic as the
    ''' first band but routes to its own pair of Base Price Subs.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77332(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bMatch As Boolean

        ' The cutoffs match the first band: 81.188 for non-PVC sills and 81.5 for all PVC sills.
        bMatch = winProps.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = winProps.DV3_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB9_R82674(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Upper height alternative for the second width band; it shares the cached sill result
        ' computed above.
        bMatch = winProps.DV3_FrameHeightValue > 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = winProps.DV3_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB9_R82677(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Base Price for widths above 59.375 to 70.375 in the lower height band: 3124 or 3271, by jamb
    ''' depth group.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82674(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fTmp As Single
        Dim fTmpForHistory As Single


        ' If the jamb depth answer is empty or unrecognized, neither block runs and no Base Price
        ' comes from this Sub.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            fTmp = 0
            fTmp = fTmp + 3124
            fTmpForHistory = fTmp
            winPMC.SetPriceModValue("Base Price", fTmp)
            AddPricingHistory("Base Price", fTmp, iUnit, -1, SubUnitTypes.NoSubUnitType, -1, "=", 78031, fTmpForHistory, False)
        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fTmp = 0
            fTmp = fTmp + 3271
            fTmpForHistory = fTmp
            winPMC.SetPriceModValue("Base Price", fTmp)
            AddPricingHistory("Base Price", fTmp, iUnit, -1, SubUnitTypes.NoSubUnitType, -1, "=", 78032, fTmpForHistory, False)
        End If

    End Sub


    ''' <summary>
    ''' Upper height band for the second width band: 4371 or 4542, by jamb depth group.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82677(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fTmp As Single
        Dim fTmpForHistory As Single


        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            fTmp = 0
            fTmp = fTmp + 4371
            fTmpForHistory = fTmp
            winPMC.SetPriceModValue("Base Price", fTmp)
            AddPricingHistory("Base Price", fTmp, iUnit, -1, SubUnitTypes.NoSubUnitType, -1, "=", 78033, fTmpForHistory, False)
        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fTmp = 0
            fTmp = fTmp + 4542
            fTmpForHistory = fTmp
            winPMC.SetPriceModValue("Base Price", fTmp)
            AddPricingHistory("Base Price", fTmp, iUnit, -1, SubUnitTypes.NoSubUnitType, -1, "=", 78034, fTmpForHistory, False)
        End If

    End Sub

    ''' <summary>
    ''' Third width band, above 70.375 to 83.375, using the same sill-dependent height split.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77333(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bMatch As Boolean

        bMatch = winProps.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = winProps.DV3_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB9_R82675(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' A window 75 wide and 82 high with a non-PVC sill reaches this test. It fails both lower
        ' band alternatives because 82 exceeds 81.5, and it matches here.
        bMatch = winProps.DV3_FrameHeightValue > 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = winProps.DV3_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB9_R82678(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Base Price for the third width band in the lower height band: 3707 or 3878.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82675(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fTmp As Single
        Dim fTmpForHistory As Single


        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            fTmp = 0
            fTmp = fTmp + 3707
            fTmpForHistory = fTmp
            winPMC.SetPriceModValue("Base Price", fTmp)
            AddPricingHistory("Base Price", fTmp, iUnit, -1, SubUnitTypes.NoSubUnitType, -1, "=", 78035, fTmpForHistory, False)
        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fTmp = 0
            fTmp = fTmp + 3878
            fTmpForHistory = fTmp
            winPMC.SetPriceModValue("Base Price", fTmp)
            AddPricingHistory("Base Price", fTmp, iUnit, -1, SubUnitTypes.NoSubUnitType, -1, "=", 78036, fTmpForHistory, False)
        End If

    End Sub


    ''' <summary>
    ''' Base Price for the third width band in the upper height band: 5214 or 5385. For example, a
    ''' window 75 wide and 82 high with a non-PVC sill and a 7 1/4 jamb lands here and sets 5385.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82678(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fTmp As Single
        Dim fTmpForHistory As Single


        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            fTmp = 0
            fTmp = fTmp + 5214
            fTmpForHistory = fTmp
            winPMC.SetPriceModValue("Base Price", fTmp)
            AddPricingHistory("Base Price", fTmp, iUnit, -1, SubUnitTypes.NoSubUnitType, -1, "=", 78037, fTmpForHistory, False)
        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fTmp = 0
            fTmp = fTmp + 5385
            fTmpForHistory = fTmp
            winPMC.SetPriceModValue("Base Price", fTmp)
            AddPricingHistory("Base Price", fTmp, iUnit, -1, SubUnitTypes.NoSubUnitType, -1, "=", 78038, fTmpForHistory, False)
        End If

    End Sub


    ''' <summary>
    ''' Fourth width band, above 83.375 to 94.25, with the same height and sill tests as the other
    ''' bands.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77334(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bMatch As Boolean

        bMatch = winProps.DV3_FrameHeightValue <= 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = winProps.DV3_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB9_R82679(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Upper height alternative for the fourth width band. As in the other bands, a hidden
        ' height field sends the window to neither band.
        bMatch = winProps.DV3_FrameHeightValue > 81.188F AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = winProps.DV3_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB9_R82680(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

End Class
