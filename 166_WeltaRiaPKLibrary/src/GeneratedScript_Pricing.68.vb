' Computes price modifications for one door or window unit by testing the unit's question answers,
' frame dimensions and grille settings, then writing named values into the unit's
' PriceModContainer and logging each write through AddPricingHistory. GeneratePriceMods_PB4_R59869
' first hands off to routines chosen by branding, series and model. It then sets flat option
' charges and finally adds a fixed amount to "Base Price". For series 5 Omega units the path runs
' R59869 → R60970 (jamb depth) → R60971 (frame height band) → R60972, R60976 or R60983 (frame
' width band), and each of those overwrites "Base Price". Because the last step in R59869 adds to
' whatever "Base Price" holds, the dispatch calls must run before it.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Runs the rules for the unit numbered iUnit in a fixed order. The calls at the top can set
    ''' "Base Price". Later blocks set option mods with "=", so each writes an absolute value, and
    ''' only the "Base Price" step near the end accumulates. Most conditions that read a dimension
    ''' or answer also require that its question passes IsVisible, so a hidden width field disables
    ''' every width-banded mod below.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R59869(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Series 5 Omega units, except the eStandardWoodDoorGardenWindowLS product type, go to the
        ' jamb-depth dispatcher that prices their base.
        If winProps.iPType <> ProductTypes.eStandardWoodDoorGardenWindowLS AndAlso winProps.iSeriesID = 5 AndAlso winProps.QV38_UnitType_ProductBrandingAnswer = "Omega" Then
            GeneratePriceMods_PB4_R60970(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Series 6 is split by door model first and branding second. Here the model must be "WS"
        ' with its question visible, the product type must not be eStandardWoodDoorGardenWindowLS,
        ' and the branding must be Omega.
        If winProps.iPType <> ProductTypes.eStandardWoodDoorGardenWindowLS AndAlso winProps.iSeriesID = 6 AndAlso winProps.QV2_Garden_DoorModelAnswer = "WS" AndAlso Me.IsVisible(winProps.Q2_Garden_DoorModel) Then
            If winProps.QV38_UnitType_ProductBrandingAnswer = "Omega" Then
                GeneratePriceMods_PB4_R61010(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        ' The "Deluxe" branch has no product-type exclusion, but it requires both the model
        ' question and the branding question to be visible.
        If winProps.iSeriesID = 6 AndAlso winProps.QV2_Garden_DoorModelAnswer = "Deluxe" AndAlso Me.IsVisible(winProps.Q2_Garden_DoorModel) Then
            If winProps.QV38_UnitType_ProductBrandingAnswer = "Omega" AndAlso Me.IsVisible(winProps.Q38_UnitType_ProductBranding) Then
                GeneratePriceMods_PB4_R61041(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        ' Series 5 Nuance units are dispatched whatever their model, and visibility is not
        ' checked.
        If winProps.iSeriesID = 5 AndAlso winProps.QV38_UnitType_ProductBrandingAnswer = "Nuance" Then
            GeneratePriceMods_PB4_R61052(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The model answer holds one value, so at most one of the "Plus" and "Pro" Nuance routines
        ' runs for a series 6 unit.
        If winProps.iSeriesID = 6 AndAlso winProps.QV38_UnitType_ProductBrandingAnswer = "Nuance" AndAlso winProps.QV2_Garden_DoorModelAnswer = "Plus" Then
            GeneratePriceMods_PB4_R61091(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.iSeriesID = 6 AndAlso winProps.QV2_Garden_DoorModelAnswer = "Pro" Then
            If winProps.QV38_UnitType_ProductBrandingAnswer = "Nuance" Then
                GeneratePriceMods_PB4_R61122(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        ' springVar2 carries the result of each rule below. Each rule assigns it before testing,
        ' except the second grille test, which runs only when the first left it False.
        Dim springVar2 As Boolean
        springVar2 = winProps.QV38_UnitType_ProductBrandingAnswer = "Nuance"
        ' Every Nuance unit gets a zero "Footlock" mod. Because it is set with "=", any earlier
        ' value under that name is replaced.
        If springVar2 Then
            Dim dAdjBefore As Single
            Dim dAdjustment As Single
            dAdjustment = 0 'Initialize
            dAdjBefore = dAdjustment
            winPMC.SetPriceModValue("Footlock", dAdjustment)
            ' The integer after "=" differs from block to block, while dAdjBefore equals the value
            ' just set, since no earlier value is read.
            Me.AddPricingHistory("Footlock", dAdjustment, iUnit, -1, SubUnitTypes.eNotSet, -1, "=", 59843, dAdjBefore, False) 'Pricing Note
        End If
        ' This is a chain of tests where each runs only if the previous one held, which works like
        ' AndAlso. The doubled quotes are Visual Basic escapes, so the compared answer contains a
        ' literal quoted D.
        springVar2 = winProps.QV38_UnitType_ProductBrandingAnswer = "Nuance"
        If springVar2 Then
            springVar2 = winProps.QV11_Hardware_LockTypeAnswer = "Standard w/ ""D"" Backplate"
        End If
        If springVar2 Then
            springVar2 = winProps.QV12_Hardware_KeyedOptionAnswer = "No Key Lock"
        End If
        If springVar2 Then
            Dim dAdjBefore As Single
            Dim dAdjustment As Single
            dAdjustment = 0 'Initialize
            dAdjBefore = dAdjustment
            winPMC.SetPriceModValue("Keylock", dAdjustment)
            Me.AddPricingHistory("Keylock", dAdjustment, iUnit, -1, SubUnitTypes.eNotSet, -1, "=", 59844, dAdjBefore, False) 'Pricing Note
        End If
        ' Omega units of any series get a zero "Security Bar" mod.
        springVar2 = winProps.QV38_UnitType_ProductBrandingAnswer = "Omega"
        If springVar2 Then
            Dim dAdjBefore As Single
            Dim dAdjustment As Single
            dAdjustment = 0 'Initialize
            dAdjBefore = dAdjustment
            winPMC.SetPriceModValue("Security Bar", dAdjustment)
            Me.AddPricingHistory("Security Bar", dAdjustment, iUnit, -1, SubUnitTypes.eNotSet, -1, "=", 59845, dAdjBefore, False) 'Pricing Note
        End If
        ' The condition matches the Footlock block, so every Nuance unit also gets a zero "D No
        ' Keylock", whatever its lock answers.
        springVar2 = winProps.QV38_UnitType_ProductBrandingAnswer = "Nuance"
        If springVar2 Then
            Dim dAdjBefore As Single
            Dim dAdjustment As Single
            dAdjustment = 0 'Initialize
            dAdjBefore = dAdjustment
            winPMC.SetPriceModValue("D No Keylock", dAdjustment)
            Me.AddPricingHistory("D No Keylock", dAdjustment, iUnit, -1, SubUnitTypes.eNotSet, -1, "=", 62696, dAdjBefore, False) 'Pricing Note
        End If
        ' The nail-fin charge applies to visible widths up to and including 70.375. For example,
        ' width 70.375 with "Nail Fin Only" gets 30, and width 70.5 gets nothing here.
        If winProps.DV9_FrameWidthValue <= 70.375F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.QV21_Frame_BrickmouldorNailFinAnswer = "Nail Fin Only" AndAlso Me.IsVisible(winProps.Q21_Frame_BrickmouldorNailFin) Then
                Dim dAdjBefore As Single
                Dim dAdjustment As Single
                dAdjustment = 0 'Initialize
                dAdjustment = dAdjustment + 30
                ' dAdjBefore is captured after the increment, so for these "=" rules the
                ' before-value passed to the history equals the value set.
                dAdjBefore = dAdjustment
                winPMC.SetPriceModValue("Nail Fin", dAdjustment)
                Me.AddPricingHistory("Nail Fin", dAdjustment, iUnit, -1, SubUnitTypes.eNotSet, -1, "=", 59848, dAdjBefore, False) 'Pricing Note
            End If
        End If
        ' This is the first grille case: a visible width in (0, 59.375] with gaProps.iGAI = 1 and
        ' winProps.iGPI = 1. AndAlso stops at the first False, so CustomCondition is reached only
        ' when all of these tests pass.
        If winProps.DV9_FrameWidthValue > 0 AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 59.375F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) AndAlso gaProps.iGAI = 1 AndAlso winProps.iGPI = 1 Then
            ' CF_IsTypicalGrillePattern caches the CustomCondition result on winProps. Clearing
            ' CFNotSet_IsTypicalGrillePattern after the first evaluation makes later checks for
            ' this unit reuse the stored Boolean instead of calling CustomCondition again.
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            springVar2 = winProps.CF_IsTypicalGrillePattern
        Else
            springVar2 = False
        End If
        ' The second grille case is tried only when the first failed. It uses the same width band
        ' but needs iGAI = 2. Both cases lead to the same flat charge, so together they act as an
        ' Or over iGAI 1 or 2.
        If Not springVar2 Then
            If winProps.DV9_FrameWidthValue <= 59.375F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 0 AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) AndAlso gaProps.iGAI = 2 AndAlso winProps.iGPI = 1 Then
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                springVar2 = winProps.CF_IsTypicalGrillePattern
            Else
                springVar2 = False
            End If
        End If
        ' Example: width 48, iGAI 2, iGPI 1 and a typical pattern make the first test False and
        ' the second True, so "Grille Price" becomes 134.
        If springVar2 Then
            Dim dAdjBefore As Single
            Dim dAdjustment As Single
            dAdjustment = 0 'Initialize
            dAdjustment = dAdjustment + 134
            dAdjBefore = dAdjustment
            winPMC.SetPriceModValue("Grille Price", dAdjustment)
            Me.AddPricingHistory("Grille Price", dAdjustment, iUnit, -1, SubUnitTypes.eNotSet, -1, "=", 59873, dAdjBefore, False) 'Pricing Note
        End If
        ' The embossed panel charge depends on the width band: 228 up to 59.375, and 241 above
        ' 59.375 up to 70.375. The bands do not overlap, so at most one sets the mod, and wider
        ' units get neither. The lower band has no greater-than-zero test.
        If winProps.DV9_FrameWidthValue <= 59.375F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.QV2_Garden_DoorModelAnswer = "Embossed" AndAlso Me.IsVisible(winProps.Q2_Garden_DoorModel) Then
                Dim dAdjBefore As Single
                Dim dAdjustment As Single
                dAdjustment = 0 'Initialize
                dAdjustment = dAdjustment + 228
                dAdjBefore = dAdjustment
                winPMC.SetPriceModValue("Embossed Garden Panel", dAdjustment)
                Me.AddPricingHistory("Embossed Garden Panel", dAdjustment, iUnit, -1, SubUnitTypes.eNotSet, -1, "=", 59875, dAdjBefore, False) 'Pricing Note
            End If
        End If
        If winProps.DV9_FrameWidthValue > 59.375F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 70.375F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
                If winProps.QV2_Garden_DoorModelAnswer = "Embossed" AndAlso Me.IsVisible(winProps.Q2_Garden_DoorModel) Then
                    Dim dAdjBefore As Single
                    Dim dAdjustment As Single
                    dAdjustment = 0 'Initialize
                    dAdjustment = dAdjustment + 241
                    dAdjBefore = dAdjustment
                    winPMC.SetPriceModValue("Embossed Garden Panel", dAdjustment)
                    Me.AddPricingHistory("Embossed Garden Panel", dAdjustment, iUnit, -1, SubUnitTypes.eNotSet, -1, "=", 59874, dAdjBefore, False) 'Pricing Note
                End If
            End If
        End If
        ' springVar2 is forced True, so this block runs for every unit that reaches it.
        springVar2 = True
        If springVar2 Then
            Dim dAdjBefore As Single
            Dim dAdjustment As Single
            dAdjustment = 0 'Initialize
            dAdjustment = dAdjustment + 36
            dAdjBefore = dAdjustment
            ' Unlike the other blocks, this one adds to the current "Base Price" instead of
            ' replacing it. For example, if a band routine set 1432, the result is 1468.
            ' dAdjBefore holds only the 36 increment, and the history call receives "+" as its
            ' operator.
            dAdjustment = dAdjustment + winPMC.GetPriceModValue("Base Price")
            winPMC.SetPriceModValue("Base Price", dAdjustment)
            Me.AddPricingHistory("Base Price", dAdjustment, iUnit, -1, SubUnitTypes.eNotSet, -1, "+", 62697, dAdjBefore, False) 'Pricing Note
        End If
        ' The Low-E glass charge for a visible width in (0, 59.375] requires the answer to contain
        ' "Low-E" in any letter case. The null-or-empty guard comes first, so IndexOf is never
        ' called on Nothing. For example, "Low-E/Argon" at width 50 gives 79.
        If winProps.DV9_FrameWidthValue > 0 AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 59.375F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
            If (Not String.IsNullOrEmpty(winProps.QV4_Glass_GlassTypeAnswer)) AndAlso winProps.QV4_Glass_GlassTypeAnswer.IndexOf("Low-E", System.StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso Me.IsVisible(winProps.Q4_Glass_GlassType) Then
                ' "V-Groove, Low-E/Argon" contains Low-E but is excluded. This "<>" comparison is
                ' case-sensitive, while the containment test above ignores case.
                If winProps.QV4_Glass_GlassTypeAnswer <> "V-Groove, Low-E/Argon" AndAlso Me.IsVisible(winProps.Q4_Glass_GlassType) Then
                    Dim dAdjBefore As Single
                    Dim dAdjustment As Single
                    dAdjustment = 0 'Initialize
                    dAdjustment = dAdjustment + 79
                    dAdjBefore = dAdjustment
                    winPMC.SetPriceModValue("Low E Argon Glass", dAdjustment)
                    Me.AddPricingHistory("Low E Argon Glass", dAdjustment, iUnit, -1, SubUnitTypes.eNotSet, -1, "=", 62717, dAdjBefore, False) 'Pricing Note
                End If
            End If
        End If
        ' The same glass test applies to the (59.375, 70.375] band with a charge of 94. The two
        ' bands are disjoint, so only one "Low E Argon Glass" value is written, and widths above
        ' 70.375 get none.
        If winProps.DV9_FrameWidthValue > 59.375F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 70.375F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
                If (Not String.IsNullOrEmpty(winProps.QV4_Glass_GlassTypeAnswer)) AndAlso winProps.QV4_Glass_GlassTypeAnswer.IndexOf("Low-E", System.StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso Me.IsVisible(winProps.Q4_Glass_GlassType) Then
                    If winProps.QV4_Glass_GlassTypeAnswer <> "V-Groove, Low-E/Argon" AndAlso Me.IsVisible(winProps.Q4_Glass_GlassType) Then
                        Dim dAdjBefore As Single
                        Dim dAdjustment As Single
                        dAdjustment = 0 'Initialize
                        dAdjustment = dAdjustment + 94
                        dAdjBefore = dAdjustment
                        winPMC.SetPriceModValue("Low E Argon Glass", dAdjustment)
                        Me.AddPricingHistory("Low E Argon Glass", dAdjustment, iUnit, -1, SubUnitTypes.eNotSet, -1, "=", 59855, dAdjBefore, False) 'Pricing Note
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Dispatches on base jamb depth. "5 3/8"" goes to the height dispatcher, while "6 5/8"" or "7
    ''' 1/4"" go to R60990. The doubled quotes escape a literal inch mark at the end of the answer.
    ''' Any other depth, including an empty answer, calls neither, so "Base Price" keeps its earlier
    ''' value until the caller's +36 step.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60970(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim springVar1 As Boolean
        springVar1 = winProps.QV7_Frame_BaseJambDepthAnswer = "5 3/8"""
        If springVar1 Then
            GeneratePriceMods_PB4_R60971(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        springVar1 = winProps.QV7_Frame_BaseJambDepthAnswer = "6 5/8"""
        ' The Not test makes this an Or: the second comparison runs only when the first failed.
        If Not springVar1 Then
            springVar1 = winProps.QV7_Frame_BaseJambDepthAnswer = "7 1/4"""
        End If
        If springVar1 Then
            GeneratePriceMods_PB4_R60990(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Chooses the width-priced routine by frame height band: (0, 71.375] goes to R60972, (71.375,
    ''' 79.1875] to R60976 and (79.1875, 81.1875] to R60983. The bands touch without overlapping, so
    ''' at most one routine runs, and heights of 0 or less or above 81.1875 call none. Unlike the
    ''' width tests, these checks do not consult IsVisible. For example, height 75 goes to R60976.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60971(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim springVar0 As Boolean
        springVar0 = winProps.DV8_FrameHeightValue > 0
        If springVar0 Then
            springVar0 = winProps.DV8_FrameHeightValue <= 71.375
        End If
        If springVar0 Then
            GeneratePriceMods_PB4_R60972(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' This tests the upper bound first and the lower bound second. Both must hold, so the
        ' order does not change the result.
        springVar0 = winProps.DV8_FrameHeightValue <= 79.1875
        If springVar0 Then
            springVar0 = winProps.DV8_FrameHeightValue > 71.375
        End If
        If springVar0 Then
            GeneratePriceMods_PB4_R60976(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        springVar0 = winProps.DV8_FrameHeightValue > 79.1875
        If springVar0 Then
            springVar0 = winProps.DV8_FrameHeightValue <= 81.1875
        End If
        If springVar0 Then
            GeneratePriceMods_PB4_R60983(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Sets "Base Price" for the lowest height band from frame width: (0, 59.375] gives 736,
    ''' (59.375, 70.375] gives 792 and (70.375, 104.1875] gives 1588. The bands do not overlap, so
    ''' one "=" write at most takes effect. Widths that are non-positive, above 104.1875 or hidden
    ''' leave "Base Price" unchanged. For example, width 65 gives 792, and the caller then adds 36
    ''' for 828.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60972(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV9_FrameWidthValue <= 59.375F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue > 0 AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dAdjBefore As Single
                Dim dAdjustment As Single
                dAdjustment = 0 'Initialize
                dAdjustment = dAdjustment + 736
                dAdjBefore = dAdjustment
                winPMC.SetPriceModValue("Base Price", dAdjustment)
                Me.AddPricingHistory("Base Price", dAdjustment, iUnit, -1, SubUnitTypes.eNotSet, -1, "=", 60989, dAdjBefore, False) 'Pricing Note
            End If
        End If
        If winProps.DV9_FrameWidthValue > 59.375F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 70.375F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dAdjBefore As Single
                Dim dAdjustment As Single
                dAdjustment = 0 'Initialize
                dAdjustment = dAdjustment + 792
                dAdjBefore = dAdjustment
                winPMC.SetPriceModValue("Base Price", dAdjustment)
                Me.AddPricingHistory("Base Price", dAdjustment, iUnit, -1, SubUnitTypes.eNotSet, -1, "=", 60973, dAdjBefore, False) 'Pricing Note
            End If
        End If
        If winProps.DV9_FrameWidthValue > 70.375F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 104.1875F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dAdjBefore As Single
                Dim dAdjustment As Single
                dAdjustment = 0 'Initialize
                dAdjustment = dAdjustment + 1588
                dAdjBefore = dAdjustment
                winPMC.SetPriceModValue("Base Price", dAdjustment)
                Me.AddPricingHistory("Base Price", dAdjustment, iUnit, -1, SubUnitTypes.eNotSet, -1, "=", 61179, dAdjBefore, False) 'Pricing Note
            End If
        End If
    End Sub

    ''' <summary>
    ''' The middle height band uses a finer width table: 736, then 792, 1124 up to 83.375, 1432 up
    ''' to 94.25, 1588 up to 104.1875, and 1588 again up to 123.625. Upper bounds are inclusive, so
    ''' width 83.375 gives 1124 and 83.5 gives 1432.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60976(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV9_FrameWidthValue <= 59.375F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue > 0 AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dAdjBefore As Single
                Dim dAdjustment As Single
                dAdjustment = 0 'Initialize
                dAdjustment = dAdjustment + 736
                dAdjBefore = dAdjustment
                winPMC.SetPriceModValue("Base Price", dAdjustment)
                Me.AddPricingHistory("Base Price", dAdjustment, iUnit, -1, SubUnitTypes.eNotSet, -1, "=", 60975, dAdjBefore, False) 'Pricing Note
            End If
        End If
        If winProps.DV9_FrameWidthValue <= 70.375F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue > 59.375F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dAdjBefore As Single
                Dim dAdjustment As Single
                dAdjustment = 0 'Initialize
                dAdjustment = dAdjustment + 792
                dAdjBefore = dAdjustment
                winPMC.SetPriceModValue("Base Price", dAdjustment)
                Me.AddPricingHistory("Base Price", dAdjustment, iUnit, -1, SubUnitTypes.eNotSet, -1, "=", 61182, dAdjBefore, False) 'Pricing Note
            End If
        End If
        ' Each band here tests its upper bound before its lower one. Because both must hold, the
        ' result matches the lower-first order used for the narrowest band.
        If winProps.DV9_FrameWidthValue <= 83.375F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue > 70.375F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dAdjBefore As Single
                Dim dAdjustment As Single
                dAdjustment = 0 'Initialize
                dAdjustment = dAdjustment + 1124
                dAdjBefore = dAdjustment
                winPMC.SetPriceModValue("Base Price", dAdjustment)
                Me.AddPricingHistory("Base Price", dAdjustment, iUnit, -1, SubUnitTypes.eNotSet, -1, "=", 61183, dAdjBefore, False) 'Pricing Note
            End If
        End If
        If winProps.DV9_FrameWidthValue <= 94.25F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue > 83.375F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dAdjBefore As Single
                Dim dAdjustment As Single
                dAdjustment = 0 'Initialize
                dAdjustment = dAdjustment + 1432
                dAdjBefore = dAdjustment
                winPMC.SetPriceModValue("Base Price", dAdjustment)
                Me.AddPricingHistory("Base Price", dAdjustment, iUnit, -1, SubUnitTypes.eNotSet, -1, "=", 61184, dAdjBefore, False) 'Pricing Note
            End If
        End If
        If winProps.DV9_FrameWidthValue <= 104.1875F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue > 94.25F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dAdjBefore As Single
                Dim dAdjustment As Single
                dAdjustment = 0 'Initialize
                dAdjustment = dAdjustment + 1588
                dAdjBefore = dAdjustment
                winPMC.SetPriceModValue("Base Price", dAdjustment)
                Me.AddPricingHistory("Base Price", dAdjustment, iUnit, -1, SubUnitTypes.eNotSet, -1, "=", 61185, dAdjBefore, False) 'Pricing Note
            End If
        End If
        ' This band extends pricing to 123.625, past the 104.1875 limit of the lowest height band.
        ' For example, width 110 gives 1588 here but nothing in R60972.
        If winProps.DV9_FrameWidthValue <= 123.625F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue > 104.1875F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dAdjBefore As Single
                Dim dAdjustment As Single
                dAdjustment = 0 'Initialize
                dAdjustment = dAdjustment + 1588
                dAdjBefore = dAdjustment
                winPMC.SetPriceModValue("Base Price", dAdjustment)
                Me.AddPricingHistory("Base Price", dAdjustment, iUnit, -1, SubUnitTypes.eNotSet, -1, "=", 60981, dAdjBefore, False) 'Pricing Note
            End If
        End If
    End Sub

    ''' <summary>
    ''' The tallest height band uses the same width bands as R60976, with prices of 760, 819, 1124,
    ''' 1432, 1588 and 1742. For example, height 80 and width 110 reach this routine and give 1742,
    ''' which becomes 1778 after the caller adds 36.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R60983(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV9_FrameWidthValue <= 59.375F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue > 0 AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dAdjBefore As Single
                Dim dAdjustment As Single
                dAdjustment = 0 'Initialize
                dAdjustment = dAdjustment + 760
                dAdjBefore = dAdjustment
                winPMC.SetPriceModValue("Base Price", dAdjustment)
                Me.AddPricingHistory("Base Price", dAdjustment, iUnit, -1, SubUnitTypes.eNotSet, -1, "=", 61186, dAdjBefore, False) 'Pricing Note
            End If
        End If
        If winProps.DV9_FrameWidthValue <= 70.375F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue > 59.375F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dAdjBefore As Single
                Dim dAdjustment As Single
                dAdjustment = 0 'Initialize
                dAdjustment = dAdjustment + 819
                dAdjBefore = dAdjustment
                winPMC.SetPriceModValue("Base Price", dAdjustment)
                Me.AddPricingHistory("Base Price", dAdjustment, iUnit, -1, SubUnitTypes.eNotSet, -1, "=", 60984, dAdjBefore, False) 'Pricing Note
            End If
        End If
        If winProps.DV9_FrameWidthValue <= 83.375F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue > 70.375F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dAdjBefore As Single
                Dim dAdjustment As Single
                dAdjustment = 0 'Initialize
                dAdjustment = dAdjustment + 1124
                dAdjBefore = dAdjustment
                winPMC.SetPriceModValue("Base Price", dAdjustment)
                Me.AddPricingHistory("Base Price", dAdjustment, iUnit, -1, SubUnitTypes.eNotSet, -1, "=", 60985, dAdjBefore, False) 'Pricing Note
            End If
        End If
        If winProps.DV9_FrameWidthValue <= 94.25F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue > 83.375F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dAdjBefore As Single
                Dim dAdjustment As Single
                dAdjustment = 0 'Initialize
                dAdjustment = dAdjustment + 1432
                dAdjBefore = dAdjustment
                winPMC.SetPriceModValue("Base Price", dAdjustment)
                Me.AddPricingHistory("Base Price", dAdjustment, iUnit, -1, SubUnitTypes.eNotSet, -1, "=", 60986, dAdjBefore, False) 'Pricing Note
            End If
        End If
        If winProps.DV9_FrameWidthValue <= 104.1875F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue > 94.25F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dAdjBefore As Single
                Dim dAdjustment As Single
                dAdjustment = 0 'Initialize
                dAdjustment = dAdjustment + 1588
                dAdjBefore = dAdjustment
                winPMC.SetPriceModValue("Base Price", dAdjustment)
                Me.AddPricingHistory("Base Price", dAdjustment, iUnit, -1, SubUnitTypes.eNotSet, -1, "=", 60987, dAdjBefore, False) 'Pricing Note
            End If
        End If
        ' Widths above 123.625, or a hidden width field, match no band in this routine, so "Base
        ' Price" keeps whatever value it had.
        If winProps.DV9_FrameWidthValue <= 123.625F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue > 104.1875F AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
                Dim dAdjBefore As Single
                Dim dAdjustment As Single
                dAdjustment = 0 'Initialize
                dAdjustment = dAdjustment + 1742
                dAdjBefore = dAdjustment
                winPMC.SetPriceModValue("Base Price", dAdjustment)
                Me.AddPricingHistory("Base Price", dAdjustment, iUnit, -1, SubUnitTypes.eNotSet, -1, "=", 60988, dAdjBefore, False) 'Pricing Note
            End If
        End If
    End Sub

End Class
