Imports Infragistics.Win.UltraWinGrid
Imports System.Drawing
Imports System.Windows.Forms
Imports WeltaRia.Interface
Imports WeltaRia.Data
Imports WeltaRia
Imports WeltaRia.CS_PKLibrary
Imports WeltaRia.SpecialFees
Imports WeltaRia.Grilles
Imports System

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Price Modifications"

#Region "Generated Price Modifications" ' This was generated. Do not edit this section

    '**** Interior Set Only
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R90072(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        '(R90072)((85694,"Base Price","LUMA-Quad 2 1/4 SF Up to 80 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85695,"Base Price","LUMA-Quad 2 1/4 SF Up to 81 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85696,"Base Price","LUMA-Quad 2 1/4 SF Up to 81.1875 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85697,"Base Price","LUMA-Quad 2 1/4 SF Up to 82 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85698,"Base Price","LUMA-Quad 2 1/4 SF Up to 83 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85699,"Base Price","LUMA-Quad 2 1/4 SF Up to 84 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85700,"Base Price","LUMA-Quad 2 1/4 SF Up to 85 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85701,"Base Price","LUMA-Quad 2 1/4 SF Up to 86 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85702,"Base Price","LUMA-Quad 2 1/4 SF Up to 87 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85703,"Base Price","LUMA-Quad 2 1/4 SF Up to 88 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85704,"Base Price","LUMA-Quad 2 1/4 SF Up to 89 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85705,"Base Price","LUMA-Quad 2 1/4 SF Up to 90 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85706,"Base Price","LUMA-Quad 2 1/4 SF Up to 91 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85707,"Base Price","LUMA-Quad 2 1/4 SF Up to 92 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85708,"Base Price","LUMA-Quad 2 1/4 SF Up to 93 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85709,"Base Price","LUMA-Quad 2 1/4 SF Up to 94 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85710,"Base Price","LUMA-Quad 2 1/4 SF Up to 95 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85711,"Base Price","LUMA-Quad 2 1/4 SF Up to 96 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85731,"Base Price","LUMA-DH 4700 Up to 80 TT Full FrameÊΩÊΩ","A","S","","","81355","=","Yes","Yes","",""))((85736,"Base Price","LUMA-Quad 4600 Up to 80 TT Full FrameÊΩÊΩ","A","S","","","75258","=","Yes","Yes","",""))((85745,"Base Price","LUMA-Sliders 4300 Up to 80 TT Full FrameÊΩÊΩ","A","S","","","82920","=","Yes","Yes","",""))((85746,"Base Price","LUMA-DH 4700 Up to 81 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85747,"Base Price","LUMA-Quad 4600 Up to 81 TT Full FrameÊΩÊΩ","A","S","","","64030","=","Yes","Yes","",""))((85749,"Base Price","LUMA-Sliders 4300 Up to 81 TT Full FrameÊΩÊΩ","A","S","","","77290","=","Yes","Yes","",""))((85753,"Base Price","LUMA-DH 4700 Up to 81.1875 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85754,"Base Price","LUMA-Quad 4600 Up to 81.1875 TT Full FrameÊΩÊΩ","A","S","","","64030","=","Yes","Yes","",""))((85756,"Base Price","LUMA-Sliders 4300 Up to 81.1875 TT Full FrameÊΩÊΩ","A","S","","","77290","=","Yes","Yes","",""))((85759,"Base Price","LUMA-DH 4700 Up to 82 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85760,"Base Price","LUMA-Quad 4600 Up to 82 TT Full FrameÊΩÊΩ","A","S","","","64030","=","Yes","Yes","",""))((85762,"Base Price","LUMA-Sliders 4300 Up to 82 TT Full FrameÊΩÊΩ","A","S","","","77290","=","Yes","Yes","",""))((85765,"Base Price","LUMA-DH 4700 Up to 83 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85766,"Base Price","LUMA-Quad 4600 Up to 83 TT Full FrameÊΩÊΩ","A","S","","","64030","=","Yes","Yes","",""))((85768,"Base Price","LUMA-Sliders 4300 Up to 83 TT Full FrameÊΩÊΩ","A","S","","","77290","=","Yes","Yes","",""))((85771,"Base Price","LUMA-DH 4700 Up to 84 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85772,"Base Price","LUMA-Quad 4600 Up to 84 TT Full FrameÊΩÊΩ","A","S","","","64030","=","Yes","Yes","",""))((85774,"Base Price","LUMA-Sliders 4300 Up to 84 TT Full FrameÊΩÊΩ","A","S","","","77290","=","Yes","Yes","",""))((85777,"Base Price","LUMA-DH 4700 Up to 85 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85778,"Base Price","LUMA-Quad 4600 Up to 85 TT Full FrameÊΩÊΩ","A","S","","","64030","=","Yes","Yes","",""))((85780,"Base Price","LUMA-Sliders 4300 Up to 85 TT Full FrameÊΩÊΩ","A","S","","","77290","=","Yes","Yes","",""))((85783,"Base Price","LUMA-DH 4700 Up to 86 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85784,"Base Price","LUMA-Quad 4600 Up to 86 TT Full FrameÊΩÊΩ","A","S","","","64030","=","Yes","Yes","",""))((85786,"Base Price","LUMA-Sliders 4300 Up to 86 TT Full FrameÊΩÊΩ","A","S","","","77290","=","Yes","Yes","",""))((85789,"Base Price","LUMA-DH 4700 Up to 87 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85790,"Base Price","LUMA-Quad 4600 Up to 87 TT Full FrameÊΩÊΩ","A","S","","","64030","=","Yes","Yes","",""))((85792,"Base Price","LUMA-Sliders 4300 Up to 87 TT Full FrameÊΩÊΩ","A","S","","","77290","=","Yes","Yes","",""))((85795,"Base Price","LUMA-DH 4700 Up to 88 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85796,"Base Price","LUMA-Quad 4600 Up to 88 TT Full FrameÊΩÊΩ","A","S","","","64030","=","Yes","Yes","",""))((85798,"Base Price","LUMA-Sliders 4300 Up to 88 TT Full FrameÊΩÊΩ","A","S","","","77290","=","Yes","Yes","",""))((85801,"Base Price","LUMA-DH 4700 Up to 89 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85802,"Base Price","LUMA-Quad 4600 Up to 89 TT Full FrameÊΩÊΩ","A","S","","","64030","=","Yes","Yes","",""))((85804,"Base Price","LUMA-Sliders 4300 Up to 89 TT Full FrameÊΩÊΩ","A","S","","","77290","=","Yes","Yes","",""))((85807,"Base Price","LUMA-DH 4700 Up to 90 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85808,"Base Price","LUMA-Quad 4600 Up to 90 TT Full FrameÊΩÊΩ","A","S","","","64030","=","Yes","Yes","",""))((85810,"Base Price","LUMA-Sliders 4300 Up to 90 TT Full FrameÊΩÊΩ","A","S","","","77290","=","Yes","Yes","",""))((85813,"Base Price","LUMA-DH 4700 Up to 91 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85814,"Base Price","LUMA-Quad 4600 Up to 91 TT Full FrameÊΩÊΩ","A","S","","","64030","=","Yes","Yes","",""))((85816,"Base Price","LUMA-Sliders 4300 Up to 91 TT Full FrameÊΩÊΩ","A","S","","","77290","=","Yes","Yes","",""))((85819,"Base Price","LUMA-DH 4700 Up to 92 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85820,"Base Price","LUMA-Quad 4600 Up to 92 TT Full FrameÊΩÊΩ","A","S","","","64030","=","Yes","Yes","",""))((85822,"Base Price","LUMA-Sliders 4300 Up to 92 TT Full FrameÊΩÊΩ","A","S","","","77290","=","Yes","Yes","",""))((85825,"Base Price","LUMA-DH 4700 Up to 93 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85826,"Base Price","LUMA-Quad 4600 Up to 93 TT Full FrameÊΩÊΩ","A","S","","","64030","=","Yes","Yes","",""))((85828,"Base Price","LUMA-Sliders 4300 Up to 93 TT Full FrameÊΩÊΩ","A","S","","","77290","=","Yes","Yes","",""))((85831,"Base Price","LUMA-DH 4700 Up to 94 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85832,"Base Price","LUMA-Quad 4600 Up to 94 TT Full FrameÊΩÊΩ","A","S","","","64030","=","Yes","Yes","",""))((85834,"Base Price","LUMA-Sliders 4300 Up to 94 TT Full FrameÊΩÊΩ","A","S","","","77290","=","Yes","Yes","",""))((85837,"Base Price","LUMA-DH 4700 Up to 95 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85838,"Base Price","LUMA-Quad 4600 Up to 95 TT Full FrameÊΩÊΩ","A","S","","","64030","=","Yes","Yes","",""))((85840,"Base Price","LUMA-Sliders 4300 Up to 95 TT Full FrameÊΩÊΩ","A","S","","","77290","=","Yes","Yes","",""))((85843,"Base Price","LUMA-DH 4700 Up to 96 TT Full FrameÊΩÊΩ","A","S","","","80765","=","Yes","Yes","",""))((85844,"Base Price","LUMA-Quad 4600 Up to 96 TT Full FrameÊΩÊΩ","A","S","","","64030","=","Yes","Yes","",""))((85846,"Base Price","LUMA-Sliders 4300 Up to 96 TT Full FrameÊΩÊΩ","A","S","","","77290","=","Yes","Yes","",""))
        '(WaveID=90072,a=False,rvid=106332)(eqtn=)

        'Price Model: R90072
        'names: 
        'props:
        '(WinInfoProperty65, 4.68691587, Single)
        '(WinInfoProperty106, 1, Integer)
        'spf: 

        If winProps.DV24_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
            Dim fValue, fBasePrice As Single

            fValue = winPMC.ContainingUnit.Width
            fBasePrice = DataAccess.LookupPricingDim("2023 LUMA Quad Doors Base Price TT 610", "0", fValue, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            'Set Price to fBasePrice.
            winPMC.SetPriceModValue("Base Price", fBasePrice) 'BASE PRICE
            AddPricingHistory("Base Price", fBasePrice, iUnit, -1, -1, -1, "=", 90073, fValue, False)
        End If

        If winProps.DV24_FrameHeightValue > 81 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
            Dim fValue, fBasePrice As Single

            fValue = winPMC.ContainingUnit.Width
            fBasePrice = DataAccess.LookupPricingDim("2023 LUMA Quad Doors Base Price TT 80", "0", fValue, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            'Set Price to fBasePrice.
            winPMC.SetPriceModValue("Base Price", fBasePrice) 'BASE PRICE
            AddPricingHistory("Base Price", fBasePrice, iUnit, -1, -1, -1, "=", 90074, fValue, False)
        End If


    End Sub
    '**** Exterior Set Only, Single
    '**** Interior Set Only, Single
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R66088(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        '(R66088)((66631,"Base Price","LUMA-Quad 2 1/4 SF Up to 80 TT Full Frame","A","M","","","65304","x","Yes","Yes","",""))((66632,"Base Price","Luma Quad-Flanged Up to 80 TT Full Luma FrameÊΩÊΩ","A","M","","","70012","x","Yes","Yes","",""))((66633,"Base Price","LUMA-Quad 2 1/4 SF Up to 81 TT Full Frame","A","M","","","65304","x","Yes","Yes","",""))((66634,"Base Price","Luma Quad-Flanged Up to 81 TT Full Luma FrameÊΩÊΩ","A","M","","","70012","x","Yes","Yes","",""))((66635,"Base Price","LUMA-Quad 2 1/4 SF Up to 81.1875 TT Full Frame","A","M","","","65304","x","Yes","Yes","",""))((66636,"Base Price","Luma Quad-Flanged Up to 81.1875 TT Full Luma FrameÊΩÊΩ","A","M","","","70012","x","Yes","Yes","",""))((66637,"Base Price","LUMA-Quad 2 1/4 SF Up to 82 TT Full Frame","A","M","","","65304","x","Yes","Yes","",""))((66638,"Base Price","Luma Quad-Flanged Up to 82 TT Full Luma FrameÊΩÊΩ","A","M","","","70012","x","Yes","Yes","",""))((66639,"Base Price","LUMA-Quad 2 1/4 SF Up to 83 TT Full Frame","A","M","","","65304","x","Yes","Yes","",""))((66640,"Base Price","Luma Quad-Flanged Up to 83 TT Full Luma FrameÊΩÊΩ","A","M","","","70012","x","Yes","Yes","",""))((66641,"Base Price","LUMA-Quad 2 1/4 SF Up to 84 TT Full Frame","A","M","","","65304","x","Yes","Yes","",""))((66642,"Base Price","Luma Quad-Flanged Up to 84 TT Full Luma FrameÊΩÊΩ","A","M","","","70012","x","Yes","Yes","",""))((66643,"Base Price","LUMA-Quad 2 1/4 SF Up to 85 TT Full Frame","A","M","","","65304","x","Yes","Yes","",""))((66644,"Base Price","Luma Quad-Flanged Up to 85 TT Full Luma FrameÊΩÊΩ","A","M","","","70012","x","Yes","Yes","",""))((66645,"Base Price","LUMA-Quad 2 1/4 SF Up to 86 TT Full Frame","A","M","","","65304","x","Yes","Yes","",""))((66646,"Base Price","Luma Quad-Flanged Up to 86 TT Full Luma FrameÊΩÊΩ","A","M","","","70012","x","Yes","Yes","",""))((66647,"Base Price","LUMA-Quad 2 1/4 SF Up to 87 TT Full Frame","A","M","","","65304","x","Yes","Yes","",""))((66648,"Base Price","Luma Quad-Flanged Up to 87 TT Full Luma FrameÊΩÊΩ","A","M","","","70012","x","Yes","Yes","",""))((66649,"Base Price","LUMA-Quad 2 1/4 SF Up to 88 TT Full Frame","A","M","","","65304","x","Yes","Yes","",""))((66650,"Base Price","Luma Quad-Flanged Up to 88 TT Full Luma FrameÊΩÊΩ","A","M","","","70012","x","Yes","Yes","",""))((66651,"Base Price","LUMA-Quad 2 1/4 SF Up to 89 TT Full Frame","A","M","","","65304","x","Yes","Yes","",""))((66652,"Base Price","Luma Quad-Flanged Up to 89 TT Full Luma FrameÊΩÊΩ","A","M","","","70012","x","Yes","Yes","",""))((66653,"Base Price","LUMA-Quad 2 1/4 SF Up to 90 TT Full Frame","A","M","","","65304","x","Yes","Yes","",""))((66654,"Base Price","Luma Quad-Flanged Up to 90 TT Full Luma FrameÊΩÊΩ","A","M","","","70012","x","Yes","Yes","",""))((66655,"Base Price","LUMA-Quad 2 1/4 SF Up to 91 TT Full Frame","A","M","","","65304","x","Yes","Yes","",""))((66656,"Base Price","Luma Quad-Flanged Up to 91 TT Full Luma FrameÊΩÊΩ","A","M","","","70012","x","Yes","Yes","",""))((66657,"Base Price","LUMA-Quad 2 1/4 SF Up to 92 TT Full Frame","A","M","","","65304","x","Yes","Yes","",""))((66658,"Base Price","Luma Quad-Flanged Up to 92 TT Full Luma FrameÊΩÊΩ","A","M","","","70012","x","Yes","Yes","",""))((66659,"Base Price","LUMA-Quad 2 1/4 SF Up to 93 TT Full Frame","A","M","","","65304","x","Yes","Yes","",""))((66660,"Base Price","Luma Quad-Flanged Up to 93 TT Full Luma FrameÊΩÊΩ","A","M","","","70012","x","Yes","Yes","",""))((66661,"Base Price","LUMA-Quad 2 1/4 SF Up to 94 TT Full Frame","A","M","","","65304","x","Yes","Yes","",""))((66662,"Base Price","Luma Quad-Flanged Up to 94 TT Full Luma FrameÊΩÊΩ","A","M","","","70012","x","Yes","Yes","",""))((66663,"Base Price","LUMA-Quad 2 1/4 SF Up to 95 TT Full Frame","A","M","","","65304","x","Yes","Yes","",""))((66664,"Base Price","Luma Quad-Flanged Up to 95 TT Full Luma FrameÊΩÊΩ","A","M","","","70012","x","Yes","Yes","",""))((66665,"Base Price","LUMA-Quad 2 1/4 SF Up to 96 TT Full Frame","A","M","","","65304","x","Yes","Yes","",""))((66666,"Base Price","Luma Quad-Flanged Up to 96 TT Full Luma FrameÊΩÊΩ","A","M","","","70012","x","Yes","Yes","",""))
        '(WaveID=66088,a=False,rvid=106334)(eqtn=)

        'Price Model: R66088
        'names: 
        'props:
        '(WinInfoProperty2, 5.06699467, Single)
        '(WinInfoProperty115, 6, Integer)
        '(WinInfoProperty114, 92.3199997, Single)
        'spf: 

        If winProps.QV25_Frame_JambWidthAnswer = "3 1/2""" AndAlso IsVisible(winProps.Q25_Frame_JambWidth) AndAlso winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse (winProps.QV25_Frame_JambWidthAnswer = "3 1/2""" AndAlso IsVisible(winProps.Q25_Frame_JambWidth) AndAlso winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
            Dim fBasePrice As Single = 0
            Dim fPrevBasePrice As Single
            Dim fValue As Single
            '.6
            fBasePrice += 0.6
            fValue = fBasePrice

            fPrevBasePrice = winPMC.GetPriceModValue("Base Price")
            fBasePrice = fBasePrice * fPrevBasePrice
            'Set Price to fBasePrice.

            winPMC.SetPriceModValue("Base Price", fBasePrice) 'BASE PRICE

            AddPricingHistory("Base Price", fBasePrice, iUnit, -1, -1, -1, "x", 66087, fValue, False)
        End If

        If winProps.QV25_Frame_JambWidthAnswer = "3 1/2""" AndAlso IsVisible(winProps.Q25_Frame_JambWidth) AndAlso winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse (winProps.QV25_Frame_JambWidthAnswer = "3 1/2""" AndAlso IsVisible(winProps.Q25_Frame_JambWidth) AndAlso winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
            Dim fBasePrice As Single = 0
            Dim fPrevBasePrice As Single
            Dim fValue As Single
            '.65
            fBasePrice += 0.65
            fValue = fBasePrice

            fPrevBasePrice = winPMC.GetPriceModValue("Base Price")
            fBasePrice = fBasePrice * fPrevBasePrice
            'Set Price to fBasePrice.

            winPMC.SetPriceModValue("Base Price", fBasePrice) 'BASE PRICE

            AddPricingHistory("Base Price", fBasePrice, iUnit, -1, -1, -1, "x", 66086, fValue, False)
        End If


    End Sub
    '**** Exterior Set Only, Thermo
    '**** Interior Set Only, Thermo
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R66085(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        '(R66085)((65123,"Base Price","LUMA-Sliders 3 5/16 IG Single Glass (SC-1000)","A","M","","","77290","x","Yes","Yes","",""))((65124,"Base Price","LUMA-Sliders 3 5/16 IG Thermo Glass (SC-1000S)","A","M","","","77290","x","Yes","Yes","",""))((65545,"Glass","LUMA-Sliders 4700 Up to 90 TT-Dbl Lite Full - Single Glass","A","M","","","64030","x","Yes","Yes","",""))((65546,"Glass","LUMA-Sliders 4700 Up to 90 TT-Dbl Lite Full - Thermo Glass","A","M","","","64030","x","Yes","Yes","",""))((65547,"Glass","LUMA-Sliders 4700 Up to 90 TT Full Frame86 - Single Glass","A","M","","","77290","x","Yes","Yes","",""))((65548,"Glass","LUMA-Sliders 4700 Up to 90 TT Full Frame86 - Thermo Glass","A","M","","","77290","x","Yes","Yes","",""))((65549,"Glass","LUMA-Sliders 4300 Up to 90 TT Full Frame86 - Single Glass","A","M","","","77290","x","Yes","Yes","",""))((65550,"Glass","LUMA-Sliders 4300 Up to 90 TT Full Frame86 - Thermo Glass","A","M","","","77290","x","Yes","Yes","",""))
        '(WaveID=66085,a=False,rvid=106336)(eqtn=)

        'Price Model: R66085
        'names: 
        'props:
        '(WinInfoProperty2, 5.06699467, Single)
        'spf: 

        If winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            Dim fBasePrice As Single = 0
            Dim fPrevBasePrice As Single
            Dim fValue As Single
            '.6
            fBasePrice += 0.6
            fValue = fBasePrice

            fPrevBasePrice = winPMC.GetPriceModValue("Base Price")
            fBasePrice = fBasePrice * fPrevBasePrice
            'Set Price to fBasePrice.

            winPMC.SetPriceModValue("Base Price", fBasePrice) 'BASE PRICE

            AddPricingHistory("Base Price", fBasePrice, iUnit, -1, -1, -1, "x", 63555, fValue, False)
        End If

        If winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            Dim fBasePrice As Single = 0
            Dim fPrevBasePrice As Single
            Dim fValue As Single
            '.65
            fBasePrice += 0.65
            fValue = fBasePrice

            fPrevBasePrice = winPMC.GetPriceModValue("Base Price")
            fBasePrice = fBasePrice * fPrevBasePrice
            'Set Price to fBasePrice.

            winPMC.SetPriceModValue("Base Price", fBasePrice) 'BASE PRICE

            AddPricingHistory("Base Price", fBasePrice, iUnit, -1, -1, -1, "x", 65124, fValue, False)
        End If


    End Sub
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R85935(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        'Pricing Dispatch rule.
        'names: iPType
        'props:
        '(WinInfoProperty34, 5, Integer)
        If winProps.iPType = 24 Then

            Call GeneratePriceMods_PB7_R65920(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
        If winProps.iPType = 25 Then

            Call GeneratePriceMods_PB7_R65923(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
        If winProps.iPType = 26 Then

            Call GeneratePriceMods_PB7_R65926(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub
    '**** LOW-E/ARGON
    '**** LOW-E/ARGON, V-Groove
    '**** LOW-E/ARGON, LowE-PLUS
    '**** >= 93.1875"
    '**** >= 95.1875"
    '**** EXT=V-groove Low-E/Argon
    '**** INT=V-groove Low-E/Argon
    '**** BRONZE
    '**** EXT=Bronze
    '**** INT=Bronze
    '**** Grey
    '**** EXT=Grey
    '**** INT=Grey
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R65920(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        '(R65920)((65543,"Glass","Slider Luma Glass Options LowE Argon Double","A","M","","","65301","=","Yes","Yes","",""))((65544,"Glass","Slider Luma Glass Options LowE Argon Double","A","M","","","65301","+","Yes","Yes","",""))((65545,"Glass","Slider Luma Glass Options VGroove Dbl","A","M","","","65297","=","Yes","Yes","",""))((65546,"Glass","Slider Luma Glass Options VGroove Dbl","A","M","","","65297","+","Yes","Yes","",""))((65547,"Glass","Slider Luma Glass Options Bronze Or Grey dbl","A","M","","","65297","=","Yes","Yes","",""))((65548,"Glass","Slider Luma Glass Options Bronze Or Grey dbl","A","M","","","65297","+","Yes","Yes","",""))((65549,"Glass","Slider Luma Glass Options Bronze Or Grey dbl","A","M","","","65297","=","Yes","Yes","",""))((65550,"Glass","Slider Luma Glass Options Bronze Or Grey dbl","A","M","","","65297","+","Yes","Yes","",""))
        '(WaveID=65920,a=False,rvid=106360)(eqtn=)

        'Price Model: R65920
        'names: 
        'props:
        '(WinInfoDimension9, 93.1875, Single)
        '(WinInfoDimension10, 95.1875, Single)
        'spf: 

        If Not String.IsNullOrEmpty(winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer) AndAlso winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer.IndexOf("Low-E", System.StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q9_Glass_ExteriorPanelGlassType) AndAlso Not winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q9_Glass_ExteriorPanelGlassType) AndAlso Not winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer = "LowE-PLUS" AndAlso IsVisible(winProps.Q9_Glass_ExteriorPanelGlassType) Then
            Dim fValue, fBasePrice As Single

            fValue = winPMC.ContainingUnit.Width
            fBasePrice = DataAccess.LookupPricingDim("Slider Luma Glass Options LowE Argon Double", "0", fValue, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            'Set Price to fBasePrice.
            winPMC.SetPriceModValue("Low E Argon Glass", fBasePrice) 'Low E Argon Glass
            AddPricingHistory("Low E Argon Glass", fBasePrice, iUnit, -1, -1, -1, "=", 63571, fValue, False)
        End If

        If Not String.IsNullOrEmpty(winProps.QV10_Glass_InteriorPanelGlassTypeAnswer) AndAlso winProps.QV10_Glass_InteriorPanelGlassTypeAnswer.IndexOf("Low-E", System.StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q10_Glass_InteriorPanelGlassType) AndAlso Not winProps.QV10_Glass_InteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q10_Glass_InteriorPanelGlassType) AndAlso Not winProps.QV10_Glass_InteriorPanelGlassTypeAnswer = "LowE-PLUS" AndAlso IsVisible(winProps.Q10_Glass_InteriorPanelGlassType) Then
            Dim fValue, fBasePrice As Single

            fValue = winPMC.ContainingUnit.Width
            fBasePrice = DataAccess.LookupPricingDim("Slider Luma Glass Options LowE Argon Double", "0", fValue, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            'Set Price to fBasePrice.
            fBasePrice += winPMC.GetPriceModValue("Low E Argon Glass") 'Low E Argon Glass
            winPMC.SetPriceModValue("Low E Argon Glass", fBasePrice) 'Low E Argon Glass
            AddPricingHistory("Low E Argon Glass", fBasePrice, iUnit, -1, -1, -1, "+", 63572, fValue, False)
        End If

        If winProps.DV5_FrameWidthValue >= 93.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree) OrElse winProps.DV24_FrameHeightValue >= 95.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree) Then
            Dim fValue, fBasePrice As Single

            fBasePrice = 0
            'Set Price to fBasePrice.
            winPMC.SetPriceModValue("Low E Argon Glass", fBasePrice) 'Low E Argon Glass
            AddPricingHistory("Low E Argon Glass", fBasePrice, iUnit, -1, -1, -1, "=", 79781, fValue, False)
        End If

        If winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q9_Glass_ExteriorPanelGlassType) Then
            Dim fValue, fBasePrice As Single

            fValue = winPMC.ContainingUnit.Width
            fBasePrice = DataAccess.LookupPricingDim("Slider Luma Glass Options VGroove Dbl", "0", fValue, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            'Set Price to fBasePrice.
            winPMC.SetPriceModValue("V-Groove Glass", fBasePrice) 'V-Groove Glass
            AddPricingHistory("V-Groove Glass", fBasePrice, iUnit, -1, -1, -1, "=", 63573, fValue, False)
        End If

        If winProps.QV10_Glass_InteriorPanelGlassTypeAnswer = "V-Groove, Low-E/Argon" AndAlso IsVisible(winProps.Q10_Glass_InteriorPanelGlassType) Then
            Dim fValue, fBasePrice As Single

            fValue = winPMC.ContainingUnit.Width
            fBasePrice = DataAccess.LookupPricingDim("Slider Luma Glass Options VGroove Dbl", "0", fValue, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            'Set Price to fBasePrice.
            fBasePrice += winPMC.GetPriceModValue("V-Groove Glass") 'V-Groove Glass
            winPMC.SetPriceModValue("V-Groove Glass", fBasePrice) 'V-Groove Glass
            AddPricingHistory("V-Groove Glass", fBasePrice, iUnit, -1, -1, -1, "+", 63574, fValue, False)
        End If

        If Not String.IsNullOrEmpty(winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer) AndAlso winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer.IndexOf("bronze", System.StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q9_Glass_ExteriorPanelGlassType) Then
            Dim fValue, fBasePrice As Single

            fValue = winPMC.ContainingUnit.Width
            fBasePrice = DataAccess.LookupPricingDim("Slider Luma Glass Options Bronze Or Grey dbl", "0", fValue, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            'Set Price to fBasePrice.
            winPMC.SetPriceModValue("Bronze Glass", fBasePrice) 'Bronze Glass
            AddPricingHistory("Bronze Glass", fBasePrice, iUnit, -1, -1, -1, "=", 63575, fValue, False)
        End If

        If Not String.IsNullOrEmpty(winProps.QV10_Glass_InteriorPanelGlassTypeAnswer) AndAlso winProps.QV10_Glass_InteriorPanelGlassTypeAnswer.IndexOf("bronze", System.StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q10_Glass_InteriorPanelGlassType) Then
            Dim fValue, fBasePrice As Single

            fValue = winPMC.ContainingUnit.Width
            fBasePrice = DataAccess.LookupPricingDim("Slider Luma Glass Options Bronze Or Grey dbl", "0", fValue, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            'Set Price to fBasePrice.
            fBasePrice += winPMC.GetPriceModValue("Bronze Glass") 'Bronze Glass
            winPMC.SetPriceModValue("Bronze Glass", fBasePrice) 'Bronze Glass
            AddPricingHistory("Bronze Glass", fBasePrice, iUnit, -1, -1, -1, "+", 63576, fValue, False)
        End If

        If Not String.IsNullOrEmpty(winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer) AndAlso winProps.QV9_Glass_ExteriorPanelGlassTypeAnswer.IndexOf("grey", System.StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q9_Glass_ExteriorPanelGlassType) Then
            Dim fValue, fBasePrice As Single

            fValue = winPMC.ContainingUnit.Width
            fBasePrice = DataAccess.LookupPricingDim("Slider Luma Glass Options Bronze Or Grey dbl", "0", fValue, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            'Set Price to fBasePrice.
            winPMC.SetPriceModValue("Grey Glass", fBasePrice) 'Grey Glass
            AddPricingHistory("Grey Glass", fBasePrice, iUnit, -1, -1, -1, "=", 63577, fValue, False)
        End If

        If Not String.IsNullOrEmpty(winProps.QV10_Glass_InteriorPanelGlassTypeAnswer) AndAlso winProps.QV10_Glass_InteriorPanelGlassTypeAnswer.IndexOf("grey", System.StringComparison.InvariantCultureIgnoreCase) >= 0 AndAlso IsVisible(winProps.Q10_Glass_InteriorPanelGlassType) Then
            Dim fValue, fBasePrice As Single

            fValue = winPMC.ContainingUnit.Width
            fBasePrice = DataAccess.LookupPricingDim("Slider Luma Glass Options Bronze Or Grey dbl", "0", fValue, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            'Set Price to fBasePrice.
            fBasePrice += winPMC.GetPriceModValue("Grey Glass") 'Grey Glass
            winPMC.SetPriceModValue("Grey Glass", fBasePrice) 'Grey Glass
            AddPricingHistory("Grey Glass", fBasePrice, iUnit, -1, -1, -1, "+", 63578, fValue, False)
        End If

    End Sub
#End Region

#End Region

End Class
