' Prices the interior frame extension of one window unit by running ten rule blocks in a fixed
' order. Each block is a nest of If tests on answers held in winProps, and its innermost branch
' looks up a width-based amount in the current price book. The first four blocks need the
' other-jamb answer to contain Interior, then choose a standard table by application method (three
' or four sides) and interior material (PVC capped or wood). The last six choose a custom table by
' the custom width value, split at 2 and 12, with 0.75 as the lower bound of the narrow band.
' Every matching branch writes its amount to the unit's price-mod container under one shared name
' and then logs the same amount with AddPricingHistory.
Option Explicit On
Option Strict On

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Script Generated Code"
    ''' <summary>
    ''' The blocks are independent top-level Ifs, not ElseIf, so more than one can match a unit.
    ''' Take an other-jamb answer containing Interior, Applied 3 Sides, PVC Capped Inside and a
    ''' visible custom width of 5: both block 0 and block 4 run, and SetPriceModValue is called
    ''' twice for Interior Frame Extension, the second time with the custom 2-to-12 amount. Every
    ''' test pairs an answer with IsVisible on its question, so an answer left on a hidden question
    ''' never selects a table. Because the tests use AndAlso, IsVisible is called only after the
    ''' answer test passes.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute> _
    Private Sub GeneratePriceMods_PB4_R61501(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, _
ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, _
ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, _
ByVal winPMC As PriceModContainer, _
ByVal iUnit As Integer)
        ''PriceMod[0].Formula:
        ''        if (OptionComponentSelected("Q23_Frame_OtherJambExtensionWidth").Contains("Interior") 
        ''        && Q23_Frame_OtherJambExtensionWidth.IsVisibleOnProduct())
        ''        return 1;
        ''        return 0;
        If (winProps.QV23_Frame_OtherJambExtensionWidthAnswer <> "" AndAlso winProps.QV23_Frame_OtherJambExtensionWidthAnswer.IndexOf("Interior", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q23_Frame_OtherJambExtensionWidth) = True) Then '' ID: 42785
            ''        if (OptionComponentSelected("Q24_Frame_InteriorJambExtensionApplicationMethod") == "Applied 3 Sides" 
            ''        && Q24_Frame_InteriorJambExtensionApplicationMethod.IsVisibleOnProduct())
            ''        return 1;
            ''        return 0;
            If ((winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) = True)) Then '' ID: 42832
                ''        if (OptionComponentSelected("Q15_Frame_InteriorFrameMaterial") == "PVC Capped Inside" 
                ''        && Q15_Frame_InteriorFrameMaterial.IsVisibleOnProduct())
                ''        return 1;
                ''        return 0;
                If ((winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) = True)) Then '' ID: 4234
                    ''        Lookup(MyProduct.ProductPriceBook,"Slider PVC Int Ext. 8 1-4 or 9 1-4 PVC 3 sides", "0", Width, 0.0);
                    Dim actuallookupPricingDimreturn1 As Single = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 8 1-4 or 9 1-4 PVC 3 sides", "0", winPMC.ContainingUnit.Width, 0, Data.PricingReturnCodes.NoRound, m_iPriceBookID)
                    ' Reached only when the other-jamb answer is non-empty and contains Interior
                    ' in any letter case (interior and INTERIOR both match), the method is Applied
                    ' 3 Sides and the material is PVC Capped Inside. The <> "" test comes first,
                    ' so IndexOf is never called on an empty or Nothing answer, since VB string
                    ' equality treats Nothing as "". The copy made here is passed to
                    ' AddPricingHistory alongside the original value.
                    Dim fpctuallookupPricingDimreturn1 As Single = actuallookupPricingDimreturn1
                    ' The amount comes from the PVC 3 sides table, keyed by the containing unit's
                    ' width with the fixed key "0" and a zero fourth argument, with NoRound, from
                    ' the price book in m_iPriceBookID. A later matching block in this method may
                    ' call SetPriceModValue again under the same name.
                    winPMC.SetPriceModValue("Interior Frame Extension", actuallookupPricingDimreturn1)
                    ' Logs the step for unit iUnit. The -1 values fill the three slots after
                    ' iUnit, one of them cast to SubUnitTypes, and "=" is passed as the operator
                    ' text. 59389 belongs to this block and no other block here reuses it, so
                    ' entries from different blocks carry different numbers.
                    AddPricingHistory("Interior Frame Extension", actuallookupPricingDimreturn1, iUnit, -1, CType(-1, Global.WeltaRia.SubUnitTypes), -1, "=", 59389, fpctuallookupPricingDimreturn1, False)
                End If
            End If
        End If
        ''PriceMod[1].Formula:
        ''        if (OptionComponentSelected("Q23_Frame_OtherJambExtensionWidth").Contains("Interior") 
        ''        && Q23_Frame_OtherJambExtensionWidth.IsVisibleOnProduct())
        ''        return 1;
        ''        return 0;
        If (winProps.QV23_Frame_OtherJambExtensionWidthAnswer <> "" AndAlso winProps.QV23_Frame_OtherJambExtensionWidthAnswer.IndexOf("Interior", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q23_Frame_OtherJambExtensionWidth) = True) Then '' ID: 42794
            ''        if (OptionComponentSelected("Q24_Frame_InteriorJambExtensionApplicationMethod") == "Applied 3 Sides" 
            ''        && Q24_Frame_InteriorJambExtensionApplicationMethod.IsVisibleOnProduct())
            ''        return 1;
            ''        return 0;
            If ((winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) = True)) Then '' ID: 42833
                ''        if (OptionComponentSelected("Q15_Frame_InteriorFrameMaterial") == "Wood Inside" 
                ''        && Q15_Frame_InteriorFrameMaterial.IsVisibleOnProduct())
                ''        return 1;
                ''        return 0;
                If ((winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) = True)) Then '' ID: 42358
                    ''        Lookup(MyProduct.ProductPriceBook,"Slider PVC Int Ext. 8 1-4 or 9 1-4 WOOD 3 sides", "0", Width, 0.0);
                    Dim actuallookupPricingDimreturn2 As Single = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 8 1-4 or 9 1-4 WOOD 3 sides", "0", winPMC.ContainingUnit.Width, 0, Data.PricingReturnCodes.NoRound, m_iPriceBookID)
                    ' Same path as block 0 except that the material must equal Wood Inside. An
                    ' answer equal to Wood Inside cannot also equal PVC Capped Inside, so blocks 0
                    ' and 1 never both reach their lookup for the same answers.
                    Dim fpctuallookupPricingDimreturn2 As Single = actuallookupPricingDimreturn2
                    ' Every block in this method writes under the name Interior Frame Extension,
                    ' so the chosen table shows only through the amount and the history number.
                    winPMC.SetPriceModValue("Interior Frame Extension", actuallookupPricingDimreturn2)
                    ' 59391 marks this block in the history; the numbers do not rise with block
                    ' order, since block 2 uses 59390.
                    AddPricingHistory("Interior Frame Extension", actuallookupPricingDimreturn2, iUnit, -1, CType(-1, Global.WeltaRia.SubUnitTypes), -1, "=", 59391, fpctuallookupPricingDimreturn2, False)
                End If
            End If
        End If
        ''PriceMod[2].Formula:
        ''        if (OptionComponentSelected("Q23_Frame_OtherJambExtensionWidth").Contains("Interior") 
        ''        && Q23_Frame_OtherJambExtensionWidth.IsVisibleOnProduct())
        ''        return 1;
        ''        return 0;
        If (winProps.QV23_Frame_OtherJambExtensionWidthAnswer <> "" AndAlso winProps.QV23_Frame_OtherJambExtensionWidthAnswer.IndexOf("Interior", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q23_Frame_OtherJambExtensionWidth) = True) Then '' ID: 42884
            ''        if (OptionComponentSelected("Q24_Frame_InteriorJambExtensionApplicationMethod") == "Applied 4 Sides" 
            ''        && Q24_Frame_InteriorJambExtensionApplicationMethod.IsVisibleOnProduct())
            ''        return 1;
            ''        return 0;
            If ((winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) = True)) Then '' ID: 42834
                ''        if (OptionComponentSelected("Q15_Frame_InteriorFrameMaterial") == "PVC Capped Inside" 
                ''        && Q15_Frame_InteriorFrameMaterial.IsVisibleOnProduct())
                ''        return 1;
                ''        return 0;
                If ((winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) = True)) Then '' ID: 4234
                    ''        Lookup(MyProduct.ProductPriceBook,"Slider PVC Int Ext. 8 1-4 or 9 1-4 PVC 4 sides", "0", Width, 0.0);
                    Dim actuallookupPricingDimreturn3 As Single = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 8 1-4 or 9 1-4 PVC 4 sides", "0", winPMC.ContainingUnit.Width, 0, Data.PricingReturnCodes.NoRound, m_iPriceBookID)
                    ' Applied 4 Sides and Applied 3 Sides are tested by whole-string equality
                    ' rather than a substring test, so a method answer with extra text, such as
                    ' Applied 4 Sides Custom, would match neither and leave the standard blocks
                    ' silent.
                    Dim fpctuallookupPricingDimreturn3 As Single = actuallookupPricingDimreturn3
                    ' PVC 4 sides table. The width passed is winPMC.ContainingUnit.Width, taken
                    ' from the unit that owns this container rather than from any value in
                    ' winProps.
                    winPMC.SetPriceModValue("Interior Frame Extension", actuallookupPricingDimreturn3)
                    ' Passes False as the final argument, as every history call in this method
                    ' does; 59390 marks this block.
                    AddPricingHistory("Interior Frame Extension", actuallookupPricingDimreturn3, iUnit, -1, CType(-1, Global.WeltaRia.SubUnitTypes), -1, "=", 59390, fpctuallookupPricingDimreturn3, False)
                End If
            End If
        End If
        ''PriceMod[3].Formula:
        ''        if (OptionComponentSelected("Q23_Frame_OtherJambExtensionWidth").Contains("Interior") 
        ''        && Q23_Frame_OtherJambExtensionWidth.IsVisibleOnProduct())
        ''        return 1;
        ''        return 0;
        If (winProps.QV23_Frame_OtherJambExtensionWidthAnswer <> "" AndAlso winProps.QV23_Frame_OtherJambExtensionWidthAnswer.IndexOf("Interior", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q23_Frame_OtherJambExtensionWidth) = True) Then '' ID: 42845
            ''        if (OptionComponentSelected("Q24_Frame_InteriorJambExtensionApplicationMethod") == "Applied 4 Sides" 
            ''        && Q24_Frame_InteriorJambExtensionApplicationMethod.IsVisibleOnProduct())
            ''        return 1;
            ''        return 0;
            If ((winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) = True)) Then '' ID: 42835
                ''        if (OptionComponentSelected("Q15_Frame_InteriorFrameMaterial") == "Wood Inside" 
                ''        && Q15_Frame_InteriorFrameMaterial.IsVisibleOnProduct())
                ''        return 1;
                ''        return 0;
                If ((winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) = True)) Then '' ID: 4234
                    ''        Lookup(MyProduct.ProductPriceBook,"Slider PVC Int Ext. 8 1-4 or 9 1-4 WOOD 4 sides", "0", Width, 0.0);
                    Dim actuallookupPricingDimreturn4 As Single = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. 8 1-4 or 9 1-4 WOOD 4 sides", "0", winPMC.ContainingUnit.Width, 0, Data.PricingReturnCodes.NoRound, m_iPriceBookID)
                    ' Completes the four standard combinations. With the other-jamb answer
                    ' containing Interior, both questions visible, the method one of the two
                    ' Applied values and the material one of the two materials, exactly one of
                    ' blocks 0 to 3 matches; any other answer leaves all four unmatched.
                    Dim fpctuallookupPricingDimreturn4 As Single = actuallookupPricingDimreturn4
                    ' If none of the ten blocks matches, SetPriceModValue is never called for
                    ' Interior Frame Extension, and this method leaves the container untouched.
                    winPMC.SetPriceModValue("Interior Frame Extension", actuallookupPricingDimreturn4)
                    ' 59392 marks this block; the value and its copy are the same Single from the
                    ' lookup above.
                    AddPricingHistory("Interior Frame Extension", actuallookupPricingDimreturn4, iUnit, -1, CType(-1, Global.WeltaRia.SubUnitTypes), -1, "=", 59392, fpctuallookupPricingDimreturn4, False)
                End If
            End If
        End If
        ''PriceMod[4].Formula:
        ''        if (Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric.FloatValue <= 12 
        ''        && Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric.IsVisibleOnProduct())
        ''        return 1;
        ''        return 0;
        If (winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue <= 12 AndAlso IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = True) Then '' ID: 42834
            ''        if (Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric.FloatValue > 2 
            ''        && Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric.IsVisibleOnProduct())
            ''        return 1;
            ''        return 0;
            If (winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue > 2 AndAlso IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = True) Then '' ID: 42835
                ''        if (OptionComponentSelected("Q24_Frame_InteriorJambExtensionApplicationMethod") == "Applied 3 Sides" 
                ''        && Q24_Frame_InteriorJambExtensionApplicationMethod.IsVisibleOnProduct())
                ''        return 1;
                ''        return 0;
                If ((winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) = True)) Then '' ID: 42836
                    ''        Lookup(MyProduct.ProductPriceBook,"Slider PVC Int Ext. Custom 2 to 12 3 sides", "0", Width, 0.0);
                    Dim actuallookupPricingDimreturn5 As Single = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 2 to 12 3 sides", "0", winPMC.ContainingUnit.Width, 0, Data.PricingReturnCodes.NoRound, m_iPriceBookID)
                    ' Custom width band: 12 passes both <= 12 and > 2, and so does 2.5. Exactly 2
                    ' fails > 2 and falls to blocks 6 to 9 instead, and 12.5 matches no custom
                    ' block. Material is not tested here, so PVC and wood units share one table.
                    Dim fpctuallookupPricingDimreturn5 As Single = actuallookupPricingDimreturn5
                    ' Unlike blocks 0 to 3, this block does not read the other-jamb answer, so it
                    ' can run on the same unit as one of them and make the later SetPriceModValue
                    ' call.
                    winPMC.SetPriceModValue("Interior Frame Extension", actuallookupPricingDimreturn5)
                    ' 38655 marks this block; its number lies well below those of the standard
                    ' blocks.
                    AddPricingHistory("Interior Frame Extension", actuallookupPricingDimreturn5, iUnit, -1, CType(-1, Global.WeltaRia.SubUnitTypes), -1, "=", 38655, fpctuallookupPricingDimreturn5, False)
                End If
            End If
        End If
        ''PriceMod[5].Formula:
        ''        if (Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric.FloatValue <= 12 
        ''        && Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric.IsVisibleOnProduct())
        ''        return 1;
        ''        return 0;
        If (winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue <= 12 AndAlso IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = True) Then '' ID: 42845
            ''        if (Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric.FloatValue > 2 
            ''        && Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric.IsVisibleOnProduct())
            ''        return 1;
            ''        return 0;
            If (winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue > 2 AndAlso IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = True) Then '' ID: 42846
                ''        if (OptionComponentSelected("Q24_Frame_InteriorJambExtensionApplicationMethod") == "Applied 4 Sides" 
                ''        && Q24_Frame_InteriorJambExtensionApplicationMethod.IsVisibleOnProduct())
                ''        return 1;
                ''        return 0;
                If ((winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) = True)) Then '' ID: 42847
                    ''        Lookup(MyProduct.ProductPriceBook,"Slider PVC Int Ext. Custom 2 to 12 4 sides", "0", Width, 0.0);
                    Dim actuallookupPricingDimreturn6 As Single = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 2 to 12 4 sides", "0", winPMC.ContainingUnit.Width, 0, Data.PricingReturnCodes.NoRound, m_iPriceBookID)
                    ' Same width band as block 4 but for Applied 4 Sides. The method answer holds
                    ' one value, so blocks 4 and 5 never both reach their lookup.
                    Dim fpctuallookupPricingDimreturn6 As Single = actuallookupPricingDimreturn6
                    ' Custom 2 to 12 4 sides table, keyed only by the unit width. Two units with
                    ' custom widths of 3 and 11 but the same overall width therefore get the same
                    ' amount.
                    winPMC.SetPriceModValue("Interior Frame Extension", actuallookupPricingDimreturn6)
                    ' 38660 marks this block in the history entry.
                    AddPricingHistory("Interior Frame Extension", actuallookupPricingDimreturn6, iUnit, -1, CType(-1, Global.WeltaRia.SubUnitTypes), -1, "=", 38660, fpctuallookupPricingDimreturn6, False)
                End If
            End If
        End If
        ''PriceMod[6].Formula:
        ''        if (Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric.FloatValue <= 2 
        ''        && Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric.IsVisibleOnProduct())
        ''        return 1;
        ''        return 0;
        If (winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2 AndAlso IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = True) Then '' ID: 42884
            ''        if (Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric.FloatValue > .75f 
            ''        && Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric.IsVisibleOnProduct())
            ''        return 1;
            ''        return 0;
            If (winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue > 0.75) AndAlso (IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = True) Then '' ID: 42885
                ''        if (OptionComponentSelected("Q24_Frame_InteriorJambExtensionApplicationMethod") == "Applied 3 Sides" 
                ''        && Q24_Frame_InteriorJambExtensionApplicationMethod.IsVisibleOnProduct())
                ''        return 1;
                ''        return 0;
                If ((winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) = True)) Then '' ID: 42837
                    ''        if (OptionComponentSelected("Q15_Frame_InteriorFrameMaterial") == "PVC Capped Inside" 
                    ''        && Q15_Frame_InteriorFrameMaterial.IsVisibleOnProduct())
                    ''        return 1;
                    ''        return 0;
                    If ((winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) = True)) Then '' ID: 4234
                        ''        Lookup(MyProduct.ProductPriceBook,"Slider PVC Int Ext. Custom 3-4 a 2 PVC 3 sides", "0", Width, 0.0);
                        Dim actuallookupPricingDimreturn7 As Single = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 3-4 a 2 PVC 3 sides", "0", winPMC.ContainingUnit.Width, 0, Data.PricingReturnCodes.NoRound, m_iPriceBookID)
                        ' Narrow custom band: 0.75 itself fails > 0.75, while 0.8 and 2 pass.
                        ' Method and material then choose among four tables, as in blocks 0 to 3.
                        Dim fpctuallookupPricingDimreturn7 As Single = actuallookupPricingDimreturn7
                        ' A custom width at or below 0.75, zero included, reaches no custom
                        ' lookup, so such a unit gets no Interior Frame Extension amount from this
                        ' method unless a standard block matched.
                        winPMC.SetPriceModValue("Interior Frame Extension", actuallookupPricingDimreturn7)
                        ' 59386 marks this block; its number sits among those of the standard
                        ' blocks rather than near blocks 4 and 5.
                        AddPricingHistory("Interior Frame Extension", actuallookupPricingDimreturn7, iUnit, -1, CType(-1, Global.WeltaRia.SubUnitTypes), -1, "=", 59386, fpctuallookupPricingDimreturn7, False)
                    End If
                End If
            End If
        End If
        ''PriceMod[7].Formula:
        ''        if (Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric.FloatValue <= 2 
        ''        && Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric.IsVisibleOnProduct())
        ''        return 1;
        ''        return 0;
        If (winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2 AndAlso IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = True) Then '' ID: 42887
            ''        if (Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric.FloatValue > .75f 
            ''        && Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric.IsVisibleOnProduct())
            ''        return 1;
            ''        return 0;
            If (winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue > 0.75) AndAlso (IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = True) Then '' ID: 42888
                ''        if (OptionComponentSelected("Q24_Frame_InteriorJambExtensionApplicationMethod") == "Applied 3 Sides" 
                ''        && Q24_Frame_InteriorJambExtensionApplicationMethod.IsVisibleOnProduct())
                ''        return 1;
                ''        return 0;
                If ((winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) = True)) Then '' ID: 42838
                    ''        if (OptionComponentSelected("Q15_Frame_InteriorFrameMaterial") == "Wood Inside" 
                    ''        && Q15_Frame_InteriorFrameMaterial.IsVisibleOnProduct())
                    ''        return 1;
                    ''        return 0;
                    If ((winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) = True)) Then '' ID: 4234
                        ''        Lookup(MyProduct.ProductPriceBook,"Slider PVC Int Ext. Custom 3-4 a 2 WOOD 3 sides", "0", Width, 0.0);
                        Dim actuallookupPricingDimreturn8 As Single = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 3-4 a 2 WOOD 3 sides", "0", winPMC.ContainingUnit.Width, 0, Data.PricingReturnCodes.NoRound, m_iPriceBookID)
                        ' Wood counterpart of block 6. The narrow band tests IsVisible on the
                        ' custom width question in both the <= 2 and > 0.75 tests, so hiding that
                        ' question skips all six custom blocks at their outer test.
                        Dim fpctuallookupPricingDimreturn8 As Single = actuallookupPricingDimreturn8
                        ' Writes under the same name as the standard blocks. When block 1 also
                        ' matched this unit, this later call is the last one for the name.
                        winPMC.SetPriceModValue("Interior Frame Extension", actuallookupPricingDimreturn8)
                        ' 59387 marks this block in the history entry.
                        AddPricingHistory("Interior Frame Extension", actuallookupPricingDimreturn8, iUnit, -1, CType(-1, Global.WeltaRia.SubUnitTypes), -1, "=", 59387, fpctuallookupPricingDimreturn8, False)
                    End If
                End If
            End If
        End If
        ''PriceMod[8].Formula:
        ''        if (Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric.FloatValue <= 2 
        ''        && Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric.IsVisibleOnProduct())
        ''        return 1;
        ''        return 0;
        If (winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2 AndAlso IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = True) Then '' ID: 42897
            ''        if (Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric.FloatValue > .75f 
            ''        && Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric.IsVisibleOnProduct())
            ''        return 1;
            ''        return 0;
            If (winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue > 0.75) AndAlso (IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = True) Then '' ID: 42898
                ''        if (OptionComponentSelected("Q24_Frame_InteriorJambExtensionApplicationMethod") == "Applied 4 Sides" 
                ''        && Q24_Frame_InteriorJambExtensionApplicationMethod.IsVisibleOnProduct())
                ''        return 1;
                ''        return 0;
                If ((winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) = True)) Then '' ID: 42839
                    ''        if (OptionComponentSelected("Q15_Frame_InteriorFrameMaterial") == "PVC Capped Inside" 
                    ''        && Q15_Frame_InteriorFrameMaterial.IsVisibleOnProduct())
                    ''        return 1;
                    ''        return 0;
                    If ((winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) = True)) Then '' ID: 4234
                        ''        Lookup(MyProduct.ProductPriceBook,"Slider PVC Int Ext. Custom 3-4 a 2 PVC 4 sides", "0", Width, 0.0);
                        Dim actuallookupPricingDimreturn9 As Single = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 3-4 a 2 PVC 4 sides", "0", winPMC.ContainingUnit.Width, 0, Data.PricingReturnCodes.NoRound, m_iPriceBookID)
                        ' Worked case: custom width 1.5, Applied 4 Sides and PVC Capped Inside
                        ' reach this lookup and no other custom lookup. 1.5 fails > 2 for blocks 4
                        ' and 5, and blocks 6, 7 and 9 need a different method or material.
                        Dim fpctuallookupPricingDimreturn9 As Single = actuallookupPricingDimreturn9
                        ' The lookup result is kept as a Single and passed with NoRound, as every
                        ' lookup here is, so it is written exactly as returned.
                        winPMC.SetPriceModValue("Interior Frame Extension", actuallookupPricingDimreturn9)
                        ' 59385 marks this block in the history entry.
                        AddPricingHistory("Interior Frame Extension", actuallookupPricingDimreturn9, iUnit, -1, CType(-1, Global.WeltaRia.SubUnitTypes), -1, "=", 59385, fpctuallookupPricingDimreturn9, False)
                    End If
                End If
            End If
        End If
        ''PriceMod[9].Formula:
        ''        if (Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric.FloatValue <= 2 
        ''        && Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric.IsVisibleOnProduct())
        ''        return 1;
        ''        return 0;
        If (winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2 AndAlso IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = True) Then '' ID: 42900
            ''        if (Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric.FloatValue > .75f 
            ''        && Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric.IsVisibleOnProduct())
            ''        return 1;
            ''        return 0;
            If (winProps.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue > 0.75) AndAlso (IsVisible(winProps.Q25_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = True) Then '' ID: 42901
                ''        if (OptionComponentSelected("Q24_Frame_InteriorJambExtensionApplicationMethod") == "Applied 4 Sides" 
                ''        && Q24_Frame_InteriorJambExtensionApplicationMethod.IsVisibleOnProduct())
                ''        return 1;
                ''        return 0;
                If ((winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod) = True)) Then '' ID: 42840
                    ''        if (OptionComponentSelected("Q15_Frame_InteriorFrameMaterial") == "Wood Inside" 
                    ''        && Q15_Frame_InteriorFrameMaterial.IsVisibleOnProduct())
                    ''        return 1;
                    ''        return 0;
                    If ((winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) = True)) Then '' ID: 4234
                        ''        Lookup(MyProduct.ProductPriceBook,"Slider PVC Int Ext. Custom 3-4 a 2 WOOD 4 sides", "0", Width, 0.0);
                        Dim actuallookupPricingDimreturn10 As Single = Me.DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 3-4 a 2 WOOD 4 sides", "0", winPMC.ContainingUnit.Width, 0, Data.PricingReturnCodes.NoRound, m_iPriceBookID)
                        ' Completes the narrow-band grid. With a custom width above 0.75 and at
                        ' most 2, both questions visible, and the method and material each one of
                        ' their two values, exactly one of blocks 6 to 9 reaches its lookup.
                        Dim fpctuallookupPricingDimreturn10 As Single = actuallookupPricingDimreturn10
                        ' As the last block, a match here makes this the final SetPriceModValue
                        ' call for Interior Frame Extension in this method.
                        winPMC.SetPriceModValue("Interior Frame Extension", actuallookupPricingDimreturn10)
                        ' 59388 marks this block. After this call the method ends with no return
                        ' value; its results are the container write and the history entry.
                        AddPricingHistory("Interior Frame Extension", actuallookupPricingDimreturn10, iUnit, -1, CType(-1, Global.WeltaRia.SubUnitTypes), -1, "=", 59388, fpctuallookupPricingDimreturn10, False)
                    End If
                End If
            End If
        End If


    End Sub
#End Region


End Class
