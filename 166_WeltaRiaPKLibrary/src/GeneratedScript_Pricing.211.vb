Partial Public Class GeneratedScript_Pricing
  Inherits NonCS_Pricing

  <JitInPKCaching()>
  Private Sub GeneratePriceMods_PB8_R74678(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    'Pricing for Unit Windows and SubUnits not associated to a WindowSet 
    Dim dPMVal As Single
    Dim bResult As Boolean = True
    Dim dOrigValue As Single

    If bResult = True Then
      dPMVal = 0
      ''***Modified to apply all the changes to the price mod from the code snippets in which we are
      ''***modifying price mods.
      dPMVal += 999998
      ''***End of modification
      dOrigValue = dPMVal
      ' 999998 is below 2^24 (16,777,216), so a Single holds it exactly. The transom branches
      ' below set Base Price again after this.
      winPMC.SetPriceModValue("Base Price", dPMVal)
      ' dOrigValue was copied from dPMVal just before, so the history receives the same value
      ' twice.
      AddPricingHistory("Base Price", dPMVal, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 74671, dOrigValue, False)
    End If

    ' Exact string match on the glass family answer. The Lite Price is set only for doors with
    ' that answer.
    If winProps.iPType = ProductTypes.PT_DOOR AndAlso winProps.QV108_DoorPanel_DoorGlassFamilyAnswer = "Standard Complete Line" Then
      'Trigger A - Lite Price
      'Formula - 999,998

      bResult = True
      If bResult = True Then
        dPMVal = 0
        ''***Modified to apply all the changes to the price mod from the code snippets in which we are
        ''***modifying price mods.
        dPMVal += 999998
        ''***End of modification
        dOrigValue = dPMVal
        winPMC.SetPriceModValue("Lite Price", dPMVal)
        ' The Lite Price is recorded only when the door glass family test at the top of this block
        ' passes.
        AddPricingHistory("Lite Price", dPMVal, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 74651, dOrigValue, False)
      End If

    End If

    ' Wood and Welded PVC are different answers to the same question, so at most one of these two
    ' material branches runs for a unit.
    If winProps.iPType = ProductTypes.PT_DOOR AndAlso winProps.iShape = WindowTypes.eRectangular AndAlso winProps.QV147_Frame_TransomFrameMaterialAnswer = "Wood" Then
      GeneratePriceMods_PB8_R71061(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit) ''Abs Position:  3 Calculate Price for Wood Transom
    End If

    If winProps.iPType = ProductTypes.PT_DOOR AndAlso winProps.iShape = WindowTypes.eRectangular AndAlso winProps.QV147_Frame_TransomFrameMaterialAnswer = "Welded PVC" Then
      GeneratePriceMods_PB8_R71060(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit) ''Abs Position:  3 Calculate Price for PVC Transom
    End If

    ' All three conditions must hold, and each answer counts only while its question is visible. A
    ' hidden glazing question keeps R70999 from running.
    bResult = winProps.QV117_DoorPanel_StandardGlazingMethodAnswer = "Double Sealed Unit" AndAlso IsVisible(winProps.Q117_DoorPanel_StandardGlazingMethod)
    'Trigger B - Glass price for Clear
    'Trigger A - Trigger for Clear glass in a door
    bResult = bResult AndAlso winProps.QV119_DoorPanel_StandardGlazingTypeAnswer = "Clear" AndAlso IsVisible(winProps.Q119_DoorPanel_StandardGlazingType)
    'Trigger C - Control for glass types 
    bResult = bResult AndAlso winProps.QV119_DoorPanel_StandardGlazingTypeAnswer <> "Custom Door Glass" AndAlso IsVisible(winProps.Q119_DoorPanel_StandardGlazingType)
    ' Glass prices are added through R70999 independently of the transom and material branches
    ' above.
    If bResult Then
      'Formula - 70999

      GeneratePriceMods_PB8_R70999(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit) ''Abs Position:  8 Doors, check for glass prices
    End If

    ' This flag is shared with the Wood and PVC branches above, which run first and may already
    ' have set it. When they have, the cached result is reused here and CustomCondition is not
    ' called again for this winProps.
    If winProps.CFNotSet_isTopliteHeight614 Then
      winProps.CF_isTopliteHeight614 = CustomCondition("isTopliteHeight(6|14)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
      winProps.CFNotSet_isTopliteHeight614 = False
    End If
    ' This and the two height branches below do not test product type, shape or frame material.
    ' They run after the material branches, so anything they set is applied after the transom
    ' price.
    If winProps.CF_isTopliteHeight614 Then
      GeneratePriceMods_PB8_R74654(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit) ''Abs Position:  3 Rectangular Transom Wood
    End If

    If winProps.CFNotSet_isTopliteHeight140126 Then
      ' The lower bound of 14.01 is passed as written in the condition text. The routine sees only
      ' this string and the price book ID.
      winProps.CF_isTopliteHeight140126 = CustomCondition("isTopliteHeight(14.01|26)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
      winProps.CFNotSet_isTopliteHeight140126 = False
    End If
    If winProps.CF_isTopliteHeight140126 Then
      GeneratePriceMods_PB8_R74665(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit) ''Abs Position:  3 Rectangular Transom Wood--retest
    End If

    If winProps.CFNotSet_isTopliteHeight260138 Then
      ' The lower bound of 26.01 is passed as written in the condition text, as with the 14.01
      ' range.
      winProps.CF_isTopliteHeight260138 = CustomCondition("isTopliteHeight(26.01|38)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
      winProps.CFNotSet_isTopliteHeight260138 = False
    End If
    If winProps.CF_isTopliteHeight260138 Then
      GeneratePriceMods_PB8_R74670(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit) ''Abs Position:  3 Transom Rectangular Wood 26-38--retest
    End If


  End Sub

  <JitInPKCaching()>
  Private Sub GeneratePriceMods_PB8_R71061(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

    ' The height result is cached on winProps the first time any caller needs it. Wood, PVC and
    ' the top-level routine all read the same flag, so whichever runs first decides the value for
    ' the rest of this unit's pricing.
    If winProps.CFNotSet_isTopliteHeight614 Then
      winProps.CF_isTopliteHeight614 = CustomCondition("isTopliteHeight(6|14)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
      winProps.CFNotSet_isTopliteHeight614 = False
    End If
    ' The three height tests are separate If blocks, not ElseIf. If more than one condition held,
    ' each branch would run in this order, and the Base Price set last would be the one that
    ' stands.
    If winProps.CF_isTopliteHeight614 Then
      GeneratePriceMods_PB8_R74648(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit) ''Abs Position:  4 Transom Rectangular Wood 5-6 4-14
    End If

    If winProps.CFNotSet_isTopliteHeight140126 Then
      winProps.CF_isTopliteHeight140126 = CustomCondition("isTopliteHeight(14.01|26)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
      winProps.CFNotSet_isTopliteHeight140126 = False
    End If
    If winProps.CF_isTopliteHeight140126 Then
      GeneratePriceMods_PB8_R74649(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit) ''Abs Position:  4 Transom Rectangular Wood 5-6 14-26
    End If

    If winProps.CFNotSet_isTopliteHeight260138 Then
      winProps.CF_isTopliteHeight260138 = CustomCondition("isTopliteHeight(26.01|38)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
      winProps.CFNotSet_isTopliteHeight260138 = False
    End If
    If winProps.CF_isTopliteHeight260138 Then
      GeneratePriceMods_PB8_R74650(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit) ''Abs Position:  4 Transom Rectangular Wood 5-6 26-38  OK
    End If


  End Sub

  <JitInPKCaching()>
  Private Sub GeneratePriceMods_PB8_R74648(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    'Trigger G - Window/Door Transoms Height of 61/4" to 14" with jamb depth 4 9/16" to 5 1/2".
    'PUT in Formula - Frame Width - 71053

    If winProps.QV3_Frame_BaseJambDepthAnswer = "4 9/16""" OrElse winProps.QV3_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV3_Frame_BaseJambDepthAnswer = "5 1/2""" Then
      GeneratePriceMods_PB8_R71053(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit) ''Abs Position:  0 Transom Rectangular Wood 4-5 H:4-14
    End If

    'Trigger H - Window/Door Transoms Height of 61/4" to 14" with jamb depth 6 9/16" to 7 1/2".
    'PUT in Formula - Frame Width - 71054

    If winProps.QV3_Frame_BaseJambDepthAnswer = "6 9/16""" OrElse winProps.QV3_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV3_Frame_BaseJambDepthAnswer = "7 1/2""" Then
      GeneratePriceMods_PB8_R71054(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit) ''Abs Position:  1 Transom Rectangular Wood 6-7 H:4-14
    End If


  End Sub

  <JitInPKCaching()>
  Private Sub GeneratePriceMods_PB8_R71053(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    'Trigger G - Transoms with jamb depth 4 9/16 to 5 1/2, 
    'PUT in Formula - Frame Width - 71053

    Dim lPMVal As Single
    Dim bResult As Boolean = True
    Dim lOrigValue As Single

    If bResult = True Then
      'Formula - Frame Width - 71053
      '   (PB (Transom Rect Base Price Wood 4-5 H06-14) * Inp (Door Frame Width) )     'ok

      'regular price book check for unit types
      lPMVal = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.DS_WIDEST, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
      ' lPMVal holds the rounded width until here, then the price-book value for that width. The
      ' looked-up value is stored as is, with no multiply in this code. For example, a widest
      ' frame width of 35.237 rounds to 35.24, and 35.24 is the lookup key.
      lPMVal = DataAccess.LookupPricingDim("Transom Rect Base Price Wood 4-5 H06-14", "0", lPMVal)
      lOrigValue = lPMVal
      ' Overwrites the Base Price set earlier in R74678.
      winPMC.SetPriceModValue("Base Price", lPMVal)
      ' The original and final values passed here are identical because nothing changes lPMVal
      ' between the copy and this call.
      AddPricingHistory("Base Price", lPMVal, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 71369, lOrigValue)

    End If

  End Sub

  <JitInPKCaching()>
  Private Sub GeneratePriceMods_PB8_R71054(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    'Trigger H - Transoms with a jamb depth of 6 9/16 to 7 1/2
    'Put in Formula - Frame Width - 71054

    Dim lPMVal As Single
    Dim bResult As Boolean = True
    Dim lOrigValue As Single

    If bResult = True Then
      'Formula - Frame Width - 71054
      '  (PB (Transom Rect Base Price Wood 6-7 H06-14) * Inp (Door Frame Width) )     'ok

      'regular price book check for unit types
      lPMVal = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.DS_WIDEST, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
      ' Same width rounding as R71053. Only the price-book table differs, keyed to the 6-7 jamb
      ' depths at heights 6-14.
      lPMVal = DataAccess.LookupPricingDim("Transom Rect Base Price Wood 6-7 H06-14", "0", lPMVal)
      lOrigValue = lPMVal
      winPMC.SetPriceModValue("Base Price", lPMVal)
      AddPricingHistory("Base Price", lPMVal, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 71373, lOrigValue)

    End If

  End Sub

  <JitInPKCaching()>
  Private Sub GeneratePriceMods_PB8_R74649(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    'Trigger G - Window/Door Transoms Height of 14" to 26" with jamb depth 4 9/16" to 5 1/2".
    'Put in Formula - Transom Height - 71370

    If winProps.QV3_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV3_Frame_BaseJambDepthAnswer = "4 9/16""" Then
      GeneratePriceMods_PB8_R74656(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit) ''Abs Position:  0 Transom Rectangular Wood 4-5 H:14-26     ok
    End If

    'Trigger H - Window/Door Transoms Height of 14" to 26" with jamb depth 6 9/16" to 7 1/2".
    'Put in Formula - Transom Height - 71371

    If winProps.QV3_Frame_BaseJambDepthAnswer = "6 9/16""" AndAlso IsVisible(winProps.Q3_Frame_BaseJambDepth) _
    OrElse winProps.QV3_Frame_BaseJambDepthAnswer = "7 1/4""" AndAlso IsVisible(winProps.Q3_Frame_BaseJambDepth) _
    OrElse winProps.QV3_Frame_BaseJambDepthAnswer = "7 1/2""" AndAlso IsVisible(winProps.Q3_Frame_BaseJambDepth) Then
      GeneratePriceMods_PB8_R74658(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit) ''Abs Position:  1 Transom Rectangular Wood 6-7 H:14-26    ok
    End If

  End Sub

  <JitInPKCaching()>
  Private Sub GeneratePriceMods_PB8_R74656(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    'Trigger G - Transoms with jamb depth 4 9/16 to 5 1/2, 
    'Put in Formula - Frame Width - 81220

    Dim lPMVal As Single
    Dim bResult As Boolean = True
    Dim lOrigValue As Single

    If bResult = True Then
      'Formula - Frame Width - 81220
      '   (Window - PB (Transom Rect Base Price Wood 4-5 H14-26) * Inp (Window Frame Width))    'ok

      'regular price book check for unit types
      lPMVal = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.DS_WIDEST, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
      ' The table is for 4-5 jamb depth at transom heights 14-26. The width key is computed
      ' exactly as at heights 6-14.
      lPMVal = DataAccess.LookupPricingDim("Transom Rect Base Price Wood 4-5 H14-26", "0", lPMVal)
      lOrigValue = lPMVal
      winPMC.SetPriceModValue("Base Price", lPMVal)
      AddPricingHistory("Base Price", lPMVal, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 71370, lOrigValue)

    End If

  End Sub

  <JitInPKCaching()>
  Private Sub GeneratePriceMods_PB8_R74658(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    'Trigger H - Transoms with jamb depth 6 9/16 to 7 1/2
    'Put in Formula - Frame Width - 81221

    Dim lPMVal As Single
    Dim bResult As Boolean = True
    Dim lOrigValue As Single

    If bResult = True Then
      'Formula - Frame Width - 81221
      '   (Window - PB (Transom Rect Base Price Wood 6-7 H14-26) * Inp (Window Frame Width))    'ok

      'regular price book check for unit types
      lPMVal = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.DS_WIDEST, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
      ' The table is for 6-7 jamb depth at heights 14-26.
      lPMVal = DataAccess.LookupPricingDim("Transom Rect Base Price Wood 6-7 H14-26", "0", lPMVal)
      lOrigValue = lPMVal
      winPMC.SetPriceModValue("Base Price", lPMVal)
      AddPricingHistory("Base Price", lPMVal, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 74657, lOrigValue)

    End If

  End Sub
  <JitInPKCaching()>
  Private Sub GeneratePriceMods_PB8_R74650(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    'Trigger G - Window/Door Transoms Height of 26" to 38" with jamb depth 4 9/16" to 5 1/2".
    'Put in Formula - Transom Height - 71372

    If winProps.QV3_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV3_Frame_BaseJambDepthAnswer = "4 9/16""" Then
      GeneratePriceMods_PB8_R74659(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit) ''Abs Position:  0 Transom Rectangular Wood 4-5 H:26-38  ok
    End If

    'Trigger H - Window/Door Transoms Height of 26" to 38" with jamb depth 6 9/16" to 7 1/2".
    'Put in Formula - Transom Height - 71373

    If winProps.QV3_Frame_BaseJambDepthAnswer = "6 9/16""" AndAlso IsVisible(winProps.Q3_Frame_BaseJambDepth) OrElse winProps.QV3_Frame_BaseJambDepthAnswer = "7 1/4""" AndAlso IsVisible(winProps.Q3_Frame_BaseJambDepth) OrElse winProps.QV3_Frame_BaseJambDepthAnswer = "7 1/2""" AndAlso IsVisible(winProps.Q3_Frame_BaseJambDepth) Then
      GeneratePriceMods_PB8_R74662(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit) ''Abs Position:  1 Transom Rectangular Wood 6-7 H:26-38  ok
    End If


  End Sub

  <JitInPKCaching()>
  Private Sub GeneratePriceMods_PB8_R74659(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    'Trigger G - Transoms with jamb depth 4 9/16 to 5 1/2, 
    'Put in Formula - Frame Width - 81224

    Dim lPMVal As Single
    Dim bResult As Boolean = True
    Dim lOrigValue As Single

    If bResult = True Then
      'Formula - Frame Width - 81224
      '   (Window - PB (Transom Rect Base Price Wood 4-5 H26-38) * Inp (Window Frame Width))     'ok

      'regular price book check for unit types
      lPMVal = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.DS_WIDEST, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
      ' The table is for 4-5 jamb depth at heights 26-38.
      lPMVal = DataAccess.LookupPricingDim("Transom Rect Base Price Wood 4-5 H26-38", "0", lPMVal)
      lOrigValue = lPMVal
      winPMC.SetPriceModValue("Base Price", lPMVal)
      AddPricingHistory("Base Price", lPMVal, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 71372, lOrigValue)

    End If

  End Sub

  <JitInPKCaching()>
  Private Sub GeneratePriceMods_PB8_R74662(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    'Trigger H - Transoms with jamb depth 6 9/16 to 7 1/2
    'Put in Formula - Frame Width - 81226

    Dim lPMVal As Single
    Dim bResult As Boolean = True
    Dim lOrigValue As Single

    If bResult = True Then
      'Formula - Frame Width - 81226
      '   (Window - PB (Transom Rect Base Price Wood 6-7 H26-38) * Inp (Window Frame Width))     'ok

      'regular price book check for unit types
      lPMVal = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.DS_WIDEST, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
      ' The table is for 6-7 jamb depth at heights 26-38.
      lPMVal = DataAccess.LookupPricingDim("Transom Rect Base Price Wood 6-7 H26-38", "0", lPMVal)
      lOrigValue = lPMVal
      winPMC.SetPriceModValue("Base Price", lPMVal)
      AddPricingHistory("Base Price", lPMVal, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 74660, lOrigValue)

    End If


  End Sub
  <JitInPKCaching()>
  Private Sub GeneratePriceMods_PB8_R71060(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    'Pricing for Welded PVC Frame 
    ''  choose frame rout
    ''  select core
    ''  Apply template rules
    ''  cut raw wood profiles
    ''  cut raw interlocks

    If winProps.CFNotSet_isTopliteHeight614 Then
      ' Evaluated here only if neither R74678 nor R71061 has set the flag yet for this winProps.
      winProps.CF_isTopliteHeight614 = CustomCondition("isTopliteHeight(6|14)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
      winProps.CFNotSet_isTopliteHeight614 = False
    End If
    If winProps.CF_isTopliteHeight614 Then
      GeneratePriceMods_PB8_R71058(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit) ''Abs Position:  3 PVC Transom Flat 6-14 OK
    End If

    If winProps.CFNotSet_isTopliteHeight140126 Then
      winProps.CF_isTopliteHeight140126 = CustomCondition("isTopliteHeight(14.01|26)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
      winProps.CFNotSet_isTopliteHeight140126 = False
    End If
    If winProps.CF_isTopliteHeight140126 Then
      GeneratePriceMods_PB8_R71055(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit) ''Abs Position:  5 PVC Transom Flat 14-26
    End If

    If winProps.CFNotSet_isTopliteHeight260138 Then
      winProps.CF_isTopliteHeight260138 = CustomCondition("isTopliteHeight(26.01|38)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
      winProps.CFNotSet_isTopliteHeight260138 = False
    End If
    If winProps.CF_isTopliteHeight260138 Then
      GeneratePriceMods_PB8_R71056(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit) ''Abs Position:  6 PVC Transom Flat 26-38
    End If


    ' Runs after the height-based Base Price above. R74913 is called only when the exterior
    ' material answer matches and its question is visible.
    If winProps.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside" AndAlso IsVisible(winProps.Q25_Frame_ExteriorFrameMaterial) Then
      GeneratePriceMods_PB8_R74913(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit) ''Abs Position:  3 Pricing Template-PVC Transom Price Formulas
    End If

  End Sub

  <JitInPKCaching()>
  Private Sub GeneratePriceMods_PB8_R71058(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    'Trigger A - If Heights are between 6 and 14
    'Trigger B - Depth between 0 and 5.49
    'Formula - Frame Width - 81247

    Dim lPMVal As Single
    Dim bResult As Boolean = True
    Dim lOrigValue As Single

    ' Jamb depth ranges are cached on winProps like the height flags. Once set, a later call for
    ' the same winProps reuses the stored result.
    If winProps.CFNotSet_isTopliteJamb0549 Then
      winProps.CF_isTopliteJamb0549 = CustomCondition("isTopliteJamb(0|5.49)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
      winProps.CFNotSet_isTopliteJamb0549 = False
    End If
    ' The three jamb ranges below are checked independently. 0-5.49, 5.5-9.874 and 9.875-13.5 each
    ' write Base Price with "=". If two conditions held, the later lookup in this method would be
    ' the one left in place.
    If winProps.CF_isTopliteJamb0549 Then
      If bResult = True Then
        'Formula - Frame Width - 81247
        '  (PB (Transom Rect Base Price PVC H06-14 4) * Inp (Door Frame Width) )     'ok

        'regular price book check for unit types
        lPMVal = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.DS_WIDEST, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
        ' The table is for PVC at heights 6-14 with jamb depth 0-5.49.
        lPMVal = DataAccess.LookupPricingDim("Transom Rect Base Price PVC H06-14 4", "0", lPMVal)
        lOrigValue = lPMVal
        winPMC.SetPriceModValue("Base Price", lPMVal)
        AddPricingHistory("Base Price", lPMVal, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 71377, lOrigValue)

      End If
    End If

    If winProps.CFNotSet_isTopliteJamb559874 Then
      winProps.CF_isTopliteJamb559874 = CustomCondition("isTopliteJamb(5.5|9.874)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
      winProps.CFNotSet_isTopliteJamb559874 = False
    End If
    If winProps.CF_isTopliteJamb559874 Then
      'Trigger A - If Heights are between 6 and 14
      'Trigger C - Depth between 5.5 and 9.874
      'Formula - Frame Width - 81248

      'regular price book check for unit types
      lPMVal = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.DS_WIDEST, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
      ' Same width key as above, looked up in the 5-9 jamb table.
      lPMVal = DataAccess.LookupPricingDim("Transom Rect Base Price PVC H06-14 5-9", "0", lPMVal)
      lOrigValue = lPMVal
      winPMC.SetPriceModValue("Base Price", lPMVal)
      AddPricingHistory("Base Price", lPMVal, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 74672, lOrigValue)

    End If

    If winProps.CFNotSet_isTopliteJamb9875135 Then
      winProps.CF_isTopliteJamb9875135 = CustomCondition("isTopliteJamb(9.875|13.5)", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
      winProps.CFNotSet_isTopliteJamb9875135 = False
    End If
    If winProps.CF_isTopliteJamb9875135 Then
      'Trigger A - If Heights are between 6 and 14
      'Trigger D - Depth between 9.875 and 13.5
      'Formula - Frame Width - 81249

      'regular price book check for unit types
      lPMVal = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.DS_WIDEST, RoundingDirections.Closest, 0.01, RoundingDirections.Closest, 0.01, "Frame Width")
      ' Same width key as above, looked up in the 9-13 jamb table.
      lPMVal = DataAccess.LookupPricingDim("Transom Rect Base Price PVC H06-14 9-13", "0", lPMVal)
      lOrigValue = lPMVal
      winPMC.SetPriceModValue("Base Price", lPMVal)
      AddPricingHistory("Base Price", lPMVal, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 74673, lOrigValue)

    End If
  End Sub

End Class
