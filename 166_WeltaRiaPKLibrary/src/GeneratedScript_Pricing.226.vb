' Computes the price modifiers for one price book in three stages: a first pass over every window
' of the unit, a block of order-wide colour charges, and a second pass over the same windows. For
' each window, the modifier container, the question-answer info and the grille info are read from
' separate collections at the same index. The code then finds the window set that holds the window
' and either hands off to numbered rule routines or writes values such as "Paint - Grill" and
' "Custom Grill Price" directly. Many steps multiply onto a value that an earlier step set, so the
' order of the blocks decides the result. Costly custom conditions are cached on each window info
' through paired CF_ and CFNotSet_ fields, and every write is logged with AddPricingHistory.
Partial Public Class GeneratedScript_Pricing
    Inherits WeltaRia.PKLibrary.NonCS_Pricing

#Region "PriceBook 3972 Modifiers"

    ' START OF PriceBook "Hi-Profile" Script
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_S2(ByVal lWsInfos As WindowSetInfo_PB9(), ByVal lWinInfos() As WindowInfo_PB9, ByVal lGaInfos() As GrilleAppInfo_PB9)
        ' TempVal and PriceModValue are reused by every modifier below. In the per-window blocks,
        ' TempVal ends up as the stored result and PriceModValue keeps the factor from before any
        ' multiplication, and that factor is what goes to AddPricingHistory as its last numeric
        ' argument. The common block further down swaps these two roles.
        Dim TempVal As Single
        Dim PriceModValue As Single
        ' Holds the window set found for the current window. It is only reassigned when a matching
        ' set is found, and it starts as Nothing.
        Dim oWinSetInfo As WindowSetInfo_PB9 = Nothing

        ' These three lookup keys are only filled just before a DataAccess.LookupPricingAttr call:
        ' the grille-application index as text, a dimension key, and the table name.
        Dim sGrillPrice As String = ""
        Dim sGrilDimIDC As String = ""
        Dim sPriceBook As String = ""

        ' Loop variable for the rectangle lite count that feeds "Custom Grill Price". oLite plays
        ' the same part for the lite count behind "Paint - Grill".
        Dim TempGlassList As Glass

        Dim lWinCount As Integer
        Dim LowerBound As Integer = 0
        Dim oPriceMods As PriceModContainer
        Dim oWinInfo As WindowInfo_PB9
        Dim oGa As GrilleAppInfo_PB9
        Dim oLite As Glass


        ' designIndex and setIndex search for the owning window set in the first and second
        ' passes, and lWinIndex drives the second pass.
        Dim designIndex As Integer
        Dim lWinIndex As Integer
        Dim setIndex As Integer
        ' First pass, one iteration per window of m_Common. m_lUnitPriceMods, lWinInfos and
        ' lGaInfos are all indexed by the same counter, so each must hold at least Windows.Count
        ' entries, in the same window order.
        For lWinCount = LowerBound To m_Common.Windows.Count - 1
            ' save the Window's specific AdvancedPriceMods collection 
            oPriceMods = m_lUnitPriceMods(lWinCount)
            ' save the Window's general WindowInfo instance
            oWinInfo = lWinInfos(lWinCount)
            ' save the GrilleAppInfo object related to the current Window
            oGa = lGaInfos(lWinCount)
            ' Linear search for the window set whose Windows collection contains this window, and
            ' Exit For keeps the first match. The loop bound comes from m_lWindowsetPriceMods
            ' while the items come from lWsInfos, so the two line up index for index.
            For designIndex = 0 To m_lWindowsetPriceMods.Count - 1
                If lWsInfos(designIndex).windowSet.Windows.Contains(oWinInfo.oWindow) = True Then
                    oWinSetInfo = lWsInfos(designIndex)
                    Exit For
                End If
            Next
            ' Rule routine R77036 runs for any of the nine listed series IDs. Series 1 and 18 are
            ' not in the list and get their own routines in the next two blocks.
            If oWinInfo.iSeriesID = 5 _
                    OrElse oWinInfo.iSeriesID = 6 _
                    OrElse oWinInfo.iSeriesID = 2 _
                    OrElse oWinInfo.iSeriesID = 4 _
                    OrElse oWinInfo.iSeriesID = 19 _
                    OrElse oWinInfo.iSeriesID = 24 _
                    OrElse oWinInfo.iSeriesID = 23 _
                    OrElse oWinInfo.iSeriesID = 21 _
                    OrElse oWinInfo.iSeriesID = 22 Then
                ' Every rule routine gets the same five arguments: the window set, the window
                ' info, the grille info, the modifier container and the window index. They can
                ' therefore read and write the same container that the inline blocks in this loop
                ' use.
                GeneratePriceMods_PB9_R77036(oWinSetInfo, oWinInfo, _
                     oGa, oPriceMods, lWinCount)
            End If
            If oWinInfo.iSeriesID = 1 Then
                GeneratePriceMods_PB9_R77037(oWinSetInfo, oWinInfo, _
                     oGa, oPriceMods, lWinCount)
            End If
            If oWinInfo.iSeriesID = 18 Then
                GeneratePriceMods_PB9_R77038(oWinSetInfo, oWinInfo, _
                     oGa, oPriceMods, lWinCount)
            End If
            ' Runs for any branding answer except the exact text "Standard". VB's string <> treats
            ' Nothing as an empty string, so an unset answer also qualifies.
            If oWinInfo.QV46_UnitType_ProductBrandingAnswer <> "Standard" Then
                GeneratePriceMods_PB9_R77039(oWinSetInfo, oWinInfo, _
                     oGa, oPriceMods, lWinCount)
            End If
            If oWinInfo.iSeriesID = 1 Then
                ' Each custom condition is cached on the window info. The CF_ field holds the
                ' result, and the CFNotSet_ flag is cleared after the first evaluation, so later
                ' checks for the same window reuse the stored result instead of calling
                ' CustomCondition again.
                If oWinInfo.CFNotSet_IsClientGroupRONA Then
                    oWinInfo.CF_IsClientGroupRONA = CustomCondition("IsClientGroupRONA", _
                                                                New CustomPricingConditionParam(oPriceMods, m_iPriceBookID))
                    oWinInfo.CFNotSet_IsClientGroupRONA = False
                End If
            End If
            ' For series 1 the block above has already cleared the flag, so this block only
            ' evaluates the condition for series 18. Both series then read the same cached field.
            If oWinInfo.iSeriesID = 1 _
                OrElse oWinInfo.iSeriesID = 18 Then
                If oWinInfo.CFNotSet_IsClientGroupRONA Then
                    oWinInfo.CF_IsClientGroupRONA = CustomCondition("IsClientGroupRONA", _
                                                                New CustomPricingConditionParam(oPriceMods, m_iPriceBookID))
                    oWinInfo.CFNotSet_IsClientGroupRONA = False
                End If
            End If
            ' R77040 runs only for series 1 or 18, and only when the cached client-group condition
            ' came out True. AndAlso short-circuits, so the field is not read for any other
            ' series.
            If (oWinInfo.iSeriesID = 1 AndAlso oWinInfo.CF_IsClientGroupRONA) _
                OrElse (oWinInfo.iSeriesID = 18 AndAlso oWinInfo.CF_IsClientGroupRONA) Then
                GeneratePriceMods_PB9_R77040(oWinSetInfo, oWinInfo, _
                     oGa, oPriceMods, lWinCount)
            End If
            ' The client-ID condition is evaluated at most once, and only for series 19. The next
            ' block reads it only for that series too.
            If oWinInfo.iSeriesID = 19 Then
                If oWinInfo.CFNotSet_IsClientIDO4877 Then
                    oWinInfo.CF_IsClientIDO4877 = CustomCondition("IsClientIDO4877", _
                                                              New CustomPricingConditionParam(oPriceMods, m_iPriceBookID))
                    oWinInfo.CFNotSet_IsClientIDO4877 = False
                End If
            End If
            If oWinInfo.iSeriesID = 19 AndAlso oWinInfo.CF_IsClientIDO4877 Then
                GeneratePriceMods_PB9_R77041(oWinSetInfo, oWinInfo, _
                     oGa, oPriceMods, lWinCount)
            End If
            ' R77093 and R77094 branch on the same test, so exactly one of them runs for each
            ' window: R77094 for series 1 and 18, and R77093 for every other series.
            If oWinInfo.iSeriesID <> 1 _
                AndAlso Not oWinInfo.iSeriesID = 18 Then
                GeneratePriceMods_PB9_R77093(oWinSetInfo, oWinInfo, _
                     oGa, oPriceMods, lWinCount)
            End If
            If oWinInfo.iSeriesID = 18 _
                OrElse oWinInfo.iSeriesID = 1 Then
                GeneratePriceMods_PB9_R77094(oWinSetInfo, oWinInfo, _
                     oGa, oPriceMods, lWinCount)
            End If
            ' R77095 runs when the paint answer is any one of the four listed values and the paint
            ' question is visible. Any other answer, or a hidden question, skips it.
            If (oWinInfo.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(oWinInfo.Q48_ColorFinish_Paint)) OrElse (oWinInfo.QV48_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(oWinInfo.Q48_ColorFinish_Paint)) OrElse (oWinInfo.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(oWinInfo.Q48_ColorFinish_Paint)) OrElse (oWinInfo.QV48_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(oWinInfo.Q48_ColorFinish_Paint)) Then
                GeneratePriceMods_PB9_R77095(oWinSetInfo, oWinInfo, _
                     oGa, oPriceMods, lWinCount)
            End If
            ' "Paint - Grill" starts as a count, the sum of GetNumberOfLites over every glass of
            ' the window, and is stored with "=". The rate blocks after it multiply onto this
            ' count, so it has to come first. Example: three glasses with 2, 2 and 1 lites give 5.
            If (oGa.QV54_ga_PaintGrillesAnswer = "Yes" AndAlso IsVisible(oGa.Q54_ga_PaintGrilles)) Then
                TempVal = 0.0
                For Each oLite In oWinInfo.oGlassList
                    TempVal += GetNumberOfLites(oWinInfo.oWindow, oLite)
                Next
                PriceModValue = TempVal
                oPriceMods.SetPriceModValue("Paint - Grill", TempVal)
                ' The history calls here pass the modifier name, the stored value and the window
                ' index, then the operator string ("=" for an assignment, "x" for a multiply), a
                ' numeric identifier and the factor.
                AddPricingHistory("Paint - Grill", TempVal, lWinCount, -1, SubUnitTypes.NotSpecified, -1, "=", 78654, PriceModValue, False)
            End If
            ' AndAlso binds tighter than OrElse, so the iGAI <> 6 and iGAI <> 7 tests only
            ' restrict the "Painted Interior and Exterior" branch. Exterior-only and interior-only
            ' painting apply for any grille application. Example: 5 lites painted exterior-only
            ' give 25 x 5 = 125.
            If (oGa.QV55_ga_PaintedgrillconfigurationAnswer = "Painted Exterior Side Only" AndAlso IsVisible(oGa.Q55_ga_Paintedgrillconfiguration)) OrElse (oGa.QV55_ga_PaintedgrillconfigurationAnswer = "Painted Interior Side Only" AndAlso IsVisible(oGa.Q55_ga_Paintedgrillconfiguration)) OrElse ((oGa.QV55_ga_PaintedgrillconfigurationAnswer = "Painted Interior and Exterior" AndAlso IsVisible(oGa.Q55_ga_Paintedgrillconfiguration)) AndAlso oGa.iGAI <> 6) AndAlso oGa.iGAI <> 7 Then
                TempVal = 0.0
                TempVal = TempVal + 25.0
                PriceModValue = TempVal
                ' start of innermost formula
                TempVal = TempVal * oPriceMods.GetPriceModValue("Paint - Grill")
                ' end of innermost formula
                oPriceMods.SetPriceModValue("Paint - Grill", TempVal)
                AddPricingHistory("Paint - Grill", TempVal, lWinCount, -1, SubUnitTypes.NotSpecified, -1, "x", 78655, PriceModValue, False)
            End If
            ' This pairs with the block above for the same answer. When iGAI is 6 or 7 the rate is
            ' 47 instead of 25, so exactly one of the two rates applies to "Painted Interior and
            ' Exterior". Example: 5 lites give 47 x 5 = 235.
            If (oGa.QV55_ga_PaintedgrillconfigurationAnswer = "Painted Interior and Exterior" AndAlso IsVisible(oGa.Q55_ga_Paintedgrillconfiguration)) AndAlso oGa.iGAI = 6 OrElse ((oGa.QV55_ga_PaintedgrillconfigurationAnswer = "Painted Interior and Exterior" AndAlso IsVisible(oGa.Q55_ga_Paintedgrillconfiguration)) AndAlso oGa.iGAI = 7) Then
                TempVal = 0.0
                TempVal = TempVal + 47.0
                PriceModValue = TempVal
                ' start of innermost formula
                TempVal = TempVal * oPriceMods.GetPriceModValue("Paint - Grill")
                ' end of innermost formula
                oPriceMods.SetPriceModValue("Paint - Grill", TempVal)
                AddPricingHistory("Paint - Grill", TempVal, lWinCount, -1, SubUnitTypes.NotSpecified, -1, "x", 78656, PriceModValue, False)
            End If
            ' Painting in two different colours is rated 59 only when iGAI is 6 or 7. With any
            ' other grille application, this answer adds no multiplier here.
            If (oGa.QV55_ga_PaintedgrillconfigurationAnswer = "Painted Exterior And Interior Different Colors" AndAlso IsVisible(oGa.Q55_ga_Paintedgrillconfiguration)) AndAlso oGa.iGAI = 6 OrElse ((oGa.QV55_ga_PaintedgrillconfigurationAnswer = "Painted Exterior And Interior Different Colors" AndAlso IsVisible(oGa.Q55_ga_Paintedgrillconfiguration)) AndAlso oGa.iGAI = 7) Then
                TempVal = 0.0
                TempVal = TempVal + 59.0
                PriceModValue = TempVal
                ' start of innermost formula
                TempVal = TempVal * oPriceMods.GetPriceModValue("Paint - Grill")
                ' end of innermost formula
                oPriceMods.SetPriceModValue("Paint - Grill", TempVal)
                AddPricingHistory("Paint - Grill", TempVal, lWinCount, -1, SubUnitTypes.NotSpecified, -1, "x", 78657, PriceModValue, False)
            End If
            ' Multiplies by 2 again when the colour for the chosen side starts with "ST", compared
            ' without regard to case. Each String.IsNullOrEmpty check comes before StartsWith, so
            ' an empty answer fails its branch instead of throwing. For two-colour painting,
            ' either the interior or the exterior colour is enough. Example: 125 becomes 250.
            If ((oGa.QV54_ga_PaintGrillesAnswer = "Yes" AndAlso IsVisible(oGa.Q54_ga_PaintGrilles)) AndAlso oGa.QV55_ga_PaintedgrillconfigurationAnswer = "Painted Exterior Side Only" AndAlso IsVisible(oGa.Q55_ga_Paintedgrillconfiguration) AndAlso Not String.IsNullOrEmpty(oGa.QV56_ga_ExteriorPaintColorAnswer) AndAlso oGa.QV56_ga_ExteriorPaintColorAnswer.StartsWith("ST", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(oGa.Q56_ga_ExteriorPaintColor)) _
                OrElse ((oGa.QV54_ga_PaintGrillesAnswer = "Yes" AndAlso IsVisible(oGa.Q54_ga_PaintGrilles)) AndAlso oGa.QV55_ga_PaintedgrillconfigurationAnswer = "Painted Interior Side Only" AndAlso IsVisible(oGa.Q55_ga_Paintedgrillconfiguration) AndAlso Not String.IsNullOrEmpty(oGa.QV57_ga_InteriorPaintColorAnswer) AndAlso oGa.QV57_ga_InteriorPaintColorAnswer.StartsWith("ST", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(oGa.Q57_ga_InteriorPaintColor)) _
                OrElse ((oGa.QV54_ga_PaintGrillesAnswer = "Yes" AndAlso IsVisible(oGa.Q54_ga_PaintGrilles)) AndAlso oGa.QV55_ga_PaintedgrillconfigurationAnswer = "Painted Interior and Exterior" AndAlso IsVisible(oGa.Q55_ga_Paintedgrillconfiguration) AndAlso Not String.IsNullOrEmpty(oGa.QV58_ga_PaintedColorAnswer) AndAlso oGa.QV58_ga_PaintedColorAnswer.StartsWith("ST", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(oGa.Q58_ga_PaintedColor)) _
                OrElse ((oGa.QV54_ga_PaintGrillesAnswer = "Yes" AndAlso IsVisible(oGa.Q54_ga_PaintGrilles)) AndAlso oGa.QV55_ga_PaintedgrillconfigurationAnswer = "Painted Exterior And Interior Different Colors" AndAlso IsVisible(oGa.Q55_ga_Paintedgrillconfiguration) AndAlso Not String.IsNullOrEmpty(oGa.QV57_ga_InteriorPaintColorAnswer) AndAlso oGa.QV57_ga_InteriorPaintColorAnswer.StartsWith("ST", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(oGa.Q57_ga_InteriorPaintColor)) _
                OrElse ((oGa.QV54_ga_PaintGrillesAnswer = "Yes" AndAlso IsVisible(oGa.Q54_ga_PaintGrilles)) AndAlso oGa.QV55_ga_PaintedgrillconfigurationAnswer = "Painted Exterior And Interior Different Colors" AndAlso IsVisible(oGa.Q55_ga_Paintedgrillconfiguration) AndAlso Not String.IsNullOrEmpty(oGa.QV56_ga_ExteriorPaintColorAnswer) AndAlso oGa.QV56_ga_ExteriorPaintColorAnswer.StartsWith("ST", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(oGa.Q56_ga_ExteriorPaintColor)) Then
                TempVal = 0.0
                TempVal = TempVal + 2.0
                PriceModValue = TempVal
                ' start of innermost formula
                TempVal = TempVal * oPriceMods.GetPriceModValue("Paint - Grill")
                ' end of innermost formula
                oPriceMods.SetPriceModValue("Paint - Grill", TempVal)
                AddPricingHistory("Paint - Grill", TempVal, lWinCount, -1, SubUnitTypes.NotSpecified, -1, "x", 78658, PriceModValue, False)
            End If
            ' Painted grill muntin
            If (oWinInfo.iPType = ProductTypes.Picture) Then
                ' The product-type blocks multiply on top of every earlier factor, so the result
                ' compounds. Continuing the example, a Picture unit turns 250 into 500. Each block
                ' tests a different iPType value, so at most one of the three matches.
                TempVal = 0.0
                TempVal = TempVal + 2.0
                PriceModValue = TempVal
                ' start of innermost formula
                TempVal = TempVal * oPriceMods.GetPriceModValue("Paint - Grill")
                ' end of innermost formula
                oPriceMods.SetPriceModValue("Paint - Grill", TempVal)
                AddPricingHistory("Paint - Grill", TempVal, lWinCount, -1, SubUnitTypes.NotSpecified, -1, "x", 78659, PriceModValue, False)
            End If
            ' Painted grill muntin
            If (oWinInfo.iPType = ProductTypes.Picture_Vent_Cambered_Top) Then
                ' Same pattern with factor 3: 250 becomes 750 for this product type.
                TempVal = 0.0
                TempVal = TempVal + 3.0
                PriceModValue = TempVal
                ' start of innermost formula
                TempVal = TempVal * oPriceMods.GetPriceModValue("Paint - Grill")
                ' end of innermost formula
                oPriceMods.SetPriceModValue("Paint - Grill", TempVal)
                AddPricingHistory("Paint - Grill", TempVal, lWinCount, -1, SubUnitTypes.NotSpecified, -1, "x", 78660, PriceModValue, False)
            End If
            ' Painted grill muntin
            If (oWinInfo.iPType = ProductTypes.Picture_Vent_Round_Top) Then
                ' Same pattern with factor 4 for the round-top type: 250 becomes 1000.
                TempVal = 0.0
                TempVal = TempVal + 4.0
                PriceModValue = TempVal
                ' start of innermost formula
                TempVal = TempVal * oPriceMods.GetPriceModValue("Paint - Grill")
                ' end of innermost formula
                oPriceMods.SetPriceModValue("Paint - Grill", TempVal)
                AddPricingHistory("Paint - Grill", TempVal, lWinCount, -1, SubUnitTypes.NotSpecified, -1, "x", 78661, PriceModValue, False)
            End If
            ' Black installation clips are no longer used, only black nailfin
            If ((oWinInfo.iSeriesID = 19 AndAlso oWinInfo.QV27_Frame_BrickmouldorNailFinAnswer = "None" AndAlso IsVisible(oWinInfo.Q27_Frame_BrickmouldorNailFin)) OrElse (oWinInfo.QV27_Frame_BrickmouldorNailFinAnswer = "Unanswered" AndAlso IsVisible(oWinInfo.Q27_Frame_BrickmouldorNailFin)) OrElse (oWinInfo.QV27_Frame_BrickmouldorNailFinAnswer = "Nail Fin Only" AndAlso IsVisible(oWinInfo.Q27_Frame_BrickmouldorNailFin))) AndAlso (oWinInfo.QV38_BaseColor_ExteriorAluminumBaseColorAnswer = "Unanswered" AndAlso IsVisible(oWinInfo.Q38_BaseColor_ExteriorAluminumBaseColor) OrElse (oWinInfo.QV38_BaseColor_ExteriorAluminumBaseColorAnswer = "White #141" AndAlso IsVisible(oWinInfo.Q38_BaseColor_ExteriorAluminumBaseColor)) OrElse (oWinInfo.QV38_BaseColor_ExteriorAluminumBaseColorAnswer = "White #137 (Cream)" AndAlso IsVisible(oWinInfo.Q38_BaseColor_ExteriorAluminumBaseColor)) OrElse (oWinInfo.QV38_BaseColor_ExteriorAluminumBaseColorAnswer = "White (K-1285)" AndAlso IsVisible(oWinInfo.Q38_BaseColor_ExteriorAluminumBaseColor))) Then
                GeneratePriceMods_PB9_R77097(oWinSetInfo, oWinInfo, _
                     oGa, oPriceMods, lWinCount)
            End If
            ' R77098 runs for series 19 or 24 when the sash-exterior paint answer is "Yes" and its
            ' question is visible.
            If (oWinInfo.iSeriesID = 19 AndAlso oWinInfo.QV59_ColorFinish_PaintBellevueMobileSashExteriorAnswer = "Yes" AndAlso IsVisible(oWinInfo.Q59_ColorFinish_PaintBellevueMobileSashExterior)) OrElse (oWinInfo.iSeriesID = 24 AndAlso oWinInfo.QV59_ColorFinish_PaintBellevueMobileSashExteriorAnswer = "Yes" AndAlso IsVisible(oWinInfo.Q59_ColorFinish_PaintBellevueMobileSashExterior)) Then
                GeneratePriceMods_PB9_R77098(oWinSetInfo, oWinInfo, _
                     oGa, oPriceMods, lWinCount)
            End If
            ' Checking for typical grille pattern in this line of code: "If ExcludeFromCustomGrillDimCalc = False Then"
            If oWinInfo.CFNotSet_IsTypicalGrillePattern Then
                oWinInfo.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", _
                                                                 New CustomPricingConditionParam( _
                                                                     oPriceMods, _
                                                                     m_iPriceBookID))
                oWinInfo.CFNotSet_IsTypicalGrillePattern = False
            End If
            ' The double negation reduces to: the pattern is typical and iGAI is 0, 1, 2 or 10.
            ' Combined with the inner test (Double_Hung, iGAI not 0 and not 10), the sidelite
            ' condition is only evaluated for typical double-hung units with iGAI 1 or 2, which
            ' are the only cases where the next test reaches its sidelite term.
            If Not (Not oWinInfo.CF_IsTypicalGrillePattern OrElse ((oGa.iGAI <> 0 AndAlso oGa.iGAI <> 1 AndAlso oGa.iGAI <> 2 AndAlso oGa.iGAI <> 10))) Then
                If (oWinInfo.iPType = ProductTypes.Double_Hung AndAlso oGa.iGAI <> 0 AndAlso oGa.iGAI <> 10) Then
                    If oWinInfo.CFNotSet_IsDirectSetMulledAsSidelite Then
                        oWinInfo.CF_IsDirectSetMulledAsSidelite = CustomCondition("IsDirectSetMulledAsSidelite", _
                                                                              New CustomPricingConditionParam( _
                                                                                  oPriceMods, _
                                                                                  m_iPriceBookID))
                        oWinInfo.CFNotSet_IsDirectSetMulledAsSidelite = False
                    End If
                End If
            End If
            ' Checking for typical grille pattern in the IIf statement that is processed just after the given line of code: "If ExcludeFromCustomGrillDimCalc = False Then"
            If Not oWinInfo.CF_IsTypicalGrillePattern _
                OrElse ((oGa.iGAI <> 0 AndAlso oGa.iGAI <> 1 AndAlso oGa.iGAI <> 2 AndAlso oGa.iGAI <> 10)) _
                OrElse (oWinInfo.iPType = ProductTypes.Double_Hung AndAlso oGa.iGAI <> 0 AndAlso oGa.iGAI <> 10 AndAlso oWinInfo.CF_IsDirectSetMulledAsSidelite) Then
                ' The count is taken when the pattern is not typical, when iGAI is outside 0, 1, 2
                ' and 10, or for a double-hung unit with iGAI 1 or 2 that the sidelite condition
                ' marks. It sums GetNumberOfLitesRectangle over all glasses and stores the total
                ' with "=", replacing any earlier value, so the grille rates below have a count to
                ' multiply.
                TempVal = 0.0
                For Each TempGlassList In oWinInfo.oGlassList
                    TempVal = TempVal + GetNumberOfLitesRectangle(oWinInfo.oWindow, TempGlassList)
                Next
                PriceModValue = TempVal
                ' Set the custom pricing value for this price mod container
                oPriceMods.SetPriceModValue("Custom Grill Price", TempVal)
                AddPricingHistory("Custom Grill Price", TempVal, lWinCount, -1, SubUnitTypes.NotSpecified, -1, "=", 77905, PriceModValue, False)
            End If
            ' The cached-condition block above has already cleared this flag, so for iGAI 1 or 2
            ' these checks find it cleared and do not call CustomCondition again.
            If oGa.iGAI = 1 Then
                If oWinInfo.CFNotSet_IsTypicalGrillePattern Then
                    oWinInfo.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", _
                                                                     New CustomPricingConditionParam( _
                                                                         oPriceMods, _
                                                                         m_iPriceBookID))
                    oWinInfo.CFNotSet_IsTypicalGrillePattern = False
                End If
            End If
            If oGa.iGAI = 2 Then
                If oWinInfo.CFNotSet_IsTypicalGrillePattern Then
                    oWinInfo.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", _
                                                                     New CustomPricingConditionParam( _
                                                                         oPriceMods, _
                                                                         m_iPriceBookID))
                    oWinInfo.CFNotSet_IsTypicalGrillePattern = False
                End If
            End If
            ' Evaluates the sidelite condition for a double-hung unit (iGAI not 0 and not 10) only
            ' when the first terms of the next test would not already make it True. In those
            ' excluded cases OrElse never reaches the sidelite field.
            If Not ((oGa.iGAI = 1 AndAlso Not oWinInfo.CF_IsTypicalGrillePattern) OrElse (oGa.iGAI = 2 AndAlso Not oWinInfo.CF_IsTypicalGrillePattern) OrElse oGa.iGAI = 3 OrElse oGa.iGAI = 4) _
                AndAlso ((oWinInfo.iPType = ProductTypes.Double_Hung AndAlso oGa.iGAI <> 0 AndAlso oGa.iGAI <> 10)) Then
                If oWinInfo.CFNotSet_IsDirectSetMulledAsSidelite Then
                    oWinInfo.CF_IsDirectSetMulledAsSidelite = CustomCondition("IsDirectSetMulledAsSidelite", _
                                                                          New CustomPricingConditionParam( _
                                                                              oPriceMods, _
                                                                              m_iPriceBookID))
                    oWinInfo.CFNotSet_IsDirectSetMulledAsSidelite = False
                End If
            End If
            ' Checking for typical grille pattern in the IIf statement that is processed just after the given line of code: "If ExcludeFromCustomGrillDimCalc = False Then"
            If (oGa.iGAI = 1 AndAlso Not oWinInfo.CF_IsTypicalGrillePattern) _
                OrElse (oGa.iGAI = 2 AndAlso Not oWinInfo.CF_IsTypicalGrillePattern) _
                OrElse oGa.iGAI = 3 OrElse oGa.iGAI = 4 _
                OrElse (oWinInfo.iPType = ProductTypes.Double_Hung AndAlso oGa.iGAI <> 0 AndAlso oGa.iGAI <> 10 AndAlso oWinInfo.CF_IsDirectSetMulledAsSidelite) Then
                ' Rate lookup in the "Grilles" table, keyed by the grille-application index as
                ' text (iGAI 3 gives the key "3") with an empty dimension key. The result
                ' multiplies the lite count already stored in "Custom Grill Price". Example: a
                ' rate of 12 on 6 lites gives 72.
                sGrillPrice = CStr(oGa.iGAI)
                sGrilDimIDC = String.Empty
                sPriceBook = "Grilles"
                TempVal = CSng(DataAccess.LookupPricingAttr(sPriceBook, "0", sGrillPrice, sGrilDimIDC, m_iPriceBookID))
                PriceModValue = TempVal
                ' GetPriceModValue reads the value stored just above, so this block has to follow
                ' the lite-count block.
                TempVal *= oPriceMods.GetPriceModValue("Custom Grill Price")
                oPriceMods.SetPriceModValue("Custom Grill Price", TempVal)
                AddPricingHistory("Custom Grill Price", TempVal, lWinCount, -1, SubUnitTypes.NotSpecified, -1, "x", 77906, PriceModValue, False)
            End If
            ' This is correct for all spacer bar models equal and non equal
            If oGa.iGAI = 6 _
                OrElse oGa.iGAI = 7 Then
                ' iGAI 6 and 7 use the "SDL" table instead, with the spacer-bar answer as the
                ' dimension key, so the rate can depend on that answer. The result also multiplies
                ' the existing count.
                sGrillPrice = CStr(oGa.iGAI)
                sGrilDimIDC = oGa.QV60_ga_SpacerBarIncludedAnswer
                sPriceBook = "SDL"
                TempVal = CSng(DataAccess.LookupPricingAttr(sPriceBook, "0", sGrillPrice, sGrilDimIDC, m_iPriceBookID))
                PriceModValue = TempVal
                TempVal *= oPriceMods.GetPriceModValue("Custom Grill Price")
                oPriceMods.SetPriceModValue("Custom Grill Price", TempVal)
                AddPricingHistory("Custom Grill Price", TempVal, lWinCount, -1, SubUnitTypes.NotSpecified, -1, "x", 77907, PriceModValue, False)
            End If
            ' This is to block pricing if grilles were chosen but no dimensional information could be collected.
            If oGa.iGAI = 8 Then
                ' Assigns with "=", so the fixed value replaces any count or scaled value computed
                ' above for this window instead of multiplying it.
                TempVal = 0.0
                ' Increment the price modifier value to the custom value if set. Otherwise increment by 0
                ' to make the value consistent with the screen.
                TempVal = TempVal + 999998.0
                PriceModValue = TempVal
                oPriceMods.SetPriceModValue("Custom Grill Price", TempVal)
                AddPricingHistory("Custom Grill Price", TempVal, lWinCount, -1, SubUnitTypes.NotSpecified, -1, "=", 77908, PriceModValue, False)
            End If
            If (oWinInfo.QV2_Glass_GlassTypeAnswer = "Custom" AndAlso IsVisible(oWinInfo.Q2_Glass_GlassType)) OrElse (oWinInfo.QV8_Glass_InteriorPanelGlassTypeAnswer = "Custom" AndAlso IsVisible(oWinInfo.Q8_Glass_InteriorPanelGlassType)) OrElse (oWinInfo.QV7_Glass_ExteriorPanelGlassTypeAnswer = "Custom" AndAlso IsVisible(oWinInfo.Q7_Glass_ExteriorPanelGlassType)) Then
                ' Sets the same fixed value for "Custom Glass Price" when any of the three
                ' glass-type questions is visible and answered "Custom". One match is enough.
                TempVal = 0.0
                ' Increment the price modifier value to the custom value if set. Otherwise increment by 0
                ' to make the value consistent with the screen.
                TempVal = TempVal + 999998.0
                PriceModValue = TempVal
                oPriceMods.SetPriceModValue("Custom Glass Price", TempVal)
                AddPricingHistory("Custom Glass Price", TempVal, lWinCount, -1, SubUnitTypes.NotSpecified, -1, "=", 77909, PriceModValue, False)
            End If
            If oWinInfo.iPType = ProductTypes.Picture Then
                ' Multiplies "Custom Grill Price" by 2, 3 or 4 depending on the product type, just
                ' as the "Paint - Grill" blocks did. Example: 72 becomes 144 for a Picture unit.
                TempVal = 0.0
                ' Increment the price modifier value to the custom value if set. Otherwise increment by 0
                ' to make the value consistent with the screen.
                TempVal = TempVal + 2.0
                PriceModValue = TempVal
                ' start of innermost formula
                TempVal = TempVal * oPriceMods.GetPriceModValue("Custom Grill Price")
                ' end of innermost formula
                oPriceMods.SetPriceModValue("Custom Grill Price", TempVal)
                AddPricingHistory("Custom Grill Price", TempVal, lWinCount, -1, SubUnitTypes.NotSpecified, -1, "x", 77910, PriceModValue, False)
            End If
            ' Grille price muntin
            If oWinInfo.iPType = ProductTypes.Picture_Vent_Cambered_Top Then
                ' Same pattern with factor 3: 72 becomes 216 for this product type.
                TempVal = 0.0
                ' Increment the price modifier value to the custom value if set. Otherwise increment by 0
                ' to make the value consistent with the screen.
                TempVal = TempVal + 3.0
                PriceModValue = TempVal
                ' start of innermost formula
                TempVal = TempVal * oPriceMods.GetPriceModValue("Custom Grill Price")
                ' end of innermost formula
                oPriceMods.SetPriceModValue("Custom Grill Price", TempVal)
                AddPricingHistory("Custom Grill Price", TempVal, lWinCount, -1, SubUnitTypes.NotSpecified, -1, "x", 77911, PriceModValue, False)
            End If
            ' Grille price muntin
            If oWinInfo.iPType = ProductTypes.Picture_Vent_Round_Top Then
                ' Same pattern with factor 4: 72 becomes 288 for the round-top type.
                TempVal = 0.0
                ' Increment the price modifier value to the custom value if set. Otherwise increment by 0
                ' to make the value consistent with the screen.
                TempVal = TempVal + 4.0
                PriceModValue = TempVal
                ' start of innermost formula
                TempVal = TempVal * oPriceMods.GetPriceModValue("Custom Grill Price")
                ' end of innermost formula
                oPriceMods.SetPriceModValue("Custom Grill Price", TempVal)
                AddPricingHistory("Custom Grill Price", TempVal, lWinCount, -1, SubUnitTypes.NotSpecified, -1, "x", 77912, PriceModValue, False)
            End If
            ' Checking for typical grille pattern in this line of code: "If ExcludeFromCustomGrillDimCalc = False Then"
            If (oWinInfo.iSeriesID = 4 AndAlso oWinInfo.QV20_Garden_DoorModelAnswer = "Cambered Top" AndAlso IsVisible(oWinInfo.Q20_Garden_DoorModel)) AndAlso oGa.iGAI = 1 Then
                ' These guards only re-check the cached pattern for series 4 garden doors with a
                ' cambered or round top and a given iGAI. The flag was cleared at the start of the
                ' cached-condition section, so each guard reuses that result.
                If oWinInfo.CFNotSet_IsTypicalGrillePattern Then
                    oWinInfo.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", _
                                                                     New CustomPricingConditionParam( _
                                                                         oPriceMods, _
                                                                         m_iPriceBookID))
                    oWinInfo.CFNotSet_IsTypicalGrillePattern = False
                End If
            End If
            If (oWinInfo.iSeriesID = 4 AndAlso oWinInfo.QV20_Garden_DoorModelAnswer = "Round Top" AndAlso IsVisible(oWinInfo.Q20_Garden_DoorModel)) AndAlso oGa.iGAI = 1 Then
                If oWinInfo.CFNotSet_IsTypicalGrillePattern Then
                    oWinInfo.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", _
                                                                     New CustomPricingConditionParam( _
                                                                         oPriceMods, _
                                                                         m_iPriceBookID))
                    oWinInfo.CFNotSet_IsTypicalGrillePattern = False
                End If
            End If
            If (oWinInfo.iSeriesID = 4 AndAlso oWinInfo.QV20_Garden_DoorModelAnswer = "Round Top" AndAlso IsVisible(oWinInfo.Q20_Garden_DoorModel)) AndAlso oGa.iGAI = 2 Then
                If oWinInfo.CFNotSet_IsTypicalGrillePattern Then
                    oWinInfo.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", _
                                                                     New CustomPricingConditionParam( _
                                                                         oPriceMods, _
                                                                         m_iPriceBookID))
                    oWinInfo.CFNotSet_IsTypicalGrillePattern = False
                End If
            End If
            If (oWinInfo.iSeriesID = 4 AndAlso oWinInfo.QV20_Garden_DoorModelAnswer = "Cambered Top" AndAlso IsVisible(oWinInfo.Q20_Garden_DoorModel)) AndAlso oGa.iGAI = 2 Then
                If oWinInfo.CFNotSet_IsTypicalGrillePattern Then
                    oWinInfo.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", _
                                                                     New CustomPricingConditionParam( _
                                                                         oPriceMods, _
                                                                         m_iPriceBookID))
                    oWinInfo.CFNotSet_IsTypicalGrillePattern = False
                End If
            End If
            ' SIDELITE Sliders Only Only
            If ((oWinInfo.iSeriesID = 4 AndAlso oWinInfo.QV20_Garden_DoorModelAnswer = "Cambered Top" AndAlso IsVisible(oWinInfo.Q20_Garden_DoorModel)) AndAlso oGa.iGAI = 1 AndAlso oWinInfo.CF_IsTypicalGrillePattern) _
                OrElse ((oWinInfo.iSeriesID = 4 AndAlso oWinInfo.QV20_Garden_DoorModelAnswer = "Round Top" AndAlso IsVisible(oWinInfo.Q20_Garden_DoorModel)) AndAlso oGa.iGAI = 1 AndAlso oWinInfo.CF_IsTypicalGrillePattern) _
                OrElse ((oWinInfo.iSeriesID = 4 AndAlso oWinInfo.QV20_Garden_DoorModelAnswer = "Round Top" AndAlso IsVisible(oWinInfo.Q20_Garden_DoorModel)) AndAlso oGa.iGAI = 2 AndAlso oWinInfo.CF_IsTypicalGrillePattern) _
                OrElse ((oWinInfo.iSeriesID = 4 AndAlso oWinInfo.QV20_Garden_DoorModelAnswer = "Cambered Top" AndAlso IsVisible(oWinInfo.Q20_Garden_DoorModel)) AndAlso oGa.iGAI = 2 AndAlso oWinInfo.CF_IsTypicalGrillePattern) Then
                ' For those garden doors with a typical pattern and iGAI 1 or 2, "Grille Price" is
                ' set to zero with "=".
                TempVal = 0.0
                PriceModValue = TempVal
                ' Set the custom pricing value for this price mod container
                oPriceMods.SetPriceModValue("Grille Price", TempVal)
                AddPricingHistory("Grille Price", TempVal, lWinCount, -1, SubUnitTypes.NotSpecified, -1, "=", 77913, PriceModValue, False)
            End If
            If oWinInfo.iSeriesID = 4 AndAlso oWinInfo.QV20_Garden_DoorModelAnswer = "Cambered Top" AndAlso IsVisible(oWinInfo.Q20_Garden_DoorModel) _
                AndAlso oGa.iGAI = 3 Then
                ' The same cache check, this time for iGAI 3 on the cambered-top model.
                If oWinInfo.CFNotSet_IsTypicalGrillePattern Then
                    oWinInfo.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", _
                                                                     New CustomPricingConditionParam( _
                                                                         oPriceMods, _
                                                                         m_iPriceBookID))
                    oWinInfo.CFNotSet_IsTypicalGrillePattern = False
                End If
            End If
            If (oWinInfo.iSeriesID = 4 AndAlso oWinInfo.QV20_Garden_DoorModelAnswer = "Round Top" AndAlso IsVisible(oWinInfo.Q20_Garden_DoorModel)) AndAlso oGa.iGAI = 3 Then
                If oWinInfo.CFNotSet_IsTypicalGrillePattern Then
                    oWinInfo.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", _
                                                                     New CustomPricingConditionParam( _
                                                                         oPriceMods, _
                                                                         m_iPriceBookID))
                    oWinInfo.CFNotSet_IsTypicalGrillePattern = False
                End If
            End If
            ' SIDELITE Sliders Only Only
            If ((oWinInfo.iSeriesID = 4 AndAlso oWinInfo.QV20_Garden_DoorModelAnswer = "Cambered Top" AndAlso IsVisible(oWinInfo.Q20_Garden_DoorModel)) AndAlso oGa.iGAI = 3 AndAlso oWinInfo.CF_IsTypicalGrillePattern) _
                OrElse ((oWinInfo.iSeriesID = 4 AndAlso oWinInfo.QV20_Garden_DoorModelAnswer = "Round Top" AndAlso IsVisible(oWinInfo.Q20_Garden_DoorModel)) AndAlso oGa.iGAI = 3 AndAlso oWinInfo.CF_IsTypicalGrillePattern) Then
                ' For a typical iGAI 3 pattern on those doors, the price comes from a width-based
                ' lookup. The width of the unit that contains the modifier container is the
                ' dimension passed to LookupPricingDim, and the result is stored with "=", not
                ' multiplied.
                TempVal = oPriceMods.ContainingUnit.Width
                TempVal = DataAccess.LookupPricingDim("Slider Styl Grille Georgian 1inch", "0", TempVal, 0, Nothing, m_iPriceBookID)
                PriceModValue = TempVal
                ' Set the custom pricing value for this price mod container
                oPriceMods.SetPriceModValue("Grille Price", TempVal)
                AddPricingHistory("Grille Price", TempVal, lWinCount, -1, SubUnitTypes.NotSpecified, -1, "=", 77914, PriceModValue, False)
            End If
            If (oWinInfo.iSeriesID = 4 AndAlso oWinInfo.QV20_Garden_DoorModelAnswer = "Cambered Top" AndAlso IsVisible(oWinInfo.Q20_Garden_DoorModel)) AndAlso oGa.iGAI = 4 Then
                ' The same cache check for iGAI 4.
                If oWinInfo.CFNotSet_IsTypicalGrillePattern Then
                    oWinInfo.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", _
                                                                     New CustomPricingConditionParam( _
                                                                         oPriceMods, _
                                                                         m_iPriceBookID))
                    oWinInfo.CFNotSet_IsTypicalGrillePattern = False
                End If
            End If
            If (oWinInfo.iSeriesID = 4 AndAlso oWinInfo.QV20_Garden_DoorModelAnswer = "Round Top" AndAlso IsVisible(oWinInfo.Q20_Garden_DoorModel)) AndAlso oGa.iGAI = 4 Then
                If oWinInfo.CFNotSet_IsTypicalGrillePattern Then
                    oWinInfo.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", _
                                                                     New CustomPricingConditionParam( _
                                                                         oPriceMods, _
                                                                         m_iPriceBookID))
                    oWinInfo.CFNotSet_IsTypicalGrillePattern = False
                End If
            End If
            If ((oWinInfo.iSeriesID = 4 AndAlso oWinInfo.QV20_Garden_DoorModelAnswer = "Cambered Top" AndAlso IsVisible(oWinInfo.Q20_Garden_DoorModel)) AndAlso oGa.iGAI = 4 AndAlso oWinInfo.CF_IsTypicalGrillePattern) _
                OrElse ((oWinInfo.iSeriesID = 4 AndAlso oWinInfo.QV20_Garden_DoorModelAnswer = "Round Top" AndAlso IsVisible(oWinInfo.Q20_Garden_DoorModel)) AndAlso oGa.iGAI = 4 AndAlso oWinInfo.CF_IsTypicalGrillePattern) Then
                ' iGAI 4 uses the same width lookup against a different table, and its result is
                ' also assigned to "Grille Price".
                TempVal = oPriceMods.ContainingUnit.Width
                TempVal = DataAccess.LookupPricingDim("Slider Styl Grille Slimline", "0", TempVal, 0, Nothing, m_iPriceBookID)
                PriceModValue = TempVal
                ' Set the custom pricing value for this price mod container
                oPriceMods.SetPriceModValue("Grille Price", TempVal)
                AddPricingHistory("Grille Price", TempVal, lWinCount, -1, SubUnitTypes.NotSpecified, -1, "=", 77915, PriceModValue, False)
            End If
        Next

