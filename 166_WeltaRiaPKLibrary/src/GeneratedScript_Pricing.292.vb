Imports WeltaRia.DataAccessInterface
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region " Generated code for rule 77230 "
    ''' <summary>
    ''' Sets the woodgrain staining pricemod from the price book when the door model is Embossed
    ''' or Flat with Q20 visible, or when the model is none of the four listed, or when the
    ''' series is 1, 18 or 19.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB9_R77230(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fPrice As Single
        ' Holds each price before it is committed, so AddPricingHistory receives it as the
        ' precommit amount. Despite the name, in this rule it carries staining prices, and it
        ' always equals fPrice when logged.
        Dim fBrickmouldPrice As Single
        Dim sPProductType As String = ""
        Dim sPColor As String = ""
        Dim sPartName As String = ""
        'IF ANSWER TO QUESTION IS (Q20.) AND (Q20.) IS VISIBLE
        If winProps.QV20_Garden_DoorModelAnswer = "Embossed" AndAlso IsVisible(winProps.Q20_Garden_DoorModel) OrElse winProps.QV20_Garden_DoorModelAnswer = "Flat" AndAlso IsVisible(winProps.Q20_Garden_DoorModel) Then
            'IF CURRENT ITEM PART MATCHES ANY OF THE FOLLOWING PART PROPERTIES
            sPProductType = CStr(winProps.iPType)
            sPColor = winProps.QV48_ColorFinish_PaintAnswer
            sPartName = "Slider Paint Garden - 2 Sides"
            'SET PM TO      Looked up from PA
            fPrice = DataAccess.LookupPricingAttr(sPartName, "0", sPProductType, sPColor, m_iPriceBookID)
            ' The looked-up amount is doubled, e.g. 150 from the price book becomes 300 on the
            ' item.
            fPrice = fPrice * 2
            'SAVE INITIAL PRECOMMIT PRICE
            fBrickmouldPrice = fPrice
            'SET PRICEMOD
            winPMC.SetPriceModValue("Woodgrain Staining - 2 Different Colors", fPrice)
            ' History ID 79074 marks this entry. The repeated block below writes the same
            ' pricemod name with the same price but logs 79075, so the history gets two rows.
            AddPricingHistory("Woodgrain Staining - 2 Different Colors", fPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 79074, fBrickmouldPrice, False)
            'IF CURRENT ITEM PART MATCHES ANY OF THE FOLLOWING PART PROPERTIES
            sPProductType = CStr(winProps.iPType)
            sPColor = winProps.QV48_ColorFinish_PaintAnswer
            sPartName = "Slider Paint Garden - 2 Sides"
            'SET PM TO      Looked up from PA
            fPrice = DataAccess.LookupPricingAttr(sPartName, "0", sPProductType, sPColor, m_iPriceBookID)
            fPrice = fPrice * 2
            'SAVE INITIAL PRECOMMIT PRICE
            fBrickmouldPrice = fPrice
            'SET PRICEMOD
            winPMC.SetPriceModValue("Woodgrain Staining - 2 Different Colors", fPrice)
            AddPricingHistory("Woodgrain Staining - 2 Different Colors", fPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 79075, fBrickmouldPrice, False)
        End If
        ' AndAlso binds tighter than OrElse, so the four door model tests form one group, and
        ' series 1, 19 or 18 each qualify alone whatever the door model is. An Embossed or
        ' Flat door in one of those series runs both this block and the one above, and this
        ' block writes last.
        If winProps.QV20_Garden_DoorModelAnswer <> "Embossed" AndAlso winProps.QV20_Garden_DoorModelAnswer <> "Flat" AndAlso winProps.QV20_Garden_DoorModelAnswer <> "Cambered Top" AndAlso winProps.QV20_Garden_DoorModelAnswer <> "Round Top" OrElse winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 18 Then
            'IF CURRENT ITEM PART MATCHES ANY OF THE FOLLOWING PART PROPERTIES
            sPProductType = CStr(winProps.iPType)
            sPColor = winProps.QV48_ColorFinish_PaintAnswer
            sPartName = "Slider Paint - 2 sides"
            'SET PM TO      Looked up from PA
            fPrice = DataAccess.LookupPricingAttr(sPartName, "0", sPProductType, sPColor, m_iPriceBookID)
            fPrice = fPrice * 2
            'SAVE INITIAL PRECOMMIT PRICE
            fBrickmouldPrice = fPrice
            'SET PRICEMOD
            winPMC.SetPriceModValue("Woodgrain Staining - 2 Different Colors", fPrice)
            AddPricingHistory("Woodgrain Staining - 2 Different Colors", fPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 79076, fBrickmouldPrice, False)
        End If
    End Sub
#End Region

#Region " Generated code for rule 77094 "
    ''' <summary>
    ''' Chooses among the three paint rules from the Q48 answer together with Q37 or Q53; each
    ''' callee writes its own pricemod name.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB9_R77094(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'IF ANSWER TO QUESTION (Q48.) IS = TO ANSWER (Exterior) AND (Q48.) IS VISIBLE
        If winProps.QV48_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) OrElse winProps.QV48_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) OrElse winProps.QV37_Frame_CompleteDoorAnswer = "Half Door (1 Set of Panel)" AndAlso IsVisible(winProps.Q37_Frame_CompleteDoor) AndAlso winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) Then
            GeneratePriceMods_PB9_R77593(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Both alternatives need "Different" on Q48; the door scope comes from either Q37
        ' (complete door) or Q53.
        If winProps.QV37_Frame_CompleteDoorAnswer = "Complete Door (2 Sets of Panel)" AndAlso IsVisible(winProps.Q37_Frame_CompleteDoor) AndAlso winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) OrElse winProps.QV53_UnitType_SliderPanelSetsAnswer = "Exterior and Interior" AndAlso IsVisible(winProps.Q53_UnitType_SliderPanelSets) AndAlso winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) Then
            GeneratePriceMods_PB9_R77594(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' This test is not exclusive of the first one: a half door with "Same" that also has
        ' "Exterior and Interior" on a visible Q53 reaches both 77593 and this call, so "Paint
        ' - 1 Side" and "Paint - 2 Sides" are both set.
        If winProps.QV37_Frame_CompleteDoorAnswer = "Complete Door (2 Sets of Panel)" AndAlso IsVisible(winProps.Q37_Frame_CompleteDoor) AndAlso winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) OrElse winProps.QV53_UnitType_SliderPanelSetsAnswer = "Exterior and Interior" AndAlso IsVisible(winProps.Q53_UnitType_SliderPanelSets) AndAlso winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) Then
            GeneratePriceMods_PB9_R77595(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
#End Region

#Region " Generated code for rule 77593 "
    ''' <summary>
    ''' Flat "Paint - 1 Side" charge by product type: patio door 1323, sliding door 1985,
    ''' French-style patio door 2646.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB9_R77593(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fPrice As Single
        Dim fBrickmouldPrice As Single
        ' Each block keys on one product type, and any other product type leaves the pricemod
        ' unset. The amount is fixed, e.g. 0 + 1323 = 1323.
        If winProps.iPType = ProductTypes.PanelSetPatioDoor Then
            'SET PM TO      1323
            fPrice = 0
            fPrice = fPrice + 1323
            'SAVE INITIAL PRECOMMIT PRICE
            fBrickmouldPrice = fPrice
            'SET PRICEMOD
            winPMC.SetPriceModValue("Paint - 1 Side", fPrice)
            AddPricingHistory("Paint - 1 Side", fPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78778, fBrickmouldPrice, False)
        End If
        If winProps.iPType = ProductTypes.PanelSetSlidingDoor Then
            'SET PM TO      1985
            fPrice = 0
            fPrice = fPrice + 1985
            'SAVE INITIAL PRECOMMIT PRICE
            fBrickmouldPrice = fPrice
            'SET PRICEMOD
            winPMC.SetPriceModValue("Paint - 1 Side", fPrice)
            AddPricingHistory("Paint - 1 Side", fPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78779, fBrickmouldPrice, False)
        End If
        If winProps.iPType = ProductTypes.PanelSetPatioDoorFrenchStyle Then
            'SET PM TO      2646
            fPrice = 0
            fPrice = fPrice + 2646
            'SAVE INITIAL PRECOMMIT PRICE
            fBrickmouldPrice = fPrice
            'SET PRICEMOD
            winPMC.SetPriceModValue("Paint - 1 Side", fPrice)
            AddPricingHistory("Paint - 1 Side", fPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78780, fBrickmouldPrice, False)
        End If
    End Sub
#End Region

#Region " Generated code for rule 77594 "
    ''' <summary>
    ''' Uses the same amounts as 77595 (2646, 3969, 5292) but writes them to "Paint - 2
    ''' Different Colors"; other product types set nothing.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB9_R77594(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fPrice As Single
        Dim fBrickmouldPrice As Single
        If winProps.iPType = ProductTypes.PanelSetPatioDoor Then
            'SET PM TO 2646
            fPrice = 0
            fPrice = fPrice + 2646
            'SAVE INITIAL PRECOMMIT PRICE
            fBrickmouldPrice = fPrice
            'SET PRICEMOD
            winPMC.SetPriceModValue("Paint - 2 Different Colors", fPrice)
            AddPricingHistory("Paint - 2 Different Colors", fPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78772, fBrickmouldPrice, False)
        End If
        If winProps.iPType = ProductTypes.PanelSetSlidingDoor Then
            'SET PM TO      3969
            fPrice = 0
            fPrice = fPrice + 3969
            'SAVE INITIAL PRECOMMIT PRICE
            fBrickmouldPrice = fPrice
            'SET PRICEMOD
            winPMC.SetPriceModValue("Paint - 2 Different Colors", fPrice)
            AddPricingHistory("Paint - 2 Different Colors", fPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78773, fBrickmouldPrice, False)
        End If
        If winProps.iPType = ProductTypes.PanelSetPatioDoorFrenchStyle Then
            'SET PM TO      5292
            fPrice = 0
            fPrice = fPrice + 5292
            'SAVE INITIAL PRECOMMIT PRICE
            fBrickmouldPrice = fPrice
            'SET PRICEMOD
            winPMC.SetPriceModValue("Paint - 2 Different Colors", fPrice)
            AddPricingHistory("Paint - 2 Different Colors", fPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78774, fBrickmouldPrice, False)
        End If
    End Sub
#End Region

#Region " Generated code for rule 77595 "
    ''' <summary>
    ''' Writes "Paint - 2 Sides" with the same per-type amounts as 77594.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB9_R77595(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fPrice As Single
        Dim fBrickmouldPrice As Single
        If winProps.iPType = ProductTypes.PanelSetPatioDoor Then
            'SET PM TO 2646
            fPrice = 0
            fPrice = fPrice + 2646
            'SAVE INITIAL PRECOMMIT PRICE
            fBrickmouldPrice = fPrice
            'SET PRICEMOD
            winPMC.SetPriceModValue("Paint - 2 Sides", fPrice)
            AddPricingHistory("Paint - 2 Sides", fPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78775, fBrickmouldPrice, False)
        End If
        If winProps.iPType = ProductTypes.PanelSetSlidingDoor Then
            'SET PM TO 3969
            fPrice = 0
            fPrice = fPrice + 3969
            'SAVE INITIAL PRECOMMIT PRICE
            fBrickmouldPrice = fPrice
            'SET PRICEMOD
            winPMC.SetPriceModValue("Paint - 2 Sides", fPrice)
            AddPricingHistory("Paint - 2 Sides", fPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78776, fBrickmouldPrice, False)
        End If
        If winProps.iPType = ProductTypes.PanelSetPatioDoorFrenchStyle Then
            'SET PM TO 5292
            fPrice = 0
            fPrice = fPrice + 5292
            'SAVE INITIAL PRECOMMIT PRICE
            fBrickmouldPrice = fPrice
            'SET PRICEMOD
            winPMC.SetPriceModValue("Paint - 2 Sides", fPrice)
            AddPricingHistory("Paint - 2 Sides", fPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78777, fBrickmouldPrice, False)
        End If
    End Sub
#End Region

#Region " Generated code for rule 77095 "
    ''' <summary>
    ''' Runs the brickmould paint rule and the jamb extension rule under separate, non-exclusive
    ''' tests.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB9_R77095(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' AndAlso binds tighter than OrElse, which gives three alternatives. The first has no
        ' series test and needs a brickmould answer other than Unanswered, None or Nail Fin
        ' Only, plus a paint answer other than Interior. Series 19 and 24 can also qualify
        ' with any paint answer, provided the exterior aluminum base color is answered and is
        ' none of the three whites listed.
        If winProps.QV27_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin) AndAlso winProps.QV27_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin) AndAlso winProps.QV27_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin) AndAlso winProps.QV48_ColorFinish_PaintAnswer <> "Interior" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) OrElse winProps.iSeriesID = 19 AndAlso winProps.QV27_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin) AndAlso winProps.QV27_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin) AndAlso winProps.QV27_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin) AndAlso winProps.QV38_BaseColor_ExteriorAluminumBaseColorAnswer <> "White (K-1285)" AndAlso IsVisible(winProps.Q38_BaseColor_ExteriorAluminumBaseColor) AndAlso winProps.QV38_BaseColor_ExteriorAluminumBaseColorAnswer <> "White #137 (Cream)" AndAlso IsVisible(winProps.Q38_BaseColor_ExteriorAluminumBaseColor) AndAlso winProps.QV38_BaseColor_ExteriorAluminumBaseColorAnswer <> "White #141" AndAlso IsVisible(winProps.Q38_BaseColor_ExteriorAluminumBaseColor) AndAlso winProps.QV38_BaseColor_ExteriorAluminumBaseColorAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q38_BaseColor_ExteriorAluminumBaseColor) OrElse winProps.iSeriesID = 24 AndAlso winProps.QV27_Frame_BrickmouldorNailFinAnswer <> "None" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin) AndAlso winProps.QV27_Frame_BrickmouldorNailFinAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin) AndAlso winProps.QV27_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only" AndAlso IsVisible(winProps.Q27_Frame_BrickmouldorNailFin) AndAlso winProps.QV38_BaseColor_ExteriorAluminumBaseColorAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q38_BaseColor_ExteriorAluminumBaseColor) AndAlso winProps.QV38_BaseColor_ExteriorAluminumBaseColorAnswer <> "White #141" AndAlso IsVisible(winProps.Q38_BaseColor_ExteriorAluminumBaseColor) AndAlso winProps.QV38_BaseColor_ExteriorAluminumBaseColorAnswer <> "White #137 (Cream)" AndAlso IsVisible(winProps.Q38_BaseColor_ExteriorAluminumBaseColor) AndAlso winProps.QV38_BaseColor_ExteriorAluminumBaseColorAnswer <> "White (K-1285)" AndAlso IsVisible(winProps.Q38_BaseColor_ExteriorAluminumBaseColor) Then
            GeneratePriceMods_PB9_R77231(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' This test is independent of the one above, so 77231 and 77232 can both run for one
        ' item. It needs the jamb answer "Other (Jamb Extension Included)" and a paint answer
        ' other than Exterior.
        If winProps.QV29_Frame_JambWidthAnswer = "Other (Jamb Extension Included)" AndAlso IsVisible(winProps.Q29_Frame_JambWidth) AndAlso winProps.QV48_ColorFinish_PaintAnswer <> "Exterior" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) Then
            GeneratePriceMods_PB9_R77232(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
#End Region

#Region " Generated code for rule 77231 "
    ''' <summary>
    ''' Splits brickmould paint by whether the chosen color starts with "ST-": non-ST colors go
    ''' to 77553 and ST colors go to 77554.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB9_R77231(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'IF ANSWER TO QUESTION (Q48.) IS = TO ANSWER        Yes (Exterior and Interior Same) AND (Q48.) IS VISIBLE AND ANSWER TO QUESTION (Q52.) DOES NOT BEGIN WITH    ST- AND (Q52.) IS VISIBLE OR ANSWER TO QUESTION (Q48.) IS = TO ANSWER        Yes (Exterior and Interior Different) AND (Q48.) IS VISIBLE AND ANSWER TO QUESTION (Q50.) DOES NOT BEGIN WITH    ST- AND (Q50.) IS VISIBLE OR ANSWER TO QUESTION (Q48.) IS = TO ANSWER        Exterior AND (Q48.) IS VISIBLE AND ANSWER TO QUESTION (Q50.) DOES NOT BEGIN WITH    ST- AND (Q50.) IS VISIBLE
        If winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) AndAlso (String.IsNullOrEmpty(winProps.QV52_ColorFinish_PaintColorAnswer) OrElse Not winProps.QV52_ColorFinish_PaintColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase)) AndAlso IsVisible(winProps.Q52_ColorFinish_PaintColor) OrElse winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) AndAlso (String.IsNullOrEmpty(winProps.QV50_ColorFinish_ExteriorColorAnswer) OrElse Not winProps.QV50_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase)) AndAlso IsVisible(winProps.Q50_ColorFinish_ExteriorColor) OrElse winProps.QV48_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) AndAlso (String.IsNullOrEmpty(winProps.QV50_ColorFinish_ExteriorColorAnswer) OrElse Not winProps.QV50_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase)) AndAlso IsVisible(winProps.Q50_ColorFinish_ExteriorColor) Then
            GeneratePriceMods_PB9_R77553(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'IF ANSWER TO QUESTION (Q48.) IS = TO ANSWER        Yes (Exterior and Interior Different) AND (Q48.) IS VISIBLE AND ANSWER TO QUESTION (Q50.) BEGINS WITH    ST- AND (Q50.) IS VISIBLE OR ANSWER TO QUESTION (Q48.) IS = TO ANSWER        Yes (Exterior and Interior Same) AND (Q48.) IS VISIBLE AND ANSWER TO QUESTION (Q52.) BEGINS WITH    ST- AND (Q52.) IS VISIBLE OR ANSWER TO QUESTION (Q48.) IS = TO ANSWER        Exterior AND (Q48.) IS VISIBLE AND ANSWER TO QUESTION (Q50.) BEGINS WITH    ST- AND (Q50.) IS VISIBLE
        If winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) AndAlso Not String.IsNullOrEmpty(winProps.QV50_ColorFinish_ExteriorColorAnswer) AndAlso winProps.QV50_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q50_ColorFinish_ExteriorColor) OrElse winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) AndAlso Not String.IsNullOrEmpty(winProps.QV52_ColorFinish_PaintColorAnswer) AndAlso winProps.QV52_ColorFinish_PaintColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q52_ColorFinish_PaintColor) OrElse winProps.QV48_ColorFinish_PaintAnswer = "Exterior" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) AndAlso Not String.IsNullOrEmpty(winProps.QV50_ColorFinish_ExteriorColorAnswer) AndAlso winProps.QV50_ColorFinish_ExteriorColorAnswer.StartsWith("ST-", System.StringComparison.InvariantCultureIgnoreCase) AndAlso IsVisible(winProps.Q50_ColorFinish_ExteriorColor) Then
            GeneratePriceMods_PB9_R77554(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
#End Region

#Region " Generated code for rule 77553 "
    ''' <summary>
    ''' Brickmould paint charge: storm door 61, patio door 147, sliding or French-style door
    ''' 169. Other product types set nothing.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB9_R77553(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fPrice As Single
        Dim fBrickmouldPrice As Single
        If winProps.iPType = ProductTypes.StormDoor Then
            'SET PM TO      61
            fPrice = 0
            fPrice = fPrice + 61
            'SAVE INITIAL PRECOMMIT PRICE
            fBrickmouldPrice = fPrice
            'SET PRICEMOD
            winPMC.SetPriceModValue("Paint - Brickmould", fPrice)
            AddPricingHistory("Paint - Brickmould", fPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 79077, fBrickmouldPrice, False)
        End If
        If winProps.iPType = ProductTypes.PanelSetPatioDoor Then
            'SET PM TO 147
            fPrice = 0
            fPrice = fPrice + 147
            'SAVE INITIAL PRECOMMIT PRICE
            fBrickmouldPrice = fPrice
            'SET PRICEMOD
            winPMC.SetPriceModValue("Paint - Brickmould", fPrice)
            AddPricingHistory("Paint - Brickmould", fPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 79078, fBrickmouldPrice, False)
        End If
        ' Sliding and French-style panel sets share one amount and one history ID, 79079.
        If winProps.iPType = ProductTypes.PanelSetSlidingDoor OrElse winProps.iPType = ProductTypes.PanelSetPatioDoorFrenchStyle Then
            'SET PM TO      169
            fPrice = 0
            fPrice = fPrice + 169
            'SAVE INITIAL PRECOMMIT PRICE
            fBrickmouldPrice = fPrice
            'SET PRICEMOD
            winPMC.SetPriceModValue("Paint - Brickmould", fPrice)
            AddPricingHistory("Paint - Brickmould", fPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 79079, fBrickmouldPrice, False)
        End If
    End Sub
#End Region

End Class
