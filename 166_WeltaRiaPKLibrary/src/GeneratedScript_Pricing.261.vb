Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Generated Code - DO NOT EDIT"
#Region "Pricing Models"

    <JitInPKCaching()> _
Private Sub GeneratePriceMods_PB9_R77067(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)  'PB9 SLIDER (Rule ID: 77067)
	If (winProps.iPType = ProductTypes.PTT1) Then 
		GeneratePriceMods_PB9_R77487(wsProps, winProps, gaProps, winPMC, iUnit)
	End If
	If (winProps.iPType = ProductTypes.PTT2) Then 
		GeneratePriceMods_PB9_R77488(wsProps, winProps, gaProps, winPMC, iUnit)
	End If
	If (winProps.iPType = ProductTypes.PTT3) Then 
		GeneratePriceMods_PB9_R77489(wsProps, winProps, gaProps, winPMC, iUnit)
	End If
	If winProps.iSeriesID = 1 AndAlso winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior" AndAlso _
		IsVisible(winProps.Q4_Glass_GlazingMethod) Then 
		Dim myAmt = 0.0!
		Dim UnroundedAmt As Single
		myAmt += 0.95!
		UnroundedAmt = myAmt
		myAmt *= winPMC.GetPriceModValue("Base Price")
		winPMC.SetPriceModValue("Base Price", myAmt)
		AddPricingHistory("Base Price", myAmt, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 78519, UnroundedAmt)
	End If
End Sub

<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB9_R77487(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)  'PB9 SLIDER 2-0-0 PRICING (FW BASED) (Rule ID: 77487)
	If True Then 
		Dim myAmt = winPMC.ContainingUnit.Width
		myAmt = DataAccess.LookupPricingDim("2023 2P2 Double Doors Base Price TS", "0", myAmt, 0, Nothing, m_iPriceBookID)
		Dim UnroundedAmt = myAmt
		winPMC.SetPriceModValue("Base Price", myAmt)
		AddPricingHistory("Base Price", myAmt, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78523, UnroundedAmt)
	End If
End Sub

<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB9_R77488(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)  'PB9 SLIDER 3-0-0 PRICING (FW BASED) (Rule ID: 77488)
	If True Then 
		Dim myAmt = winPMC.ContainingUnit.Width
		myAmt = DataAccess.LookupPricingDim("2023 2P2 Triple  Doors Base Price TS", "0", myAmt, 0, Nothing, m_iPriceBookID)
		Dim UnroundedAmt = myAmt
		winPMC.SetPriceModValue("Base Price", myAmt)
		AddPricingHistory("Base Price", myAmt, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78526, UnroundedAmt)
	End If
End Sub

<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB9_R77489(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)  'PB9 SLIDER 4-0-0 PRICING (FW BASED) (Rule ID: 77489)
	If winProps.DV9_FrameWidthValue > 0.0! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
		If winProps.DV9_FrameWidthValue <= 116.4375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then 
			Dim myAmt = 0.0!
			Dim UnroundedAmt As Single
			myAmt += 8720
			UnroundedAmt = myAmt
			winPMC.SetPriceModValue("Base Price", myAmt)
			AddPricingHistory("Base Price", myAmt, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78529, UnroundedAmt)
		End If
		If winProps.DV9_FrameWidthValue > 116.4375! AndAlso winProps.DV9_FrameWidthValue <= 138.4375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then 
			Dim myAmt = 0.0!
			Dim UnroundedAmt As Single
			myAmt += 9263
			UnroundedAmt = myAmt
			winPMC.SetPriceModValue("Base Price", myAmt)
			AddPricingHistory("Base Price", myAmt, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78530, UnroundedAmt)
		End If
	End If
End Sub

<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB9_R77068(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)  'PB9 SLIDER THD (Rule ID: 77068)
	If (winProps.iPType = ProductTypes.PTT1) Then 
		GeneratePriceMods_PB9_R77143(wsProps, winProps, gaProps, winPMC, iUnit)
	End If
	If (winProps.iPType = ProductTypes.PTT2) Then 
		GeneratePriceMods_PB9_R77144(wsProps, winProps, gaProps, winPMC, iUnit)
	End If
	If (winProps.iPType = ProductTypes.PTT3) Then 
		GeneratePriceMods_PB9_R77145(wsProps, winProps, gaProps, winPMC, iUnit)
	End If
End Sub

