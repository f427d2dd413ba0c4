' Applies pricing rules for a window only when the client condition `IsClientIDO4877` holds. That
' condition is evaluated once and cached on `winProps`. The rules then branch on series ID,
' product type and visible frame width, and rescale the "Base Price" modifier in the shared
' `PriceModContainer` by 0.8 or 0.9. The "Paint - Meeting Sash" modifier is then set to zero. Each
' branch pairs its `SetPriceModValue` with an `AddPricingHistory` entry that records the rule
' number, the operator and the raw factor.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    <JitInPKCaching()> _
Private Sub GeneratePriceMods_PB7_R75551(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
 ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer) 'old gs rule 21144
'(  1): Evaluate formula CF_IsClientIDO4877 to set winProps.CF_IsClientIDO4877(Boolean)
    If (winProps.CFNotSet_IsClientIDO4877) Then
        winProps.CF_IsClientIDO4877 = CustomCondition("IsClientIDO4877", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
        winProps.CFNotSet_IsClientIDO4877 = False
    End If

    ' When the client condition is false, no modifier in this chain is touched.
    If (winProps.CF_IsClientIDO4877) Then
        GeneratePriceMods_PB7_R76244(wsProps, winProps, gaProps, winPMC, iUnit) 'old gs rule 21143
    End If
End Sub

<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB7_R76244(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
 ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer) 'old gs rule 21185
'(  1): Evaluate condition SUBGROUPISBRICKMOULD
    If ((winProps.iSeriesID = 19) OrElse (winProps.iSeriesID = 2)) Then
        GeneratePriceMods_PB7_R76246(wsProps, winProps, gaProps, winPMC, iUnit) 'old gs rule 21156
    End If

'(  2): Evaluate condition SUBGROUPISBRICKMOULD
    If (Not ((winProps.iSeriesID = 2) OrElse (winProps.iSeriesID = 19))) Then
        GeneratePriceMods_PB7_R76247(wsProps, winProps, gaProps, winPMC, iUnit) 'old gs rule 21157
    End If

'(  3): Evaluate No Condition
    If (True) Then
        Dim PriceMod76248 As Single
        Dim PriceMod = 0.0!
        PriceMod76248 = PriceMod
        winPMC.SetPriceModValue("Paint - Meeting Sash", PriceMod)
        ' The "=" operator tells the history entry that the value was assigned rather than
        ' multiplied.
        AddPricingHistory("Paint - Meeting Sash", PriceMod, iUnit, -1.0!, CType(-1, SubUnitTypes), -1.0!, "=", 76248, PriceMod76248, False)
    End If

End Sub

<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB7_R76246(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
 ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer) 'old gs rule 21156
'(  1): Evaluate condition AND
    If ((winProps.iPType = ProductTypes.ptPatioDoor) AndAlso (winProps.DV5_FrameWidthValue <= 83.375!) AndAlso (IsVisible(winProps.D5_FrameWidthFree))) AndAlso ((winProps.DV5_FrameWidthValue > 70.375!) AndAlso (IsVisible(winProps.D5_FrameWidthFree))) Then
        GeneratePriceMods_PB7_R76250(wsProps, winProps, gaProps, winPMC, iUnit) 'old gs rule 21614
    End If

'(  2): Evaluate condition AND
    If ((winProps.iPType = ProductTypes.ptPatioDoor) AndAlso (winProps.DV5_FrameWidthValue > 83.375!) AndAlso (IsVisible(winProps.D5_FrameWidthFree))) AndAlso ((winProps.DV5_FrameWidthValue <= 94.25!) AndAlso (IsVisible(winProps.D5_FrameWidthFree))) Then
        GeneratePriceMods_PB7_R76252(wsProps, winProps, gaProps, winPMC, iUnit) 'old gs rule 21619
    End If

'(  3): Evaluate condition SUBGROUPIS
    If ((winProps.iPType = ProductTypes.ptSwingDoor) OrElse CBool((winProps.iPType = ProductTypes.ptFrenchDoor))) Then
        Dim PriceMod76245 As Single
        Dim PriceMod = 0.0!
        ' `PriceMod` starts at 0 and gains the factor, so `PriceMod76245` keeps the bare factor
        ' 0.8 for the history entry before it is applied to the base price.
        PriceMod += 0.8! 'mult Price
        PriceMod76245 = PriceMod
        PriceMod = PriceMod * winPMC.GetPriceModValue("Base Price")
        ' Passed to `Round` with step 1.0 and the nearest direction; for example, a base price of
        ' 1000 becomes 800.
        PriceMod = Round(PriceMod, 1.0!, RoundingDirections.rdNearest)
        winPMC.SetPriceModValue("Base Price", PriceMod)
        AddPricingHistory("Base Price", PriceMod, iUnit, -1.0!, CType(-1, SubUnitTypes), -1.0!, "x", 76245, PriceMod76245, False)
    End If

End Sub

<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB7_R76250(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
 ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer) 'old gs rule 21614
'(  1): Evaluate No Condition
    If (True) Then
        Dim PriceMod76249 As Single
        Dim PriceMod = 0.0!
        PriceMod += 0.9! 'mult Price
        PriceMod76249 = PriceMod
        ' Unlike the swing and French door rules, this result is not rounded; for example, 1000.5
        ' times 0.9 stays 900.45.
        PriceMod = PriceMod * winPMC.GetPriceModValue("Base Price")
        winPMC.SetPriceModValue("Base Price", PriceMod)
        AddPricingHistory("Base Price", PriceMod, iUnit, -1.0!, CType(-1, SubUnitTypes), -1.0!, "x", 76249, PriceMod76249, False)
    End If

End Sub

<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB7_R76252(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
 ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer) 'old gs rule 21619
'(  1): Evaluate No Condition
    If (True) Then
        Dim PriceMod76251 As Single
        Dim PriceMod = 0.0!
        PriceMod += 0.9! 'mult Price
        PriceMod76251 = PriceMod
        ' Same unrounded 0.9 scaling as R76250, logged under rule 76251 for the wider patio range.
        PriceMod = PriceMod * winPMC.GetPriceModValue("Base Price")
        winPMC.SetPriceModValue("Base Price", PriceMod)
        AddPricingHistory("Base Price", PriceMod, iUnit, -1.0!, CType(-1, SubUnitTypes), -1.0!, "x", 76251, PriceMod76251, False)
    End If

End Sub

<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB7_R76247(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, _
 ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer) 'old gs rule 21157
'(  1): Evaluate condition SUBGROUPIS
    If ((winProps.iPType = ProductTypes.ptSwingDoor) OrElse CBool((winProps.iPType = ProductTypes.ptFrenchDoor))) Then
        Dim PriceMod76242 As Single
        Dim PriceMod = 0.0!
        PriceMod += 0.9! 'mult Price
        PriceMod76242 = PriceMod
        PriceMod = PriceMod * winPMC.GetPriceModValue("Base Price")
        PriceMod = Round(PriceMod, 1.0!, RoundingDirections.rdNearest)
        winPMC.SetPriceModValue("Base Price", PriceMod)
        AddPricingHistory("Base Price", PriceMod, iUnit, -1.0!, CType(-1, SubUnitTypes), -1.0!, "x", 76242, PriceMod76242, False)
    End If

End Sub

End Class
