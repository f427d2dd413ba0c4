' Sets glass-related price modifiers on a window's PriceModContainer from the window's panel glass
' answers, product type and frame size. Each rule reads answers from winProps, gets an amount from
' a constant or a width-based pricing lookup, and writes it to a named modifier with
' SetPriceModValue. The amount is either assigned, added to the existing value or multiplied into
' it, and each write is logged with AddPricingHistory under its rule number. R85998 calls R86001,
' R86022 or R86038 by product type. R86001 then picks one of four width bands, and each band sets
' both LowE-Plus modifiers from the frame height.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


    ''' <summary>
    ''' Prices "Low E Argon Glass" from the "Double" table. An exterior rule assigns the value and
    ''' an interior rule adds to it, so the order of the two blocks matters. For example, if the
    ''' exterior lookup gives 40 and the interior gives 35, the modifier ends at 75. If only the
    ''' interior qualifies, its 35 is added to whatever the modifier already held.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77268(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The exterior rule needs a non-empty answer that contains "Low-E" in any letter case, is
        ' not the V-Groove or LowE-PLUS answer, and whose question is visible. If the question is
        ' hidden, nothing is written.
        If Not String.IsNullOrEmpty(winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer) AndAlso winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer.IndexOf("Low-E", System.StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q7_Glass_ExteriorPanelGlassType) Then
            'Low E Argon Glass [78964]
            If Not String.IsNullOrEmpty(winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer) AndAlso winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer <> "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q7_Glass_ExteriorPanelGlassType) Then
                'Low E Argon Glass [78964][1]
                If Not String.IsNullOrEmpty(winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer) AndAlso winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer <> "LowE-PLUS" AndAlso IsVisible(winProps.Q7_Glass_ExteriorPanelGlassType) Then
                    'Low E Argon Glass [78964][1][1]
                    '--Calculate Total--
                    'Low E Argon Glass [78964]
                    Dim lvTotalVar78964 As Single = 0
                    ' The containing unit's width is the dimension used to index the pricing
                    ' table.
                    lvTotalVar78964 = winPMC.ContainingUnit.Width
                    ' The width is replaced by the amount found in the named table for the current
                    ' price book, so the variable now holds a price, not a width.
                    lvTotalVar78964 = DataAccess.LookupPricingDim("Slider Luma Glass Options LowE Argon Double", "0", lvTotalVar78964, 0, , Me.m_iPriceBookID)
                    ' Keeps the rule's own amount for the history entry, before it is combined
                    ' with any existing modifier value.
                    Dim lvPermaLookupVariable78964 As Single = lvTotalVar78964
                    ' Assigns with "=", so the exterior rule overwrites any earlier value of this
                    ' modifier.
                    winPMC.SetPriceModValue("Low E Argon Glass", lvTotalVar78964)
                    AddPricingHistory("Low E Argon Glass", lvTotalVar78964, iUnit, -1, , -1, "=", 78964, lvPermaLookupVariable78964)
                End If
            End If
        End If
        ' The interior rule uses the same answer tests on the interior panel question and runs
        ' after the exterior rule.
        If Not String.IsNullOrEmpty(winProps.QV8_Glass_InteriorPanelGlassTypeAnswer) AndAlso winProps.QV8_Glass_InteriorPanelGlassTypeAnswer.IndexOf("Low-E", System.StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q8_Glass_InteriorPanelGlassType) Then
            'Low E Argon Glass [78965]
            If Not String.IsNullOrEmpty(winProps.QV8_Glass_InteriorPanelGlassTypeAnswer) AndAlso winProps.QV8_Glass_InteriorPanelGlassTypeAnswer <> "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q8_Glass_InteriorPanelGlassType) Then
                'Low E Argon Glass [78965][1]
                If Not String.IsNullOrEmpty(winProps.QV8_Glass_InteriorPanelGlassTypeAnswer) AndAlso winProps.QV8_Glass_InteriorPanelGlassTypeAnswer <> "LowE-PLUS" AndAlso IsVisible(winProps.Q8_Glass_InteriorPanelGlassType) Then
                    'Low E Argon Glass [78965][1][1]
                    '--Calculate Total--
                    'Low E Argon Glass [78965]
                    Dim lvTotalVar78965 As Single = 0
                    lvTotalVar78965 = winPMC.ContainingUnit.Width
                    lvTotalVar78965 = DataAccess.LookupPricingDim("Slider Luma Glass Options LowE Argon Double", "0", lvTotalVar78965, 0, , Me.m_iPriceBookID)
                    Dim lvPermaLookupVariable78965 As Single = lvTotalVar78965
                    ' Adds the current modifier value, so the interior amount stacks on top of the
                    ' exterior one.
                    lvTotalVar78965 += winPMC.GetPriceModValue("Low E Argon Glass")
                    winPMC.SetPriceModValue("Low E Argon Glass", lvTotalVar78965)
                    ' Logs with "+" the combined total as the value and the interior-only amount
                    ' as the last argument.
                    AddPricingHistory("Low E Argon Glass", lvTotalVar78965, iUnit, -1, , -1, "+", 78965, lvPermaLookupVariable78965)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same exterior-assign, interior-add pattern as R77268, but it looks up the "Triple" table.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77269(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If Not String.IsNullOrEmpty(winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer) AndAlso winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer.IndexOf("Low-E", System.StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q7_Glass_ExteriorPanelGlassType) Then
            'Low E Argon Glass [78966]
            If Not String.IsNullOrEmpty(winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer) AndAlso winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer <> "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q7_Glass_ExteriorPanelGlassType) Then
                'Low E Argon Glass [78966][1]
                If Not String.IsNullOrEmpty(winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer) AndAlso winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer <> "LowE-PLUS" AndAlso IsVisible(winProps.Q7_Glass_ExteriorPanelGlassType) Then
                    'Low E Argon Glass [78966][1][1]
                    '--Calculate Total--
                    'Low E Argon Glass [78966]
                    Dim lvTotalVar78966 As Single = 0
                    lvTotalVar78966 = winPMC.ContainingUnit.Width
                    ' The width is again replaced by the looked-up price, here from the Triple
                    ' table.
                    lvTotalVar78966 = DataAccess.LookupPricingDim("Slider Luma Glass Options LowE Argon Triple", "0", lvTotalVar78966, 0, , Me.m_iPriceBookID)
                    Dim lvPermaLookupVariable78966 As Single = lvTotalVar78966
                    winPMC.SetPriceModValue("Low E Argon Glass", lvTotalVar78966)
                    AddPricingHistory("Low E Argon Glass", lvTotalVar78966, iUnit, -1, , -1, "=", 78966, lvPermaLookupVariable78966)
                End If
            End If
        End If
        If Not String.IsNullOrEmpty(winProps.QV8_Glass_InteriorPanelGlassTypeAnswer) AndAlso winProps.QV8_Glass_InteriorPanelGlassTypeAnswer.IndexOf("Low-E", System.StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q8_Glass_InteriorPanelGlassType) Then
            'Low E Argon Glass [78967]
            If Not String.IsNullOrEmpty(winProps.QV8_Glass_InteriorPanelGlassTypeAnswer) AndAlso winProps.QV8_Glass_InteriorPanelGlassTypeAnswer <> "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q8_Glass_InteriorPanelGlassType) Then
                'Low E Argon Glass [78967][1]
                If Not String.IsNullOrEmpty(winProps.QV8_Glass_InteriorPanelGlassTypeAnswer) AndAlso winProps.QV8_Glass_InteriorPanelGlassTypeAnswer <> "LowE-PLUS" AndAlso IsVisible(winProps.Q8_Glass_InteriorPanelGlassType) Then
                    'Low E Argon Glass [78967][1][1]
                    '--Calculate Total--
                    'Low E Argon Glass [78967]
                    Dim lvTotalVar78967 As Single = 0
                    lvTotalVar78967 = winPMC.ContainingUnit.Width
                    lvTotalVar78967 = DataAccess.LookupPricingDim("Slider Luma Glass Options LowE Argon Triple", "0", lvTotalVar78967, 0, , Me.m_iPriceBookID)
                    Dim lvPermaLookupVariable78967 As Single = lvTotalVar78967
                    ' Stacks the interior Triple amount on the modifier value already set by the
                    ' exterior rule or by earlier code.
                    lvTotalVar78967 += winPMC.GetPriceModValue("Low E Argon Glass")
                    winPMC.SetPriceModValue("Low E Argon Glass", lvTotalVar78967)
                    AddPricingHistory("Low E Argon Glass", lvTotalVar78967, iUnit, -1, , -1, "+", 78967, lvPermaLookupVariable78967)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Same pattern as R77268 and R77269, using the "Quad" table.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77270(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If Not String.IsNullOrEmpty(winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer) AndAlso winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer.IndexOf("Low-E", System.StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q7_Glass_ExteriorPanelGlassType) Then
            'Low E Argon Glass [78968]
            If Not String.IsNullOrEmpty(winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer) AndAlso winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer <> "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q7_Glass_ExteriorPanelGlassType) Then
                'Low E Argon Glass [78968][1]
                If Not String.IsNullOrEmpty(winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer) AndAlso winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer <> "LowE-PLUS" AndAlso IsVisible(winProps.Q7_Glass_ExteriorPanelGlassType) Then
                    'Low E Argon Glass [78968][1][1]
                    '--Calculate Total--
                    'Low E Argon Glass [78968]
                    Dim lvTotalVar78968 As Single = 0
                    lvTotalVar78968 = winPMC.ContainingUnit.Width
                    ' Uses the Quad table with the unit width as its dimension.
                    lvTotalVar78968 = DataAccess.LookupPricingDim("Slider Luma Glass Options LowE Argon Quad", "0", lvTotalVar78968, 0, , Me.m_iPriceBookID)
                    Dim lvPermaLookupVariable78968 As Single = lvTotalVar78968
                    winPMC.SetPriceModValue("Low E Argon Glass", lvTotalVar78968)
                    AddPricingHistory("Low E Argon Glass", lvTotalVar78968, iUnit, -1, , -1, "=", 78968, lvPermaLookupVariable78968)
                End If
            End If
        End If
        If Not String.IsNullOrEmpty(winProps.QV8_Glass_InteriorPanelGlassTypeAnswer) AndAlso winProps.QV8_Glass_InteriorPanelGlassTypeAnswer.IndexOf("Low-E", System.StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q8_Glass_InteriorPanelGlassType) Then
            'Low E Argon Glass [78969]
            If Not String.IsNullOrEmpty(winProps.QV8_Glass_InteriorPanelGlassTypeAnswer) AndAlso winProps.QV8_Glass_InteriorPanelGlassTypeAnswer <> "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q8_Glass_InteriorPanelGlassType) Then
                'Low E Argon Glass [78969][1]
                If Not String.IsNullOrEmpty(winProps.QV8_Glass_InteriorPanelGlassTypeAnswer) AndAlso winProps.QV8_Glass_InteriorPanelGlassTypeAnswer <> "LowE-PLUS" AndAlso IsVisible(winProps.Q8_Glass_InteriorPanelGlassType) Then
                    'Low E Argon Glass [78969][1][1]
                    '--Calculate Total--
                    'Low E Argon Glass [78969]
                    Dim lvTotalVar78969 As Single = 0
                    lvTotalVar78969 = winPMC.ContainingUnit.Width
                    lvTotalVar78969 = DataAccess.LookupPricingDim("Slider Luma Glass Options LowE Argon Quad", "0", lvTotalVar78969, 0, , Me.m_iPriceBookID)
                    Dim lvPermaLookupVariable78969 As Single = lvTotalVar78969
                    ' Adds the interior amount to the current modifier value.
                    lvTotalVar78969 += winPMC.GetPriceModValue("Low E Argon Glass")
                    winPMC.SetPriceModValue("Low E Argon Glass", lvTotalVar78969)
                    AddPricingHistory("Low E Argon Glass", lvTotalVar78969, iUnit, -1, , -1, "+", 78969, lvPermaLookupVariable78969)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Builds both "LowE-Plus Glass" modifiers in a fixed order: seed both, let the product-type
    ''' rule overwrite them, double them, then zero one of them by stock size. For example, take
    ''' product type 24, width 65, height 90 and both panels LowE-PLUS. Both are seeded at 999998,
    ''' R86006 sets both to 581, doubling makes 1162, and Non-Stock is doubled again to 2324. Then
    ''' Non-Stock drops to 0 if the IGLOO stock-size condition holds; otherwise Stock drops to 0.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R85998(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Always runs. Both modifiers start at 999998 and keep that value unless a product-type
        ' rule below overwrites them.
        If True Then
            'LowE-Plus Glass - Non-Stock [85996]
            Dim lvTotalVar85996 As Single = 0
            lvTotalVar85996 += 999998
            Dim lvPermaLookupVariable85996 As Single = lvTotalVar85996
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", lvTotalVar85996)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", lvTotalVar85996, iUnit, -1, , -1, "=", 85996, lvPermaLookupVariable85996)
            'LowE-Plus Glass - Stock [85999]
            lvTotalVar85996 = 0
            lvTotalVar85996 += 999998
            lvPermaLookupVariable85996 = lvTotalVar85996
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", lvTotalVar85996)
            AddPricingHistory("LowE-Plus Glass - Stock", lvTotalVar85996, iUnit, -1, , -1, "=", 85999, lvPermaLookupVariable85996)
        End If
        ' iBasePType holds a single value, so at most one of the three group rules runs. Any other
        ' type leaves the 999998 seeds in place, and the multiplications below then apply to them.
        If winProps.iBasePType = CType(24, ProductTypes) Then
            'Divided Lite - Group 72A [86000]
            GeneratePriceMods_PB9_R86001(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.iBasePType = CType(25, ProductTypes) Then
            'Divided Lite - Group 72B [86021]
            GeneratePriceMods_PB9_R86022(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.iBasePType = CType(26, ProductTypes) Then
            'Divided Lite - Group 72C [86037]
            GeneratePriceMods_PB9_R86038(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Both panels must be exactly "LowE-PLUS", compared case-sensitively, with both questions
        ' visible. This differs from the case-insensitive "Low-E" search used in the Low E Argon
        ' rules.
        If winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer = "LowE-PLUS" AndAlso IsVisible(winProps.Q7_Glass_ExteriorPanelGlassType) Then
            If winProps.QV8_Glass_InteriorPanelGlassTypeAnswer = "LowE-PLUS" AndAlso IsVisible(winProps.Q8_Glass_InteriorPanelGlassType) Then
                'LowE-Plus Glass - Non-Stock [86048]
                Dim lvTotalVar86048 As Single = 0
                ' The factor 2 is kept as the history amount, and the history row logs it with the
                ' "x" operator.
                lvTotalVar86048 += 2
                Dim lvPermaLookupVariable86048 As Single = lvTotalVar86048
                ' Multiplies the current modifier value by 2. For example, 581 becomes 1162.
                lvTotalVar86048 *= winPMC.GetPriceModValue("LowE-Plus Glass - Non-Stock")
                winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", lvTotalVar86048)
                AddPricingHistory("LowE-Plus Glass - Non-Stock", lvTotalVar86048, iUnit, -1, , -1, "x", 86048, lvPermaLookupVariable86048)
                'LowE-Plus Glass - Stock [86049]
                lvTotalVar86048 = 0
                lvTotalVar86048 += 2
                lvPermaLookupVariable86048 = lvTotalVar86048
                ' Doubles the Stock modifier the same way, using its own current value.
                lvTotalVar86048 *= winPMC.GetPriceModValue("LowE-Plus Glass - Stock")
                winPMC.SetPriceModValue("LowE-Plus Glass - Stock", lvTotalVar86048)
                AddPricingHistory("LowE-Plus Glass - Stock", lvTotalVar86048, iUnit, -1, , -1, "x", 86049, lvPermaLookupVariable86048)
            End If
        End If
        ' Always runs and doubles only Non-Stock. Together with the rule above, Non-Stock is
        ' multiplied by 4 when both panels are LowE-PLUS, and by 2 otherwise.
        If True Then
            'LowE-Plus Glass - Non-Stock [86050]
            Dim lvTotalVar86050 As Single = 0
            lvTotalVar86050 += 2
            Dim lvPermaLookupVariable86050 As Single = lvTotalVar86050
            lvTotalVar86050 *= winPMC.GetPriceModValue("LowE-Plus Glass - Non-Stock")
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", lvTotalVar86050)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", lvTotalVar86050, iUnit, -1, , -1, "x", 86050, lvPermaLookupVariable86050)
        End If
        ' The custom condition is evaluated at most once per winProps. Its result is stored in
        ' CF_IsIGLOOStockSize, and the flag is cleared so later checks reuse it.
        If winProps.CFNotSet_IsIGLOOStockSize Then
            winProps.CF_IsIGLOOStockSize = CustomCondition("IsIGLOOStockSize", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
            winProps.CFNotSet_IsIGLOOStockSize = False
        End If
        ' When the stock-size condition holds, Non-Stock is set to 0, discarding the doubled
        ' amount computed above.
        If winProps.CF_IsIGLOOStockSize Then
            'LowE-Plus Glass - Non-Stock [86051]
            Dim lvTotalVar86051 As Single = 0
            Dim lvPermaLookupVariable86051 As Single = lvTotalVar86051
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", lvTotalVar86051)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", lvTotalVar86051, iUnit, -1, , -1, "=", 86051, lvPermaLookupVariable86051)
        End If
        ' The block above has already cleared the flag, so this check finds it False and the
        ' cached condition result is reused.
        If winProps.CFNotSet_IsIGLOOStockSize Then
            winProps.CF_IsIGLOOStockSize = CustomCondition("IsIGLOOStockSize", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
            winProps.CFNotSet_IsIGLOOStockSize = False
        End If
        ' Exactly one of the two modifiers is zeroed. When the stock-size condition is false,
        ' Stock is set to 0 and Non-Stock keeps its doubled amount.
        If Not winProps.CF_IsIGLOOStockSize Then
            'LowE-Plus Glass - Stock [86052]
            Dim lvTotalVar86052 As Single = 0
            Dim lvPermaLookupVariable86052 As Single = lvTotalVar86052
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", lvTotalVar86052)
            AddPricingHistory("LowE-Plus Glass - Stock", lvTotalVar86052, iUnit, -1, , -1, "=", 86052, lvPermaLookupVariable86052)
        End If
    End Sub

    ''' <summary>
    ''' Picks a price band from the frame width and calls it: width 59 or less gives R86002, over 59
    ''' up to 70 gives R86006, over 70 up to 83 gives R86011, and over 83 gives R86016. Each bound
    ''' belongs to the lower band, so a width of 70 goes to R86006 and 83 goes to R86011.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R86001(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Every band also requires the frame width question to be visible. If it is hidden, no
        ' band runs and the modifiers keep their earlier values.
        If winProps.DV9_FrameWidthValue <= 59 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            'R1 [86002]
            GeneratePriceMods_PB9_R86002(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.DV9_FrameWidthValue > 59 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            ' The nested test closes the band at its upper bound, so a width of 65 passes both
            ' tests and only this band runs.
            If winProps.DV9_FrameWidthValue <= 70 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                'R2 [86006]
                GeneratePriceMods_PB9_R86006(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        If winProps.DV9_FrameWidthValue > 70 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            If winProps.DV9_FrameWidthValue <= 83 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                'R3 [86011]
                GeneratePriceMods_PB9_R86011(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        ' Widths above 83 have no upper limit and all fall into the last band.
        If winProps.DV9_FrameWidthValue > 83 AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            'R4 [86016]
            GeneratePriceMods_PB9_R86016(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' For frame widths up to 59, sets both LowE-Plus modifiers to the same constant. The constant
    ''' is 375 when the frame height is 81 or less and 544 above 81. If the height question is
    ''' hidden, neither branch runs.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R86002(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' A height of exactly 81 takes this lower branch.
        If winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            'LowE-Plus Glass - Non-Stock [86000]
            Dim lvTotalVar86000 As Single = 0
            lvTotalVar86000 += 375
            Dim lvPermaLookupVariable86000 As Single = lvTotalVar86000
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", lvTotalVar86000)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", lvTotalVar86000, iUnit, -1, , -1, "=", 86000, lvPermaLookupVariable86000)
            'LowE-Plus Glass - Stock [86003]
            lvTotalVar86000 = 0
            lvTotalVar86000 += 375
            lvPermaLookupVariable86000 = lvTotalVar86000
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", lvTotalVar86000)
            AddPricingHistory("LowE-Plus Glass - Stock", lvTotalVar86000, iUnit, -1, , -1, "=", 86003, lvPermaLookupVariable86000)
        End If
        ' Heights above 81 use 544 for both modifiers.
        If winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            'LowE-Plus Glass - Non-Stock [86004]
            Dim lvTotalVar86004 As Single = 0
            lvTotalVar86004 += 544
            Dim lvPermaLookupVariable86004 As Single = lvTotalVar86004
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", lvTotalVar86004)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", lvTotalVar86004, iUnit, -1, , -1, "=", 86004, lvPermaLookupVariable86004)
            'LowE-Plus Glass - Stock [86005]
            lvTotalVar86004 = 0
            lvTotalVar86004 += 544
            lvPermaLookupVariable86004 = lvTotalVar86004
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", lvTotalVar86004)
            AddPricingHistory("LowE-Plus Glass - Stock", lvTotalVar86004, iUnit, -1, , -1, "=", 86005, lvPermaLookupVariable86004)
        End If
    End Sub

    ''' <summary>
    ''' For widths over 59 up to 70, both modifiers get 443 when the height is 81 or less and 581
    ''' above 81. Values are assigned, replacing the earlier seed.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R86006(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            'LowE-Plus Glass - Non-Stock [86007]
            Dim lvTotalVar86007 As Single = 0
            lvTotalVar86007 += 443
            Dim lvPermaLookupVariable86007 As Single = lvTotalVar86007
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", lvTotalVar86007)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", lvTotalVar86007, iUnit, -1, , -1, "=", 86007, lvPermaLookupVariable86007)
            'LowE-Plus Glass - Stock [86008]
            lvTotalVar86007 = 0
            lvTotalVar86007 += 443
            lvPermaLookupVariable86007 = lvTotalVar86007
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", lvTotalVar86007)
            AddPricingHistory("LowE-Plus Glass - Stock", lvTotalVar86007, iUnit, -1, , -1, "=", 86008, lvPermaLookupVariable86007)
        End If
        ' Heights above 81 in this width band use 581.
        If winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            'LowE-Plus Glass - Non-Stock [86009]
            Dim lvTotalVar86009 As Single = 0
            lvTotalVar86009 += 581
            Dim lvPermaLookupVariable86009 As Single = lvTotalVar86009
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", lvTotalVar86009)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", lvTotalVar86009, iUnit, -1, , -1, "=", 86009, lvPermaLookupVariable86009)
            'LowE-Plus Glass - Stock [86010]
            lvTotalVar86009 = 0
            lvTotalVar86009 += 581
            lvPermaLookupVariable86009 = lvTotalVar86009
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", lvTotalVar86009)
            AddPricingHistory("LowE-Plus Glass - Stock", lvTotalVar86009, iUnit, -1, , -1, "=", 86010, lvPermaLookupVariable86009)
        End If
    End Sub

    ''' <summary>
    ''' For widths over 70 up to 83, both height branches assign 598. The height therefore changes
    ''' the history rule numbers but not the amount, as long as the height question is visible.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R86011(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            'LowE-Plus Glass - Non-Stock [86012]
            Dim lvTotalVar86012 As Single = 0
            lvTotalVar86012 += 598
            Dim lvPermaLookupVariable86012 As Single = lvTotalVar86012
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", lvTotalVar86012)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", lvTotalVar86012, iUnit, -1, , -1, "=", 86012, lvPermaLookupVariable86012)
            'LowE-Plus Glass - Stock [86013]
            lvTotalVar86012 = 0
            lvTotalVar86012 += 598
            lvPermaLookupVariable86012 = lvTotalVar86012
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", lvTotalVar86012)
            AddPricingHistory("LowE-Plus Glass - Stock", lvTotalVar86012, iUnit, -1, , -1, "=", 86013, lvPermaLookupVariable86012)
        End If
        ' The taller-frame branch of this band uses the same 598 amount.
        If winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            'LowE-Plus Glass - Non-Stock [86014]
            Dim lvTotalVar86014 As Single = 0
            lvTotalVar86014 += 598
            Dim lvPermaLookupVariable86014 As Single = lvTotalVar86014
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", lvTotalVar86014)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", lvTotalVar86014, iUnit, -1, , -1, "=", 86014, lvPermaLookupVariable86014)
            'LowE-Plus Glass - Stock [86015]
            lvTotalVar86014 = 0
            lvTotalVar86014 += 598
            lvPermaLookupVariable86014 = lvTotalVar86014
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", lvTotalVar86014)
            AddPricingHistory("LowE-Plus Glass - Stock", lvTotalVar86014, iUnit, -1, , -1, "=", 86015, lvPermaLookupVariable86014)
        End If
    End Sub

    ''' <summary>
    ''' For widths over 83, both modifiers get 657 when the height is 81 or less and 865 above 81.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R86016(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            'LowE-Plus Glass - Non-Stock [86017]
            Dim lvTotalVar86017 As Single = 0
            lvTotalVar86017 += 657
            Dim lvPermaLookupVariable86017 As Single = lvTotalVar86017
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", lvTotalVar86017)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", lvTotalVar86017, iUnit, -1, , -1, "=", 86017, lvPermaLookupVariable86017)
            'LowE-Plus Glass - Stock [86018]
            lvTotalVar86017 = 0
            lvTotalVar86017 += 657
            lvPermaLookupVariable86017 = lvTotalVar86017
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", lvTotalVar86017)
            AddPricingHistory("LowE-Plus Glass - Stock", lvTotalVar86017, iUnit, -1, , -1, "=", 86018, lvPermaLookupVariable86017)
        End If
        ' Heights above 81 in the widest band use 865 for both modifiers.
        If winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
            'LowE-Plus Glass - Non-Stock [86019]
            Dim lvTotalVar86019 As Single = 0
            lvTotalVar86019 += 865
            Dim lvPermaLookupVariable86019 As Single = lvTotalVar86019
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", lvTotalVar86019)
            AddPricingHistory("LowE-Plus Glass - Non-Stock", lvTotalVar86019, iUnit, -1, , -1, "=", 86019, lvPermaLookupVariable86019)
            'LowE-Plus Glass - Stock [86020]
            lvTotalVar86019 = 0
            lvTotalVar86019 += 865
            lvPermaLookupVariable86019 = lvTotalVar86019
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", lvTotalVar86019)
            AddPricingHistory("LowE-Plus Glass - Stock", lvTotalVar86019, iUnit, -1, , -1, "=", 86020, lvPermaLookupVariable86019)
        End If
    End Sub

End Class
