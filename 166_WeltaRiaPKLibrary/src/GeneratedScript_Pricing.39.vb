' Computes per-window price modifiers for a quote by running a fixed sequence of pricing rules
' over every window in m_Common.Windows. GeneratePriceMods_PB4 first wraps each window set, window
' and grille app in its _PB4 info object and passes those arrays to GeneratePriceMods_PB4_S1. It
' then walks the windows by index, pairing each with the modifier container at the same index of
' m_lUnitPriceMods. Each rule tests answers and question visibility on the window wrapper, then
' overwrites (=), adds to (+) or multiplies (x) a named modifier and logs the step through
' AddPricingHistory. Rules run top to bottom, so later overwrites and multipliers act on what
' earlier rules left, and some rule groups are handed to numbered GeneratePriceMods_PB4_R
' subroutines.
Option Strict Off

Imports PKLibrary
Imports WeltaRia.PKLibrary.NonCS_Pricing
Imports DBInterface
Imports System.Data.Common
Imports System.Web
Imports System.Data.OleDb
Imports WeltaRia.PKLibrary.GeneratedScript_Pricing.WindowInfo_PB4
Imports WeltaRia.PKLibrary.GeneratedScript_Pricing.WindowSetInfo_PB4
Imports WeltaRia.PKLibrary.GeneratedScript_Pricing.GrilleAppInfo_PB4

