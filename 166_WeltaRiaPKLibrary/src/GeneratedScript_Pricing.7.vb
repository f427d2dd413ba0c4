' Computes per-window price modifiers for the windows in m_Common.Windows, writing each result
' into that window's PriceModContainer and logging every change through AddPricingHistory. A
' single method walks a fixed sequence of rules per window; each rule tests answers and dimensions
' on the window's WindowInfo_PB1 and then sets, adds to, subtracts from or multiplies a named
' modifier ("Base Price", "Base Jamb Depth", "Cut Out No Glass", "Glass Moulding"). Later rules
' read what earlier rules wrote, so the order of the blocks decides the final amounts: additions
' land before the quantity and type multipliers that scale them. Some rules defer to
' CustomCondition and CustomValue, and the condition results are cached on the WindowInfo_PB1
' through paired CF_/CFNotSet_ fields.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing
#Region " GeneratePriceMods_PB1_S6 "
    ''' <summary>
    ''' Runs once over all windows; for each window index it reads the container from
    ''' m_lUnitPriceMods and the info objects from lWinInfos and lGaInfos at that same index. Those
    ''' lists must therefore be parallel to m_Common.Windows and at least as long, or the indexing
    ''' throws. Every rule follows one pattern: compute bFormula, and if it holds, derive the rule's
    ''' own amount (dCustPrice), combine it with the stored modifier into dBasePrice, store it, and
    ''' record the operator ("=", "-", "x" or "+"), the rule number, the operand and the result in
    ''' the pricing history.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB1_S6(ByVal wrapProps As WrapInfo_PB1, ByVal lWsInfos() As WindowSetInfo_PB1, _
                                     ByVal lWinInfos() As WindowInfo_PB1, ByVal lGaInfos() As GrilleAppInfo_PB1, ByVal lGlassInfos()() As GlassInfo_PB1)
        ' Holds the operand a rule contributes (a looked-up price, a fixed amount or a
        ' multiplier), passed to AddPricingHistory next to dBasePrice, which by then holds the
        ' combined value actually stored in the container.
        Dim dCustPrice As Single
        Dim dBasePrice As Single ' holds the base price before any formulas are applied
        ' Primary lookup value for DataAccess.LookupPricingAttr; each lookup rule sets it again
        ' before the call, so a value left over from an earlier rule is never used.
        Dim sPVS As String = ""
        ' Dependent lookup value; left empty for most rules and set to the moulding answer only
        ' for the grain upcharge lookups.
        Dim sDepValue As String = String.Empty
        Dim sRuleName As String = "" 'Stores the Pricing rule name
        ' Reused by every rule for its condition; each block assigns it fresh before testing,
        ' except the chained custom-condition blocks, which deliberately narrow the value from the
        ' preceding test.
        Dim bFormula As Boolean
        Dim oPMContainer As PriceModContainer
        Dim winInfo As WindowInfo_PB1
        Dim grilleAppInfo As GrilleAppInfo_PB1
        Dim iWindow As Integer
        Dim iWindowSet As Integer
        Dim wsInfo As WindowSetInfo_PB1 = Nothing
        ' One pass per window index; the rules below never touch another window's container, so
        ' windows are priced independently.
        For iWindow = 0 To m_Common.Windows.Count - 1
            ' The container is fetched once per window and every rule in this pass reads and
            ' writes modifiers on it by string key.
            oPMContainer = m_lUnitPriceMods(iWindow)
            winInfo = lWinInfos(iWindow)
            grilleAppInfo = lGaInfos(iWindow)

            ' The bound comes from m_lWindowsetPriceMods while the elements come from lWsInfos, so
            ' lWsInfos needs at least that many entries.
            For iWindowSet = 0 To m_lWindowsetPriceMods.Count - 1
                ' The first window set whose Windows collection contains this window is chosen;
                ' Exit For stops the search there, so a window listed in several sets gets the
                ' earliest one.
                If lWsInfos(iWindowSet).windowSet.Windows.Contains(winInfo.oWindow) Then
                    wsInfo = lWsInfos(iWindowSet)
                    Exit For
                End If
            Next

            ' For type 39 wider than 24, the height splits the two base price rules: 82.625 or
            ' less takes this one, anything above takes the next, so exactly one fires. A width of
            ' exactly 24 fires neither, and no base price is set here.
            bFormula = ((winInfo.iPType = 39) AndAlso (winInfo.DV67_FrameWidthValue > 24)) AndAlso (winInfo.DV66_FrameHeightValue <= 82.625)
            If (bFormula) Then
                sPVS = CStr(winInfo.iPType)
                sDepValue = String.Empty
                sRuleName = "Structura Base Price 79"
                ' The type number converted to text is the primary lookup value, e.g. "39", with
                ' an empty dependent value; the looked-up amount replaces any earlier Base Price
                ' because the operator is "=".
                dBasePrice = DataAccess.LookupPricingAttr(sRuleName, "0", sPVS, sDepValue, m_iPriceBookId)
                dCustPrice = dBasePrice
                oPMContainer.SetPriceModValue("Base Price", dBasePrice)
                AddPricingHistory("Base Price", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "=", 34434, dCustPrice, False)
            End If

            bFormula = ((winInfo.iPType = 39) AndAlso (winInfo.DV67_FrameWidthValue > 24)) AndAlso (winInfo.DV66_FrameHeightValue > 82.625)
            If (bFormula) Then
                sPVS = CStr(winInfo.iPType)
                sDepValue = String.Empty
                ' Same lookup shape as the rule above, only with a different rule name, chosen
                ' when the height is over 82.625.
                sRuleName = "Structura Base Price 83 or 95"
                dBasePrice = DataAccess.LookupPricingAttr(sRuleName, "0", sPVS, sDepValue, m_iPriceBookId)
                dCustPrice = dBasePrice
                oPMContainer.SetPriceModValue("Base Price", dBasePrice)
                AddPricingHistory("Base Price", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "=", 55962, dCustPrice, False)
            End If

            ' Both ends of the 0 to 5.5 depth range are inclusive, so a depth of 5.5 qualifies and
            ' a negative depth skips the rule.
            bFormula = ((winInfo.iPType = 39) AndAlso (winInfo.QV68_Frame_BaseJambDepthFloatValue <= 5.5)) AndAlso (winInfo.QV68_Frame_BaseJambDepthFloatValue >= 0)
            If (bFormula) Then
                dBasePrice = 0
                ' Built as 0 plus a constant, so dCustPrice records the deduction amount (15)
                ' while dBasePrice is then reused for the result.
                dBasePrice = dBasePrice + 15
                dCustPrice = dBasePrice
                ' Deducts from the Base Jamb Depth already in the container; for example 120
                ' becomes 105. The history records "-" with operand 15 and result 105.
                dBasePrice = oPMContainer.GetPriceModValue("Base Jamb Depth") - dBasePrice
                oPMContainer.SetPriceModValue("Base Jamb Depth", dBasePrice)
                AddPricingHistory("Base Jamb Depth", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "-", 17835, dCustPrice, False)
            End If

            ' Complement of the type 39 rule above for every other type with the same depth range;
            ' the deduction here is 38 instead of 15.
            bFormula = ((winInfo.iPType <> 39) AndAlso (winInfo.QV68_Frame_BaseJambDepthFloatValue <= 5.5)) AndAlso (winInfo.QV68_Frame_BaseJambDepthFloatValue >= 0)
            If (bFormula) Then
                dBasePrice = 0
                dBasePrice = dBasePrice + 38
                dCustPrice = dBasePrice
                dBasePrice = oPMContainer.GetPriceModValue("Base Jamb Depth") - dBasePrice
                oPMContainer.SetPriceModValue("Base Jamb Depth", dBasePrice)
                AddPricingHistory("Base Jamb Depth", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "-", 34436, dCustPrice, False)
            End If

            ' Multipliers for Base Jamb Depth run after the deductions above, so they scale the
            ' reduced value: type 36 with depth 4 and a stored 100 gives (100 - 38) x 2 = 124.
            bFormula = (winInfo.iPType = 36) OrElse (winInfo.iPType = 28) OrElse (winInfo.iPType = 31)
            If (bFormula) Then
                dBasePrice = 0
                dBasePrice = dBasePrice + 2
                dCustPrice = dBasePrice
                dBasePrice = dBasePrice * oPMContainer.GetPriceModValue("Base Jamb Depth")
                oPMContainer.SetPriceModValue("Base Jamb Depth", dBasePrice)
                AddPricingHistory("Base Jamb Depth", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "x", 41959, dCustPrice, False)
            End If

            ' Type 37 triples the stored Base Jamb Depth; the three type tests are disjoint, so at
            ' most one multiplier from this group applies.
            bFormula = (winInfo.iPType = 37)
            If (bFormula) Then
                dBasePrice = 0
                dBasePrice = dBasePrice + 3
                dCustPrice = dBasePrice
                dBasePrice = dBasePrice * oPMContainer.GetPriceModValue("Base Jamb Depth")
                oPMContainer.SetPriceModValue("Base Jamb Depth", dBasePrice)
                AddPricingHistory("Base Jamb Depth", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "x", 41960, dCustPrice, False)
            End If

            ' Type 38 quadruples the stored Base Jamb Depth, completing the 2/3/4 multiplier
            ' group.
            bFormula = (winInfo.iPType = 38)
            If (bFormula) Then
                dBasePrice = 0
                dBasePrice = dBasePrice + 4
                dCustPrice = dBasePrice
                dBasePrice = dBasePrice * oPMContainer.GetPriceModValue("Base Jamb Depth")
                oPMContainer.SetPriceModValue("Base Jamb Depth", dBasePrice)
                AddPricingHistory("Base Jamb Depth", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "x", 41961, dCustPrice, False)
            End If

            ' Door cut-out with a non-custom glass size sets Cut Out No Glass to 30; either of the
            ' two glass family answers qualifies.
            bFormula = (((winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass") AndAlso (winInfo.QV53_DoorPanel_GlassSizeAnswer <> "Custom"))) OrElse (((winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso (winInfo.QV53_DoorPanel_GlassSizeAnswer <> "Custom")))
            If (bFormula) Then
                dBasePrice = 0
                dBasePrice = dBasePrice + 30
                dCustPrice = dBasePrice
                oPMContainer.SetPriceModValue("Cut Out No Glass", dBasePrice)
                AddPricingHistory("Cut Out No Glass", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "=", 8748, dCustPrice, False)
            End If

            ' Custom size, or the custom cut-out location answer on its own, sets 143. Because
            ' this runs after the 30 rule and also uses "=", a non-custom size combined with the
            ' custom location answer ends at 143.
            bFormula = (((winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Bore No Glass") AndAlso (winInfo.QV53_DoorPanel_GlassSizeAnswer = "Custom"))) OrElse (((winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso (winInfo.QV53_DoorPanel_GlassSizeAnswer = "Custom"))) OrElse (winInfo.QV69_DoorPanel_CustomGlassCutOutLocationAnswer = "Custom Glass Cut-Out Location")
            If (bFormula) Then
                dBasePrice = 0
                dBasePrice = dBasePrice + 143
                dCustPrice = dBasePrice
                oPMContainer.SetPriceModValue("Cut Out No Glass", dBasePrice)
                AddPricingHistory("Cut Out No Glass", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "=", 8750, dCustPrice, False)
            End If

            ' Sidelite counterpart of the door rules; it also uses "=", so when both door and
            ' sidelite match, the sidelite amount replaces the door amount instead of adding to
            ' it.
            bFormula = (((winInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass") AndAlso (winInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer <> "Custom"))) OrElse (((winInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso (winInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer <> "Custom")))
            If (bFormula) Then
                dBasePrice = 0
                dBasePrice = dBasePrice + 30
                dCustPrice = dBasePrice
                oPMContainer.SetPriceModValue("Cut Out No Glass", dBasePrice)
                AddPricingHistory("Cut Out No Glass", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "=", 8752, dCustPrice, False)
            End If

            ' Sidelite custom case at 143; as the last "=" rule for this key, it decides the Cut
            ' Out No Glass value whenever it fires.
            bFormula = (((winInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer = "Bore No Glass") AndAlso (winInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer = "Custom"))) OrElse (((winInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso (winInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer = "Custom"))) OrElse (winInfo.QV70_SidelitePanel_SideliteCustomGlassCutOutLocationAnswer = "Custom Glass Cut-Out Location")
            If (bFormula) Then
                dBasePrice = 0
                dBasePrice = dBasePrice + 143
                dCustPrice = dBasePrice
                oPMContainer.SetPriceModValue("Cut Out No Glass", dBasePrice)
                AddPricingHistory("Cut Out No Glass", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "=", 8754, dCustPrice, False)
            End If

            ' Quantity multipliers test the door and sidelite quantity answers together. The 2, 3
            ' and 4 rules are separate Ifs, so a door answer of "2" with a sidelite answer of "3"
            ' multiplies by 2 and then by 3, i.e. x6.
            bFormula = ((winInfo.QV59_DoorPanel_GlassQuantityAnswer = "2")) OrElse ((winInfo.QV60_SidelitePanel_SideliteGlassQuantityAnswer = "2"))
            If (bFormula) Then
                dBasePrice = 0
                dBasePrice = dBasePrice + 2
                dCustPrice = dBasePrice
                ' Multiplies the stored Cut Out No Glass; the history operand is the factor and
                ' the result is the scaled amount.
                dBasePrice = dBasePrice * oPMContainer.GetPriceModValue("Cut Out No Glass")
                oPMContainer.SetPriceModValue("Cut Out No Glass", dBasePrice)
                AddPricingHistory("Cut Out No Glass", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "x", 57184, dCustPrice, False)
            End If

            ' Factor 3 for a quantity answer of "3" on either panel.
            bFormula = ((winInfo.QV59_DoorPanel_GlassQuantityAnswer = "3")) OrElse ((winInfo.QV60_SidelitePanel_SideliteGlassQuantityAnswer = "3"))
            If (bFormula) Then
                dBasePrice = 0
                dBasePrice = dBasePrice + 3
                dCustPrice = dBasePrice
                dBasePrice = dBasePrice * oPMContainer.GetPriceModValue("Cut Out No Glass")
                oPMContainer.SetPriceModValue("Cut Out No Glass", dBasePrice)
                AddPricingHistory("Cut Out No Glass", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "x", 57185, dCustPrice, False)
            End If

            ' Factor 4 for a quantity answer of "4" on either panel.
            bFormula = ((winInfo.QV59_DoorPanel_GlassQuantityAnswer = "4")) OrElse ((winInfo.QV60_SidelitePanel_SideliteGlassQuantityAnswer = "4"))
            If (bFormula) Then
                dBasePrice = 0
                dBasePrice = dBasePrice + 4
                dCustPrice = dBasePrice
                dBasePrice = dBasePrice * oPMContainer.GetPriceModValue("Cut Out No Glass")
                oPMContainer.SetPriceModValue("Cut Out No Glass", dBasePrice)
                AddPricingHistory("Cut Out No Glass", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "x", 57186, dCustPrice, False)
            End If

            ' Type multipliers stack on top of the quantity multipliers: 143 with a quantity of
            ' "2" and type 28 becomes 143 x 2 x 2 = 572.
            bFormula = (winInfo.iPType = 36) OrElse (winInfo.iPType = 31) OrElse (winInfo.iPType = 28)
            If (bFormula) Then
                dBasePrice = 0
                dBasePrice = dBasePrice + 2
                dCustPrice = dBasePrice
                dBasePrice = dBasePrice * oPMContainer.GetPriceModValue("Cut Out No Glass")
                oPMContainer.SetPriceModValue("Cut Out No Glass", dBasePrice)
                AddPricingHistory("Cut Out No Glass", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "x", 20305, dCustPrice, False)
            End If

            ' Type 37 triples Cut Out No Glass after any quantity scaling.
            bFormula = (winInfo.iPType = 37)
            If (bFormula) Then
                dBasePrice = 0
                dBasePrice = dBasePrice + 3
                dCustPrice = dBasePrice
                dBasePrice = dBasePrice * oPMContainer.GetPriceModValue("Cut Out No Glass")
                oPMContainer.SetPriceModValue("Cut Out No Glass", dBasePrice)
                AddPricingHistory("Cut Out No Glass", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "x", 20306, dCustPrice, False)
            End If

            ' Type 38 quadruples Cut Out No Glass after any quantity scaling.
            bFormula = (winInfo.iPType = 38)
            If (bFormula) Then
                dBasePrice = 0
                dBasePrice = dBasePrice + 4
                dCustPrice = dBasePrice
                dBasePrice = dBasePrice * oPMContainer.GetPriceModValue("Cut Out No Glass")
                oPMContainer.SetPriceModValue("Cut Out No Glass", dBasePrice)
                AddPricingHistory("Cut Out No Glass", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "x", 20307, dCustPrice, False)
            End If

            ' Door PVC moulding applies only when the glass family question is visible; the lookup
            ' is keyed by the door glass size and the result is doubled.
            bFormula = ((winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso _
                        IsVisible(winInfo.Q49_DoorPanel_DoorGlassFamily))
            If (bFormula) Then
                sPVS = winInfo.QV53_DoorPanel_GlassSizeAnswer
                sDepValue = String.Empty
                sRuleName = "Glass Moulding PVC White"
                dBasePrice = DataAccess.LookupPricingAttr(sRuleName, "0", sPVS, sDepValue, m_iPriceBookId)
                ' The doubled lookup becomes both operand and result, and "=" discards any Glass
                ' Moulding value stored before this point.
                dBasePrice = dBasePrice * 2
                dCustPrice = dBasePrice
                oPMContainer.SetPriceModValue("Glass Moulding", dBasePrice)
                AddPricingHistory("Glass Moulding", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "=", 15150, dCustPrice, False)
            End If

            ' This adds to the same Glass Moulding key, so a sidelite PVC amount is added to the
            ' door amount.
            bFormula = ((winInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso _
                        IsVisible(winInfo.Q50_SidelitePanel_SideliteGlassFamily))
            If (bFormula) Then
                sPVS = winInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer
                sDepValue = String.Empty
                sRuleName = "Glass Moulding PVC White SL"
                ' Keyed by the sidelite glass size and doubled like the door amount before being
                ' added; for example, door 20 becomes 40, sidelite 15 becomes 30, and the stored
                ' total is 70.
                dBasePrice = DataAccess.LookupPricingAttr(sRuleName, "0", sPVS, sDepValue, m_iPriceBookId)
                dBasePrice = dBasePrice * 2
                dCustPrice = dBasePrice
                dBasePrice = dBasePrice + oPMContainer.GetPriceModValue("Glass Moulding")
                oPMContainer.SetPriceModValue("Glass Moulding", dBasePrice)
                AddPricingHistory("Glass Moulding", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "+", 35197, dCustPrice, False)
            End If

            ' Aluminum exterior moulding for the door adds a single, undoubled lookup to Glass
            ' Moulding; unlike the PVC rule it does not check question visibility.
            bFormula = (winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso _
                       (winInfo.QV37_DoorPanel_GlassMouldingAnswer = "PVC Interior / Aluminum Ext")
            If (bFormula) Then
                sPVS = winInfo.QV53_DoorPanel_GlassSizeAnswer
                sDepValue = String.Empty
                sRuleName = "Glass Moulding Ext Aluminum - White"
                dBasePrice = DataAccess.LookupPricingAttr(sRuleName, "0", sPVS, sDepValue, m_iPriceBookId)
                dCustPrice = dBasePrice
                dBasePrice = dBasePrice + oPMContainer.GetPriceModValue("Glass Moulding")
                oPMContainer.SetPriceModValue("Glass Moulding", dBasePrice)
                AddPricingHistory("Glass Moulding", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "+", 57190, dCustPrice, False)
            End If

            ' Sidelite counterpart of the aluminum exterior lookup, keyed by the sidelite glass
            ' size and added to the running Glass Moulding total.
            bFormula = (winInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso _
                       (winInfo.QV40_SidelitePanel_SideliteGlassMouldingAnswer = "PVC Interior / Aluminum Ext")
            If (bFormula) Then
                sPVS = winInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer
                sDepValue = String.Empty
                sRuleName = "Glass Moulding Ext Aluminum - White Sidelite"
                dBasePrice = DataAccess.LookupPricingAttr(sRuleName, "0", sPVS, sDepValue, m_iPriceBookId)
                dCustPrice = dBasePrice
                dBasePrice = dBasePrice + oPMContainer.GetPriceModValue("Glass Moulding")
                oPMContainer.SetPriceModValue("Glass Moulding", dBasePrice)
                AddPricingHistory("Glass Moulding", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "+", 57191, dCustPrice, False)
            End If

            ' Door path of the PVC custom price: type other than 39, and a glass size containing
            ' none of Round, Arch, OVAL, Scroll, Half or Camber in any letter case, so "half moon"
            ' is excluded. An empty or null size passes, because each exclusion needs a non-empty
            ' string.
            bFormula = (winInfo.iPType <> 39) AndAlso _
                       Not (Not String.IsNullOrEmpty(winInfo.QV53_DoorPanel_GlassSizeAnswer) AndAlso winInfo.QV53_DoorPanel_GlassSizeAnswer.IndexOf("Round", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso _
                       Not (Not String.IsNullOrEmpty(winInfo.QV53_DoorPanel_GlassSizeAnswer) AndAlso winInfo.QV53_DoorPanel_GlassSizeAnswer.IndexOf("Arch", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso _
                       Not (Not String.IsNullOrEmpty(winInfo.QV53_DoorPanel_GlassSizeAnswer) AndAlso winInfo.QV53_DoorPanel_GlassSizeAnswer.IndexOf("OVAL", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso _
                       Not (Not String.IsNullOrEmpty(winInfo.QV53_DoorPanel_GlassSizeAnswer) AndAlso winInfo.QV53_DoorPanel_GlassSizeAnswer.IndexOf("Scroll", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso _
                       Not (Not String.IsNullOrEmpty(winInfo.QV53_DoorPanel_GlassSizeAnswer) AndAlso winInfo.QV53_DoorPanel_GlassSizeAnswer.IndexOf("Half", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso _
                       Not (Not String.IsNullOrEmpty(winInfo.QV53_DoorPanel_GlassSizeAnswer) AndAlso winInfo.QV53_DoorPanel_GlassSizeAnswer.IndexOf("Camber", StringComparison.InvariantCultureIgnoreCase) >= 0)
            If (bFormula) Then
                ' The custom condition is evaluated at most once per WindowInfo_PB1; the result is
                ' stored in the CF_ field and the CFNotSet_ flag is cleared, so later blocks in
                ' this method read the stored result instead of calling CustomCondition again.
                If winInfo.CFNotSet_AllQAnsweredQG_DoorPanel Then
                    winInfo.CF_AllQAnsweredQG_DoorPanel = CustomCondition("AllQAnsweredQG_DoorPanel", New CustomPricingConditionParam(oPMContainer, m_iPriceBookId))
                    winInfo.CFNotSet_AllQAnsweredQG_DoorPanel = False
                End If
                ' Narrows bFormula to the cached condition, so the next check runs only when the
                ' door question group condition held.
                bFormula = winInfo.CF_AllQAnsweredQG_DoorPanel
            End If
            If (bFormula) Then
                ' Shared with all later moulding rules: once evaluated, the same stored result is
                ' reused by every block that checks it, even after Glass Moulding has been changed
                ' in the container.
                If winInfo.CFNotSet_IsPModNotDefined_GlassMoulding Then
                    winInfo.CF_IsPModNotDefined_GlassMoulding = CustomCondition("IsPModNotDefined_GlassMoulding", New CustomPricingConditionParam(oPMContainer, m_iPriceBookId))
                    winInfo.CFNotSet_IsPModNotDefined_GlassMoulding = False
                End If
                bFormula = winInfo.CF_IsPModNotDefined_GlassMoulding
            End If
            ' Falls back to the sidelite path only when the door chain failed; since that path
            ' requires type 39 and the door path requires any other type, each window is judged by
            ' exactly one panel.
            If Not (bFormula) Then
                ' Same six-word shape filter as the door path, applied to the sidelite glass size.
                bFormula = (winInfo.iPType = 39) AndAlso _
                           Not (Not String.IsNullOrEmpty(winInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer) AndAlso winInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("Round", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso _
                           Not (Not String.IsNullOrEmpty(winInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer) AndAlso winInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("OVAL", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso _
                           Not (Not String.IsNullOrEmpty(winInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer) AndAlso winInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("Arch", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso _
                           Not (Not String.IsNullOrEmpty(winInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer) AndAlso winInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("Scroll", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso _
                           Not (Not String.IsNullOrEmpty(winInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer) AndAlso winInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("Half", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso _
                           Not (Not String.IsNullOrEmpty(winInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer) AndAlso winInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("Camber", StringComparison.InvariantCultureIgnoreCase) >= 0)
                If (bFormula) Then
                    If winInfo.CFNotSet_AllQAnsweredQG_SidelitePanel Then
                        winInfo.CF_AllQAnsweredQG_SidelitePanel = CustomCondition("AllQAnsweredQG_SidelitePanel", New CustomPricingConditionParam(oPMContainer, m_iPriceBookId))
                        winInfo.CFNotSet_AllQAnsweredQG_SidelitePanel = False
                    End If
                    bFormula = winInfo.CF_AllQAnsweredQG_SidelitePanel
                End If
                If (bFormula) Then
                    If winInfo.CFNotSet_IsPModNotDefined_GlassMoulding Then
                        winInfo.CF_IsPModNotDefined_GlassMoulding = CustomCondition("IsPModNotDefined_GlassMoulding", New CustomPricingConditionParam(oPMContainer, m_iPriceBookId))
                        winInfo.CFNotSet_IsPModNotDefined_GlassMoulding = False
                    End If
                    bFormula = winInfo.CF_IsPModNotDefined_GlassMoulding
                End If
            End If
            ' Uses "=", so the custom PVC price replaces everything the lookups above accumulated
            ' in Glass Moulding: a stored 70 and a custom value of 55 leave 55.
            If (bFormula) Then
                dBasePrice = CustomValue("GetPVCGlassMouldingPrice", New CustomPricingValueParam(oPMContainer, m_iPriceBookId))
                dCustPrice = dBasePrice
                oPMContainer.SetPriceModValue("Glass Moulding", dBasePrice)
                AddPricingHistory("Glass Moulding", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "=", 57193, dCustPrice, False)
            End If

            ' Same panel split and shape filter as the PVC rule above, with the added requirement
            ' that the moulding answer is neither "Unanswered" nor the aluminum option.
            bFormula = (winInfo.iPType <> 39) AndAlso _
                       Not (Not String.IsNullOrEmpty(winInfo.QV53_DoorPanel_GlassSizeAnswer) AndAlso winInfo.QV53_DoorPanel_GlassSizeAnswer.IndexOf("Round", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso _
                       Not (Not String.IsNullOrEmpty(winInfo.QV53_DoorPanel_GlassSizeAnswer) AndAlso winInfo.QV53_DoorPanel_GlassSizeAnswer.IndexOf("Arch", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso _
                       Not (Not String.IsNullOrEmpty(winInfo.QV53_DoorPanel_GlassSizeAnswer) AndAlso winInfo.QV53_DoorPanel_GlassSizeAnswer.IndexOf("OVAL", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso _
                       Not (Not String.IsNullOrEmpty(winInfo.QV53_DoorPanel_GlassSizeAnswer) AndAlso winInfo.QV53_DoorPanel_GlassSizeAnswer.IndexOf("Scroll", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso _
                       Not (Not String.IsNullOrEmpty(winInfo.QV53_DoorPanel_GlassSizeAnswer) AndAlso winInfo.QV53_DoorPanel_GlassSizeAnswer.IndexOf("Half", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso _
                       Not (Not String.IsNullOrEmpty(winInfo.QV53_DoorPanel_GlassSizeAnswer) AndAlso winInfo.QV53_DoorPanel_GlassSizeAnswer.IndexOf("Camber", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso _
                       (winInfo.QV37_DoorPanel_GlassMouldingAnswer <> "Unanswered") AndAlso _
                       (winInfo.QV37_DoorPanel_GlassMouldingAnswer <> "PVC Interior / Aluminum Ext")
            If (bFormula) Then
                If winInfo.CFNotSet_AllQAnsweredQG_DoorPanel Then
                    winInfo.CF_AllQAnsweredQG_DoorPanel = CustomCondition("AllQAnsweredQG_DoorPanel", New CustomPricingConditionParam(oPMContainer, m_iPriceBookId))
                    winInfo.CFNotSet_AllQAnsweredQG_DoorPanel = False
                End If
                bFormula = winInfo.CF_AllQAnsweredQG_DoorPanel
            End If
            If (bFormula) Then
                If winInfo.CFNotSet_IsPModNotDefined_GlassMoulding Then
                    winInfo.CF_IsPModNotDefined_GlassMoulding = CustomCondition("IsPModNotDefined_GlassMoulding", New CustomPricingConditionParam(oPMContainer, m_iPriceBookId))
                    winInfo.CFNotSet_IsPModNotDefined_GlassMoulding = False
                End If
                bFormula = winInfo.CF_IsPModNotDefined_GlassMoulding
            End If
            ' Sidelite fallback, again reachable with a true result only for type 39, adding the
            ' same two sidelite moulding answer exclusions.
            If Not (bFormula) Then
                bFormula = (winInfo.iPType = 39) AndAlso _
                           Not (Not String.IsNullOrEmpty(winInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer) AndAlso winInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("Round", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso _
                           Not (Not String.IsNullOrEmpty(winInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer) AndAlso winInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("Arch", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso _
                           Not (Not String.IsNullOrEmpty(winInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer) AndAlso winInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("OVAL", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso _
                           Not (Not String.IsNullOrEmpty(winInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer) AndAlso winInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("Scroll", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso _
                           Not (Not String.IsNullOrEmpty(winInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer) AndAlso winInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("Half", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso _
                           Not (Not String.IsNullOrEmpty(winInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer) AndAlso winInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer.IndexOf("Camber", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso _
                           (winInfo.QV40_SidelitePanel_SideliteGlassMouldingAnswer <> "Unanswered") AndAlso _
                           (winInfo.QV40_SidelitePanel_SideliteGlassMouldingAnswer <> "PVC Interior / Aluminum Ext")
                If (bFormula) Then
                    If winInfo.CFNotSet_AllQAnsweredQG_SidelitePanel Then
                        winInfo.CF_AllQAnsweredQG_SidelitePanel = CustomCondition("AllQAnsweredQG_SidelitePanel", New CustomPricingConditionParam(oPMContainer, m_iPriceBookId))
                        winInfo.CFNotSet_AllQAnsweredQG_SidelitePanel = False
                    End If
                    bFormula = winInfo.CF_AllQAnsweredQG_SidelitePanel
                End If
                If (bFormula) Then
                    If winInfo.CFNotSet_IsPModNotDefined_GlassMoulding Then
                        winInfo.CF_IsPModNotDefined_GlassMoulding = CustomCondition("IsPModNotDefined_GlassMoulding", New CustomPricingConditionParam(oPMContainer, m_iPriceBookId))
                        winInfo.CFNotSet_IsPModNotDefined_GlassMoulding = False
                    End If
                    bFormula = winInfo.CF_IsPModNotDefined_GlassMoulding
                End If
            End If
            ' This rule adds the same custom PVC price again; when the previous "=" rule also
            ' fired with 55, the stored value becomes 110.
            If (bFormula) Then
                dBasePrice = CustomValue("GetPVCGlassMouldingPrice", New CustomPricingValueParam(oPMContainer, m_iPriceBookId))
                dCustPrice = dBasePrice
                dBasePrice = dBasePrice + oPMContainer.GetPriceModValue("Glass Moulding")
                oPMContainer.SetPriceModValue("Glass Moulding", dBasePrice)
                AddPricingHistory("Glass Moulding", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "+", 57196, dCustPrice, False)
            End If

            ' The aluminum custom price uses the same door/sidelite split but no shape filter; the
            ' panel's moulding answer must be the aluminum option.
            bFormula = (winInfo.iPType <> 39) AndAlso (winInfo.QV37_DoorPanel_GlassMouldingAnswer = "PVC Interior / Aluminum Ext")
            If (bFormula) Then
                If winInfo.CFNotSet_AllQAnsweredQG_DoorPanel Then
                    winInfo.CF_AllQAnsweredQG_DoorPanel = CustomCondition("AllQAnsweredQG_DoorPanel", New CustomPricingConditionParam(oPMContainer, m_iPriceBookId))
                    winInfo.CFNotSet_AllQAnsweredQG_DoorPanel = False
                End If
                bFormula = winInfo.CF_AllQAnsweredQG_DoorPanel
            End If
            If (bFormula) Then
                If winInfo.CFNotSet_IsPModNotDefined_GlassMoulding Then
                    winInfo.CF_IsPModNotDefined_GlassMoulding = CustomCondition("IsPModNotDefined_GlassMoulding", New CustomPricingConditionParam(oPMContainer, m_iPriceBookId))
                    winInfo.CFNotSet_IsPModNotDefined_GlassMoulding = False
                End If
                bFormula = winInfo.CF_IsPModNotDefined_GlassMoulding
            End If
            If Not (bFormula) Then
                ' Sidelite fallback for type 39 windows whose sidelite moulding answer is the
                ' aluminum option.
                bFormula = (winInfo.iPType = 39) AndAlso (winInfo.QV40_SidelitePanel_SideliteGlassMouldingAnswer = "PVC Interior / Aluminum Ext")
                If (bFormula) Then
                    If winInfo.CFNotSet_AllQAnsweredQG_SidelitePanel Then
                        winInfo.CF_AllQAnsweredQG_SidelitePanel = CustomCondition("AllQAnsweredQG_SidelitePanel", New CustomPricingConditionParam(oPMContainer, m_iPriceBookId))
                        winInfo.CFNotSet_AllQAnsweredQG_SidelitePanel = False
                    End If
                    bFormula = winInfo.CF_AllQAnsweredQG_SidelitePanel
                End If
                If (bFormula) Then
                    If winInfo.CFNotSet_IsPModNotDefined_GlassMoulding Then
                        winInfo.CF_IsPModNotDefined_GlassMoulding = CustomCondition("IsPModNotDefined_GlassMoulding", New CustomPricingConditionParam(oPMContainer, m_iPriceBookId))
                        winInfo.CFNotSet_IsPModNotDefined_GlassMoulding = False
                    End If
                    bFormula = winInfo.CF_IsPModNotDefined_GlassMoulding
                End If
            End If
            If (bFormula) Then
                ' The custom aluminum price is added to the running total, so it accumulates with
                ' the PVC amounts set above.
                dBasePrice = CustomValue("GetAluminumGlassMouldingPrice", New CustomPricingValueParam(oPMContainer, m_iPriceBookId))
                dCustPrice = dBasePrice
                dBasePrice = dBasePrice + oPMContainer.GetPriceModValue("Glass Moulding")
                oPMContainer.SetPriceModValue("Glass Moulding", dBasePrice)
                AddPricingHistory("Glass Moulding", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "+", 57195, dCustPrice, False)
            End If

            ' AndAlso binds tighter than OrElse, so there are three alternatives: paint on both
            ' sides, exterior-only paint in one colour, or different exterior colours with a white
            ' moulding colour. The third alternative does not check the paint answer at all.
            bFormula = ((winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso _
                        (winInfo.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)")) OrElse _
                        (((winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso _
                        (winInfo.QV42_ColorFinish_PaintAnswer = "Exterior")) AndAlso _
                        (winInfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color")) OrElse _
                        (((winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso _
                        (winInfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors")) AndAlso _
                        (winInfo.QV71_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer = "White #141"))
            If (bFormula) Then
                dBasePrice = 0
                ' A flat 38 is added to Glass Moulding for the exterior paint on the door
                ' moulding.
                dBasePrice = dBasePrice + 38
                dCustPrice = dBasePrice
                dBasePrice = dBasePrice + oPMContainer.GetPriceModValue("Glass Moulding")
                oPMContainer.SetPriceModValue("Glass Moulding", dBasePrice)
                AddPricingHistory("Glass Moulding", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "+", 35204, dCustPrice, False)
            End If

            ' Exterior paint upcharge for the sidelite, with the same three alternatives as the
            ' door; door and sidelite can both fire, adding 38 each.
            bFormula = ((winInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso _
                        (winInfo.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)")) OrElse _
                        (((winInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso _
                        (winInfo.QV42_ColorFinish_PaintAnswer = "Exterior")) AndAlso _
                        (winInfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color")) OrElse _
                        (((winInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso _
                        (winInfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors")) AndAlso _
                        (winInfo.QV71_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer = "White #141"))
            If (bFormula) Then
                dBasePrice = 0
                dBasePrice = dBasePrice + 38
                dCustPrice = dBasePrice
                dBasePrice = dBasePrice + oPMContainer.GetPriceModValue("Glass Moulding")
                oPMContainer.SetPriceModValue("Glass Moulding", dBasePrice)
                AddPricingHistory("Glass Moulding", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "+", 35218, dCustPrice, False)
            End If

            ' Interior counterpart. A paint answer of "Yes (Exterior and Interior Same)" satisfies
            ' both the exterior and the interior door rules, so a door cut-out with that answer
            ' adds 38 + 38 = 76.
            bFormula = ((winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso _
                        (winInfo.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)")) OrElse _
                        (((winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso _
                        (winInfo.QV42_ColorFinish_PaintAnswer = "Interior")) AndAlso _
                        (winInfo.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color")) OrElse _
                        (((winInfo.QV49_DoorPanel_DoorGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso _
                        (winInfo.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors")) AndAlso _
                        (winInfo.QV72_ColorFinish_InteriorGlassMouldingPaintColorsAnswer = "White #141"))
            If (bFormula) Then
                dBasePrice = 0
                dBasePrice = dBasePrice + 38
                dCustPrice = dBasePrice
                dBasePrice = dBasePrice + oPMContainer.GetPriceModValue("Glass Moulding")
                oPMContainer.SetPriceModValue("Glass Moulding", dBasePrice)
                AddPricingHistory("Glass Moulding", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "+", 35211, dCustPrice, False)
            End If

            ' Interior paint upcharge for the sidelite; with paint on both sides, a window with
            ' cut-outs on both panels collects four 38 additions, 152 in total.
            bFormula = ((winInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso _
                        (winInfo.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)")) OrElse _
                        (((winInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso _
                        (winInfo.QV42_ColorFinish_PaintAnswer = "Interior")) AndAlso _
                        (winInfo.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color")) OrElse _
                        (((winInfo.QV50_SidelitePanel_SideliteGlassFamilyAnswer = "Cut Out - No Glass, With Glass Moulding") AndAlso _
                        (winInfo.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors")) AndAlso _
                        (winInfo.QV72_ColorFinish_InteriorGlassMouldingPaintColorsAnswer = "White #141"))
            If (bFormula) Then
                dBasePrice = 0
                dBasePrice = dBasePrice + 38
                dCustPrice = dBasePrice
                dBasePrice = dBasePrice + oPMContainer.GetPriceModValue("Glass Moulding")
                oPMContainer.SetPriceModValue("Glass Moulding", dBasePrice)
                AddPricingHistory("Glass Moulding", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "+", 35225, dCustPrice, False)
            End If

            ' Each alternative combines the type test (not 39), one of four textured moulding
            ' answers and the question's visibility; only these four answer strings qualify.
            bFormula = ((winInfo.iPType <> 39) AndAlso (winInfo.QV37_DoorPanel_GlassMouldingAnswer = "Mastergrain Textured C/M") AndAlso _
                        (IsVisible(winInfo.Q37_DoorPanel_GlassMoulding) = True) OrElse _
                        ((winInfo.iPType <> 39) AndAlso (winInfo.QV37_DoorPanel_GlassMouldingAnswer = "Mastergrain Textured Oak") AndAlso _
                        (IsVisible(winInfo.Q37_DoorPanel_GlassMoulding) = True) OrElse _
                        ((winInfo.iPType <> 39) AndAlso (winInfo.QV37_DoorPanel_GlassMouldingAnswer = "Mastergrain Textured Adler") AndAlso _
                        (IsVisible(winInfo.Q37_DoorPanel_GlassMoulding) = True) OrElse _
                        ((winInfo.iPType <> 39) AndAlso (winInfo.QV37_DoorPanel_GlassMouldingAnswer = "Mastergrain Textured Fir") AndAlso _
                        (IsVisible(winInfo.Q37_DoorPanel_GlassMoulding) = True)))))
            If (bFormula) Then
                sPVS = winInfo.QV53_DoorPanel_GlassSizeAnswer
                ' Unlike the other lookups, the moulding answer is passed as the dependent value,
                ' so the upcharge depends on both the glass size and the chosen moulding.
                sDepValue = winInfo.QV37_DoorPanel_GlassMouldingAnswer
                sRuleName = "Mastergrain Glass Moulding upcharge Door"
                dBasePrice = DataAccess.LookupPricingAttr(sRuleName, "0", sPVS, sDepValue, m_iPriceBookId)
                dCustPrice = dBasePrice
                dBasePrice = dBasePrice + oPMContainer.GetPriceModValue("Glass Moulding")
                oPMContainer.SetPriceModValue("Glass Moulding", dBasePrice)
                AddPricingHistory("Glass Moulding", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "+", 76978, dCustPrice, False)
            End If

            ' Sidelite grain upcharge, limited to type 39 and to a visible sidelite moulding
            ' question, mirroring the door rule's type split.
            bFormula = ((winInfo.iPType = 39) AndAlso (winInfo.QV40_SidelitePanel_SideliteGlassMouldingAnswer = "Mastergrain Textured C/M") AndAlso _
                        (IsVisible(winInfo.Q40_SidelitePanel_SideliteGlassMoulding) = True) OrElse _
                        ((winInfo.iPType = 39) AndAlso (winInfo.QV40_SidelitePanel_SideliteGlassMouldingAnswer = "Mastergrain Textured Oak") AndAlso _
                        (IsVisible(winInfo.Q40_SidelitePanel_SideliteGlassMoulding) = True) OrElse _
                        ((winInfo.iPType = 39) AndAlso (winInfo.QV40_SidelitePanel_SideliteGlassMouldingAnswer = "Mastergrain Textured Adler") AndAlso _
                        (IsVisible(winInfo.Q40_SidelitePanel_SideliteGlassMoulding) = True) OrElse _
                        ((winInfo.iPType = 39) AndAlso (winInfo.QV40_SidelitePanel_SideliteGlassMouldingAnswer = "Mastergrain Textured Fir") AndAlso _
                        (IsVisible(winInfo.Q40_SidelitePanel_SideliteGlassMoulding) = True)))))
            If (bFormula) Then
                sPVS = winInfo.QV56_SidelitePanel_SideliteGlassSizeAnswer
                sDepValue = winInfo.QV40_SidelitePanel_SideliteGlassMouldingAnswer
                sRuleName = "Mastergrain Glass Moulding upcharge Sidelite"
                ' Keyed by the sidelite glass size with the sidelite moulding answer as the
                ' dependent value, then added to the running total.
                dBasePrice = DataAccess.LookupPricingAttr(sRuleName, "0", sPVS, sDepValue, m_iPriceBookId)
                dCustPrice = dBasePrice
                dBasePrice = dBasePrice + oPMContainer.GetPriceModValue("Glass Moulding")
                oPMContainer.SetPriceModValue("Glass Moulding", dBasePrice)
                AddPricingHistory("Glass Moulding", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "+", 76979, dCustPrice, False)
            End If

            ' Glass Moulding quantity multipliers run after every addition above, so all moulding,
            ' paint and upcharge amounts are scaled together; as with Cut Out No Glass, the 2, 3
            ' and 4 rules can stack.
            bFormula = ((winInfo.QV59_DoorPanel_GlassQuantityAnswer = "2")) OrElse ((winInfo.QV60_SidelitePanel_SideliteGlassQuantityAnswer = "2"))
            If (bFormula) Then
                dBasePrice = 0
                dBasePrice = dBasePrice + 2
                dCustPrice = dBasePrice
                dBasePrice = dBasePrice * oPMContainer.GetPriceModValue("Glass Moulding")
                oPMContainer.SetPriceModValue("Glass Moulding", dBasePrice)
                AddPricingHistory("Glass Moulding", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "x", 57187, dCustPrice, False)
            End If

            ' Factor 3 for a quantity answer of "3" on either panel, applied to the whole
            ' accumulated Glass Moulding amount.
            bFormula = ((winInfo.QV59_DoorPanel_GlassQuantityAnswer = "3")) OrElse ((winInfo.QV60_SidelitePanel_SideliteGlassQuantityAnswer = "3"))
            If (bFormula) Then
                dBasePrice = 0
                dBasePrice = dBasePrice + 3
                dCustPrice = dBasePrice
                dBasePrice = dBasePrice * oPMContainer.GetPriceModValue("Glass Moulding")
                oPMContainer.SetPriceModValue("Glass Moulding", dBasePrice)
                AddPricingHistory("Glass Moulding", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "x", 57188, dCustPrice, False)
            End If

            ' Factor 4 for a quantity answer of "4" on either panel.
            bFormula = ((winInfo.QV59_DoorPanel_GlassQuantityAnswer = "4")) OrElse ((winInfo.QV60_SidelitePanel_SideliteGlassQuantityAnswer = "4"))
            If (bFormula) Then
                dBasePrice = 0
                dBasePrice = dBasePrice + 4
                dCustPrice = dBasePrice
                dBasePrice = dBasePrice * oPMContainer.GetPriceModValue("Glass Moulding")
                oPMContainer.SetPriceModValue("Glass Moulding", dBasePrice)
                AddPricingHistory("Glass Moulding", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "x", 57189, dCustPrice, False)
            End If

            ' Only types 36, 31 and 28 get a type multiplier for Glass Moulding in this method; 37
            ' and 38 have none here. Example: 50 with a quantity of "3" and type 36 ends at 50 x 3
            ' x 2 = 300.
            bFormula = (winInfo.iPType = 36) OrElse (winInfo.iPType = 31) OrElse (winInfo.iPType = 28)
            If (bFormula) Then
                dBasePrice = 0
                dBasePrice = dBasePrice + 2
                dCustPrice = dBasePrice
                dBasePrice = dBasePrice * oPMContainer.GetPriceModValue("Glass Moulding")
                oPMContainer.SetPriceModValue("Glass Moulding", dBasePrice)
                AddPricingHistory("Glass Moulding", dBasePrice, iWindow, _
                      -1, SubUnitTypes.oNA, -1, "x", 57037, dCustPrice, False)
            End If

        Next
    End Sub
#End Region

End Class
