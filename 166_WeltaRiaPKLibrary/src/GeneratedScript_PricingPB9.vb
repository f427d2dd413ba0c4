' Prices one window unit's options for this price book by checking configuration answers and
' writing named price modifiers into the unit's PriceModContainer. A step fires only when its
' answer text matches and its question is visible. Each step sets a fixed amount, sets a
' width-based table lookup from DataAccess.LookupPricingDim, adds a lookup to a modifier's current
' value, or multiplies a modifier's current value by a factor. Some answer groups are handed to
' other GeneratePriceMods_PB9_R methods, which get the same arguments and container. Every change
' is logged through AddPricingHistory. Block order matters because the additive and multiplying
' steps read values that earlier steps or delegated routines left in the container.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region " Price Book Generated Method "

    ''' <summary>
    ''' Runs all of its rules in a fixed order against one window's answers, sharing winPMC with the
    ''' routines it calls. iUnit is passed unchanged to each delegated call and history entry, so
    ''' everything this method records is tied to the same unit.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77037(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Every block reuses these two scratch values and sets fVal before using it. fValDim1
        ' keeps the step's own contribution (the amount, lookup result or factor), while fVal ends
        ' as the value stored. The two differ only in the "+" and "x" blocks.
        Dim fVal, fValDim1 As Single
        ' One variable is passed to every LookupPricingDim call in this method, and no code here
        ' reads it after a lookup.
        Dim iDimCode As ParadigmPlus.Data.PricingReturnCodes

        ' Answers are matched as exact strings, so spelling and case must match the answer text
        ' exactly. The IsVisible test keeps an answer left on a hidden question from being priced.
        ' Here fVal becomes 0 + 61 = 61, and "=" replaces any earlier Half Door value.
        If winProps.QV37_Frame_CompleteDoorAnswer = "Half Door (1 Set of Panel)" AndAlso IsVisible(winProps.Q37_Frame_CompleteDoor) Then
            Dim sPriceMod As String = "Half Door"
            'Price Mod Part, Add Half Door $61
            fVal = 0
            fVal += 61
            fValDim1 = fVal
            winPMC.SetPriceModValue(sPriceMod, fVal)
            ' The history entry records the modifier name, its resulting value, the unit, the
            ' operator ("=" replace, "+" add, "x" multiply), a numeric rule code and the step's
            ' own value.
            AddPricingHistory(sPriceMod, fVal, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 77900, fValDim1, False)
        End If

        ' Six single or mixed glazing answers go to one routine, and "Thermo Exterior & Interior"
        ' goes to another below. A question holds one answer at a time, so at most one of the two
        ' routines runs.
        If (winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse _
        (winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse _
        (winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse _
        (winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse _
        (winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) OrElse _
        (winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
            Call GeneratePriceMods_PB9_R77067(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If (winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
            Call GeneratePriceMods_PB9_R77068(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' AndAlso binds tighter than OrElse, so this reads as (exterior brown and interior white)
        ' or (exterior white and interior brown). Both pairings use the same Brown and White
        ' table, keyed on the unit's width, and the result replaces the Color Options value.
        If (winProps.QV38_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" AndAlso IsVisible(winProps.Q38_BaseColor_ExteriorAluminumBaseColor)) AndAlso (winProps.QV39_BaseColor_InteriorAluminumBaseColorAnswer = "White #141" AndAlso IsVisible(winProps.Q39_BaseColor_InteriorAluminumBaseColor)) OrElse _
        (winProps.QV38_BaseColor_ExteriorAluminumBaseColorAnswer = "White #137 (Cream)" AndAlso IsVisible(winProps.Q38_BaseColor_ExteriorAluminumBaseColor)) AndAlso (winProps.QV39_BaseColor_InteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" AndAlso IsVisible(winProps.Q39_BaseColor_InteriorAluminumBaseColor)) Then
            Dim sPriceMod As String = "Color Options"
            'Price Mod Part, Lookup Slider 2plus2 Color Option Brown and White
            fVal = winPMC.ContainingUnit.Width
            fVal = DataAccess.LookupPricingDim("Slider 2plus2 Color Option Brown and White", "0", fVal, 0, iDimCode, m_iPriceBookID)
            fValDim1 = fVal
            winPMC.SetPriceModValue(sPriceMod, fVal)
            AddPricingHistory(sPriceMod, fVal, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 77944, fValDim1, False)
        End If

        ' Both OrElse branches test the same pair, so this fires only when exterior and interior
        ' are both Commercial Brown. It cannot fire together with the block above, whose interior
        ' colour is White #141 or whose exterior is White #137.
        If (winProps.QV38_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" AndAlso IsVisible(winProps.Q38_BaseColor_ExteriorAluminumBaseColor)) AndAlso (winProps.QV39_BaseColor_InteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" AndAlso IsVisible(winProps.Q39_BaseColor_InteriorAluminumBaseColor)) OrElse _
        (winProps.QV38_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" AndAlso IsVisible(winProps.Q38_BaseColor_ExteriorAluminumBaseColor)) AndAlso (winProps.QV39_BaseColor_InteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" AndAlso IsVisible(winProps.Q39_BaseColor_InteriorAluminumBaseColor)) Then
            Dim sPriceMod As String = "Color Options"
            'Price Mod Part, Lookup Slider 2plus2 Color Option Commercial Brown
            fVal = winPMC.ContainingUnit.Width
            fVal = DataAccess.LookupPricingDim("Slider 2plus2 Color Option Commercial Brown", "0", fVal, 0, iDimCode, m_iPriceBookID)
            fValDim1 = fVal
            winPMC.SetPriceModValue(sPriceMod, fVal)
            AddPricingHistory(sPriceMod, fVal, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 77945, fValDim1, False)
        End If

        ' The iPType value picks which routine prices this group: 24 or 25 use one routine and 26
        ' uses another. A second pair of routines for the same type split runs after the V-Groove
        ' blocks.
        If winProps.iPType = 24 OrElse winProps.iPType = 25 Then
            Call GeneratePriceMods_PB9_R77855(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.iPType = 26 Then
            Call GeneratePriceMods_PB9_R77856(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Exterior V-Groove glass is priced from the standard table unless iPType is 26, which
        ' uses the Quad table. Either way the value is set with "=", which clears any earlier
        ' V-Groove Glass amount before the interior step below adds to it.
        If winProps.iPType <> 26 AndAlso winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q7_Glass_ExteriorPanelGlassType) Then
            Dim sPriceMod As String = "V-Groove Glass"
            'Price Mod Part, Lookup Slider 2plus2 Glass Option Vgroove
            fVal = winPMC.ContainingUnit.Width
            fVal = DataAccess.LookupPricingDim("Slider 2plus2 Glass Option Vgroove", "0", fVal, 0, iDimCode, m_iPriceBookID)
            fValDim1 = fVal
            winPMC.SetPriceModValue(sPriceMod, fVal)
            AddPricingHistory(sPriceMod, fVal, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 79036, fValDim1, False)
        End If

        If winProps.iPType = 26 AndAlso winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q7_Glass_ExteriorPanelGlassType) Then
            Dim sPriceMod As String = "V-Groove Glass"
            'Price Mod Part, Lookup Slider 2plus2 Glass Option Vgroove Quad
            fVal = winPMC.ContainingUnit.Width
            fVal = DataAccess.LookupPricingDim("Slider 2plus2 Glass Option Vgroove Quad", "0", fVal, 0, iDimCode, m_iPriceBookID)
            fValDim1 = fVal
            winPMC.SetPriceModValue(sPriceMod, fVal)
            AddPricingHistory(sPriceMod, fVal, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 79037, fValDim1, False)
        End If

        ' Interior V-Groove adds onto whatever V-Groove Glass already holds. For example, if the
        ' exterior lookup stored 40 and this lookup gives 40, fValDim1 is 40 and the stored total
        ' is 80. This block must stay after the exterior block, or the exterior "=" would wipe the
        ' interior amount.
        If winProps.iPType <> 26 AndAlso winProps.QV8_Glass_InteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q8_Glass_InteriorPanelGlassType) Then
            Dim sPriceMod As String = "V-Groove Glass"
            'Price Mod Part, Add Vgroove Interior Glass Element Slider 2plus2 Glass Option Vgroove
            fVal = winPMC.ContainingUnit.Width
            fVal = DataAccess.LookupPricingDim("Slider 2plus2 Glass Option Vgroove", "0", fVal, 0, iDimCode, m_iPriceBookID)
            fValDim1 = fVal
            fVal += winPMC.GetPriceModValue(sPriceMod)
            winPMC.SetPriceModValue(sPriceMod, fVal)
            AddPricingHistory(sPriceMod, fVal, iUnit, -1, SubUnitTypes.NotSpecified, -1, "+", 79038, fValDim1, False)
        End If

        ' This is the same additive step as above, but for iPType 26 using the Quad table. Only
        ' one of the two interior blocks can fire, because iPType is either 26 or not.
        If winProps.iPType = 26 AndAlso winProps.QV8_Glass_InteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q8_Glass_InteriorPanelGlassType) Then
            Dim sPriceMod As String = "V-Groove Glass"
            'Price Mod Part, Add Vgroove Interior Glass Element Slider 2plus2 Glass Option Vgroove Quad
            fVal = winPMC.ContainingUnit.Width
            fVal = DataAccess.LookupPricingDim("Slider 2plus2 Glass Option Vgroove Quad", "0", fVal, 0, iDimCode, m_iPriceBookID)
            fValDim1 = fVal
            fVal += winPMC.GetPriceModValue(sPriceMod)
            winPMC.SetPriceModValue(sPriceMod, fVal)
            AddPricingHistory(sPriceMod, fVal, iUnit, -1, SubUnitTypes.NotSpecified, -1, "+", 79039, fValDim1, False)
        End If

        ' A second split by iPType. It runs after the glass steps, so these routines see any
        ' V-Groove Glass value stored above.
        If winProps.iPType = 24 OrElse winProps.iPType = 25 Then
            Call GeneratePriceMods_PB9_R77857(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.iPType = 26 Then
            Call GeneratePriceMods_PB9_R77858(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' The custom condition is computed lazily and cached on winProps. The first call evaluates
        ' it and clears the NotSet flag, and later uses of the same winProps reuse the stored
        ' result. It must be filled in before the test on the next block reads it.
        If winProps.CFNotSet_IsTypicalGrillePattern Then
            winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsTypicalGrillePattern = False
        End If

        If winProps.CF_IsTypicalGrillePattern Then
            Call GeneratePriceMods_PB9_R77072(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' This reads as (loose extension and visible) or (attached extension and visible), so both
        ' the loose and the attached 1 1/4" extension are priced from the same width-based table.
        ' A doubled quote inside a string literal stands for one inch mark.
        If winProps.QV28_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension - Loose" AndAlso IsVisible(winProps.Q28_Frame_AnodizedSillExtension) OrElse winProps.QV28_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension" AndAlso IsVisible(winProps.Q28_Frame_AnodizedSillExtension) Then
            Dim sPriceMod As String = "Sill Extension"
            'Price Mod Part, Lookup Slider 2Plus2 Clear Anodized Sill Extension
            fVal = winPMC.ContainingUnit.Width
            fVal = DataAccess.LookupPricingDim("Slider 2Plus2 Clear Anodized Sill Extension", "0", fVal, 0, iDimCode, m_iPriceBookID)
            fValDim1 = fVal
            winPMC.SetPriceModValue(sPriceMod, fVal)
            AddPricingHistory(sPriceMod, fVal, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78053, fValDim1, False)
        End If

        ' Three PVC brickmould variants (nail fin, J-trim, plain) share the REG, NF or J table.
        ' This block and the two after it all set "Brickmould" with "=", and each tests a
        ' different answer, so at most one of them stores a value.
        If winProps.QV27_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin) OrElse _
        winProps.QV27_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin) OrElse _
        winProps.QV27_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin) Then
            Dim sPriceMod As String = "Brickmould"
            'Price Mod Part, Lookup Slider 2Plus2 Brickmould REG, NF or J
            fVal = winPMC.ContainingUnit.Width
            fVal = DataAccess.LookupPricingDim("Slider 2Plus2 Brickmould REG, NF or J", "0", fVal, 0, iDimCode, m_iPriceBookID)
            fValDim1 = fVal
            winPMC.SetPriceModValue(sPriceMod, fVal)
            AddPricingHistory(sPriceMod, fVal, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78054, fValDim1, False)
        End If

        ' Both PVC capped wood brickmould answers listed here, the 1 1/4" sill and the 1 1/2"
        ' size, use the WOOD CAPPED table.
        If winProps.QV27_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin) OrElse _
        winProps.QV27_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, 1 1/2""" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin) Then
            Dim sPriceMod As String = "Brickmould"
            'Price Mod Part, Lookup Slider 2Plus2 Brickmould WOOD CAPPED
            fVal = winPMC.ContainingUnit.Width
            fVal = DataAccess.LookupPricingDim("Slider 2Plus2 Brickmould WOOD CAPPED", "0", fVal, 0, iDimCode, m_iPriceBookID)
            fValDim1 = fVal
            winPMC.SetPriceModValue(sPriceMod, fVal)
            AddPricingHistory(sPriceMod, fVal, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78055, fValDim1, False)
        End If

        ' The 2" sill capped wood brickmould has its own table. Its answer is also one of the
        ' exclusions in the brown multiplier below, so this price is not scaled by 1.35.
        If winProps.QV27_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 2""" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin) Then
            Dim sPriceMod As String = "Brickmould"
            'Price Mod Part, Lookup Slider 2Plus2 Brickmould WOOD CAPPED 2inch
            fVal = winPMC.ContainingUnit.Width
            fVal = DataAccess.LookupPricingDim("Slider 2Plus2 Brickmould WOOD CAPPED 2inch", "0", fVal, 0, iDimCode, m_iPriceBookID)
            fValDim1 = fVal
            winPMC.SetPriceModValue(sPriceMod, fVal)
            AddPricingHistory(sPriceMod, fVal, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78056, fValDim1, False)
        End If

        ' Exterior aluminium capping is priced only when the exterior frame material is aluminium
        ' capped, with a separate table for each base colour. Any other exterior colour leaves
        ' Exterior Capping unchanged here.
        If winProps.QV38_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" AndAlso IsVisible(winProps.Q38_BaseColor_ExteriorAluminumBaseColor) AndAlso winProps.QV40_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside" AndAlso IsVisible(winProps.Q40_Frame_ExteriorFrameMaterial) Then
            Dim sPriceMod As String = "Exterior Capping"
            'Price Mod Part, Lookup Slider 2plus2 Ext Aluminium Brown
            fVal = winPMC.ContainingUnit.Width
            fVal = DataAccess.LookupPricingDim("Slider 2plus2 Ext Aluminium Brown", "0", fVal, 0, iDimCode, m_iPriceBookID)
            fValDim1 = fVal
            winPMC.SetPriceModValue(sPriceMod, fVal)
            AddPricingHistory(sPriceMod, fVal, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78057, fValDim1, False)
        End If

        ' This is the white counterpart of the block above. Both set the same modifier, and the
        ' colour answers exclude each other, so at most one fires.
        If winProps.QV40_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside" AndAlso IsVisible(winProps.Q40_Frame_ExteriorFrameMaterial) AndAlso winProps.QV38_BaseColor_ExteriorAluminumBaseColorAnswer = "White #137 (Cream)" AndAlso IsVisible(winProps.Q38_BaseColor_ExteriorAluminumBaseColor) Then
            Dim sPriceMod As String = "Exterior Capping"
            'Price Mod Part, Lookup Slider 2plus2 Ext Aluminium White
            fVal = winPMC.ContainingUnit.Width
            fVal = DataAccess.LookupPricingDim("Slider 2plus2 Ext Aluminium White", "0", fVal, 0, iDimCode, m_iPriceBookID)
            fValDim1 = fVal
            winPMC.SetPriceModValue(sPriceMod, fVal)
            AddPricingHistory(sPriceMod, fVal, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78058, fValDim1, False)
        End If

        ' The fixed interior jamb extension answers are split by width into two delegated
        ' routines: 8 1/2" and 9 1/2" go to this one, and 10" and 10 1/4" go to the next.
        If winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "8 1/2"" Extended to Interior" AndAlso IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth) OrElse _
        winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "9 1/2"" Extended to Interior" AndAlso IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth) Then
            Call GeneratePriceMods_PB9_R77263(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "10"" (Extended to Interior)" AndAlso IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth) OrElse _
        winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "10 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth) Then
            Call GeneratePriceMods_PB9_R77264(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Custom jamb widths are priced by range. Values from 0.5 to 2 inclusive go to this
        ' routine, so exactly 2 lands here. Values above 2 up to 12 go to the next routine, so
        ' 2.25 lands there. Values below 0.5 or above 12 trigger neither.
        If winProps.QV32_Frame_CustomInteriorJambExtensionWidthFloatValue >= 0.5 AndAlso IsVisible(winProps.Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric) AndAlso winProps.QV32_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2 AndAlso IsVisible(winProps.Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric) Then
            Call GeneratePriceMods_PB9_R77265(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.QV32_Frame_CustomInteriorJambExtensionWidthFloatValue > 2 AndAlso IsVisible(winProps.Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric) AndAlso winProps.QV32_Frame_CustomInteriorJambExtensionWidthFloatValue <= 12 AndAlso IsVisible(winProps.Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric) Then
            Call GeneratePriceMods_PB9_R77266(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' The 3-sides answer is matched as "3 sides" in lower case, while the 4-sides answer uses
        ' "4 Sides". Each must match the stored answer text exactly.
        If winProps.QV17_Frame_InteriorPVCJTrim34Answer = "3 sides" AndAlso IsVisible(winProps.Q17_Frame_InteriorPVCJTrim34) Then
            Dim sPriceMod As String = "Interior PVC J Trim"
            'Price Mod Part, Lookup Slider 2Plus2 Int J 3 Sides
            fVal = winPMC.ContainingUnit.Width
            fVal = DataAccess.LookupPricingDim("Slider 2Plus2 Int J 3 Sides", "0", fVal, 0, iDimCode, m_iPriceBookID)
            fValDim1 = fVal
            winPMC.SetPriceModValue(sPriceMod, fVal)
            AddPricingHistory(sPriceMod, fVal, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78059, fValDim1, False)
        End If

        ' This sets the same modifier as the block above, and since the answers are distinct only
        ' one of the two can fire.
        If winProps.QV17_Frame_InteriorPVCJTrim34Answer = "4 Sides" AndAlso IsVisible(winProps.Q17_Frame_InteriorPVCJTrim34) Then
            Dim sPriceMod As String = "Interior PVC J Trim"
            'Price Mod Part, Lookup Slider 2Plus2 Int J 4 Sides
            fVal = winPMC.ContainingUnit.Width
            fVal = DataAccess.LookupPricingDim("Slider 2Plus2 Int J 4 Sides", "0", fVal, 0, iDimCode, m_iPriceBookID)
            fValDim1 = fVal
            winPMC.SetPriceModValue(sPriceMod, fVal)
            AddPricingHistory(sPriceMod, fVal, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78060, fValDim1, False)
        End If

        ' Brown exterior scales the Brickmould value by 1.35 for every visible brickmould answer
        ' except wood 1 1/4", "None", "Unanswered" and capped wood 2". For example, a stored 200
        ' becomes 1.35 x 200 = 270, and history records the factor 1.35. This block must follow
        ' the Brickmould lookups, because it reads whatever value they left.
        If winProps.QV27_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, Ext Sill 1 1/4""" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin) AndAlso winProps.QV27_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin) AndAlso winProps.QV27_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin) AndAlso winProps.QV27_Frame_BrickmouldorNailFinAnswer <> "PVC Capped Wood Brickmould, Ext Sill 2""" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin) AndAlso winProps.QV38_BaseColor_ExteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" AndAlso IsVisible(winProps.Q38_BaseColor_ExteriorAluminumBaseColor) Then
            Dim sPriceMod As String = "Brickmould"
            'Matrix Price Mod Part, Multiply Brickmould by 1.35
            fVal = 0
            fVal += 1.35
            fValDim1 = fVal
            fVal = fVal * winPMC.GetPriceModValue(sPriceMod)
            winPMC.SetPriceModValue(sPriceMod, fVal)
            AddPricingHistory(sPriceMod, fVal, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 77949, fValDim1, False)
        End If

        ' No block in this method sets Interior Frame Extension, so this multiplies whatever value
        ' the container holds at this point. That value may come from routines called earlier,
        ' such as the jamb-extension ones. A stored 100 becomes 135.
        If winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial) AndAlso winProps.QV39_BaseColor_InteriorAluminumBaseColorAnswer = "Commercial Brown (A19)" AndAlso IsVisible(winProps.Q39_BaseColor_InteriorAluminumBaseColor) Then
            Dim sPriceMod As String = "Interior Frame Extension"
            'Matrix Price Mod Part, Multiply Interior Frame Extension by 1.35
            fVal = 0
            fVal += 1.35
            fValDim1 = fVal
            fVal = fVal * winPMC.GetPriceModValue(sPriceMod)
            winPMC.SetPriceModValue(sPriceMod, fVal)
            AddPricingHistory(sPriceMod, fVal, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 77950, fValDim1, False)
        End If

        ' A fixed $294 replaces any Keylock value whenever a keylock is chosen. It does not depend
        ' on window size.
        If winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock" AndAlso IsVisible(winProps.Q15_Hardware_KeyedOption) Then
            Dim sPriceMod As String = "Keylock"
            'Price Mod Part, Add stock key lock price $294
            fVal = 0
            fVal += 294
            fValDim1 = fVal
            winPMC.SetPriceModValue(sPriceMod, fVal)
            AddPricingHistory(sPriceMod, fVal, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 77951, fValDim1, False)
        End If

        ' Keyed Alike adds a separate fixed $98 modifier, and it is tested on its own, without
        ' checking the keylock answer above.
        If winProps.QV33_Hardware_KeyedAlikeAnswer = "Keyed Alike" AndAlso IsVisible(winProps.Q33_Hardware_KeyedAlike) Then
            Dim sPriceMod As String = "Keyed Alike Price"
            'Price Mod Part, Add Keyed Alike Price $98
            fVal = 0
            fVal += 98
            fValDim1 = fVal
            winPMC.SetPriceModValue(sPriceMod, fVal)
            AddPricingHistory(sPriceMod, fVal, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 77952, fValDim1, False)
        End If
    End Sub

#End Region

End Class