<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB9_R77143(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)  'PB9 SLIDER 2-0-0 PRICING (FW BASED) (Rule ID: 77143)
	If True Then 
		Dim myAmt = winPMC.ContainingUnit.Width
		myAmt = DataAccess.LookupPricingDim("2023 2P2 Double Doors Base Price TT", "0", myAmt, 0, Nothing, m_iPriceBookID)
		Dim UnroundedAmt = myAmt
		winPMC.SetPriceModValue("Base Price", myAmt)
		AddPricingHistory("Base Price", myAmt, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78531, UnroundedAmt)
	End If
End Sub

<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB9_R77144(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)  'PB9 SLIDER 3-0-0 PRICING (FW BASED) (Rule ID: 77144)
	If True Then 
		Dim myAmt = winPMC.ContainingUnit.Width
		myAmt = DataAccess.LookupPricingDim("2023 2P2 Triple  Doors Base Price TT", "0", myAmt, 0, Nothing, m_iPriceBookID)
		Dim UnroundedAmt = myAmt
		winPMC.SetPriceModValue("Base Price", myAmt)
		AddPricingHistory("Base Price", myAmt, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78520, UnroundedAmt)
	End If
End Sub

<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB9_R77145(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)  'PB9 SLIDER 4-0-0 PRICING (FW BASED) (Rule ID: 77145)
	If winProps.DV9_FrameWidthValue > 0.0! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
		If winProps.DV9_FrameWidthValue <= 116.4375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then 
			Dim myAmt = 0.0!
			Dim UnroundedAmt As Single
			myAmt += 9915
			UnroundedAmt = myAmt
			winPMC.SetPriceModValue("Base Price", myAmt)
			AddPricingHistory("Base Price", myAmt, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78534, UnroundedAmt)
		End If
		If winProps.DV9_FrameWidthValue > 116.4375! AndAlso winProps.DV9_FrameWidthValue <= 138.4375! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then 
			Dim myAmt = 0.0!
			Dim UnroundedAmt As Single
			myAmt += 10535
			UnroundedAmt = myAmt
			winPMC.SetPriceModValue("Base Price", myAmt)
			AddPricingHistory("Base Price", myAmt, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78535, UnroundedAmt)
		End If
	End If
End Sub

