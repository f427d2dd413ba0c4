' Applies a fixed sequence of price-modifier rules for one window, setting or scaling named
' modifiers in its PriceModContainer (hinge, finial, contour glass moulding, edge cap, latch
' preparation, strike prep and security plate) from the window's option answers, product type and
' series. Each rule first runs cheap property comparisons, and only then consults the
' Has3SophisticaOptions custom condition, which is evaluated lazily and cached on winProps through
' the CFNotSet_ / CF_ field pair. Rules logged with "=" store an absolute amount, while rules
' logged with "x" multiply the value the container already holds. For that reason each modifier's
' "=" rule sits before its "x" rules. Every container write is paired with an AddPricingHistory
' call that records the operator and operand.
Imports System.Math
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.VSAPKLibrary
Imports WeltaRia.PKLibrary.PK35
Imports WeltaRia.PKLibrary.PK1

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' The body reads only winProps, winPMC, iUnit and the inherited m_iPriceBookID; wrapProps,
    ''' wsProps and gaProps are passed in but not referenced. Side effects are writes to named
    ''' modifiers in winPMC, history entries, and the cached custom-condition fields on winProps.
    ''' Rules run strictly top to bottom, and a later "=" rule for the same modifier replaces
    ''' whatever an earlier rule stored.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB1_S1(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' fAmount is the operand written to the history, and fValue is the result stored in the
        ' container. For "=" rules the two are equal. For "x" rules fAmount keeps the bare factor
        ' and fValue becomes the factor times the modifier's current value.
        Dim fAmount As Single
        Dim fValue As Single
        ' These three lookup strings are used only by the hinge price lookup; the other rules use
        ' literal amounts.
        Dim lookupVal1 As String = ""
        Dim lookupVal2 As String = ""
        Dim lookupVal3 As String = ""
        ' bApply is reassigned at the start of each rule, so one rule's outcome carries over only
        ' into the "If Not bApply" alternatives that belong to that same rule.
        Dim bApply As Boolean

        ' Deluxe hinge price lookup
        bApply = winProps.iPType <> ProductTypes.DoorSliding AndAlso winProps.iSeriesID = 14 AndAlso winProps.QV84_Hardware_HingeTypeAnswer <> "None" AndAlso winProps.QV84_Hardware_HingeTypeAnswer <> "Unanswered" AndAlso winProps.QV84_Hardware_HingeTypeAnswer <> "Stainless Steel ball-bearing (US32D)" AndAlso winProps.QV84_Hardware_HingeTypeAnswer <> "Brass Spring Loaded" AndAlso winProps.QV84_Hardware_HingeTypeAnswer <> "Silver Spring Loaded"
        ' The custom condition is consulted only after the property tests pass, so windows outside
        ' these product types or series never trigger its evaluation.
        If bApply Then
            ' Lazy cache. CustomCondition runs only while CFNotSet_Has3SophisticaOptions is True.
            ' Clearing the flag afterwards makes every later rule reuse CF_Has3SophisticaOptions,
            ' so within one call the condition is computed at most once. Removing the flag reset
            ' would re-evaluate it in every rule.
            If winProps.CFNotSet_Has3SophisticaOptions Then
                ' The condition receives a fresh parameter object holding this window's modifier
                ' container and the current price book, so its result can depend on modifiers set
                ' before this method runs.
                winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_Has3SophisticaOptions = False
            End If
            ' A False cached condition cancels the rule even though every property test passed;
            ' this gate is the same in every rule below.
            bApply = winProps.CF_Has3SophisticaOptions
        End If
        If bApply Then
            lookupVal1 = winProps.QV84_Hardware_HingeTypeAnswer
            lookupVal2 = String.Empty
            lookupVal3 = "Sophistica Deluxe Hinges"
            ' The lookup is keyed by the chosen hinge answer, an empty second value, a fixed table
            ' name and the constant "0", scoped to the current price book. The returned number is
            ' used as-is, with no scaling.
            fValue = DataAccess.LookupPricingAttr(lookupVal3, "0", lookupVal1, lookupVal2, m_iPriceBookID)
            fAmount = fValue

            ' This is the base "=" write for Hinge Price. The multiplier rules that follow read it
            ' back, so it has to come before them.
            winPMC.SetPriceModValue("Hinge Price", fValue)
            ' The "=" operator and fAmount equal to fValue mark this entry as an absolute set
            ' rather than a scaling step.
            AddPricingHistory("Hinge Price", fValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "=", 56374, fAmount, False)
        End If

        ' This starts a multiplier chain for French hinged, French fixed and passage doors. Unlike
        ' the base rule it does not exclude the "None" or "Unanswered" hinge answers. It excludes
        ' only the three named hinge finishes.
        bApply = winProps.iPType = ProductTypes.FrenchDoorHinged AndAlso winProps.iSeriesID = 14 AndAlso winProps.QV84_Hardware_HingeTypeAnswer <> "Stainless Steel ball-bearing (US32D)" AndAlso winProps.QV84_Hardware_HingeTypeAnswer <> "Brass Spring Loaded" AndAlso winProps.QV84_Hardware_HingeTypeAnswer <> "Silver Spring Loaded"
        If bApply Then
            If winProps.CFNotSet_Has3SophisticaOptions Then
                winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_Has3SophisticaOptions = False
            End If
            bApply = winProps.CF_Has3SophisticaOptions
        End If
        ' Each "If Not bApply" block is an OR alternative. It is tried only when every earlier
        ' alternative failed, either on its property tests or on the cached condition. The three
        ' product types can't match at once because iPType holds a single value.
        If Not bApply Then
            bApply = winProps.iPType = ProductTypes.FrenchDoorFixed AndAlso winProps.iSeriesID = 14 AndAlso winProps.QV84_Hardware_HingeTypeAnswer <> "Stainless Steel ball-bearing (US32D)" AndAlso winProps.QV84_Hardware_HingeTypeAnswer <> "Brass Spring Loaded" AndAlso winProps.QV84_Hardware_HingeTypeAnswer <> "Silver Spring Loaded"
            If bApply Then
                If winProps.CFNotSet_Has3SophisticaOptions Then
                    winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_Has3SophisticaOptions = False
                End If
                bApply = winProps.CF_Has3SophisticaOptions
            End If
        End If
        If Not bApply Then
            bApply = winProps.iPType = ProductTypes.DoorPassage AndAlso winProps.iSeriesID = 14 AndAlso winProps.QV84_Hardware_HingeTypeAnswer <> "Stainless Steel ball-bearing (US32D)" AndAlso winProps.QV84_Hardware_HingeTypeAnswer <> "Brass Spring Loaded" AndAlso winProps.QV84_Hardware_HingeTypeAnswer <> "Silver Spring Loaded"
            If bApply Then
                If winProps.CFNotSet_Has3SophisticaOptions Then
                    winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_Has3SophisticaOptions = False
                End If
                bApply = winProps.CF_Has3SophisticaOptions
            End If
        End If
        ' The factor is built as 0 + 2, then multiplied by the stored price. For example, a
        ' looked-up hinge price of 12.5 on a French hinged door becomes 2 × 12.5 = 25. The history
        ' records fAmount = 2 and result 25.
        If bApply Then
            fValue = 0.0F
            fValue += 2.0F
            fAmount = fValue
            ' This reads the value set by the lookup rule above. If this rule ran before that one,
            ' it would scale the wrong value.
            fValue *= winPMC.GetPriceModValue("Hinge Price")

            winPMC.SetPriceModValue("Hinge Price", fValue)
            AddPricingHistory("Hinge Price", fValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "x", 56387, fAmount, False)
        End If

        ' Garden doors triple the hinge price. This rule and the French/passage and patio rules
        ' test different iPType values, so at most one hinge multiplier applies per window.
        bApply = winProps.iPType = ProductTypes.DoorGarden AndAlso winProps.iSeriesID = 14 AndAlso winProps.QV84_Hardware_HingeTypeAnswer <> "Stainless Steel ball-bearing (US32D)" AndAlso winProps.QV84_Hardware_HingeTypeAnswer <> "Brass Spring Loaded" AndAlso winProps.QV84_Hardware_HingeTypeAnswer <> "Silver Spring Loaded"
        If bApply Then
            If winProps.CFNotSet_Has3SophisticaOptions Then
                winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_Has3SophisticaOptions = False
            End If
            bApply = winProps.CF_Has3SophisticaOptions
        End If
        If bApply Then
            fValue = 0.0F
            fValue += 3.0F
            fAmount = fValue
            fValue *= winPMC.GetPriceModValue("Hinge Price")

            winPMC.SetPriceModValue("Hinge Price", fValue)
            AddPricingHistory("Hinge Price", fValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "x", 56330, fAmount, False)
        End If

        ' Patio doors quadruple the hinge price, for example 12.5 × 4 = 50.
        bApply = winProps.iPType = ProductTypes.DoorPatio AndAlso winProps.iSeriesID = 14 AndAlso winProps.QV84_Hardware_HingeTypeAnswer <> "Stainless Steel ball-bearing (US32D)" AndAlso winProps.QV84_Hardware_HingeTypeAnswer <> "Brass Spring Loaded" AndAlso winProps.QV84_Hardware_HingeTypeAnswer <> "Silver Spring Loaded"
        If bApply Then
            If winProps.CFNotSet_Has3SophisticaOptions Then
                winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_Has3SophisticaOptions = False
            End If
            bApply = winProps.CF_Has3SophisticaOptions
        End If
        If bApply Then
            fValue = 0.0F
            fValue += 4.0F
            fAmount = fValue
            fValue *= winPMC.GetPriceModValue("Hinge Price")

            winPMC.SetPriceModValue("Hinge Price", fValue)
            AddPricingHistory("Hinge Price", fValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "x", 56388, fAmount, False)
        End If

        ' Hinge Price is zeroed for view doors whose sidelite hinge answer is "No Hinges" or
        ' "Unanswered", but only while the Q86 question is visible. A hidden question leaves the
        ' looked-up price in place.
        bApply = winProps.iPType = ProductTypes.DoorView AndAlso winProps.iSeriesID = 14 AndAlso winProps.QV86_Hardware_HingesonSideliteAnswer = "No Hinges" AndAlso IsVisible(winProps.Q86_Hardware_HingesonSidelite)
        If bApply Then
            If winProps.CFNotSet_Has3SophisticaOptions Then
                winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_Has3SophisticaOptions = False
            End If
            bApply = winProps.CF_Has3SophisticaOptions
        End If
        If Not bApply Then
            bApply = winProps.iPType = ProductTypes.DoorView AndAlso winProps.iSeriesID = 14 AndAlso winProps.QV86_Hardware_HingesonSideliteAnswer = "Unanswered" AndAlso IsVisible(winProps.Q86_Hardware_HingesonSidelite)
            If bApply Then
                If winProps.CFNotSet_Has3SophisticaOptions Then
                    winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_Has3SophisticaOptions = False
                End If
                bApply = winProps.CF_Has3SophisticaOptions
            End If
        End If
        ' This "=" write comes after all hinge rules above it, so it overrides both the lookup
        ' value and any multiplier. No multiplier matches DoorView, so nothing rescales the zero.
        If bApply Then
            fValue = 0.0F
            fAmount = fValue

            winPMC.SetPriceModValue("Hinge Price", fValue)
            AddPricingHistory("Hinge Price", fValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "=", 56332, fAmount, False)
        End If

        ' The finial base is a flat 14. It applies to any non-sliding window in the series with a
        ' finial answer other than "Unanswered" or "None", and needs no particular hinge answer.
        bApply = winProps.iPType <> ProductTypes.DoorSliding AndAlso winProps.iSeriesID = 14 AndAlso winProps.QV85_Hardware_FinialTypeBallBearingHingesOnlyAnswer <> "Unanswered" AndAlso winProps.QV85_Hardware_FinialTypeBallBearingHingesOnlyAnswer <> "None"
        If bApply Then
            If winProps.CFNotSet_Has3SophisticaOptions Then
                winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_Has3SophisticaOptions = False
            End If
            bApply = winProps.CF_Has3SophisticaOptions
        End If
        If bApply Then
            fValue = 0.0F
            fValue += 14.0F
            fAmount = fValue

            winPMC.SetPriceModValue("Finial Price", fValue)
            AddPricingHistory("Finial Price", fValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "=", 56375, fAmount, False)
        End If

        ' The finial multipliers check only product type and series, not the finial answer. They
        ' therefore scale whatever Finial Price the container already holds. For example, a French
        ' hinged door becomes 2 × 14 = 28.
        bApply = winProps.iPType = ProductTypes.FrenchDoorHinged AndAlso winProps.iSeriesID = 14
        If bApply Then
            If winProps.CFNotSet_Has3SophisticaOptions Then
                winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_Has3SophisticaOptions = False
            End If
            bApply = winProps.CF_Has3SophisticaOptions
        End If
        If Not bApply Then
            bApply = winProps.iPType = ProductTypes.FrenchDoorFixed AndAlso winProps.iSeriesID = 14
            If bApply Then
                If winProps.CFNotSet_Has3SophisticaOptions Then
                    winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_Has3SophisticaOptions = False
                End If
                bApply = winProps.CF_Has3SophisticaOptions
            End If
        End If
        If Not bApply Then
            bApply = winProps.iPType = ProductTypes.DoorPassage AndAlso winProps.iSeriesID = 14
            If bApply Then
                If winProps.CFNotSet_Has3SophisticaOptions Then
                    winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_Has3SophisticaOptions = False
                End If
                bApply = winProps.CF_Has3SophisticaOptions
            End If
        End If
        If bApply Then
            fValue = 0.0F
            fValue += 2.0F
            fAmount = fValue
            fValue *= winPMC.GetPriceModValue("Finial Price")

            winPMC.SetPriceModValue("Finial Price", fValue)
            AddPricingHistory("Finial Price", fValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "x", 56394, fAmount, False)
        End If

        ' Garden doors triple the finial price: 3 × 14 = 42.
        bApply = winProps.iPType = ProductTypes.DoorGarden AndAlso winProps.iSeriesID = 14
        If bApply Then
            If winProps.CFNotSet_Has3SophisticaOptions Then
                winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_Has3SophisticaOptions = False
            End If
            bApply = winProps.CF_Has3SophisticaOptions
        End If
        If bApply Then
            fValue = 0.0F
            fValue += 3.0F
            fAmount = fValue
            fValue *= winPMC.GetPriceModValue("Finial Price")

            winPMC.SetPriceModValue("Finial Price", fValue)
            AddPricingHistory("Finial Price", fValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "x", 56395, fAmount, False)
        End If

        ' Patio doors quadruple the finial price: 4 × 14 = 56.
        bApply = winProps.iPType = ProductTypes.DoorPatio AndAlso winProps.iSeriesID = 14
        If bApply Then
            If winProps.CFNotSet_Has3SophisticaOptions Then
                winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_Has3SophisticaOptions = False
            End If
            bApply = winProps.CF_Has3SophisticaOptions
        End If
        If bApply Then
            fValue = 0.0F
            fValue += 4.0F
            fAmount = fValue
            fValue *= winPMC.GetPriceModValue("Finial Price")

            winPMC.SetPriceModValue("Finial Price", fValue)
            AddPricingHistory("Finial Price", fValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "x", 56396, fAmount, False)
        End If

        ' The view-door finial zero rule mirrors the hinge zero rule but does not require the Q86
        ' question to be visible.
        bApply = winProps.iPType = ProductTypes.DoorView AndAlso winProps.iSeriesID = 14 AndAlso winProps.QV86_Hardware_HingesonSideliteAnswer = "No Hinges"
        If bApply Then
            If winProps.CFNotSet_Has3SophisticaOptions Then
                winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_Has3SophisticaOptions = False
            End If
            bApply = winProps.CF_Has3SophisticaOptions
        End If
        If Not bApply Then
            bApply = winProps.iPType = ProductTypes.DoorView AndAlso winProps.iSeriesID = 14 AndAlso winProps.QV86_Hardware_HingesonSideliteAnswer = "Unanswered"
            If bApply Then
                If winProps.CFNotSet_Has3SophisticaOptions Then
                    winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_Has3SophisticaOptions = False
                End If
                bApply = winProps.CF_Has3SophisticaOptions
            End If
        End If
        ' This last alternative has no series check and no custom-condition check. Any
        ' NonPrimeProducts window therefore gets Finial Price set to 0, whatever the cached flag
        ' holds.
        If Not bApply Then
            bApply = winProps.iPType = ProductTypes.NonPrimeProducts
        End If
        If bApply Then
            ' An absolute 0 placed after the finial base and multipliers wins over both for the
            ' matching windows.
            fValue = 0.0F
            fAmount = fValue

            winPMC.SetPriceModValue("Finial Price", fValue)
            AddPricingHistory("Finial Price", fValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "=", 56397, fAmount, False)
        End If

        ' Contour Glass Moulding starts at a flat 10 when the commodity answer is "Commodity Door"
        ' or "Promo Plus" and the moulding answer is PVC on both sides. The two answers are tried
        ' as alternatives.
        bApply = winProps.iSeriesID = 14 AndAlso winProps.QV125_UnitType_CommodityDoorAnswer = "Commodity Door" AndAlso winProps.QV37_DoorPanel_GlassMouldingAnswer = "PVC Interior / PVC Exterior"
        If bApply Then
            If winProps.CFNotSet_Has3SophisticaOptions Then
                winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_Has3SophisticaOptions = False
            End If
            bApply = winProps.CF_Has3SophisticaOptions
        End If
        If Not bApply Then
            bApply = winProps.iSeriesID = 14 AndAlso winProps.QV125_UnitType_CommodityDoorAnswer = "Promo Plus" AndAlso winProps.QV37_DoorPanel_GlassMouldingAnswer = "PVC Interior / PVC Exterior"
            If bApply Then
                If winProps.CFNotSet_Has3SophisticaOptions Then
                    winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_Has3SophisticaOptions = False
                End If
                bApply = winProps.CF_Has3SophisticaOptions
            End If
        End If
        If bApply Then
            fValue = 0.0F
            fValue += 10.0F
            fAmount = fValue

            winPMC.SetPriceModValue("Contour Glass Moulding", fValue)
            AddPricingHistory("Contour Glass Moulding", fValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "=", 56379, fAmount, False)
        End If

        ' The glass quantity is compared as text ("2", "3", "4") and only counts while its
        ' question is visible. Because the quantity holds one value, at most one of these three
        ' multipliers fires.
        bApply = winProps.iSeriesID = 14 AndAlso winProps.QV125_UnitType_CommodityDoorAnswer = "Commodity Door" AndAlso winProps.QV59_DoorPanel_GlassQuantityAnswer = "2" AndAlso IsVisible(winProps.Q59_DoorPanel_GlassQuantity) AndAlso winProps.QV37_DoorPanel_GlassMouldingAnswer = "PVC Interior / PVC Exterior"
        If bApply Then
            If winProps.CFNotSet_Has3SophisticaOptions Then
                winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_Has3SophisticaOptions = False
            End If
            bApply = winProps.CF_Has3SophisticaOptions
        End If
        If Not bApply Then
            bApply = winProps.iSeriesID = 14 AndAlso winProps.QV125_UnitType_CommodityDoorAnswer = "Promo Plus" AndAlso winProps.QV59_DoorPanel_GlassQuantityAnswer = "2" AndAlso IsVisible(winProps.Q59_DoorPanel_GlassQuantity) AndAlso winProps.QV37_DoorPanel_GlassMouldingAnswer = "PVC Interior / PVC Exterior"
            If bApply Then
                If winProps.CFNotSet_Has3SophisticaOptions Then
                    winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_Has3SophisticaOptions = False
                End If
                bApply = winProps.CF_Has3SophisticaOptions
            End If
        End If
        ' Two glass panes double the moulding price: 2 × 10 = 20.
        If bApply Then
            fValue = 0.0F
            fValue += 2.0F
            fAmount = fValue
            fValue *= winPMC.GetPriceModValue("Contour Glass Moulding")

            winPMC.SetPriceModValue("Contour Glass Moulding", fValue)
            AddPricingHistory("Contour Glass Moulding", fValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "x", 56384, fAmount, False)
        End If

        bApply = winProps.iSeriesID = 14 AndAlso winProps.QV125_UnitType_CommodityDoorAnswer = "Commodity Door" AndAlso winProps.QV59_DoorPanel_GlassQuantityAnswer = "3" AndAlso IsVisible(winProps.Q59_DoorPanel_GlassQuantity) AndAlso winProps.QV37_DoorPanel_GlassMouldingAnswer = "PVC Interior / PVC Exterior"
        If bApply Then
            If winProps.CFNotSet_Has3SophisticaOptions Then
                winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_Has3SophisticaOptions = False
            End If
            bApply = winProps.CF_Has3SophisticaOptions
        End If
        If Not bApply Then
            bApply = winProps.iSeriesID = 14 AndAlso winProps.QV125_UnitType_CommodityDoorAnswer = "Promo Plus" AndAlso winProps.QV59_DoorPanel_GlassQuantityAnswer = "3" AndAlso IsVisible(winProps.Q59_DoorPanel_GlassQuantity) AndAlso winProps.QV37_DoorPanel_GlassMouldingAnswer = "PVC Interior / PVC Exterior"
            If bApply Then
                If winProps.CFNotSet_Has3SophisticaOptions Then
                    winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_Has3SophisticaOptions = False
                End If
                bApply = winProps.CF_Has3SophisticaOptions
            End If
        End If
        ' Three panes triple it: 3 × 10 = 30.
        If bApply Then
            fValue = 0.0F
            fValue += 3.0F
            fAmount = fValue
            fValue *= winPMC.GetPriceModValue("Contour Glass Moulding")

            winPMC.SetPriceModValue("Contour Glass Moulding", fValue)
            AddPricingHistory("Contour Glass Moulding", fValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "x", 56385, fAmount, False)
        End If

        bApply = winProps.iSeriesID = 14 AndAlso winProps.QV125_UnitType_CommodityDoorAnswer = "Commodity Door" AndAlso winProps.QV59_DoorPanel_GlassQuantityAnswer = "4" AndAlso IsVisible(winProps.Q59_DoorPanel_GlassQuantity) AndAlso winProps.QV37_DoorPanel_GlassMouldingAnswer = "PVC Interior / PVC Exterior"
        If bApply Then
            If winProps.CFNotSet_Has3SophisticaOptions Then
                winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_Has3SophisticaOptions = False
            End If
            bApply = winProps.CF_Has3SophisticaOptions
        End If
        If Not bApply Then
            bApply = winProps.iSeriesID = 14 AndAlso winProps.QV125_UnitType_CommodityDoorAnswer = "Promo Plus" AndAlso winProps.QV59_DoorPanel_GlassQuantityAnswer = "4" AndAlso IsVisible(winProps.Q59_DoorPanel_GlassQuantity) AndAlso winProps.QV37_DoorPanel_GlassMouldingAnswer = "PVC Interior / PVC Exterior"
            If bApply Then
                If winProps.CFNotSet_Has3SophisticaOptions Then
                    winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_Has3SophisticaOptions = False
                End If
                bApply = winProps.CF_Has3SophisticaOptions
            End If
        End If
        ' Four panes quadruple it: 4 × 10 = 40.
        If bApply Then
            fValue = 0.0F
            fValue += 4.0F
            fAmount = fValue
            fValue *= winPMC.GetPriceModValue("Contour Glass Moulding")

            winPMC.SetPriceModValue("Contour Glass Moulding", fValue)
            AddPricingHistory("Contour Glass Moulding", fValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "x", 60277, fAmount, False)
        End If

        ' This extra doubling for French hinged, French fixed and passage doors is independent of
        ' the pane-count rules, so both can stack. For example, three panes on a passage door give
        ' 10 × 3 = 30, then 30 × 2 = 60. The six alternatives cover the three door types under
        ' each commodity answer.
        bApply = winProps.iPType = ProductTypes.FrenchDoorHinged AndAlso winProps.iSeriesID = 14 AndAlso winProps.QV125_UnitType_CommodityDoorAnswer = "Commodity Door" AndAlso winProps.QV37_DoorPanel_GlassMouldingAnswer = "PVC Interior / PVC Exterior"
        If bApply Then
            If winProps.CFNotSet_Has3SophisticaOptions Then
                winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_Has3SophisticaOptions = False
            End If
            bApply = winProps.CF_Has3SophisticaOptions
        End If
        If Not bApply Then
            bApply = winProps.iPType = ProductTypes.FrenchDoorFixed AndAlso winProps.iSeriesID = 14 AndAlso winProps.QV125_UnitType_CommodityDoorAnswer = "Commodity Door" AndAlso winProps.QV37_DoorPanel_GlassMouldingAnswer = "PVC Interior / PVC Exterior"
            If bApply Then
                If winProps.CFNotSet_Has3SophisticaOptions Then
                    winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_Has3SophisticaOptions = False
                End If
                bApply = winProps.CF_Has3SophisticaOptions
            End If
        End If
        If Not bApply Then
            bApply = winProps.iPType = ProductTypes.DoorPassage AndAlso winProps.iSeriesID = 14 AndAlso winProps.QV125_UnitType_CommodityDoorAnswer = "Commodity Door" AndAlso winProps.QV37_DoorPanel_GlassMouldingAnswer = "PVC Interior / PVC Exterior"
            If bApply Then
                If winProps.CFNotSet_Has3SophisticaOptions Then
                    winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_Has3SophisticaOptions = False
                End If
                bApply = winProps.CF_Has3SophisticaOptions
            End If
        End If
        If Not bApply Then
            bApply = winProps.iPType = ProductTypes.FrenchDoorHinged AndAlso winProps.iSeriesID = 14 AndAlso winProps.QV125_UnitType_CommodityDoorAnswer = "Promo Plus" AndAlso winProps.QV37_DoorPanel_GlassMouldingAnswer = "PVC Interior / PVC Exterior"
            If bApply Then
                If winProps.CFNotSet_Has3SophisticaOptions Then
                    winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_Has3SophisticaOptions = False
                End If
                bApply = winProps.CF_Has3SophisticaOptions
            End If
        End If
        If Not bApply Then
            bApply = winProps.iPType = ProductTypes.FrenchDoorFixed AndAlso winProps.iSeriesID = 14 AndAlso winProps.QV125_UnitType_CommodityDoorAnswer = "Promo Plus" AndAlso winProps.QV37_DoorPanel_GlassMouldingAnswer = "PVC Interior / PVC Exterior"
            If bApply Then
                If winProps.CFNotSet_Has3SophisticaOptions Then
                    winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_Has3SophisticaOptions = False
                End If
                bApply = winProps.CF_Has3SophisticaOptions
            End If
        End If
        If Not bApply Then
            bApply = winProps.iPType = ProductTypes.DoorPassage AndAlso winProps.iSeriesID = 14 AndAlso winProps.QV125_UnitType_CommodityDoorAnswer = "Promo Plus" AndAlso winProps.QV37_DoorPanel_GlassMouldingAnswer = "PVC Interior / PVC Exterior"
            If bApply Then
                If winProps.CFNotSet_Has3SophisticaOptions Then
                    winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_Has3SophisticaOptions = False
                End If
                bApply = winProps.CF_Has3SophisticaOptions
            End If
        End If
        ' The factor 2 multiplies the moulding value already produced by the base and pane-count
        ' rules above. Reordering these blocks changes the result only if an "=" rule is moved
        ' after a multiplier.
        If bApply Then
            fValue = 0.0F
            fValue += 2.0F
            fAmount = fValue
            fValue *= winPMC.GetPriceModValue("Contour Glass Moulding")

            winPMC.SetPriceModValue("Contour Glass Moulding", fValue)
            AddPricingHistory("Contour Glass Moulding", fValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "x", 56386, fAmount, False)
        End If

        ' Chr(34) inserts a double quote, so the comparison matches answer text that ends in an
        ' inch mark before "lock block". The modifier key uses "18in." instead, so the two strings
        ' must not be confused when editing either one.
        bApply = winProps.iSeriesID = 14 AndAlso winProps.QV77_DoorPanel_EdgeCapand18lockblockAnswer = "Edge Cap and 18" & Chr(34) & " lock block"
        If bApply Then
            If winProps.CFNotSet_Has3SophisticaOptions Then
                winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_Has3SophisticaOptions = False
            End If
            bApply = winProps.CF_Has3SophisticaOptions
        End If
        If bApply Then
            fValue = 0.0F
            ' The edge cap and lock block charge is a flat 16, set absolutely.
            fValue += 16.0F
            fAmount = fValue

            winPMC.SetPriceModValue("Edge Cap and 18in. lock block", fValue)
            AddPricingHistory("Edge Cap and 18in. lock block", fValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "=", 56376, fAmount, False)
        End If

        ' Doubling applies only to the two multi-panel operation layouts, tested as exact strings
        ' including their spacing. For example, 16 × 2 = 32.
        bApply = winProps.iSeriesID = 14 AndAlso winProps.QV9_UnitType_OperationVentingAnswer = "Left / Fixed / Right" AndAlso winProps.QV77_DoorPanel_EdgeCapand18lockblockAnswer = "Edge Cap and 18" & Chr(34) & " lock block"
        If bApply Then
            If winProps.CFNotSet_Has3SophisticaOptions Then
                winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_Has3SophisticaOptions = False
            End If
            bApply = winProps.CF_Has3SophisticaOptions
        End If
        If Not bApply Then
            bApply = winProps.iSeriesID = 14 AndAlso winProps.QV9_UnitType_OperationVentingAnswer = "Left / Fixed / Fixed / Right" AndAlso winProps.QV77_DoorPanel_EdgeCapand18lockblockAnswer = "Edge Cap and 18" & Chr(34) & " lock block"
            If bApply Then
                If winProps.CFNotSet_Has3SophisticaOptions Then
                    winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_Has3SophisticaOptions = False
                End If
                bApply = winProps.CF_Has3SophisticaOptions
            End If
        End If
        If bApply Then
            fValue = 0.0F
            fValue += 2.0F
            fAmount = fValue
            ' This reads the value the previous rule stored, so it must stay below that rule.
            fValue *= winPMC.GetPriceModValue("Edge Cap and 18in. lock block")

            winPMC.SetPriceModValue("Edge Cap and 18in. lock block", fValue)
            AddPricingHistory("Edge Cap and 18in. lock block", fValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "x", 56381, fAmount, False)
        End If

        ' The latch plate preparation charge excludes sliding and view doors and requires both a
        ' "Yes" answer and a visible Q99 question. A hidden question blocks the charge even when
        ' the stored answer is "Yes".
        bApply = winProps.iPType <> ProductTypes.DoorSliding AndAlso winProps.iSeriesID = 14 AndAlso winProps.iPType <> ProductTypes.DoorView AndAlso winProps.QV99_Hardware_PrepSlabforLatchPlateAnswer = "Yes" AndAlso IsVisible(winProps.Q99_Hardware_PrepSlabforLatchPlate)
        If bApply Then
            If winProps.CFNotSet_Has3SophisticaOptions Then
                winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_Has3SophisticaOptions = False
            End If
            bApply = winProps.CF_Has3SophisticaOptions
        End If
        If bApply Then
            fValue = 0.0F
            ' Flat 5 for latch preparation.
            fValue += 5.0F
            fAmount = fValue

            winPMC.SetPriceModValue("Latch with plate preparation charge", fValue)
            AddPricingHistory("Latch with plate preparation charge", fValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "=", 56378, fAmount, False)
        End If

        ' The multiplier tests only the operation layout, not the latch answer or visibility, so
        ' it scales whatever latch modifier the container holds. For example, 5 × 2 = 10 for a
        ' "Left / Fixed / Right" unit.
        bApply = winProps.iSeriesID = 14 AndAlso winProps.QV9_UnitType_OperationVentingAnswer = "Left / Fixed / Right"
        If bApply Then
            If winProps.CFNotSet_Has3SophisticaOptions Then
                winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_Has3SophisticaOptions = False
            End If
            bApply = winProps.CF_Has3SophisticaOptions
        End If
        If Not bApply Then
            bApply = winProps.iSeriesID = 14 AndAlso winProps.QV9_UnitType_OperationVentingAnswer = "Left / Fixed / Fixed / Right"
            If bApply Then
                If winProps.CFNotSet_Has3SophisticaOptions Then
                    winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_Has3SophisticaOptions = False
                End If
                bApply = winProps.CF_Has3SophisticaOptions
            End If
        End If
        If bApply Then
            fValue = 0.0F
            fValue += 2.0F
            fAmount = fValue
            fValue *= winPMC.GetPriceModValue("Latch with plate preparation charge")

            winPMC.SetPriceModValue("Latch with plate preparation charge", fValue)
            AddPricingHistory("Latch with plate preparation charge", fValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "x", 56382, fAmount, False)
        End If

        ' Both Strike Prep rules compare the same answer against different strings, so at most one
        ' of them fires per window: 9 for "Yes" or 21 for "Strike and plate".
        bApply = winProps.iSeriesID = 14 AndAlso winProps.QV88_Hardware_PrepWoodFrameforSecurityPlateAnswer = "Yes"
        If bApply Then
            If winProps.CFNotSet_Has3SophisticaOptions Then
                winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_Has3SophisticaOptions = False
            End If
            bApply = winProps.CF_Has3SophisticaOptions
        End If
        If bApply Then
            fValue = 0.0F
            fValue += 9.0F
            fAmount = fValue

            winPMC.SetPriceModValue("Strike Prep", fValue)
            AddPricingHistory("Strike Prep", fValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "=", 56368, fAmount, False)
        End If

        ' Flat 21 when the frame preparation answer is "Strike and plate". It is written with "=",
        ' so it doesn't add to the 9 above.
        bApply = winProps.iSeriesID = 14 AndAlso winProps.QV88_Hardware_PrepWoodFrameforSecurityPlateAnswer = "Strike and plate"
        If bApply Then
            If winProps.CFNotSet_Has3SophisticaOptions Then
                winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_Has3SophisticaOptions = False
            End If
            bApply = winProps.CF_Has3SophisticaOptions
        End If
        If bApply Then
            fValue = 0.0F
            fValue += 21.0F
            fAmount = fValue

            winPMC.SetPriceModValue("Strike Prep", fValue)
            AddPricingHistory("Strike Prep", fValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "=", 56369, fAmount, False)
        End If

        ' The security plate charge is driven by a separate strike-option answer and a separate
        ' modifier, so it can apply alongside either Strike Prep amount. The flat amount is 9.
        bApply = winProps.iSeriesID = 14 AndAlso winProps.QV104_Hardware_StrikeOptionAnswer = "Security plate"
        If bApply Then
            If winProps.CFNotSet_Has3SophisticaOptions Then
                winProps.CF_Has3SophisticaOptions = CustomCondition("Has3SophisticaOptions", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_Has3SophisticaOptions = False
            End If
            bApply = winProps.CF_Has3SophisticaOptions
        End If
        If bApply Then
            fValue = 0.0F
            fValue += 9.0F
            fAmount = fValue

            winPMC.SetPriceModValue("Security Plate Price", fValue)
            ' This history entry, like the others, passes the same fixed placeholder arguments
            ' around the operator. Only the modifier name, value, unit, operator, identifier and
            ' operand differ from rule to rule.
            AddPricingHistory("Security Plate Price", fValue, iUnit, -1.0F, WeltaRia.SubUnitTypes.NotSpecified, -1.0F, "=", 7099, fAmount, False)
        End If

    End Sub

End Class