#Region "Script Lines that are not inside a provided Score Object"
        ' After the first pass these variables point at the first entries, so each array must have
        ' at least one element. The common block below works on m_CommonPriceMods and passes -1 as
        ' the window index in its history entries.
        oWinInfo = lWinInfos(0)
        oGa = lGaInfos(0)
        oWinSetInfo = lWsInfos(0)
        ' True for Pricebook 9 .VSX file
        If True Then
            ' This block always runs. Each order-wide colour charge is built in two steps: a
            ' custom value counts the unique colours and is stored with "=", then a fixed rate
            ' multiplies that count. Here TempVal holds the factor and PriceModValue holds the
            ' result. Example: 2 unique colour matches give 1022 x 2 = 2044.
            PriceModValue = CustomValue("NoofUniqueColorMatch", _
                                        New CustomPricingValueParam(m_CommonPriceMods, m_iPriceBookID))
            TempVal = PriceModValue
            m_CommonPriceMods.SetPriceModValue("Paint - Color Match", PriceModValue)
            AddPricingHistory("Paint - Color Match", PriceModValue, -1, -1, SubUnitTypes.NotSpecified, -1, "=", 77916, TempVal, False)
            PriceModValue = 0.0
            ' The multiply reads back the count stored three lines earlier, so the two writes to
            ' "Paint - Color Match" must stay in this order.
            PriceModValue = PriceModValue + 1022.0
            TempVal = PriceModValue
            ' start of innermost formula
            PriceModValue *= m_CommonPriceMods.GetPriceModValue("Paint - Color Match")
            ' end of innermost formula
            m_CommonPriceMods.SetPriceModValue("Paint - Color Match", PriceModValue)
            AddPricingHistory("Paint - Color Match", PriceModValue, -1, -1, SubUnitTypes.NotSpecified, -1, "x", 77917, TempVal, False)
            ' Same two steps for reproduction colours. Example: 3 unique colours give 279 x 3 =
            ' 837.
            PriceModValue = CustomValue("NoofUniqueReproductionColors", _
                                        New CustomPricingValueParam(m_CommonPriceMods, m_iPriceBookID))
            TempVal = PriceModValue
            m_CommonPriceMods.SetPriceModValue("Paint - Color Reproduction", PriceModValue)
            AddPricingHistory("Paint - Color Reproduction", PriceModValue, -1, -1, SubUnitTypes.NotSpecified, -1, "=", 77918, TempVal, False)
            PriceModValue = 0.0
            PriceModValue = PriceModValue + 279.0
            TempVal = PriceModValue
            ' start of innermost formula
            PriceModValue *= m_CommonPriceMods.GetPriceModValue("Paint - Color Reproduction")
            ' end of innermost formula
            m_CommonPriceMods.SetPriceModValue("Paint - Color Reproduction", PriceModValue)
            AddPricingHistory("Paint - Color Reproduction", PriceModValue, -1, -1, SubUnitTypes.NotSpecified, -1, "x", 77919, TempVal, False)
        End If
