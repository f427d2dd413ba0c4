' Writes pricing modifiers for one unit of a window and picks a price book number. The modifier
' routine sets each named price on the container with SetPriceModValue and records the same value
' with AddPricingHistory, which keeps the container and the history in step. Its steps run in
' order, so a later write to "Part Price" replaces an earlier one. The price book chooser reads
' only the first window.
Option Strict Off
Option Explicit On
Imports WeltaRia.Interface

Partial Public Class GeneratedScript_Pricing
  Inherits NonCS_Pricing

#Region "OperationBodies"

    <WeltaRia.JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB8_R75444(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB8 _
 , ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB8 _
 , ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB8 _
 , ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB8 _
 , ByVal winPMC As WeltaRia.PKLibrary.NonCS_Pricing.PriceModContainer _
 , ByVal iUnit As Int32)

    Dim fPricevalue As Single
    Dim fPriceValueHistory As Single

    '-- Get part resell rates
    If winProps.iPType = ProductTypes.Trackpoint Then
      ' For Trackpoint products, the part price comes from the custom
      ' "GetTrackpointPartResellValue" calculation, using the container and this object's price
      ' book ID.
      fPricevalue = CustomValue("GetTrackpointPartResellValue", New NonCS_Pricing.CustomPricingValueParam(winPMC, Me.m_iPriceBookID))
      fPriceValueHistory = fPricevalue
      winPMC.SetPriceModValue("Part Price", fPricevalue)
      AddPricingHistory("Part Price", fPricevalue, iUnit, -1, -1, -1, "=", 75443, fPriceValueHistory, False)
    End If

    ' This check runs after the Trackpoint step, so a visible "Waranty" or "Gratuity" answer
    ' zeroes any part price set there. If the question is hidden, the answer is ignored.
    If winProps.QV160_Parts_PartReasonAnswer = "Waranty" AndAlso IsVisible(winProps.Q160_Parts_PartReason) Then
      fPricevalue = 0
      fPriceValueHistory = fPricevalue
      winPMC.SetPriceModValue("Part Price", fPricevalue)
      AddPricingHistory("Part Price", fPricevalue, iUnit, -1, -1, -1, "=", 75445, fPriceValueHistory, False)
    End If

    If winProps.QV160_Parts_PartReasonAnswer = "Gratuity" AndAlso IsVisible(winProps.Q160_Parts_PartReason) Then
      fPricevalue = 0
      fPriceValueHistory = fPricevalue
      winPMC.SetPriceModValue("Part Price", fPricevalue)
      AddPricingHistory("Part Price", fPricevalue, iUnit, -1, -1, -1, "=", 75445, fPriceValueHistory, False)
    End If

    '-- Reset finial price and base price
    fPricevalue = 0
    fPriceValueHistory = fPricevalue
    ' Hinge, base and finial prices are set to zero on every call, whatever the product type or
    ' answers.
    winPMC.SetPriceModValue("Hinge Price", fPricevalue)
    AddPricingHistory("Hinge Price", fPricevalue, iUnit, -1, -1, -1, "=", 75450, fPriceValueHistory, False)

    fPricevalue = 0
    fPriceValueHistory = fPricevalue
    winPMC.SetPriceModValue("Base Price", fPricevalue)
    AddPricingHistory("Base Price", fPricevalue, iUnit, -1, -1, -1, "=", 75451, fPriceValueHistory, False)

    fPricevalue = 0
    fPriceValueHistory = fPricevalue
    winPMC.SetPriceModValue("Finial Price", fPricevalue)
    AddPricingHistory("Finial Price", fPricevalue, iUnit, -1, -1, -1, "=", 75452, fPriceValueHistory, False)
  End Sub

  <WeltaRia.JitInPKCaching()> _
Public Function ChoosePriceBook_PB9() As Int32
    ' default is 9 never change this parameter.
    ChoosePriceBook_PB9 = 9
    ' With no windows, the default of 9 is returned.
    If m_Common.Windows.Count = 0 Then Return ChoosePriceBook_PB9
    Dim pW As AWindow = Nothing
    If m_Common.Windows.Count > 0 Then
      pW = m_Common.Windows(0)
    End If
    Dim ciW As New WindowInfo_ChoosePB9(pW)
    ' A product type containing "Entry", "Swinging" or "Garden", ignoring case, selects book 1.
    ' For example, "Garden Door" returns 1.
    If Not String.IsNullOrEmpty(ciW.sPType) AndAlso ciW.sPType.IndexOf("Entry", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
      Return 1
    ElseIf Not String.IsNullOrEmpty(ciW.sPType) AndAlso ciW.sPType.IndexOf("Swinging", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
      Return 1
    ElseIf Not String.IsNullOrEmpty(ciW.sPType) AndAlso ciW.sPType.IndexOf("Garden", StringComparison.InvariantCultureIgnoreCase) >= 0 Then
      Return 1
    ElseIf CBool(ciW.iSeriesID = 14) OrElse CBool(ciW.iSeriesID = 13) Then
      Return 1
    End If
  End Function

#End Region

End Class
