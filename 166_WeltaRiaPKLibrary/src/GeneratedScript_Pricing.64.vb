' Prices window options by checking the answers on a window's property set and writing named price
' modifiers into its PriceModContainer, logging each write through AddPricingHistory. The interior
' frame extension methods pick a dimension-priced lookup table from the jamb extension method and,
' in two of them, the interior material, then read it at the containing unit's width. R62478 sends
' the window by base jamb depth to R62704 or R62708, which send it on by frame height to methods
' that set Base Price by width band. R62478 then sets the Security Bar, mortise lock and Low E
' glass modifiers. Every method shown takes the same five arguments, so one can call another by
' passing them through unchanged.
Imports System.Text
Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "R59809"
    ''' <summary>
    ''' Sets "Interior Frame Extension" from one of four tables for the 8 1-2 or 9 1-2 range, chosen
    ''' by the pair of answers. The four pairs are all different, so at most one branch runs per
    ''' call. If neither answer matches, for example any material other than the two named, the
    ''' modifier is left as the container already held it.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R59809(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, _
                                ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, _
                                ByVal winPMC As PriceModContainer, _
                                ByVal iUnit As Integer)

        ' An answer counts only while its question is visible, so a matching answer on a hidden
        ' question skips the branch.
        If (winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso _
(IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod))) AndAlso _
(winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso _
(IsVisible(winProps.Q15_Frame_InteriorFrameMaterial))) Then

            Dim dWidth As Single


            Dim dPriceModValue As Single
            ' Width comes from the unit that owns the container, not from DV9_FrameWidthValue used
            ' by the base price methods below, so the table is read at the unit's own size.
            dWidth = winPMC.ContainingUnit.Width
            Dim iReturnCode As PricingReturnCodes
            ' Reads the named table in the current price book (m_iPriceBookID) at this width,
            ' passing iReturnCode along with it; the value returned is what gets stored.
            dPriceModValue = DataAccess.LookupPricingDim("Slider Luma Int. Ext. 8 1-2 or 9 1-2 PVC 3 Sides", "0", _
                    dWidth, 0, iReturnCode, m_iPriceBookID)


            ' Old and new values are equal here because the lookup replaces the modifier outright;
            ' this matches the "=" operator recorded below.
            Dim dOldPriceModValue As Single = dPriceModValue
            ' Overwrites whatever "Interior Frame Extension" held, so when more than one method
            ' writes this name on the same container, the last call decides the price.
            winPMC.SetPriceModValue("Interior Frame Extension", dPriceModValue)
            ' The entry records the modifier name, its value, the unit index converted to Single,
            ' the UnitSpecific sub-unit type, the operator and this branch's own number; -1.0F
            ' fills the other two numeric positions.
            AddPricingHistory("Interior Frame Extension", dPriceModValue, _
                                System.Convert.ToSingle(iUnit), -1.0F, CType(SubUnitTypes.UnitSpecific, SubUnitTypes), -1.0F, _
                                "=", 59806, dOldPriceModValue, False)

        End If
        ' Same steps as the branch above, for four-sided application on PVC capped interiors, with
        ' its own table and history number.
        If (winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso _
(IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod))) AndAlso _
(winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso _
(IsVisible(winProps.Q15_Frame_InteriorFrameMaterial))) Then

            Dim dWidth As Single


            Dim dPriceModValue As Single
            dWidth = winPMC.ContainingUnit.Width
            Dim iReturnCode As PricingReturnCodes
            dPriceModValue = DataAccess.LookupPricingDim("Slider Luma Int. Ext. 8 1-2 or 9 1-2 PVC 4 Sides", "0", _
                    dWidth, 0, iReturnCode, m_iPriceBookID)


            Dim dOldPriceModValue As Single = dPriceModValue
            winPMC.SetPriceModValue("Interior Frame Extension", dPriceModValue)
            AddPricingHistory("Interior Frame Extension", dPriceModValue, _
                                System.Convert.ToSingle(iUnit), -1.0F, CType(SubUnitTypes.UnitSpecific, SubUnitTypes), -1.0F, _
                                "=", 59810, dOldPriceModValue, False)

        End If
        ' Wood interior with three sides; the only difference from the PVC branch is the table
        ' name and history number.
        If (winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso _
(IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod))) AndAlso _
(winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso _
(IsVisible(winProps.Q15_Frame_InteriorFrameMaterial))) Then

            Dim dWidth As Single


            Dim dPriceModValue As Single
            dWidth = winPMC.ContainingUnit.Width
            Dim iReturnCode As PricingReturnCodes
            dPriceModValue = DataAccess.LookupPricingDim("Slider Luma Int. Ext. 8 1-2 or 9 1-2 Wood 3 Sides", "0", _
                    dWidth, 0, iReturnCode, m_iPriceBookID)


            Dim dOldPriceModValue As Single = dPriceModValue
            winPMC.SetPriceModValue("Interior Frame Extension", dPriceModValue)
            AddPricingHistory("Interior Frame Extension", dPriceModValue, _
                                System.Convert.ToSingle(iUnit), -1.0F, CType(SubUnitTypes.UnitSpecific, SubUnitTypes), -1.0F, _
                                "=", 59811, dOldPriceModValue, False)

        End If
        ' Wood interior with four sides, the last of the four exclusive combinations.
        If (winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso _
(IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod))) AndAlso _
(winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso _
(IsVisible(winProps.Q15_Frame_InteriorFrameMaterial))) Then

            Dim dWidth As Single


            Dim dPriceModValue As Single
            dWidth = winPMC.ContainingUnit.Width
            Dim iReturnCode As PricingReturnCodes
            dPriceModValue = DataAccess.LookupPricingDim("Slider Luma Int. Ext. 8 1-2 or 9 1-2 Wood 4 Sides", "0", _
                    dWidth, 0, iReturnCode, m_iPriceBookID)


            Dim dOldPriceModValue As Single = dPriceModValue
            winPMC.SetPriceModValue("Interior Frame Extension", dPriceModValue)
            AddPricingHistory("Interior Frame Extension", dPriceModValue, _
                                System.Convert.ToSingle(iUnit), -1.0F, CType(SubUnitTypes.UnitSpecific, SubUnitTypes), -1.0F, _
                                "=", 59812, dOldPriceModValue, False)

        End If
    End Sub
#End Region
#Region "R59817"
    ''' <summary>
    ''' Same structure as R59809 but reads the 3-4 to 2 tables. Each of its four branches again sets
    ''' "Interior Frame Extension" by assignment and logs a number of its own.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R59817(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, _
                                ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, _
                                ByVal winPMC As PriceModContainer, _
                                ByVal iUnit As Integer)

        ' PVC capped interior with three sides selects the PVC 3 Sides table of this range.
        If (winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso _
(IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod))) AndAlso _
(winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso _
(IsVisible(winProps.Q15_Frame_InteriorFrameMaterial))) Then

            Dim dWidth As Single


            Dim dPriceModValue As Single
            dWidth = winPMC.ContainingUnit.Width
            Dim iReturnCode As PricingReturnCodes
            dPriceModValue = DataAccess.LookupPricingDim("Slider Luma Int. Ext. 3-4 to 2 PVC 3 Sides", "0", _
                    dWidth, 0, iReturnCode, m_iPriceBookID)


            Dim dOldPriceModValue As Single = dPriceModValue
            winPMC.SetPriceModValue("Interior Frame Extension", dPriceModValue)
            AddPricingHistory("Interior Frame Extension", dPriceModValue, _
                                System.Convert.ToSingle(iUnit), -1.0F, CType(SubUnitTypes.UnitSpecific, SubUnitTypes), -1.0F, _
                                "=", 59816, dOldPriceModValue, False)

        End If
        ' PVC capped interior with four sides.
        If (winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso _
(IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod))) AndAlso _
(winProps.QV15_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso _
(IsVisible(winProps.Q15_Frame_InteriorFrameMaterial))) Then

            Dim dWidth As Single


            Dim dPriceModValue As Single
            dWidth = winPMC.ContainingUnit.Width
            Dim iReturnCode As PricingReturnCodes
            dPriceModValue = DataAccess.LookupPricingDim("Slider Luma Int. Ext. 3-4 to 2 PVC 4 Sides", "0", _
                    dWidth, 0, iReturnCode, m_iPriceBookID)


            Dim dOldPriceModValue As Single = dPriceModValue
            winPMC.SetPriceModValue("Interior Frame Extension", dPriceModValue)
            AddPricingHistory("Interior Frame Extension", dPriceModValue, _
                                System.Convert.ToSingle(iUnit), -1.0F, CType(SubUnitTypes.UnitSpecific, SubUnitTypes), -1.0F, _
                                "=", 59815, dOldPriceModValue, False)

        End If
        ' Wood interior with three sides.
        If (winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso _
(IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod))) AndAlso _
(winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso _
(IsVisible(winProps.Q15_Frame_InteriorFrameMaterial))) Then

            Dim dWidth As Single


            Dim dPriceModValue As Single
            dWidth = winPMC.ContainingUnit.Width
            Dim iReturnCode As PricingReturnCodes
            dPriceModValue = DataAccess.LookupPricingDim("Slider Luma Int. Ext. 3-4 to 2 Wood 3 Sides", "0", _
                    dWidth, 0, iReturnCode, m_iPriceBookID)


            Dim dOldPriceModValue As Single = dPriceModValue
            winPMC.SetPriceModValue("Interior Frame Extension", dPriceModValue)
            AddPricingHistory("Interior Frame Extension", dPriceModValue, _
                                System.Convert.ToSingle(iUnit), -1.0F, CType(SubUnitTypes.UnitSpecific, SubUnitTypes), -1.0F, _
                                "=", 59814, dOldPriceModValue, False)

        End If
        ' Wood interior with four sides.
        If (winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso _
(IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod))) AndAlso _
(winProps.QV15_Frame_InteriorFrameMaterialAnswer = "Wood Inside" AndAlso _
(IsVisible(winProps.Q15_Frame_InteriorFrameMaterial))) Then

            Dim dWidth As Single


            Dim dPriceModValue As Single
            dWidth = winPMC.ContainingUnit.Width
            Dim iReturnCode As PricingReturnCodes
            dPriceModValue = DataAccess.LookupPricingDim("Slider Luma Int. Ext. 3-4 to 2 Wood 4 Sides", "0", _
                    dWidth, 0, iReturnCode, m_iPriceBookID)


            Dim dOldPriceModValue As Single = dPriceModValue
            winPMC.SetPriceModValue("Interior Frame Extension", dPriceModValue)
            AddPricingHistory("Interior Frame Extension", dPriceModValue, _
                                System.Convert.ToSingle(iUnit), -1.0F, CType(SubUnitTypes.UnitSpecific, SubUnitTypes), -1.0F, _
                                "=", 59813, dOldPriceModValue, False)

        End If
    End Sub