<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB9_R77855(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)  'PB9 SLIDER Low E Argon option (Rule ID: 77855)
	If Not String.IsNullOrEmpty(winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer) AndAlso _
		winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer.IndexOf("Low-E", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso _
		IsVisible(winProps.Q7_Glass_ExteriorPanelGlassType) AndAlso _
		winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer <> "V-Groove, Low-E/Argon" AndAlso _
		IsVisible(winProps.Q7_Glass_ExteriorPanelGlassType) Then 
		Dim myAmt = winPMC.ContainingUnit.Width
		myAmt = DataAccess.LookupPricingDim("Slider 2plus2 Glass Option LowE Argon", "0", myAmt, 0, Nothing, m_iPriceBookID)
		Dim UnroundedAmt = myAmt
		winPMC.SetPriceModValue("Low E Argon Glass", myAmt)
		AddPricingHistory("Low E Argon Glass", myAmt, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 79042, UnroundedAmt)
	End If
	If Not String.IsNullOrEmpty(winProps.QV8_Glass_InteriorPanelGlassTypeAnswer) AndAlso _
		winProps.QV8_Glass_InteriorPanelGlassTypeAnswer.IndexOf("Low-E", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso _
		IsVisible(winProps.Q8_Glass_InteriorPanelGlassType) AndAlso _
		winProps.QV8_Glass_InteriorPanelGlassTypeAnswer <> "V-Groove, Low-E/Argon" AndAlso _
		IsVisible(winProps.Q8_Glass_InteriorPanelGlassType) Then 
		Dim myAmt = winPMC.ContainingUnit.Width
		myAmt = DataAccess.LookupPricingDim("Slider 2plus2 Glass Option LowE Argon", "0", myAmt, 0, Nothing, m_iPriceBookID)
		Dim UnroundedAmt = myAmt
		myAmt += winPMC.GetPriceModValue("Low E Argon Glass")
		winPMC.SetPriceModValue("Low E Argon Glass", myAmt)
		AddPricingHistory("Low E Argon Glass", myAmt, iUnit, -1, SubUnitTypes.NotSpecified, -1, "+", 79043, UnroundedAmt)
	End If
End Sub

<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB9_R77856(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)  'PB9 SLIDER Low E Argon option Quad (Rule ID: 77856)
	If Not String.IsNullOrEmpty(winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer) AndAlso _
		winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer.IndexOf("Low-E", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso _
		IsVisible(winProps.Q7_Glass_ExteriorPanelGlassType) AndAlso _
		winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer <> "V-Groove, Low-E/Argon" AndAlso _
		IsVisible(winProps.Q7_Glass_ExteriorPanelGlassType) Then 
		Dim myAmt = winPMC.ContainingUnit.Width
		myAmt = DataAccess.LookupPricingDim("Slider 2plus2 Glass Option LowE Argon Quad", "0", myAmt, 0, Nothing, m_iPriceBookID)
		Dim UnroundedAmt = myAmt
		winPMC.SetPriceModValue("Low E Argon Glass", myAmt)
		AddPricingHistory("Low E Argon Glass", myAmt, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 79040, UnroundedAmt)
	End If
	If Not String.IsNullOrEmpty(winProps.QV8_Glass_InteriorPanelGlassTypeAnswer) AndAlso _
		winProps.QV8_Glass_InteriorPanelGlassTypeAnswer.IndexOf("Low-E", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso _
		IsVisible(winProps.Q8_Glass_InteriorPanelGlassType) AndAlso _
		winProps.QV8_Glass_InteriorPanelGlassTypeAnswer <> "V-Groove, Low-E/Argon" AndAlso _
		IsVisible(winProps.Q8_Glass_InteriorPanelGlassType) Then 
		Dim myAmt = winPMC.ContainingUnit.Width
		myAmt = DataAccess.LookupPricingDim("Slider 2plus2 Glass Option LowE Argon Quad", "0", myAmt, 0, Nothing, m_iPriceBookID)
		Dim UnroundedAmt = myAmt
		myAmt += winPMC.GetPriceModValue("Low E Argon Glass")
		winPMC.SetPriceModValue("Low E Argon Glass", myAmt)
		AddPricingHistory("Low E Argon Glass", myAmt, iUnit, -1, SubUnitTypes.NotSpecified, -1, "+", 79041, UnroundedAmt)
	End If
End Sub

<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB9_R77857(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)  'PB9 SLIDER color glass option (Rule ID: 77857)
	If Not String.IsNullOrEmpty(winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer) AndAlso _
		winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer.IndexOf("Bronze", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso _
		IsVisible(winProps.Q7_Glass_ExteriorPanelGlassType) Then 
		Dim myAmt = winPMC.ContainingUnit.Width
		myAmt = DataAccess.LookupPricingDim("Slider 2plus2 Glass Option Bronze or grey", "0", myAmt, 0, Nothing, m_iPriceBookID)
		Dim UnroundedAmt = myAmt
		winPMC.SetPriceModValue("Bronze Glass", myAmt)
		AddPricingHistory("Bronze Glass", myAmt, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 79048, UnroundedAmt)
	End If
	If Not String.IsNullOrEmpty(winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer) AndAlso _
		winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer.IndexOf("Grey", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso _
		IsVisible(winProps.Q7_Glass_ExteriorPanelGlassType) Then 
		Dim myAmt = winPMC.ContainingUnit.Width
		myAmt = DataAccess.LookupPricingDim("Slider 2plus2 Glass Option Bronze or grey", "0", myAmt, 0, Nothing, m_iPriceBookID)
		Dim UnroundedAmt = myAmt
		winPMC.SetPriceModValue("Grey Glass", myAmt)
		AddPricingHistory("Grey Glass", myAmt, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 79049, UnroundedAmt)
	End If
	If Not String.IsNullOrEmpty(winProps.QV8_Glass_InteriorPanelGlassTypeAnswer) AndAlso _
		winProps.QV8_Glass_InteriorPanelGlassTypeAnswer.IndexOf("Bronze", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso _
		IsVisible(winProps.Q8_Glass_InteriorPanelGlassType) Then 
		Dim myAmt = winPMC.ContainingUnit.Width
		myAmt = DataAccess.LookupPricingDim("Slider 2plus2 Glass Option Bronze or grey", "0", myAmt, 0, Nothing, m_iPriceBookID)
		Dim UnroundedAmt = myAmt
		myAmt += winPMC.GetPriceModValue("Bronze Glass")
		winPMC.SetPriceModValue("Bronze Glass", myAmt)
		AddPricingHistory("Bronze Glass", myAmt, iUnit, -1, SubUnitTypes.NotSpecified, -1, "+", 79050, UnroundedAmt)
	End If
	If Not String.IsNullOrEmpty(winProps.QV8_Glass_InteriorPanelGlassTypeAnswer) AndAlso _
		winProps.QV8_Glass_InteriorPanelGlassTypeAnswer.IndexOf("Grey", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso _
		IsVisible(winProps.Q8_Glass_InteriorPanelGlassType) Then 
		Dim myAmt = winPMC.ContainingUnit.Width
		myAmt = DataAccess.LookupPricingDim("Slider 2plus2 Glass Option Bronze or grey", "0", myAmt, 0, Nothing, m_iPriceBookID)
		Dim UnroundedAmt = myAmt
		myAmt += winPMC.GetPriceModValue("Grey Glass")
		winPMC.SetPriceModValue("Grey Glass", myAmt)
		AddPricingHistory("Grey Glass", myAmt, iUnit, -1, SubUnitTypes.NotSpecified, -1, "+", 79051, UnroundedAmt)
	End If
End Sub

<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB9_R77858(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)  'PB9 SLIDER color glass option Quad (Rule ID: 77858)
	If Not String.IsNullOrEmpty(winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer) AndAlso _
		winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer.IndexOf("Bronze", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso _
		IsVisible(winProps.Q7_Glass_ExteriorPanelGlassType) Then 
		Dim myAmt = winPMC.ContainingUnit.Width
		myAmt = DataAccess.LookupPricingDim("Slider 2plus2 Glass Option Bronze or grey Quad", "0", myAmt, 0, Nothing, m_iPriceBookID)
		Dim UnroundedAmt = myAmt
		winPMC.SetPriceModValue("Bronze Glass", myAmt)
		AddPricingHistory("Bronze Glass", myAmt, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 79044, UnroundedAmt)
	End If
	If Not String.IsNullOrEmpty(winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer) AndAlso _
		winProps.QV7_Glass_ExteriorPanelGlassTypeAnswer.IndexOf("Grey", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso _
		IsVisible(winProps.Q7_Glass_ExteriorPanelGlassType) Then 
		Dim myAmt = winPMC.ContainingUnit.Width
		myAmt = DataAccess.LookupPricingDim("Slider 2plus2 Glass Option Bronze or grey Quad", "0", myAmt, 0, Nothing, m_iPriceBookID)
		Dim UnroundedAmt = myAmt
		winPMC.SetPriceModValue("Grey Glass", myAmt)
		AddPricingHistory("Grey Glass", myAmt, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 79045, UnroundedAmt)
	End If
	If Not String.IsNullOrEmpty(winProps.QV8_Glass_InteriorPanelGlassTypeAnswer) AndAlso _
		winProps.QV8_Glass_InteriorPanelGlassTypeAnswer.IndexOf("Bronze", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso _
		IsVisible(winProps.Q8_Glass_InteriorPanelGlassType) Then 
		Dim myAmt = winPMC.ContainingUnit.Width
		myAmt = DataAccess.LookupPricingDim("Slider 2plus2 Glass Option Bronze or grey Quad", "0", myAmt, 0, Nothing, m_iPriceBookID)
		Dim UnroundedAmt = myAmt
		myAmt += winPMC.GetPriceModValue("Bronze Glass")
		winPMC.SetPriceModValue("Bronze Glass", myAmt)
		AddPricingHistory("Bronze Glass", myAmt, iUnit, -1, SubUnitTypes.NotSpecified, -1, "+", 79046, UnroundedAmt)
	End If
	If Not String.IsNullOrEmpty(winProps.QV8_Glass_InteriorPanelGlassTypeAnswer) AndAlso _
		winProps.QV8_Glass_InteriorPanelGlassTypeAnswer.IndexOf("Grey", StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso _
		IsVisible(winProps.Q8_Glass_InteriorPanelGlassType) Then 
		Dim myAmt = winPMC.ContainingUnit.Width
		myAmt = DataAccess.LookupPricingDim("Slider 2plus2 Glass Option Bronze or grey Quad", "0", myAmt, 0, Nothing, m_iPriceBookID)
		Dim UnroundedAmt = myAmt
		myAmt += winPMC.GetPriceModValue("Grey Glass")
		winPMC.SetPriceModValue("Grey Glass", myAmt)
		AddPricingHistory("Grey Glass", myAmt, iUnit, -1, SubUnitTypes.NotSpecified, -1, "+", 79047, UnroundedAmt)
	End If
End Sub

<JitInPKCaching()> _
Private Sub GeneratePriceMods_PB9_R77072(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)  'PB9 SLIDER THD-HS (Rule ID: 77072)
	If (winProps.iPType = ProductTypes.PTT1) Then 
		GeneratePriceMods_PB9_R77149(wsProps, winProps, gaProps, winPMC, iUnit)
	End If
	If (winProps.iPType = ProductTypes.PTT2) Then 
		GeneratePriceMods_PB9_R77150(wsProps, winProps, gaProps, winPMC, iUnit)
	End If
	If (winProps.iPType = ProductTypes.PTT3) Then 
		GeneratePriceMods_PB9_R77151(wsProps, winProps, gaProps, winPMC, iUnit)
	End If
End Sub

#End Region

#End Region


End Class
