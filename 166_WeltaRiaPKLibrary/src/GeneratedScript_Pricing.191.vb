' Adds pricing modifiers for an order of window or door units. For each unit, it scales a per-unit
' "Pull Bar" modifier by a factor chosen by product type and sets a per-unit "Paint - Glass
' Moulding" amount. From the answers of the first unit only, it sets shared paint modifiers for
' the screen, brickmould, exterior capping, post, interior capping and door stopper. Per-unit
' values go to the container at the unit's index in m_lUnitPriceMods, and shared values go to
' m_CommonPriceMods. Each write is followed by an AddPricingHistory call. Fixed amounts are
' literals, and the other amounts come from DataAccess.LookupPricingAttr, keyed by price name,
' base product type, configuration and m_iPriceBookID.
Imports WeltaRia.VSAPKLibrary

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Runs in four stages whose order matters: a per-unit pull-bar pass, shared
    ''' screen/brickmould/capping blocks read from unit 0, a per-unit glass-moulding pass, then
    ''' shared post/interior-capping/stopper blocks read from unit 0. The unit loops index
    ''' lWinInfos, lGaInfos and m_lUnitPriceMods up to m_Common.Windows.Count - 1, so each must hold
    ''' at least that many entries. The shared stages read index 0 of lWinInfos, lGaInfos and
    ''' lWsInfos, so those arrays must not be empty. Every long If relies on VB precedence: AndAlso
    ''' binds tighter than OrElse, so each condition is an OR of AND groups.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_S4(ByVal wrapProps As WrapInfo_PB8, ByVal lWsInfos() As WindowSetInfo_PB8, ByVal lWinInfos() As WindowInfo_PB8, ByVal lGaInfos() As GrilleAppInfo_PB8, ByVal lGlassInfos As GlassInfo_PB8()())
        Dim sPDataAttr As String = ""
        Dim sPConfAttr As String = ""
        Dim sPriceName As String = ""
        ' dValue is reused by every block. Fixed-amount blocks reset it to 0 before adding their
        ' constant, and lookup blocks overwrite it, so no block inherits a value from the block
        ' before. dAddPriceValue copies dValue before any multiplication, so the history receives
        ' the factor (for example 2) and not the product. Both are Single, so lookups and products
        ' are stored in single precision.
        Dim dValue, dAddPriceValue As Single
        Dim bProcessInLoop As Boolean
        Dim pmc As PriceModContainer
        Dim winInfo As WindowInfo_PB8
        Dim wsInfo As WindowSetInfo_PB8

        ' First per-unit pass. The modifier container and the answers are taken at the same index,
        ' so m_lUnitPriceMods and lWinInfos must be ordered like m_Common.Windows.
        For oIndex As Integer = 0 To m_Common.Windows.Count - 1
            pmc = m_lUnitPriceMods(oIndex)
            winInfo = lwinInfos(oIndex)
            Dim index As Integer
            Dim gtInfo As GrilleAppInfo_PB8 = lGaInfos(oIndex)
            ' Picks the first lWsInfos entry whose window set contains this unit's window and
            ' stops there. If none matches, wsInfo keeps whatever it held from an earlier
            ' iteration. The loop bound comes from m_lWindowsetPriceMods.Count while it reads
            ' lWsInfos, so lWsInfos needs at least that many entries.
            For index = 0 To m_lWindowsetPriceMods.Count - 1
                If lWsInfos(index).windowSet.Windows.Contains(winInfo.oWindow) Then
                    wsInfo = lWsInfos(index)
                    Exit For
                End If
            Next
            ' Scales the unit's existing Pull Bar modifier by a factor chosen by base product
            ' type: 2 for CSM, YCSM and EinswingDR, 3 for YCSM4, and 4 for WC_EBFW. Any other type
            ' leaves the value unchanged and adds no history. The result is a product, not a sum,
            ' so the modifier must already hold the base amount. For example, a Pull Bar of 40 on
            ' a YCSM4 unit becomes 120, logged with operator "x" and factor 3.
            Select Case winInfo.iBasePType
                Case ProductTypes.CSM, ProductTypes.YCSM, ProductTypes.EinswingDR
                    dValue = 0
                    dValue += 2
                    dAddPriceValue = dValue
                    ' Reads the current per-unit value and multiplies it. A value of 0 stays 0
                    ' whatever the factor.
                    dValue *= pmc.GetPriceModValue("Pull Bar")
                    pmc.SetPriceModValue("Pull Bar", dValue)
                    ' Arguments: the key, the new value, the unit index (oIndex, because the
                    ' modifier is per unit), three -1 values, the operator "x" that goes with a
                    ' multiply, a constant that differs in each branch, the factor, and False.
                    AddPricingHistory("Pull Bar", dValue, oIndex, -1, -1, -1, "x", 85343, dAddPriceValue, False)

                Case ProductTypes.YCSM4
                    dValue = 0
                    dValue += 3
                    dAddPriceValue = dValue
                    dValue *= pmc.GetPriceModValue("Pull Bar")
                    pmc.SetPriceModValue("Pull Bar", dValue)
                    ' Same pattern as the first branch with factor 3. The constant passed here
                    ' differs from the other two branches, which keeps their history entries
                    ' apart.
                    AddPricingHistory("Pull Bar", dValue, oIndex, -1, -1, -1, "x", 85344, dAddPriceValue, False)

                Case ProductTypes.WC_EBFW
                    dValue = 0
                    dValue += 4
                    dAddPriceValue = dValue
                    dValue *= pmc.GetPriceModValue("Pull Bar")
                    pmc.SetPriceModValue("Pull Bar", dValue)
                    ' Factor 4 for WC_EBFW. For example, a Pull Bar of 25 becomes 100.
                    AddPricingHistory("Pull Bar", dValue, oIndex, -1, -1, -1, "x", 85345, dAddPriceValue, False)
            End Select

        Next
        '#814
        Dim winInfo1 As WindowInfo_PB8 = lwinInfos(0)
        ' From here on, the shared charges follow the answers of unit 0 alone, even on a
        ' multi-unit order. Answers on later units do not affect these shared modifiers.
        Dim ga As GrilleAppInfo_PB8 = lGaInfos(0)

        Dim wsInfo1 As WindowSetInfo_PB8 = lWsInfos(0)

        ' Because AndAlso binds tighter than OrElse, this fires in two ways. In the first, the
        ' screen option is none of "No Screen", "None" or "Unanswered", the paint answer is none
        ' of "Interior", "No" or "Unanswered", the paint color is not "White #137", and each of
        ' those questions is visible. In the second, the screen color is answered, is neither
        ' "White #141" nor "White #137", and its question is visible, whatever the screen option
        ' or paint answer.
        If winInfo1.QV64_Screen_ScreenOptionAnswer <> "No Screen" AndAlso IsVisible(winInfo1.Q64_Screen_ScreenOption) AndAlso winInfo1.QV64_Screen_ScreenOptionAnswer <> "None" AndAlso IsVisible(winInfo1.Q64_Screen_ScreenOption) AndAlso winInfo1.QV64_Screen_ScreenOptionAnswer <> "Unanswered" AndAlso IsVisible(winInfo1.Q64_Screen_ScreenOption) AndAlso winInfo1.QV66_ColorFinish_PaintAnswer <> "Interior" AndAlso IsVisible(winInfo1.Q66_ColorFinish_Paint) AndAlso winInfo1.QV66_ColorFinish_PaintAnswer <> "No" AndAlso IsVisible(winInfo1.Q66_ColorFinish_Paint) AndAlso winInfo1.QV66_ColorFinish_PaintAnswer <> "Unanswered" AndAlso IsVisible(winInfo1.Q66_ColorFinish_Paint) AndAlso winInfo1.QV67_ColorFinish_PaintColorAnswer <> "White #137" AndAlso IsVisible(winInfo1.Q67_ColorFinish_PaintColor) OrElse winInfo1.QV68_ColorFinish_ScreenColorAnswer <> "Unanswered" AndAlso IsVisible(winInfo1.Q68_ColorFinish_ScreenColor) AndAlso winInfo1.QV68_ColorFinish_ScreenColorAnswer <> "White #141" AndAlso IsVisible(winInfo1.Q68_ColorFinish_ScreenColor) AndAlso winInfo1.QV68_ColorFinish_ScreenColorAnswer <> "White #137" AndAlso IsVisible(winInfo1.Q68_ColorFinish_ScreenColor) Then
            dValue = 0
            dValue += 289
            dAddPriceValue = dValue
            ' Sets rather than adds, so the shared value becomes exactly 289 and replaces any
            ' earlier value. The key ends in a space, and the multiply step below must use the
            ' identical string.
            m_CommonPriceMods.SetPriceModValue("Paint - Screen ", dValue)
            ' Shared modifiers pass -1 as the unit index, and the operator "=" goes with a plain
            ' assignment.
            AddPricingHistory("Paint - Screen ", dValue, -1, -1, -1, -1, "=", 71622, dAddPriceValue, False)
        End If

        ' Doubles whatever "Paint - Screen " holds when the first unit has "Two Screens" or "Two
        ' Sliding Screens" and the question is visible. This must run after the block above: if
        ' that block fired, 289 becomes 578; if it did not, the key's earlier value is doubled
        ' instead.
        If winInfo1.QV64_Screen_ScreenOptionAnswer = "Two Screens" AndAlso IsVisible(winInfo1.Q64_Screen_ScreenOption) OrElse winInfo1.QV64_Screen_ScreenOptionAnswer = "Two Sliding Screens" AndAlso IsVisible(winInfo1.Q64_Screen_ScreenOption) Then
            dValue = 0
            dValue += 2
            dAddPriceValue = dValue
            ' Reads back the key just written above. The string, including its trailing space,
            ' must match exactly.
            dValue *= m_CommonPriceMods.GetPriceModValue("Paint - Screen ")
            m_CommonPriceMods.SetPriceModValue("Paint - Screen ", dValue)
            AddPricingHistory("Paint - Screen ", dValue, -1, -1, -1, -1, "x", 71623, dAddPriceValue, False)
        End If

        ' Brickmould paint for an unconfigured unit (iPConf = NONE). Every group requires a
        ' brickmould answer other than "Unanswered", "None" or "Nail Fin Only", together with a
        ' list of excluded wood brickmould answers that varies slightly between groups. It then
        ' needs one paint route: same paint on both sides in a color other than "White #137";
        ' inswing or outswing with exterior or interior "different colors" and a brickmould color
        ' that is not "Unanswered", "Primed" or "No Paint"; or inswing or outswing with exterior
        ' or interior "all same color" that is not "White #137".
        If winInfo1.iPConf = ProductConfigurations.NONE AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Contour Wood Brickmould 2""" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, 1 1/2""" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "2"" Wood Brickmould" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, Ext Sill 1 1/4""" AndAlso winInfo1.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso winInfo1.QV67_ColorFinish_PaintColorAnswer <> "White #137" OrElse winInfo1.iPConf = ProductConfigurations.NONE AndAlso winInfo1.QV26_UnitType_SwingOrientationAnswer = "Inswing" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, Ext Sill 1 1/4""" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Contour Wood Brickmould 2""" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "2"" Wood Brickmould" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, 1 1/2""" AndAlso winInfo1.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso winInfo1.QV70_ColorFinish_BrickmouldPaintColorsAnswer <> "Unanswered" AndAlso winInfo1.QV70_ColorFinish_BrickmouldPaintColorsAnswer <> "Primed" AndAlso winInfo1.QV70_ColorFinish_BrickmouldPaintColorsAnswer <> "No Paint" OrElse winInfo1.iPConf = ProductConfigurations.NONE AndAlso winInfo1.QV26_UnitType_SwingOrientationAnswer = "Outswing" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "2"" Wood Brickmould" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, 1 1/2""" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, Ext Sill 1 1/4""" AndAlso winInfo1.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso winInfo1.QV70_ColorFinish_BrickmouldPaintColorsAnswer <> "Primed" AndAlso winInfo1.QV70_ColorFinish_BrickmouldPaintColorsAnswer <> "Unanswered" AndAlso winInfo1.QV70_ColorFinish_BrickmouldPaintColorsAnswer <> "No Paint" OrElse winInfo1.iPConf = ProductConfigurations.NONE AndAlso winInfo1.QV26_UnitType_SwingOrientationAnswer = "Inswing" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, Ext Sill 1 1/4""" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Contour Wood Brickmould 2""" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "2"" Wood Brickmould" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, 1 1/2""" AndAlso winInfo1.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso winInfo1.QV72_ColorFinish_ExteriorColorAnswer <> "White #137" OrElse winInfo1.iPConf = ProductConfigurations.NONE AndAlso winInfo1.QV26_UnitType_SwingOrientationAnswer = "Outswing" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, Ext Sill 1 1/4""" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "2"" Wood Brickmould" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Contour Wood Brickmould 2""" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, 1 1/2""" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only" AndAlso winInfo1.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" AndAlso winInfo1.QV73_ColorFinish_InteriorColorAnswer <> "White #137" Then
            ' The base product type is converted to its integer and then to text for the lookup
            ' key.
            sPDataAttr = CStr(CInt(winInfo1.iBasePType))
            ' An empty configuration attribute separates this no-sidelite price from the
            ' "w.Sidelite" lookup in the next block, which passes the configuration instead.
            sPConfAttr = String.Empty
            sPriceName = "Paint - Ext Brickmould"
            ' Lookup arguments: price name, the literal "0", base type text, configuration text,
            ' and the current price book. The result replaces dValue outright.
            dValue = DataAccess.LookupPricingAttr(sPriceName, "0", sPDataAttr, sPConfAttr, m_iPriceBookID)
            dAddPriceValue = dValue
            ' The stored key "Paint - Brickmould" differs from the price name used in the lookup.
            ' This block and the next both write it, but one requires iPConf = NONE and the other
            ' iPConf <> NONE, so at most one of them fires.
            m_CommonPriceMods.SetPriceModValue("Paint - Brickmould", dValue)
            AddPricingHistory("Paint - Brickmould", dValue, -1, -1, -1, -1, "=", 71624, dAddPriceValue, False)
        End If

        ' Sidelite counterpart for configured units (iPConf <> NONE). Its groups follow those of
        ' the block above, with these differences: the same-paint group excludes only five
        ' brickmould answers; the two "different colors" groups also require the exterior color to
        ' be other than "White #137" and check question visibility; and the inswing "all same
        ' color" group also excludes fewer brickmould answers.
        If winInfo1.iPConf <> ProductConfigurations.NONE AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, Ext Sill 1 1/4""" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, 1 1/2""" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso winInfo1.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso winInfo1.QV67_ColorFinish_PaintColorAnswer <> "White #137" OrElse winInfo1.iPConf <> ProductConfigurations.NONE AndAlso winInfo1.QV26_UnitType_SwingOrientationAnswer = "Inswing" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, Ext Sill 1 1/4""" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, 1 1/2""" AndAlso winInfo1.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso IsVisible(winInfo1.Q69_ColorFinish_ExteriorPaintColor) AndAlso winInfo1.QV72_ColorFinish_ExteriorColorAnswer <> "White #137" AndAlso winInfo1.QV70_ColorFinish_BrickmouldPaintColorsAnswer <> "No Paint" AndAlso IsVisible(winInfo1.Q70_ColorFinish_BrickmouldPaintColors) AndAlso winInfo1.QV70_ColorFinish_BrickmouldPaintColorsAnswer <> "Primed" AndAlso IsVisible(winInfo1.Q70_ColorFinish_BrickmouldPaintColors) OrElse winInfo1.iPConf <> ProductConfigurations.NONE AndAlso winInfo1.QV26_UnitType_SwingOrientationAnswer = "Outswing" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, 1 1/2""" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, Ext Sill 1 1/4""" AndAlso winInfo1.QV72_ColorFinish_ExteriorColorAnswer <> "White #137" AndAlso winInfo1.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso IsVisible(winInfo1.Q71_ColorFinish_InteriorPaintColor) AndAlso winInfo1.QV70_ColorFinish_BrickmouldPaintColorsAnswer <> "Primed" AndAlso IsVisible(winInfo1.Q70_ColorFinish_BrickmouldPaintColors) AndAlso winInfo1.QV70_ColorFinish_BrickmouldPaintColorsAnswer <> "No Paint" AndAlso IsVisible(winInfo1.Q70_ColorFinish_BrickmouldPaintColors) OrElse winInfo1.iPConf <> ProductConfigurations.NONE AndAlso winInfo1.QV26_UnitType_SwingOrientationAnswer = "Inswing" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, 1 1/2""" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, Ext Sill 1 1/4""" AndAlso winInfo1.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso winInfo1.QV72_ColorFinish_ExteriorColorAnswer <> "White #137" OrElse winInfo1.iPConf <> ProductConfigurations.NONE AndAlso winInfo1.QV26_UnitType_SwingOrientationAnswer = "Outswing" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, 1 1/2""" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only" AndAlso winInfo1.QV22_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, Ext Sill 1 1/4""" AndAlso winInfo1.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" AndAlso winInfo1.QV73_ColorFinish_InteriorColorAnswer <> "White #137" Then
            sPDataAttr = CStr(CInt(winInfo1.iBasePType))
            ' The configuration value goes into the key here, so this price can vary by
            ' configuration as well as by base type.
            sPConfAttr = CStr(winInfo1.iPConf)
            sPriceName = "Paint - Ext Brickmould w.Sidelite"
            dValue = DataAccess.LookupPricingAttr(sPriceName, "0", sPDataAttr, sPConfAttr, m_iPriceBookID)
            dAddPriceValue = dValue
            ' Writes the same shared key as the block above. The iPConf test keeps the two apart.
            m_CommonPriceMods.SetPriceModValue("Paint - Brickmould", dValue)
            AddPricingHistory("Paint - Brickmould", dValue, -1, -1, -1, -1, "=", 71625, dAddPriceValue, False)
        End If

        ' Exterior capping paint for unconfigured units, split by exterior frame material. For
        ' "PVC", the routes are: same paint in a color other than "White #137"; exterior all one
        ' color other than "White #137"; or an exterior frame paint color that is neither
        ' "Unanswered" nor "No Paint", with its questions visible. For "Aluminum Capped Outside",
        ' the same three routes apply, but the chosen color must also be answered and must not
        ' start with "A" (case ignored). The frame-color route also excludes "White #141" and
        ' "White #137".
        If winInfo1.iPConf = ProductConfigurations.NONE AndAlso winInfo1.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC" AndAlso winInfo1.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso winInfo1.QV67_ColorFinish_PaintColorAnswer <> "White #137" OrElse winInfo1.iPConf = ProductConfigurations.NONE AndAlso winInfo1.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC" AndAlso winInfo1.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso winInfo1.QV72_ColorFinish_ExteriorColorAnswer <> "White #137" OrElse winInfo1.iPConf = ProductConfigurations.NONE AndAlso winInfo1.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC" AndAlso IsVisible(winInfo1.Q25_Frame_ExteriorFrameMaterial) AndAlso winInfo1.QV74_ColorFinish_ExteriorFramePaintColorsAnswer <> "Unanswered" AndAlso IsVisible(winInfo1.Q74_ColorFinish_ExteriorFramePaintColors) AndAlso winInfo1.QV74_ColorFinish_ExteriorFramePaintColorsAnswer <> "No Paint" AndAlso IsVisible(winInfo1.Q74_ColorFinish_ExteriorFramePaintColors) OrElse winInfo1.iPConf = ProductConfigurations.NONE AndAlso winInfo1.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside" AndAlso winInfo1.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso winInfo1.QV67_ColorFinish_PaintColorAnswer <> "Unanswered" AndAlso (String.IsNullOrEmpty(winInfo1.QV67_ColorFinish_PaintColorAnswer) OrElse Not winInfo1.QV67_ColorFinish_PaintColorAnswer.StartsWith("A", System.StringComparison.InvariantCultureIgnoreCase)) AndAlso winInfo1.QV67_ColorFinish_PaintColorAnswer <> "White #137" OrElse winInfo1.iPConf = ProductConfigurations.NONE AndAlso winInfo1.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside" AndAlso winInfo1.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso winInfo1.QV72_ColorFinish_ExteriorColorAnswer <> "Unanswered" AndAlso (String.IsNullOrEmpty(winInfo1.QV72_ColorFinish_ExteriorColorAnswer) OrElse Not winInfo1.QV72_ColorFinish_ExteriorColorAnswer.StartsWith("A", System.StringComparison.InvariantCultureIgnoreCase)) AndAlso winInfo1.QV72_ColorFinish_ExteriorColorAnswer <> "White #137" OrElse winInfo1.iPConf = ProductConfigurations.NONE AndAlso winInfo1.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside" AndAlso winInfo1.QV74_ColorFinish_ExteriorFramePaintColorsAnswer <> "Unanswered" AndAlso winInfo1.QV74_ColorFinish_ExteriorFramePaintColorsAnswer <> "No Paint" AndAlso winInfo1.QV74_ColorFinish_ExteriorFramePaintColorsAnswer <> "White #141" AndAlso winInfo1.QV74_ColorFinish_ExteriorFramePaintColorsAnswer <> "White #137" AndAlso (String.IsNullOrEmpty(winInfo1.QV74_ColorFinish_ExteriorFramePaintColorsAnswer) OrElse Not winInfo1.QV74_ColorFinish_ExteriorFramePaintColorsAnswer.StartsWith("A", System.StringComparison.InvariantCultureIgnoreCase)) Then
            sPDataAttr = CStr(CInt(winInfo1.iBasePType))
            sPConfAttr = String.Empty
            sPriceName = "Paint - Ext Capping"
            ' The IsNullOrEmpty test in the condition above comes first, so StartsWith is never
            ' called on Nothing. A null or empty answer passes that part of the test.
            dValue = DataAccess.LookupPricingAttr(sPriceName, "0", sPDataAttr, sPConfAttr, m_iPriceBookID)
            dAddPriceValue = dValue
            ' "Paint - Exterior Capping" is written by this block and the sidelite block below,
            ' and their iPConf tests make them exclusive.
            m_CommonPriceMods.SetPriceModValue("Paint - Exterior Capping", dValue)
            AddPricingHistory("Paint - Exterior Capping", dValue, -1, -1, -1, -1, "=", 71626, dAddPriceValue, False)
        End If

        ' This condition matches the block above term for term except for iPConf <> NONE. Only the
        ' price name and the configuration attribute passed to the lookup differ.
        If winInfo1.iPConf <> ProductConfigurations.NONE AndAlso winInfo1.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC" AndAlso winInfo1.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso winInfo1.QV67_ColorFinish_PaintColorAnswer <> "White #137" OrElse winInfo1.iPConf <> ProductConfigurations.NONE AndAlso winInfo1.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC" AndAlso winInfo1.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso winInfo1.QV72_ColorFinish_ExteriorColorAnswer <> "White #137" OrElse winInfo1.iPConf <> ProductConfigurations.NONE AndAlso winInfo1.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC" AndAlso IsVisible(winInfo1.Q25_Frame_ExteriorFrameMaterial) AndAlso winInfo1.QV74_ColorFinish_ExteriorFramePaintColorsAnswer <> "Unanswered" AndAlso IsVisible(winInfo1.Q74_ColorFinish_ExteriorFramePaintColors) AndAlso winInfo1.QV74_ColorFinish_ExteriorFramePaintColorsAnswer <> "No Paint" AndAlso IsVisible(winInfo1.Q74_ColorFinish_ExteriorFramePaintColors) OrElse winInfo1.iPConf <> ProductConfigurations.NONE AndAlso winInfo1.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside" AndAlso winInfo1.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso winInfo1.QV67_ColorFinish_PaintColorAnswer <> "Unanswered" AndAlso (String.IsNullOrEmpty(winInfo1.QV67_ColorFinish_PaintColorAnswer) OrElse Not winInfo1.QV67_ColorFinish_PaintColorAnswer.StartsWith("A", System.StringComparison.InvariantCultureIgnoreCase)) AndAlso winInfo1.QV67_ColorFinish_PaintColorAnswer <> "White #137" OrElse winInfo1.iPConf <> ProductConfigurations.NONE AndAlso winInfo1.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside" AndAlso winInfo1.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso winInfo1.QV72_ColorFinish_ExteriorColorAnswer <> "Unanswered" AndAlso (String.IsNullOrEmpty(winInfo1.QV72_ColorFinish_ExteriorColorAnswer) OrElse Not winInfo1.QV72_ColorFinish_ExteriorColorAnswer.StartsWith("A", System.StringComparison.InvariantCultureIgnoreCase)) AndAlso winInfo1.QV72_ColorFinish_ExteriorColorAnswer <> "White #137" OrElse winInfo1.iPConf <> ProductConfigurations.NONE AndAlso winInfo1.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside" AndAlso winInfo1.QV74_ColorFinish_ExteriorFramePaintColorsAnswer <> "Unanswered" AndAlso winInfo1.QV74_ColorFinish_ExteriorFramePaintColorsAnswer <> "No Paint" AndAlso winInfo1.QV74_ColorFinish_ExteriorFramePaintColorsAnswer <> "White #141" AndAlso winInfo1.QV74_ColorFinish_ExteriorFramePaintColorsAnswer <> "White #137" AndAlso (String.IsNullOrEmpty(winInfo1.QV74_ColorFinish_ExteriorFramePaintColorsAnswer) OrElse Not winInfo1.QV74_ColorFinish_ExteriorFramePaintColorsAnswer.StartsWith("A", System.StringComparison.InvariantCultureIgnoreCase)) Then
            sPDataAttr = CStr(CInt(winInfo1.iBasePType))
            sPConfAttr = CStr(winInfo1.iPConf)
            sPriceName = "Paint - Ext Capping w.Sidelite"
            ' For example, with a configured unit, the configuration text is passed alongside the
            ' base type, so two configurations of the same base type can return different amounts.
            dValue = DataAccess.LookupPricingAttr(sPriceName, "0", sPDataAttr, sPConfAttr, m_iPriceBookID)
            dAddPriceValue = dValue
            m_CommonPriceMods.SetPriceModValue("Paint - Exterior Capping", dValue)
            AddPricingHistory("Paint - Exterior Capping", dValue, -1, -1, -1, -1, "=", 71627, dAddPriceValue, False)
        End If

        '  CS-42
        ' DRS49
        For oIndex As Integer = 0 To m_Common.Windows.Count - 1
            ' Second per-unit pass, run after the shared brickmould and capping blocks. It repeats
            ' the window-set search from the first pass, then sets each unit's glass moulding
            ' paint from that unit's own answers rather than from unit 0.
            pmc = m_lUnitPriceMods(oIndex)
            winInfo = lwinInfos(oIndex)
            Dim index As Integer
            Dim gtInfo As GrilleAppInfo_PB8 = lGaInfos(oIndex)
            For index = 0 To m_lWindowsetPriceMods.Count - 1
                If lWsInfos(index).windowSet.Windows.Contains(winInfo.oWindow) Then
                    wsInfo = lWsInfos(index)
                    Exit For
                End If
            Next

            ' Single-side glass moulding paint, a fixed 247 per unit. There are four routes. Steel
            ' painted differently inside and out: an unpainted interior slab with a painted
            ' interior moulding color, or an unpainted exterior slab with a painted exterior
            ' moulding color. Fiberglass: an unpainted exterior slab with exterior moulding set to
            ' "Paint", or an unpainted interior slab with interior moulding set to "Paint". A
            ' moulding color counts as painted when it is not "Unanswered" and not one of the
            ' listed match or other-color answers.
            If winInfo.QV75_UnitType_SlabMaterialAnswer = "Steel" AndAlso IsVisible(winInfo.Q75_UnitType_SlabMaterial) AndAlso winInfo.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winInfo.Q66_ColorFinish_Paint) AndAlso winInfo.QV76_ColorFinish_InteriorSlabColorAnswer = "No Paint" AndAlso winInfo.QV77_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "No Paint" AndAlso winInfo.QV77_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "Color match" AndAlso winInfo.QV77_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "Reproduction of Color Match" AndAlso winInfo.QV77_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "Other Gentek Color" AndAlso winInfo.QV77_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "Unanswered" OrElse winInfo.QV75_UnitType_SlabMaterialAnswer = "Steel" AndAlso IsVisible(winInfo.Q75_UnitType_SlabMaterial) AndAlso winInfo.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winInfo.Q66_ColorFinish_Paint) AndAlso winInfo.QV78_ColorFinish_ExteriorSlabStandardColorAnswer = "No Paint" AndAlso winInfo.QV79_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "Color match" AndAlso winInfo.QV79_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "No Paint" AndAlso winInfo.QV79_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "Reproduction of Color Match" AndAlso winInfo.QV79_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "Unanswered" AndAlso winInfo.QV79_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "Other Gentek Color" OrElse winInfo.QV75_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso IsVisible(winInfo.Q75_UnitType_SlabMaterial) AndAlso winInfo.QV80_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "No Paint" AndAlso IsVisible(winInfo.Q80_ColorFinish_ExteriorFiberglassSlabPainting) AndAlso winInfo.QV81_ColorFinish_ExteriorGlassMouldingPaintingAnswer = "Paint" AndAlso winInfo.QV79_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "Reproduction of Color Match" AndAlso IsVisible(winInfo.Q79_ColorFinish_ExteriorGlassMouldingPaintColors) AndAlso winInfo.QV79_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "Other Gentek Color" AndAlso IsVisible(winInfo.Q79_ColorFinish_ExteriorGlassMouldingPaintColors) AndAlso winInfo.QV79_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "Unanswered" AndAlso IsVisible(winInfo.Q79_ColorFinish_ExteriorGlassMouldingPaintColors) AndAlso winInfo.QV79_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "Color match" AndAlso IsVisible(winInfo.Q79_ColorFinish_ExteriorGlassMouldingPaintColors) OrElse winInfo.QV75_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso IsVisible(winInfo.Q75_UnitType_SlabMaterial) AndAlso winInfo.QV82_ColorFinish_InteriorFiberglassSlabPaintingAnswer = "No Paint" AndAlso IsVisible(winInfo.Q82_ColorFinish_InteriorFiberglassSlabPainting) AndAlso winInfo.QV83_ColorFinish_InteriorGlassMouldingPaintingAnswer = "Paint" AndAlso IsVisible(winInfo.Q83_ColorFinish_InteriorGlassMouldingPainting) AndAlso winInfo.QV77_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "Reproduction of Color Match" AndAlso winInfo.QV77_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "Other Gentek Color" AndAlso winInfo.QV77_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "Color match" AndAlso winInfo.QV77_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "Unanswered" Then
                dValue = 0
                dValue += 247
                dAddPriceValue = dValue
                ' Assigns the per-unit value outright, replacing any earlier glass moulding amount
                ' on this unit.
                pmc.SetPriceModValue("Paint - Glass Moulding", dValue)
                ' The unit index oIndex is passed because this modifier belongs to one unit, not
                ' to the shared container.
                AddPricingHistory("Paint - Glass Moulding", dValue, oIndex, -1, -1, -1, "=", 71634, dAddPriceValue, False)
            End If

            ' Both-sides glass moulding paint, 494 per unit. The steel route needs both slab sides
            ' unpainted and both moulding colors painted. The fiberglass route needs both slabs
            ' unpainted and both mouldings set to "Paint", with the questions visible. A steel
            ' unit that meets this also meets the block above, so order matters: 247 is set first
            ' and 494 then replaces it. Swapping the two blocks would leave such units at 247.
            If winInfo.QV75_UnitType_SlabMaterialAnswer = "Steel" AndAlso IsVisible(winInfo.Q75_UnitType_SlabMaterial) AndAlso winInfo.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winInfo.Q66_ColorFinish_Paint) AndAlso winInfo.QV78_ColorFinish_ExteriorSlabStandardColorAnswer = "No Paint" AndAlso winInfo.QV79_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "No Paint" AndAlso winInfo.QV79_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "Unanswered" AndAlso winInfo.QV79_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "Color match" AndAlso winInfo.QV79_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "Other Gentek Color" AndAlso winInfo.QV79_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "Reproduction of Color Match" AndAlso winInfo.QV76_ColorFinish_InteriorSlabColorAnswer = "No Paint" AndAlso winInfo.QV77_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "Unanswered" AndAlso winInfo.QV77_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "Other Gentek Color" AndAlso winInfo.QV77_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "No Paint" AndAlso winInfo.QV77_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "Color match" AndAlso winInfo.QV77_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "Reproduction of Color Match" OrElse winInfo.QV75_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso IsVisible(winInfo.Q75_UnitType_SlabMaterial) AndAlso winInfo.QV80_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "No Paint" AndAlso IsVisible(winInfo.Q80_ColorFinish_ExteriorFiberglassSlabPainting) AndAlso winInfo.QV81_ColorFinish_ExteriorGlassMouldingPaintingAnswer = "Paint" AndAlso IsVisible(winInfo.Q81_ColorFinish_ExteriorGlassMouldingPainting) AndAlso winInfo.QV82_ColorFinish_InteriorFiberglassSlabPaintingAnswer = "No Paint" AndAlso IsVisible(winInfo.Q82_ColorFinish_InteriorFiberglassSlabPainting) AndAlso winInfo.QV83_ColorFinish_InteriorGlassMouldingPaintingAnswer = "Paint" AndAlso IsVisible(winInfo.Q83_ColorFinish_InteriorGlassMouldingPainting) Then
                dValue = 0
                dValue += 494
                dAddPriceValue = dValue
                ' Set, not added, so a unit that passed both tests ends at 494, not 247 + 494 =
                ' 741. Both history entries remain.
                pmc.SetPriceModValue("Paint - Glass Moulding", dValue)
                AddPricingHistory("Paint - Glass Moulding", dValue, oIndex, -1, -1, -1, "=", 71635, dAddPriceValue, False)
            End If
        Next

        ' The shared blocks resume here, again reading unit 0. winInfo2 is the same entry as
        ' winInfo1.
        Dim winInfo2 As WindowInfo_PB8 = lwinInfos(0)
        Dim ga2 As GrilleAppInfo_PB8 = lGaInfos(0)

        Dim wsInfo2 As WindowSetInfo_PB8 = lWsInfos(0)

        ' Post paint for unconfigured units with "Continuous-Structural" mulling. The routes are:
        ' same paint in a color other than "White #137" and "White #141"; exterior all one color
        ' other than those two whites; or an exterior or interior post color that is not "No
        ' Paint", "Unanswered" or either white.
        If winInfo2.iPConf = ProductConfigurations.NONE AndAlso winInfo2.QV84_UnitType_MullingConstructionMethodAnswer = "Continuous-Structural" AndAlso winInfo2.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso winInfo2.QV67_ColorFinish_PaintColorAnswer <> "White #137" AndAlso winInfo2.QV67_ColorFinish_PaintColorAnswer <> "White #141" OrElse winInfo2.iPConf = ProductConfigurations.NONE AndAlso winInfo2.QV84_UnitType_MullingConstructionMethodAnswer = "Continuous-Structural" AndAlso winInfo2.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso winInfo2.QV72_ColorFinish_ExteriorColorAnswer <> "White #137" AndAlso winInfo2.QV72_ColorFinish_ExteriorColorAnswer <> "White #141" OrElse winInfo2.iPConf = ProductConfigurations.NONE AndAlso winInfo2.QV84_UnitType_MullingConstructionMethodAnswer = "Continuous-Structural" AndAlso winInfo2.QV85_ColorFinish_ExteriorPostColorAnswer <> "No Paint" AndAlso winInfo2.QV85_ColorFinish_ExteriorPostColorAnswer <> "Unanswered" AndAlso winInfo2.QV85_ColorFinish_ExteriorPostColorAnswer <> "White #141" AndAlso winInfo2.QV85_ColorFinish_ExteriorPostColorAnswer <> "White #137" OrElse winInfo2.iPConf = ProductConfigurations.NONE AndAlso winInfo2.QV84_UnitType_MullingConstructionMethodAnswer = "Continuous-Structural" AndAlso winInfo2.QV86_ColorFinish_InteriorPostColorAnswer <> "No Paint" AndAlso winInfo2.QV86_ColorFinish_InteriorPostColorAnswer <> "Unanswered" AndAlso winInfo2.QV86_ColorFinish_InteriorPostColorAnswer <> "White #137" AndAlso winInfo2.QV86_ColorFinish_InteriorPostColorAnswer <> "White #141" Then
            sPDataAttr = CStr(CInt(winInfo2.iBasePType))
            sPConfAttr = String.Empty
            sPriceName = "Paint - Post"
            ' The price name "Paint - Post" doubles as the stored key here, unlike the sidelite
            ' variant below.
            dValue = DataAccess.LookupPricingAttr(sPriceName, "0", sPDataAttr, sPConfAttr, m_iPriceBookID)
            dAddPriceValue = dValue
            m_CommonPriceMods.SetPriceModValue("Paint - Post", dValue)
            AddPricingHistory("Paint - Post", dValue, -1, -1, -1, -1, "=", 71636, dAddPriceValue, False)
        End If

        ' Configured counterpart that writes the same "Paint - Post" key, kept exclusive by the
        ' iPConf test. It checks question visibility throughout. Its same-color routes exclude
        ' only "White #137". Its "different colors" routes require an exterior or interior post
        ' color that is not "Unanswered" or "No Paint", with no white exclusion.
        If winInfo2.iPConf <> ProductConfigurations.NONE AndAlso winInfo2.QV84_UnitType_MullingConstructionMethodAnswer = "Continuous-Structural" AndAlso IsVisible(winInfo2.Q84_UnitType_MullingConstructionMethod) AndAlso winInfo2.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winInfo2.Q66_ColorFinish_Paint) AndAlso winInfo2.QV67_ColorFinish_PaintColorAnswer <> "White #137" AndAlso IsVisible(winInfo2.Q67_ColorFinish_PaintColor) OrElse winInfo2.iPConf <> ProductConfigurations.NONE AndAlso winInfo2.QV84_UnitType_MullingConstructionMethodAnswer = "Continuous-Structural" AndAlso IsVisible(winInfo2.Q84_UnitType_MullingConstructionMethod) AndAlso winInfo2.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso IsVisible(winInfo2.Q69_ColorFinish_ExteriorPaintColor) AndAlso winInfo2.QV72_ColorFinish_ExteriorColorAnswer <> "White #137" AndAlso IsVisible(winInfo2.Q72_ColorFinish_ExteriorColor) OrElse winInfo2.iPConf <> ProductConfigurations.NONE AndAlso winInfo2.QV84_UnitType_MullingConstructionMethodAnswer = "Continuous-Structural" AndAlso IsVisible(winInfo2.Q84_UnitType_MullingConstructionMethod) AndAlso winInfo2.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winInfo2.Q66_ColorFinish_Paint) AndAlso winInfo2.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso IsVisible(winInfo2.Q69_ColorFinish_ExteriorPaintColor) AndAlso winInfo2.QV85_ColorFinish_ExteriorPostColorAnswer <> "Unanswered" AndAlso winInfo2.QV85_ColorFinish_ExteriorPostColorAnswer <> "No Paint" OrElse winInfo2.iPConf <> ProductConfigurations.NONE AndAlso winInfo2.QV84_UnitType_MullingConstructionMethodAnswer = "Continuous-Structural" AndAlso IsVisible(winInfo2.Q84_UnitType_MullingConstructionMethod) AndAlso winInfo2.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winInfo2.Q66_ColorFinish_Paint) AndAlso winInfo2.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso IsVisible(winInfo2.Q71_ColorFinish_InteriorPaintColor) AndAlso winInfo2.QV86_ColorFinish_InteriorPostColorAnswer <> "Unanswered" AndAlso IsVisible(winInfo2.Q86_ColorFinish_InteriorPostColor) AndAlso winInfo2.QV86_ColorFinish_InteriorPostColorAnswer <> "No Paint" AndAlso IsVisible(winInfo2.Q86_ColorFinish_InteriorPostColor) Then
            sPDataAttr = CStr(CInt(winInfo2.iBasePType))
            sPConfAttr = CStr(winInfo2.iPConf)
            sPriceName = "Paint - Post Sidelite"
            ' The configuration is passed so the sidelite post price can vary by configuration.
            dValue = DataAccess.LookupPricingAttr(sPriceName, "0", sPDataAttr, sPConfAttr, m_iPriceBookID)
            dAddPriceValue = dValue
            m_CommonPriceMods.SetPriceModValue("Paint - Post", dValue)
            AddPricingHistory("Paint - Post", dValue, -1, -1, -1, -1, "=", 71637, dAddPriceValue, False)
        End If

        ' Interior PVC capping for unconfigured units with "PVC Capped Inside". The routes are:
        ' same paint with a color other than "White #141"; interior all one color other than
        ' "White #137"; or an interior frame paint color that is neither "Unanswered" nor "No
        ' Paint", with its questions visible.
        If winInfo2.iPConf = ProductConfigurations.NONE AndAlso winInfo2.QV20_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso winInfo2.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso winInfo2.QV67_ColorFinish_PaintColorAnswer <> "White #141" OrElse winInfo2.iPConf = ProductConfigurations.NONE AndAlso winInfo2.QV20_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso winInfo2.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" AndAlso winInfo2.QV73_ColorFinish_InteriorColorAnswer <> "White #137" OrElse winInfo2.iPConf = ProductConfigurations.NONE AndAlso winInfo2.QV20_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winInfo2.Q20_Frame_InteriorFrameMaterial) AndAlso winInfo2.QV87_ColorFinish_InteriorFramePaintColorsAnswer <> "Unanswered" AndAlso IsVisible(winInfo2.Q87_ColorFinish_InteriorFramePaintColors) AndAlso winInfo2.QV87_ColorFinish_InteriorFramePaintColorsAnswer <> "No Paint" AndAlso IsVisible(winInfo2.Q87_ColorFinish_InteriorFramePaintColors) Then
            sPDataAttr = CStr(CInt(winInfo2.iBasePType))
            sPConfAttr = String.Empty
            sPriceName = "Paint - Int PVC Capping"
            ' Identical lookup to the next block: same price name and attributes.
            dValue = DataAccess.LookupPricingAttr(sPriceName, "0", sPDataAttr, sPConfAttr, m_iPriceBookID)
            dAddPriceValue = dValue
            ' This block and the next both write "Paint - Interior Capping" from the same lookup.
            ' When both conditions hold, the value is written twice with the same result, and two
            ' history entries with different constants are added.
            m_CommonPriceMods.SetPriceModValue("Paint - Interior Capping", dValue)
            AddPricingHistory("Paint - Interior Capping", dValue, -1, -1, -1, -1, "=", 71638, dAddPriceValue, False)
        End If

        ' Second route set for the same charge. Its same-paint route excludes "White #137" instead
        ' of "White #141", its frame-color route excludes both whites, and it adds an interior
        ' post color route that is not "Unanswered", "No Paint" or either white.
        If winInfo2.iPConf = ProductConfigurations.NONE AndAlso winInfo2.QV20_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso winInfo2.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso winInfo2.QV67_ColorFinish_PaintColorAnswer <> "White #137" OrElse winInfo2.iPConf = ProductConfigurations.NONE AndAlso winInfo2.QV20_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso winInfo2.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" AndAlso winInfo2.QV73_ColorFinish_InteriorColorAnswer <> "White #137" OrElse winInfo2.iPConf = ProductConfigurations.NONE AndAlso winInfo2.QV20_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso winInfo2.QV87_ColorFinish_InteriorFramePaintColorsAnswer <> "Unanswered" AndAlso winInfo2.QV87_ColorFinish_InteriorFramePaintColorsAnswer <> "White #141" AndAlso winInfo2.QV87_ColorFinish_InteriorFramePaintColorsAnswer <> "No Paint" AndAlso winInfo2.QV87_ColorFinish_InteriorFramePaintColorsAnswer <> "White #137" OrElse winInfo2.iPConf = ProductConfigurations.NONE AndAlso winInfo2.QV20_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso winInfo2.QV86_ColorFinish_InteriorPostColorAnswer <> "Unanswered" AndAlso winInfo2.QV86_ColorFinish_InteriorPostColorAnswer <> "No Paint" AndAlso winInfo2.QV86_ColorFinish_InteriorPostColorAnswer <> "White #141" AndAlso winInfo2.QV86_ColorFinish_InteriorPostColorAnswer <> "White #137" Then
            sPDataAttr = CStr(CInt(winInfo2.iBasePType))
            sPConfAttr = String.Empty
            sPriceName = "Paint - Int PVC Capping"
            dValue = DataAccess.LookupPricingAttr(sPriceName, "0", sPDataAttr, sPConfAttr, m_iPriceBookID)
            dAddPriceValue = dValue
            m_CommonPriceMods.SetPriceModValue("Paint - Interior Capping", dValue)
            AddPricingHistory("Paint - Interior Capping", dValue, -1, -1, -1, -1, "=", 71639, dAddPriceValue, False)
        End If

        ' Configured-unit counterpart for "PVC Capped Inside". Its routes are same paint not
        ' "White #137", interior all one color not "White #137", or a painted interior frame color
        ' or interior post color, with visibility checks. iPConf <> NONE keeps it apart from the
        ' two blocks above.
        If winInfo2.iPConf <> ProductConfigurations.NONE AndAlso winInfo2.QV20_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso winInfo2.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso winInfo2.QV67_ColorFinish_PaintColorAnswer <> "White #137" OrElse winInfo2.iPConf <> ProductConfigurations.NONE AndAlso winInfo2.QV20_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso winInfo2.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" AndAlso winInfo2.QV73_ColorFinish_InteriorColorAnswer <> "White #137" OrElse winInfo2.iPConf <> ProductConfigurations.NONE AndAlso winInfo2.QV20_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winInfo2.Q20_Frame_InteriorFrameMaterial) AndAlso winInfo2.QV87_ColorFinish_InteriorFramePaintColorsAnswer <> "Unanswered" AndAlso IsVisible(winInfo2.Q87_ColorFinish_InteriorFramePaintColors) AndAlso winInfo2.QV87_ColorFinish_InteriorFramePaintColorsAnswer <> "No Paint" AndAlso IsVisible(winInfo2.Q87_ColorFinish_InteriorFramePaintColors) OrElse winInfo2.iPConf <> ProductConfigurations.NONE AndAlso winInfo2.QV20_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winInfo2.Q20_Frame_InteriorFrameMaterial) AndAlso winInfo2.QV86_ColorFinish_InteriorPostColorAnswer <> "Unanswered" AndAlso IsVisible(winInfo2.Q86_ColorFinish_InteriorPostColor) AndAlso winInfo2.QV86_ColorFinish_InteriorPostColorAnswer <> "No Paint" AndAlso IsVisible(winInfo2.Q86_ColorFinish_InteriorPostColor) Then
            sPDataAttr = CStr(CInt(winInfo2.iBasePType))
            sPConfAttr = CStr(winInfo2.iPConf)
            sPriceName = "Paint - Int PVC Capping w. Sidelite"
            ' Uses the "w. Sidelite" price name and passes the configuration, but stores the
            ' result under the same shared key as the unconfigured blocks.
            dValue = DataAccess.LookupPricingAttr(sPriceName, "0", sPDataAttr, sPConfAttr, m_iPriceBookID)
            dAddPriceValue = dValue
            m_CommonPriceMods.SetPriceModValue("Paint - Interior Capping", dValue)
            AddPricingHistory("Paint - Interior Capping", dValue, -1, -1, -1, -1, "=", 71640, dAddPriceValue, False)
        End If

        ' Door stopper paint for unconfigured units whose exterior frame is not "PVC" and which
        ' have "No Multipurpose Moulding". The routes are: same paint in neither white; exterior
        ' all one color in neither white; or any paint answer other than "No", "Unanswered" or
        ' "Interior" with a stopper color that is not "No Paint" or either white.
        If winInfo2.iPConf = ProductConfigurations.NONE AndAlso winInfo2.QV25_Frame_ExteriorFrameMaterialAnswer <> "PVC" AndAlso winInfo2.QV24_Frame_PVCMultipurposemouldingAnswer = "No Multipurpose Moulding" AndAlso winInfo2.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso winInfo2.QV67_ColorFinish_PaintColorAnswer <> "White #137" AndAlso winInfo2.QV67_ColorFinish_PaintColorAnswer <> "White #141" OrElse winInfo2.iPConf = ProductConfigurations.NONE AndAlso winInfo2.QV25_Frame_ExteriorFrameMaterialAnswer <> "PVC" AndAlso winInfo2.QV24_Frame_PVCMultipurposemouldingAnswer = "No Multipurpose Moulding" AndAlso winInfo2.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso winInfo2.QV72_ColorFinish_ExteriorColorAnswer <> "White #137" AndAlso winInfo2.QV72_ColorFinish_ExteriorColorAnswer <> "White #141" OrElse winInfo2.iPConf = ProductConfigurations.NONE AndAlso winInfo2.QV25_Frame_ExteriorFrameMaterialAnswer <> "PVC" AndAlso winInfo2.QV24_Frame_PVCMultipurposemouldingAnswer = "No Multipurpose Moulding" AndAlso winInfo2.QV66_ColorFinish_PaintAnswer <> "No" AndAlso winInfo2.QV66_ColorFinish_PaintAnswer <> "Unanswered" AndAlso winInfo2.QV66_ColorFinish_PaintAnswer <> "Interior" AndAlso winInfo2.QV88_ColorFinish_ExteriorFrameStopperColorAnswer <> "White #141" AndAlso winInfo2.QV88_ColorFinish_ExteriorFrameStopperColorAnswer <> "No Paint" AndAlso winInfo2.QV88_ColorFinish_ExteriorFrameStopperColorAnswer <> "White #137" Then
            sPDataAttr = CStr(CInt(winInfo2.iBasePType))
            sPConfAttr = String.Empty
            sPriceName = "Paint - Door Stopper"
            ' For example, an unconfigured unit with a stopper color other than the whites looks
            ' up "Paint - Door Stopper" with an empty configuration, and that amount becomes the
            ' shared value.
            dValue = DataAccess.LookupPricingAttr(sPriceName, "0", sPDataAttr, sPConfAttr, m_iPriceBookID)
            dAddPriceValue = dValue
            m_CommonPriceMods.SetPriceModValue("Paint - Door Stopper", dValue)
            AddPricingHistory("Paint - Door Stopper", dValue, -1, -1, -1, -1, "=", 71641, dAddPriceValue, False)
        End If

        ' Configured counterpart writing the same "Paint - Door Stopper" key, kept exclusive with
        ' the block above by the iPConf test. Its third route excludes paint answers "No" and
        ' "Unanswered" only.
        If winInfo2.iPConf <> ProductConfigurations.NONE AndAlso winInfo2.QV25_Frame_ExteriorFrameMaterialAnswer <> "PVC" AndAlso winInfo2.QV24_Frame_PVCMultipurposemouldingAnswer = "No Multipurpose Moulding" AndAlso winInfo2.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso winInfo2.QV67_ColorFinish_PaintColorAnswer <> "White #137" AndAlso winInfo2.QV67_ColorFinish_PaintColorAnswer <> "White #141" OrElse winInfo2.iPConf <> ProductConfigurations.NONE AndAlso winInfo2.QV25_Frame_ExteriorFrameMaterialAnswer <> "PVC" AndAlso winInfo2.QV24_Frame_PVCMultipurposemouldingAnswer = "No Multipurpose Moulding" AndAlso winInfo2.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso winInfo2.QV72_ColorFinish_ExteriorColorAnswer <> "White #137" AndAlso winInfo2.QV72_ColorFinish_ExteriorColorAnswer <> "White #141" OrElse winInfo2.iPConf <> ProductConfigurations.NONE AndAlso winInfo2.QV25_Frame_ExteriorFrameMaterialAnswer <> "PVC" AndAlso winInfo2.QV24_Frame_PVCMultipurposemouldingAnswer = "No Multipurpose Moulding" AndAlso winInfo2.QV66_ColorFinish_PaintAnswer <> "No" AndAlso winInfo2.QV66_ColorFinish_PaintAnswer <> "Unanswered" AndAlso winInfo2.QV88_ColorFinish_ExteriorFrameStopperColorAnswer <> "No Paint" AndAlso winInfo2.QV88_ColorFinish_ExteriorFrameStopperColorAnswer <> "White #141" AndAlso winInfo2.QV88_ColorFinish_ExteriorFrameStopperColorAnswer <> "White #137" Then
            sPDataAttr = CStr(CInt(winInfo2.iBasePType))
            sPConfAttr = CStr(winInfo2.iPConf)
            sPriceName = "Paint - Door Stopper SL"
            ' The price name "Paint - Door Stopper SL" is looked up with the configuration text.
            ' The result is stored under the plain "Paint - Door Stopper" key, so later reads of
            ' that key see whichever of the two blocks fired.
            dValue = DataAccess.LookupPricingAttr(sPriceName, "0", sPDataAttr, sPConfAttr, m_iPriceBookID)
            dAddPriceValue = dValue
            m_CommonPriceMods.SetPriceModValue("Paint - Door Stopper", dValue)
            AddPricingHistory("Paint - Door Stopper", dValue, -1, -1, -1, -1, "=", 71642, dAddPriceValue, False)
        End If
    End Sub
End Class