#End Region
#Region "R59820"
    ''' <summary>
    ''' Checks only the application method and not the interior material, so PVC and wood windows
    ''' read the same 2 to 12 table. Any visible "Applied 3 Sides" or "Applied 4 Sides" answer
    ''' prices the extension, and any other answer leaves it alone.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R59820(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, _
                                ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, _
                                ByVal winPMC As PriceModContainer, _
                                ByVal iUnit As Integer)

        ' Three-sided application reads the 3 Sides table at the unit width.
        If (winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 3 Sides" AndAlso _
(IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod))) Then

            Dim dWidth As Single


            Dim dPriceModValue As Single
            dWidth = winPMC.ContainingUnit.Width
            Dim iReturnCode As PricingReturnCodes
            dPriceModValue = DataAccess.LookupPricingDim("Slider Luma Int. Ext. 2 to 12 3 Sides", "0", _
                    dWidth, 0, iReturnCode, m_iPriceBookID)


            Dim dOldPriceModValue As Single = dPriceModValue
            winPMC.SetPriceModValue("Interior Frame Extension", dPriceModValue)
            AddPricingHistory("Interior Frame Extension", dPriceModValue, _
                                System.Convert.ToSingle(iUnit), -1.0F, CType(SubUnitTypes.UnitSpecific, SubUnitTypes), -1.0F, _
                                "=", 59819, dOldPriceModValue, False)

        End If
        ' Four-sided application reads the 4 Sides table; this answer and the one above cannot
        ' both hold, so only one lookup runs.
        If (winProps.QV24_Frame_InteriorJambExtensionApplicationMethodAnswer = "Applied 4 Sides" AndAlso _
(IsVisible(winProps.Q24_Frame_InteriorJambExtensionApplicationMethod))) Then

            Dim dWidth As Single


            Dim dPriceModValue As Single
            dWidth = winPMC.ContainingUnit.Width
            Dim iReturnCode As PricingReturnCodes
            dPriceModValue = DataAccess.LookupPricingDim("Slider Luma Int. Ext. 2 to 12 4 Sides", "0", _
                    dWidth, 0, iReturnCode, m_iPriceBookID)


            Dim dOldPriceModValue As Single = dPriceModValue
            winPMC.SetPriceModValue("Interior Frame Extension", dPriceModValue)
            AddPricingHistory("Interior Frame Extension", dPriceModValue, _
                                System.Convert.ToSingle(iUnit), -1.0F, CType(SubUnitTypes.UnitSpecific, SubUnitTypes), -1.0F, _
                                "=", 59818, dOldPriceModValue, False)

        End If
    End Sub
