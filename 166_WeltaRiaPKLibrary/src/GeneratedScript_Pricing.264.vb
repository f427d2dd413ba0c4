' Works out the optional-feature price modifiers for one window unit under price book 9. It reads
' the unit's stored question answers in winProps. Each matching rule either hands off to a rule
' method of the same shape or writes a fixed or table-looked-up amount into winPMC, then records
' the value with AddPricingHistory. The rule blocks run top to bottom, and none of them ends the
' method early. The only state carried from one block to the next is the pair of cached
' custom-condition flags on winProps and the two scratch Singles.
Option Explicit On
Option Strict On

Imports WeltaRia
Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
  Inherits NonCS_Pricing

  ''' <summary>
  ''' Runs each rule block in order for the unit numbered iUnit and writes its results into winPMC.
  ''' Several blocks can match for the same unit. The preset and custom interior-extension blocks
  ''' all write the same "Interior Frame Extension" key, so the order of the blocks decides the
  ''' order of those calls. wsProps and gaProps are never read here; they are only passed on to the
  ''' delegated rule methods.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB9_R77038(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
    ' PD1 is the working amount for each block. PD2 copies it just before the history call, which
    ' receives the value in two argument positions. Neither variable is reset between blocks, so
    ' each block assigns PD1 before reading it.
    Dim PD1 As Single
    Dim PD2 As Single

    ' The three product-type tests are separate Ifs, not an ElseIf chain. Each one is judged on
    ' its own, and none of them checks question visibility.
    If winProps.iPType = ProductTypes.Basement Then
      GeneratePriceMods_PB9_R77076(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    If winProps.iPType = ProductTypes.BasementSS00087 Then
      GeneratePriceMods_PB9_R77077(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    If winProps.iPType = ProductTypes.EgressSS0054 Then
      GeneratePriceMods_PB9_R77081(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' Lazy one-time evaluation: CustomCondition is called only while the CFNotSet flag is still
    ' True. The result is then cached on winProps, and the flag is cleared so later checks on the
    ' same winProps reuse it.
    If winProps.CFNotSet_IsClientIDR1101 Then
      winProps.CF_IsClientIDR1101 = CustomCondition("IsClientIDR1101", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
      winProps.CFNotSet_IsClientIDR1101 = False
    End If
    If winProps.CF_IsClientIDR1101 Then
      GeneratePriceMods_PB9_R77082(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' The flag was already cleared by the block above, so this guard skips evaluation and the
    ' cached result is reused. Because the two Ifs test the same cached Boolean, exactly one of
    ' R77082 and R77083 runs.
    If winProps.CFNotSet_IsClientIDR1101 Then
      winProps.CF_IsClientIDR1101 = CustomCondition("IsClientIDR1101", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
      winProps.CFNotSet_IsClientIDR1101 = False
    End If
    If Not winProps.CF_IsClientIDR1101 Then
      GeneratePriceMods_PB9_R77083(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' AndAlso binds tighter than OrElse, so this reads as (exterior answer differs AND exterior
    ' question visible) OR (interior answer differs AND interior question visible). The comparison
    ' binds tighter than Not, so "Not IsVisible(q) = False" means Not (IsVisible(q) = False),
    ' which is simply "q is visible".
    If winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer <> "LowE-PLUS" AndAlso Not Me.IsVisible(winProps.Q7_Glass_ExteriorPanelGlassType) = False OrElse winProps.QV8_Glass_InteriorPanelGlassTypeAnswer <> "LowE-PLUS" AndAlso Not Me.IsVisible(winProps.Q8_Glass_InteriorPanelGlassType) = False Then
      GeneratePriceMods_PB9_R85997(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' Mirror of the test above with "=" in place of "<>". Example: exterior "LowE-PLUS" and
    ' interior anything else, both visible, satisfies both conditions, so R85997 and R85998 both
    ' run.
    If winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer = "LowE-PLUS" AndAlso Not Me.IsVisible(winProps.Q7_Glass_ExteriorPanelGlassType) = False OrElse winProps.QV8_Glass_InteriorPanelGlassTypeAnswer = "LowE-PLUS" AndAlso Not Me.IsVisible(winProps.Q8_Glass_InteriorPanelGlassType) = False Then
      GeneratePriceMods_PB9_R85998(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    If winProps.CFNotSet_IsTypicalGrillePattern Then
      winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
      winProps.CFNotSet_IsTypicalGrillePattern = False
    End If
    If winProps.CF_IsTypicalGrillePattern Then
      GeneratePriceMods_PB9_R77271(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' The null/empty guard comes first so that IndexOf is never called on Nothing. The match is a
    ' case-insensitive substring search, so any answer containing "two", "Two" or "TWO" anywhere
    ' qualifies.
    If Not String.IsNullOrEmpty(winProps.QV35_Screen_ScreenOptionAnswer) AndAlso winProps.QV35_Screen_ScreenOptionAnswer.IndexOf("two", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso Not Me.IsVisible(winProps.Q35_Screen_ScreenOption) = False Then
      ' Fixed-amount pattern, used again for the Keylock, Keyed Alike, Sash Lock, handle and
      ' anodized blocks. PD1 is zeroed and then has the constant added, so the stored amount is
      ' exactly the constant (here 368).
      PD1 = 0.0!
      PD1 += 368.0!
      PD2 = PD1
      ' The price mod and its history entry use the same key text. The history call passes -1
      ' placeholders, the "=" operator string, a block-specific number and PD2.
      winPMC.SetPriceModValue("Screen", PD1)
      Me.AddPricingHistory("Screen", PD1, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78077, PD2, False)
    End If

    If winProps.QV41_Screen_ScreenMeshAnswer = "Aluminum Mesh" AndAlso Not Me.IsVisible(winProps.Q41_Screen_ScreenMesh) = False Then
      GeneratePriceMods_PB9_R77272(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' Unlike the other answer tests in this method, this one does not check IsVisible, so a stored
    ' "Reinforced Meeting Sash" answer triggers R77087 even when the question is hidden.
    If winProps.QV42_Hardware_ReinforcedMeetingSashAnswer = "Reinforced Meeting Sash" Then
      GeneratePriceMods_PB9_R77087(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' The literal is "3 sides" here and "4 Sides" in the next block. With binary string
    ' comparison, the stored answer must match each casing exactly, or neither J-trim block fires.
    If winProps.QV17_Frame_InteriorPVCJTrim34Answer = "3 sides" AndAlso Not Me.IsVisible(winProps.Q17_Frame_InteriorPVCJTrim34) = False Then
      ' Table-lookup pattern: the unit's width is the input to LookupPricingDim, and the result
      ' replaces PD1. The other arguments are fixed: a table name, "0", 0.0, a zero return code
      ' and this instance's price book id. CType(Me, VSAPKLibrary) throws InvalidCastException if
      ' this object is not a VSAPKLibrary.
      PD1 = winPMC.ContainingUnit.Width
      PD1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider Luma Interior J 3 sides", "0", PD1, 0.0!, CType(0, PricingReturnCodes), m_iPriceBookID)
      PD2 = PD1
      winPMC.SetPriceModValue("Interior PVC J Trim", PD1)
      Me.AddPricingHistory("Interior PVC J Trim", PD1, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78085, PD2, False)
    End If

    If winProps.QV17_Frame_InteriorPVCJTrim34Answer = "4 Sides" AndAlso Not Me.IsVisible(winProps.Q17_Frame_InteriorPVCJTrim34) = False Then
      ' Same lookup as the 3-sides block but against the 4-sides table. It writes the same
      ' "Interior PVC J Trim" key, so only the answer decides which table prices the trim.
      PD1 = winPMC.ContainingUnit.Width
      PD1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider Luma Interior J 4 sides", "0", PD1, 0.0!, CType(0, PricingReturnCodes), m_iPriceBookID)
      PD2 = PD1
      winPMC.SetPriceModValue("Interior PVC J Trim", PD1)
      Me.AddPricingHistory("Interior PVC J Trim", PD1, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78086, PD2, False)
    End If

    ' A doubled quote inside a VB string literal is one quote character, so the jamb-extension
    ' literals below compare against answers such as 8 1/2" Extended to Interior.
    If winProps.QV36_Frame_LumaExteriorFrameExtensionAnswer = "1 3/8 Aluminum Extension" AndAlso Not Me.IsVisible(winProps.Q36_Frame_LumaExteriorFrameExtension) = False Then
      GeneratePriceMods_PB9_R84249(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' Preset-width grid, first cell: width 8 1/2" or 9 1/2", applied to 3 sides, PVC capped
    ' interior. All three questions must be visible. Because AndAlso outranks OrElse, each side of
    ' the OrElse is a full width+method+material conjunction.
    If winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "8 1/2"" Extended to Interior" AndAlso Not Me.IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth) = False AndAlso winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso Not Me.IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) = False AndAlso winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso Not Me.IsVisible(winProps.Q18_Frame_InteriorFrameMaterial) = False OrElse winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "9 1/2"" Extended to Interior" AndAlso Not Me.IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth) = False AndAlso winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso Not Me.IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) = False AndAlso winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso Not Me.IsVisible(winProps.Q18_Frame_InteriorFrameMaterial) = False Then
      PD1 = winPMC.ContainingUnit.Width
      PD1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. 8 1-4 or 9 1-4 PVC 3 sides", "0", PD1, 0.0!, CType(0, PricingReturnCodes), m_iPriceBookID)
      PD2 = PD1
      winPMC.SetPriceModValue("Interior Frame Extension", PD1)
      Me.AddPricingHistory("Interior Frame Extension", PD1, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78756, PD2, False)
    End If

    ' Same widths and 3-sides method as the block above, but with "Wood Inside" material. The
    ' material answer alone separates the two, so for a given unit at most one of them matches.
    If winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "8 1/2"" Extended to Interior" AndAlso Not Me.IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth) = False AndAlso winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso Not Me.IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) = False AndAlso winProps.QV18_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso Not Me.IsVisible(winProps.Q18_Frame_InteriorFrameMaterial) = False OrElse winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "9 1/2"" Extended to Interior" AndAlso Not Me.IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth) = False AndAlso winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso Not Me.IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) = False AndAlso winProps.QV18_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso Not Me.IsVisible(winProps.Q18_Frame_InteriorFrameMaterial) = False Then
      PD1 = winPMC.ContainingUnit.Width
      PD1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. 8 1-4 or 9 1-4 WOOD 3 sides", "0", PD1, 0.0!, CType(0, PricingReturnCodes), m_iPriceBookID)
      PD2 = PD1
      winPMC.SetPriceModValue("Interior Frame Extension", PD1)
      Me.AddPricingHistory("Interior Frame Extension", PD1, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78757, PD2, False)
    End If

    ' 8 1/2" or 9 1/2" applied 4 sides with PVC capped interior, priced from the PVC 4-sides
    ' table.
    If winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "8 1/2"" Extended to Interior" AndAlso Not Me.IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth) = False AndAlso winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso Not Me.IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) = False AndAlso winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso Not Me.IsVisible(winProps.Q18_Frame_InteriorFrameMaterial) = False OrElse winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "9 1/2"" Extended to Interior" AndAlso Not Me.IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth) = False AndAlso winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso Not Me.IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) = False AndAlso winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso Not Me.IsVisible(winProps.Q18_Frame_InteriorFrameMaterial) = False Then
      PD1 = winPMC.ContainingUnit.Width
      PD1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. 8 1-4 or 9 1-4 PVC 4 sides", "0", PD1, 0.0!, CType(0, PricingReturnCodes), m_iPriceBookID)
      PD2 = PD1
      winPMC.SetPriceModValue("Interior Frame Extension", PD1)
      Me.AddPricingHistory("Interior Frame Extension", PD1, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78758, PD2, False)
    End If

    ' The two OrElse branches are written in the reverse width order (9 1/2" first), but the
    ' accepted set is the same as in the other 8 1/2"/9 1/2" blocks: those widths, 4 sides, wood
    ' interior.
    If winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "9 1/2"" Extended to Interior" AndAlso Not Me.IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth) = False AndAlso winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso Not Me.IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) = False AndAlso winProps.QV18_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso Not Me.IsVisible(winProps.Q18_Frame_InteriorFrameMaterial) = False OrElse winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "8 1/2"" Extended to Interior" AndAlso Not Me.IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth) = False AndAlso winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso Not Me.IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) = False AndAlso winProps.QV18_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso Not Me.IsVisible(winProps.Q18_Frame_InteriorFrameMaterial) = False Then
      PD1 = winPMC.ContainingUnit.Width
      PD1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. 8 1-4 or 9 1-4 WOOD 4 sides", "0", PD1, 0.0!, CType(0, PricingReturnCodes), m_iPriceBookID)
      PD2 = PD1
      winPMC.SetPriceModValue("Interior Frame Extension", PD1)
      Me.AddPricingHistory("Interior Frame Extension", PD1, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78759, PD2, False)
    End If

    ' The wider preset pair uses different literal text, "10 1/4"" (Extended to Interior)" and
    ' "10"" (Extended to Interior)", with parentheses. The stored answer must carry those exact
    ' characters. This cell is 4 sides with wood.
    If winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "10 1/4"" (Extended to Interior)" AndAlso Not Me.IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth) = False AndAlso winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso Not Me.IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) = False AndAlso winProps.QV18_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso Not Me.IsVisible(winProps.Q18_Frame_InteriorFrameMaterial) = False OrElse winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "10"" (Extended to Interior)" AndAlso Not Me.IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth) = False AndAlso winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso Not Me.IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) = False AndAlso winProps.QV18_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso Not Me.IsVisible(winProps.Q18_Frame_InteriorFrameMaterial) = False Then
      PD1 = winPMC.ContainingUnit.Width
      PD1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. 9 3-4 or 10 WOOD 4 sides", "0", PD1, 0.0!, CType(0, PricingReturnCodes), m_iPriceBookID)
      PD2 = PD1
      winPMC.SetPriceModValue("Interior Frame Extension", PD1)
      Me.AddPricingHistory("Interior Frame Extension", PD1, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78760, PD2, False)
    End If

    ' 10 1/4" or 10" width, applied 4 sides, PVC capped interior.
    If winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "10 1/4"" (Extended to Interior)" AndAlso Not Me.IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth) = False AndAlso winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso Not Me.IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) = False AndAlso winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso Not Me.IsVisible(winProps.Q18_Frame_InteriorFrameMaterial) = False OrElse winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "10"" (Extended to Interior)" AndAlso Not Me.IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth) = False AndAlso winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso Not Me.IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) = False AndAlso winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso Not Me.IsVisible(winProps.Q18_Frame_InteriorFrameMaterial) = False Then
      PD1 = winPMC.ContainingUnit.Width
      PD1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. 9 3-4 or 10 PVC 4 sides", "0", PD1, 0.0!, CType(0, PricingReturnCodes), m_iPriceBookID)
      PD2 = PD1
      winPMC.SetPriceModValue("Interior Frame Extension", PD1)
      Me.AddPricingHistory("Interior Frame Extension", PD1, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78761, PD2, False)
    End If

    ' 10 1/4" or 10" width, applied 3 sides, wood interior.
    If winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "10 1/4"" (Extended to Interior)" AndAlso Not Me.IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth) = False AndAlso winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso Not Me.IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) = False AndAlso winProps.QV18_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso Not Me.IsVisible(winProps.Q18_Frame_InteriorFrameMaterial) = False OrElse winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "10"" (Extended to Interior)" AndAlso Not Me.IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth) = False AndAlso winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso Not Me.IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) = False AndAlso winProps.QV18_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso Not Me.IsVisible(winProps.Q18_Frame_InteriorFrameMaterial) = False Then
      PD1 = winPMC.ContainingUnit.Width
      PD1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. 9 3-4 or 10 WOOD 3 sides", "0", PD1, 0.0!, CType(0, PricingReturnCodes), m_iPriceBookID)
      PD2 = PD1
      winPMC.SetPriceModValue("Interior Frame Extension", PD1)
      Me.AddPricingHistory("Interior Frame Extension", PD1, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78762, PD2, False)
    End If

    ' Last preset cell: 10 1/4" or 10" width, applied 3 sides, PVC capped interior. Across the
    ' eight preset blocks, the (width, method, material) combinations do not overlap.
    If winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "10 1/4"" (Extended to Interior)" AndAlso Not Me.IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth) = False AndAlso winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso Not Me.IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) = False AndAlso winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso Not Me.IsVisible(winProps.Q18_Frame_InteriorFrameMaterial) = False OrElse winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "10"" (Extended to Interior)" AndAlso Not Me.IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth) = False AndAlso winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso Not Me.IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) = False AndAlso winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso Not Me.IsVisible(winProps.Q18_Frame_InteriorFrameMaterial) = False Then
      PD1 = winPMC.ContainingUnit.Width
      PD1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. 9 3-4 or 10 PVC 3 sides", "0", PD1, 0.0!, CType(0, PricingReturnCodes), m_iPriceBookID)
      PD2 = PD1
      winPMC.SetPriceModValue("Interior Frame Extension", PD1)
      Me.AddPricingHistory("Interior Frame Extension", PD1, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78763, PD2, False)
    End If

    ' Custom-width grid, first range: the numeric answer must lie in the closed interval 0.5 to
    ' 2.0, and the Q32 visibility test appears once for each bound. Worked values: 0.5 and 2.0
    ' both match, 0.4 matches no custom block, and 2.01 falls to the 2-to-12 blocks further down.
    If winProps.QV32_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2.0! AndAlso Not Me.IsVisible(winProps.Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = False AndAlso winProps.QV32_Frame_CustomInteriorJambExtensionWidthFloatValue >= 0.5! AndAlso Not Me.IsVisible(winProps.Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = False AndAlso winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso Not Me.IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) = False AndAlso winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso Not Me.IsVisible(winProps.Q18_Frame_InteriorFrameMaterial) = False Then
      PD1 = winPMC.ContainingUnit.Width
      PD1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 3-4 a 2 PVC 3 sides", "0", PD1, 0.0!, CType(0, PricingReturnCodes), m_iPriceBookID)
      PD2 = PD1
      winPMC.SetPriceModValue("Interior Frame Extension", PD1)
      Me.AddPricingHistory("Interior Frame Extension", PD1, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78764, PD2, False)
    End If

    ' Same 0.5–2.0 range and 3-sides method, with wood interior material.
    If winProps.QV32_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2.0! AndAlso Not Me.IsVisible(winProps.Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = False AndAlso winProps.QV32_Frame_CustomInteriorJambExtensionWidthFloatValue >= 0.5! AndAlso Not Me.IsVisible(winProps.Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = False AndAlso winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso Not Me.IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) = False AndAlso winProps.QV18_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso Not Me.IsVisible(winProps.Q18_Frame_InteriorFrameMaterial) = False Then
      PD1 = winPMC.ContainingUnit.Width
      PD1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 3-4 a 2 WOOD 3 sides", "0", PD1, 0.0!, CType(0, PricingReturnCodes), m_iPriceBookID)
      PD2 = PD1
      winPMC.SetPriceModValue("Interior Frame Extension", PD1)
      Me.AddPricingHistory("Interior Frame Extension", PD1, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78765, PD2, False)
    End If

    ' 0.5–2.0 range, applied 4 sides, PVC capped interior.
    If winProps.QV32_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2.0! AndAlso Not Me.IsVisible(winProps.Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = False AndAlso winProps.QV32_Frame_CustomInteriorJambExtensionWidthFloatValue >= 0.5! AndAlso Not Me.IsVisible(winProps.Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = False AndAlso winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso Not Me.IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) = False AndAlso winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso Not Me.IsVisible(winProps.Q18_Frame_InteriorFrameMaterial) = False Then
      PD1 = winPMC.ContainingUnit.Width
      PD1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 3-4 a 2 PVC 4 sides", "0", PD1, 0.0!, CType(0, PricingReturnCodes), m_iPriceBookID)
      PD2 = PD1
      winPMC.SetPriceModValue("Interior Frame Extension", PD1)
      Me.AddPricingHistory("Interior Frame Extension", PD1, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78766, PD2, False)
    End If

    ' 0.5–2.0 range, applied 4 sides, wood interior.
    If winProps.QV32_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2.0! AndAlso Not Me.IsVisible(winProps.Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = False AndAlso winProps.QV32_Frame_CustomInteriorJambExtensionWidthFloatValue >= 0.5! AndAlso Not Me.IsVisible(winProps.Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = False AndAlso winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso Not Me.IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) = False AndAlso winProps.QV18_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso Not Me.IsVisible(winProps.Q18_Frame_InteriorFrameMaterial) = False Then
      PD1 = winPMC.ContainingUnit.Width
      PD1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 3-4 a 2 WOOD 4 sides", "0", PD1, 0.0!, CType(0, PricingReturnCodes), m_iPriceBookID)
      PD2 = PD1
      winPMC.SetPriceModValue("Interior Frame Extension", PD1)
      Me.AddPricingHistory("Interior Frame Extension", PD1, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78767, PD2, False)
    End If

    ' The second custom range is exclusive at 2 (> 2.0) and inclusive at 12 (<= 12.0), so 2.0 is
    ' priced only by the small-range blocks. This range does not test interior material, so PVC
    ' and wood share one table per side count. Values above 12.0 match no custom block.
    If winProps.QV32_Frame_CustomInteriorJambExtensionWidthFloatValue <= 12.0! AndAlso Not Me.IsVisible(winProps.Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = False AndAlso winProps.QV32_Frame_CustomInteriorJambExtensionWidthFloatValue > 2.0! AndAlso Not Me.IsVisible(winProps.Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = False AndAlso winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso Not Me.IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) = False Then
      PD1 = winPMC.ContainingUnit.Width
      PD1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 2 to 12 3 sides", "0", PD1, 0.0!, CType(0, PricingReturnCodes), m_iPriceBookID)
      PD2 = PD1
      winPMC.SetPriceModValue("Interior Frame Extension", PD1)
      Me.AddPricingHistory("Interior Frame Extension", PD1, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78768, PD2, False)
    End If

    ' 2-to-12 range applied 4 sides. This block and the one above differ only in the
    ' application-method answer.
    If winProps.QV32_Frame_CustomInteriorJambExtensionWidthFloatValue <= 12.0! AndAlso Not Me.IsVisible(winProps.Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = False AndAlso winProps.QV32_Frame_CustomInteriorJambExtensionWidthFloatValue > 2.0! AndAlso Not Me.IsVisible(winProps.Q32_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = False AndAlso winProps.QV31_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso Not Me.IsVisible(winProps.Q31_Frame_InteriorJambExtensionApplicationMethod) = False Then
      PD1 = winPMC.ContainingUnit.Width
      PD1 = CType(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 2 to 12 4 sides", "0", PD1, 0.0!, CType(0, PricingReturnCodes), m_iPriceBookID)
      PD2 = PD1
      winPMC.SetPriceModValue("Interior Frame Extension", PD1)
      Me.AddPricingHistory("Interior Frame Extension", PD1, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78769, PD2, False)
    End If

    ' Both the extension material and the jamb width must match, and both questions must be
    ' visible, before R84305 runs. The width literal "9 1/8"" Extended to Interior" appears in no
    ' other block.
    If winProps.QV43_Frame_LumaExtensionMaterialAnswer = "Aluminum" AndAlso Not Me.IsVisible(winProps.Q43_Frame_LumaExtensionMaterial) = False AndAlso winProps.QV30_Frame_OtherJambExtensionWidthAnswer = "9 1/8"" Extended to Interior" AndAlso Not Me.IsVisible(winProps.Q30_Frame_OtherJambExtensionWidth) = False Then
      GeneratePriceMods_PB9_R84305(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' Fixed 294 for the keylock option when its question is visible.
    If winProps.QV15_Hardware_KeyedOptionAnswer = "With Keylock" AndAlso Not Me.IsVisible(winProps.Q15_Hardware_KeyedOption) = False Then
      PD1 = 0.0!
      PD1 += 294.0!
      PD2 = PD1
      winPMC.SetPriceModValue("Keylock", PD1)
      Me.AddPricingHistory("Keylock", PD1, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78080, PD2, False)
    End If

    ' Fixed 37 for keyed-alike, tested separately from Keylock, so either one, both or neither may
    ' be charged.
    If winProps.QV33_Hardware_KeyedAlikeAnswer = "Keyed Alike" AndAlso Not Me.IsVisible(winProps.Q33_Hardware_KeyedAlike) = False Then
      PD1 = 0.0!
      PD1 += 37.0!
      PD2 = PD1
      winPMC.SetPriceModValue("Keyed Alike Price", PD1)
      Me.AddPricingHistory("Keyed Alike Price", PD1, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78081, PD2, False)
    End If

    ' Fixed 47 for the sash lock when its question is visible.
    If winProps.QV44_Hardware_SashLockAnswer = "Sash Lock" AndAlso Not Me.IsVisible(winProps.Q44_Hardware_SashLock) = False Then
      PD1 = 0.0!
      PD1 += 47.0!
      PD2 = PD1
      winPMC.SetPriceModValue("Sash Lock", PD1)
      Me.AddPricingHistory("Sash Lock", PD1, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78082, PD2, False)
    End If

    ' Series 18 is required on both sides of the OrElse, so neither assembly answer charges handle
    ' installation for any other series. Either of the two listed assembly answers, with the
    ' question visible, adds 61.
    If winProps.iSeriesID = 18 AndAlso winProps.QV45_UnitType_AssemblyAnswer = "Knocked Down (Frame Assembled, Handle Installed)" AndAlso Not Me.IsVisible(winProps.Q45_UnitType_Assembly) = False OrElse winProps.iSeriesID = 18 AndAlso winProps.QV45_UnitType_AssemblyAnswer = "FA Mobile panel Loose Handle Installed" AndAlso Not Me.IsVisible(winProps.Q45_UnitType_Assembly) = False Then
      PD1 = 0.0!
      PD1 += 61.0!
      PD2 = PD1
      winPMC.SetPriceModValue("Handle installation", PD1)
      Me.AddPricingHistory("Handle installation", PD1, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 77902, PD2, False)
    End If

    ' Fixed 2448 for a clear anodized exterior aluminum color.
    If winProps.QV38_BaseColor_ExteriorAluminumBaseColorAnswer = "Clear Anodized" AndAlso Not Me.IsVisible(winProps.Q38_BaseColor_ExteriorAluminumBaseColor) = False Then
      PD1 = 0.0!
      PD1 += 2448.0!
      PD2 = PD1
      winPMC.SetPriceModValue("Annodized Exterior", PD1)
      Me.AddPricingHistory("Annodized Exterior", PD1, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 85333, PD2, False)
    End If

    ' The interior color is charged independently of the exterior. Both answered "Clear Anodized"
    ' and visible gives two entries of 2448 each under separate keys.
    If winProps.QV39_BaseColor_InteriorAluminumBaseColorAnswer = "Clear Anodized" AndAlso Not Me.IsVisible(winProps.Q39_BaseColor_InteriorAluminumBaseColor) = False Then
      PD1 = 0.0!
      PD1 += 2448.0!
      PD2 = PD1
      winPMC.SetPriceModValue("Annodized Interior", PD1)
      Me.AddPricingHistory("Annodized Interior", PD1, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 85334, PD2, False)
    End If

  End Sub


End Class