#End Region

#Region "Whole Unit Script Lines that are included in a provided Score Object(s)"
        ' Second pass over the same windows, run after the common charges. It repeats the
        ' window-set search with its own index variables.
        For lWinIndex = 0 To m_Common.Windows.Count - 1
            ' save the Window's specific AdvancedPriceMods collection 
            oPriceMods = m_lUnitPriceMods(lWinIndex)
            ' save the Window's general WindowInfo instance
            oWinInfo = lWinInfos(lWinIndex)
            ' save the GrilleAppInfo object related to the current Window
            oGa = lGaInfos(lWinIndex)
            For setIndex = 0 To m_lWindowsetPriceMods.Count - 1
                If lWsInfos(setIndex).windowSet.Windows.Contains(oWinInfo.oWindow) = True Then
                    oWinSetInfo = lWsInfos(setIndex)
                    Exit For
                End If
            Next
            ' Precedence again. The cambered-top type needs the operating-panel answer to be
            ' neither of the two center-panel options, with its question visible. The round-top
            ' type qualifies on its own through the final OrElse.
            If (oWinInfo.iPType = ProductTypes.Picture_Vent_Cambered_Top AndAlso oWinInfo.QV6_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso IsVisible(oWinInfo.Q6_UnitType_OperatingPanelExteriorView)) _
                AndAlso oWinInfo.QV6_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso IsVisible(oWinInfo.Q6_UnitType_OperatingPanelExteriorView) _
                OrElse oWinInfo.iPType = ProductTypes.Picture_Vent_Round_Top Then
                GeneratePriceMods_PB9_R77045(oWinSetInfo, oWinInfo, _
                     oGa, oPriceMods, lWinIndex)
            End If
            ' String.IsNullOrEmpty guards the IndexOf call. Any product-type text that contains
            ' "Sliding", ignoring case, qualifies, but only outside series 1 and 18.
            If oWinInfo.iSeriesID <> 1 _
                AndAlso Not oWinInfo.iSeriesID = 18 _
                AndAlso Not String.IsNullOrEmpty(oWinInfo.sPType) _
                AndAlso oWinInfo.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
                GeneratePriceMods_PB9_R77046(oWinSetInfo, oWinInfo, _
                     oGa, oPriceMods, lWinIndex)
            End If
            ' R77047 runs for a double-hung unit whose venting answer is "Transom" and whose
            ' question is visible.
            If oWinInfo.iPType = ProductTypes.Double_Hung AndAlso oWinInfo.QV61_UnitType_OperationVentingAnswer = "Transom" AndAlso IsVisible(oWinInfo.Q61_UnitType_OperationVenting) Then
                GeneratePriceMods_PB9_R77047(oWinSetInfo, oWinInfo, _
                     oGa, oPriceMods, lWinIndex)
            End If
            ' R77049 runs for windows whose product type is Not_Specifed.
            If oWinInfo.iPType = ProductTypes.Not_Specifed Then
                GeneratePriceMods_PB9_R77049(oWinSetInfo, oWinInfo, _
                     oGa, oPriceMods, lWinIndex)
            End If
            ' "Custom Template" is set to a flat 392 with "=" whenever the template question is
            ' visible and answered "Yes".
            If (oWinInfo.QV72_UnitType_TemplateRequiredAnswer = "Yes" AndAlso IsVisible(oWinInfo.Q72_UnitType_TemplateRequired)) Then
                PriceModValue = 0.0
                PriceModValue = PriceModValue + 392.0
                TempVal = PriceModValue
                oPriceMods.SetPriceModValue("Custom Template", PriceModValue)
                AddPricingHistory("Custom Template", PriceModValue, lWinIndex, -1, SubUnitTypes.NotSpecified, -1, "=", 77887, TempVal, False)
            End If
            ' R77050 runs for every series except 20, 14 and 16.
            If Not oWinInfo.iSeriesID = 20 AndAlso Not oWinInfo.iSeriesID = 14 AndAlso Not oWinInfo.iSeriesID = 14 AndAlso Not oWinInfo.iSeriesID = 16 Then
                GeneratePriceMods_PB9_R77050(oWinSetInfo, oWinInfo, _
                     oGa, oPriceMods, lWinIndex)
            End If
            ' Shipping
            If (oWinInfo.iPType = ProductTypes.Picture AndAlso oWinInfo.iSeriesID = 1 AndAlso oWinInfo.QV45_UnitType_AssemblyAnswer = "Knocked Down (Frame Assembled, Handle Installed)" AndAlso IsVisible(oWinInfo.Q45_UnitType_Assembly)) Then
                ' A flat 159 is assigned with "=" to "Shipping and Handling", only for a series 1
                ' Picture unit whose assembly answer is the listed one and whose question is
                ' visible.
                PriceModValue = 0.0
                PriceModValue = PriceModValue + 159.0
                TempVal = PriceModValue
                oPriceMods.SetPriceModValue("Shipping and Handling", PriceModValue)
                AddPricingHistory("Shipping and Handling", PriceModValue, lWinIndex, -1, SubUnitTypes.NotSpecified, -1, "=", 77888, TempVal, False)
            End If
        Next
#End Region


    End Sub
    ' END OF PriceBook "Hi-Profile" Script
#End Region


End Class
