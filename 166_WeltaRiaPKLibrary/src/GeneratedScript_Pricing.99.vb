' Computes glass-related price modifiers for one window unit and writes them into the unit's
' PriceModContainer, logging each change with AddPricingHistory. Each rule block tests the
' window's product type, series or question answers. It then gets a base amount, either a constant
' or the unit width looked up in a named price-book table through DataAccess.LookupPricingDim.
' Finally it assigns, adds to, multiplies or divides a named modifier.
' GeneratePriceMods_PB7_R62957 routes by series to one of two glass rule sets.
' GeneratePriceMods_PB7_R88397 builds the LowE-Plus modifiers in a fixed order, where later steps
' scale the value that earlier steps stored.
Imports System
Imports System.Math
Imports WeltaRia.Data
Imports DD = WeltaRia.ProductTypes
Imports debug = System.Diagnostics.Debug
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Sets the stock LowE-Plus modifier from a width lookup whose table depends on the slider
    ''' product type, zeroes the non-stock modifier, then scales the stock value. The steps must run
    ''' in this order because the height surcharge and the final division read back the stock value
    ''' stored by the earlier blocks. Example: a lookup returning 100 on a tall frame becomes 120
    ''' after the multiply, then 120 / 2.45 ≈ 48.98; on a shorter frame it ends as 100 / 2.45 ≈
    ''' 40.82.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()>
Private Sub GeneratePriceMods_PB7_R88397(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7,ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7,ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7,ByVal winPMC As NonCS_Pricing.PriceModContainer,ByVal iUnit As Integer)

    ' iPType holds one value, so at most one of the Slider, SliderChop and SliderSC lookups below
    ' runs. For any other product type the stock modifier keeps the value it had on entry when the
    ' scaling steps reach it.
    If (winProps.iPType = ProductTypes.Slider ) Then
        Dim tempPM As Single = 0.0
        Dim tempPM2 As Single = 0.0
        ' The inner test repeats the outer one, so the body runs exactly when the outer condition
        ' holds; every block in this file follows the same pattern.
        If (winProps.iPType = ProductTypes.Slider ) Then
        ' The unit width is the input to the dimension lookup, and the returned amount then
        ' replaces it in tempPM.
        tempPM = winPMC.ContainingUnit.Width
        Dim lpr_ As PricingReturnCodes
        tempPM = DataAccess.LookupPricingDim("Slider Wide Sash Glass Triple LowEplus", "0", tempPM, 0.0F, lpr_, m_iPriceBookID)
        tempPM2 = tempPM
        ' This is a plain assignment, so any earlier stock value is overwritten. tempPM2 equals
        ' the stored value, and the history records it as the operand of this '=' step.
        winPMC.SetPriceModValue("LowE-Plus Glass - Stock", tempPM)
        ' The history entry carries the modifier name, the new value, the unit number converted to
        ' Single, the operator symbol, a rule number and the operand.
        AddPricingHistory("LowE-Plus Glass - Stock", tempPM , CType(iUnit, Single), -1.0, SubUnitTypes.NotSpecified, -1.0, "=", 88396, tempPM2, False)
        End If
    End If
    If (winProps.iPType = ProductTypes.SliderChop ) Then
        Dim tempPM As Single = 0.0
        Dim tempPM2 As Single = 0.0
        If (winProps.iPType = ProductTypes.SliderChop ) Then
        tempPM = winPMC.ContainingUnit.Width
        Dim lpr_ As PricingReturnCodes
        tempPM = DataAccess.LookupPricingDim("Slider Wide Sash Glass Triple Loweplus Quad", "0", tempPM, 0.0F, lpr_, m_iPriceBookID)
        tempPM2 = tempPM
        winPMC.SetPriceModValue("LowE-Plus Glass - Stock", tempPM)
        AddPricingHistory("LowE-Plus Glass - Stock", tempPM , CType(iUnit, Single), -1.0, SubUnitTypes.NotSpecified, -1.0, "=", 88403, tempPM2, False)
        End If
    End If
    ' When the operating-panel question is visible, the two SliderSC blocks are complementary: a
    ' center panel operating left or right uses this table, and any other answer uses the next
    ' one. When the question is hidden, neither block runs and no SliderSC lookup is made.
    If (winProps.iPType = ProductTypes.SliderSC AndAlso (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") AndAlso (IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView))) OrElse (winProps.iPType = ProductTypes.SliderSC AndAlso (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") AndAlso (IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView))) Then
        Dim tempPM As Single = 0.0
        Dim tempPM2 As Single = 0.0
        If (winProps.iPType = ProductTypes.SliderSC AndAlso (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") AndAlso (IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView))) OrElse (winProps.iPType = ProductTypes.SliderSC AndAlso (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") AndAlso (IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView))) Then
        tempPM = winPMC.ContainingUnit.Width
        Dim lpr_ As PricingReturnCodes
        tempPM = DataAccess.LookupPricingDim("Slider Wide Sash Glass Triple LowEplus OXO", "0", tempPM, 0.0F, lpr_, m_iPriceBookID)
        tempPM2 = tempPM
        winPMC.SetPriceModValue("LowE-Plus Glass - Stock", tempPM)
        AddPricingHistory("LowE-Plus Glass - Stock", tempPM , CType(iUnit, Single), -1.0, SubUnitTypes.NotSpecified, -1.0, "=", 88404, tempPM2, False)
        End If
    End If
    If (winProps.iPType = ProductTypes.SliderSC AndAlso (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left") AndAlso (IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView))) AndAlso (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right") AndAlso (IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) Then
        Dim tempPM As Single = 0.0
        Dim tempPM2 As Single = 0.0
        If (winProps.iPType = ProductTypes.SliderSC AndAlso (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left") AndAlso (IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView))) AndAlso (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right") AndAlso (IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) Then
        tempPM = winPMC.ContainingUnit.Width
        Dim lpr_ As PricingReturnCodes
        tempPM = DataAccess.LookupPricingDim("Slider Wide Sash Glass Tiple LowePLus XOOnOOX", "0", tempPM, 0.0F, lpr_, m_iPriceBookID)
        tempPM2 = tempPM
        winPMC.SetPriceModValue("LowE-Plus Glass - Stock", tempPM)
        AddPricingHistory("LowE-Plus Glass - Stock", tempPM , CType(iUnit, Single), -1.0, SubUnitTypes.NotSpecified, -1.0, "=", 88405, tempPM2, False)
        End If
    End If
    ' Runs on every call, resetting the non-stock LowE-Plus modifier to zero and logging that as
    ' an '=' step.
    If (True) Then
        Dim tempPM As Single = 0.0
        Dim tempPM2 As Single = 0.0
        If (True) Then
        tempPM = 0.0
        tempPM2 = tempPM
        winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", tempPM)
        AddPricingHistory("LowE-Plus Glass - Non-Stock", tempPM , CType(iUnit, Single), -1.0, SubUnitTypes.NotSpecified, -1.0, "=", 88402, tempPM2, False)
        End If
    End If
    ' Height surcharge: series 21 to 24 use a threshold of 81.5 and every other series uses
    ' 81.1875. In every case the frame-height field must be visible. For example, a height of
    ' 81.25 triggers it for series 5 but not for series 23.
    If (Not (winProps.iSeriesID = 24) AndAlso winProps.iSeriesID <> 23 AndAlso winProps.iSeriesID <> 21 AndAlso winProps.iSeriesID <> 22 AndAlso winProps.DV24_FrameHeightValue > 81.1875 AndAlso (IsVisible(winProps.D24_FrameHeightFree))) OrElse (winProps.iSeriesID = 23 AndAlso winProps.DV24_FrameHeightValue > 81.5 AndAlso (IsVisible(winProps.D24_FrameHeightFree))) OrElse (winProps.iSeriesID = 21 AndAlso winProps.DV24_FrameHeightValue > 81.5 AndAlso (IsVisible(winProps.D24_FrameHeightFree))) OrElse (winProps.iSeriesID = 22 AndAlso winProps.DV24_FrameHeightValue > 81.5 AndAlso (IsVisible(winProps.D24_FrameHeightFree))) OrElse (winProps.iSeriesID = 24 AndAlso winProps.DV24_FrameHeightValue > 81.5 AndAlso (IsVisible(winProps.D24_FrameHeightFree))) Then
        Dim tempPM As Single = 0.0
        Dim tempPM2 As Single = 0.0
        If (Not (winProps.iSeriesID = 24) AndAlso winProps.iSeriesID <> 23 AndAlso winProps.iSeriesID <> 21 AndAlso winProps.iSeriesID <> 22 AndAlso winProps.DV24_FrameHeightValue > 81.1875 AndAlso (IsVisible(winProps.D24_FrameHeightFree))) OrElse (winProps.iSeriesID = 23 AndAlso winProps.DV24_FrameHeightValue > 81.5 AndAlso (IsVisible(winProps.D24_FrameHeightFree))) OrElse (winProps.iSeriesID = 21 AndAlso winProps.DV24_FrameHeightValue > 81.5 AndAlso (IsVisible(winProps.D24_FrameHeightFree))) OrElse (winProps.iSeriesID = 22 AndAlso winProps.DV24_FrameHeightValue > 81.5 AndAlso (IsVisible(winProps.D24_FrameHeightFree))) OrElse (winProps.iSeriesID = 24 AndAlso winProps.DV24_FrameHeightValue > 81.5 AndAlso (IsVisible(winProps.D24_FrameHeightFree))) Then
        ' tempPM2 keeps the factor 1.2, so the history entry tagged 'x' shows the multiplier while
        ' tempPM carries the product.
        tempPM = 0.0 + 1.2
        tempPM2 = tempPM
        tempPM = tempPM * winPMC.GetPriceModValue("LowE-Plus Glass - Stock")
        ' Rounding with RoundingDirections.Up to one decimal happens after the multiply and before
        ' the division below, so the final stored value is not itself rounded.
        tempPM = Round(tempPM, 1, RoundingDirections.Up)
        winPMC.SetPriceModValue("LowE-Plus Glass - Stock", tempPM)
        AddPricingHistory("LowE-Plus Glass - Stock", tempPM , CType(iUnit, Single), -1.0, SubUnitTypes.NotSpecified, -1.0, "x", 88406, tempPM2, False)
        End If
    End If
    ' Divides the stock modifier by 2.45 on every call, including when no lookup above ran; a
    ' stored 0 stays 0. The divisor is a nonzero constant, and the history logs it as the '/'
    ' operand.
    If (True) Then
        Dim tempPM As Single = 0.0
        Dim tempPM2 As Single = 0.0
        If (True) Then
        tempPM = 0.0 + 2.45
        tempPM2 = tempPM
        tempPM = winPMC.GetPriceModValue("LowE-Plus Glass - Stock") / tempPM
        winPMC.SetPriceModValue("LowE-Plus Glass - Stock", tempPM)
        AddPricingHistory("LowE-Plus Glass - Stock", tempPM , CType(iUnit, Single), -1.0, SubUnitTypes.NotSpecified, -1.0, "/", 88407, tempPM2, False)
        End If
    End If
End Sub

    ''' <summary>
    ''' Routes to one glass rule set by series. Series 2, 19 and 6 go to
    ''' GeneratePriceMods_PB7_R63123, series 5 and 4 go to GeneratePriceMods_PB7_R63124, and any
    ''' other series leaves winPMC untouched. The two series lists do not overlap, so at most one
    ''' rule set runs per call.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()>
