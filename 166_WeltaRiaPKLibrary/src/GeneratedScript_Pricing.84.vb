' Computes the per-unit price modifiers for price book 7, then a few order-wide paint modifiers.
' For each window index, it pairs the unit's price-mod container with its window info and
' grille-application info, and finds the window set that holds the window. Series IDs, question
' answers with their visibility, and cached custom conditions decide which rule helpers run and
' which modifiers are set. 'Paint - Grill' and 'Custom Grill Price' are built in steps: an '='
' step seeds a count, later 'x' steps multiply the stored value, and each step is logged through
' AddPricingHistory. After the loop, color-match and color-reproduction totals go into the common
' container.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Price Mod Helper Functions"

#Region "Grilles Price Mods"

#Region "Paint Price Mods"

#Region "Paint - Grill Price Mods"

#Region "PriceBook 7 Unique Grilles Price Mods"
    ''' <summary>
    ''' Runs once over every window index. lWinInfos, lGaInfos and m_lUnitPriceMods must each hold
    ''' an entry for every index of m_Common.Windows. lWsInfos needs at least
    ''' m_lWindowsetPriceMods.Count entries, and the code after the loop also reads index 0 of every
    ''' array. Results are written into the price-mod containers and the pricing history, not
    ''' returned.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB7_S2(ByVal lWsInfos() As WindowSetInfo_PB7, ByVal lWinInfos() As WindowInfo_PB7, ByVal lGaInfos() As GrilleAppInfo_PB7)
        ' f accumulates each modifier value. iCount records the operand of the current step for
        ' the history: for '=' steps it equals the value, and for 'x' steps it holds the factor,
        ' not the product.
        Dim f, iCount As Single
        Dim curGa As GrilleAppInfo_PB7
        ' These are the lookup parameters for DataAccess.LookupPricingAttr. Each lookup below sets
        ' all three before the call.
        Dim sParamId, sParamAnswer, sModName As String
        sParamId = String.Empty
        sParamAnswer = String.Empty
        sModName = String.Empty

        Dim bResult As Boolean
        Dim curModCont As PriceModContainer
        Dim curWin As WindowInfo_PB7
        ' Starts as Nothing because the set search can find no match. In that case curWinSet keeps
        ' whatever an earlier iteration found, or Nothing on the first window.
        Dim curWinSet As WindowSetInfo_PB7 = Nothing

        ' Zero as the start index means the loop covers every window in m_Common.Windows.
        Dim lStartingIndex As Integer = 0
        Dim k, x As Integer
        ' Both variables iterate the same oGlassList. curGlass feeds the lite count for painted
        ' grilles, and curSash feeds the rectangle lite count for custom grilles.
        Dim curGlass As Glass
        Dim curSash As Glass
        For k = lStartingIndex To m_Common.Windows.Count - 1
            ' Index k ties the container, window info and grille-application info to the same
            ' unit. Every modifier and history entry in this iteration uses this k.
            curModCont = m_lUnitPriceMods(k)
            curWin = lWinInfos(k)
            curGa = lGaInfos(k)

            For x = 0 To m_lWindowsetPriceMods.Count - 1
                ' The first set whose Windows list contains this window is taken, and Exit For
                ' stops the search at that match.
                If lWsInfos(x).windowSet.Windows.Contains(curWin.oWindow) Then
                    curWinSet = lWsInfos(x)
                    Exit For
                End If
            Next

            '#Region "1 - Door - Gliding Patio Door - HGP"
            bResult = (curWin.iSeriesID = 1)
            If bResult Then
                ' Each helper call receives the set, window, grille info, container and index for
                ' the current unit. Several of the following blocks can fire for the same window,
                ' because each test is independent.
                GeneratePriceMods_PB7_R62917(curWinSet, curWin, curGa, curModCont, k)
            End If

            '#Region "18 - Door - French Patio Door"
            bResult = (curWin.iSeriesID = 18)
            If bResult Then
                GeneratePriceMods_PB7_R62918(curWinSet, curWin, curGa, curModCont, k)
            End If

            '#Region "5 - Window - Double Hung - HDH, 6 - Window - Single Hung - HSH, 2 - Window - Casement - HC, 4 - Window - Picture - HDC, 19 - Window - Slider, 21 - Window - FS Picture, 22 - Window - FS Slider, 23 - Window - Oriel, 24 - Window - Bell"
            bResult = (curWin.iSeriesID = 5) OrElse (curWin.iSeriesID = 6) OrElse (curWin.iSeriesID = 2) OrElse (curWin.iSeriesID = 4) OrElse (curWin.iSeriesID = 19) OrElse (curWin.iSeriesID = 21) OrElse (curWin.iSeriesID = 22) OrElse (curWin.iSeriesID = 23) OrElse (curWin.iSeriesID = 24)
            ' The window series listed in the region label share one helper. Door series 1 and 18
            ' have their own calls above.
            If bResult Then
                GeneratePriceMods_PB7_R62915(curWinSet, curWin, curGa, curModCont, k)
            End If

            '#Region "Class - Grille Application"
            bResult = (curGa.iGAI <> 0)
            ' The typical-pattern condition is evaluated only when a grille application is
            ' present, meaning iGAI is not zero.
            If bResult Then
                ' CustomCondition results are cached on the window object. The CFNotSet flag marks
                ' the cache as empty; once it is cleared, every later check in this loop reuses
                ' the stored CF value, so the condition runs at most once per window object.
                If curWin.CFNotSet_IsTypicalGrillePattern Then
                    curWin.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(curModCont, m_iPriceBookID))
                    ' Clearing the flag after storing the result is what makes the cache hold. If
                    ' the flag stayed True, every check would call CustomCondition again.
                    curWin.CFNotSet_IsTypicalGrillePattern = False
                End If
                bResult = curWin.CF_IsTypicalGrillePattern
            End If
            ' With iGAI 0, bResult is already False and these AndAlso steps keep it False.
            ' Otherwise they exclude applications 6, 7 and 8, which the SDL and contoured sections
            ' further down price.
            bResult = bResult AndAlso (curGa.iGAI <> 7)
            bResult = bResult AndAlso (curGa.iGAI <> 8)
            bResult = bResult AndAlso (curGa.iGAI <> 6)
            If bResult Then
                GeneratePriceMods_PB7_R62975(curWinSet, curWin, curGa, curModCont, k)
            End If

            ' Any of four branding answers qualifies directly. A 'Standard' answer qualifies only
            ' when one of three client conditions holds. Each fallback runs only while bResult is
            ' still False, so no condition after the first match is evaluated.
            bResult = (curWin.QV35_UnitType_ProductBrandingAnswer = "Nuance")
            If bResult = False Then
                bResult = (curWin.QV35_UnitType_ProductBrandingAnswer = "Omega")
            End If
            If bResult = False Then
                bResult = (curWin.QV35_UnitType_ProductBrandingAnswer = "Classic")
            End If
            If bResult = False Then
                bResult = (curWin.QV35_UnitType_ProductBrandingAnswer = "Oreana")
            End If
            If bResult = False Then
                ' The first two 'Standard' fallbacks exclude series 1, 18, 4 and 22. The third
                ' fallback applies to 'Standard' units of every series.
                bResult = (curWin.iSeriesID <> 1) AndAlso (curWin.iSeriesID <> 18) AndAlso (curWin.iSeriesID <> 4) AndAlso (curWin.iSeriesID <> 22) AndAlso (curWin.QV35_UnitType_ProductBrandingAnswer = "Standard")
                If bResult Then
                    If curWin.CFNotSet_IsClientIDR1478 Then
                        curWin.CF_IsClientIDR1478 = CustomCondition("IsClientIDR1478", New CustomPricingConditionParam(curModCont, m_iPriceBookID))
                        curWin.CFNotSet_IsClientIDR1478 = False
                    End If
                    bResult = curWin.CF_IsClientIDR1478
                End If
            End If
            If bResult = False Then
                bResult = (curWin.iSeriesID <> 1) AndAlso (curWin.iSeriesID <> 18) AndAlso (curWin.iSeriesID <> 4) AndAlso (curWin.iSeriesID <> 22) AndAlso (curWin.QV35_UnitType_ProductBrandingAnswer = "Standard")
                If bResult Then
                    If curWin.CFNotSet_IsClientIDR1618 Then
                        curWin.CF_IsClientIDR1618 = CustomCondition("IsClientIDR1618", New CustomPricingConditionParam(curModCont, m_iPriceBookID))
                        curWin.CFNotSet_IsClientIDR1618 = False
                    End If
                    bResult = curWin.CF_IsClientIDR1618
                End If
            End If
            If bResult = False Then
                bResult = (curWin.QV35_UnitType_ProductBrandingAnswer = "Standard")
                If bResult Then
                    If curWin.CFNotSet_IsClientGroupLOWES Then
                        curWin.CF_IsClientGroupLOWES = CustomCondition("IsClientGroupLOWES", New CustomPricingConditionParam(curModCont, m_iPriceBookID))
                        curWin.CFNotSet_IsClientGroupLOWES = False
                    End If
                    bResult = curWin.CF_IsClientGroupLOWES
                End If
            End If
            If bResult Then
                GeneratePriceMods_PB7_R62919(curWinSet, curWin, curGa, curModCont, k)
            End If

            ' In this client-group chain, the first true condition stops the chain and triggers
            ' the helper. Conditions after it are not evaluated, and their caches stay unset for
            ' this window.
            If curWin.CFNotSet_IsClientGroupCASTLE Then
                curWin.CF_IsClientGroupCASTLE = CustomCondition("IsClientGroupCASTLE", New CustomPricingConditionParam(curModCont, m_iPriceBookID))
                curWin.CFNotSet_IsClientGroupCASTLE = False
            End If
            bResult = curWin.CF_IsClientGroupCASTLE
            If bResult = False Then
                If curWin.CFNotSet_IsClientGroupTIMBR Then
                    curWin.CF_IsClientGroupTIMBR = CustomCondition("IsClientGroupTIMBR", New CustomPricingConditionParam(curModCont, m_iPriceBookID))
                    curWin.CFNotSet_IsClientGroupTIMBR = False
                End If
                bResult = curWin.CF_IsClientGroupTIMBR
            End If
            If bResult = False Then
                If curWin.CFNotSet_IsClientGroupBMR Then
                    curWin.CF_IsClientGroupBMR = CustomCondition("IsClientGroupBMR", New CustomPricingConditionParam(curModCont, m_iPriceBookID))
                    curWin.CFNotSet_IsClientGroupBMR = False
                End If
                bResult = curWin.CF_IsClientGroupBMR
            End If
            If bResult = False Then
                If curWin.CFNotSet_IsClientGroupILDCO Then
                    ' The key string passed to CustomCondition contains a hyphen that the cache
                    ' field name lacks. Renaming the field must leave the key unchanged.
                    curWin.CF_IsClientGroupILDCO = CustomCondition("IsClientGroupILDC-O", New CustomPricingConditionParam(curModCont, m_iPriceBookID))
                    curWin.CFNotSet_IsClientGroupILDCO = False
                End If
                bResult = curWin.CF_IsClientGroupILDCO
            End If
            If bResult = False Then
                If curWin.CFNotSet_isClientIDR5080 Then
                    curWin.CF_isClientIDR5080 = CustomCondition("isClientIDR5080", New CustomPricingConditionParam(curModCont, m_iPriceBookID))
                    curWin.CFNotSet_isClientIDR5080 = False
                End If
                bResult = curWin.CF_isClientIDR5080
            End If
            If bResult Then
                GeneratePriceMods_PB7_R79472(curWinSet, curWin, curGa, curModCont, k)
            End If

            ' This is a second, independent client-group chain with its own helper. It starts
            ' fresh and does not reuse bResult from the chain above.
            If curWin.CFNotSet_IsClientGroupRONA Then
                curWin.CF_IsClientGroupRONA = CustomCondition("IsClientGroupRONA", New CustomPricingConditionParam(curModCont, m_iPriceBookID))
                curWin.CFNotSet_IsClientGroupRONA = False
            End If
            bResult = curWin.CF_IsClientGroupRONA
            If bResult = False Then
                If curWin.CFNotSet_IsClientGroupCOUPA Then
                    curWin.CF_IsClientGroupCOUPA = CustomCondition("IsClientGroupCOUPA", New CustomPricingConditionParam(curModCont, m_iPriceBookID))
                    curWin.CFNotSet_IsClientGroupCOUPA = False
                End If
                bResult = curWin.CF_IsClientGroupCOUPA
            End If
            If bResult = False Then
                ' This condition shares its cache field with the 'Standard' branding fallback
                ' above. Whichever check runs first evaluates it, and the other reuses the stored
                ' value.
                If curWin.CFNotSet_IsClientGroupLOWES Then
                    curWin.CF_IsClientGroupLOWES = CustomCondition("IsClientGroupLOWES", New CustomPricingConditionParam(curModCont, m_iPriceBookID))
                    curWin.CFNotSet_IsClientGroupLOWES = False
                End If
                bResult = curWin.CF_IsClientGroupLOWES
            End If
            If bResult = False Then
                If curWin.CFNotSet_IsClientGroupRONAI Then
                    curWin.CF_IsClientGroupRONAI = CustomCondition("IsClientGroupRONA-I", New CustomPricingConditionParam(curModCont, m_iPriceBookID))
                    curWin.CFNotSet_IsClientGroupRONAI = False
                End If
                bResult = curWin.CF_IsClientGroupRONAI
            End If
            If bResult Then
                GeneratePriceMods_PB7_R86293(curWinSet, curWin, curGa, curModCont, k)
            End If

            '#Region "19 - Window - Slider"
            bResult = (curWin.iSeriesID = 19) AndAlso (curWin.QV35_UnitType_ProductBrandingAnswer = "Nuance")
            ' This block checks the slider series and its branding answer only; it does not check
            ' whether the branding question is visible.
            If bResult Then
                GeneratePriceMods_PB7_R89682(curWinSet, curWin, curGa, curModCont, k)
            End If

            '#Region "19 - Window - Slider, 24 - Window - Bell"
            bResult = (curWin.iSeriesID = 19) AndAlso (curWin.QV35_UnitType_ProductBrandingAnswer = "Nuance") AndAlso (IsVisible(curWin.Q35_UnitType_ProductBranding) = True)
            If bResult = False Then
                ' Series 24 gets the same branding test as series 19, and both also require the
                ' branding question to be visible.
                bResult = (curWin.iSeriesID = 24) AndAlso (curWin.QV35_UnitType_ProductBrandingAnswer = "Nuance") AndAlso (IsVisible(curWin.Q35_UnitType_ProductBranding) = True)
            End If
            If bResult Then
                GeneratePriceMods_PB7_R81836(curWinSet, curWin, curGa, curModCont, k)
            End If

            ' Every series except doors 1 and 18 goes through this helper. The next block handles
            ' exactly those two series.
            bResult = (curWin.iSeriesID <> 1) AndAlso (curWin.iSeriesID <> 18)
            If bResult Then
                GeneratePriceMods_PB7_R62987(curWinSet, curWin, curGa, curModCont, k)
            End If

            '#Region "1 - Door - Gliding Patio Door - HGP, 18 - Door - French Patio Door"
            bResult = (curWin.iSeriesID = 18) OrElse (curWin.iSeriesID = 1)
            If bResult Then
                GeneratePriceMods_PB7_R65112(curWinSet, curWin, curGa, curModCont, k)
            End If

            ' Any of four paint answers on a visible question triggers the paint helper. A hidden
            ' question or any other answer skips it.
            bResult = (curWin.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)") AndAlso (IsVisible(curWin.Q48_ColorFinish_Paint) = True)
            If bResult = False Then
                bResult = (curWin.QV48_ColorFinish_PaintAnswer = "Interior") AndAlso (IsVisible(curWin.Q48_ColorFinish_Paint) = True)
            End If
            If bResult = False Then
                bResult = (curWin.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") AndAlso (IsVisible(curWin.Q48_ColorFinish_Paint) = True)
            End If

            If bResult = False Then
                bResult = (curWin.QV48_ColorFinish_PaintAnswer = "Exterior") AndAlso (IsVisible(curWin.Q48_ColorFinish_Paint) = True)

            End If
            If bResult Then

                GeneratePriceMods_PB7_R62988(curWinSet, curWin, curGa, curModCont, k)
            End If

            '#Region "PriceBook 7 - Paint Grill SetControls"
            bResult = (curGa.QV56_ga_PaintGrillesAnswer = "Yes") AndAlso (IsVisible(curGa.Q56_ga_PaintGrilles) = True)
            ' Seeds 'Paint - Grill' with the total lite count over all glass in the unit, using
            ' '=' to replace any earlier value. For example, glass entries with 6 and 4 lites give
            ' 10.
            If bResult Then
                f = 0F
                For Each curGlass In curWin.oGlassList
                    f += GetNumberOfLites(curWin.oWindow, curGlass)
                Next curGlass
                iCount = f

                curModCont.SetPriceModValue("Paint - Grill", f)
                ' A history entry takes the modifier name, the new value, the unit index, an
                ' operator ('=' sets, 'x' multiplies), a numeric identifier and the operand.
                AddPricingHistory("Paint - Grill", f, k, -1, -1, -1, "=", 63891, iCount, False)
            End If

            '#Region "Painted Exterior Side Only, Painted Interior Side Only"
            bResult = (curGa.QV57_ga_PaintedgrillconfigurationAnswer = "Painted Exterior Side Only") AndAlso (IsVisible(curGa.Q57_ga_Paintedgrillconfiguration) = True)
            ' Single-side painting applies factor 27. Painting both sides also applies 27, but
            ' only for applications other than 6 and 7; those two take factor 54 below.
            If bResult = False Then
                bResult = (curGa.QV57_ga_PaintedgrillconfigurationAnswer = "Painted Interior Side Only") AndAlso (IsVisible(curGa.Q57_ga_Paintedgrillconfiguration) = True)
            End If
            If bResult = False Then
                bResult = (curGa.QV57_ga_PaintedgrillconfigurationAnswer = "Painted Interior and Exterior") AndAlso (IsVisible(curGa.Q57_ga_Paintedgrillconfiguration) = True)
                bResult = bResult AndAlso (curGa.iGAI <> 6)
                bResult = bResult AndAlso (curGa.iGAI <> 7)
            End If
            If bResult Then
                f = 0F
                ' Worked example: 10 lites painted on the exterior only give 10 × 27 = 270.
                f = f + 27.0F
                iCount = f

                ' Multiplies the stored container value, not f alone. This step therefore depends
                ' on the seed step above having run earlier for this unit.
                f = f * curModCont.GetPriceModValue("Paint - Grill")
                curModCont.SetPriceModValue("Paint - Grill", f)
                AddPricingHistory("Paint - Grill", f, k, -1, -1, -1, "x", 63892, iCount, False)
            End If

            '#Region "Painted Interior and Exterior"
            bResult = (curGa.QV57_ga_PaintedgrillconfigurationAnswer = "Painted Interior and Exterior") AndAlso (IsVisible(curGa.Q57_ga_Paintedgrillconfiguration) = True)
            ' Painting both sides with application 6 or 7 uses factor 54; the two branches differ
            ' only in the iGAI value. For example, 10 lites give 540.
            bResult = bResult AndAlso (curGa.iGAI = 6)
            If bResult = False Then
                bResult = (curGa.QV57_ga_PaintedgrillconfigurationAnswer = "Painted Interior and Exterior") AndAlso (IsVisible(curGa.Q57_ga_Paintedgrillconfiguration) = True)
                bResult = bResult AndAlso (curGa.iGAI = 7)
            End If
            If bResult Then
                f = 0F
                f = f + 54.0F
                iCount = f

                f = f * curModCont.GetPriceModValue("Paint - Grill")
                curModCont.SetPriceModValue("Paint - Grill", f)
                AddPricingHistory("Paint - Grill", f, k, -1, -1, -1, "x", 63893, iCount, False)
            End If

            '#Region "Painted Exterior And Interior Different Colors"
            bResult = (curGa.QV57_ga_PaintedgrillconfigurationAnswer = "Painted Exterior And Interior Different Colors") AndAlso (IsVisible(curGa.Q57_ga_Paintedgrillconfiguration) = True)
            ' Together, the three branches accept any iGAI value (6, 7, or neither). A visible
            ' 'Different Colors' answer therefore always applies factor 66, so 10 lites give 660.
            bResult = bResult AndAlso (curGa.iGAI = 6)
            If bResult = False Then
                bResult = (curGa.QV57_ga_PaintedgrillconfigurationAnswer = "Painted Exterior And Interior Different Colors") AndAlso (IsVisible(curGa.Q57_ga_Paintedgrillconfiguration) = True)
                bResult = bResult AndAlso (curGa.iGAI = 7)
            End If
            If bResult = False Then
                bResult = (curGa.QV57_ga_PaintedgrillconfigurationAnswer = "Painted Exterior And Interior Different Colors") AndAlso (IsVisible(curGa.Q57_ga_Paintedgrillconfiguration) = True)
                bResult = bResult AndAlso (curGa.iGAI <> 7)
                bResult = bResult AndAlso (curGa.iGAI <> 6)
            End If
            If bResult Then
                f = 0F
                f = f + 66.0F
                iCount = f

                f = f * curModCont.GetPriceModValue("Paint - Grill")
                curModCont.SetPriceModValue("Paint - Grill", f)
                AddPricingHistory("Paint - Grill", f, k, -1, -1, -1, "x", 63894, iCount, False)
            End If

            '#Region "<<Paint - Grill >>"
            bResult = (curGa.QV56_ga_PaintGrillesAnswer = "Yes") AndAlso (IsVisible(curGa.Q56_ga_PaintGrilles) = True)
            ' Doubles 'Paint - Grill' when the relevant color answer starts with 'ST', ignoring
            ' case. Exterior-only checks the exterior color, interior-only the interior color,
            ' both sides the shared color, and different colors checks either side. Every path
            ' also requires painting to be 'Yes' on visible questions.
            If bResult Then
                bResult = (curGa.QV57_ga_PaintedgrillconfigurationAnswer = "Painted Exterior Side Only") AndAlso (IsVisible(curGa.Q57_ga_Paintedgrillconfiguration) = True)
            End If
            If bResult Then
                ' IsNullOrEmpty guards StartsWith, so an empty or missing color answer fails the
                ' test instead of throwing.
                bResult = (String.IsNullOrEmpty(curGa.QV58_ga_ExteriorPaintColorAnswer) = False) AndAlso (curGa.QV58_ga_ExteriorPaintColorAnswer.StartsWith("ST", StringComparison.InvariantCultureIgnoreCase) = True) AndAlso (IsVisible(curGa.Q58_ga_ExteriorPaintColor) = True)
            End If
            If bResult = False Then
                bResult = (curGa.QV56_ga_PaintGrillesAnswer = "Yes") AndAlso (IsVisible(curGa.Q56_ga_PaintGrilles) = True)
                If bResult Then
                    bResult = (curGa.QV57_ga_PaintedgrillconfigurationAnswer = "Painted Interior Side Only") AndAlso (IsVisible(curGa.Q57_ga_Paintedgrillconfiguration) = True)
                End If
                If bResult Then
                    bResult = (String.IsNullOrEmpty(curGa.QV59_ga_InteriorPaintColorAnswer) = False) AndAlso (curGa.QV59_ga_InteriorPaintColorAnswer.StartsWith("ST", StringComparison.InvariantCultureIgnoreCase) = True) AndAlso (IsVisible(curGa.Q59_ga_InteriorPaintColor) = True)
                End If
            End If
            If bResult = False Then
                bResult = (curGa.QV56_ga_PaintGrillesAnswer = "Yes") AndAlso (IsVisible(curGa.Q56_ga_PaintGrilles) = True)
                If bResult Then
                    bResult = (curGa.QV57_ga_PaintedgrillconfigurationAnswer = "Painted Interior and Exterior") AndAlso (IsVisible(curGa.Q57_ga_Paintedgrillconfiguration) = True)
                End If
                If bResult Then
                    bResult = (String.IsNullOrEmpty(curGa.QV60_ga_PaintedColorAnswer) = False) AndAlso (curGa.QV60_ga_PaintedColorAnswer.StartsWith("ST", StringComparison.InvariantCultureIgnoreCase) = True) AndAlso (IsVisible(curGa.Q60_ga_PaintedColor) = True)
                End If
            End If
            If bResult = False Then
                bResult = (curGa.QV56_ga_PaintGrillesAnswer = "Yes") AndAlso (IsVisible(curGa.Q56_ga_PaintGrilles) = True)
                If bResult Then
                    bResult = (curGa.QV57_ga_PaintedgrillconfigurationAnswer = "Painted Exterior And Interior Different Colors") AndAlso (IsVisible(curGa.Q57_ga_Paintedgrillconfiguration) = True)
                End If
                If bResult Then
                    bResult = (String.IsNullOrEmpty(curGa.QV59_ga_InteriorPaintColorAnswer) = False) AndAlso (curGa.QV59_ga_InteriorPaintColorAnswer.StartsWith("ST", StringComparison.InvariantCultureIgnoreCase) = True) AndAlso (IsVisible(curGa.Q59_ga_InteriorPaintColor) = True)
                End If
            End If
            If bResult = False Then
                bResult = (curGa.QV56_ga_PaintGrillesAnswer = "Yes") AndAlso (IsVisible(curGa.Q56_ga_PaintGrilles) = True)
                If bResult Then
                    bResult = (curGa.QV57_ga_PaintedgrillconfigurationAnswer = "Painted Exterior And Interior Different Colors") AndAlso (IsVisible(curGa.Q57_ga_Paintedgrillconfiguration) = True)
                End If
                If bResult Then
                    bResult = (String.IsNullOrEmpty(curGa.QV58_ga_ExteriorPaintColorAnswer) = False) AndAlso (curGa.QV58_ga_ExteriorPaintColorAnswer.StartsWith("ST", StringComparison.InvariantCultureIgnoreCase) = True) AndAlso (IsVisible(curGa.Q58_ga_ExteriorPaintColor) = True)
                End If
            End If
            If bResult Then
                f = 0F
                ' Worked example: the 270 from the exterior-only case becomes 540.
                f = f + 2.0F
                iCount = f

                f = f * curModCont.GetPriceModValue("Paint - Grill")
                curModCont.SetPriceModValue("Paint - Grill", f)
                AddPricingHistory("Paint - Grill", f, k, -1, -1, -1, "x", 76947, iCount, False)
            End If

            '#Region "Two-Panel French Patio Door"
            bResult = (curWin.iPType = ProductTypes.FRCH_DOOR_2PNL)
            ' French doors multiply by their panel count of 2, 3 or 4. iPType holds a single
            ' value, so at most one of these three blocks fires. For example, 540 on a three-panel
            ' door becomes 1620.
            If bResult Then
                f = 0F
                f = f + 2.0F
                iCount = f

                f = f * curModCont.GetPriceModValue("Paint - Grill")
                curModCont.SetPriceModValue("Paint - Grill", f)
                AddPricingHistory("Paint - Grill", f, k, -1, -1, -1, "x", 63895, iCount, False)
            End If

            '#Region "Three-Panel French Patio Door"
            bResult = (curWin.iPType = ProductTypes.FRCH_DOOR_3PNL)
            If bResult Then
                f = 0F
                f = f + 3.0F
                iCount = f

                f = f * curModCont.GetPriceModValue("Paint - Grill")
                curModCont.SetPriceModValue("Paint - Grill", f)
                AddPricingHistory("Paint - Grill", f, k, -1, -1, -1, "x", 63896, iCount, False)
            End If

            '#Region "Four-Panel French Patio Door"
            bResult = (curWin.iPType = ProductTypes.FRCH_DOOR_4PNL)
            If bResult Then
                f = 0F
                f = f + 4.0F
                iCount = f

                f = f * curModCont.GetPriceModValue("Paint - Grill")
                curModCont.SetPriceModValue("Paint - Grill", f)
                AddPricingHistory("Paint - Grill", f, k, -1, -1, -1, "x", 64858, iCount, False)
            End If

            '#Region "19 - Window - Slider, 24 - Window - Bell"
            bResult = (curWin.iSeriesID = 19) AndAlso (curWin.QV12_Frame_BrickmouldorNailFinAnswer <> "None") AndAlso (IsVisible(curWin.Q12_Frame_BrickmouldorNailFin) = True)
            If bResult Then
                bResult = (curWin.QV12_Frame_BrickmouldorNailFinAnswer <> "Unanswered") AndAlso (IsVisible(curWin.Q12_Frame_BrickmouldorNailFin) = True)
            End If
            If bResult Then
                bResult = (curWin.QV12_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only") AndAlso (IsVisible(curWin.Q12_Frame_BrickmouldorNailFin) = True)
            End If
            If bResult Then
                bResult = (curWin.QV7_BaseColor_ExteriorAluminumBaseColorAnswer <> "Unanswered") AndAlso (IsVisible(curWin.Q7_BaseColor_ExteriorAluminumBaseColor) = True)
            End If
            If bResult Then
                bResult = (curWin.QV7_BaseColor_ExteriorAluminumBaseColorAnswer <> "White #141") AndAlso (IsVisible(curWin.Q7_BaseColor_ExteriorAluminumBaseColor) = True)
            End If
            If bResult Then
                bResult = (curWin.QV7_BaseColor_ExteriorAluminumBaseColorAnswer <> "White #137 (Cream)") AndAlso (IsVisible(curWin.Q7_BaseColor_ExteriorAluminumBaseColor) = True)
            End If
            If bResult Then
                bResult = (curWin.QV7_BaseColor_ExteriorAluminumBaseColorAnswer <> "White (K-1285)") AndAlso (IsVisible(curWin.Q7_BaseColor_ExteriorAluminumBaseColor) = True)
            End If
            If bResult = False Then
                bResult = (curWin.iSeriesID = 24) AndAlso (curWin.QV12_Frame_BrickmouldorNailFinAnswer <> "None") AndAlso (IsVisible(curWin.Q12_Frame_BrickmouldorNailFin) = True)
                If bResult Then
                    bResult = (curWin.QV12_Frame_BrickmouldorNailFinAnswer <> "Unanswered") AndAlso (IsVisible(curWin.Q12_Frame_BrickmouldorNailFin) = True)
                End If
                If bResult Then
                    bResult = (curWin.QV12_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only") AndAlso (IsVisible(curWin.Q12_Frame_BrickmouldorNailFin) = True)
                End If
                If bResult Then
                    bResult = (curWin.QV7_BaseColor_ExteriorAluminumBaseColorAnswer <> "Unanswered") AndAlso (IsVisible(curWin.Q7_BaseColor_ExteriorAluminumBaseColor) = True)
                End If
                If bResult Then
                    bResult = (curWin.QV7_BaseColor_ExteriorAluminumBaseColorAnswer <> "White #141") AndAlso (IsVisible(curWin.Q7_BaseColor_ExteriorAluminumBaseColor) = True)
                End If
                If bResult Then
                    bResult = (curWin.QV7_BaseColor_ExteriorAluminumBaseColorAnswer <> "White #137 (Cream)") AndAlso (IsVisible(curWin.Q7_BaseColor_ExteriorAluminumBaseColor) = True)
                End If
                If bResult Then
                    bResult = (curWin.QV7_BaseColor_ExteriorAluminumBaseColorAnswer <> "White (K-1285)") AndAlso (IsVisible(curWin.Q7_BaseColor_ExteriorAluminumBaseColor) = True)
                End If
            End If
            If bResult Then
                GeneratePriceMods_PB7_R72656(curWinSet, curWin, curGa, curModCont, k)
            End If

            '#Region "19 - Window - Slider, 24 - Window - Bell"
            bResult = (curWin.iSeriesID = 19) AndAlso (curWin.QV61_ColorFinish_PaintBellevueMobileSashExteriorAnswer = "Yes") AndAlso (IsVisible(curWin.Q61_ColorFinish_PaintBellevueMobileSashExterior) = True)
            ' A 'Yes' mobile sash exterior paint answer on a visible question triggers the sash
            ' helper for series 19 or 24.
            If bResult = False Then
                bResult = (curWin.iSeriesID = 24) AndAlso (curWin.QV61_ColorFinish_PaintBellevueMobileSashExteriorAnswer = "Yes") AndAlso (IsVisible(curWin.Q61_ColorFinish_PaintBellevueMobileSashExterior) = True)
            End If
            If bResult Then
                GeneratePriceMods_PB7_R65673(curWinSet, curWin, curGa, curModCont, k)
            End If

            '#Region "Class - Grille Application - NonTypical Grille Pattern"
            If curWin.CFNotSet_IsTypicalGrillePattern Then
                curWin.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(curModCont, m_iPriceBookID))
                curWin.CFNotSet_IsTypicalGrillePattern = False
            End If
            ' A non-typical pattern qualifies immediately, whatever the application, including 0.
            bResult = (curWin.CF_IsTypicalGrillePattern = False)
            If bResult = False Then
                ' This branch is reached only when the pattern is typical, so it adds typical
                ' patterns with an uncommon application such as 6 or 7.
                bResult = (curGa.iGAI <> 0)
                If bResult Then
                    bResult = (curGa.iGAI <> 1)
                End If
                If bResult Then
                    bResult = (curGa.iGAI <> 2)
                End If
                If bResult Then
                    bResult = (curGa.iGAI <> 3)
                End If
                If bResult Then
                    bResult = (curGa.iGAI <> 4)
                End If
                If bResult Then
                    bResult = (curGa.iGAI <> 10)
                End If
            End If
            If bResult = False Then
                ' In the standard SGD fallback, the direct-set condition is evaluated only after
                ' the cheaper application checks pass.
                bResult = (curWin.iPType = ProductTypes.SGD_STD) AndAlso (curGa.iGAI <> 0)
                If bResult Then
                    bResult = (curGa.iGAI <> 10)
                End If
                If bResult Then
                    If curWin.CFNotSet_IsDirectSetMulledAsSidelite Then
                        curWin.CF_IsDirectSetMulledAsSidelite = CustomCondition("IsDirectSetMulledAsSidelite", New CustomPricingConditionParam(curModCont, m_iPriceBookID))
                        curWin.CFNotSet_IsDirectSetMulledAsSidelite = False
                    End If
                    bResult = curWin.CF_IsDirectSetMulledAsSidelite
                End If
            End If
            If bResult Then
                f = 0F
                ' Counts lites with GetNumberOfLitesRectangle, unlike the paint step. The '=' seed
                ' of 'Custom Grill Price' is the base that the multipliers below scale.
                For Each curSash In curWin.oGlassList
                    f = f + GetNumberOfLitesRectangle(curWin.oWindow, curSash)
                Next
                iCount = f

                curModCont.SetPriceModValue("Custom Grill Price", f)
                AddPricingHistory("Custom Grill Price", f, k, -1, -1, -1, "=", 63604, iCount, False)
            End If

            '#Region "1 x 1 Grille Pattern (some images show 2x2), 2 x 2 Grille Pattern (some images show 2x2), 3 x 3 Grille Pattern (some images show 2x2), 4 x 4 Grille Pattern (some images show 2x2)"
            bResult = (curGa.iGAI = 1)
            If bResult Then
                If curWin.CFNotSet_IsTypicalGrillePattern Then
                    curWin.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(curModCont, m_iPriceBookID))
                    curWin.CFNotSet_IsTypicalGrillePattern = False
                End If
                bResult = (curWin.CF_IsTypicalGrillePattern = False)
            End If
            If bResult = False Then
                bResult = (curGa.iGAI = 2)
                If bResult Then
                    If curWin.CFNotSet_IsTypicalGrillePattern Then
                        curWin.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(curModCont, m_iPriceBookID))
                        curWin.CFNotSet_IsTypicalGrillePattern = False
                    End If
                    bResult = (curWin.CF_IsTypicalGrillePattern = False)
                End If
            End If
            If bResult = False Then
                bResult = (curGa.iGAI = 3)
                If bResult Then
                    If curWin.CFNotSet_IsTypicalGrillePattern Then
                        curWin.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(curModCont, m_iPriceBookID))
                        curWin.CFNotSet_IsTypicalGrillePattern = False
                    End If
                    bResult = (curWin.CF_IsTypicalGrillePattern = False)
                End If
            End If
            If bResult = False Then
                bResult = (curGa.iGAI = 4)
                If bResult Then
                    If curWin.CFNotSet_IsTypicalGrillePattern Then
                        curWin.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(curModCont, m_iPriceBookID))
                        curWin.CFNotSet_IsTypicalGrillePattern = False
                    End If
                    bResult = (curWin.CF_IsTypicalGrillePattern = False)
                End If
            End If
            If bResult = False Then
                bResult = (curWin.iPType = ProductTypes.SGD_STD) AndAlso (curGa.iGAI <> 0)
                If bResult Then
                    bResult = (curGa.iGAI <> 10)
                End If
                If bResult Then
                    If curWin.CFNotSet_IsDirectSetMulledAsSidelite Then
                        curWin.CF_IsDirectSetMulledAsSidelite = CustomCondition("IsDirectSetMulledAsSidelite", New CustomPricingConditionParam(curModCont, m_iPriceBookID))
                        curWin.CFNotSet_IsDirectSetMulledAsSidelite = False
                    End If
                    bResult = curWin.CF_IsDirectSetMulledAsSidelite
                End If
            End If
            If bResult Then
                ' The lookup key is the application number as text, with an empty answer, along
                ' with the price book. The returned price becomes the factor logged in iCount. For
                ' example, 8 lites with a looked-up 12.5 give 100.
                sParamId = CStr(curGa.iGAI)
                sParamAnswer = String.Empty
                sModName = "Grilles"
                f = DataAccess.LookupPricingAttr(sModName, "0", sParamId, sParamAnswer, m_iPriceBookID)
                iCount = f
                f = f * curModCont.GetPriceModValue("Custom Grill Price")
                curModCont.SetPriceModValue("Custom Grill Price", f)
                AddPricingHistory("Custom Grill Price", f, k, -1, -1, -1, "x", 63605, iCount, False)
            End If

            '#Region "Sdl"
            bResult = (curGa.iGAI = 6)
            If bResult = False Then
                bResult = (curGa.iGAI = 7)
            End If
            If bResult Then
                ' SDL applications 6 and 7 take their factor from the 'SDL' table, keyed by
                ' application and the spacer-bar answer, so the spacer-bar answer is part of the
                ' price key.
                sParamId = CStr(curGa.iGAI)
                sParamAnswer = curGa.QV62_ga_SpacerBarIncludedAnswer
                sModName = "SDL"
                f = DataAccess.LookupPricingAttr(sModName, "0", sParamId, sParamAnswer, m_iPriceBookID)
                iCount = f
                f = f * curModCont.GetPriceModValue("Custom Grill Price")
                curModCont.SetPriceModValue("Custom Grill Price", f)
                AddPricingHistory("Custom Grill Price", f, k, -1, -1, -1, "x", 63606, iCount, False)
            End If

            '#Region "No Sdl Contoured Grille Pattern"
            bResult = (curGa.iGAI = 8)
            ' Contoured application 8 overwrites 'Custom Grill Price' with a fixed constant using
            ' '='. This discards any lite count seeded earlier in this iteration.
            If bResult Then
                f = 0F
                f = f + 999998.0F
                iCount = f

                curModCont.SetPriceModValue("Custom Grill Price", f)
                AddPricingHistory("Custom Grill Price", f, k, -1, -1, -1, "=", 63607, iCount, False)
            End If

            '#Region "Custom"
            bResult = (curWin.QV36_Glass_GlassTypeAnswer = "Custom") AndAlso (IsVisible(curWin.Q36_Glass_GlassType) = True)
            ' A visible 'Custom' answer on any of the three glass-type questions sets 'Custom
            ' Glass Price' to the same fixed constant.
            If bResult = False Then
                bResult = (curWin.QV10_Glass_InteriorPanelGlassTypeAnswer = "Custom") AndAlso (IsVisible(curWin.Q10_Glass_InteriorPanelGlassType) = True)
            End If
            If bResult = False Then
                bResult = (curWin.QV9_Glass_ExteriorPanelGlassTypeAnswer = "Custom") AndAlso (IsVisible(curWin.Q9_Glass_ExteriorPanelGlassType) = True)
            End If
            If bResult Then
                f = 0F
                f = f + 999998.0F
                iCount = f

                curModCont.SetPriceModValue("Custom Glass Price", f)
                AddPricingHistory("Custom Glass Price", f, k, -1, -1, -1, "=", 63608, iCount, False)
            End If

            '#Region "Two-Panel French Patio Door"
            bResult = (curWin.iPType = ProductTypes.FRCH_DOOR_2PNL)
            ' These panel-count multipliers for 'Custom Grill Price' mirror the paint ones.
            ' Because they run after the application-8 block, they also scale that constant on
            ' French doors.
            If bResult Then
                f = 0F
                f = f + 2.0F
                iCount = f

                f = f * curModCont.GetPriceModValue("Custom Grill Price")
                curModCont.SetPriceModValue("Custom Grill Price", f)
                AddPricingHistory("Custom Grill Price", f, k, -1, -1, -1, "x", 63609, iCount, False)
            End If

            '#Region "Three-Panel French Patio Door"
            bResult = (curWin.iPType = ProductTypes.FRCH_DOOR_3PNL)
            If bResult Then
                f = 0F
                f = f + 3.0F
                iCount = f

                f = f * curModCont.GetPriceModValue("Custom Grill Price")
                curModCont.SetPriceModValue("Custom Grill Price", f)
                AddPricingHistory("Custom Grill Price", f, k, -1, -1, -1, "x", 63610, iCount, False)
            End If

            '#Region "Four-Panel French Patio Door"
            bResult = (curWin.iPType = ProductTypes.FRCH_DOOR_4PNL)
            If bResult Then
                f = 0F
                f = f + 4.0F
                iCount = f

                f = f * curModCont.GetPriceModValue("Custom Grill Price")
                curModCont.SetPriceModValue("Custom Grill Price", f)
                AddPricingHistory("Custom Grill Price", f, k, -1, -1, -1, "x", 64859, iCount, False)
            End If

            '#Region "4 - Window - Picture - HDC, 22 - Window - FS Slider"
            bResult = (curWin.iSeriesID = 4)
            ' Picture series 4 and FS slider series 22 get a final helper call once all per-unit
            ' grille modifiers are set.
            If bResult = False Then
                bResult = (curWin.iSeriesID = 22)
            End If
            If bResult Then
                GeneratePriceMods_PB7_R90033(curWinSet, curWin, curGa, curModCont, k)
            End If
        Next k

        '#Region "End of Unit Pricing"

        '#Region "<<Paint - Color Match>>"
        curWin = lWinInfos(0)
        ' Order-level pricing starts from the first unit's infos. Indexing 0 requires each array
        ' to have at least one element.
        curGa = lGaInfos(0)
        curWinSet = lWsInfos(0)
        ' bResult is forced to True, so this block always runs.
        bResult = True
        If bResult Then
            ' The number of unique color matches comes from a named custom value over the common
            ' container and is written with '='.
            f = CustomValue("NoofUniqueColorMatch", New CustomPricingValueParam(Me.m_CommonPriceMods, m_iPriceBookID))
            iCount = f
            m_CommonPriceMods.SetPriceModValue("Paint - Color Match", f)
            AddPricingHistory("Paint - Color Match", f, -1, -1, -1, -1, "=", 63752, iCount, False)

            f = 0.0F
            ' Worked example: 2 unique color matches × 1176 = 2352 in 'Paint - Color Match'.
            f = f + 1176.0F
            iCount = f

            f = f * m_CommonPriceMods.GetPriceModValue("Paint - Color Match")
            m_CommonPriceMods.SetPriceModValue("Paint - Color Match", f)
            AddPricingHistory("Paint - Color Match", f, -1, -1, -1, -1, "x", 63753, iCount, False)
            ' The unique reproduction-color count is stored as 'Paint - Color Reproduction' with
            ' no multiplier. The unit index is -1 in these history calls because the values belong
            ' to the common container, not to a unit.
            f = CustomValue("NoofUniqueReproductionColors", New CustomPricingValueParam(Me.m_CommonPriceMods, m_iPriceBookID))
            iCount = f
            m_CommonPriceMods.SetPriceModValue("Paint - Color Reproduction", f)
            AddPricingHistory("Paint - Color Reproduction", f, -1, -1, -1, -1, "=", 63754, iCount, False)
        End If

    End Sub
#End Region

#End Region

#End Region

#End Region

#End Region

End Class
