' Builds the pricing adjustments for every window in the job. It wraps each window set, window and
' grille application in an info object, hands all three lists to GeneratePriceMods_PB7_S2, and
' then applies one job-level rule. After that it walks the windows in order and evaluates a fixed
' sequence of rules against each one. Some rules delegate to per-rule methods that receive the
' window's info objects and price mod container. Others write a constant straight into that
' container and log an entry through AddPricingHistory. The three info lists are parallel to
' m_Common's collections, so the same index selects a window and its grille app.
Imports System
Imports System.Math
Imports WeltaRia
Imports ZALDETIA.Support.SubstituteBitmap
Imports PKInterface
Imports PKClasses
Imports PKArrays
Imports ZALDETIA.DataAccess.CustomDataAccess
Imports PKDataAccess

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Pricing Mods"

    ''' <summary>
    ''' Returns at once when the job has no windows, so the code below can assume that aWindowList
    ''' and aGrilleAppList each hold at least one entry.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Public Sub GeneratePriceMods_PB7()
        'If there are no windows then we don't need to do anything here
        If m_Common.Windows.Count = 0 Then Exit Sub

        ' fDefaultPriceVal is the value that gets stored, while fActualPriceVal keeps the rule's
        ' base amount from before any multiply or rounding. Both go to the history so the two can
        ' be compared.
        Dim fDefaultPriceVal, fActualPriceVal As Single
        Dim pmcPriceModContainer As PriceModContainer

        'window 
        Dim oWindow As GeneratedScript_Pricing.WindowInfo_PB7 = Nothing

        'grille app 
        Dim oGrilleApp As GeneratedScript_Pricing.GrilleAppInfo_PB7 = Nothing

        'windowset 
        Dim oWindowSet As GeneratedScript_Pricing.WindowSetInfo_PB7 = Nothing

        'Setup info arrays
        Dim bEvalRules As Boolean

        Dim iPriceModIndex As Integer

        ' The upper bounds are Count - 1, so each array has exactly one slot for each item in the
        ' source collection.
        Dim aWindowSetList(m_Common.WindowSets.Count - 1) As WindowSetInfo_PB7
        Dim aWindowList(m_Common.Windows.Count - 1) As WindowInfo_PB7
        ' This list is sized by windows rather than grille apps, because it holds the grille app
        ' of each window at the same index as that window.
        Dim aGrilleAppList(m_Common.Windows.Count - 1) As GrilleAppInfo_PB7

        For iWSIndex As Integer = 0 To m_Common.WindowSets.Count - 1
            aWindowSetList(iWSIndex) = New GeneratedScript_Pricing.WindowSetInfo_PB7(CType(m_Common.WindowSets(iWSIndex), WindowSet))
        Next iWSIndex

        Dim oWinTemp As AWindow
        For iWIndex As Integer = 0 To m_Common.Windows.Count - 1
            oWinTemp = m_Common.Windows(iWIndex)
            aWindowList(iWIndex) = New GeneratedScript_Pricing.WindowInfo_PB7(oWinTemp)
            aGrilleAppList(iWIndex) = New GeneratedScript_Pricing.GrilleAppInfo_PB7(oWinTemp.Grilleapp)
        Next
        bEvalRules = True


        If bEvalRules Then
            ' Runs after all three lists are filled and before any rule in this method, so it sees
            ' every window and window set.
            GeneratePriceMods_PB7_S2(aWindowSetList, aWindowList, aGrilleAppList)
        End If

        'Set initial state of oWindow and oGrilleApp
        oWindow = aWindowList(0)
        ' These starting values are the ones in place when the job-level rule below runs, and
        ' until the per-window loop replaces them.
        oGrilleApp = aGrilleAppList(0)
        oWindowSet = aWindowSetList(0)


        'Rule R63755
        bEvalRules = True
        If bEvalRules Then
            fDefaultPriceVal = 0.0
            fDefaultPriceVal += 319
            fActualPriceVal = fDefaultPriceVal
            ' Scales the base of 319 by the job's current value for this mod. For example, a
            ' current value of 2 gives 638, which is stored, while 319 is kept as the actual
            ' value.
            fDefaultPriceVal *= m_CommonPriceMods.GetPriceModValue("Paint - Color Reproduction")
            m_CommonPriceMods.SetPriceModValue("Paint - Color Reproduction", fDefaultPriceVal)
            ' The index arguments of -1 mark this history entry as job-level rather than tied to a
            ' window, and "x" records that the value was multiplied.
            Me.AddPricingHistory("Paint - Color Reproduction", fDefaultPriceVal, -1, -1, -1, -1, _
                        "x", 63755, fActualPriceVal, False)
        End If


#Region "Price Mods"
        For iPriceModIndex = 0 To m_Common.Windows.Count - 1
            ' Assumes m_lUnitPriceMods holds one container per window, in the same order as
            ' m_Common.Windows.
            pmcPriceModContainer = m_lUnitPriceMods.Item(iPriceModIndex)

            oWindow = aWindowList(iPriceModIndex)
            oGrilleApp = aGrilleAppList(iPriceModIndex)
            ' Picks the first window set whose Windows contains this window. When none matches,
            ' oWindowSet keeps the set found for the previous window, or the first set for window
            ' 0.
            For iWinSetIndex As Integer = 0 To m_lWindowsetPriceMods.Count - 1
                If aWindowSetList(iWinSetIndex).windowSet.Windows.Contains(oWindow.oWindow) Then
                    oWindowSet = aWindowSetList(iWinSetIndex)
                    Exit For
                End If
            Next iWinSetIndex

            'Rule R62916
            bEvalRules = oWindow.iPType = ProductTypes.pdtGoldCurtainWall _
            AndAlso oWindow.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" _
            AndAlso IsVisible(oWindow.Q32_UnitType_OperatingPanelExteriorView)
            ' Each step ANDs onto the last result, so the Gold Curtain Wall branch passes only
            ' when the answer is none of the four excluded panel views and the question is
            ' visible. For example, "Center Panel Operating Left" turns the flag False and it
            ' stays False.
            bEvalRules = bEvalRules _
            AndAlso oWindow.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" _
            AndAlso IsVisible(oWindow.Q32_UnitType_OperatingPanelExteriorView)
            bEvalRules = bEvalRules _
            AndAlso oWindow.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Left Operating Panel (Exterior View 3LITE)" _
            AndAlso IsVisible(oWindow.Q32_UnitType_OperatingPanelExteriorView)
            bEvalRules = bEvalRules _
            AndAlso oWindow.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Right Operating Panel (Exterior View 3LITE)" _
            AndAlso IsVisible(oWindow.Q32_UnitType_OperatingPanelExteriorView)
            If Not bEvalRules Then
                ' The fallback makes AES-II fire this rule whatever its panel answer is.
                bEvalRules = oWindow.iPType = ProductTypes.pdtAESII
            End If
            If bEvalRules Then
                GeneratePriceMods_PB7_R62916(oWindowSet, oWindow, oGrilleApp, pmcPriceModContainer, _
                iPriceModIndex)
            End If


            'Rule R62924
            'IF Unit Type is equal to (Transom)
            bEvalRules = oWindow.iPType = ProductTypes.pdtDoorGlazeInFrame _
            AndAlso oWindow.QV63_UnitType_OperationVentingAnswer = "Transom" _
            AndAlso IsVisible(oWindow.Q63_UnitType_OperationVenting)
            If bEvalRules Then
                GeneratePriceMods_PB7_R62924(oWindowSet, oWindow, oGrilleApp, pmcPriceModContainer, _
                iPriceModIndex)
            End If


            'Rule R74303
            '(Product Type Window Type Product Type = (AES-II Curtain Wall) )
            bEvalRules = oWindow.iPType = ProductTypes.pdtAESIICurtainWall
            If bEvalRules Then
                GeneratePriceMods_PB7_R74303(oWindowSet, oWindow, oGrilleApp, pmcPriceModContainer, _
                iPriceModIndex)
            End If


            'Rule R74690
            'IF Template Required Q74 is equal to (Yes) 
            'THEN Price Add 537 to Custom Template
            bEvalRules = oWindow.QV74_UnitType_TemplateRequiredAnswer = "Yes" _
            AndAlso IsVisible(oWindow.Q74_UnitType_TemplateRequired)
            If bEvalRules Then
                fDefaultPriceVal = 0.0
                fDefaultPriceVal += 537
                fActualPriceVal = fDefaultPriceVal
                ' The container value is overwritten with 537 rather than added to what was there,
                ' and "=" records the operation in the history as a set.
                pmcPriceModContainer.SetPriceModValue("Custom Template", fDefaultPriceVal)
                Me.AddPricingHistory("Custom Template", fDefaultPriceVal, iPriceModIndex, -1, -1, -1, _
                            "=", 74690, fActualPriceVal, False)
            End If


            'Rule R87219 For storefront
            'IF Product Type = (Platinum Storefront) AND 
            'Series Selection = (668 Series) AND 
            'Assembly Q33 is equal to (Knocked Down (Frame Assembled, Handle Installed)) 
            'THEN Price Add 218 to Shipping and Handling
            bEvalRules = oWindow.iPType = ProductTypes.pdtPlatinumStorefront _
            AndAlso oWindow.iSeriesID = 1 _
            AndAlso oWindow.QV33_UnitType_AssemblyAnswer = "Knocked Down (Frame Assembled, Handle Installed)" _
            AndAlso IsVisible(oWindow.Q33_UnitType_Assembly)
            If bEvalRules Then
                fDefaultPriceVal = 0.0
                fDefaultPriceVal += 218
                fActualPriceVal = fDefaultPriceVal
                ' The three Shipping and Handling rules test different product types, so at most
                ' one of them fires for a given window. Each one replaces the value instead of
                ' adding to it.
                pmcPriceModContainer.SetPriceModValue("Shipping and Handling", fDefaultPriceVal)
                Me.AddPricingHistory("Shipping and Handling", fDefaultPriceVal, iPriceModIndex, -1, -1, -1, _
                            "=", 75972, fActualPriceVal, False)
            End If


            'Rule R87221 For curtain wall
            'IF Product Type = (Gold Curtainwall) AND 
            'Series Selection = (668 Series) AND 
            'Assembly Q33 is equal to (Knocked Down (Frame Assembled, Handle Installed)) 
            'THEN Price Add 336 to Shipping and Handling
            bEvalRules = oWindow.iPType = ProductTypes.pdtGoldCurtainWall _
            AndAlso oWindow.iSeriesID = 1 _
            AndAlso oWindow.QV33_UnitType_AssemblyAnswer = "Knocked Down (Frame Assembled, Handle Installed)" _
            AndAlso IsVisible(oWindow.Q33_UnitType_Assembly)
            If bEvalRules Then
                fDefaultPriceVal = 0.0
                fDefaultPriceVal += 336
                fActualPriceVal = fDefaultPriceVal
                pmcPriceModContainer.SetPriceModValue("Shipping and Handling", fDefaultPriceVal)
                Me.AddPricingHistory("Shipping and Handling", fDefaultPriceVal, iPriceModIndex, -1, -1, -1, _
                            "=", 75973, fActualPriceVal, False)
            End If


            'Rule R87222 (For AES2 curtainwall)
            'IF Product Type = (AES-II Curtain Wall) AND 
            'Series Selection = (668 Series) AND 
            'Assembly Q33 is equal to (Knocked Down (Frame Assembled, Handle Installed)) 
            'THEN Price Add 436 to Shipping and Handling
            bEvalRules = oWindow.iPType = ProductTypes.pdtAESIICurtainWall _
            AndAlso oWindow.iSeriesID = 1 _
            AndAlso oWindow.QV33_UnitType_AssemblyAnswer = "Knocked Down (Frame Assembled, Handle Installed)" _
            AndAlso IsVisible(oWindow.Q33_UnitType_Assembly)
            If bEvalRules Then
                fDefaultPriceVal = 0.0
                fDefaultPriceVal += 436
                fActualPriceVal = fDefaultPriceVal
                pmcPriceModContainer.SetPriceModValue("Shipping and Handling", fDefaultPriceVal)
                Me.AddPricingHistory("Shipping and Handling", fDefaultPriceVal, iPriceModIndex, -1, -1, -1, _
                            "=", 75974, fActualPriceVal, False)
            End If


            'Rule R88727
            'IF TRUE 
            'THEN Price set Black Promo to (0) DESC=Black Promo
            bEvalRules = True
            If bEvalRules Then
                fDefaultPriceVal = 0.0
                fActualPriceVal = fDefaultPriceVal
                ' Rounding zero up to one decimal place leaves it at 0, so every window ends up
                ' with Black Promo set to 0.
                fDefaultPriceVal = Round(fDefaultPriceVal, 1, RoundingDirections.Up)
                pmcPriceModContainer.SetPriceModValue("Black Promo", fDefaultPriceVal)
                Me.AddPricingHistory("Black Promo", fDefaultPriceVal, iPriceModIndex, -1, -1, -1, _
                            "=", 88727, fActualPriceVal, False)
            End If


            'Rule R88728
            bEvalRules = oWindow.iSeriesID = 21
            ' The chained checks make the rule fire when the series ID is any one of 21, 5, 4 or
            ' 22.
            If Not bEvalRules Then
                bEvalRules = oWindow.iSeriesID = 5
            End If
            If Not bEvalRules Then
                bEvalRules = oWindow.iSeriesID = 4
            End If
            If Not bEvalRules Then
                bEvalRules = oWindow.iSeriesID = 22
            End If
            If bEvalRules Then
                GeneratePriceMods_PB7_R88728(oWindowSet, oWindow, oGrilleApp, pmcPriceModContainer, _
                iPriceModIndex)
            End If

        Next iPriceModIndex
#End Region

    End Sub

#End Region


End Class
