' Computes window price modifiers and picks a price book number for the current order. Each price
' routine writes a named modifier value into the window's PriceModContainer. It then logs the same
' value, a rule id and an "=" operator through AddPricingHistory, so the container and the history
' stay in step. Later writes to the same modifier name replace earlier ones, so a routine can
' write a default value first and override it when a condition matches. The grille price routine
' runs only through its guard method, and the book chooser reads just the first window in the
' shared window list.
Imports System
Imports System.Math
Imports ZALDETIA.DataLayer
Imports ZALDETIA.PricingLayer
Imports ZALDETIA.ServiceLayer
Imports ZALDETIA.TableLayer
Imports ZALDETIA.XMLLayer
Imports ZALDETIA.ProductLayer
Imports ZALDETIA.ProductLayer.NonCodeGen_Properties
Imports WeltaRia
Imports WeltaRia.PricingInterface
Imports WeltaRia.Data
Imports WeltaRia.PluginInterface
Partial Public Class GeneratedScript_Pricing
    Inherits WeltaRia.PKLibrary.NonCS_Pricing
#Region "Auto Generated Methods PB4"
    ''' <summary>
    ''' Sets "Triple Thermo" from the frame height. The fixed 999999 is written first, then at most
    ''' one of four disjoint height bands, [6,12), [12,20), [20,28) and [28,36), replaces it with a
    ''' lookup keyed on the containing unit's width. A height of 15, for example, matches only the
    ''' second band and prices from the "Transom Rect Triple LowE H20" table, while heights under 6
    ''' or from 36 up keep 999999.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB4_R62731(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
PmSt_62731:
        Dim PMAppliedValue As Single
        Dim PMValue As Single
        If (True) Then
            ' PriceFormula: 999999
            PMValue = 0.0
            PMValue += (999999)
            GoTo PmEnd_62731


PmEnd_62731:
            PMAppliedValue = PMValue
            winPMC.SetPriceModValue("Triple Thermo", PMValue)
            MyBase.AddPricingHistory("Triple Thermo", PMValue, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 62730, PMAppliedValue, False)
        End If
PmSt_62732:
        If (winProps.DV8_FrameHeightValue >= 6 AndAlso winProps.DV8_FrameHeightValue < 12) Then
            ' The width goes into PMValue before the call because LookupPricingDim takes it as its
            ' dimension argument, and the result overwrites the same variable.
            PMValue = winPMC.ContainingUnit.Width
            PMValue = Me.DataAccess.LookupPricingDim("Transom Rect Triple LowE", "0", PMValue, 0.0F, 0, Me.m_iPriceBookID)
            GoTo PmEnd_62732


PmEnd_62732:
            PMAppliedValue = PMValue
            winPMC.SetPriceModValue("Triple Thermo", PMValue)
            ' Each band logs its own rule id, counting down from 62730 to 62726, so the history
            ' shows which band priced the unit.
            MyBase.AddPricingHistory("Triple Thermo", PMValue, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 62729, PMAppliedValue, False)
        End If
PmSt_62733:
        If (winProps.DV8_FrameHeightValue >= 12 AndAlso winProps.DV8_FrameHeightValue < 20) Then
            PMValue = winPMC.ContainingUnit.Width
            PMValue = Me.DataAccess.LookupPricingDim("Transom Rect Triple LowE H20", "0", PMValue, 0.0F, 0, Me.m_iPriceBookID)
            GoTo PmEnd_62733


PmEnd_62733:
            PMAppliedValue = PMValue
            winPMC.SetPriceModValue("Triple Thermo", PMValue)
            MyBase.AddPricingHistory("Triple Thermo", PMValue, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 62728, PMAppliedValue, False)
        End If
PmSt_62734:
        ' This band uses the same table as the previous one, so all heights from 12 up to 28 are
        ' priced alike by width.
        If (winProps.DV8_FrameHeightValue >= 20 AndAlso winProps.DV8_FrameHeightValue < 28) Then
            PMValue = winPMC.ContainingUnit.Width
            PMValue = Me.DataAccess.LookupPricingDim("Transom Rect Triple LowE H20", "0", PMValue, 0.0F, 0, Me.m_iPriceBookID)
            GoTo PmEnd_62734


PmEnd_62734:
            PMAppliedValue = PMValue
            winPMC.SetPriceModValue("Triple Thermo", PMValue)
            MyBase.AddPricingHistory("Triple Thermo", PMValue, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 62727, PMAppliedValue, False)
        End If
PmSt_62735:
        If (winProps.DV8_FrameHeightValue >= 28 AndAlso winProps.DV8_FrameHeightValue < 36) Then
            PMValue = winPMC.ContainingUnit.Width
            PMValue = Me.DataAccess.LookupPricingDim("Transom Rect Triple LowE H28", "0", PMValue, 0.0F, 0, Me.m_iPriceBookID)
            GoTo PmEnd_62735


PmEnd_62735:
            PMAppliedValue = PMValue
            winPMC.SetPriceModValue("Triple Thermo", PMValue)
            MyBase.AddPricingHistory("Triple Thermo", PMValue, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 62726, PMAppliedValue, False)
        End If
    End Sub

    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB4_R62763(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
PmSt_62763:
        ' Grille pricing is skipped when either id is 0 or its other excluded value, which is 10
        ' for iGAI and 100 for iGPI. All four tests must pass before the price routine runs.
        If (gaProps.iGAI <> 0 AndAlso gaProps.iGAI <> 10 AndAlso winProps.iGPI <> 0 AndAlso winProps.iGPI <> 100) Then
            GeneratePriceMods_PB4_R62764(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB4_R62764(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
PmSt_62764:
        Dim PMAppliedValue As Single
        Dim PMValue As Single
        If (True) Then
            ' PriceFormula: 999998
            PMValue = 0.0
            ' This value is written and logged first under its own rule id and then replaced
            ' below. The history therefore holds two "Grille Price" entries, while the container
            ' keeps only the custom value.
            PMValue += (999998)
            PMAppliedValue = PMValue
            winPMC.SetPriceModValue("Grille Price", PMValue)
            MyBase.AddPricingHistory("Grille Price", PMValue, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 62761, PMAppliedValue, False)
            ' PriceFormula: CustomValue("GetShapedTransomGrillePrice")
            PMValue = CustomValue("GetShapedTransomGrillePrice", New CustomPricingValueParam(winPMC, Me.m_iPriceBookID))
            PMAppliedValue = PMValue
            winPMC.SetPriceModValue("Grille Price", PMValue)
            MyBase.AddPricingHistory("Grille Price", PMValue, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 62812, PMAppliedValue, False)
            GoTo PmEnd_62764


PmEnd_62764:
        End If
    End Sub

#End Region


#Region "ChoosePriceBook_PB7 Generated Methods"
    ''' <summary>Evaluates if the window will be entry door which is then pricing with book 1.</summary>
    <JitInPKCachingAttribute()> Public Function ChoosePriceBook_PB7() As Integer
        ' An empty window list falls back to book 7 before any window is read.
        If Me.m_Common.Windows.Count = 0 Then
            Return 7
        End If
        Dim win As WeltaRia.AWindow = Nothing
        If Me.m_Common.Windows.Count > 0 Then
            ' Only the first window decides the book, and any other windows are ignored.
            win = Me.m_Common.Windows.Item(0)

        End If
        Dim result As Boolean
        Dim winProps As New WindowInfo_ChoosePB7(win)

        ' The substring tests ignore case, so types such as "garden door" or "Entry System" both
        ' match. A null or empty type fails all three tests and falls through to the series check.
        result = (Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Entry", StringComparison.InvariantCultureIgnoreCase) >= 0) OrElse (Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Swinging", StringComparison.InvariantCultureIgnoreCase) >= 0) OrElse (Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Garden", StringComparison.InvariantCultureIgnoreCase) >= 0)
        If (result) Then
            Return 1
        End If
        ' Series 13 or 14 also map to book 1 even when the type text matched nothing.
        result = winProps.iSeriesID = 14 OrElse winProps.iSeriesID = 13
        If (result) Then
            Return 1
        End If
        Return 7
    End Function

#End Region

End Class
