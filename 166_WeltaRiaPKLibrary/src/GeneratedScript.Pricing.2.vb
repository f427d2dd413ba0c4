Imports System
Imports WeltaRia.DataAccess


Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Prices one unit in two steps: it picks a width table by frame height, then scales the
    ''' result by the glazing method. Heights in (0, 79.5] use R59677 and heights in (79.5,
    ''' 83.5] use R59683. A height of zero or less, a height above 83.5, or a hidden height
    ''' field sets no base price here.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R59676(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As System.Int32)
        If winProps.DV8_FrameHeightValue > 0 And IsVisible(winProps.D8_FrameHeightFree) Then
            If winProps.DV8_FrameHeightValue <= 79.5 And IsVisible(winProps.D8_FrameHeightFree) Then
                GeneratePriceMods_PB4_R59677(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        ' This is the same range test as in R59690, written upper bound first. The two height
        ' tiers share the 79.5 boundary, so exactly 79.5 goes only to the lower tier and no
        ' height reaches both tables.
        If winProps.DV8_FrameHeightValue <= 83.5 And IsVisible(winProps.D8_FrameHeightFree) Then
            If winProps.DV8_FrameHeightValue > 79.5 And IsVisible(winProps.D8_FrameHeightFree) Then
                GeneratePriceMods_PB4_R59683(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        ' The three glazing tests use distinct answer texts, so at most one factor applies per
        ' call. An answer matching none of them, or a hidden glazing question, leaves the base
        ' price unscaled.
        If winProps.QV5_Glass_GlazingMethodAnswer = "Single Exterior & Interior" And IsVisible(winProps.Q5_Glass_GlazingMethod) Then
            Dim temp_BasePriceResolvedFormula_8687 As Single
            Dim rvalue_8687 As Single
            temp_BasePriceResolvedFormula_8687 = 0.0
            ' The factor is held as Single, so products can carry small rounding. For example,
            ' 1848 × 0.95 stores about 1755.6.
            temp_BasePriceResolvedFormula_8687 = temp_BasePriceResolvedFormula_8687 + 0.95
            'Sets in simple mode when the root ruleset id points to a setmode=1 ruleset (and all the formulas/prices sets in the ruleset set setmode=1)
            rvalue_8687 = temp_BasePriceResolvedFormula_8687
            ' This reads the Base Price that the height and width tables above just wrote, so
            ' the table lookup must run first. Moved ahead of it, the factor would scale
            ' whatever Base Price the container held before this call. For example, width 65
            ' in the lower height tier gives 2020, and 2020 × 0.95 stores about 1919.
            temp_BasePriceResolvedFormula_8687 *= winPMC.GetPriceModValue("Base Price")
            winPMC.SetPriceModValue("Base Price", temp_BasePriceResolvedFormula_8687)
            ' The history records the scaled price under operator "x" and passes the factor
            ' alone as the last argument, so the step shows both the multiplier and its
            ' result.
            AddPricingHistory("Base Price", temp_BasePriceResolvedFormula_8687, iUnit, , , , "x", 59895, rvalue_8687)
        End If
        ' And binds tighter than Or in Visual Basic, so this reads as (exterior answer And
        ' visible) Or (interior answer And visible). Either answer applies the same 0.61
        ' factor. And and Or do not short-circuit, so IsVisible is called even when the answer
        ' text does not match.
        If winProps.QV5_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" And IsVisible(winProps.Q5_Glass_GlazingMethod) Or winProps.QV5_Glass_GlazingMethodAnswer = "Interior Set Only, Single" And IsVisible(winProps.Q5_Glass_GlazingMethod) Then
            Dim temp_BasePriceResolvedFormula_8688 As Single
            Dim rvalue_8688 As Single
            temp_BasePriceResolvedFormula_8688 = 0.0
            temp_BasePriceResolvedFormula_8688 = temp_BasePriceResolvedFormula_8688 + 0.61
            'Sets in simple mode when the root ruleset id points to a setmode=1 ruleset (and all the formulas/prices sets in the ruleset set setmode=1)
            rvalue_8688 = temp_BasePriceResolvedFormula_8688
            ' Example: a 3210 base scaled by 0.61 stores about 1958.1.
            temp_BasePriceResolvedFormula_8688 *= winPMC.GetPriceModValue("Base Price")
            winPMC.SetPriceModValue("Base Price", temp_BasePriceResolvedFormula_8688)
            AddPricingHistory("Base Price", temp_BasePriceResolvedFormula_8688, iUnit, , , , "x", 59896, rvalue_8688)
        End If
        If winProps.QV5_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" And IsVisible(winProps.Q5_Glass_GlazingMethod) Or winProps.QV5_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" And IsVisible(winProps.Q5_Glass_GlazingMethod) Then
            Dim temp_BasePriceResolvedFormula_8689 As Single
            Dim rvalue_8689 As Single
            temp_BasePriceResolvedFormula_8689 = 0.0
            temp_BasePriceResolvedFormula_8689 = temp_BasePriceResolvedFormula_8689 + 0.75
            'Sets in simple mode when the root ruleset id points to a setmode=1 ruleset (and all the formulas/prices sets in the ruleset set setmode=1)
            rvalue_8689 = temp_BasePriceResolvedFormula_8689
            ' Example: a 2384 base scaled by 0.75 stores 1788.
            temp_BasePriceResolvedFormula_8689 *= winPMC.GetPriceModValue("Base Price")
            winPMC.SetPriceModValue("Base Price", temp_BasePriceResolvedFormula_8689)
            AddPricingHistory("Base Price", temp_BasePriceResolvedFormula_8689, iUnit, , , , "x", 59897, rvalue_8689)
        End If
    End Sub

    ''' <summary>
    ''' Width table for the lower height tier. The six width ranges are half-open and contiguous
    ''' from 0 to 122.125, so any visible width in that span matches exactly one block and
    ''' writes Base Price once. A width of zero or less, above 122.125, or hidden writes nothing
    ''' and leaves the earlier Base Price in place.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R59677(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As System.Int32)
        If winProps.DV9_FrameWidthValue > 0 And IsVisible(winProps.D9_FrameWidthFree) Then
            ' All width boundaries are multiples of 1/8, which binary floating types and
            ' Decimal both hold exactly. A width entered at a boundary such as 59.375
            ' therefore lands in the lower band (1848), and 59.376 lands in the next one
            ' (2020).
            If winProps.DV9_FrameWidthValue <= 59.375 And IsVisible(winProps.D9_FrameWidthFree) Then
                Dim temp_BasePriceResolvedFormula_8690 As Single
                Dim rvalue_8690 As Single
                temp_BasePriceResolvedFormula_8690 = 0.0
                ' The running total starts at zero and adds a single constant, so the value
                ' written is that constant itself: 1848 for widths up to 59.375.
                temp_BasePriceResolvedFormula_8690 = temp_BasePriceResolvedFormula_8690 + 1848
                'Sets in simple mode when the root ruleset id points to a setmode=1 ruleset (and all the formulas/prices sets in the ruleset set setmode=1)
                rvalue_8690 = temp_BasePriceResolvedFormula_8690
                ' Operator "=" replaces Base Price outright rather than adding to it, so this
                ' price does not depend on earlier rules. The history gets the same value
                ' twice, once as the result and once as the rule value.
                winPMC.SetPriceModValue("Base Price", temp_BasePriceResolvedFormula_8690)
                AddPricingHistory("Base Price", temp_BasePriceResolvedFormula_8690, iUnit, , , , "=", 37467, rvalue_8690)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 59.375 And IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 70.375 And IsVisible(winProps.D9_FrameWidthFree) Then
                Dim temp_BasePriceResolvedFormula_8691 As Single
                Dim rvalue_8691 As Single
                temp_BasePriceResolvedFormula_8691 = 0.0
                temp_BasePriceResolvedFormula_8691 = temp_BasePriceResolvedFormula_8691 + 2020
                'Sets in simple mode when the root ruleset id points to a setmode=1 ruleset (and all the formulas/prices sets in the ruleset set setmode=1)
                rvalue_8691 = temp_BasePriceResolvedFormula_8691
                winPMC.SetPriceModValue("Base Price", temp_BasePriceResolvedFormula_8691)
                AddPricingHistory("Base Price", temp_BasePriceResolvedFormula_8691, iUnit, , , , "=", 59678, rvalue_8691)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 70.375 And IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 83.375 And IsVisible(winProps.D9_FrameWidthFree) Then
                Dim temp_BasePriceResolvedFormula_8692 As Single
                Dim rvalue_8692 As Single
                temp_BasePriceResolvedFormula_8692 = 0.0
                temp_BasePriceResolvedFormula_8692 = temp_BasePriceResolvedFormula_8692 + 2384
                'Sets in simple mode when the root ruleset id points to a setmode=1 ruleset (and all the formulas/prices sets in the ruleset set setmode=1)
                rvalue_8692 = temp_BasePriceResolvedFormula_8692
                winPMC.SetPriceModValue("Base Price", temp_BasePriceResolvedFormula_8692)
                AddPricingHistory("Base Price", temp_BasePriceResolvedFormula_8692, iUnit, , , , "=", 59679, rvalue_8692)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 83.375 And IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 91.625 And IsVisible(winProps.D9_FrameWidthFree) Then
                Dim temp_BasePriceResolvedFormula_8693 As Single
                Dim rvalue_8693 As Single
                temp_BasePriceResolvedFormula_8693 = 0.0
                temp_BasePriceResolvedFormula_8693 = temp_BasePriceResolvedFormula_8693 + 2990
                'Sets in simple mode when the root ruleset id points to a setmode=1 ruleset (and all the formulas/prices sets in the ruleset set setmode=1)
                rvalue_8693 = temp_BasePriceResolvedFormula_8693
                winPMC.SetPriceModValue("Base Price", temp_BasePriceResolvedFormula_8693)
                AddPricingHistory("Base Price", temp_BasePriceResolvedFormula_8693, iUnit, , , , "=", 59680, rvalue_8693)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 91.625 And IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 102.625 And IsVisible(winProps.D9_FrameWidthFree) Then
                Dim temp_BasePriceResolvedFormula_8694 As Single
                Dim rvalue_8694 As Single
                temp_BasePriceResolvedFormula_8694 = 0.0
                temp_BasePriceResolvedFormula_8694 = temp_BasePriceResolvedFormula_8694 + 3210
                'Sets in simple mode when the root ruleset id points to a setmode=1 ruleset (and all the formulas/prices sets in the ruleset set setmode=1)
                rvalue_8694 = temp_BasePriceResolvedFormula_8694
                winPMC.SetPriceModValue("Base Price", temp_BasePriceResolvedFormula_8694)
                AddPricingHistory("Base Price", temp_BasePriceResolvedFormula_8694, iUnit, , , , "=", 59681, rvalue_8694)
            End If
        End If
        ' The widest band stops at 122.125. A width of 122.2 matches no block, and Base Price
        ' keeps whatever value it had before.
        If winProps.DV9_FrameWidthValue > 102.625 And IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 122.125 And IsVisible(winProps.D9_FrameWidthFree) Then
                Dim temp_BasePriceResolvedFormula_8695 As Single
                Dim rvalue_8695 As Single
                temp_BasePriceResolvedFormula_8695 = 0.0
                temp_BasePriceResolvedFormula_8695 = temp_BasePriceResolvedFormula_8695 + 3602
                'Sets in simple mode when the root ruleset id points to a setmode=1 ruleset (and all the formulas/prices sets in the ruleset set setmode=1)
                rvalue_8695 = temp_BasePriceResolvedFormula_8695
                winPMC.SetPriceModValue("Base Price", temp_BasePriceResolvedFormula_8695)
                AddPricingHistory("Base Price", temp_BasePriceResolvedFormula_8695, iUnit, , , , "=", 59682, rvalue_8695)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Width table for heights in (79.5, 83.5]. Its prices match R59677 band for band (1848 up
    ''' to 3602), and only the history numbers differ. A price change meant for both height
    ''' tiers has to be made in both methods.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R59683(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As System.Int32)
        If winProps.DV9_FrameWidthValue > 0 And IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 59.375 And IsVisible(winProps.D9_FrameWidthFree) Then
                Dim temp_BasePriceResolvedFormula_8700 As Single
                Dim rvalue_8700 As Single
                temp_BasePriceResolvedFormula_8700 = 0.0
                temp_BasePriceResolvedFormula_8700 = temp_BasePriceResolvedFormula_8700 + 1848
                'Sets in simple mode when the root ruleset id points to a setmode=1 ruleset (and all the formulas/prices sets in the ruleset set setmode=1)
                rvalue_8700 = temp_BasePriceResolvedFormula_8700
                winPMC.SetPriceModValue("Base Price", temp_BasePriceResolvedFormula_8700)
                AddPricingHistory("Base Price", temp_BasePriceResolvedFormula_8700, iUnit, , , , "=", 59674, rvalue_8700)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 59.375 And IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 70.375 And IsVisible(winProps.D9_FrameWidthFree) Then
                Dim temp_BasePriceResolvedFormula_8701 As Single
                Dim rvalue_8701 As Single
                temp_BasePriceResolvedFormula_8701 = 0.0
                temp_BasePriceResolvedFormula_8701 = temp_BasePriceResolvedFormula_8701 + 2020
                'Sets in simple mode when the root ruleset id points to a setmode=1 ruleset (and all the formulas/prices sets in the ruleset set setmode=1)
                rvalue_8701 = temp_BasePriceResolvedFormula_8701
                winPMC.SetPriceModValue("Base Price", temp_BasePriceResolvedFormula_8701)
                AddPricingHistory("Base Price", temp_BasePriceResolvedFormula_8701, iUnit, , , , "=", 59688, rvalue_8701)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 70.375 And IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 83.375 And IsVisible(winProps.D9_FrameWidthFree) Then
                Dim temp_BasePriceResolvedFormula_8702 As Single
                Dim rvalue_8702 As Single
                temp_BasePriceResolvedFormula_8702 = 0.0
                temp_BasePriceResolvedFormula_8702 = temp_BasePriceResolvedFormula_8702 + 2384
                'Sets in simple mode when the root ruleset id points to a setmode=1 ruleset (and all the formulas/prices sets in the ruleset set setmode=1)
                rvalue_8702 = temp_BasePriceResolvedFormula_8702
                winPMC.SetPriceModValue("Base Price", temp_BasePriceResolvedFormula_8702)
                AddPricingHistory("Base Price", temp_BasePriceResolvedFormula_8702, iUnit, , , , "=", 59687, rvalue_8702)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 83.375 And IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 91.625 And IsVisible(winProps.D9_FrameWidthFree) Then
                Dim temp_BasePriceResolvedFormula_8703 As Single
                Dim rvalue_8703 As Single
                temp_BasePriceResolvedFormula_8703 = 0.0
                temp_BasePriceResolvedFormula_8703 = temp_BasePriceResolvedFormula_8703 + 2990
                'Sets in simple mode when the root ruleset id points to a setmode=1 ruleset (and all the formulas/prices sets in the ruleset set setmode=1)
                rvalue_8703 = temp_BasePriceResolvedFormula_8703
                winPMC.SetPriceModValue("Base Price", temp_BasePriceResolvedFormula_8703)
                AddPricingHistory("Base Price", temp_BasePriceResolvedFormula_8703, iUnit, , , , "=", 59686, rvalue_8703)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 91.625 And IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 102.625 And IsVisible(winProps.D9_FrameWidthFree) Then
                Dim temp_BasePriceResolvedFormula_8704 As Single
                Dim rvalue_8704 As Single
                temp_BasePriceResolvedFormula_8704 = 0.0
                temp_BasePriceResolvedFormula_8704 = temp_BasePriceResolvedFormula_8704 + 3210
                'Sets in simple mode when the root ruleset id points to a setmode=1 ruleset (and all the formulas/prices sets in the ruleset set setmode=1)
                rvalue_8704 = temp_BasePriceResolvedFormula_8704
                winPMC.SetPriceModValue("Base Price", temp_BasePriceResolvedFormula_8704)
                AddPricingHistory("Base Price", temp_BasePriceResolvedFormula_8704, iUnit, , , , "=", 59685, rvalue_8704)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 102.625 And IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 122.125 And IsVisible(winProps.D9_FrameWidthFree) Then
                Dim temp_BasePriceResolvedFormula_8705 As Single
                Dim rvalue_8705 As Single
                temp_BasePriceResolvedFormula_8705 = 0.0
                temp_BasePriceResolvedFormula_8705 = temp_BasePriceResolvedFormula_8705 + 3602
                'Sets in simple mode when the root ruleset id points to a setmode=1 ruleset (and all the formulas/prices sets in the ruleset set setmode=1)
                rvalue_8705 = temp_BasePriceResolvedFormula_8705
                winPMC.SetPriceModValue("Base Price", temp_BasePriceResolvedFormula_8705)
                AddPricingHistory("Base Price", temp_BasePriceResolvedFormula_8705, iUnit, , , , "=", 59684, rvalue_8705)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Height dispatcher with the same tiers as R59676 (0 to 79.5, then above 79.5 to 83.5). It
    ''' routes to the R59691 and R59703 tables and applies no glazing factor. Outside both
    ''' tiers, or with the height hidden, it changes nothing.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R59690(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As System.Int32)
        If winProps.DV8_FrameHeightValue > 0 And IsVisible(winProps.D8_FrameHeightFree) Then
            If winProps.DV8_FrameHeightValue <= 79.5 And IsVisible(winProps.D8_FrameHeightFree) Then
                GeneratePriceMods_PB4_R59691(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        ' The lower bound is tested first here, the opposite of R59676, but the combined
        ' condition is the same.
        If winProps.DV8_FrameHeightValue > 79.5 And IsVisible(winProps.D8_FrameHeightFree) Then
            If winProps.DV8_FrameHeightValue <= 83.5 And IsVisible(winProps.D8_FrameHeightFree) Then
                GeneratePriceMods_PB4_R59703(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Width table for the lower height tier reached from R59690. It uses the same six width
    ''' bands as R59677, priced 2102 to 4098 instead of 1848 to 3602.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R59691(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As System.Int32)
        ' The band edges here are identical to those in R59677 and R59683, so a width moves
        ' between price bands at the same points on every height route.
        If winProps.DV9_FrameWidthValue > 0 And IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 59.375 And IsVisible(winProps.D9_FrameWidthFree) Then
                Dim temp_BasePriceResolvedFormula_8706 As Single
                Dim rvalue_8706 As Single
                temp_BasePriceResolvedFormula_8706 = 0.0
                temp_BasePriceResolvedFormula_8706 = temp_BasePriceResolvedFormula_8706 + 2102
                'Sets in simple mode when the root ruleset id points to a setmode=1 ruleset (and all the formulas/prices sets in the ruleset set setmode=1)
                rvalue_8706 = temp_BasePriceResolvedFormula_8706
                winPMC.SetPriceModValue("Base Price", temp_BasePriceResolvedFormula_8706)
                AddPricingHistory("Base Price", temp_BasePriceResolvedFormula_8706, iUnit, , , , "=", 59689, rvalue_8706)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 59.375 And IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 70.375 And IsVisible(winProps.D9_FrameWidthFree) Then
                Dim temp_BasePriceResolvedFormula_8707 As Single
                Dim rvalue_8707 As Single
                temp_BasePriceResolvedFormula_8707 = 0.0
                temp_BasePriceResolvedFormula_8707 = temp_BasePriceResolvedFormula_8707 + 2294
                'Sets in simple mode when the root ruleset id points to a setmode=1 ruleset (and all the formulas/prices sets in the ruleset set setmode=1)
                rvalue_8707 = temp_BasePriceResolvedFormula_8707
                winPMC.SetPriceModValue("Base Price", temp_BasePriceResolvedFormula_8707)
                AddPricingHistory("Base Price", temp_BasePriceResolvedFormula_8707, iUnit, , , , "=", 59696, rvalue_8707)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 70.375 And IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 83.375 And IsVisible(winProps.D9_FrameWidthFree) Then
                Dim temp_BasePriceResolvedFormula_8708 As Single
                Dim rvalue_8708 As Single
                temp_BasePriceResolvedFormula_8708 = 0.0
                temp_BasePriceResolvedFormula_8708 = temp_BasePriceResolvedFormula_8708 + 2712
                'Sets in simple mode when the root ruleset id points to a setmode=1 ruleset (and all the formulas/prices sets in the ruleset set setmode=1)
                rvalue_8708 = temp_BasePriceResolvedFormula_8708
                winPMC.SetPriceModValue("Base Price", temp_BasePriceResolvedFormula_8708)
                AddPricingHistory("Base Price", temp_BasePriceResolvedFormula_8708, iUnit, , , , "=", 59695, rvalue_8708)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 83.375 And IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 91.625 And IsVisible(winProps.D9_FrameWidthFree) Then
                Dim temp_BasePriceResolvedFormula_8709 As Single
                Dim rvalue_8709 As Single
                temp_BasePriceResolvedFormula_8709 = 0.0
                temp_BasePriceResolvedFormula_8709 = temp_BasePriceResolvedFormula_8709 + 3402
                'Sets in simple mode when the root ruleset id points to a setmode=1 ruleset (and all the formulas/prices sets in the ruleset set setmode=1)
                rvalue_8709 = temp_BasePriceResolvedFormula_8709
                winPMC.SetPriceModValue("Base Price", temp_BasePriceResolvedFormula_8709)
                AddPricingHistory("Base Price", temp_BasePriceResolvedFormula_8709, iUnit, , , , "=", 59694, rvalue_8709)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 91.625 And IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 102.625 And IsVisible(winProps.D9_FrameWidthFree) Then
                Dim temp_BasePriceResolvedFormula_8710 As Single
                Dim rvalue_8710 As Single
                temp_BasePriceResolvedFormula_8710 = 0.0
                temp_BasePriceResolvedFormula_8710 = temp_BasePriceResolvedFormula_8710 + 3646
                'Sets in simple mode when the root ruleset id points to a setmode=1 ruleset (and all the formulas/prices sets in the ruleset set setmode=1)
                rvalue_8710 = temp_BasePriceResolvedFormula_8710
                winPMC.SetPriceModValue("Base Price", temp_BasePriceResolvedFormula_8710)
                AddPricingHistory("Base Price", temp_BasePriceResolvedFormula_8710, iUnit, , , , "=", 59693, rvalue_8710)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 102.625 And IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 122.125 And IsVisible(winProps.D9_FrameWidthFree) Then
                Dim temp_BasePriceResolvedFormula_8711 As Single
                Dim rvalue_8711 As Single
                temp_BasePriceResolvedFormula_8711 = 0.0
                temp_BasePriceResolvedFormula_8711 = temp_BasePriceResolvedFormula_8711 + 4098
                'Sets in simple mode when the root ruleset id points to a setmode=1 ruleset (and all the formulas/prices sets in the ruleset set setmode=1)
                rvalue_8711 = temp_BasePriceResolvedFormula_8711
                winPMC.SetPriceModValue("Base Price", temp_BasePriceResolvedFormula_8711)
                AddPricingHistory("Base Price", temp_BasePriceResolvedFormula_8711, iUnit, , , , "=", 59692, rvalue_8711)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Width table for heights in (79.5, 83.5] reached from R59690. Its prices match R59691
    ''' band for band, so the two must be changed together to keep both height tiers priced
    ''' alike.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB4_R59703(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As System.Int32)
        ' Same band edges and prices as R59691. A visible width in (0, 59.375] writes 2102
        ' here too.
        If winProps.DV9_FrameWidthValue > 0 And IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 59.375 And IsVisible(winProps.D9_FrameWidthFree) Then
                Dim temp_BasePriceResolvedFormula_8718 As Single
                Dim rvalue_8718 As Single
                temp_BasePriceResolvedFormula_8718 = 0.0
                temp_BasePriceResolvedFormula_8718 = temp_BasePriceResolvedFormula_8718 + 2102
                'Sets in simple mode when the root ruleset id points to a setmode=1 ruleset (and all the formulas/prices sets in the ruleset set setmode=1)
                rvalue_8718 = temp_BasePriceResolvedFormula_8718
                winPMC.SetPriceModValue("Base Price", temp_BasePriceResolvedFormula_8718)
                AddPricingHistory("Base Price", temp_BasePriceResolvedFormula_8718, iUnit, , , , "=", 59702, rvalue_8718)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 59.375 And IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 70.375 And IsVisible(winProps.D9_FrameWidthFree) Then
                Dim temp_BasePriceResolvedFormula_8719 As Single
                Dim rvalue_8719 As Single
                temp_BasePriceResolvedFormula_8719 = 0.0
                temp_BasePriceResolvedFormula_8719 = temp_BasePriceResolvedFormula_8719 + 2294
                'Sets in simple mode when the root ruleset id points to a setmode=1 ruleset (and all the formulas/prices sets in the ruleset set setmode=1)
                rvalue_8719 = temp_BasePriceResolvedFormula_8719
                winPMC.SetPriceModValue("Base Price", temp_BasePriceResolvedFormula_8719)
                AddPricingHistory("Base Price", temp_BasePriceResolvedFormula_8719, iUnit, , , , "=", 59701, rvalue_8719)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 70.375 And IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 83.375 And IsVisible(winProps.D9_FrameWidthFree) Then
                Dim temp_BasePriceResolvedFormula_8720 As Single
                Dim rvalue_8720 As Single
                temp_BasePriceResolvedFormula_8720 = 0.0
                temp_BasePriceResolvedFormula_8720 = temp_BasePriceResolvedFormula_8720 + 2712
                'Sets in simple mode when the root ruleset id points to a setmode=1 ruleset (and all the formulas/prices sets in the ruleset set setmode=1)
                rvalue_8720 = temp_BasePriceResolvedFormula_8720
                winPMC.SetPriceModValue("Base Price", temp_BasePriceResolvedFormula_8720)
                AddPricingHistory("Base Price", temp_BasePriceResolvedFormula_8720, iUnit, , , , "=", 59700, rvalue_8720)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 83.375 And IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 91.625 And IsVisible(winProps.D9_FrameWidthFree) Then
                Dim temp_BasePriceResolvedFormula_8721 As Single
                Dim rvalue_8721 As Single
                temp_BasePriceResolvedFormula_8721 = 0.0
                temp_BasePriceResolvedFormula_8721 = temp_BasePriceResolvedFormula_8721 + 3402
                'Sets in simple mode when the root ruleset id points to a setmode=1 ruleset (and all the formulas/prices sets in the ruleset set setmode=1)
                rvalue_8721 = temp_BasePriceResolvedFormula_8721
                winPMC.SetPriceModValue("Base Price", temp_BasePriceResolvedFormula_8721)
                AddPricingHistory("Base Price", temp_BasePriceResolvedFormula_8721, iUnit, , , , "=", 59699, rvalue_8721)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 91.625 And IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 102.625 And IsVisible(winProps.D9_FrameWidthFree) Then
                Dim temp_BasePriceResolvedFormula_8722 As Single
                Dim rvalue_8722 As Single
                temp_BasePriceResolvedFormula_8722 = 0.0
                temp_BasePriceResolvedFormula_8722 = temp_BasePriceResolvedFormula_8722 + 3646
                'Sets in simple mode when the root ruleset id points to a setmode=1 ruleset (and all the formulas/prices sets in the ruleset set setmode=1)
                rvalue_8722 = temp_BasePriceResolvedFormula_8722
                winPMC.SetPriceModValue("Base Price", temp_BasePriceResolvedFormula_8722)
                AddPricingHistory("Base Price", temp_BasePriceResolvedFormula_8722, iUnit, , , , "=", 59698, rvalue_8722)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 102.625 And IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 122.125 And IsVisible(winProps.D9_FrameWidthFree) Then
                Dim temp_BasePriceResolvedFormula_8723 As Single
                Dim rvalue_8723 As Single
                temp_BasePriceResolvedFormula_8723 = 0.0
                temp_BasePriceResolvedFormula_8723 = temp_BasePriceResolvedFormula_8723 + 4098
                'Sets in simple mode when the root ruleset id points to a setmode=1 ruleset (and all the formulas/prices sets in the ruleset set setmode=1)
                rvalue_8723 = temp_BasePriceResolvedFormula_8723
                winPMC.SetPriceModValue("Base Price", temp_BasePriceResolvedFormula_8723)
                AddPricingHistory("Base Price", temp_BasePriceResolvedFormula_8723, iUnit, , , , "=", 59697, rvalue_8723)
            End If
        End If
    End Sub

End Class
