' Builds the price modifiers for one pricing pass by testing the answers stored on per-window info
' objects, then writing flat amounts or price-book lookups into price mod containers. Unit-wide
' charges go into m_CommonPriceMods and are based on the first window's answers. Per-window
' charges go into m_lUnitPriceMods(windowIndex), and glass charges go into that container's Glass
' sub-unit list. Some rules are written inline, and others are passed to GeneratePriceMods_PB8_R*
' helpers along with the same info objects. Each inline change is paired with an AddPricingHistory
' entry, and because later rules add to, multiply or overwrite values set earlier under the same
' name, the order of the blocks determines the final totals.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Work alternates between unit-wide steps that read window 0 and three passes over
    ''' m_Common.Windows: common paint and kick-panel charges; screens and staining per window; the
    ''' common R74838 call; glass, product-type and hardware helpers per window; the common
    ''' Mastergrain frame call; and finally frame, finish, grille, hinge and security rules per
    ''' window. lWinInfos, lGaInfos and lGlassInfos are indexed by window position, so each needs an
    ''' entry for every window in m_Common.Windows.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB8_S5(wrapProps As WrapInfo_PB8, lWsInfos As WindowSetInfo_PB8(), lWinInfos As WindowInfo_PB8(), lGaInfos As GrilleAppInfo_PB8(), lGlassInfos As GlassInfo_PB8()())
        'REFERENCE TO REQUIRED TYPES.
        Dim value As Single = 0
        ' value holds the total that gets stored, and calculated_value holds this step's own
        ' operand, so the history shows both. For example, an additive stain rule of 1691 applied
        ' to an existing 1691 leaves value at 3382 and calculated_value at 1691.
        Dim calculated_value As Single = 0
        ' These three strings are used only to build the LookupPricingAttr keys for the two
        ' installation moulding rules.
        Dim sOption As String = ""
        Dim sSQOption As String = ""
        Dim sPriceModName As String = ""
        ' Carries the staged result of the stain rules, which combine plain answer checks with
        ' cached custom conditions that are evaluated only after the answer checks pass.
        Dim bCondition As Boolean

        'WINDOW SET VARIABLES.
        Dim wsInfo As WindowSetInfo_PB8 = Nothing
        'WINDOW VARIABLES.
        Dim winInfo As WindowInfo_PB8
        Dim gaInfo As GrilleAppInfo_PB8
        Dim glassInfo As GlassInfo_PB8

        ' pmc is the current window's container from m_lUnitPriceMods. glassPmc is one entry of
        ' its Glass sub-unit list, paired by index with lGlassInfos(windowIndex).
        Dim pmc As PriceModContainer
        Dim glassPmc As PriceModContainer


        ' The unit-wide rules read only window 0, so lWinInfos, lGaInfos and lWsInfos must be
        ' non-empty; an empty array throws IndexOutOfRangeException here.
        winInfo = lWinInfos(0)
        gaInfo = lGaInfos(0)
        wsInfo = lWsInfos(0)

        ' All three alternatives require iPConf = 0, and the next block requires iPConf <> 0, so
        ' at most one of the two writes the moulding paint charge. Each alternative also needs a
        ' real moulding answer and a non-white colour, reached by one of three paths: same paint
        ' inside and out, exterior painted all one colour, or exterior painted in different
        ' colours with a frame colour chosen.
        If ((winInfo.iPConf = 0) AndAlso (winInfo.QV24_Frame_PVCMultipurposemouldingAnswer <> "Unanswered") AndAlso (winInfo.QV24_Frame_PVCMultipurposemouldingAnswer <> "No Door Stopper") AndAlso (winInfo.QV24_Frame_PVCMultipurposemouldingAnswer <> "No Multipurpose Moulding") AndAlso (winInfo.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") AndAlso (winInfo.QV67_ColorFinish_PaintColorAnswer <> "White #137") AndAlso (winInfo.QV67_ColorFinish_PaintColorAnswer <> "White #141")) OrElse
           ((winInfo.iPConf = 0) AndAlso (winInfo.QV24_Frame_PVCMultipurposemouldingAnswer <> "Unanswered") AndAlso (winInfo.QV24_Frame_PVCMultipurposemouldingAnswer <> "No Door Stopper") AndAlso (winInfo.QV24_Frame_PVCMultipurposemouldingAnswer <> "No Multipurpose Moulding") AndAlso (winInfo.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color") AndAlso (winInfo.QV72_ColorFinish_ExteriorColorAnswer <> "White #141") AndAlso (winInfo.QV72_ColorFinish_ExteriorColorAnswer <> "White #137")) OrElse
           ((winInfo.iPConf = 0) AndAlso (winInfo.QV24_Frame_PVCMultipurposemouldingAnswer <> "Unanswered") AndAlso (winInfo.QV24_Frame_PVCMultipurposemouldingAnswer <> "No Multipurpose Moulding") AndAlso (winInfo.QV24_Frame_PVCMultipurposemouldingAnswer <> "No Door Stopper") AndAlso (winInfo.QV66_ColorFinish_PaintAnswer <> "Unanswered") AndAlso (winInfo.QV66_ColorFinish_PaintAnswer <> "No") AndAlso (winInfo.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors") AndAlso (winInfo.QV74_ColorFinish_ExteriorFramePaintColorsAnswer <> "White #141") AndAlso (winInfo.QV74_ColorFinish_ExteriorFramePaintColorsAnswer <> "No Paint") AndAlso (winInfo.QV74_ColorFinish_ExteriorFramePaintColorsAnswer <> "White #137")) Then
            ' The base product type becomes the lookup option as text; for example, 36 becomes
            ' "36". This variant passes an empty sub-option.
            sOption = CStr(winInfo.iBasePType)
            sSQOption = String.Empty
            sPriceModName = "Paint - Installation Mouldings"
            ' DirectCast needs this object to be a VSAPKLibrary at run time, or it throws
            ' InvalidCastException. The value is read from the price book selected by
            ' m_iPriceBookID.
            calculated_value = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sPriceModName, "0", sOption, sSQOption, m_iPriceBookID)
            value = calculated_value
            ' The stored name differs from the lookup name. Both this block and the next store
            ' under "Paint - Installation Moulding", so later rules see a single value whichever
            ' lookup supplied it.
            m_CommonPriceMods.SetPriceModValue("Paint - Installation Moulding", calculated_value)
            ' Unit-wide history entries pass -1 in the window index position, where the per-window
            ' rules below pass windowIndex. "=" marks a replacement rather than an addition.
            AddPricingHistory("Paint - Installation Moulding", calculated_value, -1, -1, SubUnitTypes.NotSpecified, -1, "=", 74834, value, False)
        End If

        If ((winInfo.iPConf <> 0) AndAlso (winInfo.QV24_Frame_PVCMultipurposemouldingAnswer <> "No Door Stopper") AndAlso (winInfo.QV24_Frame_PVCMultipurposemouldingAnswer <> "No Multipurpose Moulding") AndAlso (winInfo.QV24_Frame_PVCMultipurposemouldingAnswer <> "Unanswered") AndAlso (winInfo.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") AndAlso (winInfo.QV67_ColorFinish_PaintColorAnswer <> "White #137") AndAlso (winInfo.QV67_ColorFinish_PaintColorAnswer <> "White #141")) OrElse
           ((winInfo.iPConf <> 0) AndAlso (winInfo.QV24_Frame_PVCMultipurposemouldingAnswer <> "No Door Stopper") AndAlso (winInfo.QV24_Frame_PVCMultipurposemouldingAnswer <> "Unanswered") AndAlso (winInfo.QV24_Frame_PVCMultipurposemouldingAnswer <> "No Multipurpose Moulding") AndAlso (winInfo.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color") AndAlso (winInfo.QV72_ColorFinish_ExteriorColorAnswer <> "White #137") AndAlso (winInfo.QV72_ColorFinish_ExteriorColorAnswer <> "White #141")) OrElse
           ((winInfo.iPConf <> 0) AndAlso (winInfo.QV24_Frame_PVCMultipurposemouldingAnswer <> "No Door Stopper") AndAlso (winInfo.QV24_Frame_PVCMultipurposemouldingAnswer <> "No Multipurpose Moulding") AndAlso (winInfo.QV24_Frame_PVCMultipurposemouldingAnswer <> "Unanswered") AndAlso (winInfo.QV66_ColorFinish_PaintAnswer <> "Unanswered") AndAlso (winInfo.QV66_ColorFinish_PaintAnswer <> "No") AndAlso (winInfo.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors") AndAlso (winInfo.QV74_ColorFinish_ExteriorFramePaintColorsAnswer <> "No Paint") AndAlso (winInfo.QV74_ColorFinish_ExteriorFramePaintColorsAnswer <> "White #137") AndAlso (winInfo.QV74_ColorFinish_ExteriorFramePaintColorsAnswer <> "White #141")) Then
            sOption = CStr(winInfo.iBasePType)
            ' Here the configuration number is the sub-option. For example, iPConf 2 looks up
            ' "Paint - Installation Moulding SL" with option iBasePType and sub-option "2".
            sSQOption = CStr(winInfo.iPConf)
            sPriceModName = "Paint - Installation Moulding SL"
            calculated_value = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(sPriceModName, "0", sOption, sSQOption, m_iPriceBookID)
            value = calculated_value
            m_CommonPriceMods.SetPriceModValue("Paint - Installation Moulding", calculated_value)
            AddPricingHistory("Paint - Installation Moulding", calculated_value, -1, -1, SubUnitTypes.NotSpecified, -1, "=", 74835, value, False)
        End If

        ' The kick-panel paint charge needs a visible direct-set sidelite answer that is none of
        ' Unanswered, Steel Sidelite, PVC Direct Set or Full Lite. It also needs either the
        ' exterior or the interior painted in different colours, with that question visible.
        If ((winInfo.QV15_UnitType_DirectSetSideliteOptionsAnswer <> "Unanswered") AndAlso IsVisible(winInfo.Q15_UnitType_DirectSetSideliteOptions) AndAlso (winInfo.QV15_UnitType_DirectSetSideliteOptionsAnswer <> "Steel Sidelite") AndAlso IsVisible(winInfo.Q15_UnitType_DirectSetSideliteOptions) AndAlso (winInfo.QV15_UnitType_DirectSetSideliteOptionsAnswer <> "PVC Direct Set") AndAlso IsVisible(winInfo.Q15_UnitType_DirectSetSideliteOptions) AndAlso (winInfo.QV15_UnitType_DirectSetSideliteOptionsAnswer <> "Full Lite") AndAlso IsVisible(winInfo.Q15_UnitType_DirectSetSideliteOptions) AndAlso (winInfo.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors") AndAlso IsVisible(winInfo.Q69_ColorFinish_ExteriorPaintColor)) OrElse
           ((winInfo.QV15_UnitType_DirectSetSideliteOptionsAnswer <> "Steel Sidelite") AndAlso IsVisible(winInfo.Q15_UnitType_DirectSetSideliteOptions) AndAlso (winInfo.QV15_UnitType_DirectSetSideliteOptionsAnswer <> "Unanswered") AndAlso IsVisible(winInfo.Q15_UnitType_DirectSetSideliteOptions) AndAlso (winInfo.QV15_UnitType_DirectSetSideliteOptionsAnswer <> "PVC Direct Set") AndAlso IsVisible(winInfo.Q15_UnitType_DirectSetSideliteOptions) AndAlso (winInfo.QV15_UnitType_DirectSetSideliteOptionsAnswer <> "Full Lite") AndAlso IsVisible(winInfo.Q15_UnitType_DirectSetSideliteOptions) AndAlso (winInfo.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors") AndAlso IsVisible(winInfo.Q71_ColorFinish_InteriorPaintColor)) Then
            ' A flat 152 replaces any earlier kick-panel value in the common container.
            value = 0
            value = 152
            calculated_value = value
            m_CommonPriceMods.SetPriceModValue("Paint - Kick Panel", value)
            AddPricingHistory("Paint - Kick Panel", value, -1, -1, SubUnitTypes.NotSpecified, -1, "=", 71643, calculated_value, False)
        End If

        'ITERATE THROUGH WINDOWS
        For windowIndex As Integer = 0 To m_Common.Windows.Count - 1
            ' First per-window pass, covering screens, stain charges and staining kits. pmc is
            ' this window's own container, so these rules never write to m_CommonPriceMods.
            pmc = m_lUnitPriceMods(windowIndex)
            winInfo = lWinInfos(windowIndex)
            gaInfo = lGaInfos(windowIndex)
            ' Finds the first window set that contains this window. The loop bound comes from
            ' m_lWindowsetPriceMods but the index reads lWsInfos, so lWsInfos needs at least that
            ' many entries. If no set matches, wsInfo keeps its value from the previous window or
            ' from lWsInfos(0).
            For wsPmIndex As Integer = 0 To m_lWindowsetPriceMods.Count - 1
                If (lWsInfos(wsPmIndex).windowSet.Windows.Contains(winInfo.oWindow)) Then
                    wsInfo = lWsInfos(wsPmIndex)
                    Exit For
                End If
            Next

            'Screen - Screen
            If ((winInfo.QV64_Screen_ScreenOptionAnswer = "One Screen")) Then
                ' "One Screen" and "Two Screens" are different answers, so at most one of these
                ' two flat rules fires: 570 for one screen, 1140 for two. Both use "=", so the
                ' screen count, not the order, decides the value.
                value = 0
                value = 570
                calculated_value = value
                pmc.SetPriceModValue("Screen", value)
                AddPricingHistory("Screen", value, windowIndex, -1, SubUnitTypes.NotSpecified, -1, "=", 71235, calculated_value, False)
            End If

            'Screen - Screen
            If ((winInfo.QV64_Screen_ScreenOptionAnswer = "Two Screens")) Then
                value = 0
                value = 1140
                calculated_value = value
                pmc.SetPriceModValue("Screen", value)
                AddPricingHistory("Screen", value, windowIndex, -1, SubUnitTypes.NotSpecified, -1, "=", 71236, calculated_value, False)
            End If

            'Custom Height Screen - Custom Height Screen
            If (((winInfo.DV51_CallHeightAnswer = "Custom Frame Height 79""-99") AndAlso IsVisible(winInfo.D51_CallHeight)) AndAlso (winInfo.QV64_Screen_ScreenOptionAnswer = "One Screen")) OrElse (((winInfo.DV51_CallHeightAnswer = "Custom Frame Height 95""-98") AndAlso IsVisible(winInfo.D51_CallHeight)) AndAlso (winInfo.QV64_Screen_ScreenOptionAnswer = "One Screen")) OrElse (((winInfo.DV51_CallHeightAnswer = "Custom Frame Height 83""-97") AndAlso IsVisible(winInfo.D51_CallHeight)) AndAlso (winInfo.QV64_Screen_ScreenOptionAnswer = "One Screen")) Then
                ' In VB a doubled quote inside a literal is one quote character. Any of the three
                ' custom height ranges, with the call-height question visible, adds a surcharge
                ' that depends on the screen count: 327 here for one screen.
                value = 0
                value = 327
                calculated_value = value
                pmc.SetPriceModValue("Custom Height Screen", value)
                AddPricingHistory("Custom Height Screen", value, windowIndex, -1, SubUnitTypes.NotSpecified, -1, "=", 71237, calculated_value, False)
            End If

            'Custom Height Screen - Custom Height Screen
            If (((winInfo.DV51_CallHeightAnswer = "Custom Frame Height 95""-98") AndAlso IsVisible(winInfo.D51_CallHeight)) AndAlso (winInfo.QV64_Screen_ScreenOptionAnswer = "Two Screens")) OrElse (((winInfo.DV51_CallHeightAnswer = "Custom Frame Height 79""-99") AndAlso IsVisible(winInfo.D51_CallHeight)) AndAlso (winInfo.QV64_Screen_ScreenOptionAnswer = "Two Screens")) OrElse (((winInfo.DV51_CallHeightAnswer = "Custom Frame Height 83""-97") AndAlso IsVisible(winInfo.D51_CallHeight)) AndAlso (winInfo.QV64_Screen_ScreenOptionAnswer = "Two Screens")) Then
                ' The two-screen version of the custom height surcharge, 654, which is twice the
                ' one-screen 327. The three alternatives differ only in the height range.
                value = 0
                value = 654
                calculated_value = value
                pmc.SetPriceModValue("Custom Height Screen", value)
                AddPricingHistory("Custom Height Screen", value, windowIndex, -1, SubUnitTypes.NotSpecified, -1, "=", 71238, calculated_value, False)
            End If

            'Stain Charges - Stain Charges
            bCondition = (winInfo.QV75_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso IsVisible(winInfo.Q75_UnitType_SlabMaterial) AndAlso (winInfo.QV89_ColorFinish_StainAnswer = "Yes (Interior and Exterior)") AndAlso IsVisible(winInfo.Q89_ColorFinish_Stain)
            ' Each stain rule builds bCondition in stages. The answer checks run first, and the
            ' slab-width custom conditions are evaluated only if those checks pass, so
            ' CustomCondition is not called for windows that cannot take the charge.
            If bCondition Then
                ' The CFNotSet_ flags cache each custom condition on winInfo. The first rule that
                ' needs IsSlabCallWidth12 evaluates it and clears the flag, and every later rule
                ' for this window reuses CF_IsSlabCallWidth12. A new rule must test the flag
                ' before reading the cached value, because otherwise it may read a result that was
                ' never computed.
                If winInfo.CFNotSet_IsSlabCallWidth12 Then
                    winInfo.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(pmc, m_iPriceBookID))
                    winInfo.CFNotSet_IsSlabCallWidth12 = False
                End If
                ' This rule covers slabs of neither width, so a true custom condition cancels it.
                bCondition = Not winInfo.CF_IsSlabCallWidth12
            End If
            If bCondition Then
                If winInfo.CFNotSet_IsSlabCallWidth14 Then
                    winInfo.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(pmc, m_iPriceBookID))
                    winInfo.CFNotSet_IsSlabCallWidth14 = False
                End If
                bCondition = Not winInfo.CF_IsSlabCallWidth14
            End If
            If bCondition Then
                value = 0
                value = 1691
                calculated_value = value
                ' The charge is added to whatever Stain Charges already holds, and the history
                ' records "+" with the increment. For example, 0 becomes 1691.
                value += pmc.GetPriceModValue("Stain Charges")
                pmc.SetPriceModValue("Stain Charges", value)
                AddPricingHistory("Stain Charges", value, windowIndex, -1, SubUnitTypes.NotSpecified, -1, "+", 71535, calculated_value, False)
            End If

            'Stain Charges - Stain Charges
            bCondition = (winInfo.iBasePType = 36) AndAlso (winInfo.QV75_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso IsVisible(winInfo.Q75_UnitType_SlabMaterial) AndAlso (winInfo.QV89_ColorFinish_StainAnswer = "Yes (Interior and Exterior)") AndAlso IsVisible(winInfo.Q89_ColorFinish_Stain)
            ' This is the rule above plus iBasePType = 36, so a type-36 fiberglass slab stained on
            ' both sides and of neither width is charged 1691 twice: Stain Charges goes from 0 to
            ' 1691 and then to 3382.
            If bCondition Then
                If winInfo.CFNotSet_IsSlabCallWidth12 Then
                    winInfo.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(pmc, m_iPriceBookID))
                    winInfo.CFNotSet_IsSlabCallWidth12 = False
                End If
                bCondition = Not winInfo.CF_IsSlabCallWidth12
            End If
            If bCondition Then
                If winInfo.CFNotSet_IsSlabCallWidth14 Then
                    winInfo.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(pmc, m_iPriceBookID))
                    winInfo.CFNotSet_IsSlabCallWidth14 = False
                End If
                bCondition = Not winInfo.CF_IsSlabCallWidth14
            End If
            If bCondition Then
                value = 0
                value = 1691
                calculated_value = value
                value += pmc.GetPriceModValue("Stain Charges")
                pmc.SetPriceModValue("Stain Charges", value)
                AddPricingHistory("Stain Charges", value, windowIndex, -1, SubUnitTypes.NotSpecified, -1, "+", 74829, calculated_value, False)
            End If

            'Stain Charges - Stain Charges
            bCondition = (winInfo.QV75_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso IsVisible(winInfo.Q75_UnitType_SlabMaterial) AndAlso (winInfo.QV89_ColorFinish_StainAnswer = "Stain Interior Only") AndAlso IsVisible(winInfo.Q89_ColorFinish_Stain)
            ' Adds 1516 when only one side is stained and the slab is neither width. The
            ' interior-only test runs first. The exterior-only test is tried only if the interior
            ' test fails, whether on the answer or on a width.
            If bCondition Then
                If winInfo.CFNotSet_IsSlabCallWidth12 Then
                    winInfo.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(pmc, m_iPriceBookID))
                    winInfo.CFNotSet_IsSlabCallWidth12 = False
                End If
                bCondition = Not winInfo.CF_IsSlabCallWidth12
            End If
            If bCondition Then
                If winInfo.CFNotSet_IsSlabCallWidth14 Then
                    winInfo.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(pmc, m_iPriceBookID))
                    winInfo.CFNotSet_IsSlabCallWidth14 = False
                End If
                bCondition = Not winInfo.CF_IsSlabCallWidth14
            End If
            ' A false result can come from a width match as well as from a different answer.
            ' Interior-only and exterior-only are separate answers, so the exterior test can only
            ' succeed when the interior answer check failed.
            If Not bCondition Then
                bCondition = (winInfo.QV75_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso IsVisible(winInfo.Q75_UnitType_SlabMaterial) AndAlso (winInfo.QV89_ColorFinish_StainAnswer = "Stain Exterior Only") AndAlso IsVisible(winInfo.Q89_ColorFinish_Stain)
                If bCondition Then
                    If winInfo.CFNotSet_IsSlabCallWidth12 Then
                        winInfo.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(pmc, m_iPriceBookID))
                        winInfo.CFNotSet_IsSlabCallWidth12 = False
                    End If
                    bCondition = Not winInfo.CF_IsSlabCallWidth12
                End If
                If bCondition Then
                    If winInfo.CFNotSet_IsSlabCallWidth14 Then
                        winInfo.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(pmc, m_iPriceBookID))
                        winInfo.CFNotSet_IsSlabCallWidth14 = False
                    End If
                    bCondition = Not winInfo.CF_IsSlabCallWidth14
                End If
            End If
            If bCondition Then
                value = 0
                value = 1516
                calculated_value = value
                value += pmc.GetPriceModValue("Stain Charges")
                pmc.SetPriceModValue("Stain Charges", value)
                AddPricingHistory("Stain Charges", value, windowIndex, -1, SubUnitTypes.NotSpecified, -1, "+", 71536, calculated_value, False)
            End If

            'Stain Charges - Stain Charges
            If ((winInfo.QV75_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso IsVisible(winInfo.Q75_UnitType_SlabMaterial) AndAlso (winInfo.QV90_DoorPanel_DecorativeShelfAnswer = "Interior Decorative Shelf") AndAlso IsVisible(winInfo.Q90_DoorPanel_DecorativeShelf) AndAlso (winInfo.QV89_ColorFinish_StainAnswer = "Yes (Interior and Exterior)") AndAlso IsVisible(winInfo.Q89_ColorFinish_Stain)) OrElse
               ((winInfo.QV75_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso IsVisible(winInfo.Q75_UnitType_SlabMaterial) AndAlso (winInfo.QV90_DoorPanel_DecorativeShelfAnswer = "Interior Decorative Shelf") AndAlso IsVisible(winInfo.Q90_DoorPanel_DecorativeShelf) AndAlso (winInfo.QV89_ColorFinish_StainAnswer = "Stain Interior Only") AndAlso IsVisible(winInfo.Q89_ColorFinish_Stain)) OrElse
               ((winInfo.QV75_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso IsVisible(winInfo.Q75_UnitType_SlabMaterial) AndAlso (winInfo.QV90_DoorPanel_DecorativeShelfAnswer = "Exterior Decorative Shelf") AndAlso IsVisible(winInfo.Q90_DoorPanel_DecorativeShelf) AndAlso (winInfo.QV89_ColorFinish_StainAnswer = "Yes (Interior and Exterior)") AndAlso IsVisible(winInfo.Q89_ColorFinish_Stain)) OrElse
               ((winInfo.QV75_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso IsVisible(winInfo.Q75_UnitType_SlabMaterial) AndAlso (winInfo.QV90_DoorPanel_DecorativeShelfAnswer = "Exterior Decorative Shelf") AndAlso IsVisible(winInfo.Q90_DoorPanel_DecorativeShelf) AndAlso (winInfo.QV89_ColorFinish_StainAnswer = "Stain Exterior Only") AndAlso IsVisible(winInfo.Q89_ColorFinish_Stain)) OrElse
               ((winInfo.QV75_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso IsVisible(winInfo.Q75_UnitType_SlabMaterial) AndAlso (winInfo.QV90_DoorPanel_DecorativeShelfAnswer = "Exterior And Interior Decorative Shelves") AndAlso IsVisible(winInfo.Q90_DoorPanel_DecorativeShelf) AndAlso (winInfo.QV89_ColorFinish_StainAnswer <> "No") AndAlso IsVisible(winInfo.Q89_ColorFinish_Stain) AndAlso (winInfo.QV89_ColorFinish_StainAnswer <> "Yes (Interior and Exterior)") AndAlso IsVisible(winInfo.Q89_ColorFinish_Stain)) Then
                ' Decorative shelf staining adds 323 in these cases: an interior shelf with stain
                ' on both sides or interior only; an exterior shelf with stain on both sides or
                ' exterior only; or shelves on both sides with any visible stain answer other than
                ' No and both sides.
                value = 0
                value = 323
                calculated_value = value
                value += pmc.GetPriceModValue("Stain Charges")
                pmc.SetPriceModValue("Stain Charges", value)
                AddPricingHistory("Stain Charges", value, windowIndex, -1, SubUnitTypes.NotSpecified, -1, "+", 71537, calculated_value, False)
            End If

            'Stain Charges - Stain Charges
            bCondition = (winInfo.QV75_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso IsVisible(winInfo.Q75_UnitType_SlabMaterial) AndAlso (winInfo.QV89_ColorFinish_StainAnswer = "Yes (Interior and Exterior)") AndAlso IsVisible(winInfo.Q89_ColorFinish_Stain)
            ' The wide-slab counterpart of the 1691 rule: stain on both sides with
            ' IsSlabCallWidth12 true, or failing that IsSlabCallWidth14 true, adds 1406. Both
            ' rules read the same cached flags, so a visible fiberglass slab stained on both sides
            ' gets exactly one of 1691 or 1406 from this pair.
            If bCondition Then
                If winInfo.CFNotSet_IsSlabCallWidth12 Then
                    winInfo.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(pmc, m_iPriceBookID))
                    winInfo.CFNotSet_IsSlabCallWidth12 = False
                End If
                ' Here a true custom condition selects the rule, the opposite of the 1691 rule.
                bCondition = winInfo.CF_IsSlabCallWidth12
            End If
            If Not bCondition Then
                bCondition = (winInfo.QV75_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso IsVisible(winInfo.Q75_UnitType_SlabMaterial) AndAlso (winInfo.QV89_ColorFinish_StainAnswer = "Yes (Interior and Exterior)") AndAlso IsVisible(winInfo.Q89_ColorFinish_Stain)
                If bCondition Then
                    If winInfo.CFNotSet_IsSlabCallWidth14 Then
                        winInfo.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(pmc, m_iPriceBookID))
                        winInfo.CFNotSet_IsSlabCallWidth14 = False
                    End If
                    bCondition = winInfo.CF_IsSlabCallWidth14
                End If
            End If
            If bCondition Then
                value = 0
                value = 1406
                calculated_value = value
                value += pmc.GetPriceModValue("Stain Charges")
                pmc.SetPriceModValue("Stain Charges", value)
                AddPricingHistory("Stain Charges", value, windowIndex, -1, SubUnitTypes.NotSpecified, -1, "+", 71538, calculated_value, False)
            End If

            'Stain Charges - Stain Charges
            bCondition = (winInfo.QV75_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso IsVisible(winInfo.Q75_UnitType_SlabMaterial) AndAlso (winInfo.QV89_ColorFinish_StainAnswer = "Stain Interior Only") AndAlso IsVisible(winInfo.Q89_ColorFinish_Stain)
            ' Adds 1292 for one-side staining on a slab of either width, the wide counterpart of
            ' the 1516 rule. The four stages try interior with width 12, interior with width 14,
            ' exterior with width 14, then exterior with width 12, and stop at the first that is
            ' true.
            If bCondition Then
                If winInfo.CFNotSet_IsSlabCallWidth12 Then
                    winInfo.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(pmc, m_iPriceBookID))
                    winInfo.CFNotSet_IsSlabCallWidth12 = False
                End If
                bCondition = winInfo.CF_IsSlabCallWidth12
            End If
            If Not bCondition Then
                bCondition = (winInfo.QV75_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso IsVisible(winInfo.Q75_UnitType_SlabMaterial) AndAlso (winInfo.QV89_ColorFinish_StainAnswer = "Stain Interior Only") AndAlso IsVisible(winInfo.Q89_ColorFinish_Stain)
                If bCondition Then
                    If winInfo.CFNotSet_IsSlabCallWidth14 Then
                        winInfo.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(pmc, m_iPriceBookID))
                        winInfo.CFNotSet_IsSlabCallWidth14 = False
                    End If
                    bCondition = winInfo.CF_IsSlabCallWidth14
                End If
            End If
            If Not bCondition Then
                bCondition = (winInfo.QV75_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso IsVisible(winInfo.Q75_UnitType_SlabMaterial) AndAlso (winInfo.QV89_ColorFinish_StainAnswer = "Stain Exterior Only") AndAlso IsVisible(winInfo.Q89_ColorFinish_Stain)
                If bCondition Then
                    If winInfo.CFNotSet_IsSlabCallWidth14 Then
                        winInfo.CF_IsSlabCallWidth14 = CustomCondition("IsSlabCallWidth14", New CustomPricingConditionParam(pmc, m_iPriceBookID))
                        winInfo.CFNotSet_IsSlabCallWidth14 = False
                    End If
                    bCondition = winInfo.CF_IsSlabCallWidth14
                End If
            End If
            If Not bCondition Then
                bCondition = (winInfo.QV75_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso IsVisible(winInfo.Q75_UnitType_SlabMaterial) AndAlso (winInfo.QV89_ColorFinish_StainAnswer = "Stain Exterior Only") AndAlso IsVisible(winInfo.Q89_ColorFinish_Stain)
                If bCondition Then
                    If winInfo.CFNotSet_IsSlabCallWidth12 Then
                        winInfo.CF_IsSlabCallWidth12 = CustomCondition("IsSlabCallWidth12", New CustomPricingConditionParam(pmc, m_iPriceBookID))
                        winInfo.CFNotSet_IsSlabCallWidth12 = False
                    End If
                    bCondition = winInfo.CF_IsSlabCallWidth12
                End If
            End If
            If bCondition Then
                ' Example: an interior-only stained slab with IsSlabCallWidth14 true and no
                ' earlier stain charge ends with Stain Charges of 1292.
                value = 0
                value = 1292
                calculated_value = value
                value += pmc.GetPriceModValue("Stain Charges")
                pmc.SetPriceModValue("Stain Charges", value)
                AddPricingHistory("Stain Charges", value, windowIndex, -1, SubUnitTypes.NotSpecified, -1, "+", 71539, calculated_value, False)
            End If

            'Stain Charges - Stain Charges
            If (((winInfo.QV91_UnitType_FiberglassDoorManufacturerAnswer = "MasterGrain") AndAlso IsVisible(winInfo.Q91_UnitType_FiberglassDoorManufacturer))) Then
                ' MasterGrain doors overwrite Stain Charges with 0 using "=", discarding
                ' everything the additive rules above put there. This block must stay after those
                ' rules, or any later addition would be stacked on the zero.
                value = 0
                calculated_value = value
                pmc.SetPriceModValue("Stain Charges", value)
                AddPricingHistory("Stain Charges", value, windowIndex, -1, SubUnitTypes.NotSpecified, -1, "=", 77015, calculated_value, False)
            End If

            'Staining Kit(s) - Staining Kit(s)
            If (((winInfo.QV92_ColorFinish_StainingmodeAnswer = "Staining Kit") AndAlso IsVisible(winInfo.Q92_ColorFinish_Stainingmode))) Then
                ' Sets the single-kit price of 570. The quantity rules below multiply whatever is
                ' stored under "Staining Kit(s)" at that point, so this block has to run before
                ' them.
                value = 0
                value = 570
                calculated_value = value
                pmc.SetPriceModValue("Staining Kit(s)", value)
                AddPricingHistory("Staining Kit(s)", value, windowIndex, -1, SubUnitTypes.NotSpecified, -1, "=", 71540, calculated_value, False)
            End If

            'Staining Kit(s) - Staining Kit(s)
            If (((winInfo.QV93_ColorFinish_StainingKitQuantityAnswer = "2") AndAlso IsVisible(winInfo.Q93_ColorFinish_StainingKitQuantity))) Then
                ' Only one quantity answer can match, so at most one multiplier applies. Answers
                ' outside "2" to "6" leave the stored kit value unchanged.
                value = 0
                value = 2
                calculated_value = value
                ' Example: a kit price of 570 and quantity "2" gives 2 x 570 = 1140. The history
                ' records "x" with calculated_value 2 and value 1140.
                value *= pmc.GetPriceModValue("Staining Kit(s)")
                pmc.SetPriceModValue("Staining Kit(s)", value)
                AddPricingHistory("Staining Kit(s)", value, windowIndex, -1, SubUnitTypes.NotSpecified, -1, "x", 71541, calculated_value, False)
            End If

            'Staining Kit(s) - Staining Kit(s)
            If (((winInfo.QV93_ColorFinish_StainingKitQuantityAnswer = "3") AndAlso IsVisible(winInfo.Q93_ColorFinish_StainingKitQuantity))) Then
                value = 0
                value = 3
                calculated_value = value
                value *= pmc.GetPriceModValue("Staining Kit(s)")
                pmc.SetPriceModValue("Staining Kit(s)", value)
                AddPricingHistory("Staining Kit(s)", value, windowIndex, -1, SubUnitTypes.NotSpecified, -1, "x", 71542, calculated_value, False)
            End If

            'Staining Kit(s) - Staining Kit(s)
            If (((winInfo.QV93_ColorFinish_StainingKitQuantityAnswer = "4") AndAlso IsVisible(winInfo.Q93_ColorFinish_StainingKitQuantity))) Then
                value = 0
                value = 4
                calculated_value = value
                value *= pmc.GetPriceModValue("Staining Kit(s)")
                pmc.SetPriceModValue("Staining Kit(s)", value)
                AddPricingHistory("Staining Kit(s)", value, windowIndex, -1, SubUnitTypes.NotSpecified, -1, "x", 71543, calculated_value, False)
            End If

            'Staining Kit(s) - Staining Kit(s)
            If (((winInfo.QV93_ColorFinish_StainingKitQuantityAnswer = "5") AndAlso IsVisible(winInfo.Q93_ColorFinish_StainingKitQuantity))) Then
                value = 0
                value = 5
                calculated_value = value
                value *= pmc.GetPriceModValue("Staining Kit(s)")
                pmc.SetPriceModValue("Staining Kit(s)", value)
                AddPricingHistory("Staining Kit(s)", value, windowIndex, -1, SubUnitTypes.NotSpecified, -1, "x", 71544, calculated_value, False)
            End If

            'Staining Kit(s) - Staining Kit(s)
            If (((winInfo.QV93_ColorFinish_StainingKitQuantityAnswer = "6") AndAlso IsVisible(winInfo.Q93_ColorFinish_StainingKitQuantity))) Then
                value = 0
                value = 6
                calculated_value = value
                value *= pmc.GetPriceModValue("Staining Kit(s)")
                pmc.SetPriceModValue("Staining Kit(s)", value)
                AddPricingHistory("Staining Kit(s)", value, windowIndex, -1, SubUnitTypes.NotSpecified, -1, "x", 71545, calculated_value, False)
            End If
        Next

        'Common information for the following method calls.
        winInfo = lWinInfos(0)
        ' After the loop, winInfo, gaInfo and wsInfo still point at the last window, so they are
        ' reset to the first entries before the unit-wide call.
        gaInfo = lGaInfos(0)
        wsInfo = lWsInfos(0)

        ' R74838 gets window 0's data only, with no container or window index. It runs when the
        ' first window's base product type is one of the seven listed values.
        If winInfo.iBasePType = 36 OrElse winInfo.iBasePType = 31 OrElse winInfo.iBasePType = 28 OrElse winInfo.iBasePType = 35 OrElse winInfo.iBasePType = 39 OrElse winInfo.iBasePType = 37 OrElse winInfo.iBasePType = 38 Then GeneratePriceMods_PB8_R74838(wrapProps, wsInfo, winInfo, gaInfo)

        'ITERATE THROUGH WINDOWS
        For windowIndex As Integer = 0 To m_Common.Windows.Count - 1
            ' Second per-window pass, covering glass sub-unit rules, product-type helpers and
            ' hardware. The window-set lookup is repeated because wsInfo was reset to lWsInfos(0)
            ' above.
            pmc = m_lUnitPriceMods(windowIndex)
            winInfo = lWinInfos(windowIndex)
            gaInfo = lGaInfos(windowIndex)
            For wsPmIndex As Integer = 0 To m_lWindowsetPriceMods.Count - 1
                If (lWsInfos(wsPmIndex).windowSet.Windows.Contains(winInfo.oWindow)) Then
                    wsInfo = lWsInfos(wsPmIndex)
                    Exit For
                End If
            Next

            ' glassIndex reads both the Glass sub-unit list and lGlassInfos(windowIndex), so the
            ' latter needs at least as many entries. The grille test uses the window's gaInfo
            ' rather than anything per glass, so R70985 runs either for every glass sub-unit or
            ' for none, and never when iGAI is 0 or 10.
            For glassIndex As Integer = 0 To pmc.lSubUnits(SubUnitTypes.Glass).Count - 1
                glassPmc = pmc.lSubUnits(SubUnitTypes.Glass)(glassIndex)
                glassInfo = lGlassInfos(windowIndex)(glassIndex)
                If (Not (gaInfo.iGAI = 10)) AndAlso (gaInfo.iGAI <> 0) Then GeneratePriceMods_PB8_R70985(wrapProps, wsInfo, winInfo, gaInfo, pmc, windowIndex, glassPmc, glassInfo, glassIndex)
            Next

            'Free Light - No Light
            If ((Not (winInfo.QV108_DoorPanel_DoorGlassFamilyAnswer = "Unanswered")) AndAlso IsVisible(winInfo.Q108_DoorPanel_DoorGlassFamily) AndAlso (winInfo.QV108_DoorPanel_DoorGlassFamilyAnswer <> "No Glass") AndAlso IsVisible(winInfo.Q108_DoorPanel_DoorGlassFamily)) OrElse ((winInfo.QV109_SidelitePanel_SideliteGlassFamilyAnswer <> "No Glass") AndAlso IsVisible(winInfo.Q109_SidelitePanel_SideliteGlassFamily) AndAlso (Not (winInfo.QV109_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered")) AndAlso IsVisible(winInfo.Q109_SidelitePanel_SideliteGlassFamily)) Then GeneratePriceMods_PB8_R74751(wrapProps, wsInfo, winInfo, gaInfo, pmc, windowIndex)
            ' R74806 runs for every product type except 110, 83 and 1. Type 1 goes to R70988
            ' instead, and type 39 gets both R74806 and R70987.
            If winInfo.iPType <> 110 AndAlso winInfo.iPType <> 83 AndAlso winInfo.iPType <> 1 Then GeneratePriceMods_PB8_R74806(wrapProps, wsInfo, winInfo, gaInfo, pmc, windowIndex)
            If winInfo.iPType = 39 Then GeneratePriceMods_PB8_R70987(wrapProps, wsInfo, winInfo, gaInfo, pmc, windowIndex)
            If winInfo.iPType = 1 Then GeneratePriceMods_PB8_R70988(wrapProps, wsInfo, winInfo, gaInfo, pmc, windowIndex)
            For glassIndex As Integer = 0 To pmc.lSubUnits(SubUnitTypes.Glass).Count - 1
                glassPmc = pmc.lSubUnits(SubUnitTypes.Glass)(glassIndex)
                glassInfo = lGlassInfos(windowIndex)(glassIndex)
                ' Unlike the grille loop above, this test reads each glass sub-unit's own iPType,
                ' so R70989 can run for some glass entries and not others.
                If glassInfo.iPType = 1 Then GeneratePriceMods_PB8_R70989(wrapProps, wsInfo, winInfo, gaInfo, pmc, windowIndex, glassPmc, glassInfo, glassIndex)
            Next

            'Commercial Hardware - Lever Handle
            If (winInfo.QV39_UnitType_CommodityDoorAnswer = "Special Order") AndAlso IsVisible(winInfo.Q39_UnitType_CommodityDoor) Then GeneratePriceMods_PB8_R74432(wrapProps, wsInfo, winInfo, gaInfo, pmc, windowIndex)
        Next

        'Common information for the following method calls.
        winInfo = lWinInfos(0)
        ' Reset to window 0 again, because the Mastergrain frame rule that follows is unit-wide
        ' and reads only the first window's answer.
        gaInfo = lGaInfos(0)
        wsInfo = lWsInfos(0)

        'Mastergrain Frame - Mastergrain Frame
        If (winInfo.QV149_UnitType_MastergrainFrameAnswer = "Mastergrain Frame") AndAlso IsVisible(winInfo.Q149_UnitType_MastergrainFrame) Then GeneratePriceMods_PB8_R76983(wrapProps, wsInfo, winInfo, gaInfo)

        'ITERATE THROUGH WINDOWS
        For windowIndex As Integer = 0 To m_Common.Windows.Count - 1
            ' Third per-window pass: frame material helpers, the premium finish helper, the grille
            ' no-charge helper, then the hinge and security plate prices. "Steel" and "Fiberglass"
            ' are separate slab answers, so at most one frame helper runs per window.
            pmc = m_lUnitPriceMods(windowIndex)
            winInfo = lWinInfos(windowIndex)
            gaInfo = lGaInfos(windowIndex)
            For wsPmIndex As Integer = 0 To m_lWindowsetPriceMods.Count - 1
                If (lWsInfos(wsPmIndex).windowSet.Windows.Contains(winInfo.oWindow)) Then
                    wsInfo = lWsInfos(wsPmIndex)
                    Exit For
                End If
            Next

            'Steel Frame - Steel Frame
            If (winInfo.QV75_UnitType_SlabMaterialAnswer = "Steel") AndAlso IsVisible(winInfo.Q75_UnitType_SlabMaterial) Then GeneratePriceMods_PB8_R74143(wrapProps, wsInfo, winInfo, gaInfo, pmc, windowIndex)

            'Fiberglass Frame - Fiberglass Frame
            If (winInfo.QV75_UnitType_SlabMaterialAnswer = "Fiberglass") AndAlso IsVisible(winInfo.Q75_UnitType_SlabMaterial) Then GeneratePriceMods_PB8_R74166(wrapProps, wsInfo, winInfo, gaInfo, pmc, windowIndex)

            'Premium Finish Charge - No Charge
            If ((winInfo.QV66_ColorFinish_PaintAnswer = "Exterior") AndAlso IsVisible(winInfo.Q66_ColorFinish_Paint) AndAlso (winInfo.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color") AndAlso IsVisible(winInfo.Q69_ColorFinish_ExteriorPaintColor) AndAlso (winInfo.QV72_ColorFinish_ExteriorColorAnswer <> "White #141") AndAlso IsVisible(winInfo.Q72_ColorFinish_ExteriorColor)) OrElse
               ((winInfo.QV66_ColorFinish_PaintAnswer = "Exterior") AndAlso IsVisible(winInfo.Q66_ColorFinish_Paint) AndAlso (winInfo.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors") AndAlso IsVisible(winInfo.Q69_ColorFinish_ExteriorPaintColor) AndAlso (winInfo.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "No Paint") AndAlso IsVisible(winInfo.Q78_ColorFinish_ExteriorSlabStandardColor) AndAlso (winInfo.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "White #141") AndAlso IsVisible(winInfo.Q78_ColorFinish_ExteriorSlabStandardColor) AndAlso (winInfo.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "Unanswered") AndAlso IsVisible(winInfo.Q78_ColorFinish_ExteriorSlabStandardColor)) OrElse
               ((winInfo.QV66_ColorFinish_PaintAnswer = "Interior") AndAlso IsVisible(winInfo.Q66_ColorFinish_Paint) AndAlso (winInfo.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color") AndAlso IsVisible(winInfo.Q71_ColorFinish_InteriorPaintColor) AndAlso (winInfo.QV73_ColorFinish_InteriorColorAnswer <> "White #141") AndAlso IsVisible(winInfo.Q73_ColorFinish_InteriorColor)) OrElse
               ((winInfo.QV66_ColorFinish_PaintAnswer = "Interior") AndAlso IsVisible(winInfo.Q66_ColorFinish_Paint) AndAlso (winInfo.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors") AndAlso IsVisible(winInfo.Q71_ColorFinish_InteriorPaintColor) AndAlso (winInfo.QV76_ColorFinish_InteriorSlabColorAnswer <> "No Paint") AndAlso IsVisible(winInfo.Q76_ColorFinish_InteriorSlabColor) AndAlso (winInfo.QV76_ColorFinish_InteriorSlabColorAnswer <> "White #141") AndAlso IsVisible(winInfo.Q76_ColorFinish_InteriorSlabColor) AndAlso (winInfo.QV76_ColorFinish_InteriorSlabColorAnswer <> "Unanswered") AndAlso IsVisible(winInfo.Q76_ColorFinish_InteriorSlabColor)) OrElse
               ((winInfo.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") AndAlso IsVisible(winInfo.Q66_ColorFinish_Paint) AndAlso (winInfo.QV67_ColorFinish_PaintColorAnswer <> "White #141") AndAlso IsVisible(winInfo.Q67_ColorFinish_PaintColor)) OrElse
               ((winInfo.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)") AndAlso IsVisible(winInfo.Q66_ColorFinish_Paint) AndAlso (winInfo.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color") AndAlso IsVisible(winInfo.Q69_ColorFinish_ExteriorPaintColor) AndAlso (winInfo.QV72_ColorFinish_ExteriorColorAnswer <> "White #141") AndAlso IsVisible(winInfo.Q72_ColorFinish_ExteriorColor)) OrElse
               ((winInfo.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)") AndAlso IsVisible(winInfo.Q66_ColorFinish_Paint) AndAlso (winInfo.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors") AndAlso IsVisible(winInfo.Q69_ColorFinish_ExteriorPaintColor) AndAlso (winInfo.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "No Paint") AndAlso IsVisible(winInfo.Q78_ColorFinish_ExteriorSlabStandardColor) AndAlso (winInfo.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "White #141") AndAlso IsVisible(winInfo.Q78_ColorFinish_ExteriorSlabStandardColor) AndAlso (winInfo.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "Unanswered") AndAlso IsVisible(winInfo.Q78_ColorFinish_ExteriorSlabStandardColor)) OrElse
               ((winInfo.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)") AndAlso IsVisible(winInfo.Q66_ColorFinish_Paint) AndAlso (winInfo.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color") AndAlso IsVisible(winInfo.Q71_ColorFinish_InteriorPaintColor) AndAlso (winInfo.QV73_ColorFinish_InteriorColorAnswer <> "White #141") AndAlso IsVisible(winInfo.Q73_ColorFinish_InteriorColor)) OrElse
               ((winInfo.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)") AndAlso IsVisible(winInfo.Q66_ColorFinish_Paint) AndAlso (winInfo.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors") AndAlso IsVisible(winInfo.Q71_ColorFinish_InteriorPaintColor) AndAlso (winInfo.QV76_ColorFinish_InteriorSlabColorAnswer <> "No Paint") AndAlso IsVisible(winInfo.Q76_ColorFinish_InteriorSlabColor) AndAlso (winInfo.QV76_ColorFinish_InteriorSlabColorAnswer <> "White #141") AndAlso IsVisible(winInfo.Q76_ColorFinish_InteriorSlabColor) AndAlso (winInfo.QV76_ColorFinish_InteriorSlabColorAnswer <> "Unanswered") AndAlso IsVisible(winInfo.Q76_ColorFinish_InteriorSlabColor)) Then GeneratePriceMods_PB8_R71963(wrapProps, wsInfo, winInfo, gaInfo, pmc, windowIndex)

            'No Charge - No Charge
            If ((Not (winInfo.iPType = 1)) AndAlso (gaInfo.iGAI = 0)) OrElse ((Not (winInfo.iPType = 1)) AndAlso (winInfo.iGPI = 1) AndAlso (winInfo.QV150_GPQA_GrilleDivisionTypeAnswer = "Typical") AndAlso IsVisible(winInfo.Q150_GPQA_GrilleDivisionType)) Then GeneratePriceMods_PB8_R71944(wrapProps, wsInfo, winInfo, gaInfo, pmc, windowIndex)

            'Hinge Price - Hinge Price
            If (((winInfo.QV39_UnitType_CommodityDoorAnswer = "Promo Plus") AndAlso IsVisible(winInfo.Q39_UnitType_CommodityDoor)) AndAlso (Not (String.IsNullOrEmpty(winInfo.QV38_Hardware_HingeTypeAnswer))) AndAlso (winInfo.QV38_Hardware_HingeTypeAnswer.IndexOf("Ball-Bearing", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso IsVisible(winInfo.Q38_Hardware_HingeType)) Then
                ' Promo Plus commodity doors whose visible hinge answer contains "Ball-Bearing",
                ' in any letter case, get a hinge price of zero. IsNullOrEmpty must come before
                ' IndexOf: AndAlso stops there, and a Nothing answer would otherwise throw
                ' NullReferenceException.
                value = 0
                calculated_value = value
                pmc.SetPriceModValue("Hinge Price", value)
                AddPricingHistory("Hinge Price", value, windowIndex, -1, SubUnitTypes.NotSpecified, -1, "=", 74593, calculated_value, False)
            End If

            'Security Plate Price - Security Plate Price
            If True Then
                ' "If True" makes this rule unconditional. On every run, each window's Security
                ' Plate Price is set to 0 with an "=" history entry, replacing any earlier value
                ' under that name.
                value = 0
                calculated_value = value
                pmc.SetPriceModValue("Security Plate Price", value)
                AddPricingHistory("Security Plate Price", value, windowIndex, -1, SubUnitTypes.NotSpecified, -1, "=", 74594, calculated_value, False)
            End If
        Next

    End Sub


End Class