Partial Class GeneratedScript_Pricing
  Inherits WeltaRia.PKLibrary.NonCS_Pricing
  ''' <summary>
  ''' Builds the wrapper arrays, runs the S1 stage, then applies the per-window rules below in their
  ''' written order; that order decides the result whenever two rules touch the same modifier name.
  ''' </summary>
  <JitInPKCachingAttribute()> Public Sub GeneratePriceMods_PB4()
    ' With no windows the method returns before building any arrays, so neither S1 nor any rule
    ' runs.
    If m_Common.Windows.Count = 0 Then Exit Sub

    Dim PriceValue As Single
    Dim tempPriceValue As Single
    Dim bRuleApplies As Boolean


    Dim GrilleAppInfoArray_PB4() As GrilleAppInfo_PB4
    Dim WindowInfoArray_PB4() As WindowInfo_PB4
    Dim WindowSetInfoArray_PB4() As WindowSetInfo_PB4

    Dim containingWindowSet As WindowSetInfo_PB4 = Nothing

    ' VB array bounds are upper indexes, so Count - 1 yields exactly Count slots; each window set
    ' is wrapped once here and the same wrapper objects are shared by S1 and the window loop.
    WindowSetInfoArray_PB4 = New WindowSetInfo_PB4(m_Common.WindowSets.Count - 1) {}
    For i = 0 To m_Common.WindowSets.Count - 1
      WindowSetInfoArray_PB4(i) = New WindowSetInfo_PB4(m_Common.WindowSets(i))
    Next i

    ' The window and grille arrays are parallel to m_Common.Windows: index i in each refers to the
    ' same window, and the rule loop relies on that to pair them with m_lUnitPriceMods(i).
    WindowInfoArray_PB4 = New WindowInfo_PB4(m_Common.Windows.Count - 1) {}
    GrilleAppInfoArray_PB4 = New GrilleAppInfo_PB4(m_Common.Windows.Count - 1) {}
    For i = 0 To m_Common.Windows.Count - 1
      Dim w = m_Common.Windows(i)
      WindowInfoArray_PB4(i) = New WindowInfo_PB4(w)
      GrilleAppInfoArray_PB4(i) = New GrilleAppInfo_PB4(w.Grilleapp)

    Next i

    ' S1 receives the same arrays used below, so anything it records on these wrappers is already
    ' in place when the per-window rules read them.
    If True Then GeneratePriceMods_PB4_S1(WindowSetInfoArray_PB4, WindowInfoArray_PB4, GrilleAppInfoArray_PB4)
    'this line does nothing but provide a way for VB to allow the code below to be collapsed
    For index = 0 To m_Common.Windows.Count - 1
      ' Every Get/SetPriceModValue for this window goes to this container, chosen by the window's
      ' position, so m_lUnitPriceMods must hold at least as many entries as there are windows.
      Dim container = m_lUnitPriceMods(index)
      Dim uw = WindowInfoArray_PB4(index)
      Dim ga = GrilleAppInfoArray_PB4(index)
      For i = 0 To m_lWindowsetPriceMods.Count - 1
        ' The first window set whose Windows list contains this window wins and the search stops
        ' there; that set is what the R subroutines receive as containingWindowSet.
        If WindowSetInfoArray_PB4(i).windowSet.Windows.Contains(uw.oWindow) Then
          containingWindowSet = WindowSetInfoArray_PB4(i)
          Exit For
        End If
      Next
      ' Security Bar
      If (((uw.DV44_CallWidthValue < 0))) Then

        ' Applies only when DV44_CallWidthValue is negative: the stored "Security Bar" value is
        ' scaled by 1.35, so a stored 20 becomes about 27, and PriceValue keeps the bare 1.35 for
        ' the history record.
        tempPriceValue = 0

        tempPriceValue += 1.35F
        'add pricing ruletext trace record 
        PriceValue = tempPriceValue
        ' end add pricing ruletext trace record 

        tempPriceValue = tempPriceValue * container.GetPriceModValue("Security Bar")
        container.SetPriceModValue("Security Bar", tempPriceValue)
        ' History gets both the combined result and the rule's raw amount, along with the operator
        ' and a rule number, so each step of the calculation can be traced afterwards.
        AddPricingHistory("Security Bar", tempPriceValue, index, -1, -1, -1, "x", 59493, PriceValue, False)

      End If
      ' Base Price
      If (((uw.QV46_UnitType_OperationVentingAnswer = "Transom" AndAlso IsVisible(uw.Q46_UnitType_OperationVenting)))) Then

        ' An "=" rule replaces whatever Base Price already holds instead of combining with it; the
        ' answer must be "Transom" and the question must also be visible, so a leftover answer on
        ' a hidden question does not trigger it.
        tempPriceValue = 0

        tempPriceValue += 999998
        'add pricing ruletext trace record 
        PriceValue = tempPriceValue
        ' end add pricing ruletext trace record 

        container.SetPriceModValue("Base Price", tempPriceValue)
        AddPricingHistory("Base Price", tempPriceValue, index, -1, -1, -1, "=", 62482, PriceValue, False)

      End If
      ' Base Price
      If (((uw.iShape = WindowTypes.FG AndAlso uw.QV22_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso uw.QV23_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso uw.QV47_Frame_CustomJambOverallWidthFloatValue > 12.25F))) Then

        ' This and the next three rules share one test for the shapes FG, Twin, SB and SX; the
        ' custom jamb width must be strictly above 12.25, so exactly 12.25 does not match.
        tempPriceValue = 0

        tempPriceValue += 999998
        'add pricing ruletext trace record 
        PriceValue = tempPriceValue
        ' end add pricing ruletext trace record 

        container.SetPriceModValue("Base Price", tempPriceValue)
        AddPricingHistory("Base Price", tempPriceValue, index, -1, -1, -1, "=", 36106, PriceValue, False)

      End If
      ' Base Price
      If (((uw.iShape = WindowTypes.Twin AndAlso uw.QV22_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso uw.QV23_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso uw.QV47_Frame_CustomJambOverallWidthFloatValue > 12.25F))) Then

        tempPriceValue = 0

        tempPriceValue += 999998
        'add pricing ruletext trace record 
        PriceValue = tempPriceValue
        ' end add pricing ruletext trace record 

        container.SetPriceModValue("Base Price", tempPriceValue)
        AddPricingHistory("Base Price", tempPriceValue, index, -1, -1, -1, "=", 36109, PriceValue, False)

      End If
      ' Base Price
      If (((uw.iShape = WindowTypes.SB AndAlso uw.QV22_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso uw.QV23_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso uw.QV47_Frame_CustomJambOverallWidthFloatValue > 12.25F))) Then

        tempPriceValue = 0

        tempPriceValue += 999998
        'add pricing ruletext trace record 
        PriceValue = tempPriceValue
        ' end add pricing ruletext trace record 

        container.SetPriceModValue("Base Price", tempPriceValue)
        AddPricingHistory("Base Price", tempPriceValue, index, -1, -1, -1, "=", 36111, PriceValue, False)

      End If
      ' Base Price
      If (((uw.iShape = WindowTypes.SX AndAlso uw.QV22_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso uw.QV23_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso uw.QV47_Frame_CustomJambOverallWidthFloatValue > 12.25F))) Then

        tempPriceValue = 0

        tempPriceValue += 999998
        'add pricing ruletext trace record 
        PriceValue = tempPriceValue
        ' end add pricing ruletext trace record 

        container.SetPriceModValue("Base Price", tempPriceValue)
        ' Because these four rules all write the same amount with "=", their relative order does
        ' not change Base Price, though each logs its own rule number.
        AddPricingHistory("Base Price", tempPriceValue, index, -1, -1, -1, "=", 36112, PriceValue, False)

      End If
      ' Base Price
      If (((uw.iPType = ProductTypes.FixedLight AndAlso uw.iShape = WindowTypes.Twin) OrElse (uw.iPType = ProductTypes.FixedLight AndAlso uw.iShape = WindowTypes.SB) OrElse (uw.iPType = ProductTypes.FixedLight AndAlso uw.iShape = WindowTypes.SX) OrElse (uw.iPType = ProductTypes.FixedLight AndAlso uw.iShape = WindowTypes.FG))) Then

        ' Runs for a FixedLight window in any of the four shapes and gets the same container and
        ' index, so its writes land on top of the Base Price overrides above.
        GeneratePriceMods_PB4_R62680(containingWindowSet, uw, ga, container, index)
        'this line does nothing but provide a way for VB to allow the code below to be collapsed
      End If
      ' Availability
      If (((uw.iPType = ProductTypes.FixedLight AndAlso uw.iShape = WindowTypes.FG))) Then

        ' Since iShape holds one value, at most one of these four availability subroutines runs
        ' for a given window.
        GeneratePriceMods_PB4_R62484(containingWindowSet, uw, ga, container, index)
        'this line does nothing but provide a way for VB to allow the code below to be collapsed
      End If
      ' Availability
      If (((uw.iPType = ProductTypes.FixedLight AndAlso uw.iShape = WindowTypes.SB))) Then

        GeneratePriceMods_PB4_R62483(containingWindowSet, uw, ga, container, index)
        'this line does nothing but provide a way for VB to allow the code below to be collapsed
      End If
      ' Availability
      If (((uw.iPType = ProductTypes.FixedLight AndAlso uw.iShape = WindowTypes.SX))) Then

        GeneratePriceMods_PB4_R62485(containingWindowSet, uw, ga, container, index)
        'this line does nothing but provide a way for VB to allow the code below to be collapsed
      End If
      ' Availability
      If (((uw.iPType = ProductTypes.FixedLight AndAlso uw.iShape = WindowTypes.Twin))) Then

        GeneratePriceMods_PB4_R62486(containingWindowSet, uw, ga, container, index)
        'this line does nothing but provide a way for VB to allow the code below to be collapsed
      End If
      ' Price by ProductLine--Fixed
      If (((uw.iBasePType = ProductTypes.FixedLight AndAlso uw.iShape = WindowTypes.Picture))) Then

        ' Unlike the surrounding rules, this test reads iBasePType rather than iPType and matches
        ' the Picture shape.
        GeneratePriceMods_PB4_R62487(containingWindowSet, uw, ga, container, index)
        'this line does nothing but provide a way for VB to allow the code below to be collapsed
      End If
      ' Base Price
      If ((uw.iPType = ProductTypes.FixedLight AndAlso uw.iShape = WindowTypes.SX AndAlso uw.QV46_UnitType_OperationVentingAnswer = "Transom" AndAlso IsVisible(uw.Q46_UnitType_OperationVenting)) OrElse (uw.iPType = ProductTypes.FixedLight AndAlso uw.iShape = WindowTypes.Twin AndAlso uw.QV46_UnitType_OperationVentingAnswer = "Transom" AndAlso IsVisible(uw.Q46_UnitType_OperationVenting)) OrElse (uw.iPType = ProductTypes.FixedLight AndAlso uw.iShape = WindowTypes.SB AndAlso uw.QV46_UnitType_OperationVentingAnswer = "Transom" AndAlso IsVisible(uw.Q46_UnitType_OperationVenting)) OrElse (uw.iPType = ProductTypes.FixedLight AndAlso uw.iShape = WindowTypes.FG AndAlso uw.QV46_UnitType_OperationVentingAnswer = "Transom" AndAlso IsVisible(uw.Q46_UnitType_OperationVenting))) Then

        ' Called after the availability subroutines, and only when the unit is a visible "Transom"
        ' FixedLight in one of the four shapes.
        GeneratePriceMods_PB4_R62763(containingWindowSet, uw, ga, container, index)
        'this line does nothing but provide a way for VB to allow the code below to be collapsed
      End If
      ' Interior Frame Extension
      bRuleApplies = (uw.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue > 0 AndAlso uw.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue <= 15 / 8)
      ' In VB, / is floating division, so 15 / 8 is 1.875 and the width test accepts 0 < width <=
      ' 1.875; the custom condition is consulted only after this cheap test passes.
      If bRuleApplies Then
        ' CustomCondition runs at most once per window wrapper here: after the first call the
        ' NotSet flag is cleared and every later Interior Frame Extension rule reuses the stored
        ' CF_ result.
        If uw.CFNotSet_ConfigurationContainsTransomRectangle Then
          uw.CF_ConfigurationContainsTransomRectangle = CustomCondition("ConfigurationContainsTransomRectangle", New NonCS_Pricing.CustomPricingConditionParam(container, m_iPriceBookID))
          uw.CFNotSet_ConfigurationContainsTransomRectangle = False
        End If
        bRuleApplies = uw.CF_ConfigurationContainsTransomRectangle
      End If
      ' Fallback path: if the width test or the condition failed, the "8 1/4" answer is tried
      ' instead, and the transom-rectangle condition is still required, so the rule is (width in
      ' range OR answer) AND condition.
      If Not bRuleApplies Then
        bRuleApplies = (uw.QV23_Frame_OtherJambExtensionWidthAnswer = "8 1/4"" (Extended to Interior)")
        If bRuleApplies Then
          If uw.CFNotSet_ConfigurationContainsTransomRectangle Then
            uw.CF_ConfigurationContainsTransomRectangle = CustomCondition("ConfigurationContainsTransomRectangle", New NonCS_Pricing.CustomPricingConditionParam(container, m_iPriceBookID))
            uw.CFNotSet_ConfigurationContainsTransomRectangle = False
          End If
          bRuleApplies = uw.CF_ConfigurationContainsTransomRectangle
        End If
      End If
      ' Adds 53 to the existing value rather than replacing it. For example, a width of 1.5 with
      ' the "9 1/4" answer and the condition true adds 53 here and 38 in the next rule, 91 in all.
      If bRuleApplies Then

        tempPriceValue = 0

        tempPriceValue += 53
        'add pricing ruletext trace record 
        PriceValue = tempPriceValue
        ' end add pricing ruletext trace record 

        tempPriceValue += container.GetPriceModValue("Interior Frame Extension")
        container.SetPriceModValue("Interior Frame Extension", tempPriceValue)
        AddPricingHistory("Interior Frame Extension", tempPriceValue, index, -1, -1, -1, "+", 36213, PriceValue, False)

      End If
      ' Interior Frame Extension
      bRuleApplies = (uw.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue = 2)
      ' Exact Single equality; 2 is representable exactly, so an entered 2 matches while 1.99 or
      ' 2.01 does not.
      If bRuleApplies Then
        If uw.CFNotSet_ConfigurationContainsTransomRectangle Then
          uw.CF_ConfigurationContainsTransomRectangle = CustomCondition("ConfigurationContainsTransomRectangle", New NonCS_Pricing.CustomPricingConditionParam(container, m_iPriceBookID))
          uw.CFNotSet_ConfigurationContainsTransomRectangle = False
        End If
        bRuleApplies = uw.CF_ConfigurationContainsTransomRectangle
      End If
      If Not bRuleApplies Then
        bRuleApplies = (uw.QV23_Frame_OtherJambExtensionWidthAnswer = "9 1/4"" (Extended to Interior)")
        If bRuleApplies Then
          If uw.CFNotSet_ConfigurationContainsTransomRectangle Then
            uw.CF_ConfigurationContainsTransomRectangle = CustomCondition("ConfigurationContainsTransomRectangle", New NonCS_Pricing.CustomPricingConditionParam(container, m_iPriceBookID))
            uw.CFNotSet_ConfigurationContainsTransomRectangle = False
          End If
          bRuleApplies = uw.CF_ConfigurationContainsTransomRectangle
        End If
      End If
      ' Adds 38 on top of any earlier Interior Frame Extension amount, including the 53 from the
      ' rule above.
      If bRuleApplies Then

        tempPriceValue = 0

        tempPriceValue += 38
        'add pricing ruletext trace record 
        PriceValue = tempPriceValue
        ' end add pricing ruletext trace record 

        tempPriceValue += container.GetPriceModValue("Interior Frame Extension")
        container.SetPriceModValue("Interior Frame Extension", tempPriceValue)
        AddPricingHistory("Interior Frame Extension", tempPriceValue, index, -1, -1, -1, "+", 36214, PriceValue, False)

      End If
      ' Interior Frame Extension
      bRuleApplies = (uw.QV25_Frame_CustomInteriorJambExtensionWidthFloatValue >= 17 / 8)
      ' 17 / 8 is 2.125. This rule has no answer-text fallback, and widths between 1.875 and 2 or
      ' between 2 and 2.125 pass none of the three width tests.
      If bRuleApplies Then
        If uw.CFNotSet_ConfigurationContainsTransomRectangle Then
          uw.CF_ConfigurationContainsTransomRectangle = CustomCondition("ConfigurationContainsTransomRectangle", New NonCS_Pricing.CustomPricingConditionParam(container, m_iPriceBookID))
          uw.CFNotSet_ConfigurationContainsTransomRectangle = False
        End If
        bRuleApplies = uw.CF_ConfigurationContainsTransomRectangle
      End If
      ' Adds 76; because this width range cannot overlap the first two, a window gets at most one
      ' width-based amount, although an answer-text match can add a second.
      If bRuleApplies Then

        tempPriceValue = 0

        tempPriceValue += 76
        'add pricing ruletext trace record 
        PriceValue = tempPriceValue
        ' end add pricing ruletext trace record 

        tempPriceValue += container.GetPriceModValue("Interior Frame Extension")
        container.SetPriceModValue("Interior Frame Extension", tempPriceValue)
        AddPricingHistory("Interior Frame Extension", tempPriceValue, index, -1, -1, -1, "+", 36215, PriceValue, False)

      End If
      ' Base Price
      If (((uw.iPType = ProductTypes.FixedLight AndAlso uw.QV53_DoorPanel_DoorGlassFamilyAnswer <> "No Glass" AndAlso IsVisible(uw.Q53_DoorPanel_DoorGlassFamily)) AndAlso (uw.QV53_DoorPanel_DoorGlassFamilyAnswer <> "Standard Complete Line" AndAlso IsVisible(uw.Q53_DoorPanel_DoorGlassFamily)))) Then

        ' Both inequality tests also require the glass family question to be visible, so a hidden
        ' question never forces this Base Price override; a visible blank answer does satisfy
        ' both.
        tempPriceValue = 0

        tempPriceValue += 999998
        'add pricing ruletext trace record 
        PriceValue = tempPriceValue
        ' end add pricing ruletext trace record 

        container.SetPriceModValue("Base Price", tempPriceValue)
        AddPricingHistory("Base Price", tempPriceValue, index, -1, -1, -1, "=", 36764, PriceValue, False)

      End If
      ' Custom Glass Price
      If (((uw.iPType = ProductTypes.FixedLight AndAlso uw.QV46_UnitType_OperationVentingAnswer = "Transom" AndAlso IsVisible(uw.Q46_UnitType_OperationVenting)) AndAlso (uw.QV53_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" AndAlso IsVisible(uw.Q53_DoorPanel_DoorGlassFamily))) AndAlso (uw.QV50_DoorPanel_StandardGlazingMethodAnswer = "Triple Sealed Unit" AndAlso IsVisible(uw.Q50_DoorPanel_StandardGlazingMethod)) AndAlso (uw.QV51_DoorPanel_EnergeticGlassAnswer = "Clear" AndAlso IsVisible(uw.Q51_DoorPanel_EnergeticGlass))) Then

        ' All four questions must be visible with exactly these answers before the Custom Glass
        ' Price is overwritten.
        tempPriceValue = 0

        tempPriceValue += 999998
        'add pricing ruletext trace record 
        PriceValue = tempPriceValue
        ' end add pricing ruletext trace record 

        container.SetPriceModValue("Custom Glass Price", tempPriceValue)
        AddPricingHistory("Custom Glass Price", tempPriceValue, index, -1, -1, -1, "=", 62692, PriceValue, False)

      End If
      ' Transom Paint Charge
      If (((uw.iPType = ProductTypes.FixedLight AndAlso uw.QV52_Frame_TransomFrameMaterialAnswer = "Welded PVC" AndAlso IsVisible(uw.Q52_Frame_TransomFrameMaterial)) AndAlso (uw.QV40_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(uw.Q40_ColorFinish_Paint)) AndAlso (uw.QV54_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso IsVisible(uw.Q54_ColorFinish_ExteriorPaintColor))) OrElse ((uw.iPType = ProductTypes.FixedLight AndAlso uw.QV52_Frame_TransomFrameMaterialAnswer = "Welded PVC" AndAlso IsVisible(uw.Q52_Frame_TransomFrameMaterial)) AndAlso (uw.QV40_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(uw.Q40_ColorFinish_Paint)) AndAlso (uw.QV55_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" AndAlso IsVisible(uw.Q55_ColorFinish_InteriorPaintColor)))) Then


        ' Sets 165 for a visible "Welded PVC" transom painted on one side in a single colour; the
        ' Exterior and Interior branches are alternatives, and either one alone sets the value.
        tempPriceValue = 0

        tempPriceValue += 165
        'add pricing ruletext trace record 
        PriceValue = tempPriceValue
        ' end add pricing ruletext trace record 

        container.SetPriceModValue("Transom Paint Charge", tempPriceValue)
        AddPricingHistory("Transom Paint Charge", tempPriceValue, index, -1, -1, -1, "=", 36798, PriceValue, False)

      End If
      ' Transom Paint Charge
      If (uw.iPType = ProductTypes.FixedLight AndAlso uw.QV52_Frame_TransomFrameMaterialAnswer = "Welded PVC" AndAlso IsVisible(uw.Q52_Frame_TransomFrameMaterial) AndAlso uw.QV40_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(uw.Q40_ColorFinish_Paint)) Then


        ' The Paint answer cannot equal both this text and "Exterior" or "Interior", so at most
        ' one of the two "=" paint rules fires, giving 165 or 277.
        tempPriceValue = 0

        tempPriceValue += 277
        'add pricing ruletext trace record 
        PriceValue = tempPriceValue
        ' end add pricing ruletext trace record 

        container.SetPriceModValue("Transom Paint Charge", tempPriceValue)
        AddPricingHistory("Transom Paint Charge", tempPriceValue, index, -1, -1, -1, "=", 39086, PriceValue, False)

      End If
      ' Transom Paint Charge
      If ((Not String.IsNullOrEmpty(uw.QV56_ColorFinish_ExteriorColorAnswer) AndAlso uw.QV56_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(uw.Q56_ColorFinish_ExteriorColor) AndAlso uw.QV40_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(uw.Q40_ColorFinish_Paint)) OrElse (Not String.IsNullOrEmpty(uw.QV57_ColorFinish_InteriorColorAnswer) AndAlso uw.QV57_ColorFinish_InteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(uw.Q57_ColorFinish_InteriorColor) AndAlso uw.QV40_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(uw.Q40_ColorFinish_Paint)) OrElse (Not String.IsNullOrEmpty(uw.QV58_ColorFinish_PaintColorAnswer) AndAlso uw.QV58_ColorFinish_PaintColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(uw.Q58_ColorFinish_PaintColor) AndAlso uw.QV40_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(uw.Q40_ColorFinish_Paint)) OrElse (Not String.IsNullOrEmpty(uw.QV56_ColorFinish_ExteriorColorAnswer) AndAlso uw.QV56_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(uw.Q56_ColorFinish_ExteriorColor) AndAlso uw.QV40_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(uw.Q40_ColorFinish_Paint)) OrElse (Not String.IsNullOrEmpty(uw.QV57_ColorFinish_InteriorColorAnswer) AndAlso uw.QV57_ColorFinish_InteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(uw.Q57_ColorFinish_InteriorColor) AndAlso uw.QV40_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(uw.Q40_ColorFinish_Paint))) Then

        ' Doubles whatever Transom Paint Charge holds at this point, so it must stay after the two
        ' "=" rules: 165 becomes 330 and 277 becomes 554. The IsNullOrEmpty checks come first so
        ' StartsWith is never called on Nothing, and the comparison ignores case.
        tempPriceValue = 0

        tempPriceValue += 2
        'add pricing ruletext trace record 
        PriceValue = tempPriceValue
        ' end add pricing ruletext trace record 

        tempPriceValue *= container.GetPriceModValue("Transom Paint Charge")
        ' This multiplier does not test FixedLight or Welded PVC, so it scales the stored charge
        ' whenever an "ST-" colour matches the painted side.
        container.SetPriceModValue("Transom Paint Charge", tempPriceValue)
        AddPricingHistory("Transom Paint Charge", tempPriceValue, index, -1, -1, -1, "x", 72838, PriceValue, False)

      End If
      ' Sill Extension
      If (((uw.iSeriesID = 5 AndAlso uw.QV21_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""" AndAlso IsVisible(uw.Q21_Frame_BrickmouldorNailFin)) OrElse (uw.iSeriesID = 2 AndAlso uw.QV21_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""" AndAlso IsVisible(uw.Q21_Frame_BrickmouldorNailFin)) OrElse (uw.iSeriesID = 4 AndAlso uw.QV21_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""" AndAlso IsVisible(uw.Q21_Frame_BrickmouldorNailFin)) OrElse (uw.iSeriesID = 6 AndAlso uw.QV21_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""" AndAlso IsVisible(uw.Q21_Frame_BrickmouldorNailFin)) OrElse (uw.iSeriesID = 19 AndAlso uw.QV21_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""" AndAlso IsVisible(uw.Q21_Frame_BrickmouldorNailFin)))) Then

        ' For series 5, 2, 4, 6 or 19 with this brickmould answer, Sill Extension is overwritten
        ' with 0, which cancels any earlier value; PriceValue logs that 0.
        tempPriceValue = 0


        'add pricing ruletext trace record 
        PriceValue = tempPriceValue
        ' end add pricing ruletext trace record 

        container.SetPriceModValue("Sill Extension", tempPriceValue)
        AddPricingHistory("Sill Extension", tempPriceValue, index, -1, -1, -1, "=", 62475, PriceValue, False)

      End If
      ' Brickmould
      If (((uw.iSeriesID = 5 AndAlso uw.QV16_Frame_SillFinishAnswer = "Champagne Anodized" AndAlso IsVisible(uw.Q16_Frame_SillFinish) AndAlso uw.QV21_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""" AndAlso IsVisible(uw.Q21_Frame_BrickmouldorNailFin)) OrElse (uw.iSeriesID = 2 AndAlso uw.QV16_Frame_SillFinishAnswer = "Champagne Anodized" AndAlso IsVisible(uw.Q16_Frame_SillFinish) AndAlso uw.QV21_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""" AndAlso IsVisible(uw.Q21_Frame_BrickmouldorNailFin)) OrElse (uw.iSeriesID = 4 AndAlso uw.QV16_Frame_SillFinishAnswer = "Champagne Anodized" AndAlso IsVisible(uw.Q16_Frame_SillFinish) AndAlso uw.QV21_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""" AndAlso IsVisible(uw.Q21_Frame_BrickmouldorNailFin)) OrElse (uw.iSeriesID = 6 AndAlso uw.QV16_Frame_SillFinishAnswer = "Champagne Anodized" AndAlso IsVisible(uw.Q16_Frame_SillFinish) AndAlso uw.QV21_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""" AndAlso IsVisible(uw.Q21_Frame_BrickmouldorNailFin)) OrElse (uw.iSeriesID = 19 AndAlso uw.QV16_Frame_SillFinishAnswer = "Champagne Anodized" AndAlso IsVisible(uw.Q16_Frame_SillFinish) AndAlso uw.QV21_Frame_BrickmouldorNailFinAnswer = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""" AndAlso IsVisible(uw.Q21_Frame_BrickmouldorNailFin)))) Then

        ' Requires the same series and brickmould answer plus a visible "Champagne Anodized" sill
        ' finish, then adds 10 to the existing Brickmould value, for example 15 becomes 25.
        tempPriceValue = 0

        tempPriceValue += 10
        'add pricing ruletext trace record 
        PriceValue = tempPriceValue
        ' end add pricing ruletext trace record 

        tempPriceValue += container.GetPriceModValue("Brickmould")
        container.SetPriceModValue("Brickmould", tempPriceValue)
        AddPricingHistory("Brickmould", tempPriceValue, index, -1, -1, -1, "+", 62476, PriceValue, False)

      End If

    Next

  End Sub

      End Class
