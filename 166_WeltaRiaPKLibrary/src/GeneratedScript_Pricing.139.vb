Option Strict Off
Option Explicit On

Imports WeltaRia.Data

' WARNING!!!
' WARNING!!!
' WARNING!!!

' WARNING!!!  DO NOT MESS WITH IT!!!
'
' WARNING!!!  IF YOU EDIT THIS CODE, THERE WILL BE CONSEQUENCES!!!
'
' WARNING!!!  WE MARK THIS AS DIRTY EACH TIME WE GENERATE, THIS IS EXPECTED!!!
'
' WARNING!!!  CORRECTIONS MUST BE MADE USING AN SCO RULE!!!
'
' WARNING!!!  DO NOT USE THIS CLASS AS A MODEL FOR RULE FIXES!!!
'
' WARNING!!!  THIS FILE IS HERE FOR REFERENCE AND MODOIFICATION!!!
'
' WARNING!!!  MAKE ALL CORRECTIONS IN XML, OR AN SCO SCRIPT!!!
' WARNING!!!  DO NOT EDIT THIS CODE!!!
'
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R90675(ByVal wsProps As WindowSetInfo_PB7, _
                                             ByVal winProps As WindowInfo_PB7, _
                                             ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        '====
        'If Condition Block
        'If condition: If GrilleOptions = Full Grille - Border
        If (winProps.iGPI = 2) Then
            '  Business Rule: Look up grille option with:
            '  Data Table Name: 2023 2P2 Grill Option Georg1in Border
            '  Key: 0
            '  X Axis: GlassWidthCalculated
            '  Y Axis:
            '  Modelling Type: LEAVE THIS OUT FOR NOW
            '  Set Price Mod Name to the result, named: Grille Price
            Dim Result_90676 As Single = DataAccess.LookupPricingDim("2023 2P2 Grill Option Georg1in Border", "0", CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.InchesHighPrecision, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "GlassWidthCalculated"), 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Grille Price", Result_90676)
            AddPricingHistory("Grille Price", Result_90676, iUnit, -1, SubUnitTypes.NotApplicable, -1, "=", 90676, Result_90676, False)
        End If
        '====
        'If Condition Block
        'If condition: If GrilleOptions = Full Grille - Standard Profile
        If (winProps.iGPI = 1) Then
            '  Business Rule: Look up grille option with:
            '  Data Table Name: 2023 2P2 Grill Option Georg1in STD
            '  Key: 0
            '  X Axis: GlassWidthCalculated
            '  Y Axis:
            '  Modelling Type: LEAVE THIS OUT FOR NOW
            '  Set Price Mod Name to the result, named: Grille Price
            Dim Result_90677 As Single = DataAccess.LookupPricingDim("2023 2P2 Grill Option Georg1in STD", "0", CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.InchesHighPrecision, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "GlassWidthCalculated"), 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Grille Price", Result_90677)
            AddPricingHistory("Grille Price", Result_90677, iUnit, -1, SubUnitTypes.NotApplicable, -1, "=", 90677, Result_90677, False)
        End If
        '====
        'If Condition Block
        'If condition: If GrilleOptions = Full Grille - Valencia Profile
        If (winProps.iGPI = 5) Then
            '  Business Rule: Look up grille option with:
            '  Data Table Name: 2023 2P2 Grill Option Georg1in Valencia
            '  Key: 0
            '  X Axis: GlassWidthCalculated
            '  Y Axis:
            '  Modelling Type: LEAVE THIS OUT FOR NOW
            '  Set Price Mod Name to the result, named: Grille Price
            Dim Result_90678 As Single = DataAccess.LookupPricingDim("2023 2P2 Grill Option Georg1in Valencia", "0", CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.InchesHighPrecision, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "GlassWidthCalculated"), 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Grille Price", Result_90678)
            AddPricingHistory("Grille Price", Result_90678, iUnit, -1, SubUnitTypes.NotApplicable, -1, "=", 90678, Result_90678, False)
        End If
    End Sub
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R64791(ByVal wsProps As WindowSetInfo_PB7, _
                                             ByVal winProps As WindowInfo_PB7, _
                                             ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        '====
        'If Condition Block
        'If condition: If series name = "Impact" Or series name = "Essence" Or series name = "Innovate" Or series name = "Ultimate" Or series name = "VitraCURTAINWALL"
        If (winProps.iSeriesID = 5) OrElse (winProps.iSeriesID = 21) OrElse (winProps.iSeriesID = 4) OrElse (winProps.iSeriesID = 22) OrElse (winProps.iSeriesID = 18) Then
            Call GeneratePriceMods_PB7_R90662(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '====
        'If Condition Block
        'If condition: If series name = "Pinnacle"
        If (winProps.iSeriesID = 1) Then
            Call GeneratePriceMods_PB7_R90679(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '====
        'If Condition Block
        'If condition: If series name = "Gliderline" Or series name = "Ascend" Or series name = "Equinox" Or series name = "Prominence" Or series name = "PVCWS"
        If (winProps.iSeriesID = 2) OrElse (winProps.iSeriesID = 19) OrElse (winProps.iSeriesID = 24) OrElse (winProps.iSeriesID = 23) OrElse (winProps.iSeriesID = 6) Then
            Call GeneratePriceMods_PB7_R90663(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R90662(ByVal wsProps As WindowSetInfo_PB7, _
                                             ByVal winProps As WindowInfo_PB7, _
                                             ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        '====
        'If Condition Block
        'If condition: If GrilleOptions = Full Grille - Border
        If (winProps.iGPI = 2) Then
            '  Business Rule: Look up grille option with:
            '  Data Table Name: 2023 PVC Grille Option Rect Border
            '  Key: 0
            '  X Axis: GlassWidthCalculated
            '  Y Axis:
            '  Modelling Type: LEAVE THIS OUT FOR NOW
            '  Set Price Mod Name to the result, named: Grille Price
            Dim Result_90649 As Single = DataAccess.LookupPricingDim("2023 PVC Grille Option Rect Border", "0", CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.InchesHighPrecision, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "GlassWidthCalculated"), 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Grille Price", Result_90649)
            AddPricingHistory("Grille Price", Result_90649, iUnit, -1, SubUnitTypes.NotApplicable, -1, "=", 90649, Result_90649, False)
        End If
        '====
        'If Condition Block
        'If condition: If GrilleOptions = Full Grille - Standard Profile
        If (winProps.iGPI = 1) Then
            '  Business Rule: Look up grille option with:
            '  Data Table Name: 2023 PVC Grille Option Rect STD
            '  Key: 0
            '  X Axis: GlassWidthCalculated
            '  Y Axis:
            '  Modelling Type: LEAVE THIS OUT FOR NOW
            '  Set Price Mod Name to the result, named: Grille Price
            Dim Result_90651 As Single = DataAccess.LookupPricingDim("2023 PVC Grille Option Rect STD", "0", CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.InchesHighPrecision, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "GlassWidthCalculated"), 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Grille Price", Result_90651)
            AddPricingHistory("Grille Price", Result_90651, iUnit, -1, SubUnitTypes.NotApplicable, -1, "=", 90651, Result_90651, False)
        End If
        '====
        'If Condition Block
        'If condition: If GrilleOptions = Full Grille - Valencia Profile
        If (winProps.iGPI = 5) Then
            '  Business Rule: Look up grille option with:
            '  Data Table Name: 2023 PVC Grille Option Rect Valencia
            '  Key: 0
            '  X Axis: GlassWidthCalculated
            '  Y Axis:
            '  Modelling Type: LEAVE THIS OUT FOR NOW
            '  Set Price Mod Name to the result, named: Grille Price
            Dim Result_90652 As Single = DataAccess.LookupPricingDim("2023 PVC Grille Option Rect Valencia", "0", CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.InchesHighPrecision, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "GlassWidthCalculated"), 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Grille Price", Result_90652)
            AddPricingHistory("Grille Price", Result_90652, iUnit, -1, SubUnitTypes.NotApplicable, -1, "=", 90652, Result_90652, False)
        End If
    End Sub
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R90679(ByVal wsProps As WindowSetInfo_PB7, _
                                             ByVal winProps As WindowInfo_PB7, _
                                             ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        '====
        'If Condition Block
        'If condition: If GrilleOptions = Full Grille - Border
        If (winProps.iGPI = 2) Then
            '  Business Rule: Look up grille option with:
            '  Data Table Name: 2023 2P2 Grill Option Rect Border
            '  Key: 0
            '  X Axis: GlassWidthCalculated
            '  Y Axis:
            '  Modelling Type: LEAVE THIS OUT FOR NOW
            '  Set Price Mod Name to the result, named: Grille Price
            Dim Result_90680 As Single = DataAccess.LookupPricingDim("2023 2P2 Grill Option Rect Border", "0", CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.InchesHighPrecision, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "GlassWidthCalculated"), 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Grille Price", Result_90680)
            AddPricingHistory("Grille Price", Result_90680, iUnit, -1, SubUnitTypes.NotApplicable, -1, "=", 90680, Result_90680, False)
        End If
        '====
        'If Condition Block
        'If condition: If GrilleOptions = Full Grille - Standard Profile
        If (winProps.iGPI = 1) Then
            '  Business Rule: Look up grille option with:
            '  Data Table Name: 2023 2P2 Grill Option Rect STD
            '  Key: 0
            '  X Axis: GlassWidthCalculated
            '  Y Axis:
            '  Modelling Type: LEAVE THIS OUT FOR NOW
            '  Set Price Mod Name to the result, named: Grille Price
            Dim Result_90681 As Single = DataAccess.LookupPricingDim("2023 2P2 Grill Option Rect STD", "0", CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.InchesHighPrecision, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "GlassWidthCalculated"), 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Grille Price", Result_90681)
            AddPricingHistory("Grille Price", Result_90681, iUnit, -1, SubUnitTypes.NotApplicable, -1, "=", 90681, Result_90681, False)
        End If
        '====
        'If Condition Block
        'If condition: If GrilleOptions = Full Grille - Valencia Profile
        If (winProps.iGPI = 5) Then
            '  Business Rule: Look up grille option with:
            '  Data Table Name: 2023 2P2 Grill Option Rect Valencia
            '  Key: 0
            '  X Axis: GlassWidthCalculated
            '  Y Axis:
            '  Modelling Type: LEAVE THIS OUT FOR NOW
            '  Set Price Mod Name to the result, named: Grille Price
            Dim Result_90682 As Single = DataAccess.LookupPricingDim("2023 2P2 Grill Option Rect Valencia", "0", CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.InchesHighPrecision, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "GlassWidthCalculated"), 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Grille Price", Result_90682)
            AddPricingHistory("Grille Price", Result_90682, iUnit, -1, SubUnitTypes.NotApplicable, -1, "=", 90682, Result_90682, False)
        End If
    End Sub
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R90663(ByVal wsProps As WindowSetInfo_PB7, _
                                             ByVal winProps As WindowInfo_PB7, _
                                             ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        '====
        'If Condition Block
        'If condition: If GrilleOptions = Full Grille - Border
        If (winProps.iGPI = 2) Then
            '  Business Rule: Look up grille option with:
            '  Data Table Name: 2023 PVC WS Grille Option Rect Border
            '  Key: 0
            '  X Axis: GlassWidthCalculated
            '  Y Axis:
            '  Modelling Type: LEAVE THIS OUT FOR NOW
            '  Set Price Mod Name to the result, named: Grille Price
            Dim Result_90664 As Single = DataAccess.LookupPricingDim("2023 PVC WS Grille Option Rect Border", "0", CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.InchesHighPrecision, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "GlassWidthCalculated"), 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Grille Price", Result_90664)
            AddPricingHistory("Grille Price", Result_90664, iUnit, -1, SubUnitTypes.NotApplicable, -1, "=", 90664, Result_90664, False)
        End If
        '====
        'If Condition Block
        'If condition: If GrilleOptions = Full Grille - Standard Profile
        If (winProps.iGPI = 1) Then
            '  Business Rule: Look up grille option with:
            '  Data Table Name: 2023 PVC WS Grille Option Rect STD
            '  Key: 0
            '  X Axis: GlassWidthCalculated
            '  Y Axis:
            '  Modelling Type: LEAVE THIS OUT FOR NOW
            '  Set Price Mod Name to the result, named: Grille Price
            Dim Result_90665 As Single = DataAccess.LookupPricingDim("2023 PVC WS Grille Option Rect STD", "0", CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.InchesHighPrecision, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "GlassWidthCalculated"), 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Grille Price", Result_90665)
            AddPricingHistory("Grille Price", Result_90665, iUnit, -1, SubUnitTypes.NotApplicable, -1, "=", 90665, Result_90665, False)
        End If
        '====
        'If Condition Block
        'If condition: If GrilleOptions = Full Grille - Valencia Profile
        If (winProps.iGPI = 5) Then
            '  Business Rule: Look up grille option with:
            '  Data Table Name: 2023 PVC WS Grille Option Rect Valencia
            '  Key: 0
            '  X Axis: GlassWidthCalculated
            '  Y Axis:
            '  Modelling Type: LEAVE THIS OUT FOR NOW
            '  Set Price Mod Name to the result, named: Grille Price
            Dim Result_90666 As Single = DataAccess.LookupPricingDim("2023 PVC WS Grille Option Rect Valencia", "0", CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.InchesHighPrecision, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "GlassWidthCalculated"), 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Grille Price", Result_90666)
            AddPricingHistory("Grille Price", Result_90666, iUnit, -1, SubUnitTypes.NotApplicable, -1, "=", 90666, Result_90666, False)
        End If
    End Sub
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R64802(ByVal wsProps As WindowSetInfo_PB7, _
                                             ByVal winProps As WindowInfo_PB7, _
                                             ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        '====
        'If Condition Block
        'If condition: If series name = "Impact" Or series name = "Essence" Or series name = "Innovate" Or series name = "Ultimate" Or series name = "VitraCURTAINWALL"
        If (winProps.iSeriesID = 5) OrElse (winProps.iSeriesID = 21) OrElse (winProps.iSeriesID = 4) OrElse (winProps.iSeriesID = 22) OrElse (winProps.iSeriesID = 18) Then
            Call GeneratePriceMods_PB7_R90671(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '====
        'If Condition Block
        'If condition: If series name = "Pinnacle"
        If (winProps.iSeriesID = 1) Then
            Call GeneratePriceMods_PB7_R90683(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '====
        'If Condition Block
        'If condition: If series name = "Gliderline" Or series name = "Ascend" Or series name = "Equinox" Or series name = "Prominence" Or series name = "PVCWS"
        If (winProps.iSeriesID = 2) OrElse (winProps.iSeriesID = 19) OrElse (winProps.iSeriesID = 24) OrElse (winProps.iSeriesID = 23) OrElse (winProps.iSeriesID = 6) Then
            Call GeneratePriceMods_PB7_R90670(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R90671(ByVal wsProps As WindowSetInfo_PB7, _
                                             ByVal winProps As WindowInfo_PB7, _
                                             ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        '====
        'If Condition Block
        'If condition: If GrilleOptions = Full Grille - Standard Profile
        If (winProps.iGPI = 1) Then
            '  Business Rule: Look up grille option with:
            '  Data Table Name: 2023 PVC Grille Option Slimline STD
            '  Key: 0
            '  X Axis: GlassWidthCalculated
            '  Y Axis:
            '  Modelling Type: LEAVE THIS OUT FOR NOW
            '  Set Price Mod Name to the result, named: Grille Price
            Dim Result_90653 As Single = DataAccess.LookupPricingDim("2023 PVC Grille Option Slimline STD", "0", CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.InchesHighPrecision, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "GlassWidthCalculated"), 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Grille Price", Result_90653)
            AddPricingHistory("Grille Price", Result_90653, iUnit, -1, SubUnitTypes.NotApplicable, -1, "=", 90653, Result_90653, False)
        End If
        '====
        'If Condition Block
        'If condition: If GrilleOptions = Full Grille - Valencia Profile
        If (winProps.iGPI = 5) Then
            '  Business Rule: Look up grille option with:
            '  Data Table Name: 2023 PVC Grille Option Slimline Valencia
            '  Key: 0
            '  X Axis: GlassWidthCalculated
            '  Y Axis:
            '  Modelling Type: LEAVE THIS OUT FOR NOW
            '  Set Price Mod Name to the result, named: Grille Price
            Dim Result_90655 As Single = DataAccess.LookupPricingDim("2023 PVC Grille Option Slimline Valencia", "0", CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.InchesHighPrecision, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "GlassWidthCalculated"), 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Grille Price", Result_90655)
            AddPricingHistory("Grille Price", Result_90655, iUnit, -1, SubUnitTypes.NotApplicable, -1, "=", 90655, Result_90655, False)
        End If
        '====
        'If Condition Block
        'If condition: If GrilleOptions = Full Grille - Border
        If (winProps.iGPI = 2) Then
            '  Business Rule: Look up grille option with:
            '  Data Table Name: 2023 PVC Grille Option Slimline Border
            '  Key: 0
            '  X Axis: GlassWidthCalculated
            '  Y Axis:
            '  Modelling Type: LEAVE THIS OUT FOR NOW
            '  Set Price Mod Name to the result, named: Grille Price
            Dim Result_90656 As Single = DataAccess.LookupPricingDim("2023 PVC Grille Option Slimline Border", "0", CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.InchesHighPrecision, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "GlassWidthCalculated"), 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Grille Price", Result_90656)
            AddPricingHistory("Grille Price", Result_90656, iUnit, -1, SubUnitTypes.NotApplicable, -1, "=", 90656, Result_90656, False)
        End If
    End Sub
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R90683(ByVal wsProps As WindowSetInfo_PB7, _
                                             ByVal winProps As WindowInfo_PB7, _
                                             ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        '====
        'If Condition Block
        'If condition: If GrilleOptions = Full Grille - Border
        If (winProps.iGPI = 2) Then
            '  Business Rule: Look up grille option with:
            '  Data Table Name: 2023 2P2 Grill Option Slimline Border
            '  Key: 0
            '  X Axis: GlassWidthCalculated
            '  Y Axis:
            '  Modelling Type: LEAVE THIS OUT FOR NOW
            '  Set Price Mod Name to the result, named: Grille Price
            Dim Result_90684 As Single = DataAccess.LookupPricingDim("2023 2P2 Grill Option Slimline Border", "0", CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.InchesHighPrecision, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "GlassWidthCalculated"), 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Grille Price", Result_90684)
            AddPricingHistory("Grille Price", Result_90684, iUnit, -1, SubUnitTypes.NotApplicable, -1, "=", 90684, Result_90684, False)
        End If
        '====
        'If Condition Block
        'If condition: If GrilleOptions = Full Grille - Standard Profile
        If (winProps.iGPI = 1) Then
            '  Business Rule: Look up grille option with:
            '  Data Table Name: 2023 2P2 Grill Option Slimline STD
            '  Key: 0
            '  X Axis: GlassWidthCalculated
            '  Y Axis:
            '  Modelling Type: LEAVE THIS OUT FOR NOW
            '  Set Price Mod Name to the result, named: Grille Price
            Dim Result_90685 As Single = DataAccess.LookupPricingDim("2023 2P2 Grill Option Slimline STD", "0", CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.InchesHighPrecision, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "GlassWidthCalculated"), 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Grille Price", Result_90685)
            AddPricingHistory("Grille Price", Result_90685, iUnit, -1, SubUnitTypes.NotApplicable, -1, "=", 90685, Result_90685, False)
        End If
        '====
        'If Condition Block
        'If condition: If GrilleOptions = Full Grille - Valencia Profile
        If (winProps.iGPI = 5) Then
            '  Business Rule: Look up grille option with:
            '  Data Table Name: 2023 2P2 Grill Option Slimline Valencia
            '  Key: 0
            '  X Axis: GlassWidthCalculated
            '  Y Axis:
            '  Modelling Type: LEAVE THIS OUT FOR NOW
            '  Set Price Mod Name to the result, named: Grille Price
            Dim Result_90686 As Single = DataAccess.LookupPricingDim("2023 2P2 Grill Option Slimline Valencia", "0", CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.InchesHighPrecision, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "GlassWidthCalculated"), 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Grille Price", Result_90686)
            AddPricingHistory("Grille Price", Result_90686, iUnit, -1, SubUnitTypes.NotApplicable, -1, "=", 90686, Result_90686, False)
        End If
    End Sub
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R90670(ByVal wsProps As WindowSetInfo_PB7, _
                                             ByVal winProps As WindowInfo_PB7, _
                                             ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        '====
        'If Condition Block
        'If condition: If GrilleOptions = Full Grille - Standard Profile
        If (winProps.iGPI = 1) Then
            '  Business Rule: Look up grille option with:
            '  Data Table Name: 2023 PVC WS Grille Option Slimline STD
            '  Key: 0
            '  X Axis: GlassWidthCalculated
            '  Y Axis:
            '  Modelling Type: LEAVE THIS OUT FOR NOW
            '  Set Price Mod Name to the result, named: Grille Price
            Dim Result_90669 As Single = DataAccess.LookupPricingDim("2023 PVC WS Grille Option Slimline STD", "0", CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.InchesHighPrecision, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "GlassWidthCalculated"), 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Grille Price", Result_90669)
            AddPricingHistory("Grille Price", Result_90669, iUnit, -1, SubUnitTypes.NotApplicable, -1, "=", 90669, Result_90669, False)
        End If
        '====
        'If Condition Block
        'If condition: If GrilleOptions = Full Grille - Valencia Profile
        If (winProps.iGPI = 5) Then
            '  Business Rule: Look up grille option with:
            '  Data Table Name: 2023 PVC WS Grille Option Slimline Valencia
            '  Key: 0
            '  X Axis: GlassWidthCalculated
            '  Y Axis:
            '  Modelling Type: LEAVE THIS OUT FOR NOW
            '  Set Price Mod Name to the result, named: Grille Price
            Dim Result_90668 As Single = DataAccess.LookupPricingDim("2023 PVC WS Grille Option Slimline Valencia", "0", CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.InchesHighPrecision, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "GlassWidthCalculated"), 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Grille Price", Result_90668)
            AddPricingHistory("Grille Price", Result_90668, iUnit, -1, SubUnitTypes.NotApplicable, -1, "=", 90668, Result_90668, False)
        End If
        '====
        'If Condition Block
        'If condition: If GrilleOptions = Full Grille - Border
        If (winProps.iGPI = 2) Then
            '  Business Rule: Look up grille option with:
            '  Data Table Name: 2023 PVC WS Grille Option Slimline STD
            '  Key: 0
            '  X Axis: GlassWidthCalculated
            '  Y Axis:
            '  Modelling Type: LEAVE THIS OUT FOR NOW
            '  Set Price Mod Name to the result, named: Grille Price
            Dim Result_90667 As Single = DataAccess.LookupPricingDim("2023 PVC WS Grille Option Slimline STD", "0", CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.InchesHighPrecision, RoundingDirections.Up, 0.01F, RoundingDirections.Up, 0.01F, "GlassWidthCalculated"), 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            winPMC.SetPriceModValue("Grille Price", Result_90667)
            AddPricingHistory("Grille Price", Result_90667, iUnit, -1, SubUnitTypes.NotApplicable, -1, "=", 90667, Result_90667, False)
        End If
    End Sub
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R62959(ByVal wsProps As WindowSetInfo_PB7, _
                                             ByVal winProps As WindowInfo_PB7, _
                                             ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        '====
        'If Condition Block
        'If condition: If series name = "Gliderline" Or series name = "Ascend" Or series name = "PVCWS"
        If (winProps.iSeriesID = 2) OrElse (winProps.iSeriesID = 19) OrElse (winProps.iSeriesID = 6) Then
            Call GeneratePriceMods_PB7_R63125(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        '====
        'If Condition Block
        'If condition: If series name = "Eclipse" Or series name = "Signature"
        If (winProps.iSeriesID = 4) OrElse (winProps.iSeriesID = 5) Then
            Call GeneratePriceMods_PB7_R63126(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
End Class
