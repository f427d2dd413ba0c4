' Sets and adjusts per-window price modifiers in a PriceModContainer, based on the configuration
' answers held in a WindowInfo_PB9. Two dispatchers send each visible glazing-method answer to one
' of three leaf methods, and each leaf assigns "Base Price" outright from a fixed amount chosen by
' whether frame height is above 81. The two multiplier methods read the stored base price and
' scale it by 0.6 or 0.65 for one-side glazing, so they only give a meaningful result after a base
' price has been assigned. The last method branches on product type and builds width-based glass
' surcharges, where exterior-panel answers assign a value and interior-panel answers add to it.
' Every change is paired with an AddPricingHistory entry that records the operator, a rule id and
' the amount or factor applied.
Partial Public Class GeneratedScript_Pricing
 Inherits NonCS_Pricing


    ''' <summary>
    ''' Routes on the glazing-method answer: single glass on both sides, the five one-side or mixed
    ''' answers, and thermo on both sides each go to their own leaf. The answers are distinct
    ''' strings, so at most one leaf runs. Any other answer, or a hidden glazing question, sets no
    ''' base price here. The comparison is exact and case-sensitive, so an answer that differs only
    ''' in spacing or case matches nothing.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77839(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As  _
            WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If (winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
            GeneratePriceMods_PB9_R77841(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Every arm repeats the same visibility check, so the whole condition means: the question
        ' is visible and the answer is one of these five strings.
        If (winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse _
                (winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse _
                (winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse _
                (winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse _
                (winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
            GeneratePriceMods_PB9_R77842(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
            GeneratePriceMods_PB9_R77843(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Assigns a fixed Base Price for single glass on both sides, split on frame height. The two
    ''' conditions are complementary around 81, so with the height field visible exactly one branch
    ''' runs: a height of 81 gives 6272 and 81.5 gives 10976. With the height field hidden neither
    ''' branch runs, and any earlier Base Price is left untouched.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77841(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As  _
            WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If (winProps.DV3_FrameHeightValue > 81.0!) AndAlso (IsVisible(winProps.D3_FrameHeightFree)) Then
            ' dValue starts at 0 and only gains the constant, so the stored value equals the
            ' constant, and dHistoricValue carries that same amount into the history entry.
            Dim dValue As System.Single = 0.0!
            Dim dHistoricValue As System.Single
            dValue += CSng(10976.0)
            dHistoricValue = dValue
            ' SetPriceModValue replaces any base price already set on this container, which is why
            ' the history entry uses the "=" operator.
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, -1, SubUnitTypes.UNSPECIFIED, -1, "=", 78940, dHistoricValue, False)
        End If
        ' This compares with the integer 81 while the branch above uses 81.0!. Both widen to the
        ' same threshold, so a height of exactly 81 lands here.
        If (winProps.DV3_FrameHeightValue <= 81) AndAlso (IsVisible(winProps.D3_FrameHeightFree)) Then
            Dim dValue As System.Single = 0.0!
            Dim dHistoricValue As System.Single
            dValue += CSng(6272.0)
            dHistoricValue = dValue
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, -1, SubUnitTypes.UNSPECIFIED, -1, "=", 78941, dHistoricValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Same height split as R77841, for the five one-side or mixed glazing answers: 12032 above 81
    ''' and 6875 at or below, each with its own rule id.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77842(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As  _
            WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If (winProps.DV3_FrameHeightValue > 81.0!) AndAlso (IsVisible(winProps.D3_FrameHeightFree)) Then
            Dim dValue As System.Single = 0.0!
            Dim dHistoricValue As System.Single
            dValue += CSng(12032.0)
            dHistoricValue = dValue
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, -1, SubUnitTypes.UNSPECIFIED, -1, "=", 78944, dHistoricValue, False)
        End If
        If (winProps.DV3_FrameHeightValue <= 81) AndAlso (IsVisible(winProps.D3_FrameHeightFree)) Then
            Dim dValue As System.Single = 0.0!
            Dim dHistoricValue As System.Single
            dValue += CSng(6875.0)
            dHistoricValue = dValue
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, -1, SubUnitTypes.UNSPECIFIED, -1, "=", 78945, dHistoricValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Thermo glass on both sides: 13318 above 81 and 7610 at or below. The rule ids 78942 and
    ''' 78943 sit between those of R77841 and R77842, so the ids do not follow method order.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77843(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As  _
            WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If (winProps.DV3_FrameHeightValue > 81.0!) AndAlso (IsVisible(winProps.D3_FrameHeightFree)) Then
            Dim dValue As System.Single = 0.0!
            Dim dHistoricValue As System.Single
            dValue += CSng(13318.0)
            dHistoricValue = dValue
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, -1, SubUnitTypes.UNSPECIFIED, -1, "=", 78942, dHistoricValue, False)
        End If
        If (winProps.DV3_FrameHeightValue <= 81) AndAlso (IsVisible(winProps.D3_FrameHeightFree)) Then
            Dim dValue As System.Single = 0.0!
            Dim dHistoricValue As System.Single
            dValue += CSng(7610.0)
            dHistoricValue = dValue
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, -1, SubUnitTypes.UNSPECIFIED, -1, "=", 78943, dHistoricValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Mirrors R77839 but routes to R77844, R77845 and R77846. The two Interior Set Only answers
    ''' are listed in swapped order, which has no effect because the arms are joined by OrElse.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77840(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As  _
            WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If (winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
            GeneratePriceMods_PB9_R77844(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse _
                (winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse _
                (winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse _
                (winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse _
                (winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
            GeneratePriceMods_PB9_R77845(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
            GeneratePriceMods_PB9_R77846(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Height split for single glass on both sides: 11473 above 81 and 6556 at or below. The value
    ''' is assigned, not added, exactly as in R77841.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77844(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As  _
            WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If (winProps.DV3_FrameHeightValue > 81.0!) AndAlso (IsVisible(winProps.D3_FrameHeightFree)) Then
            Dim dValue As System.Single = 0.0!
            Dim dHistoricValue As System.Single
            dValue += CSng(11473.0)
            dHistoricValue = dValue
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, -1, SubUnitTypes.UNSPECIFIED, -1, "=", 78946, dHistoricValue, False)
        End If
        If (winProps.DV3_FrameHeightValue <= 81) AndAlso (IsVisible(winProps.D3_FrameHeightFree)) Then
            Dim dValue As System.Single = 0.0!
            Dim dHistoricValue As System.Single
            dValue += CSng(6556.0)
            dHistoricValue = dValue
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, -1, SubUnitTypes.UNSPECIFIED, -1, "=", 78947, dHistoricValue, False)
        End If
    End Sub

    ''' <summary>
    ''' One-side or mixed glazing: 12524 above 81 and 7156 at or below. This method logs rule ids
    ''' 78950 and 78951 while R77846 logs 78948 and 78949, so search history by id rather than
    ''' assuming a sequence.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77845(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As  _
            WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If (winProps.DV3_FrameHeightValue > 81.0!) AndAlso (IsVisible(winProps.D3_FrameHeightFree)) Then
            Dim dValue As System.Single = 0.0!
            Dim dHistoricValue As System.Single
            dValue += CSng(12524.0)
            dHistoricValue = dValue
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, -1, SubUnitTypes.UNSPECIFIED, -1, "=", 78950, dHistoricValue, False)
        End If
        If (winProps.DV3_FrameHeightValue <= 81) AndAlso (IsVisible(winProps.D3_FrameHeightFree)) Then
            Dim dValue As System.Single = 0.0!
            Dim dHistoricValue As System.Single
            dValue += CSng(7156.0)
            dHistoricValue = dValue
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, -1, SubUnitTypes.UNSPECIFIED, -1, "=", 78951, dHistoricValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Thermo glass on both sides: 13867 above 81 and 7923 at or below, again replacing any stored
    ''' Base Price.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77846(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As  _
            WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If (winProps.DV3_FrameHeightValue > 81.0!) AndAlso (IsVisible(winProps.D3_FrameHeightFree)) Then
            Dim dValue As System.Single = 0.0!
            Dim dHistoricValue As System.Single
            dValue += CSng(13867.0)
            dHistoricValue = dValue
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, -1, SubUnitTypes.UNSPECIFIED, -1, "=", 78948, dHistoricValue, False)
        End If
        If (winProps.DV3_FrameHeightValue <= 81) AndAlso (IsVisible(winProps.D3_FrameHeightFree)) Then
            Dim dValue As System.Single = 0.0!
            Dim dHistoricValue As System.Single
            dValue += CSng(7923.0)
            dHistoricValue = dValue
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, -1, SubUnitTypes.UNSPECIFIED, -1, "=", 78949, dHistoricValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Scales the current Base Price by a factor when the jamb width is 3 1/2" and glass is set on
    ''' one side only: 0.6 for single glass and 0.65 for thermo. VB gives AndAlso higher precedence
    ''' than OrElse, so each condition reads as (jamb AndAlso exterior answer) OrElse (jamb AndAlso
    ''' interior answer). The single and thermo answer sets do not overlap, so at most one factor
    ''' applies per call.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77082(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As  _
            WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' The doubled quote inside the literal is VB's escape for one quote character, so the
        ' compared answer is 3 1/2 followed by an inch mark.
        If (winProps.QV29_Frame_JambWidthAnswer = "3 1/2""" AndAlso IsVisible(winProps.Q29_Frame_JambWidth)) AndAlso (winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse _
                (winProps.QV29_Frame_JambWidthAnswer = "3 1/2""" AndAlso IsVisible(winProps.Q29_Frame_JambWidth)) AndAlso (winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
            Dim dValue As System.Single = 0.0!
            Dim dHistoricValue As System.Single
            dValue += CSng(0.6)
            ' dHistoricValue keeps the bare factor while dValue becomes the product. For example,
            ' a base of 6875 times 0.65 stores 4468.75, and the history entry records 0.65 with
            ' the "x" operator.
            dHistoricValue = dValue
            ' This reads whatever Base Price the container holds at this moment, so a base price
            ' should already be set. Calling the method again compounds the factor.
            dValue *= winPMC.GetPriceModValue("Base Price")
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, -1, SubUnitTypes.UNSPECIFIED, -1, "x", 79020, dHistoricValue, False)
        End If
        If (winProps.QV29_Frame_JambWidthAnswer = "3 1/2""" AndAlso IsVisible(winProps.Q29_Frame_JambWidth)) AndAlso (winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse _
                (winProps.QV29_Frame_JambWidthAnswer = "3 1/2""" AndAlso IsVisible(winProps.Q29_Frame_JambWidth)) AndAlso (winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
            Dim dValue As System.Single = 0.0!
            Dim dHistoricValue As System.Single
            dValue += CSng(0.65)
            dHistoricValue = dValue
            dValue *= winPMC.GetPriceModValue("Base Price")
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, -1, SubUnitTypes.UNSPECIFIED, -1, "x", 79021, dHistoricValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Applies the same 0.6 and 0.65 factors as R77082 for one-side glazing, but without the
    ''' jamb-width condition and under different rule ids. The stored Base Price is multiplied each
    ''' time either method runs, so the order and number of calls decide the final value.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77083(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As  _
            WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If (winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse _
                (winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
            Dim dValue As System.Single = 0.0!
            Dim dHistoricValue As System.Single
            dValue += CSng(0.6)
            dHistoricValue = dValue
            ' If no Base Price was assigned before this point, the product depends on whatever the
            ' container returns for an unset modifier.
            dValue *= winPMC.GetPriceModValue("Base Price")
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, -1, SubUnitTypes.UNSPECIFIED, -1, "x", 79018, dHistoricValue, False)
        End If
        If (winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse _
                (winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
            Dim dValue As System.Single = 0.0!
            Dim dHistoricValue As System.Single
            dValue += CSng(0.65)
            dHistoricValue = dValue
            dValue *= winPMC.GetPriceModValue("Base Price")
            winPMC.SetPriceModValue("Base Price", dValue)
            AddPricingHistory("Base Price", dValue, iUnit, -1, SubUnitTypes.UNSPECIFIED, -1, "x", 79019, dHistoricValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Runs the product-type branch for XO11, XO12 or XO13, then prices glass options from the
    ''' containing unit's width. Each glass option uses one modifier shared by both panels: the
    ''' exterior branch assigns it and the interior branch adds to it, so together they give the sum
    ''' of the two panel charges.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R85997(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As  _
            WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' iPType is cast to ProductTypes and compared against three distinct members, so at most
        ' one of these calls runs. Other product types go straight to the glass checks.
        If (CType(winProps.iPType, WeltaRia.ProductTypes) = WeltaRia.ProductTypes.XO11) Then
            GeneratePriceMods_PB9_R77268(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (CType(winProps.iPType, WeltaRia.ProductTypes) = WeltaRia.ProductTypes.XO12) Then
            GeneratePriceMods_PB9_R77269(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (CType(winProps.iPType, WeltaRia.ProductTypes) = WeltaRia.ProductTypes.XO13) Then
            GeneratePriceMods_PB9_R77270(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' This is an exact match. Unlike the bronze and grey checks below, it needs no null guard,
        ' because VB's string = treats Nothing as an empty string.
        If (winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q7_Glass_ExteriorPanelGlassType)) Then
            Dim dValue As System.Single = 0.0!
            Dim dHistoricValue As System.Single
            ' The unit width becomes the lookup key into the V-Groove table for this object's
            ' price book. The returned amount then replaces the width in dValue.
            dValue = winPMC.ContainingUnit.Width
            dValue = DataAccess.LookupPricingDim("Slider Luma Glass Options VGroove", "0", dValue, 0.0!, Nothing, Me.m_iPriceBookID)
            dHistoricValue = dValue
            winPMC.SetPriceModValue("V-Groove Glass", dValue)
            ' Logged with "=" because this branch assigns. It must stay ahead of the interior
            ' branch below, which adds onto this value.
            AddPricingHistory("V-Groove Glass", dValue, iUnit, -1, SubUnitTypes.UNSPECIFIED, -1, "=", 78071, dHistoricValue, False)
        End If
        If (winProps.QV8_Glass_InteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q8_Glass_InteriorPanelGlassType)) Then
            Dim dValue As System.Single = 0.0!
            Dim dHistoricValue As System.Single
            dValue = winPMC.ContainingUnit.Width
            dValue = DataAccess.LookupPricingDim("Slider Luma Glass Options VGroove", "0", dValue, 0.0!, Nothing, Me.m_iPriceBookID)
            dHistoricValue = dValue
            ' Adds onto the stored value. If both lookups return 120, the exterior branch stores
            ' 120 and this branch stores 240, while dHistoricValue and the history entry keep only
            ' this panel's 120.
            dValue += winPMC.GetPriceModValue("V-Groove Glass")
            winPMC.SetPriceModValue("V-Groove Glass", dValue)
            AddPricingHistory("V-Groove Glass", dValue, iUnit, -1, SubUnitTypes.UNSPECIFIED, -1, "+", 78072, dHistoricValue, False)
        End If
        ' This is a case-insensitive substring match under invariant culture, so any answer
        ' containing bronze qualifies. IsNullOrEmpty comes first because IndexOf on Nothing would
        ' throw, and AndAlso stops evaluating before the call is reached.
        If (Not String.IsNullOrEmpty(winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer)) AndAlso (winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer.IndexOf("bronze", System.StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (IsVisible(winProps.Q7_Glass_ExteriorPanelGlassType)) Then
            Dim dValue As System.Single = 0.0!
            Dim dHistoricValue As System.Single
            dValue = winPMC.ContainingUnit.Width
            ' Bronze and grey share one lookup table but are stored under separate modifiers, so
            ' an answer containing both words is charged under both.
            dValue = DataAccess.LookupPricingDim("Slider Luma Glass Options Bronze Or Grey", "0", dValue, 0.0!, Nothing, Me.m_iPriceBookID)
            dHistoricValue = dValue
            winPMC.SetPriceModValue("Bronze Glass", dValue)
            AddPricingHistory("Bronze Glass", dValue, iUnit, -1, SubUnitTypes.UNSPECIFIED, -1, "=", 78073, dHistoricValue, False)
        End If
        If (Not String.IsNullOrEmpty(winProps.QV8_Glass_InteriorPanelGlassTypeAnswer)) AndAlso (winProps.QV8_Glass_InteriorPanelGlassTypeAnswer.IndexOf("bronze", System.StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (IsVisible(winProps.Q8_Glass_InteriorPanelGlassType)) Then
            Dim dValue As System.Single = 0.0!
            Dim dHistoricValue As System.Single
            dValue = winPMC.ContainingUnit.Width
            dValue = DataAccess.LookupPricingDim("Slider Luma Glass Options Bronze Or Grey", "0", dValue, 0.0!, Nothing, Me.m_iPriceBookID)
            dHistoricValue = dValue
            ' Same assign-then-add pattern as V-Groove, summing the exterior and interior bronze
            ' charges under "Bronze Glass".
            dValue += winPMC.GetPriceModValue("Bronze Glass")
            winPMC.SetPriceModValue("Bronze Glass", dValue)
            AddPricingHistory("Bronze Glass", dValue, iUnit, -1, SubUnitTypes.UNSPECIFIED, -1, "+", 78074, dHistoricValue, False)
        End If
        ' Grey uses the same substring test and null guard as bronze, so matching is again
        ' case-insensitive.
        If (Not String.IsNullOrEmpty(winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer)) AndAlso (winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer.IndexOf("grey", System.StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (IsVisible(winProps.Q7_Glass_ExteriorPanelGlassType)) Then
            Dim dValue As System.Single = 0.0!
            Dim dHistoricValue As System.Single
            dValue = winPMC.ContainingUnit.Width
            dValue = DataAccess.LookupPricingDim("Slider Luma Glass Options Bronze Or Grey", "0", dValue, 0.0!, Nothing, Me.m_iPriceBookID)
            dHistoricValue = dValue
            winPMC.SetPriceModValue("Grey Glass", dValue)
            AddPricingHistory("Grey Glass", dValue, iUnit, -1, SubUnitTypes.UNSPECIFIED, -1, "=", 78075, dHistoricValue, False)
        End If
        If (Not String.IsNullOrEmpty(winProps.QV8_Glass_InteriorPanelGlassTypeAnswer)) AndAlso (winProps.QV8_Glass_InteriorPanelGlassTypeAnswer.IndexOf("grey", System.StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (IsVisible(winProps.Q8_Glass_InteriorPanelGlassType)) Then
            Dim dValue As System.Single = 0.0!
            Dim dHistoricValue As System.Single
            dValue = winPMC.ContainingUnit.Width
            dValue = DataAccess.LookupPricingDim("Slider Luma Glass Options Bronze Or Grey", "0", dValue, 0.0!, Nothing, Me.m_iPriceBookID)
            dHistoricValue = dValue
            ' If the exterior answer contained no grey, this adds to whatever "Grey Glass" the
            ' container held before this method ran, not to a fresh zero.
            dValue += winPMC.GetPriceModValue("Grey Glass")
            winPMC.SetPriceModValue("Grey Glass", dValue)
            AddPricingHistory("Grey Glass", dValue, iUnit, -1, SubUnitTypes.UNSPECIFIED, -1, "+", 78076, dHistoricValue, False)
        End If
    End Sub

End Class
