' Works out the grille price modifiers for one glass subunit of a unit. One method runs a fixed
' series of rule blocks. Each block first builds a Boolean guard from the grille attribute (iGAI),
' the grille pattern (iGPI), the product type and question answers. When the guard is true, the
' block writes "Grille Price" or "Paint - Grilles" into subPMC, either from a price-book lookup or
' a constant, and logs the step with AddPricingHistory. Because later blocks overwrite or
' transform earlier values, the block order decides the final price: base price first, then
' scaling by lite count, then sunburst overrides, the lite-price subtraction and the iGAI = 8
' override.
Imports WeltaRia.VSAPKLibrary

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Pricing for template referenced group: PRICING TEMPLATE GROUP_128"
    <JitInPKCachingAttribute()> _
Private Sub GeneratePriceMods_PB8_R70985(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB8, ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB8, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB8, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB8, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer, ByVal subPMC As NonCS_Pricing.PriceModContainer, ByVal subunitProps As GeneratedScript_Pricing.GlassInfo_PB8, ByVal iSubUnit As Integer)
        ' Holds the operand logged with each step. For "=" steps it equals the new value, for the
        ' "x" steps it is the lite count, and for the "-" step it is the lite price that was
        ' subtracted.
        Dim dPreviousValue As Single
        Dim dValue As Single

        Dim sParam1 As String = ""
        Dim sParam2 As String = ""
        Dim sAttrName As String = ""
        ' Every nonzero grille attribute starts from the looked-up rectangular price. Later blocks
        ' may replace or scale this value.
        Dim pricingCode As Boolean = Not (gaProps.iGAI = 0)
        If pricingCode Then
            ' The Integer iGAI is implicitly converted to its decimal text, so the lookup key is,
            ' for example, "2".
            sParam1 = gaProps.iGAI
            sParam2 = String.Empty
            sAttrName = "Grille  White Rectangular Pricing"
            dValue = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sAttrName, "0", sParam1, sParam2, m_iPriceBookID)
            dPreviousValue = dValue
            subPMC.SetPriceModValue("Grille Price", dValue)
            ' Each rule logs a distinct numeric identifier together with the operator symbol, so
            ' the history shows which block produced the value.
            AddPricingHistory("Grille Price", dValue, iUnit, iSubUnit, SubUnitTypes.GrillePanel, -1, "=", 71239, dPreviousValue, False)
        End If
        ' For iGAI = 2, the client-specific custom condition replaces the lookup with a flat
        ' per-lite price.
        pricingCode = (gaProps.iGAI = 2)
        If pricingCode Then
            ' The custom condition result is cached on subunitProps. The CFNotSet flag is cleared
            ' after the first evaluation, so later calls for the same subunit reuse the stored
            ' Boolean.
            If subunitProps.CFNotSet_IsClientIDM2525 Then
                subunitProps.CF_IsClientIDM2525 = CustomCondition("IsClientIDM2525", New CustomPricingConditionParam(subPMC, m_iPriceBookID))
                subunitProps.CFNotSet_IsClientIDM2525 = False
            End If
            pricingCode = (subunitProps.CF_IsClientIDM2525)
        End If
        If pricingCode Then
            dValue = 0
            dValue += 11.515F
            dPreviousValue = dValue
            subPMC.SetPriceModValue("Grille Price", dValue)
            AddPricingHistory("Grille Price", dValue, iUnit, iSubUnit, SubUnitTypes.GrillePanel, -1, "=", 71240, dPreviousValue, False)
        End If
        ' This chain tries the pairs (1,1), (2,1), (2,2), (1,2), (2,5) and (1,5), and each pair
        ' checks the same cached pattern condition. The net effect is: iGAI in {1,2}, iGPI in
        ' {1,2,5} and the condition true. A pair that matches but fails the condition leaves
        ' pricingCode False, so the remaining pairs are tried, but none of them can match.
        pricingCode = (gaProps.iGAI = 1) AndAlso (subunitProps.iGPI = 1)
        If pricingCode Then
            If subunitProps.CFNotSet_IsTypicalGrillePattern Then
                subunitProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(subPMC, m_iPriceBookID))
                subunitProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            pricingCode = (subunitProps.CF_IsTypicalGrillePattern)
        End If
        If Not pricingCode Then
            pricingCode = (gaProps.iGAI = 2) AndAlso (subunitProps.iGPI = 1)
            If pricingCode Then
                If subunitProps.CFNotSet_IsTypicalGrillePattern Then
                    subunitProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(subPMC, m_iPriceBookID))
                    subunitProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                pricingCode = (subunitProps.CF_IsTypicalGrillePattern)
            End If
        End If
        If Not pricingCode Then
            pricingCode = (gaProps.iGAI = 2) AndAlso (subunitProps.iGPI = 2)
            If pricingCode Then
                If subunitProps.CFNotSet_IsTypicalGrillePattern Then
                    subunitProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(subPMC, m_iPriceBookID))
                    subunitProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                pricingCode = (subunitProps.CF_IsTypicalGrillePattern)
            End If
        End If
        If Not pricingCode Then
            pricingCode = (gaProps.iGAI = 1) AndAlso (subunitProps.iGPI = 2)
            If pricingCode Then
                If subunitProps.CFNotSet_IsTypicalGrillePattern Then
                    subunitProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(subPMC, m_iPriceBookID))
                    subunitProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                pricingCode = (subunitProps.CF_IsTypicalGrillePattern)
            End If
        End If
        If Not pricingCode Then
            pricingCode = (gaProps.iGAI = 2) AndAlso (subunitProps.iGPI = 5)
            If pricingCode Then
                If subunitProps.CFNotSet_IsTypicalGrillePattern Then
                    subunitProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(subPMC, m_iPriceBookID))
                    subunitProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                pricingCode = (subunitProps.CF_IsTypicalGrillePattern)
            End If
        End If
        If Not pricingCode Then
            pricingCode = (gaProps.iGAI = 1) AndAlso (subunitProps.iGPI = 5)
            If pricingCode Then
                If subunitProps.CFNotSet_IsTypicalGrillePattern Then
                    subunitProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(subPMC, m_iPriceBookID))
                    subunitProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                pricingCode = (subunitProps.CF_IsTypicalGrillePattern)
            End If
        End If
        ' This block comes after the 11.515 block, so when iGAI = 2 and both conditions hold, 9.8
        ' overwrites 11.515.
        If pricingCode Then
            dValue = 0
            dValue += 9.8F
            dPreviousValue = dValue
            subPMC.SetPriceModValue("Grille Price", dValue)
            AddPricingHistory("Grille Price", dValue, iUnit, iSubUnit, SubUnitTypes.GrillePanel, -1, "=", 71241, dPreviousValue, False)
        End If
        ' Attributes 6 and 7 share one lookup, keyed by the attribute and the spacer-bar answer.
        pricingCode = (gaProps.iGAI = 6)
        If Not pricingCode Then
            pricingCode = (gaProps.iGAI = 7)
        End If
        If pricingCode Then
            sParam1 = gaProps.iGAI
            sParam2 = gaProps.QV99_ga_SpacerBarIncludedAnswer
            sAttrName = "SDL"
            dValue = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sAttrName, "0", sParam1, sParam2, m_iPriceBookID)
            dPreviousValue = dValue
            subPMC.SetPriceModValue("Grille Price", dValue)
            AddPricingHistory("Grille Price", dValue, iUnit, iSubUnit, SubUnitTypes.GrillePanel, -1, "=", 71242, dPreviousValue, False)
        End If
        ' The paint upcharge needs a "Yes" answer, a visible paint question and a nonzero
        ' attribute. Otherwise this method does not set "Paint - Grilles" here.
        pricingCode = (gaProps.QV100_ga_PaintGrillesAnswer = "Yes") AndAlso (IsVisible(gaProps.Q100_ga_PaintGrilles))
        pricingCode = pricingCode AndAlso (gaProps.iGAI <> 0)
        If pricingCode Then
            sParam1 = gaProps.iGAI
            sParam2 = gaProps.QV101_ga_PaintedgrillconfigurationAnswer
            sAttrName = "Grille Paint Upcharge Rectangular"
            dValue = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sAttrName, "0", sParam1, sParam2, m_iPriceBookID)
            dPreviousValue = dValue
            subPMC.SetPriceModValue("Paint - Grilles", dValue)
            AddPricingHistory("Paint - Grilles", dValue, iUnit, iSubUnit, SubUnitTypes.GrillePanel, -1, "=", 71243, dPreviousValue, False)
        End If
        ' This block always runs, turning the per-lite prices into totals. Only the grille total
        ' is rounded, upward to one decimal. Example: 3 lites × 11.515 = 34.545, which rounds to
        ' 34.6. 4 lites × 9.8 = 39.2 is unchanged.
        pricingCode = True
        If pricingCode Then
            dValue = GetNumberOfLitesRectangle(subPMC.ContainingUnit, subPMC.ContainingGlass)
            dPreviousValue = dValue
            dValue *= subPMC.GetPriceModValue("Grille Price")
            dValue = Round(dValue, 1, RoundingDirections.Up)
            subPMC.SetPriceModValue("Grille Price", dValue)
            AddPricingHistory("Grille Price", dValue, iUnit, iSubUnit, SubUnitTypes.GrillePanel, -1, "x", 71244, dPreviousValue, False)
            ' The lite count is fetched again because dValue now holds the grille total. Paint is
            ' multiplied but not rounded.
            dValue = GetNumberOfLitesRectangle(subPMC.ContainingUnit, subPMC.ContainingGlass)
            dPreviousValue = dValue
            dValue *= subPMC.GetPriceModValue("Paint - Grilles")
            subPMC.SetPriceModValue("Paint - Grilles", dValue)
            AddPricingHistory("Paint - Grilles", dValue, iUnit, iSubUnit, SubUnitTypes.GrillePanel, -1, "x", 74916, dPreviousValue, False)
        End If
        ' For pattern 10, four blocks split the cases on product type 60005 versus others and on
        ' iGAI 4 versus others. The four are mutually exclusive, so at most one runs. Each one
        ' replaces the lite-multiplied grille total with a looked-up price.
        pricingCode = (subunitProps.iPType <> ProductTypes.ProductType_60005) AndAlso (gaProps.iGAI <> 4)
        pricingCode = pricingCode AndAlso (subunitProps.iGPI = 10)
        If pricingCode Then
            ' The keys join two values with "||". The order of the parts differs between the
            ' sunburst and slim-line blocks, and the lookup matches on the strings exactly as
            ' built here.
            sParam1 = gaProps.QV102_ga_GlassTypeAnswer & "||" & subunitProps.iGPI
            sParam2 = gaProps.iGAI & "||" & subunitProps.QV104_DoorPanel_GlassSizeAnswer
            sAttrName = "Grilles- Sunburst"
            dValue = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sAttrName, "0", sParam1, sParam2, m_iPriceBookID)
            dPreviousValue = dValue
            subPMC.SetPriceModValue("Grille Price", dValue)
            AddPricingHistory("Grille Price", dValue, iUnit, iSubUnit, SubUnitTypes.GrillePanel, -1, "=", 71245, dPreviousValue, False)
        End If
        pricingCode = (subunitProps.iPType = ProductTypes.ProductType_60005) AndAlso (gaProps.iGAI <> 4)
        pricingCode = pricingCode AndAlso (subunitProps.iGPI = 10)
        If pricingCode Then
            sParam1 = gaProps.QV102_ga_GlassTypeAnswer & "||" & subunitProps.iGPI
            ' Sidelite variants key on the sidelite glass size answer instead of the door panel
            ' glass size.
            sParam2 = gaProps.iGAI & "||" & subunitProps.QV106_SidelitePanel_SideliteGlassSizeAnswer
            sAttrName = "Grilles- Sunburst Sidelite"
            dValue = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sAttrName, "0", sParam1, sParam2, m_iPriceBookID)
            dPreviousValue = dValue
            subPMC.SetPriceModValue("Grille Price", dValue)
            AddPricingHistory("Grille Price", dValue, iUnit, iSubUnit, SubUnitTypes.GrillePanel, -1, "=", 71246, dPreviousValue, False)
        End If
        pricingCode = (subunitProps.iPType = ProductTypes.ProductType_60005) AndAlso (gaProps.iGAI = 4)
        pricingCode = pricingCode AndAlso (subunitProps.iGPI = 10)
        If pricingCode Then
            ' For slim-line sidelites, the glass type is paired with the grille colour in the
            ' first key, and the pattern with the sidelite glass size in the second.
            sParam1 = gaProps.QV102_ga_GlassTypeAnswer & "||" & gaProps.QV107_ga_GrilleColorAnswer
            sParam2 = subunitProps.iGPI & "||" & subunitProps.QV106_SidelitePanel_SideliteGlassSizeAnswer
            sAttrName = "Grilles- Slim-Lines Sidelite"
            dValue = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sAttrName, "0", sParam1, sParam2, m_iPriceBookID)
            dPreviousValue = dValue
            subPMC.SetPriceModValue("Grille Price", dValue)
            AddPricingHistory("Grille Price", dValue, iUnit, iSubUnit, SubUnitTypes.GrillePanel, -1, "=", 71247, dPreviousValue, False)
        End If
        pricingCode = (subunitProps.iPType <> ProductTypes.ProductType_60005) AndAlso (gaProps.iGAI = 4)
        pricingCode = pricingCode AndAlso (subunitProps.iGPI = 10)
        If pricingCode Then
            ' The non-sidelite slim-line block pairs glass size into the first key and colour into
            ' the second, which is the reverse of the sidelite layout.
            sParam1 = gaProps.QV102_ga_GlassTypeAnswer & "||" & subunitProps.QV104_DoorPanel_GlassSizeAnswer
            sParam2 = subunitProps.iGPI & "||" & gaProps.QV107_ga_GrilleColorAnswer
            sAttrName = "Grilles- Slim-Lines"
            dValue = CType(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sAttrName, "0", sParam1, sParam2, m_iPriceBookID)
            dPreviousValue = dValue
            subPMC.SetPriceModValue("Grille Price", dValue)
            AddPricingHistory("Grille Price", dValue, iUnit, iSubUnit, SubUnitTypes.GrillePanel, -1, "=", 71248, dPreviousValue, False)
        End If
        ' For non-60005 pattern 10 subunits, the unit-level "Lite Price" from winPMC is subtracted
        ' from the grille price. The subtracted amount is what gets logged as the previous value.
        ' Example: 120 - 45 = 75.
        pricingCode = (subunitProps.iPType <> ProductTypes.ProductType_60005) AndAlso (subunitProps.iGPI = 10)
        If pricingCode Then
            dValue = winPMC.GetPriceModValue("Lite Price")
            dPreviousValue = dValue
            dValue = subPMC.GetPriceModValue("Grille Price") - dValue
            subPMC.SetPriceModValue("Grille Price", dValue)
            AddPricingHistory("Grille Price", dValue, iUnit, iSubUnit, SubUnitTypes.GrillePanel, -1, "-", 71249, dPreviousValue, False)
        End If
        ' This is the last block, so iGAI = 8 overrides every earlier grille price with the fixed
        ' amount. "Paint - Grilles" is left as the earlier blocks set it.
        pricingCode = (gaProps.iGAI = 8)
        If pricingCode Then
            dValue = 0
            dValue += 999998
            dPreviousValue = dValue
            subPMC.SetPriceModValue("Grille Price", dValue)
            AddPricingHistory("Grille Price", dValue, iUnit, iSubUnit, SubUnitTypes.GrillePanel, -1, "=", 71095, dPreviousValue, False)
        End If
    End Sub
#End Region


End Class
