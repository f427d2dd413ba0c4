' Holds price-modification rules for price book PB8, one method per rule, and every method takes
' the same six arguments. Each rule reads window answers from winProps, changes named values in
' winPMC with GetPriceModValue and SetPriceModValue, and logs each change with AddPricingHistory.
' A change either multiplies the stored value (logged with "x") or replaces it with a fixed amount
' (logged with "="). R70988 is a dispatcher: it applies its own template charge, then calls other
' rule methods by product type, shape and frame material. Call order matters, because a later rule
' reads or overwrites the values an earlier rule left in winPMC.
Imports System.Math
Imports WeltaRia.Interface
Imports ClassLib = WeltaRia.ClassLibrary
Imports WeltaRia.DataAccessInterface

'Begin Section - Class


 '''	Class needed to support Pricing Only


Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


    ''' <summary>
    ''' Always runs and multiplies seven price mods by 4 in place, so a mod that was already in
    ''' winPMC is quadrupled. A mod at 0 stays 0. The wrapProps, wsProps, winProps and gaProps
    ''' arguments are not read here; they only keep the signature the same as the other rules.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB8_R74811(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB8, ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB8, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB8, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB8, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        ' Single is used for the working value, so results carry single-precision rounding before
        ' they are stored in winPMC.
        Dim tempValue As Single                                             'GenerateMethodBody
        ' Keeps the factor apart from tempValue, because tempValue is overwritten with the product
        ' before the history call needs the factor.
        Dim tempmult As Single                                              'GenerateMethodBody
        ' The condition is the constant True, so every mod below is scaled on each call.
        If (True) Then                                                      'GenerateMethodBody
                                                                            'GenerateMethodBody
            tempValue = 0                                                   'GenerateMethodBody
            ' Starting from 0 and adding 4 gives a factor of 4. It is copied into tempmult before
            ' the multiply, so the history receives both the factor and the result.
            tempValue = tempValue + 4                                       'GenerateMethodBody
            tempmult = tempValue                                            'GenerateMethodBody
            ' Worked example: if "Prestige Moulding" holds 12.5, tempValue becomes 4 × 12.5 = 50,
            ' and 50 is written back under the same name.
            tempValue = tempValue * winPMC.GetPriceModValue("Prestige Moulding")    'GenerateMethodBody
            winPMC.SetPriceModValue("Prestige Moulding", tempValue)         'GenerateMethodBody
            ' Logs the new value 50, the factor 4 and the "x" operator, so the history shows a
            ' multiplication rather than a fixed charge. The final False is passed the same way in
            ' every rule in this class.
            AddPricingHistory("Prestige Moulding", tempValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 74814, tempmult, False)    'GenerateMethodBody
                                                                            'GenerateMethodBody
            tempValue = 0                                                   'GenerateMethodBody
            ' tempValue is reset to 0 before each mod, so the previous product (for example 50)
            ' does not leak into the next factor.
            tempValue = tempValue + 4                                       'GenerateMethodBody
            tempmult = tempValue                                            'GenerateMethodBody
            ' Same pattern for "Dynastie Moulding": the stored value is read, multiplied by 4 and
            ' written back.
            tempValue = tempValue * winPMC.GetPriceModValue("Dynastie Moulding")    'GenerateMethodBody
            winPMC.SetPriceModValue("Dynastie Moulding", tempValue)         'GenerateMethodBody
            AddPricingHistory("Dynastie Moulding", tempValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 71514, tempmult, False)    'GenerateMethodBody
                                                                            'GenerateMethodBody
            tempValue = 0                                                   'GenerateMethodBody
            tempValue = tempValue + 4                                       'GenerateMethodBody
            tempmult = tempValue                                            'GenerateMethodBody
            ' The paint mod is scaled separately from the "Prestige Moulding" mod above, so each
            ' is quadrupled once and neither is multiplied twice.
            tempValue = tempValue * winPMC.GetPriceModValue("Paint - Prestige Moulding")    'GenerateMethodBody
            winPMC.SetPriceModValue("Paint - Prestige Moulding", tempValue)    'GenerateMethodBody
            AddPricingHistory("Paint - Prestige Moulding", tempValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 73286, tempmult, False)    'GenerateMethodBody
                                                                            'GenerateMethodBody
            tempValue = 0                                                   'GenerateMethodBody
            tempValue = tempValue + 4                                       'GenerateMethodBody
            tempmult = tempValue                                            'GenerateMethodBody
            ' A "Decorative Shelf" value of 0 stays 0, so this step only affects units that
            ' already carry the charge.
            tempValue = tempValue * winPMC.GetPriceModValue("Decorative Shelf")    'GenerateMethodBody
            winPMC.SetPriceModValue("Decorative Shelf", tempValue)          'GenerateMethodBody
            AddPricingHistory("Decorative Shelf", tempValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 71201, tempmult, False)    'GenerateMethodBody
                                                                            'GenerateMethodBody
            tempValue = 0                                                   'GenerateMethodBody
            tempValue = tempValue + 4                                       'GenerateMethodBody
            tempmult = tempValue                                            'GenerateMethodBody
            ' Each mod name passed to GetPriceModValue must match its SetPriceModValue and
            ' AddPricingHistory names exactly, or the value would be written under a different key
            ' from the one it was read from.
            tempValue = tempValue * winPMC.GetPriceModValue("Noble Panel")    'GenerateMethodBody
            winPMC.SetPriceModValue("Noble Panel", tempValue)               'GenerateMethodBody
            AddPricingHistory("Noble Panel", tempValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 71165, tempmult, False)    'GenerateMethodBody
                                                                            'GenerateMethodBody
            tempValue = 0                                                   'GenerateMethodBody
            tempValue = tempValue + 4                                       'GenerateMethodBody
            tempmult = tempValue                                            'GenerateMethodBody
            ' The size upcharge is scaled by the same factor of 4 as the decorative mods above.
            tempValue = tempValue * winPMC.GetPriceModValue("Panel Size Upcharge")    'GenerateMethodBody
            winPMC.SetPriceModValue("Panel Size Upcharge", tempValue)       'GenerateMethodBody
            AddPricingHistory("Panel Size Upcharge", tempValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 71480, tempmult, False)    'GenerateMethodBody
                                                                            'GenerateMethodBody
            tempValue = 0                                                   'GenerateMethodBody
            tempValue = tempValue + 4                                       'GenerateMethodBody
            tempmult = tempValue                                            'GenerateMethodBody
            ' Last of the seven mods; after this step every listed mod is four times the value it
            ' had on entry.
            tempValue = tempValue * winPMC.GetPriceModValue("Anti-Warp Reinforcing")    'GenerateMethodBody
            winPMC.SetPriceModValue("Anti-Warp Reinforcing", tempValue)     'GenerateMethodBody
            AddPricingHistory("Anti-Warp Reinforcing", tempValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 71104, tempmult, False)    'GenerateMethodBody
                                                                            'GenerateMethodBody
        End If                                                              'GenerateMethodBody
    End Sub

    ''' <summary>
    ''' Sets a fixed "Modular Sidelite" charge for box-to-box modular mulling: 399 for an assembled
    ''' sidelite, 182 for a loose one. The sidelite answer is a single string, so at most one of the
    ''' two blocks sets a value. For any other mulling or sidelite answer, winPMC is left unchanged.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB8_R70987(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB8, ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB8, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB8, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB8, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        ' No multiplication happens here, so tempValue only ever holds the fixed amount.
        Dim tempValue As Single                                             'GenerateMethodBody
        Dim tempmult As Single                                              'GenerateMethodBody
        ' The mulling answer is tested again in the second block instead of being nested once, so
        ' each block stands on its own condition.
        If ((winProps.QV84_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular")) Then    'GenerateMethodBody
                                                                            'GenerateMethodBody
            If ((winProps.QV145_UnitType_AssembledSideliteAnswer = "Assembled Sidelite")) Then    'GenerateMethodBody
                                                                            'GenerateMethodBody
                tempValue = 0                                               'GenerateMethodBody
                ' 399 replaces any existing "Modular Sidelite" value rather than adding to it,
                ' because SetPriceModValue is called without first reading the current value.
                tempValue = tempValue + 399                                 'GenerateMethodBody
                tempmult = tempValue                                        'GenerateMethodBody
                ' Writing with "=" means an earlier rule's value for this mod is discarded.
                winPMC.SetPriceModValue("Modular Sidelite", tempValue)      'GenerateMethodBody
                AddPricingHistory("Modular Sidelite", tempValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 71266, tempmult, False)    'GenerateMethodBody
                                                                            'GenerateMethodBody
            End If                                                          'GenerateMethodBody
                                                                            'GenerateMethodBody
        End If                                                              'GenerateMethodBody
                                                                            'GenerateMethodBody
        If ((winProps.QV84_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular")) Then    'GenerateMethodBody
                                                                            'GenerateMethodBody
            If ((winProps.QV145_UnitType_AssembledSideliteAnswer = "Loose Sidelite")) Then    'GenerateMethodBody
                                                                            'GenerateMethodBody
                tempValue = 0                                               'GenerateMethodBody
                ' Loose sidelite case: 182 is written under the same "Modular Sidelite" key as the
                ' assembled case, so the two results share one slot in winPMC.
                tempValue = tempValue + 182                                 'GenerateMethodBody
                tempmult = tempValue                                        'GenerateMethodBody
                winPMC.SetPriceModValue("Modular Sidelite", tempValue)      'GenerateMethodBody
                AddPricingHistory("Modular Sidelite", tempValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 71267, tempmult, False)    'GenerateMethodBody
                                                                            'GenerateMethodBody
            End If                                                          'GenerateMethodBody
                                                                            'GenerateMethodBody
        End If                                                              'GenerateMethodBody
    End Sub

    ''' <summary>
    ''' Entry rule for the pivot single-hung product. It adds the custom template charge, then runs
    ''' the dependent rules in a fixed order: R70995, a possible Base Price override, R70996, the
    ''' material-specific rules, then R71000.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB8_R70988(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB8, ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB8, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB8, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB8, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        ' Only used by the template charge and the Base Price override; the other work is done by
        ' the called rules.
        Dim tempValue As Single                                             'GenerateMethodBody
        Dim tempmult As Single                                              'GenerateMethodBody
        ' AndAlso short-circuits, so IsVisible is only checked once the answer is "Yes". A "Yes"
        ' left on a hidden question adds no charge.
        If ((winProps.QV146_UnitType_TemplateRequiredAnswer = "Yes") AndAlso (IsVisible(winProps.Q146_UnitType_TemplateRequired))) Then    'GenerateMethodBody
                                                                            'GenerateMethodBody
            tempValue = 0                                                   'GenerateMethodBody
            ' Sets "Custom Template" to 608 with "=", replacing any earlier value. This charge
            ' does not depend on the product type.
            tempValue = tempValue + 608                                     'GenerateMethodBody
            tempmult = tempValue                                            'GenerateMethodBody
            winPMC.SetPriceModValue("Custom Template", tempValue)           'GenerateMethodBody
            AddPricingHistory("Custom Template", tempValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 74689, tempmult, False)    'GenerateMethodBody
                                                                            'GenerateMethodBody
        End If                                                              'GenerateMethodBody
                                                                            'GenerateMethodBody
        If (winProps.iPType = ProductTypes.PivotSinglehung) Then            'GenerateMethodBody
            ' Runs before the Base Price override below, so the multiplier that R70995 applies to
            ' "Base Price" is applied to the value as it stood before the override.
            GeneratePriceMods_PB8_R70995(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)    'GenerateMethodBody
        End If                                                              'GenerateMethodBody
                                                                            'GenerateMethodBody
        If ((winProps.iPType = ProductTypes.PivotSinglehung) AndAlso (winProps.iShape = WindowTypes.Round) AndAlso (winProps.QV149_UnitType_MastergrainFrameAnswer = "Mastergrain Frame") AndAlso (IsVisible(winProps.Q149_UnitType_MastergrainFrame))) Then    'GenerateMethodBody
                                                                            'GenerateMethodBody
            If ((winProps.QV147_Frame_TransomFrameMaterialAnswer = "Wood")) Then    'GenerateMethodBody
                                                                            'GenerateMethodBody
                tempValue = 0                                               'GenerateMethodBody
                ' For round mastergrain units with a wood transom frame, "Base Price" is replaced
                ' with 999999. This discards the value just scaled by R70995, because the set does
                ' not read the old value.
                tempValue = tempValue + 999999                              'GenerateMethodBody
                tempmult = tempValue                                        'GenerateMethodBody
                winPMC.SetPriceModValue("Base Price", tempValue)            'GenerateMethodBody
                AddPricingHistory("Base Price", tempValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 76993, tempmult, False)    'GenerateMethodBody
                                                                            'GenerateMethodBody
            End If                                                          'GenerateMethodBody
                                                                            'GenerateMethodBody
        End If                                                              'GenerateMethodBody
                                                                            'GenerateMethodBody
        If (winProps.iPType = ProductTypes.PivotSinglehung) Then            'GenerateMethodBody
            ' Called after the possible override, so it sees 999999 in "Base Price" whenever the
            ' override block ran.
            GeneratePriceMods_PB8_R70996(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)    'GenerateMethodBody
        End If                                                              'GenerateMethodBody
                                                                            'GenerateMethodBody
        If ((winProps.iPType = ProductTypes.PivotSinglehung) AndAlso (winProps.iShape = WindowTypes.Round) AndAlso (winProps.QV147_Frame_TransomFrameMaterialAnswer = "Wood")) Then    'GenerateMethodBody
                                                                            'GenerateMethodBody
            GeneratePriceMods_PB8_R70997(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)    'GenerateMethodBody
                                                                            'GenerateMethodBody
        End If                                                              'GenerateMethodBody
                                                                            'GenerateMethodBody
        If ((winProps.iPType = ProductTypes.PivotSinglehung) AndAlso (winProps.QV147_Frame_TransomFrameMaterialAnswer = "Welded PVC")) Then    'GenerateMethodBody
                                                                            'GenerateMethodBody
            GeneratePriceMods_PB8_R70998(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)    'GenerateMethodBody
                                                                            'GenerateMethodBody
        End If                                                              'GenerateMethodBody
                                                                            'GenerateMethodBody
        If (winProps.iPType = ProductTypes.PivotSinglehung) Then            'GenerateMethodBody
            ' Runs last for every pivot single-hung unit, after all the earlier changes to winPMC.
            GeneratePriceMods_PB8_R71000(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)    'GenerateMethodBody
        End If                                                              'GenerateMethodBody
    End Sub

    ''' <summary>
    ''' Runs exactly one shape-specific rule, because the two conditions on iShape = 1 are
    ''' complementary. It then scales "Base Price" by a multiplier obtained from CustomValue and
    ''' rounds the result. The scaling comes after the shape rules, so it applies to whatever base
    ''' price they left.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB8_R70995(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB8, ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB8, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB8, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB8, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        Dim tempValue As Single                                             'GenerateMethodBody
        Dim tempmult As Single                                              'GenerateMethodBody
        If (Not (winProps.iShape = 1)) Then                                 'GenerateMethodBody
            ' Runs for every shape value except 1.
            GeneratePriceMods_PB8_R71059(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)    'GenerateMethodBody
        End If                                                              'GenerateMethodBody
                                                                            'GenerateMethodBody
        If ((winProps.iShape = 1)) Then                                     'GenerateMethodBody
            ' Runs only when iShape is 1, so exactly one of R71059 and R74678 runs on each call.
            GeneratePriceMods_PB8_R74678(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)    'GenerateMethodBody
        End If                                                              'GenerateMethodBody
                                                                            'GenerateMethodBody
        If (True) Then                                                      'GenerateMethodBody
                                                                            'GenerateMethodBody
            tempValue = CustomValue("GetBasePriceMultiplier", New NonCS_Pricing.CustomPricingValueParam(winPMC, m_iPriceBookID))    'GenerateMethodBody
            ' The multiplier comes from CustomValue("GetBasePriceMultiplier"), built from winPMC
            ' and m_iPriceBookID, and is kept for the history entry.
            tempmult = tempValue                                            'GenerateMethodBody
            ' Worked example: a multiplier of 1.1 and a base price of 250 give 275 before
            ' rounding.
            tempValue = tempValue * winPMC.GetPriceModValue("Base Price")    'GenerateMethodBody
            ' Rounding happens before the store, so the value written to winPMC and the value
            ' logged are the same rounded number.
            tempValue = Me.Round(tempValue, 1, RoundingDirections.Normal)    'GenerateMethodBody
            winPMC.SetPriceModValue("Base Price", tempValue)                'GenerateMethodBody
            ' Logs the rounded base price and the multiplier with "x", so the history shows the
            ' scaling step rather than a fixed amount.
            AddPricingHistory("Base Price", tempValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 84688, tempmult, False)    'GenerateMethodBody
                                                                            'GenerateMethodBody
        End If                                                              'GenerateMethodBody
    End Sub

End Class

'End Section - Class
