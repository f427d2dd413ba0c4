Imports WeltaRia.ClassLibrary
Imports WeltaRia.Interface.Pricing

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing
    ' *************************************************************************
    ' "PB1" Window Rule Methods
    ' *************************************************************************
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB1_R85199(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' *****
        ' After running this method, make sure to add it to the relationships.xml file in the <ScriptFunctionRef> section with:
        '   <Method ID="Generated_PM" Function="Generate_PriceMods|_PB1_R85199" />
        ' *****

        Dim strPriceModName As String

        Dim iStyleIndex As Integer
        Dim iCnt As Integer

        Dim sngModSum As Single
        Dim sngModPct As Single
        Dim sngModAdd As Single

        Dim fltDimension As Single

        If winProps.DV96_CallHeightAnswer = "Custom Frame Height 79""-99" AndAlso _
            winProps.DV63_PanelHeightValue < 74.125F AndAlso _
            IsVisible(winProps.D63_PanelHeightFree) Then
            '-- Custom Frame Height 79"-99"
            '-- 2X
        ElseIf winProps.DV96_CallHeightAnswer = "Custom Frame Height 95""-97" AndAlso _
            winProps.DV63_PanelHeightValue < 90.125F AndAlso _
            IsVisible(winProps.D63_PanelHeightFree) Then
            '-- Custom Frame Height 95"-97"
            '-- Custom Height 95"-99"
            '-- 2X
        ElseIf winProps.DV96_CallHeightAnswer = "Custom Frame Height 95""-98" AndAlso _
            winProps.DV63_PanelHeightValue < 90.125F AndAlso _
            IsVisible(winProps.D63_PanelHeightFree) Then
            '-- Custom Frame Height 95"-98"
            '-- Custom Height 95"-99"
            '-- 2X
        Else
            ' No branch matched, so no price mod is set and no history entry is written. The
            ' height tests are strict: a panel height of exactly 74.125, or 90.125 for the two 95"
            ' answers, gets no surcharge. The panel height question must also be visible.
            Return
        End If
        ' The formula starts from 0, so the mod is a flat 90 for any unit that matches.
        sngModSum = 0

        ' //BEGIN GENERATED PRICEMOD FORMULA
        ' //BEGIN PriceMod Formula
        sngModSum = sngModSum + 90

        ' Locals start at 0, so sngModAdd is 90 here and sngModPct stays 0. The history entry
        ' records 90 as both the sum and the addition.
        sngModAdd += 90
        ' //END PriceMod FORMULA Addition
        sngModPct += 0
        ' //END GENERATED PRICEMOD FORMULA

        winPMC.SetPriceModValue("Custom Hinge Preparation", sngModSum)

        AddPricingHistory("Custom Hinge Preparation", sngModSum, iUnit, -1, -1, -1, "=", 85195, sngModAdd, False)

    End Sub

    ''' <summary>
    ''' Sidelite-only variant of R85199. It uses the same three height answers and thresholds, and
    ''' also needs the hinges-on-sidelite answer with its question visible. Both rules set the
    ''' "Custom Hinge Preparation" price mod, so when both match, the value that stands depends on
    ''' call order and on SetPriceModValue.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB1_R85198(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' *****
        ' After running this method, make sure to add it to the relationships.xml file in the <ScriptFunctionRef> section with:
        '   <Method ID="Generated_PM" Function="Generate_PriceMods|_PB1_R85198" />
        ' *****

        Dim strPriceModName As String

        Dim iStyleIndex As Integer
        Dim iCnt As Integer

        Dim sngModSum As Single
        Dim sngModPct As Single
        Dim sngModAdd As Single

        Dim fltDimension As Single

        If winProps.DV96_CallHeightAnswer = "Custom Frame Height 79""-99" AndAlso _
            winProps.DV63_PanelHeightValue < 74.125F AndAlso _
            IsVisible(winProps.D63_PanelHeightFree) AndAlso _
            winProps.QV86_Hardware_HingesonSideliteAnswer = "Hinges on Sidelite" AndAlso _
            IsVisible(winProps.Q86_Hardware_HingesonSidelite) Then
            '-- Custom Frame Height 79"-99"
            '-- 2X
        ElseIf winProps.DV96_CallHeightAnswer = "Custom Frame Height 95""-97" AndAlso _
            winProps.DV63_PanelHeightValue < 90.125F AndAlso _
            IsVisible(winProps.D63_PanelHeightFree) AndAlso _
            winProps.QV86_Hardware_HingesonSideliteAnswer = "Hinges on Sidelite" AndAlso _
            IsVisible(winProps.Q86_Hardware_HingesonSidelite) Then
            '-- Custom Frame Height 95"-97"
            '-- Custom Height 95"-99"
            '-- 2X
        ElseIf winProps.DV96_CallHeightAnswer = "Custom Frame Height 95""-98" AndAlso _
            winProps.DV63_PanelHeightValue < 90.125F AndAlso _
            IsVisible(winProps.D63_PanelHeightFree) AndAlso _
            winProps.QV86_Hardware_HingesonSideliteAnswer = "Hinges on Sidelite" AndAlso _
            IsVisible(winProps.Q86_Hardware_HingesonSidelite) Then
            '-- Custom Frame Height 95"-98"
            '-- Custom Height 95"-99"
            '-- 2X
        Else
            ' Any unmet condition, including a hidden sidelite question, leaves the price
            ' unchanged.
            Return
        End If
        sngModSum = 0

        ' //BEGIN GENERATED PRICEMOD FORMULA
        ' //BEGIN PriceMod Formula
        sngModSum = sngModSum + 90

        sngModAdd += 90
        ' //END PriceMod FORMULA Addition
        sngModPct += 0
        ' //END GENERATED PRICEMOD FORMULA

        winPMC.SetPriceModValue("Custom Hinge Preparation", sngModSum)

        AddPricingHistory("Custom Hinge Preparation", sngModSum, iUnit, -1, -1, -1, "=", 85197, sngModAdd, False)

    End Sub

    ''' <summary>
    ''' Gate for R76998: it runs only when the stain question is visible and answered with something
    ''' other than "No" or "Unanswered".
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB1_R76996(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' *****
        ' After running this method, make sure to add it to the relationships.xml file in the <ScriptFunctionRef> section with:
        '   <Method ID="Generated_PM" Function="Generate_PriceMods|_PB1_R76996" />
        ' *****

        Dim strPriceModName As String

        Dim iStyleIndex As Integer
        Dim iCnt As Integer

        Dim sngModSum As Single
        Dim sngModPct As Single
        Dim sngModAdd As Single

        Dim fltDimension As Single

        If winProps.QV135_ColorFinish_StainAnswer = "No" OrElse _
            IsVisible(winProps.Q135_ColorFinish_Stain) = False Then
            ' //Color / Finish: Stain = No
            Return
        ElseIf winProps.QV135_ColorFinish_StainAnswer = "Unanswered" OrElse _
            IsVisible(winProps.Q135_ColorFinish_Stain) = False Then
            ' An unanswered stain question is treated the same as "No".
            Return
        End If

        ' Passes the same arguments through; this rule sets no price mod of its own.
        Call GeneratePriceMods_PB1_R76998(wrapProps, wsProps, winProps, gaProps, winPMC, iUnit)
    End Sub

End Class
