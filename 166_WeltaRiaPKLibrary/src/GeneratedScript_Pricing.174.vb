Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Rule Generated Script"


    ''' <summary>
    ''' Sets the "Paint - Brickmould" surcharge by product type: 61 for type 27, 169 for type
    ''' 24, 191 for types 25 and 26. The type tests exclude each other, so at most one block
    ''' runs, and any other type gets no mod from this method.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R72382(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Dummy builds the amount and fReturnValue copies it for the history entry. Both are
        ' Single, so amounts keep single precision.
        Dim Dummy As Single
        Dim fReturnValue As Single
        'This is a Pricing Rule Action Group containing custom Pricing Rules
        '[TransSet] Custom Pricing Rule: Paint - Brickmould
        If winProps.iPType = CType(27, ProductTypes) Then
            'P27 = Alum. Clad Fixed Round
            Dummy = 0
            'START ACTION GROUP
            Dummy = Dummy + 61
            fReturnValue = Dummy
            ' The history entry below is passed the same Dummy value, so the log always
            ' matches the amount set here.
            winPMC.SetPriceModValue("Paint - Brickmould", Dummy)
            'Display Pricing History
            AddPricingHistory("Paint - Brickmould", Dummy, iUnit, -1, -1, -1.0, "=", 63888, fReturnValue, False)
            'END ACTION GROUP
        End If

        If winProps.iPType = CType(24, ProductTypes) Then
            'P24 = Alum. Clad Side Hinged Casement
            Dummy = 0
            'START ACTION GROUP
            Dummy = Dummy + 169
            fReturnValue = Dummy
            winPMC.SetPriceModValue("Paint - Brickmould", Dummy)
            'Display Pricing History
            AddPricingHistory("Paint - Brickmould", Dummy, iUnit, -1, -1, -1.0, "=", 63889, fReturnValue, False)
            'END ACTION GROUP
        End If

        ' One test covers both types 25 and 26, so they always get the same charge. Giving
        ' them different amounts needs a separate block.
        If winProps.iPType = CType(25, ProductTypes) OrElse winProps.iPType = CType(26, ProductTypes) Then
            'P26 = Alum. Clad Double Hung
            'P25 = Alum. Clad Single Hung
            Dummy = 0
            'START ACTION GROUP
            Dummy = Dummy + 191
            fReturnValue = Dummy
            winPMC.SetPriceModValue("Paint - Brickmould", Dummy)
            'Display Pricing History
            AddPricingHistory("Paint - Brickmould", Dummy, iUnit, -1, -1, -1.0, "=", 64853, fReturnValue, False)
            'END ACTION GROUP
        End If

    End Sub

    ''' <summary>
    ''' Staining counterpart of the brickmould paint rule: 123 for type 27, 338 for type 24, 382
    ''' for types 25 and 26. Only one type block can match, and other types get no staining mod
    ''' from here.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R72384(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim Dummy As Single
        Dim fReturnValue As Single
        'This is a Pricing Rule Action Group containing custom Pricing Rules
        '[TransSet] Custom Pricing Rule: Woodgrain Staining - Brickmould
        If winProps.iPType = CType(27, ProductTypes) Then
            'P27 = Alum. Clad Fixed Round
            Dummy = 0
            'START ACTION GROUP
            Dummy = Dummy + 123
            fReturnValue = Dummy
            winPMC.SetPriceModValue("Woodgrain Staining - Brickmould", Dummy)
            'Display Pricing History
            AddPricingHistory("Woodgrain Staining - Brickmould", Dummy, iUnit, -1, -1, -1.0, "=", 72831, fReturnValue, False)
            'END ACTION GROUP
        End If

        If winProps.iPType = CType(24, ProductTypes) Then
            'P24 = Alum. Clad Side Hinged Casement
            Dummy = 0
            'START ACTION GROUP
            Dummy = Dummy + 338
            fReturnValue = Dummy
            winPMC.SetPriceModValue("Woodgrain Staining - Brickmould", Dummy)
            'Display Pricing History
            AddPricingHistory("Woodgrain Staining - Brickmould", Dummy, iUnit, -1, -1, -1.0, "=", 72830, fReturnValue, False)
            'END ACTION GROUP
        End If

        If winProps.iPType = CType(25, ProductTypes) OrElse winProps.iPType = CType(26, ProductTypes) Then
            'P26 = Alum. Clad Double Hung
            'P25 = Alum. Clad Single Hung
            Dummy = 0
            'START ACTION GROUP
            Dummy = Dummy + 382
            fReturnValue = Dummy
            winPMC.SetPriceModValue("Woodgrain Staining - Brickmould", Dummy)
            'Display Pricing History
            AddPricingHistory("Woodgrain Staining - Brickmould", Dummy, iUnit, -1, -1, -1.0, "=", 72829, fReturnValue, False)
            'END ACTION GROUP
        End If

    End Sub

    ''' <summary>
    ''' Chooses between the paint and the staining interior extension charge. Which colour
    ''' question is checked depends on the Q48 answer: Q52 for "Yes (Exterior and Interior
    ''' Same)", and Q49 for "Interior" and "Yes (Exterior and Interior Different)". Q48 must be
    ''' visible and equal one of those three exact strings. Any other answer, "Exterior"
    ''' included, prices neither.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64856(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'This is a Pricing Rule Action Group containing custom Pricing Rules
        '[TransSet] Custom Pricing Rule: Paint - Interior Extension
        If ((winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) AndAlso Not ((Not String.IsNullOrEmpty(winProps.QV52_ColorFinish_PaintColorAnswer) AndAlso winProps.QV52_ColorFinish_PaintColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) OrElse Not IsVisible(winProps.Q52_ColorFinish_PaintColor))) OrElse ((winProps.QV48_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) AndAlso Not ((Not String.IsNullOrEmpty(winProps.QV49_ColorFinish_InteriorColorAnswer) AndAlso winProps.QV49_ColorFinish_InteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) OrElse Not IsVisible(winProps.Q49_ColorFinish_InteriorColor))) OrElse ((winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) AndAlso Not ((Not String.IsNullOrEmpty(winProps.QV49_ColorFinish_InteriorColorAnswer) AndAlso winProps.QV49_ColorFinish_InteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) OrElse Not IsVisible(winProps.Q49_ColorFinish_InteriorColor))) Then
            ' This is reached when the relevant colour question is visible and its answer does
            ' not start with "ST-". A null or empty answer counts as not "ST-", so it is
            ' priced as paint.
            GeneratePriceMods_PB7_R72388(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' This is the counterpart for a visible colour question whose answer starts with
        ' "ST-". Both branches require the colour question to be visible, so a hidden colour
        ' question gets no interior extension charge at all.
        If ((winProps.QV48_ColorFinish_PaintAnswer = "Interior" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) AndAlso (Not String.IsNullOrEmpty(winProps.QV49_ColorFinish_InteriorColorAnswer) AndAlso winProps.QV49_ColorFinish_InteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) AndAlso IsVisible(winProps.Q49_ColorFinish_InteriorColor)) OrElse ((winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) AndAlso (Not String.IsNullOrEmpty(winProps.QV52_ColorFinish_PaintColorAnswer) AndAlso winProps.QV52_ColorFinish_PaintColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) AndAlso IsVisible(winProps.Q52_ColorFinish_PaintColor)) OrElse ((winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) AndAlso (Not String.IsNullOrEmpty(winProps.QV49_ColorFinish_InteriorColorAnswer) AndAlso winProps.QV49_ColorFinish_InteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) AndAlso IsVisible(winProps.Q49_ColorFinish_InteriorColor)) Then
            ' The "ST-" test uses InvariantCultureIgnoreCase, so a lower-case or mixed-case
            ' prefix also selects staining.
            GeneratePriceMods_PB7_R72390(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Paint interior extension: 191 for types 25 and 26, 169 for type 24. Type 27 and all
    ''' other types are not priced here.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R72388(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim Dummy As Single
        Dim fReturnValue As Single
        'This is a Pricing Rule Action Group containing custom Pricing Rules
        '[TransSet] Custom Pricing Rule: Paint - Interior Extension
        If winProps.iPType = CType(25, ProductTypes) OrElse winProps.iPType = CType(26, ProductTypes) Then
            'P26 = Alum. Clad Double Hung
            'P25 = Alum. Clad Single Hung
            Dummy = 0
            'START ACTION GROUP
            Dummy = Dummy + 191
            fReturnValue = Dummy
            winPMC.SetPriceModValue("Paint - Interior Extension", Dummy)
            'Display Pricing History
            AddPricingHistory("Paint - Interior Extension", Dummy, iUnit, -1, -1, -1.0, "=", 64855, fReturnValue, False)
            'END ACTION GROUP
        End If

        If winProps.iPType = CType(24, ProductTypes) Then
            'P24 = Alum. Clad Side Hinged Casement
            Dummy = 0
            'START ACTION GROUP
            Dummy = Dummy + 169
            fReturnValue = Dummy
            winPMC.SetPriceModValue("Paint - Interior Extension", Dummy)
            'Display Pricing History
            AddPricingHistory("Paint - Interior Extension", Dummy, iUnit, -1, -1, -1.0, "=", 64857, fReturnValue, False)
            'END ACTION GROUP
        End If

    End Sub

    ''' <summary>
    ''' Staining interior extension: 382 for types 25 and 26, 338 for type 24. Type 27 and all
    ''' other types are not priced here.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R72390(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim Dummy As Single
        Dim fReturnValue As Single
        'This is a Pricing Rule Action Group containing custom Pricing Rules
        '[TransSet] Custom Pricing Rule: Woodgrain Staining - Interior Extension
        If winProps.iPType = CType(25, ProductTypes) OrElse winProps.iPType = CType(26, ProductTypes) Then
            'P26 = Alum. Clad Double Hung
            'P25 = Alum. Clad Single Hung
            Dummy = 0
            'START ACTION GROUP
            Dummy = Dummy + 382
            fReturnValue = Dummy
            winPMC.SetPriceModValue("Woodgrain Staining - Interior Extension", Dummy)
            'Display Pricing History
            AddPricingHistory("Woodgrain Staining - Interior Extension", Dummy, iUnit, -1, -1, -1.0, "=", 72833, fReturnValue, False)
            'END ACTION GROUP
        End If

        If winProps.iPType = CType(24, ProductTypes) Then
            'P24 = Alum. Clad Side Hinged Casement
            Dummy = 0
            'START ACTION GROUP
            Dummy = Dummy + 338
            fReturnValue = Dummy
            winPMC.SetPriceModValue("Woodgrain Staining - Interior Extension", Dummy)
            'Display Pricing History
            AddPricingHistory("Woodgrain Staining - Interior Extension", Dummy, iUnit, -1, -1, -1.0, "=", 72832, fReturnValue, False)
            'END ACTION GROUP
        End If

    End Sub

    ''' <summary>
    ''' This method uses the same three amounts as R72382 but logs them under different history
    ''' ids. A price change in one method does not carry over to the other.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R72656(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim Dummy As Single
        Dim fReturnValue As Single
        'This is a Pricing Rule Action Group containing custom Pricing Rules
        '[TransSet] Custom Pricing Rule: Paint - Brickmould
        If winProps.iPType = CType(27, ProductTypes) Then
            'P27 = Alum. Clad Fixed Round
            Dummy = 0
            'START ACTION GROUP
            Dummy = Dummy + 61
            fReturnValue = Dummy
            winPMC.SetPriceModValue("Paint - Brickmould", Dummy)
            'Display Pricing History
            AddPricingHistory("Paint - Brickmould", Dummy, iUnit, -1, -1, -1.0, "=", 72655, fReturnValue, False)
            'END ACTION GROUP
        End If

        If winProps.iPType = CType(24, ProductTypes) Then
            'P24 = Alum. Clad Side Hinged Casement
            Dummy = 0
            'START ACTION GROUP
            Dummy = Dummy + 169
            fReturnValue = Dummy
            winPMC.SetPriceModValue("Paint - Brickmould", Dummy)
            'Display Pricing History
            AddPricingHistory("Paint - Brickmould", Dummy, iUnit, -1, -1, -1.0, "=", 72657, fReturnValue, False)
            'END ACTION GROUP
        End If

        If winProps.iPType = CType(25, ProductTypes) OrElse winProps.iPType = CType(26, ProductTypes) Then
            'P26 = Alum. Clad Double Hung
            'P25 = Alum. Clad Single Hung
            Dummy = 0
            'START ACTION GROUP
            Dummy = Dummy + 191
            fReturnValue = Dummy
            winPMC.SetPriceModValue("Paint - Brickmould", Dummy)
            'Display Pricing History
            AddPricingHistory("Paint - Brickmould", Dummy, iUnit, -1, -1, -1.0, "=", 72658, fReturnValue, False)
            'END ACTION GROUP
        End If

    End Sub

    ''' <summary>
    ''' Meeting sash paint applies only when Q48 is visible and its answer is none of
    ''' "Exterior", "Interior", "Yes (Exterior and Interior Same)" or "Yes (Exterior and
    ''' Interior Different)". Any other answer qualifies, empty included. A hidden Q48 never
    ''' qualifies.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R65673(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'This is a Pricing Rule Action Group containing custom Pricing Rules
        '[TransSet] Custom Pricing Rule: Paint - Meeting Sash
        If ((winProps.QV48_ColorFinish_PaintAnswer <> "Exterior" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) AndAlso (winProps.QV48_ColorFinish_PaintAnswer <> "Interior" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint))) AndAlso ((winProps.QV48_ColorFinish_PaintAnswer <> "Yes (Exterior and Interior Same)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint)) AndAlso (winProps.QV48_ColorFinish_PaintAnswer <> "Yes (Exterior and Interior Different)" AndAlso IsVisible(winProps.Q48_ColorFinish_Paint))) Then
            GeneratePriceMods_PB7_R72385(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Meeting sash paint is 127 for type 24 and 255 for types 25 and 26. Type 27 and all other
    ''' types get no meeting sash mod.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R72385(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim Dummy As Single
        Dim fReturnValue As Single
        'This is a Pricing Rule Action Group containing custom Pricing Rules
        '[TransSet] Custom Pricing Rule: Paint - Meeting Sash
        If winProps.iPType = CType(24, ProductTypes) Then
            'P24 = Alum. Clad Side Hinged Casement
            Dummy = 0
            'START ACTION GROUP
            Dummy = Dummy + 127
            fReturnValue = Dummy
            winPMC.SetPriceModValue("Paint - Meeting Sash", Dummy)
            'Display Pricing History
            AddPricingHistory("Paint - Meeting Sash", Dummy, iUnit, -1, -1, -1.0, "=", 65672, fReturnValue, False)
            'END ACTION GROUP
        End If

        If winProps.iPType = CType(25, ProductTypes) OrElse winProps.iPType = CType(26, ProductTypes) Then
            'P26 = Alum. Clad Double Hung
            'P25 = Alum. Clad Single Hung
            Dummy = 0
            'START ACTION GROUP
            Dummy = Dummy + 255
            fReturnValue = Dummy
            winPMC.SetPriceModValue("Paint - Meeting Sash", Dummy)
            'Display Pricing History
            AddPricingHistory("Paint - Meeting Sash", Dummy, iUnit, -1, -1, -1.0, "=", 65674, fReturnValue, False)
            'END ACTION GROUP
        End If

    End Sub

    ''' <summary>
    ''' Sets "Grille Price" for the Cambered Top and Round Top door models, keyed on the grille
    ''' option gaProps.iGAI. Options 1 and 2 cost 0, option 3 uses the Georgian 1inch table, and
    ''' option 4 uses the Slimline table. Every case also needs the typical-grille-pattern
    ''' condition to hold; otherwise no Grille Price is set here. Since iGAI has a single value,
    ''' at most one of the three blocks sets the mod.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R90033(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim Dummy As Single
        Dim fReturnValue As Single
        ' bCondition is reassigned from scratch at each "Pricing Condition", so one block's
        ' result never carries into the next.
        Dim bCondition As Boolean
        'This is a Pricing Rule Action Group containing custom Pricing Rules
        '[TransSet] Custom Pricing Rule: Grille Price
        'Pricing Condition
        bCondition = (winProps.QV38_Garden_DoorModelAnswer = "Cambered Top" AndAlso IsVisible(winProps.Q38_Garden_DoorModel))
        bCondition = bCondition AndAlso (gaProps.iGAI = 1)
        If bCondition Then
            ' The custom condition is evaluated at most once per winProps. The first branch
            ' that needs it stores the result and clears CFNotSet, and every later check
            ' reuses the cached value, in this block and in the blocks below.
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                ' The flag is cleared only after the result is stored. If CustomCondition
                ' throws, the flag stays set, so a later check calls it again instead of
                ' reading an unset cache.
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            ' A false pattern result makes bCondition false and passes control to the next
            ' alternative. Those alternatives read the same cached value, so the chain amounts
            ' to an OR of model/option pairs, all gated by one pattern result.
            bCondition = winProps.CF_IsTypicalGrillePattern
        End If
        If Not bCondition Then
            bCondition = (winProps.QV38_Garden_DoorModelAnswer = "Round Top" AndAlso IsVisible(winProps.Q38_Garden_DoorModel))
            bCondition = bCondition AndAlso (gaProps.iGAI = 1)
            If bCondition Then
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                bCondition = winProps.CF_IsTypicalGrillePattern
            End If
        End If
        If Not bCondition Then
            bCondition = (winProps.QV38_Garden_DoorModelAnswer = "Round Top" AndAlso IsVisible(winProps.Q38_Garden_DoorModel))
            bCondition = bCondition AndAlso (gaProps.iGAI = 2)
            If bCondition Then
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                bCondition = winProps.CF_IsTypicalGrillePattern
            End If
        End If
        If Not bCondition Then
            bCondition = (winProps.QV38_Garden_DoorModelAnswer = "Cambered Top" AndAlso IsVisible(winProps.Q38_Garden_DoorModel))
            bCondition = bCondition AndAlso (gaProps.iGAI = 2)
            If bCondition Then
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                bCondition = winProps.CF_IsTypicalGrillePattern
            End If
        End If
        ' Options 1 and 2 set an explicit zero instead of skipping the mod. The Grille Price
        ' mod and its history entry therefore exist, with value 0.
        If bCondition Then
            Dummy = 0
            fReturnValue = Dummy
            winPMC.SetPriceModValue("Grille Price", Dummy)
            'Display Pricing History
            AddPricingHistory("Grille Price", Dummy, iUnit, -1, -1, -1.0, "=", 65597, fReturnValue, False)
        End If

        'Pricing Condition
        bCondition = (winProps.QV38_Garden_DoorModelAnswer = "Cambered Top" AndAlso IsVisible(winProps.Q38_Garden_DoorModel))
        bCondition = bCondition AndAlso (gaProps.iGAI = 3)
        If bCondition Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bCondition = winProps.CF_IsTypicalGrillePattern
        End If
        If Not bCondition Then
            bCondition = (winProps.QV38_Garden_DoorModelAnswer = "Round Top" AndAlso IsVisible(winProps.Q38_Garden_DoorModel))
            bCondition = bCondition AndAlso (gaProps.iGAI = 3)
            If bCondition Then
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                bCondition = winProps.CF_IsTypicalGrillePattern
            End If
        End If
        If bCondition Then
            ' The width comes from the containing unit, not from winProps. Dummy holds this
            ' width only until the lookup on the next line replaces it with a price.
            Dummy = winPMC.ContainingUnit.Width
            ' The unit width is the dimension key into the named table. Only the table name
            ' differs from the option 4 lookup.
            Dummy = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider Styl Grille Georgian 1inch", "0", Dummy, 0, CType(0, PricingReturnCodes), m_iPriceBookID)
            fReturnValue = Dummy
            winPMC.SetPriceModValue("Grille Price", Dummy)
            'Display Pricing History
            AddPricingHistory("Grille Price", Dummy, iUnit, -1, -1, -1.0, "=", 65598, fReturnValue, False)
        End If

        'Pricing Condition
        bCondition = (winProps.QV38_Garden_DoorModelAnswer = "Cambered Top" AndAlso IsVisible(winProps.Q38_Garden_DoorModel))
        bCondition = bCondition AndAlso (gaProps.iGAI = 4)
        If bCondition Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bCondition = winProps.CF_IsTypicalGrillePattern
        End If
        If Not bCondition Then
            bCondition = (winProps.QV38_Garden_DoorModelAnswer = "Round Top" AndAlso IsVisible(winProps.Q38_Garden_DoorModel))
            bCondition = bCondition AndAlso (gaProps.iGAI = 4)
            If bCondition Then
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                bCondition = winProps.CF_IsTypicalGrillePattern
            End If
        End If
        If bCondition Then
            ' The option 4 price uses the same width-keyed lookup as option 3, but against the
            ' Slimline table.
            Dummy = winPMC.ContainingUnit.Width
            Dummy = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("Slider Styl Grille Slimline", "0", Dummy, 0, CType(0, PricingReturnCodes), m_iPriceBookID)
            fReturnValue = Dummy
            winPMC.SetPriceModValue("Grille Price", Dummy)
            'Display Pricing History
            AddPricingHistory("Grille Price", Dummy, iUnit, -1, -1, -1.0, "=", 65599, fReturnValue, False)
        End If

    End Sub

#End Region

End Class
