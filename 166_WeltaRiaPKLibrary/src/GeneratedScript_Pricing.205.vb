' Prices the Dynastie moulding option for a steel sidelite panel of one window unit, as one
' partial piece of the pricing class. One method reads the panel's style, the side the moulding is
' installed on and the colour-finish answers from the window properties. For each rule that
' matches, it looks up a price for the executive panel answer in either the white or the painted
' Dynastie sidelite table. Exterior rules assign the "Dynastie Moulding" price modifier in the
' shared container and interior rules then add to it, so the blocks depend on running in this
' order. Each applied rule is also logged through AddPricingHistory.
Imports System.Drawing
Imports WeltaRia.VSA1Pricing
Imports System.Runtime.InteropServices
Imports WeltaRia.VSATimers
Imports ZALDETIA.Services

Partial Public Class GeneratedScript_Pricing
Inherits WeltaRia.PKLibrary.NonCS_Pricing


#Region " PlantSubUnitTypes.PerimeterBasedTotal "
    ''' <summary>
    ''' Runs four rule blocks in a fixed order against the same "Dynastie Moulding" key of winPMC:
    ''' exterior white, exterior painted, interior white, then interior painted. Only answers from
    ''' winProps are read, and nothing is returned; the result lives in winPMC and in the pricing
    ''' history. iUnit is passed through to each history entry so it is tied to this unit.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB8_R71070(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Single-precision prices. dLookupValue ends as the value written to the container, which
        ' is a running total in the interior blocks, while dModValue keeps only the current rule's
        ' own amount for the history entry.
        Dim dModValue, dLookupValue As Single
        Dim sAttribute, sAttribute2, sTable As String
        ' Each block assigns all three strings before its lookup, so these starting values remain
        ' only when no block matches.
        sAttribute = "" : sAttribute2 = "" : sTable = ""


 	' Exterior moulding with no exterior paint. The paint answer is No or Interior, or the
 	' exterior is painted in different colours with a Primed or White #141 slab, for Both Sides or
 	' Exterior Only. Every alternative also requires the style and installation questions to be
 	' visible, which the later blocks do not test. The white table price is assigned here, not
 	' added.
 	If ((winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern") AndAlso (IsVisible(winProps.Q33_SidelitePanel_SteelSideliteStyle)) AndAlso (winProps.QV136_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Both Sides") AndAlso (IsVisible(winProps.Q136_SidelitePanel_SideliteDynastieMouldingInstallationOption)) AndAlso (winProps.QV66_ColorFinish_PaintAnswer = "No")) _
  OrElse ((winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern") AndAlso (IsVisible(winProps.Q33_SidelitePanel_SteelSideliteStyle)) AndAlso (winProps.QV136_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Both Sides") AndAlso (IsVisible(winProps.Q136_SidelitePanel_SideliteDynastieMouldingInstallationOption)) AndAlso (winProps.QV66_ColorFinish_PaintAnswer = "Interior")) _
  OrElse ((winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern") AndAlso (IsVisible(winProps.Q33_SidelitePanel_SteelSideliteStyle)) AndAlso (winProps.QV136_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Both Sides") AndAlso (IsVisible(winProps.Q136_SidelitePanel_SideliteDynastieMouldingInstallationOption)) AndAlso (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors") AndAlso (winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer = "Primed")) _
  OrElse ((winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern") AndAlso (IsVisible(winProps.Q33_SidelitePanel_SteelSideliteStyle)) AndAlso (winProps.QV136_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Both Sides") AndAlso (IsVisible(winProps.Q136_SidelitePanel_SideliteDynastieMouldingInstallationOption)) AndAlso (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors") AndAlso (winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer = "White #141")) _
  OrElse ((winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern") AndAlso (IsVisible(winProps.Q33_SidelitePanel_SteelSideliteStyle)) AndAlso (winProps.QV136_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Exterior Only") AndAlso (IsVisible(winProps.Q136_SidelitePanel_SideliteDynastieMouldingInstallationOption)) AndAlso (winProps.QV66_ColorFinish_PaintAnswer = "No")) _
  OrElse ((winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern") AndAlso (IsVisible(winProps.Q33_SidelitePanel_SteelSideliteStyle)) AndAlso (winProps.QV136_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Exterior Only") AndAlso (IsVisible(winProps.Q136_SidelitePanel_SideliteDynastieMouldingInstallationOption)) AndAlso (winProps.QV66_ColorFinish_PaintAnswer = "Interior")) _
  OrElse ((winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern") AndAlso (IsVisible(winProps.Q33_SidelitePanel_SteelSideliteStyle)) AndAlso (winProps.QV136_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Exterior Only") AndAlso (IsVisible(winProps.Q136_SidelitePanel_SideliteDynastieMouldingInstallationOption)) AndAlso (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors") AndAlso (winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer = "White #141")) _
  OrElse ((winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern") AndAlso (IsVisible(winProps.Q33_SidelitePanel_SteelSideliteStyle)) AndAlso (winProps.QV136_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Exterior Only") AndAlso (IsVisible(winProps.Q136_SidelitePanel_SideliteDynastieMouldingInstallationOption)) AndAlso (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors") AndAlso (winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer = "Primed")) Then
            ' The executive panel answer is the attribute passed to the lookup in all four blocks,
            ' so the same panel choice is priced from whichever table the matching block names.
            sAttribute = winProps.QV137_SidelitePanel_SideliteExecutivePanelAnswer
            sAttribute2 = String.Empty
            sTable = "Dynastie White Sidelites"
            ' The price book in m_iPriceBookID selects which book the table is read from; the
            ' result depends entirely on what LookupPricingAttr returns for this table and
            ' attribute.
            dLookupValue = DataAccess.LookupPricingAttr(sTable, "0", sAttribute, sAttribute2, m_iPriceBookID)
			' No accumulation happens in this block, so the logged amount equals the stored value.
			dModValue = dLookupValue
            ' Overwrites any earlier value under this key. This gives the interior blocks below a
            ' starting price to add to.
            winPMC.SetPriceModValue("Dynastie Moulding",dLookupValue)
            ' The "=" operator marks the entry as an assignment, and the total and step amount
            ' passed are equal. The rule number differs in each block, which tells the four rules
            ' apart in the history.
            AddPricingHistory("Dynastie Moulding",dLookupValue,iUnit,-1,CType(-1, SubUnitTypes),-1,"=",71515,dModValue,False)
 	End If


 	' Exterior moulding with a painted finish. An "Unanswered" slab colour is excluded like the
 	' white colours, so it gets no painted price from this branch. The last alternative excludes
 	' only an "Interior Only" installation.
 	If ((winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern") AndAlso (winProps.QV136_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Both Sides") AndAlso (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors") AndAlso (winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "Unanswered") AndAlso (winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "Primed") AndAlso (winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "White #141")) _
  OrElse ((winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern") AndAlso (winProps.QV136_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Both Sides") AndAlso (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color")) _
  OrElse ((winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern") AndAlso (winProps.QV136_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Exterior Only") AndAlso (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors") AndAlso (winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "White #141") AndAlso (winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "Unanswered") AndAlso (winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "Primed")) _
  OrElse ((winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern") AndAlso (winProps.QV136_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Exterior Only") AndAlso (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color")) _
  OrElse ((winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern") AndAlso (winProps.QV136_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer <> "Interior Only") AndAlso (winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)")) Then
            sAttribute = winProps.QV137_SidelitePanel_SideliteExecutivePanelAnswer
            sAttribute2 = String.Empty
            ' The lookup is the same as in the white block, but against the painted table. If both
            ' exterior blocks match, this later assignment replaces the white price.
            sTable = "Dynastie Painted Sidelites"
            dLookupValue = DataAccess.LookupPricingAttr(sTable, "0", sAttribute, sAttribute2, m_iPriceBookID)
			dModValue = dLookupValue
            winPMC.SetPriceModValue("Dynastie Moulding",dLookupValue)
            ' Logged as an assignment, like the white exterior rule, with its own rule number.
            AddPricingHistory("Dynastie Moulding",dLookupValue,iUnit,-1,CType(-1, SubUnitTypes),-1,"=",71516,dModValue,False)
 	End If


 	' Interior moulding with no interior paint. The paint answer is No or Exterior, or the
 	' interior is painted in different colours with a White #141 or Primed slab, for Both Sides or
 	' Interior Only. For Both Sides this adds to the exterior price set above. For Interior Only
 	' neither exterior block can match, so the sum starts from whatever the container already
 	' holds for this key. Example: Both Sides, paint No, both questions visible and a white price
 	' of 25 gives 25 set by the first block, then 25 added here, for a total of 50.
 	If ((winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern") AndAlso (winProps.QV136_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Both Sides") AndAlso (winProps.QV66_ColorFinish_PaintAnswer = "No")) _
  OrElse ((winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern") AndAlso (winProps.QV136_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Both Sides") AndAlso (winProps.QV66_ColorFinish_PaintAnswer = "Exterior")) _
  OrElse ((winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern") AndAlso (winProps.QV136_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Both Sides") AndAlso (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors") AndAlso (winProps.QV76_ColorFinish_InteriorSlabColorAnswer = "White #141")) _
  OrElse ((winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern") AndAlso (winProps.QV136_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Both Sides") AndAlso (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors") AndAlso (winProps.QV76_ColorFinish_InteriorSlabColorAnswer = "Primed")) _
  OrElse ((winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern") AndAlso (winProps.QV136_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Interior Only") AndAlso (winProps.QV66_ColorFinish_PaintAnswer = "No")) _
  OrElse ((winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern") AndAlso (winProps.QV136_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Interior Only") AndAlso (winProps.QV66_ColorFinish_PaintAnswer = "Exterior")) _
  OrElse ((winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern") AndAlso (winProps.QV136_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Interior Only") AndAlso (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors") AndAlso (winProps.QV76_ColorFinish_InteriorSlabColorAnswer = "Primed")) _
  OrElse ((winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern") AndAlso (winProps.QV136_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Interior Only") AndAlso (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors") AndAlso (winProps.QV76_ColorFinish_InteriorSlabColorAnswer = "White #141")) Then
            sAttribute = winProps.QV137_SidelitePanel_SideliteExecutivePanelAnswer
            sAttribute2 = String.Empty
            sTable = "Dynastie White Sidelites"
            dLookupValue = DataAccess.LookupPricingAttr(sTable, "0", sAttribute, sAttribute2, m_iPriceBookID)
			' Taken before the addition, so the history records this rule's own amount rather than
			' the running total.
			dModValue = dLookupValue
            ' Adds the current container value, which an exterior block may have just set. Moving
            ' this block above the exterior ones would change the total.
            dLookupValue += winPMC.GetPriceModValue("Dynastie Moulding")
            winPMC.SetPriceModValue("Dynastie Moulding",dLookupValue)
            ' The "+" operator marks an accumulation, with dLookupValue as the new total and
            ' dModValue as the increment. Example: an exterior painted price of 40 plus an
            ' interior white price of 25 logs a total of 65 with an increment of 25.
            AddPricingHistory("Dynastie Moulding",dLookupValue,iUnit,-1,CType(-1, SubUnitTypes),-1,"+",71517,dModValue,False)
 	End If


 	' Interior moulding with a painted finish. "Unanswered" is excluded here as in the exterior
 	' painted block. The last alternative matches the same "Yes (Exterior and Interior Same)"
 	' answer as the exterior painted block, so for Both Sides both blocks fire. Example: painted
 	' price 40 is set to 40, then 40 is added, giving 80.
 	If ((winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern") AndAlso (winProps.QV136_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Both Sides") AndAlso (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors") AndAlso (winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "Unanswered") AndAlso (winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "Primed") AndAlso (winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "White #141")) _
  OrElse ((winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern") AndAlso (winProps.QV136_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Both Sides") AndAlso (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color")) _
  OrElse ((winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern") AndAlso (winProps.QV136_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Interior Only") AndAlso (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors") AndAlso (winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "White #141") AndAlso (winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "Primed") AndAlso (winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "Unanswered")) _
  OrElse ((winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern") AndAlso (winProps.QV136_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer = "Interior Only") AndAlso (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color")) _
  OrElse ((winProps.QV33_SidelitePanel_SteelSideliteStyleAnswer = "Dynastie Moulding Pattern") AndAlso (winProps.QV136_SidelitePanel_SideliteDynastieMouldingInstallationOptionAnswer <> "Exterior Only") AndAlso (winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)")) Then
            sAttribute = winProps.QV137_SidelitePanel_SideliteExecutivePanelAnswer
            sAttribute2 = String.Empty
            ' Reads the painted table for the interior side and adds the result on top, the same
            ' way as the interior white block.
            sTable = "Dynastie Painted Sidelites"
            dLookupValue = DataAccess.LookupPricingAttr(sTable, "0", sAttribute, sAttribute2, m_iPriceBookID)
			dModValue = dLookupValue
            ' If the interior white block also matched, this adds a second interior amount to the
            ' same key. The container total then includes the exterior price and both interior
            ' prices.
            dLookupValue += winPMC.GetPriceModValue("Dynastie Moulding")
            winPMC.SetPriceModValue("Dynastie Moulding",dLookupValue)
            ' Logged as an accumulation with its own rule number, passing the new total and this
            ' rule's increment.
            AddPricingHistory("Dynastie Moulding",dLookupValue,iUnit,-1,CType(-1, SubUnitTypes),-1,"+",71518,dModValue,False)
 	End If


    End Sub
#End Region

End Class ' Pricing class