#End Region
#Region "R62478"
    ''' <summary>
    ''' Runs the base-price dispatch first and then sets the accessory modifiers. Each of these
    ''' writes a different modifier name, except that the keylock branch reads back the value
    ''' already held under its own name. Jamb depth is compared without an IsVisible check, unlike
    ''' most conditions in this file.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R62478(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, _
                                ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, _
                                ByVal winPMC As PriceModContainer, _
                                ByVal iUnit As Integer)

        ' Exact string match including the trailing inch mark, since the doubled quote in the
        ' literal is one quote character; "5 3/8" without it, or "5.375", matches nothing and no
        ' base price is set here.
        If (winProps.QV7_Frame_BaseJambDepthAnswer = "5 3/8""") Then

            GeneratePriceMods_PB4_R62704(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
        ' Two depths share one pricing path, so 6 5/8" and 7 1/4" windows get identical base
        ' prices.
        If (winProps.QV7_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
                    winProps.QV7_Frame_BaseJambDepthAnswer = "7 1/4""") Then

            GeneratePriceMods_PB4_R62708(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
        ' The condition is always true, so Security Bar is set to 0 and logged on every call,
        ' whatever the answers are.
        If True Then

            Dim dPriceModValue As Single

            dPriceModValue = 0
            Dim dOldPriceModValue As Single = dPriceModValue
            winPMC.SetPriceModValue("Security Bar", dPriceModValue)
            AddPricingHistory("Security Bar", dPriceModValue, _
                                System.Convert.ToSingle(iUnit), -1.0F, CType(SubUnitTypes.UnitSpecific, SubUnitTypes), -1.0F, _
                                "=", 62477, dOldPriceModValue, False)

        End If
        ' All three answers must match exactly, and only the Oreana branding qualifies; the
        ' modifier is then assigned 0.
        If (winProps.QV38_UnitType_ProductBrandingAnswer = "Oreana" AndAlso _
(winProps.QV11_Hardware_LockTypeAnswer = "Mortise One Point") AndAlso _
(winProps.QV12_Hardware_KeyedOptionAnswer = "No Key Lock")) Then

            Dim dPriceModValue As Single
            dPriceModValue = 0
            Dim dOldPriceModValue As Single = dPriceModValue
            winPMC.SetPriceModValue("Mortise No Keylock", dPriceModValue)
            AddPricingHistory("Mortise No Keylock", dPriceModValue, _
                                System.Convert.ToSingle(iUnit), -1.0F, CType(SubUnitTypes.UnitSpecific, SubUnitTypes), -1.0F, _
                                "=", 62479, dOldPriceModValue, False)

        End If
        ' Unlike the other branches, this one adjusts the existing value instead of assigning one.
        If (winProps.QV38_UnitType_ProductBrandingAnswer = "Oreana" AndAlso _
(winProps.QV11_Hardware_LockTypeAnswer = "Mortise One Point") AndAlso _
(winProps.QV12_Hardware_KeyedOptionAnswer = "With Keylock")) Then

            ' The 60 is built up from 0, and that same 60 is what gets recorded as the old value
            ' in the history entry.
            Dim dOldPriceModValue As Single
            Dim dPriceModValue As Single
            dPriceModValue = 0
            dPriceModValue = dPriceModValue + 60
            dOldPriceModValue = dPriceModValue
            ' Reads whatever the container holds for "Mortise With Keylock" at this point and
            ' subtracts 60. For example, a held value of 100 becomes 40, and a held value of 0
            ' becomes -60.
            dPriceModValue = winPMC.GetPriceModValue("Mortise With Keylock") - dPriceModValue
            winPMC.SetPriceModValue("Mortise With Keylock", dPriceModValue)
            ' The "-" operator distinguishes this entry from the assignments elsewhere in the
            ' file.
            AddPricingHistory("Mortise With Keylock", dPriceModValue, _
                                System.Convert.ToSingle(iUnit), -1.0F, CType(SubUnitTypes.UnitSpecific, SubUnitTypes), -1.0F, _
                                "-", 62719, dOldPriceModValue, False)

        End If
        ' Width band above 0 and up to 59.375 inclusive, so a width of exactly 59.375 is priced at
        ' 127 and a width of 0 gets nothing. The glass answer must contain "Low-E" in any letter
        ' case, so "LOW-E Argon" qualifies. The exact answer "V-Groove, Low-E/Argon" is excluded.
        ' The IsNullOrEmpty test runs first, so a missing answer short-circuits before IndexOf is
        ' called.
        If ((winProps.DV9_FrameWidthValue > 0) AndAlso _
(IsVisible(winProps.D9_FrameWidthFree))) AndAlso _
((winProps.DV9_FrameWidthValue <= 59.375) AndAlso _
(IsVisible(winProps.D9_FrameWidthFree))) AndAlso _
((Not String.IsNullOrEmpty(winProps.QV4_Glass_GlassTypeAnswer) AndAlso _
winProps.QV4_Glass_GlassTypeAnswer.IndexOf("Low-E", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso _
(IsVisible(winProps.Q4_Glass_GlassType))) AndAlso _
(winProps.QV4_Glass_GlassTypeAnswer <> "V-Groove, Low-E/Argon" AndAlso _
(IsVisible(winProps.Q4_Glass_GlassType))) Then

            Dim dPriceModValue As Single
            dPriceModValue = 0
            dPriceModValue = dPriceModValue + 127
            Dim dOldPriceModValue As Single = dPriceModValue
            winPMC.SetPriceModValue("Low E Argon Glass", dPriceModValue)
            AddPricingHistory("Low E Argon Glass", dPriceModValue, _
                                System.Convert.ToSingle(iUnit), -1.0F, CType(SubUnitTypes.UnitSpecific, SubUnitTypes), -1.0F, _
                                "=", 59854, dOldPriceModValue, False)

        End If
        ' The next band starts just above 59.375 and ends at 70.375 inclusive, so the two bands
        ' never overlap. A width of 65 gives 146; a width above 70.375 matches neither branch and
        ' Low E Argon Glass is not set.
        If ((winProps.DV9_FrameWidthValue > 59.375) AndAlso _
(IsVisible(winProps.D9_FrameWidthFree))) AndAlso _
((winProps.DV9_FrameWidthValue <= 70.375) AndAlso _
(IsVisible(winProps.D9_FrameWidthFree))) AndAlso _
((Not String.IsNullOrEmpty(winProps.QV4_Glass_GlassTypeAnswer) AndAlso _
winProps.QV4_Glass_GlassTypeAnswer.IndexOf("Low-E", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso _
(IsVisible(winProps.Q4_Glass_GlassType))) AndAlso _
(winProps.QV4_Glass_GlassTypeAnswer <> "V-Groove, Low-E/Argon" AndAlso _
(IsVisible(winProps.Q4_Glass_GlassType))) Then

            Dim dPriceModValue As Single
            dPriceModValue = 0
            dPriceModValue = dPriceModValue + 146
            Dim dOldPriceModValue As Single = dPriceModValue
            winPMC.SetPriceModValue("Low E Argon Glass", dPriceModValue)
            AddPricingHistory("Low E Argon Glass", dPriceModValue, _
                                System.Convert.ToSingle(iUnit), -1.0F, CType(SubUnitTypes.UnitSpecific, SubUnitTypes), -1.0F, _
                                "=", 62718, dOldPriceModValue, False)

        End If
    End Sub
#End Region
#Region "R62704"
    ''' <summary>
    ''' Chooses a base price method by frame height for 5 3/8" jambs. Heights up to 71.375, or above
    ''' 81.1875, call neither method and leave Base Price untouched.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R62704(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, _
                                ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, _
                                ByVal winPMC As PriceModContainer, _
                                ByVal iUnit As Integer)

        ' Band from just above 71.375 up to 79.1875 inclusive; a height of 75 goes to R62705.
        If ((winProps.DV8_FrameHeightValue > 71.375) AndAlso _
(IsVisible(winProps.D8_FrameHeightFree))) AndAlso _
((winProps.DV8_FrameHeightValue <= 79.1875) AndAlso _
(IsVisible(winProps.D8_FrameHeightFree))) Then

            GeneratePriceMods_PB4_R62705(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
        ' The two bounds are written in reverse order, but this is the band from just above
        ' 79.1875 up to 81.1875 inclusive; a height of 80 goes to R62712.
        If ((winProps.DV8_FrameHeightValue <= 81.1875) AndAlso _
(IsVisible(winProps.D8_FrameHeightFree))) AndAlso _
((winProps.DV8_FrameHeightValue > 79.1875) AndAlso _
(IsVisible(winProps.D8_FrameHeightFree))) Then

            GeneratePriceMods_PB4_R62712(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
    End Sub
#End Region
#Region "R62705"
    ''' <summary>
    ''' Assigns Base Price by frame width for the lower height band of 5 3/8" jambs. Widths of 0 or
    ''' less, or above 70.375, match neither branch.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R62705(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, _
                                ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, _
                                ByVal winPMC As PriceModContainer, _
                                ByVal iUnit As Integer)

        ' Width up to 59.375 inclusive and above 0 gives 754; a width of 50 is priced at 754.
        If ((winProps.DV9_FrameWidthValue <= 59.375) AndAlso _
(IsVisible(winProps.D9_FrameWidthFree))) AndAlso _
((winProps.DV9_FrameWidthValue > 0) AndAlso _
(IsVisible(winProps.D9_FrameWidthFree))) Then

            Dim dPriceModValue As Single
            dPriceModValue = 0
            dPriceModValue = dPriceModValue + 754
            Dim dOldPriceModValue As Single = dPriceModValue
            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            AddPricingHistory("Base Price", dPriceModValue, _
                                System.Convert.ToSingle(iUnit), -1.0F, CType(SubUnitTypes.UnitSpecific, SubUnitTypes), -1.0F, _
                                "=", 62707, dOldPriceModValue, False)

        End If
        ' Width from just above 59.375 to 70.375 gives 815; a width of 70 is priced at 815.
        If ((winProps.DV9_FrameWidthValue > 59.375) AndAlso _
(IsVisible(winProps.D9_FrameWidthFree))) AndAlso _
((winProps.DV9_FrameWidthValue <= 70.375) AndAlso _
(IsVisible(winProps.D9_FrameWidthFree))) Then

            Dim dPriceModValue As Single
            dPriceModValue = 0
            dPriceModValue = dPriceModValue + 815
            Dim dOldPriceModValue As Single = dPriceModValue
            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            AddPricingHistory("Base Price", dPriceModValue, _
                                System.Convert.ToSingle(iUnit), -1.0F, CType(SubUnitTypes.UnitSpecific, SubUnitTypes), -1.0F, _
                                "=", 61059, dOldPriceModValue, False)

        End If
    End Sub
#End Region
#Region "R62712"
    ''' <summary>
    ''' Same width bands as R62705 but for the taller height band, at higher amounts. A window 80
    ''' high and 65 wide therefore reaches this method and gets 825.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R62712(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, _
                                ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, _
                                ByVal winPMC As PriceModContainer, _
                                ByVal iUnit As Integer)

        ' Narrow band: width above 0 up to 59.375 inclusive gives 768.
        If ((winProps.DV9_FrameWidthValue <= 59.375) AndAlso _
(IsVisible(winProps.D9_FrameWidthFree))) AndAlso _
((winProps.DV9_FrameWidthValue > 0) AndAlso _
(IsVisible(winProps.D9_FrameWidthFree))) Then

            Dim dPriceModValue As Single
            dPriceModValue = 0
            dPriceModValue = dPriceModValue + 768
            Dim dOldPriceModValue As Single = dPriceModValue
            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            AddPricingHistory("Base Price", dPriceModValue, _
                                System.Convert.ToSingle(iUnit), -1.0F, CType(SubUnitTypes.UnitSpecific, SubUnitTypes), -1.0F, _
                                "=", 62711, dOldPriceModValue, False)

        End If
        ' Wide band: width above 59.375 up to 70.375 inclusive gives 825.
        If ((winProps.DV9_FrameWidthValue > 59.375) AndAlso _
(IsVisible(winProps.D9_FrameWidthFree))) AndAlso _
((winProps.DV9_FrameWidthValue <= 70.375) AndAlso _
(IsVisible(winProps.D9_FrameWidthFree))) Then

            Dim dPriceModValue As Single
            dPriceModValue = 0
            dPriceModValue = dPriceModValue + 825
            Dim dOldPriceModValue As Single = dPriceModValue
            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            AddPricingHistory("Base Price", dPriceModValue, _
                                System.Convert.ToSingle(iUnit), -1.0F, CType(SubUnitTypes.UnitSpecific, SubUnitTypes), -1.0F, _
                                "=", 62713, dOldPriceModValue, False)

        End If
    End Sub
#End Region
#Region "R62708"
    ''' <summary>
    ''' Uses the same height bands as R62704, for 6 5/8" and 7 1/4" jambs. A height of 75 calls
    ''' R62709 and a height of 80 calls R62715; heights outside 71.375 to 81.1875 call neither.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB4_R62708(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB4, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB4, _
                                ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB4, _
                                ByVal winPMC As PriceModContainer, _
                                ByVal iUnit As Integer)

        If ((winProps.DV8_FrameHeightValue > 71.375) AndAlso _
(IsVisible(winProps.D8_FrameHeightFree))) AndAlso _
((winProps.DV8_FrameHeightValue <= 79.1875) AndAlso _
(IsVisible(winProps.D8_FrameHeightFree))) Then

            GeneratePriceMods_PB4_R62709(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
        ' The lower bound is exclusive, so a height of exactly 79.1875 stays in the band above and
        ' never reaches this call.
        If ((winProps.DV8_FrameHeightValue > 79.1875) AndAlso _
(IsVisible(winProps.D8_FrameHeightFree))) AndAlso _
((winProps.DV8_FrameHeightValue <= 81.1875) AndAlso _
(IsVisible(winProps.D8_FrameHeightFree))) Then

            GeneratePriceMods_PB4_R62715(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
    End Sub
#End Region
End Class
