' Adds option prices for one window unit on top of the base rules in GeneratePriceMods_PB7_S1, by
' running a fixed sequence of rule blocks against the unit's configuration answers. Each block
' tests answer values, usually together with IsVisible on the matching question. When a block
' matches, it writes a named value into the unit's PriceModContainer and logs the step through
' AddPricingHistory. Order matters: some blocks read back a value written by an earlier block and
' scale it, and later blocks can replace values set earlier under the same name. Option Strict Off
' allows implicit conversions and late binding anywhere in the file.
Option Strict Off
Option Explicit On

Imports System.Math

Imports WeltaRia.Data


Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


#Region " Pricing Script Generation Technology "




#Region "Price Modification Generation"


    ''' <summary>
    ''' Runs the shared S1 rules first, then the rule blocks below in source order. Values are
    ''' written only to winPMC, and every match is recorded against iUnit. A block that does not
    ''' match leaves the named value as it was, including any value S1 may have set. A price is
    ''' either a flat amount or a width-based lookup in the price book selected by m_iPriceBookID.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R62918(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Holds the price computed by the current block, or the operand for the divide and
        ' multiply steps.
        Dim fValue As Single
        ' Scratch value reused in three roles: the width passed to a lookup, the running sum for
        ' flat amounts, and the operand handed to AddPricingHistory. Because of this reuse, each
        ' block must reassign it before calling AddPricingHistory.
        Dim fDeduct As Single

        ' Must run before the blocks below so that their SetPriceModValue calls come after
        ' anything S1 writes under the same names.
        GeneratePriceMods_PB7_S1(wsProps, winProps, gaProps, winPMC, iUnit)
        ' Covers a custom interior extension from 0.5 to 2 inclusive with PVC Capped Inside,
        ' applied or loose on 4 sides. The two OrElse branches differ only in the application
        ' method. Example: width 1.5, "Loose 4 Sides", "PVC Capped Inside" matches the second
        ' branch. The next block requires "Wood Inside" and the two after it require a width above
        ' 2, so at most one of the four Interior Frame Extension blocks can match.
        If ((winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2) AndAlso (IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = True) _
                    AndAlso (winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue >= 0.5) AndAlso (IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = True) _
                    AndAlso (winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides") AndAlso (IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) = True) _
                    AndAlso (winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside") AndAlso (IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) = True)) _
                    OrElse (((winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2) AndAlso (IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = True) _
                    AndAlso (winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue >= 0.5) AndAlso (IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = True) _
                    AndAlso (winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 4 Sides") AndAlso (IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) = True) _
                    AndAlso (winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside") AndAlso (IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) = True))) Then
            ' The lookup is keyed on the containing unit's overall width, not on the extension
            ' width tested above.
            fDeduct = winPMC.ContainingUnit.Width
            fValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 3-4 a 2 PVC 4 sides", "0", fDeduct, 0, PricingReturnCodes.Secondary, m_iPriceBookID)
            ' Copies the looked-up price into fDeduct so that, for an "=" entry, the history
            ' operand equals the stored value.
            fDeduct = fValue
            winPMC.SetPriceModValue("Interior Frame Extension", fValue)
            AddPricingHistory("Interior Frame Extension", fValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 65101, fDeduct, False)
        End If


        ' Same width range and 4-side methods as the previous block, but for "Wood Inside". It
        ' uses its own lookup table and history code.
        If ((winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2) AndAlso (IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = True) _
                    AndAlso (winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue >= 0.5) AndAlso (IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = True) _
                    AndAlso (winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides") AndAlso (IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) = True) _
                    AndAlso (winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside") AndAlso (IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) = True)) _
                    OrElse (((winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue <= 2) AndAlso (IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = True) _
                    AndAlso (winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue >= 0.5) AndAlso (IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = True) _
                    AndAlso (winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 4 Sides") AndAlso (IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) = True) _
                    AndAlso (winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside") AndAlso (IsVisible(winProps.Q15_Frame_InteriorFrameMaterial) = True))) Then
            fDeduct = winPMC.ContainingUnit.Width
            fValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 3-4 a 2 WOOD 4 sides", "0", fDeduct, 0, PricingReturnCodes.Secondary, m_iPriceBookID)
            fDeduct = fValue
            winPMC.SetPriceModValue("Interior Frame Extension", fValue)
            AddPricingHistory("Interior Frame Extension", fValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 65100, fDeduct, False)
        End If


        ' Covers widths above 2 up to 12 with 3-side application. Unlike the 0.5 to 2 blocks, this
        ' block does not check the interior frame material. Example: width 6 with "Applied 3
        ' Sides" matches whatever the material answer is.
        If ((winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue <= 12) AndAlso (IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = True) _
                    AndAlso (winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue > 2) AndAlso (IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = True) _
                    AndAlso (winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides") AndAlso (IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) = True)) _
                    OrElse (((winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue <= 12) AndAlso (IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = True) _
                    AndAlso (winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue > 2) AndAlso (IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = True) _
                    AndAlso (winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 3 Sides") AndAlso (IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) = True))) Then
            fDeduct = winPMC.ContainingUnit.Width
            fValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 2 to 12 3 sides", "0", fDeduct, 0, PricingReturnCodes.Secondary, m_iPriceBookID)
            fDeduct = fValue
            winPMC.SetPriceModValue("Interior Frame Extension", fValue)
            AddPricingHistory("Interior Frame Extension", fValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 65106, fDeduct, False)
        End If


        ' The 4-side counterpart of the previous block, over the same 2 to 12 range and also
        ' without a material check. A width of exactly 2 falls into the 0.5 to 2 blocks, not here.
        If ((winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue <= 12) AndAlso (IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = True) _
                    AndAlso (winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue > 2) AndAlso (IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = True) _
                    AndAlso (winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides") AndAlso (IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) = True)) _
                    OrElse (((winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue <= 12) AndAlso (IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = True) _
                    AndAlso (winProps.QV17_Frame_CustomInteriorJambExtensionWidthFloatValue > 2) AndAlso (IsVisible(winProps.Q17_Frame_CustomInteriorJambExtensionWidthFreeNumeric) = True) _
                    AndAlso (winProps.QV16_Frame_InteriorJambExtensionApplicationMethodAnswer = "Loose 4 Sides") AndAlso (IsVisible(winProps.Q16_Frame_InteriorJambExtensionApplicationMethod) = True))) Then
            fDeduct = winPMC.ContainingUnit.Width
            fValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Int Ext. Custom 2 to 12 4 sides", "0", fDeduct, 0, PricingReturnCodes.Secondary, m_iPriceBookID)
            fDeduct = fValue
            winPMC.SetPriceModValue("Interior Frame Extension", fValue)
            AddPricingHistory("Interior Frame Extension", fValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 65105, fDeduct, False)
        End If


        ' Delegates to the R84299 rule set only when the unit has an aluminum extension and that
        ' exact 9 1/8 interior extension answer. Both questions must be visible.
        If ((winProps.QV29_Frame_LumaExtensionMaterialAnswer = "Aluminum") AndAlso (IsVisible(winProps.Q29_Frame_LumaExtensionMaterial) = True)) _
                AndAlso ((winProps.QV14_Frame_OtherJambExtensionWidthAnswer = "9 1/8"" Extended to Interior") AndAlso (IsVisible(winProps.Q14_Frame_OtherJambExtensionWidth) = True)) Then
            GeneratePriceMods_PB7_R84299(wsProps, winProps, gaProps, winPMC, iUnit)
        End If


        ' A flat Keylock price of 402, written before the half-door block below, which depends on
        ' it.
        If (IsVisible(winProps.Q20_Hardware_KeyedOption) = True) AndAlso (winProps.QV20_Hardware_KeyedOptionAnswer = "With Keylock") Then
            fDeduct = 0
            fDeduct = fDeduct + 402
            fValue = fDeduct
            winPMC.SetPriceModValue("Keylock", fValue)
            AddPricingHistory("Keylock", fValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 63603, fDeduct, False)
        End If


        ' Every case that reaches this block also satisfied the Keylock condition above, so it
        ' halves the value just written. Example: 402 / 2 gives 201. The history entry records the
        ' "/" operation with the divisor of 2 as its operand.
        If (((winProps.QV2_Frame_CompleteDoorAnswer = "Half Door (1 Set of Panel)") AndAlso (IsVisible(winProps.Q2_Frame_CompleteDoor) = True)) _
                    AndAlso ((winProps.QV20_Hardware_KeyedOptionAnswer = "With Keylock") AndAlso (IsVisible(winProps.Q20_Hardware_KeyedOption) = True))) Then
            fDeduct = 0
            fDeduct = fDeduct + 2
            fValue = fDeduct
            ' Reads back the current Keylock value. This step depends on the block above having
            ' run earlier in the same call.
            fDeduct = winPMC.GetPriceModValue("Keylock")
            fDeduct = fDeduct / fValue
            winPMC.SetPriceModValue("Keylock", fDeduct)
            AddPricingHistory("Keylock", fDeduct, iUnit, -1, SubUnitTypes.NotSpecified, -1, "/", 81942, fValue, False)
        End If


        ' A flat 51 for keyed-alike locks, stored under its own name and independent of the
        ' Keylock value.
        If (IsVisible(winProps.Q21_Hardware_KeyedAlike) = True) AndAlso (winProps.QV21_Hardware_KeyedAlikeAnswer = "Keyed Alike") Then
            fDeduct = 0
            fDeduct = fDeduct + 51
            fValue = fDeduct
            winPMC.SetPriceModValue("Keyed Alike Price", fValue)
            AddPricingHistory("Keyed Alike Price", fValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 66124, fDeduct, False)
        End If


        ' A flat 64 for a visible sash lock selection.
        If (IsVisible(winProps.Q30_Hardware_SashLock) = True) AndAlso (winProps.QV30_Hardware_SashLockAnswer = "Sash Lock") Then
            fDeduct = 0
            fDeduct = fDeduct + 64
            fValue = fDeduct
            winPMC.SetPriceModValue("Sash Lock", fValue)
            AddPricingHistory("Sash Lock", fValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 71731, fDeduct, False)
        End If


        ' Doubles whatever is stored under Sash Lock for product types 25 and 26. It tests iPType,
        ' and it does not check whether the sash lock block above matched. Example: 64 becomes
        ' 128, logged as "x" with operand 2.
        If (winProps.iPType = 25) OrElse (winProps.iPType = 26) Then
            fDeduct = 0
            fDeduct = fDeduct + 2
            fValue = fDeduct
            fDeduct = fDeduct * winPMC.GetPriceModValue("Sash Lock")
            winPMC.SetPriceModValue("Sash Lock", fDeduct)
            AddPricingHistory("Sash Lock", fDeduct, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 79765, fValue, False)
        End If


        ' Matches any of the four anodized sill extension answers on the answer value alone, with
        ' no IsVisible check. The price is looked up by the unit width.
        If ((winProps.QV11_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension") OrElse (winProps.QV11_Frame_AnodizedSillExtensionAnswer = "1 1/4"" Anodized Sill Extension - Loose") OrElse (winProps.QV11_Frame_AnodizedSillExtensionAnswer = "1 1/2"" Anodized Sill Extension") OrElse (winProps.QV11_Frame_AnodizedSillExtensionAnswer = "1 1/2"" Anodized Sill Extension - Loose")) Then
            fDeduct = winPMC.ContainingUnit.Width
            fValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider Luma Anodized Sill Extension", "0", fDeduct, 0, PricingReturnCodes.Secondary, m_iPriceBookID)
            fDeduct = fValue
            winPMC.SetPriceModValue("Sill Extension", fValue)
            AddPricingHistory("Sill Extension", fValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 85185, fDeduct, False)
        End If


        ' The regular PVC brickmould. Its answer value differs from those in the next block, so
        ' only one of the two can set Brickmould.
        If ((winProps.QV12_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould, Ext Sill 1 1/4""") AndAlso (IsVisible(winProps.Q12_Frame_BrickmouldorNailFin) = True)) Then
            fDeduct = winPMC.ContainingUnit.Width
            fValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Brickmould REG", "0", fDeduct, 0, PricingReturnCodes.Secondary, m_iPriceBookID)
            fDeduct = fValue
            winPMC.SetPriceModValue("Brickmould", fValue)
            AddPricingHistory("Brickmould", fValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 79385, fDeduct, False)
        End If


        ' The nail fin and J-trim brickmould variants share one lookup table. Each still requires
        ' the brickmould question to be visible.
        If ((winProps.QV12_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/Nail Fin, Ext Sill 1 1/4""") AndAlso (IsVisible(winProps.Q12_Frame_BrickmouldorNailFin) = True)) _
                OrElse ((winProps.QV12_Frame_BrickmouldorNailFinAnswer = "PVC Brickmould w/ J-Trim, Ext Sill 1 1/4""") AndAlso (IsVisible(winProps.Q12_Frame_BrickmouldorNailFin) = True)) Then
            fDeduct = winPMC.ContainingUnit.Width
            fValue = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider PVC Brickmould NF or J", "0", fDeduct, 0, PricingReturnCodes.Secondary, m_iPriceBookID)
            fDeduct = fValue
            winPMC.SetPriceModValue("Brickmould", fValue)
            AddPricingHistory("Brickmould", fValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 79387, fDeduct, False)
        End If


        ' A flat 999 for a clear anodized exterior. It is independent of the interior block below,
        ' so both can apply and add 999 each.
        If ((winProps.QV7_BaseColor_ExteriorAluminumBaseColorAnswer = "Clear Anodized") AndAlso (IsVisible(winProps.Q7_BaseColor_ExteriorAluminumBaseColor) = True)) Then
            fDeduct = 0
            fDeduct = fDeduct + 999
            fValue = fDeduct
            winPMC.SetPriceModValue("Annodized Exterior", fValue)
            AddPricingHistory("Annodized Exterior", fValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 85331, fDeduct, False)
        End If


        ' The same flat 999 for a clear anodized interior, stored under a separate name.
        If ((winProps.QV8_BaseColor_InteriorAluminumBaseColorAnswer = "Clear Anodized") AndAlso (IsVisible(winProps.Q8_BaseColor_InteriorAluminumBaseColor) = True)) Then
            fDeduct = 0
            fDeduct = fDeduct + 999
            fValue = fDeduct
            winPMC.SetPriceModValue("Annodized Interior", fValue)
            AddPricingHistory("Annodized Interior", fValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 85332, fDeduct, False)
        End If


        ' Sets a screen credit of -145 in three cases. The first is a left or right 3LITE
        ' operating panel. The second is left and right panels with a screen answer containing
        ' "one" in any case; IsNullOrEmpty is tested first so that IndexOf is never called on
        ' Nothing, and "None" also contains "one". The third is product type 24 with "None" or "No
        ' Screen", with no visibility check. AndAlso binds tighter than OrElse, and the
        ' parentheses keep each case grouped.
        If ((winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)") AndAlso (IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) = True)) _
                OrElse ((winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)") AndAlso (IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) = True)) _
                OrElse (((winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels") AndAlso (IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) = True)) _
                AndAlso ((Not (String.IsNullOrEmpty(winProps.QV23_Screen_ScreenOptionAnswer) = True)) AndAlso (winProps.QV23_Screen_ScreenOptionAnswer.IndexOf("one", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (IsVisible(winProps.Q23_Screen_ScreenOption) = True))) _
                OrElse ((winProps.iPType = 24) AndAlso (winProps.QV23_Screen_ScreenOptionAnswer = "None")) _
                OrElse ((winProps.iPType = 24) AndAlso (winProps.QV23_Screen_ScreenOptionAnswer = "No Screen")) Then
            fDeduct = 0
            fDeduct = fDeduct + -145
            fValue = fDeduct
            winPMC.SetPriceModValue("Screen", fValue)
            AddPricingHistory("Screen", fValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 82843, fDeduct, False)
        End If


        ' Runs after the -145 block and writes the same Screen name, so a unit matching both ends
        ' with -289. This block tests iBasePType, whereas the blocks above test iPType, and it
        ' requires the screen question to be visible.
        If ((winProps.iBasePType = 25) AndAlso (winProps.QV23_Screen_ScreenOptionAnswer = "None") AndAlso (IsVisible(winProps.Q23_Screen_ScreenOption) = True)) _
                OrElse ((winProps.iBasePType = 26) AndAlso (winProps.QV23_Screen_ScreenOptionAnswer = "None") AndAlso (IsVisible(winProps.Q23_Screen_ScreenOption) = True)) Then
            fDeduct = 0
            fDeduct = fDeduct + -289
            fValue = fDeduct
            winPMC.SetPriceModValue("Screen", fValue)
            AddPricingHistory("Screen", fValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 82842, fDeduct, False)
        End If


        ' A flat 61 for handle installation, only for series 18 with either of the two
        ' knocked-down or loose-panel assembly answers.
        If ((winProps.iSeriesID = 18) AndAlso (winProps.QV33_UnitType_AssemblyAnswer = "Knocked Down (Frame Assembled, Handle Installed)") AndAlso (IsVisible(winProps.Q33_UnitType_Assembly) = True)) _
                OrElse ((winProps.iSeriesID = 18) AndAlso (winProps.QV33_UnitType_AssemblyAnswer = "FA Mobile panel Loose Handle Installed") AndAlso (IsVisible(winProps.Q33_UnitType_Assembly) = True)) Then
            fDeduct = 0
            fDeduct = fDeduct + 61
            fValue = fDeduct
            winPMC.SetPriceModValue("Handle installation", fValue)
            AddPricingHistory("Handle installation", fValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 76830, fDeduct, False)
        End If


        ' A cut handle costs 230 on a complete door of series 18. The half-door block below uses a
        ' different door answer, so at most one of them sets Cut Handle.
        If ((winProps.iSeriesID = 18) AndAlso (winProps.QV2_Frame_CompleteDoorAnswer = "Complete Door (2 Sets of Panel)") AndAlso (IsVisible(winProps.Q2_Frame_CompleteDoor) = True)) _
                AndAlso ((winProps.QV34_Hardware_CutPanelHandleAnswer = "Handle Cut") AndAlso (IsVisible(winProps.Q34_Hardware_CutPanelHandle) = True)) Then
            fDeduct = 0
            fDeduct = fDeduct + 230
            fValue = fDeduct
            winPMC.SetPriceModValue("Cut Handle", fValue)
            AddPricingHistory("Cut Handle", fValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 88217, fDeduct, False)
        End If


        ' A half door with one set of panels is charged 115 for the cut handle, half of the
        ' complete-door amount.
        If ((winProps.iSeriesID = 18) AndAlso (winProps.QV2_Frame_CompleteDoorAnswer = "Half Door (1 Set of Panel)") AndAlso (IsVisible(winProps.Q2_Frame_CompleteDoor) = True)) _
                AndAlso ((winProps.QV34_Hardware_CutPanelHandleAnswer = "Handle Cut") AndAlso (IsVisible(winProps.Q34_Hardware_CutPanelHandle) = True)) Then
            fDeduct = 0
            fDeduct = fDeduct + 115
            fValue = fDeduct
            winPMC.SetPriceModValue("Cut Handle", fValue)
            AddPricingHistory("Cut Handle", fValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 88218, fDeduct, False)
        End If


    End Sub


#End Region


#End Region

End Class
