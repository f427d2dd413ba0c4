Imports WeltaRia.BaseClassLibrary
Imports WeltaRia.CoreDALInterface
Imports WeltaRia.CoreUISScreenInterface
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.Enums

Partial Public Class GeneratedScript_Pricing
    Inherits WeltaRia.PKLibrary.NonCS_Pricing

    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R85938(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        'Code Page 85939 does not have a GridCode associated with it
        If winProps.DV5_FrameWidthValue <= 59.0F AndAlso _
                Me.IsVisible(winProps.D5_FrameWidthFree) Then
            Me.GeneratePriceMods_PB7_R85939(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'Code Page 85940 does not have a GridCode associated with it
        If winProps.DV5_FrameWidthValue > 59.0F AndAlso _
                Me.IsVisible(winProps.D5_FrameWidthFree) AndAlso _
                winProps.DV5_FrameWidthValue <= 70.0F AndAlso _
                Me.IsVisible(winProps.D5_FrameWidthFree) Then
            Me.GeneratePriceMods_PB7_R85944(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'Code Page 85945 does not have a GridCode associated with it
        If winProps.DV5_FrameWidthValue > 70.0F AndAlso _
                Me.IsVisible(winProps.D5_FrameWidthFree) AndAlso _
                winProps.DV5_FrameWidthValue <= 83.0F AndAlso _
                Me.IsVisible(winProps.D5_FrameWidthFree) Then
            Me.GeneratePriceMods_PB7_R85949(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'Code Page 85950 does not have a GridCode associated with it
        If winProps.DV5_FrameWidthValue > 83.0F AndAlso _
                Me.IsVisible(winProps.D5_FrameWidthFree) Then
            Me.GeneratePriceMods_PB7_R85954(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R85939(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        Dim iValue As Single
        Dim iOverrideValue As Single
        'Code Page 85939 does not have a GridCode associated with it
        If winProps.DV24_FrameHeightValue <= 81.0F AndAlso _
                Me.IsVisible(winProps.D24_FrameHeightFree) Then
            iValue = 0.0F
            iValue = iValue + 956.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85940, iOverrideValue, False)
            iValue = 0.0F
            iValue = iValue + 956.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Non-Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85941, iOverrideValue, False)
        End If
        'Code Page 85942 does not have a GridCode associated with it
        If winProps.DV24_FrameHeightValue > 81.0F AndAlso _
                Me.IsVisible(winProps.D24_FrameHeightFree) Then
            iValue = 0.0F
            iValue = iValue + 662.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85942, iOverrideValue, False)
            iValue = 0.0F
            iValue = iValue + 662.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Non-Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85943, iOverrideValue, False)
        End If
    End Sub

    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R85944(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        Dim iValue As Single
        Dim iOverrideValue As Single
        'Code Page 85945 does not have a GridCode associated with it
        If winProps.DV24_FrameHeightValue <= 81.0F AndAlso _
                Me.IsVisible(winProps.D24_FrameHeightFree) Then
            iValue = 0.0F
            iValue = iValue + 1117.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85945, iOverrideValue, False)
            iValue = 0.0F
            iValue = iValue + 1117.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Non-Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85946, iOverrideValue, False)
        End If
        'Code Page 85947 does not have a GridCode associated with it
        If winProps.DV24_FrameHeightValue > 81.0F AndAlso _
                Me.IsVisible(winProps.D24_FrameHeightFree) Then
            iValue = 0.0F
            iValue = iValue + 784.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85947, iOverrideValue, False)
            iValue = 0.0F
            iValue = iValue + 784.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Non-Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85948, iOverrideValue, False)
        End If
    End Sub

    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R85949(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        Dim iValue As Single
        Dim iOverrideValue As Single
        'Code Page 85949 does not have a GridCode associated with it
        If winProps.DV24_FrameHeightValue <= 81.0F AndAlso _
                Me.IsVisible(winProps.D24_FrameHeightFree) Then
            iValue = 0.0F
            iValue = iValue + 1453.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85950, iOverrideValue, False)
            iValue = 0.0F
            iValue = iValue + 1453.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Non-Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85951, iOverrideValue, False)
        End If
        'Code Page 85952 does not have a GridCode associated with it
        If winProps.DV24_FrameHeightValue > 81.0F AndAlso _
                Me.IsVisible(winProps.D24_FrameHeightFree) Then
            iValue = 0.0F
            iValue = iValue + 1453.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85952, iOverrideValue, False)
            iValue = 0.0F
            iValue = iValue + 1453.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Non-Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85953, iOverrideValue, False)
        End If
    End Sub

    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R85954(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        Dim iValue As Single
        Dim iOverrideValue As Single
        'Code Page 85954 does not have a GridCode associated with it
        If winProps.DV24_FrameHeightValue <= 81.0F AndAlso _
                Me.IsVisible(winProps.D24_FrameHeightFree) Then
            iValue = 0.0F
            iValue = iValue + 887.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85955, iOverrideValue, False)
            iValue = 0.0F
            iValue = iValue + 887.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Non-Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85956, iOverrideValue, False)
        End If
        'Code Page 85957 does not have a GridCode associated with it
        If winProps.DV24_FrameHeightValue > 81.0F AndAlso _
                Me.IsVisible(winProps.D24_FrameHeightFree) Then
            iValue = 0.0F
            iValue = iValue + 1166.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85957, iOverrideValue, False)
            iValue = 0.0F
            iValue = iValue + 1166.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Non-Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85958, iOverrideValue, False)
        End If
    End Sub

    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R85959(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        'Code Page 85959 does not have a GridCode associated with it
        If winProps.DV5_FrameWidthValue <= 102.5625F AndAlso _
                Me.IsVisible(winProps.D5_FrameWidthFree) Then
            Me.GeneratePriceMods_PB7_R85965(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'Code Page 85960 does not have a GridCode associated with it
        If winProps.DV5_FrameWidthValue > 102.5625F AndAlso _
                Me.IsVisible(winProps.D5_FrameWidthFree) AndAlso _
                winProps.DV5_FrameWidthValue <= 122.0625F AndAlso _
                Me.IsVisible(winProps.D5_FrameWidthFree) Then
            Me.GeneratePriceMods_PB7_R85970(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'Code Page 85961 does not have a GridCode associated with it
        If winProps.DV5_FrameWidthValue > 122.0625F AndAlso _
                Me.IsVisible(winProps.D5_FrameWidthFree) Then
            Me.GeneratePriceMods_PB7_R85975(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R85965(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        Dim iValue As Single
        Dim iOverrideValue As Single
        'Code Page 85964 does not have a GridCode associated with it
        If winProps.DV24_FrameHeightValue <= 81.0F AndAlso _
                Me.IsVisible(winProps.D24_FrameHeightFree) Then
            iValue = 0.0F
            iValue = iValue + 1678.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85966, iOverrideValue, False)
            iValue = 0.0F
            iValue = iValue + 1678.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Non-Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85967, iOverrideValue, False)
        End If
        'Code Page 85965 does not have a GridCode associated with it
        If winProps.DV24_FrameHeightValue > 81.0F AndAlso _
                Me.IsVisible(winProps.D24_FrameHeightFree) Then
            iValue = 0.0F
            iValue = iValue + 1176.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85968, iOverrideValue, False)
            iValue = 0.0F
            iValue = iValue + 1176.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Non-Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85969, iOverrideValue, False)
        End If
    End Sub

    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R85970(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        Dim iValue As Single
        Dim iOverrideValue As Single
        'Code Page 85970 does not have a GridCode associated with it
        If winProps.DV24_FrameHeightValue <= 81.0F AndAlso _
                Me.IsVisible(winProps.D24_FrameHeightFree) Then
            iValue = 0.0F
            iValue = iValue + 2181.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85971, iOverrideValue, False)
            iValue = 0.0F
            iValue = iValue + 2181.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Non-Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85972, iOverrideValue, False)
        End If
        'Code Page 85973 does not have a GridCode associated with it
        If winProps.DV24_FrameHeightValue > 81.0F AndAlso _
                Me.IsVisible(winProps.D24_FrameHeightFree) Then
            iValue = 0.0F
            iValue = iValue + 2181.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85973, iOverrideValue, False)
            iValue = 0.0F
            iValue = iValue + 2181.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Non-Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85974, iOverrideValue, False)
        End If
    End Sub

    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R85975(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        Dim iValue As Single
        Dim iOverrideValue As Single
        'Code Page 85975 does not have a GridCode associated with it
        If winProps.DV24_FrameHeightValue <= 81.0F AndAlso _
                Me.IsVisible(winProps.D24_FrameHeightFree) Then
            iValue = 0.0F
            iValue = iValue + 1330.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85976, iOverrideValue, False)
            iValue = 0.0F
            iValue = iValue + 1330.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Non-Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85977, iOverrideValue, False)
        End If
        'Code Page 85978 does not have a GridCode associated with it
        If winProps.DV24_FrameHeightValue > 81.0F AndAlso _
                Me.IsVisible(winProps.D24_FrameHeightFree) Then
            iValue = 0.0F
            iValue = iValue + 1749.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85978, iOverrideValue, False)
            iValue = 0.0F
            iValue = iValue + 1749.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Non-Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85979, iOverrideValue, False)
        End If
    End Sub

    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R85980(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        'Code Page 85980 does not have a GridCode associated with it
        If winProps.DV5_FrameWidthValue <= 116.5F AndAlso _
                Me.IsVisible(winProps.D5_FrameWidthFree) Then
            Me.GeneratePriceMods_PB7_R85981(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'Code Page 85981 does not have a GridCode associated with it
        If winProps.DV5_FrameWidthValue > 116.5F AndAlso _
                Me.IsVisible(winProps.D5_FrameWidthFree) Then
            Me.GeneratePriceMods_PB7_R85986(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R85981(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        Dim iValue As Single
        Dim iOverrideValue As Single
        'Code Page 85985 does not have a GridCode associated with it
        If winProps.DV24_FrameHeightValue <= 81.0F AndAlso _
                Me.IsVisible(winProps.D24_FrameHeightFree) Then
            iValue = 0.0F
            iValue = iValue + 1911.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85982, iOverrideValue, False)
            iValue = 0.0F
            iValue = iValue + 1911.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Non-Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85983, iOverrideValue, False)
        End If
        'Code Page 85986 does not have a GridCode associated with it
        If winProps.DV24_FrameHeightValue > 81.0F AndAlso _
                Me.IsVisible(winProps.D24_FrameHeightFree) Then
            iValue = 0.0F
            iValue = iValue + 1323.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85984, iOverrideValue, False)
            iValue = 0.0F
            iValue = iValue + 1323.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Non-Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85985, iOverrideValue, False)
        End If
    End Sub

    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R85986(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        Dim iValue As Single
        Dim iOverrideValue As Single
        'Code Page 85987 does not have a GridCode associated with it
        If winProps.DV24_FrameHeightValue <= 81.0F AndAlso _
                Me.IsVisible(winProps.D24_FrameHeightFree) Then
            iValue = 0.0F
            iValue = iValue + 2234.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85987, iOverrideValue, False)
            iValue = 0.0F
            iValue = iValue + 2234.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Non-Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85988, iOverrideValue, False)
        End If
        'Code Page 85990 does not have a GridCode associated with it
        If winProps.DV24_FrameHeightValue > 81.0F AndAlso _
                Me.IsVisible(winProps.D24_FrameHeightFree) Then
            iValue = 0.0F
            iValue = iValue + 1568.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85989, iOverrideValue, False)
            iValue = 0.0F
            iValue = iValue + 1568.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", iValue)
            Me.AddPricingHistory("LowE-Plus Glass - Non-Stock", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                85990, iOverrideValue, False)
        End If
    End Sub

    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63066(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


        Dim iValue As Single
        Dim iOverrideValue As Single
        'Code Page 63611 does not have a GridCode associated with it
        If String.IsNullOrEmpty(winProps.QV23_Screen_ScreenOptionAnswer) OrElse _
                Not winProps.QV23_Screen_ScreenOptionAnswer.IndexOf("No Screen", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
            iValue = 0.0F
            iValue = iValue + 86.0F
            iOverrideValue = iValue
            winPMC.SetPriceModValue("Aluminum Mesh", iValue)
            Me.AddPricingHistory("Aluminum Mesh", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "=", _
                63611, iOverrideValue, False)
        End If
        'Code Page 63612 does not have a GridCode associated with it
        If Not (String.IsNullOrEmpty(winProps.QV23_Screen_ScreenOptionAnswer) OrElse _
                Not winProps.QV23_Screen_ScreenOptionAnswer.IndexOf("Two", StringComparison.InvariantCultureIgnoreCase) >= 0) Then
            iValue = 0.0F
            iValue = iValue + 2.0F
            iOverrideValue = iValue
            iValue = iValue * winPMC.GetPriceModValue("Aluminum Mesh")
            winPMC.SetPriceModValue("Aluminum Mesh", iValue)
            Me.AddPricingHistory("Aluminum Mesh", iValue, iUnit, -1.0F, CType(-1, SubUnitTypes), -1.0F, "x", _
                63612, iOverrideValue, False)
        End If
    End Sub


End Class
