' Price rules for door and window units, each reading answers from the unit's properties and
' writing named price modifiers. Each rule checks an answer string together with Me.IsVisible on
' its question, so a matching answer on a hidden question is ignored. Each write calls
' SetPriceModValue and then AddPricingHistory with the "=" operator, a numeric rule id and the
' same value twice. Within a method the If blocks run top to bottom, and a later match overwrites
' an earlier one for the same modifier, so block order sets the final price. Three methods write
' into the per-unit container passed as winPMC and record iUnit. One method writes into
' Me.m_CommonPriceMods and records no unit.
Option Strict Off
Option Explicit On

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    'Generated file only - do not modify

#Region "Generated File pared down to remove sub classes"

    ''' <summary>
    ''' Moves the painted-moulding charge onto the woodgrain-staining modifier when a matching paint
    ''' colour is chosen. Each of the five alternatives pairs a paint-scheme answer with a colour
    ''' answer that must start with "ST-", compared without regard to case, and every question
    ''' involved must be visible. String.IsNullOrEmpty is checked before StartsWith because calling
    ''' StartsWith on a Nothing answer would throw. The two If blocks below are independent, so
    ''' glass and Dynastie moulding can both be moved in one call.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R72893(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Set to the same value as fltSetModValue before every AddPricingHistory call, so the
        ' history gets that value in two argument slots.
        Dim fltAdd2ModVal As Single
        Dim fltSetModValue As Single
        '---Paint, Glass Moulding
        If (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso _
                Me.IsVisible(winProps.Q69_ColorFinish_ExteriorPaintColor) AndAlso _
                Not String.IsNullOrEmpty(winProps.QV72_ColorFinish_ExteriorColorAnswer) AndAlso _
                winProps.QV72_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                Me.IsVisible(winProps.Q72_ColorFinish_ExteriorColor)) OrElse _
            (winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso _
                Me.IsVisible(winProps.Q66_ColorFinish_Paint) AndAlso _
                Not String.IsNullOrEmpty(winProps.QV67_ColorFinish_PaintColorAnswer) AndAlso _
                winProps.QV67_ColorFinish_PaintColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                Me.IsVisible(winProps.Q67_ColorFinish_PaintColor)) OrElse _
            (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso _
                Me.IsVisible(winProps.Q69_ColorFinish_ExteriorPaintColor) AndAlso _
                winProps.QV81_ColorFinish_ExteriorGlassMouldingPaintingAnswer = "Paint" AndAlso _
                Me.IsVisible(winProps.Q81_ColorFinish_ExteriorGlassMouldingPainting) AndAlso _
                Not String.IsNullOrEmpty(winProps.QV79_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer) AndAlso _
                winProps.QV79_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                Me.IsVisible(winProps.Q79_ColorFinish_ExteriorGlassMouldingPaintColors)) OrElse _
            (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" AndAlso _
                Me.IsVisible(winProps.Q71_ColorFinish_InteriorPaintColor) AndAlso _
                Not String.IsNullOrEmpty(winProps.QV73_ColorFinish_InteriorColorAnswer) AndAlso _
                winProps.QV73_ColorFinish_InteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                Me.IsVisible(winProps.Q73_ColorFinish_InteriorColor)) OrElse _
            (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso _
                Me.IsVisible(winProps.Q71_ColorFinish_InteriorPaintColor) AndAlso _
                winProps.QV83_ColorFinish_InteriorGlassMouldingPaintingAnswer = "Paint" AndAlso _
                Me.IsVisible(winProps.Q83_ColorFinish_InteriorGlassMouldingPainting) AndAlso _
                Not String.IsNullOrEmpty(winProps.QV77_ColorFinish_InteriorGlassMouldingPaintColorsAnswer) AndAlso _
                winProps.QV77_ColorFinish_InteriorGlassMouldingPaintColorsAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                Me.IsVisible(winProps.Q77_ColorFinish_InteriorGlassMouldingPaintColors)) Then
            ' The paint amount must be read before it is zeroed below, or the staining modifier
            ' would receive 0.
            fltSetModValue = winPMC.GetPriceModValue("Paint - Glass Moulding")
            ' The staining price is twice the paint price. For example, a paint value of 40 gives
            ' 80.
            fltSetModValue = fltSetModValue * 2
            fltAdd2ModVal = fltSetModValue
            ' This replaces any staining value already in the container rather than adding to it.
            winPMC.SetPriceModValue("Woodgrain Staining - Glass Moulding", fltSetModValue)
            ' The first history entry records the new staining value under rule id 72842.
            AddPricingHistory("Woodgrain Staining - Glass Moulding", fltSetModValue, iUnit, , , , "=", 72842, fltAdd2ModVal, False)
            ' Zeroes the paint modifier so the moulding is not charged as both paint and staining.
            ' With the example above the result is paint 0 and staining 80.
            fltSetModValue = (0)
            fltAdd2ModVal = fltSetModValue
            winPMC.SetPriceModValue("Paint - Glass Moulding", fltSetModValue)
            AddPricingHistory("Paint - Glass Moulding", fltSetModValue, iUnit, , , , "=", 72894, fltAdd2ModVal, False)
        End If
        '---Paint, Dynastie Moulding
        If (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso _
                Me.IsVisible(winProps.Q69_ColorFinish_ExteriorPaintColor) AndAlso _
                Not String.IsNullOrEmpty(winProps.QV72_ColorFinish_ExteriorColorAnswer) AndAlso _
                winProps.QV72_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                Me.IsVisible(winProps.Q72_ColorFinish_ExteriorColor)) OrElse _
            (winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso _
                Me.IsVisible(winProps.Q66_ColorFinish_Paint) AndAlso _
                Not String.IsNullOrEmpty(winProps.QV67_ColorFinish_PaintColorAnswer) AndAlso _
                winProps.QV67_ColorFinish_PaintColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                Me.IsVisible(winProps.Q67_ColorFinish_PaintColor)) OrElse _
            (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso _
                Me.IsVisible(winProps.Q69_ColorFinish_ExteriorPaintColor) AndAlso _
                Not String.IsNullOrEmpty(winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer) AndAlso _
                winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                Me.IsVisible(winProps.Q78_ColorFinish_ExteriorSlabStandardColor)) OrElse _
            (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" AndAlso _
                Me.IsVisible(winProps.Q71_ColorFinish_InteriorPaintColor) AndAlso _
                Not String.IsNullOrEmpty(winProps.QV73_ColorFinish_InteriorColorAnswer) AndAlso _
                winProps.QV73_ColorFinish_InteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                Me.IsVisible(winProps.Q73_ColorFinish_InteriorColor)) OrElse _
            (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso _
                Me.IsVisible(winProps.Q71_ColorFinish_InteriorPaintColor) AndAlso _
                Not String.IsNullOrEmpty(winProps.QV76_ColorFinish_InteriorSlabColorAnswer) AndAlso _
                winProps.QV76_ColorFinish_InteriorSlabColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso _
                Me.IsVisible(winProps.Q76_ColorFinish_InteriorSlabColor)) Then
            ' This condition differs from the glass-moulding one only in the two "different
            ' colors" alternatives. Those test the slab colour answers (Q78 and Q76) instead of
            ' the glass-moulding painting and colour questions. The same read, double, move and
            ' zero sequence then runs on the Dynastie modifiers.
            fltSetModValue = winPMC.GetPriceModValue("Paint - Dynastie Moulding")
            fltSetModValue = fltSetModValue * 2
            fltAdd2ModVal = fltSetModValue
            ' The doubled value overwrites "Woodgrain Staining - Dynastie Moulding" before the
            ' paint modifier is zeroed. That order is needed because the paint value has already
            ' been captured in fltSetModValue.
            winPMC.SetPriceModValue("Woodgrain Staining - Dynastie Moulding", fltSetModValue)
            AddPricingHistory("Woodgrain Staining - Dynastie Moulding", fltSetModValue, iUnit, , , , "=", 72935, fltAdd2ModVal, False)
            fltSetModValue = (0)
            fltAdd2ModVal = fltSetModValue
            winPMC.SetPriceModValue("Paint - Dynastie Moulding", fltSetModValue)
            AddPricingHistory("Paint - Dynastie Moulding", fltSetModValue, iUnit, , , , "=", 72936, fltAdd2ModVal, False)
        End If
    End Sub

    ''' <summary>
    ''' Sets Base Price, Base Jamb Depth, Lite Price and Cut Out No Glass on the per-unit container.
    ''' Each modifier first gets an unconditional default and is then overwritten by whichever later
    ''' block matches. The glass-family and glazing answers are single strings, so at most one
    ''' glazing block can apply. Because of this, Base Price ends as the default or exactly one
    ''' override.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R76223(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fltSetModValue As Single
        Dim fltAdd2ModVal As Single
        '---Base Price
        If True Then
            ' The default Base Price is 718. It survives only when no later block matches. For
            ' example, a "Double Sealed Unit" with gaProps.iGAI equal to 2 keeps 718, because only
            ' the values 0 and 1 are tested below.
            fltSetModValue = (0)
            fltSetModValue = fltSetModValue + (718)
            fltAdd2ModVal = fltSetModValue
            winPMC.SetPriceModValue("Base Price", fltSetModValue)
            AddPricingHistory("Base Price", fltSetModValue, iUnit, , , , "=", 76222, fltAdd2ModVal, False)
        End If
        '---Base Price
        If winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" AndAlso _
                Me.IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily) Then
            ' "Bore No Glass" replaces the default with 779.
            fltSetModValue = (0)
            fltSetModValue = fltSetModValue + (779)
            fltAdd2ModVal = fltSetModValue
            winPMC.SetPriceModValue("Base Price", fltSetModValue)
            AddPricingHistory("Base Price", fltSetModValue, iUnit, , , , "=", 76224, fltAdd2ModVal, False)
        End If
        '---Base Price
        If winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso _
                Me.IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily) AndAlso _
                winProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Low E/Argon Vent" AndAlso _
                Me.IsVisible(winProps.Q117_DoorPanel_StandardGlazingMethod) Then
            ' "Standard Complete Line" glazed with "Low E/Argon Vent" replaces the default with
            ' 1186.
            fltSetModValue = (0)
            fltSetModValue = fltSetModValue + (1186)
            fltAdd2ModVal = fltSetModValue
            winPMC.SetPriceModValue("Base Price", fltSetModValue)
            AddPricingHistory("Base Price", fltSetModValue, iUnit, , , , "=", 76225, fltAdd2ModVal, False)
        End If
        '---Base Price
        If winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso _
                Me.IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily) AndAlso _
                winProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Mini-Blinds, Raise/Lower and Tilt, Low E" AndAlso _
                Me.IsVisible(winProps.Q117_DoorPanel_StandardGlazingMethod) Then
            fltSetModValue = (0)
            fltSetModValue = fltSetModValue + (1490)
            fltAdd2ModVal = fltSetModValue
            winPMC.SetPriceModValue("Base Price", fltSetModValue)
            AddPricingHistory("Base Price", fltSetModValue, iUnit, , , , "=", 76226, fltAdd2ModVal, False)
        End If
        '---Base Price
        If winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso _
                Me.IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily) AndAlso _
                winProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso _
                Me.IsVisible(winProps.Q117_DoorPanel_StandardGlazingMethod) AndAlso _
                (gaProps.iGAI = 0) Then
            ' "Double Sealed Unit" is split on gaProps.iGAI: 0 gives 988 here and 1 gives 1049 in
            ' the next block. The two values exclude each other, so the order of these two blocks
            ' does not matter.
            fltSetModValue = (0)
            fltSetModValue = fltSetModValue + (988)
            fltAdd2ModVal = fltSetModValue
            winPMC.SetPriceModValue("Base Price", fltSetModValue)
            AddPricingHistory("Base Price", fltSetModValue, iUnit, , , , "=", 76227, fltAdd2ModVal, False)
        End If
        '---Base Price
        If winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso _
                Me.IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily) AndAlso _
                winProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso _
                Me.IsVisible(winProps.Q117_DoorPanel_StandardGlazingMethod) AndAlso _
                (gaProps.iGAI = 1) Then
            fltSetModValue = (0)
            fltSetModValue = fltSetModValue + (1049)
            fltAdd2ModVal = fltSetModValue
            winPMC.SetPriceModValue("Base Price", fltSetModValue)
            AddPricingHistory("Base Price", fltSetModValue, iUnit, , , , "=", 76228, fltAdd2ModVal, False)
        End If
        '---Base Jamb Depth
        If True Then
            ' Base Jamb Depth is reset to 0 first. The next block raises it only for the standard
            ' 6 5/8 jamb answer. The doubled quote in that literal is VB's escape for one quote
            ' character in the compared text.
            fltSetModValue = (0)
            fltAdd2ModVal = fltSetModValue
            winPMC.SetPriceModValue("Base Jamb Depth", fltSetModValue)
            AddPricingHistory("Base Jamb Depth", fltSetModValue, iUnit, , , , "=", 76229, fltAdd2ModVal, False)
        End If
        '---Base Jamb Depth
        If winProps.QV4_Frame_JambWidthAnswer = "6 5/8"" (Standard Jamb Width - No Extension)" AndAlso _
                Me.IsVisible(winProps.Q4_Frame_JambWidth) Then
            ' A visible standard-jamb answer sets Base Jamb Depth to 179, while any other answer
            ' leaves the 0 from the block above.
            fltSetModValue = (0)
            fltSetModValue = fltSetModValue + (179)
            fltAdd2ModVal = fltSetModValue
            winPMC.SetPriceModValue("Base Jamb Depth", fltSetModValue)
            AddPricingHistory("Base Jamb Depth", fltSetModValue, iUnit, , , , "=", 76230, fltAdd2ModVal, False)
        End If
        '---Lite Price
        If True Then
            ' Lite Price and Cut Out No Glass are both forced to 0 for this unit, whatever the
            ' glass family. They are recorded under rule ids 76231 and 76233.
            fltSetModValue = (0)
            fltAdd2ModVal = fltSetModValue
            winPMC.SetPriceModValue("Lite Price", fltSetModValue)
            AddPricingHistory("Lite Price", fltSetModValue, iUnit, , , , "=", 76231, fltAdd2ModVal, False)
            fltSetModValue = (0)
            fltAdd2ModVal = fltSetModValue
            winPMC.SetPriceModValue("Cut Out No Glass", fltSetModValue)
            AddPricingHistory("Cut Out No Glass", fltSetModValue, iUnit, , , , "=", 76233, fltAdd2ModVal, False)
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as the method above, with different defaults and prices. Lite Price and Base
    ''' Jamb Depth are zeroed first, then Base Price gets a default of 1005 that the glazing blocks
    ''' may overwrite. Cut Out No Glass is written only for "Bore No Glass", so for other answers it
    ''' keeps whatever the container already holds.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R76206(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fltSetModValue As Single
        Dim fltAdd2ModVal As Single
        '---Lite Price
        If True Then
            ' Lite Price and Base Jamb Depth are reset in one unconditional block so the jamb rule
            ' below starts from 0.
            fltSetModValue = (0)
            fltAdd2ModVal = fltSetModValue
            winPMC.SetPriceModValue("Lite Price", fltSetModValue)
            AddPricingHistory("Lite Price", fltSetModValue, iUnit, , , , "=", 76217, fltAdd2ModVal, False)
            '---Base Jamb Depth
            fltSetModValue = (0)
            fltAdd2ModVal = fltSetModValue
            winPMC.SetPriceModValue("Base Jamb Depth", fltSetModValue)
            AddPricingHistory("Base Jamb Depth", fltSetModValue, iUnit, , , , "=", 76211, fltAdd2ModVal, False)
        End If
        '---Base Jamb Depth
        If winProps.QV4_Frame_JambWidthAnswer = "6 5/8"" (Standard Jamb Width - No Extension)" AndAlso _
                Me.IsVisible(winProps.Q4_Frame_JambWidth) Then
            ' The standard jamb answer sets Base Jamb Depth to 133 here, compared with 179 in the
            ' method above.
            fltSetModValue = (0)
            fltSetModValue = fltSetModValue + (133)
            fltAdd2ModVal = fltSetModValue
            winPMC.SetPriceModValue("Base Jamb Depth", fltSetModValue)
            AddPricingHistory("Base Jamb Depth", fltSetModValue, iUnit, , , , "=", 76212, fltAdd2ModVal, False)
        End If
        '---Base Price
        If True Then
            ' Default Base Price of 1005. This includes "Bore No Glass", which has no Base Price
            ' override in this method.
            fltSetModValue = (0)
            fltSetModValue = fltSetModValue + (1005)
            fltAdd2ModVal = fltSetModValue
            winPMC.SetPriceModValue("Base Price", fltSetModValue)
            AddPricingHistory("Base Price", fltSetModValue, iUnit, , , , "=", 76205, fltAdd2ModVal, False)
        End If
        '---Base Price
        If winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso _
                Me.IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily) AndAlso _
                winProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Low E/Argon Vent" AndAlso _
                Me.IsVisible(winProps.Q117_DoorPanel_StandardGlazingMethod) Then
            ' "Low E/Argon Vent" gives 1436.
            fltSetModValue = (0)
            fltSetModValue = fltSetModValue + (1436)
            fltAdd2ModVal = fltSetModValue
            winPMC.SetPriceModValue("Base Price", fltSetModValue)
            AddPricingHistory("Base Price", fltSetModValue, iUnit, , , , "=", 76207, fltAdd2ModVal, False)
        End If
        '---Base Price
        If winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso _
                Me.IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily) AndAlso _
                winProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso _
                Me.IsVisible(winProps.Q117_DoorPanel_StandardGlazingMethod) Then
            ' Any visible "Double Sealed Unit" gives 1231. This value can still be replaced by the
            ' iGAI/iGPI block further down, since that block runs later.
            fltSetModValue = (0)
            fltSetModValue = fltSetModValue + (1231)
            fltAdd2ModVal = fltSetModValue
            winPMC.SetPriceModValue("Base Price", fltSetModValue)
            AddPricingHistory("Base Price", fltSetModValue, iUnit, , , , "=", 76208, fltAdd2ModVal, False)
        End If
        '---Base Price
        If winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso _
                Me.IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily) AndAlso _
                winProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Mini-Blinds, Raise/Lower and Tilt, Low E" AndAlso _
                Me.IsVisible(winProps.Q117_DoorPanel_StandardGlazingMethod) Then
            ' The mini-blind glazing gives 1892. It cannot combine with the Double Sealed Unit
            ' blocks because the glazing answer is a single string.
            fltSetModValue = (0)
            fltSetModValue = fltSetModValue + (1892)
            fltAdd2ModVal = fltSetModValue
            winPMC.SetPriceModValue("Base Price", fltSetModValue)
            AddPricingHistory("Base Price", fltSetModValue, iUnit, , , , "=", 85630, fltAdd2ModVal, False)
        End If
        '---Base Price
        If winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso _
                Me.IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily) AndAlso _
                winProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso _
                Me.IsVisible(winProps.Q117_DoorPanel_StandardGlazingMethod) AndAlso _
                (gaProps.iGAI = 1) AndAlso _
                (winProps.iGPI = 1) Then
            ' Overrides the 1231 above when both gaProps.iGAI and winProps.iGPI are 1. For
            ' example, a Double Sealed Unit with iGAI 1 and iGPI 1 ends at 1296, while iGAI 1 with
            ' iGPI 0 stays at 1231.
            fltSetModValue = (0)
            fltSetModValue = fltSetModValue + (1296)
            fltAdd2ModVal = fltSetModValue
            winPMC.SetPriceModValue("Base Price", fltSetModValue)
            AddPricingHistory("Base Price", fltSetModValue, iUnit, , , , "=", 85627, fltAdd2ModVal, False)
        End If
        '---Cut Out No Glass
        If winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass" AndAlso _
                Me.IsVisible(winProps.Q108_DoorPanel_DoorGlassFamily) Then
            ' Sets Cut Out No Glass to 23, and only when "Bore No Glass" is visible. There is no
            ' reset in this method for other answers.
            fltSetModValue = (0)
            fltSetModValue = fltSetModValue + (23)
            fltAdd2ModVal = fltSetModValue
            winPMC.SetPriceModValue("Cut Out No Glass", fltSetModValue)
            AddPricingHistory("Cut Out No Glass", fltSetModValue, iUnit, , , , "=", 76209, fltAdd2ModVal, False)
        End If
    End Sub

    ''' <summary>
    ''' Frame and sill prices written to Me.m_CommonPriceMods rather than to a per-unit container,
    ''' so this method takes no winPMC or iUnit. Its history calls leave the unit argument out. In
    ''' the multi-line conditions AndAlso binds tighter than OrElse, so each brickmould answer is
    ''' tested together with its own visibility check. Sill Type Price is reset to 0 here, but the
    ''' brickmould and capping modifiers are written only when an answer matches.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R76214(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8)
        Dim fltSetModValue As Single
        Dim fltAdd2ModVal As Single
        '---Sill Type Price
        If True Then
            ' Sill Type Price is set to 0 unconditionally, and this method has no rule that raises
            ' it.
            fltSetModValue = (0)
            fltAdd2ModVal = fltSetModValue
            Me.m_CommonPriceMods.SetPriceModValue("Sill Type Price", fltSetModValue)
            AddPricingHistory("Sill Type Price", fltSetModValue, , , , , "=", 76210, fltAdd2ModVal, False)
        End If
        '---Brickmould or Nail Fin Price
        If winProps.QV22_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 2""" AndAlso _
                Me.IsVisible(winProps.Q22_Frame_BrickmouldorNailFin) OrElse _
                winProps.QV22_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, 1 1/2""" AndAlso _
                Me.IsVisible(winProps.Q22_Frame_BrickmouldorNailFin) OrElse _
                winProps.QV22_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould, Ext Sill 1 1/4""" AndAlso _
                Me.IsVisible(winProps.Q22_Frame_BrickmouldorNailFin) OrElse _
                winProps.QV22_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""" AndAlso _
                Me.IsVisible(winProps.Q22_Frame_BrickmouldorNailFin) OrElse _
                winProps.QV22_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""" AndAlso _
                Me.IsVisible(winProps.Q22_Frame_BrickmouldorNailFin) Then
            ' Any of the five PVC brickmould answers prices Brickmould or Nail Fin at 323. Because
            ' the answer is one string, at most one of these alternatives, or the wood block
            ' below, can match.
            fltSetModValue = (0)
            fltSetModValue = fltSetModValue + (323)
            fltAdd2ModVal = fltSetModValue
            Me.m_CommonPriceMods.SetPriceModValue("Brickmould or Nail Fin Price", fltSetModValue)
            AddPricingHistory("Brickmould or Nail Fin Price", fltSetModValue, , , , , "=", 76213, fltAdd2ModVal, False)
        End If
        '---PVC Exterior Capping
        If winProps.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC" AndAlso _
                Me.IsVisible(winProps.Q25_Frame_ExteriorFrameMaterial) Then
            ' A visible "PVC" exterior frame material adds a separate PVC Exterior Capping
            ' modifier of 99. It is independent of the brickmould choice.
            fltSetModValue = (0)
            fltSetModValue = fltSetModValue + (99)
            fltAdd2ModVal = fltSetModValue
            Me.m_CommonPriceMods.SetPriceModValue("PVC Exterior Capping", fltSetModValue)
            AddPricingHistory("PVC Exterior Capping", fltSetModValue, , , , , "=", 76216, fltAdd2ModVal, False)
        End If
        '---Brickmould or Nail Fin Price
        If winProps.QV22_Frame_BrickmouldorNailFinAnswer = "2"" Wood Brickmould" AndAlso _
                Me.IsVisible(winProps.Q22_Frame_BrickmouldorNailFin) OrElse _
                winProps.QV22_Frame_BrickmouldorNailFinAnswer = "Wood Brickmould, 1 1/2""" AndAlso _
                Me.IsVisible(winProps.Q22_Frame_BrickmouldorNailFin) Then
            ' The two wood brickmould answers price the same modifier at 266. If neither block
            ' matches, Brickmould or Nail Fin is not written and keeps its existing value in the
            ' common container.
            fltSetModValue = (0)
            fltSetModValue = fltSetModValue + (266)
            fltAdd2ModVal = fltSetModValue
            Me.m_CommonPriceMods.SetPriceModValue("Brickmould or Nail Fin Price", fltSetModValue)
            AddPricingHistory("Brickmould or Nail Fin Price", fltSetModValue, , , , , "=", 76215, fltAdd2ModVal, False)
        End If
    End Sub
#End Region

End Class
