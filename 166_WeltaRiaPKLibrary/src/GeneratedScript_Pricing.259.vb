' Prices the interior frame extension of a window unit. The method runs fourteen independent If
' blocks. Each block tests the jamb extension width, given either as a preset answer or as a
' custom numeric width, together with the application method; all but the last two also test the
' interior frame material. Every test also requires its question to be visible, so an answer on a
' hidden question never selects a table. A matching block looks up the containing unit's width in
' a pricing table named for that combination, stores the result as the "Interior Frame Extension"
' price mod and logs a pricing history entry.
Partial Public Class GeneratedScript_Pricing
    Inherits WeltaRia.PKLibrary.NonCS_Pricing

    ''' <summary>
    ''' The method returns nothing and works only through side effects on winPMC and the pricing
    ''' history. winProps supplies every answer tested, winPMC supplies the width and receives the
    ''' price mod, and iUnit is passed on to each history entry. If no block matches, no price mod
    ''' is set and no history is added. The blocks are not chained with ElseIf, so every matching
    ''' block runs, and a later match calls SetPriceModValue again under the same name and logs a
    ''' second entry.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R77213(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Holds the price read from whichever pricing table the current block selects.
        Dim fPriceModValue As Single
        ' Holds the unit width used as the lookup key first, and is then overwritten with the
        ' looked-up price before the history call.
        Dim fLookupValue As Single

        ' AndAlso binds tighter than OrElse in VB, so this reads as (8 1/4 and 3 sides and PVC) or
        ' (9 1/4 and 3 sides and PVC). Each answer counts only together with its IsVisible check.
        ' The doubled quote inside each literal is one quote character. Example: width answer "9
        ' 1/4"" (Extended to Interior)", "Applied 3 Sides" and "PVC Capped Inside", all visible,
        ' fail the first group on width, pass the second group, and select the PVC 3 sides table.
        If (winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "8 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth)) AndAlso (winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod)) AndAlso (winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial)) OrElse ((winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "9 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth)) AndAlso (winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod)) AndAlso (winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial))) Then
            ' The key comes from the containing unit's width, not from any answer in winProps.
            fLookupValue = winPMC.ContainingUnit.Width
            ' Both preset widths share one table, so 8 1/4 and 9 1/4 price the same for a given
            ' width. The table name must match the price book's entry exactly. The omitted
            ' argument takes its default, and m_iPriceBookID scopes the lookup to the current
            ' price book.
            fPriceModValue = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 8 1-4 or 9 1-4 PVC 3 sides", "0", fLookupValue, 0, , m_iPriceBookID)
            ' After this line the history call receives the price in both its value slot and its
            ' lookup-value slot; the width is no longer passed on.
            fLookupValue = fPriceModValue
            ' Every block writes the same price mod name, so a later matching block sets this
            ' value again.
            winPMC.SetPriceModValue("Interior Frame Extension", fPriceModValue)
            ' Each block passes its own constant after "="; the fourteen blocks use the distinct
            ' values 78631 to 78644, so a history entry can be traced back to the block that made
            ' it.
            AddPricingHistory("Interior Frame Extension", fPriceModValue, iUnit, -1, SubUnitTypes.un_NA, -1, "=", 78631, fLookupValue, False)
        End If

        ' Same width and side tests as the block above, but for "Wood Inside", so it selects the
        ' WOOD 3 sides table. Because the material answer differs, this block and the one above
        ' cannot both match.
        If (winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "8 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth)) AndAlso (winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod)) AndAlso (winProps.QV18_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial)) OrElse ((winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "9 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth)) AndAlso (winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod)) AndAlso (winProps.QV18_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial))) Then
            fLookupValue = winPMC.ContainingUnit.Width
            fPriceModValue = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 8 1-4 or 9 1-4 WOOD 3 sides", "0", fLookupValue, 0, , m_iPriceBookID)
            fLookupValue = fPriceModValue
            winPMC.SetPriceModValue("Interior Frame Extension", fPriceModValue)
            AddPricingHistory("Interior Frame Extension", fPriceModValue, iUnit, -1, SubUnitTypes.un_NA, -1, "=", 78632, fLookupValue, False)
        End If

        ' Same two preset widths as above, but for "Applied 4 Sides" with "PVC Capped Inside",
        ' which selects the PVC 4 sides table.
        If (winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "8 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth)) AndAlso (winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod)) AndAlso (winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial)) OrElse ((winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "9 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth)) AndAlso (winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod)) AndAlso (winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial))) Then
            fLookupValue = winPMC.ContainingUnit.Width
            fPriceModValue = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 8 1-4 or 9 1-4 PVC 4 sides", "0", fLookupValue, 0, , m_iPriceBookID)
            fLookupValue = fPriceModValue
            winPMC.SetPriceModValue("Interior Frame Extension", fPriceModValue)
            AddPricingHistory("Interior Frame Extension", fPriceModValue, iUnit, -1, SubUnitTypes.un_NA, -1, "=", 78633, fLookupValue, False)
        End If

        ' The 9 1/4 group is listed before the 8 1/4 group here, the reverse of the blocks above.
        ' Because the two groups are joined by OrElse, the order does not change which answers
        ' match.
        If (winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "9 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth)) AndAlso (winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod)) AndAlso (winProps.QV18_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial)) OrElse ((winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "8 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth)) AndAlso (winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod)) AndAlso (winProps.QV18_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial))) Then
            fLookupValue = winPMC.ContainingUnit.Width
            fPriceModValue = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 8 1-4 or 9 1-4 WOOD 4 sides", "0", fLookupValue, 0, , m_iPriceBookID)
            fLookupValue = fPriceModValue
            winPMC.SetPriceModValue("Interior Frame Extension", fPriceModValue)
            AddPricingHistory("Interior Frame Extension", fPriceModValue, iUnit, -1, SubUnitTypes.un_NA, -1, "=", 78634, fLookupValue, False)
        End If

        ' The next four blocks cover the 9 3/4 and 10 preset widths, which share their own tables,
        ' separate from the 8 1/4 and 9 1/4 tables. This one handles 4 sides with wood. The
        ' literal "10"" (Extended to Interior)" has no fraction, so the answer must match that
        ' text exactly.
        If (winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "9 3/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth)) AndAlso (winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod)) AndAlso (winProps.QV18_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial)) OrElse ((winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "10"" (Extended to Interior)" AndAlso IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth)) AndAlso (winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod)) AndAlso (winProps.QV18_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial))) Then
            fLookupValue = winPMC.ContainingUnit.Width
            fPriceModValue = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 9 3-4 or 10 WOOD 4 sides", "0", fLookupValue, 0, , m_iPriceBookID)
            fLookupValue = fPriceModValue
            winPMC.SetPriceModValue("Interior Frame Extension", fPriceModValue)
            AddPricingHistory("Interior Frame Extension", fPriceModValue, iUnit, -1, SubUnitTypes.un_NA, -1, "=", 78641, fLookupValue, False)
        End If

        ' 9 3/4 or 10 inches, 4 sides, PVC capped interior.
        If (winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "9 3/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth)) AndAlso (winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod)) AndAlso (winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial)) OrElse ((winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "10"" (Extended to Interior)" AndAlso IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth)) AndAlso (winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod)) AndAlso (winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial))) Then
            fLookupValue = winPMC.ContainingUnit.Width
            fPriceModValue = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 9 3-4 or 10 PVC 4 sides", "0", fLookupValue, 0, , m_iPriceBookID)
            fLookupValue = fPriceModValue
            winPMC.SetPriceModValue("Interior Frame Extension", fPriceModValue)
            AddPricingHistory("Interior Frame Extension", fPriceModValue, iUnit, -1, SubUnitTypes.un_NA, -1, "=", 78642, fLookupValue, False)
        End If

        ' 9 3/4 or 10 inches, 3 sides, wood interior.
        If (winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "9 3/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth)) AndAlso (winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod)) AndAlso (winProps.QV18_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial)) OrElse ((winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "10"" (Extended to Interior)" AndAlso IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth)) AndAlso (winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod)) AndAlso (winProps.QV18_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial))) Then
            fLookupValue = winPMC.ContainingUnit.Width
            fPriceModValue = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 9 3-4 or 10 WOOD 3 sides", "0", fLookupValue, 0, , m_iPriceBookID)
            fLookupValue = fPriceModValue
            winPMC.SetPriceModValue("Interior Frame Extension", fPriceModValue)
            AddPricingHistory("Interior Frame Extension", fPriceModValue, iUnit, -1, SubUnitTypes.un_NA, -1, "=", 78643, fLookupValue, False)
        End If

        ' 9 3/4 or 10 inches, 3 sides, PVC capped interior; this is the last preset-width block.
        If (winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "9 3/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth)) AndAlso (winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod)) AndAlso (winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial)) OrElse ((winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "10"" (Extended to Interior)" AndAlso IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth)) AndAlso (winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod)) AndAlso (winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial))) Then
            fLookupValue = winPMC.ContainingUnit.Width
            fPriceModValue = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 9 3-4 or 10 PVC 3 sides", "0", fLookupValue, 0, , m_iPriceBookID)
            fLookupValue = fPriceModValue
            winPMC.SetPriceModValue("Interior Frame Extension", fPriceModValue)
            AddPricingHistory("Interior Frame Extension", fPriceModValue, iUnit, -1, SubUnitTypes.un_NA, -1, "=", 78644, fLookupValue, False)
        End If

        ' The next four blocks test the custom numeric width in place of the preset answer, over
        ' the closed range 0.5 to 2. Example: 2 passes both bounds and lands here, 0.5 also lands
        ' here, and 0.4 matches no custom block, so no custom price mod is set for it. Q32
        ' visibility is tested in both range terms.
        If (winProps.QV32_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2 AndAlso IsVisible(winProps.Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric)) AndAlso (winProps.QV32_Frame_CustomInteriorJambExtensionWidthFloatValue >= 0.5 AndAlso IsVisible(winProps.Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric)) AndAlso (winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod)) AndAlso (winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial)) Then
            fLookupValue = winPMC.ContainingUnit.Width
            fPriceModValue = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 3-4 a 2 PVC 3 sides", "0", fLookupValue, 0, , m_iPriceBookID)
            fLookupValue = fPriceModValue
            winPMC.SetPriceModValue("Interior Frame Extension", fPriceModValue)
            AddPricingHistory("Interior Frame Extension", fPriceModValue, iUnit, -1, SubUnitTypes.un_NA, -1, "=", 78635, fLookupValue, False)
        End If

        ' Custom width from 0.5 to 2 inclusive, 3 sides, wood interior.
        If (winProps.QV32_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2 AndAlso IsVisible(winProps.Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric)) AndAlso (winProps.QV32_Frame_CustomInteriorJambExtensionWidthFloatValue >= 0.5 AndAlso IsVisible(winProps.Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric)) AndAlso (winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod)) AndAlso (winProps.QV18_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial)) Then
            fLookupValue = winPMC.ContainingUnit.Width
            fPriceModValue = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 3-4 a 2 WOOD 3 sides", "0", fLookupValue, 0, , m_iPriceBookID)
            fLookupValue = fPriceModValue
            winPMC.SetPriceModValue("Interior Frame Extension", fPriceModValue)
            AddPricingHistory("Interior Frame Extension", fPriceModValue, iUnit, -1, SubUnitTypes.un_NA, -1, "=", 78636, fLookupValue, False)
        End If

        ' Custom width from 0.5 to 2 inclusive, 4 sides, PVC capped interior.
        If (winProps.QV32_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2 AndAlso IsVisible(winProps.Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric)) AndAlso (winProps.QV32_Frame_CustomInteriorJambExtensionWidthFloatValue >= 0.5 AndAlso IsVisible(winProps.Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric)) AndAlso (winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod)) AndAlso (winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial)) Then
            fLookupValue = winPMC.ContainingUnit.Width
            fPriceModValue = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 3-4 a 2 PVC 4 sides", "0", fLookupValue, 0, , m_iPriceBookID)
            fLookupValue = fPriceModValue
            winPMC.SetPriceModValue("Interior Frame Extension", fPriceModValue)
            AddPricingHistory("Interior Frame Extension", fPriceModValue, iUnit, -1, SubUnitTypes.un_NA, -1, "=", 78637, fLookupValue, False)
        End If

        ' Custom width from 0.5 to 2 inclusive, 4 sides, wood interior.
        If (winProps.QV32_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2 AndAlso IsVisible(winProps.Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric)) AndAlso (winProps.QV32_Frame_CustomInteriorJambExtensionWidthFloatValue >= 0.5 AndAlso IsVisible(winProps.Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric)) AndAlso (winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod)) AndAlso (winProps.QV18_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial)) Then
            fLookupValue = winPMC.ContainingUnit.Width
            fPriceModValue = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 3-4 a 2 WOOD 4 sides", "0", fLookupValue, 0, , m_iPriceBookID)
            fLookupValue = fPriceModValue
            winPMC.SetPriceModValue("Interior Frame Extension", fPriceModValue)
            AddPricingHistory("Interior Frame Extension", fPriceModValue, iUnit, -1, SubUnitTypes.un_NA, -1, "=", 78638, fLookupValue, False)
        End If

        ' The range here is above 2 up to 12 inclusive. The lower bound is strict, so 2 stays in
        ' the range above and 2.5 lands here. This block has no material test, so PVC and wood
        ' interiors share one table. A custom width above 12 matches no block.
        If (winProps.QV32_Frame_CustomInteriorJambExtensionWidthFloatValue <= 12 AndAlso IsVisible(winProps.Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric)) AndAlso (winProps.QV32_Frame_CustomInteriorJambExtensionWidthFloatValue > 2 AndAlso IsVisible(winProps.Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric)) AndAlso (winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod)) Then
            fLookupValue = winPMC.ContainingUnit.Width
            fPriceModValue = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 2 to 12 3 sides", "0", fLookupValue, 0, , m_iPriceBookID)
            fLookupValue = fPriceModValue
            winPMC.SetPriceModValue("Interior Frame Extension", fPriceModValue)
            ' A width of 2.5 passes the range and side tests here; whichever interior material is
            ' chosen, the entry is logged with this same constant.
            AddPricingHistory("Interior Frame Extension", fPriceModValue, iUnit, -1, SubUnitTypes.un_NA, -1, "=", 78639, fLookupValue, False)
        End If

        ' The 4 sides counterpart of the block above, with the same range and no material test.
        ' These two blocks differ only in the application method, so at most one of them matches.
        If (winProps.QV32_Frame_CustomInteriorJambExtensionWidthFloatValue <= 12 AndAlso IsVisible(winProps.Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric)) AndAlso (winProps.QV32_Frame_CustomInteriorJambExtensionWidthFloatValue > 2 AndAlso IsVisible(winProps.Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric)) AndAlso (winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod)) Then
            fLookupValue = winPMC.ContainingUnit.Width
            ' The table name carries only the side count, so any custom width in the range above 2
            ' up to 12 uses this table whatever the exact value. The unit's width, not the custom
            ' width, is the lookup key.
            fPriceModValue = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 2 to 12 4 sides", "0", fLookupValue, 0, , m_iPriceBookID)
            fLookupValue = fPriceModValue
            winPMC.SetPriceModValue("Interior Frame Extension", fPriceModValue)
            ' This history entry is the last one the method can add; after it the method ends with
            ' no further checks.
            AddPricingHistory("Interior Frame Extension", fPriceModValue, iUnit, -1, SubUnitTypes.un_NA, -1, "=", 78640, fLookupValue, False)
        End If

    End Sub

End Class