Private Sub GeneratePriceMods_PB7_R62957(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7,ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7,ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7,ByVal winPMC As NonCS_Pricing.PriceModContainer,ByVal iUnit As Integer)

    If (winProps.iSeriesID = 2) OrElse (winProps.iSeriesID = 19) OrElse (winProps.iSeriesID = 6) Then
        GeneratePriceMods_PB7_R63123(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
    If (winProps.iSeriesID = 5) OrElse (winProps.iSeriesID = 4) Then
        GeneratePriceMods_PB7_R63124(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
End Sub

    ''' <summary>
    ''' Glass rules for series 2, 19 and 6 when reached through GeneratePriceMods_PB7_R62957. Each
    ''' lookup uses the unit width against a panel table selected by m_iPriceBookID.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()>
Private Sub GeneratePriceMods_PB7_R63123(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7,ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7,ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7,ByVal winPMC As NonCS_Pricing.PriceModContainer,ByVal iUnit As Integer)

    ' Low E Argon Glass is zeroed first, and no later block here sets it, so these series end with
    ' that modifier at zero. GeneratePriceMods_PB7_R63124 instead prices it by lookup.
    If (True) Then
        Dim tempPM As Single = 0.0
        Dim tempPM2 As Single = 0.0
        If (True) Then
        tempPM = 0.0
        tempPM2 = tempPM
        winPMC.SetPriceModValue("Low E Argon Glass", tempPM)
        AddPricingHistory("Low E Argon Glass", tempPM , CType(iUnit, Single), -1.0, SubUnitTypes.NotSpecified, -1.0, "=", 63774, tempPM2, False)
        End If
    End If
    ' The glazing method holds a single answer, so at most one of the triple and laminated blocks
    ' runs. Both require the glazing and glass-type questions to be visible and the glass type to
    ' be Low-E/Argon.
    If (winProps.QV4_Glass_GlazingMethodAnswer = "Triple - Sealed Unit") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) AndAlso (winProps.QV36_Glass_GlassTypeAnswer = "Low-E/Argon") AndAlso (IsVisible(winProps.Q36_Glass_GlassType)) Then
        Dim tempPM As Single = 0.0
        Dim tempPM2 As Single = 0.0
        If (winProps.QV4_Glass_GlazingMethodAnswer = "Triple - Sealed Unit") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) AndAlso (winProps.QV36_Glass_GlassTypeAnswer = "Low-E/Argon") AndAlso (IsVisible(winProps.Q36_Glass_GlassType)) Then
        tempPM = winPMC.ContainingUnit.Width
        Dim lpr_ As PricingReturnCodes
        tempPM = DataAccess.LookupPricingDim("Panel SL Wide Sash Glass Triple", "0", tempPM, 0.0F, lpr_, m_iPriceBookID)
        tempPM2 = tempPM
        ' Adds to the existing Triple Thermo value rather than replacing it, logged as '+'. The
        ' history operand tempPM2 is only the looked-up amount, and if the modifier held 0 the
        ' result equals the lookup.
        tempPM = tempPM + winPMC.GetPriceModValue("Triple Thermo")
        winPMC.SetPriceModValue("Triple Thermo", tempPM)
        AddPricingHistory("Triple Thermo", tempPM , CType(iUnit, Single), -1.0, SubUnitTypes.NotSpecified, -1.0, "+", 63775, tempPM2, False)
        End If
    End If
    If (winProps.QV4_Glass_GlazingMethodAnswer = "Laminated - Sealed Unit") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) AndAlso (winProps.QV36_Glass_GlassTypeAnswer = "Low-E/Argon") AndAlso (IsVisible(winProps.Q36_Glass_GlassType)) Then
        Dim tempPM As Single = 0.0
        Dim tempPM2 As Single = 0.0
        If (winProps.QV4_Glass_GlazingMethodAnswer = "Laminated - Sealed Unit") AndAlso (IsVisible(winProps.Q4_Glass_GlazingMethod)) AndAlso (winProps.QV36_Glass_GlassTypeAnswer = "Low-E/Argon") AndAlso (IsVisible(winProps.Q36_Glass_GlassType)) Then
        tempPM = winPMC.ContainingUnit.Width
        Dim lpr_ As PricingReturnCodes
        tempPM = DataAccess.LookupPricingDim("Panel SL Wide Sash Glass Laminated", "0", tempPM, 0.0F, lpr_, m_iPriceBookID)
        tempPM2 = tempPM
        ' Same accumulation as the triple case: the lookup is added to the current Laminated Glass
        ' value instead of overwriting it.
        tempPM = tempPM + winPMC.GetPriceModValue("Laminated Glass")
        winPMC.SetPriceModValue("Laminated Glass", tempPM)
        AddPricingHistory("Laminated Glass", tempPM , CType(iUnit, Single), -1.0, SubUnitTypes.NotSpecified, -1.0, "+", 63776, tempPM2, False)
        End If
    End If
    ' Internal blinds are priced only for series 19, even though series 2 and 6 also reach this
    ' method.
    If (winProps.iSeriesID = 19) AndAlso (winProps.QV36_Glass_GlassTypeAnswer = "Internal Blinds (Raise/Lower, TIlt)") AndAlso (IsVisible(winProps.Q36_Glass_GlassType)) Then
        Dim tempPM As Single = 0.0
        Dim tempPM2 As Single = 0.0
        If (winProps.iSeriesID = 19) AndAlso (winProps.QV36_Glass_GlassTypeAnswer = "Internal Blinds (Raise/Lower, TIlt)") AndAlso (IsVisible(winProps.Q36_Glass_GlassType)) Then
        tempPM = winPMC.ContainingUnit.Width
        Dim lpr_ As PricingReturnCodes
        tempPM = DataAccess.LookupPricingDim("Panel SL Wide Sash Glass Blinds", "0", tempPM, 0.0F, lpr_, m_iPriceBookID)
        tempPM2 = tempPM
        winPMC.SetPriceModValue("Internal Blinds", tempPM)
        AddPricingHistory("Internal Blinds", tempPM , CType(iUnit, Single), -1.0, SubUnitTypes.NotSpecified, -1.0, "=", 63777, tempPM2, False)
        End If
    End If
    ' The bronze and grey rules test the glass-type answer without checking visibility. Both read
    ' the same lookup table but store into separate modifiers, and only one answer can match, so
    ' at most one of them sets a value.
    If (winProps.QV36_Glass_GlassTypeAnswer = "Bronze, Low-E/Argon") Then
        Dim tempPM As Single = 0.0
        Dim tempPM2 As Single = 0.0
        If (winProps.QV36_Glass_GlassTypeAnswer = "Bronze, Low-E/Argon") Then
        tempPM = winPMC.ContainingUnit.Width
        Dim lpr_ As PricingReturnCodes
        tempPM = DataAccess.LookupPricingDim("Panel SL Wide Sash Glass Bronze or Grey", "0", tempPM, 0.0F, lpr_, m_iPriceBookID)
        tempPM2 = tempPM
        winPMC.SetPriceModValue("Bronze Glass", tempPM)
        AddPricingHistory("Bronze Glass", tempPM , CType(iUnit, Single), -1.0, SubUnitTypes.NotSpecified, -1.0, "=", 63778, tempPM2, False)
        End If
    End If
    If (winProps.QV36_Glass_GlassTypeAnswer = "Grey, Low-E/Argon") Then
        Dim tempPM As Single = 0.0
        Dim tempPM2 As Single = 0.0
        If (winProps.QV36_Glass_GlassTypeAnswer = "Grey, Low-E/Argon") Then
        tempPM = winPMC.ContainingUnit.Width
        Dim lpr_ As PricingReturnCodes
        tempPM = DataAccess.LookupPricingDim("Panel SL Wide Sash Glass Bronze or Grey", "0", tempPM, 0.0F, lpr_, m_iPriceBookID)
        tempPM2 = tempPM
        winPMC.SetPriceModValue("Grey Glass", tempPM)
        AddPricingHistory("Grey Glass", tempPM , CType(iUnit, Single), -1.0, SubUnitTypes.NotSpecified, -1.0, "=", 63779, tempPM2, False)
        End If
    End If
End Sub

    ''' <summary>
    ''' Glass rules for series 5 and 4. Each block assigns a modifier from a width lookup in a
    ''' slider table using '=', so repeated calls overwrite rather than accumulate.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()>
Private Sub GeneratePriceMods_PB7_R63124(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7,ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7,ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7,ByVal winPMC As NonCS_Pricing.PriceModContainer,ByVal iUnit As Integer)

    ' Only this rule requires the glass-type question to be visible. When it does not match, Low E
    ' Argon Glass is left unchanged here, unlike the reset to zero in
    ' GeneratePriceMods_PB7_R63123.
    If (winProps.QV36_Glass_GlassTypeAnswer = "Low-E/Argon") AndAlso (IsVisible(winProps.Q36_Glass_GlassType)) Then
        Dim tempPM As Single = 0.0
        Dim tempPM2 As Single = 0.0
        If (winProps.QV36_Glass_GlassTypeAnswer = "Low-E/Argon") AndAlso (IsVisible(winProps.Q36_Glass_GlassType)) Then
        tempPM = winPMC.ContainingUnit.Width
        Dim lpr_ As PricingReturnCodes
        tempPM = DataAccess.LookupPricingDim("Slider Ren S2 Glass Option Low E", "0", tempPM, 0.0F, lpr_, m_iPriceBookID)
        tempPM2 = tempPM
        winPMC.SetPriceModValue("Low E Argon Glass", tempPM)
        AddPricingHistory("Low E Argon Glass", tempPM , CType(iUnit, Single), -1.0, SubUnitTypes.NotSpecified, -1.0, "=", 63780, tempPM2, False)
        End If
    End If
    ' Bronze and grey share one lookup table and skip the visibility check; they differ only in
    ' which modifier they set and in the rule number logged.
    If (winProps.QV36_Glass_GlassTypeAnswer = "Bronze, Low-E/Argon") Then
        Dim tempPM As Single = 0.0
        Dim tempPM2 As Single = 0.0
        If (winProps.QV36_Glass_GlassTypeAnswer = "Bronze, Low-E/Argon") Then
        tempPM = winPMC.ContainingUnit.Width
        Dim lpr_ As PricingReturnCodes
        tempPM = DataAccess.LookupPricingDim("Slider Ren S2 Glass Bronze Grey dbl", "0", tempPM, 0.0F, lpr_, m_iPriceBookID)
        tempPM2 = tempPM
        winPMC.SetPriceModValue("Bronze Glass", tempPM)
        AddPricingHistory("Bronze Glass", tempPM , CType(iUnit, Single), -1.0, SubUnitTypes.NotSpecified, -1.0, "=", 63781, tempPM2, False)
        End If
    End If
    If (winProps.QV36_Glass_GlassTypeAnswer = "Grey, Low-E/Argon") Then
        Dim tempPM As Single = 0.0
        Dim tempPM2 As Single = 0.0
        If (winProps.QV36_Glass_GlassTypeAnswer = "Grey, Low-E/Argon") Then
        tempPM = winPMC.ContainingUnit.Width
        Dim lpr_ As PricingReturnCodes
        tempPM = DataAccess.LookupPricingDim("Slider Ren S2 Glass Bronze Grey dbl", "0", tempPM, 0.0F, lpr_, m_iPriceBookID)
        tempPM2 = tempPM
        winPMC.SetPriceModValue("Grey Glass", tempPM)
        AddPricingHistory("Grey Glass", tempPM , CType(iUnit, Single), -1.0, SubUnitTypes.NotSpecified, -1.0, "=", 63782, tempPM2, False)
        End If
    End If
End Sub

End Class
