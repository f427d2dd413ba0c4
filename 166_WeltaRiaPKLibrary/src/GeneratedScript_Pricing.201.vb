' Scales a fixed set of named price modifiers in a shared PriceModContainer by a per-method factor
' and records each change in the pricing history. Each of the four private methods walks the same
' modifier names in turn. For each name it seeds a Single with a constant (5, 2, 3 or 4),
' multiplies it by the container's current value for that name, writes the product back under the
' same name, and logs it through AddPricingHistory. The container is the only state the methods
' change, so their effect depends on what it holds beforehand and on how many of them run against
' it. Only the last method checks the window's product type, and only for one modifier.
Option Strict On
Option Explicit On

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region " Expanded Script Generated Method [ Line 74556 to 74603 in PB8.vb ] " 

    ''' <summary>
    ''' Multiplies each of seven named modifiers in winPMC by 5 and logs each result against iUnit.
    ''' Because the factor is applied to what the container already holds, running this twice on the
    ''' same container compounds: a stored 1 becomes 5, then 25.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R74756(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB8, ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB8, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB8, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB8, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Holds the seeded constant just before the multiply, so the history entry's old value is
        ' the factor (here 5), not what the container held for the name.
        Dim fOldValue As Single
        ' Working value reused by every block; it carries the seed, then the product that is
        ' written back.
        Dim fPriceModValue As Single
        ' The condition is a constant, so the seven blocks below always run; a real test here
        ' would gate all of them together.
        If True Then
            'Cut Out No Glass
            fPriceModValue = 0
            ' Starting from the zero set just above makes the seed exactly 5; without that reset
            ' the previous block's product would be carried into this one.
            fPriceModValue = fPriceModValue + 5
            fOldValue = fPriceModValue
            ' Example: if the container holds 1.2 for this name, 5 * 1.2 gives 6.0; if it holds 0,
            ' the result is 0 and stays 0 on later runs.
            fPriceModValue = fPriceModValue * winPMC.GetPriceModValue("Cut Out No Glass")
            ' Overwrites the stored value, so later readers of this name, including the other
            ' methods in this file, see the scaled figure.
            winPMC.SetPriceModValue("Cut Out No Glass", fPriceModValue)
            ' Passes the new value, the unit, fixed -1 and NotSpecified arguments, the marker "x",
            ' a per-entry number, and the seed as the old value.
            AddPricingHistory("Cut Out No Glass", fPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 74755, fOldValue, False)
            'Glass Moulding
            fPriceModValue = 0
            fPriceModValue = fPriceModValue + 5
            fOldValue = fPriceModValue
            fPriceModValue = fPriceModValue * winPMC.GetPriceModValue("Glass Moulding")
            winPMC.SetPriceModValue("Glass Moulding", fPriceModValue)
            ' Each block reads and writes only its own name, so reordering blocks does not change
            ' any stored value; only the order of the AddPricingHistory calls changes.
            AddPricingHistory("Glass Moulding", fPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 74786, fOldValue, False)
            'Contour Glass Moulding
            fPriceModValue = 0
            fPriceModValue = fPriceModValue + 5
            fOldValue = fPriceModValue
            fPriceModValue = fPriceModValue * winPMC.GetPriceModValue("Contour Glass Moulding")
            winPMC.SetPriceModValue("Contour Glass Moulding", fPriceModValue)
            AddPricingHistory("Contour Glass Moulding", fPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 74800, fOldValue, False)
            'Contemporary Glass Moulding
            fPriceModValue = 0
            fPriceModValue = fPriceModValue + 5
            fOldValue = fPriceModValue
            fPriceModValue = fPriceModValue * winPMC.GetPriceModValue("Contemporary Glass Moulding")
            winPMC.SetPriceModValue("Contemporary Glass Moulding", fPriceModValue)
            AddPricingHistory("Contemporary Glass Moulding", fPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 76729, fOldValue, False)
            'Contemporary Aluminum Moulding
            fPriceModValue = 0
            fPriceModValue = fPriceModValue + 5
            fOldValue = fPriceModValue
            fPriceModValue = fPriceModValue * winPMC.GetPriceModValue("Contemporary Aluminum Moulding")
            winPMC.SetPriceModValue("Contemporary Aluminum Moulding", fPriceModValue)
            AddPricingHistory("Contemporary Aluminum Moulding", fPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 87024, fOldValue, False)
            'Aluminum Glass Moulding
            fPriceModValue = 0
            fPriceModValue = fPriceModValue + 5
            fOldValue = fPriceModValue
            fPriceModValue = fPriceModValue * winPMC.GetPriceModValue("Aluminum Glass Moulding")
            winPMC.SetPriceModValue("Aluminum Glass Moulding", fPriceModValue)
            AddPricingHistory("Aluminum Glass Moulding", fPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 74793, fOldValue, False)
            'Lite Price
            fPriceModValue = 0
            fPriceModValue = fPriceModValue + 5
            fOldValue = fPriceModValue
            fPriceModValue = fPriceModValue * winPMC.GetPriceModValue("Lite Price")
            winPMC.SetPriceModValue("Lite Price", fPriceModValue)
            ' Lite Price is the last of the seven names; each method below handles the same seven,
            ' and the Circle check in the last one is the only difference in which names are
            ' touched.
            AddPricingHistory("Lite Price", fPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 74766, fOldValue, False)
        End If
    End Sub

#End Region

#Region " Expanded Script Generated Method [ Line 74605 to 74652 in PB8.vb ] " 

    ''' <summary>
    ''' Same seven names as the method above with a factor of 2. If both run on the same container,
    ''' the factors multiply: a stored 1 becomes 5 after the first and 10 after this one, in either
    ''' order.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R74757(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB8, ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB8, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB8, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB8, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim fOldValue As Single
        Dim fPriceModValue As Single
        If True Then
            'Cut Out No Glass
            fPriceModValue = 0
            fPriceModValue = fPriceModValue + 2
            fOldValue = fPriceModValue
            ' Example: a stored 0.5 becomes 2 * 0.5 = 1.0, and the history records 1.0 as the new
            ' value and 2 as the old one.
            fPriceModValue = fPriceModValue * winPMC.GetPriceModValue("Cut Out No Glass")
            winPMC.SetPriceModValue("Cut Out No Glass", fPriceModValue)
            AddPricingHistory("Cut Out No Glass", fPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 71488, fOldValue, False)
            'Glass Moulding
            fPriceModValue = 0
            fPriceModValue = fPriceModValue + 2
            fOldValue = fPriceModValue
            fPriceModValue = fPriceModValue * winPMC.GetPriceModValue("Glass Moulding")
            winPMC.SetPriceModValue("Glass Moulding", fPriceModValue)
            ' The per-entry number passed here is distinct for every AddPricingHistory call in
            ' this file, even where the modifier name repeats across methods.
            AddPricingHistory("Glass Moulding", fPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 74787, fOldValue, False)
            'Contour Glass Moulding
            fPriceModValue = 0
            fPriceModValue = fPriceModValue + 2
            fOldValue = fPriceModValue
            fPriceModValue = fPriceModValue * winPMC.GetPriceModValue("Contour Glass Moulding")
            winPMC.SetPriceModValue("Contour Glass Moulding", fPriceModValue)
            AddPricingHistory("Contour Glass Moulding", fPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 74801, fOldValue, False)
            'Contemporary Glass Moulding
            fPriceModValue = 0
            fPriceModValue = fPriceModValue + 2
            fOldValue = fPriceModValue
            fPriceModValue = fPriceModValue * winPMC.GetPriceModValue("Contemporary Glass Moulding")
            winPMC.SetPriceModValue("Contemporary Glass Moulding", fPriceModValue)
            AddPricingHistory("Contemporary Glass Moulding", fPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 76730, fOldValue, False)
            'Contemporary Aluminum Moulding
            fPriceModValue = 0
            fPriceModValue = fPriceModValue + 2
            fOldValue = fPriceModValue
            fPriceModValue = fPriceModValue * winPMC.GetPriceModValue("Contemporary Aluminum Moulding")
            winPMC.SetPriceModValue("Contemporary Aluminum Moulding", fPriceModValue)
            AddPricingHistory("Contemporary Aluminum Moulding", fPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 87022, fOldValue, False)
            'Aluminum Glass Moulding
            fPriceModValue = 0
            fPriceModValue = fPriceModValue + 2
            fOldValue = fPriceModValue
            fPriceModValue = fPriceModValue * winPMC.GetPriceModValue("Aluminum Glass Moulding")
            winPMC.SetPriceModValue("Aluminum Glass Moulding", fPriceModValue)
            AddPricingHistory("Aluminum Glass Moulding", fPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 74794, fOldValue, False)
            'Lite Price
            fPriceModValue = 0
            fPriceModValue = fPriceModValue + 2
            fOldValue = fPriceModValue
            fPriceModValue = fPriceModValue * winPMC.GetPriceModValue("Lite Price")
            winPMC.SetPriceModValue("Lite Price", fPriceModValue)
            AddPricingHistory("Lite Price", fPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 74767, fOldValue, False)
        End If
    End Sub

#End Region

#Region " Expanded Script Generated Method [ Line 74654 to 74701 in PB8.vb ] " 

    ''' <summary>
    ''' Factor 3 version of the same pass; every block runs, since the guard below is a constant.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R74758(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB8, ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB8, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB8, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB8, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim fOldValue As Single
        Dim fPriceModValue As Single
        If True Then
            'Cut Out No Glass
            fPriceModValue = 0
            fPriceModValue = fPriceModValue + 3
            fOldValue = fPriceModValue
            ' Example: a stored 1.5 becomes 4.5. Because the math is in Single, large or
            ' repeatedly compounded values keep only about seven significant digits.
            fPriceModValue = fPriceModValue * winPMC.GetPriceModValue("Cut Out No Glass")
            winPMC.SetPriceModValue("Cut Out No Glass", fPriceModValue)
            AddPricingHistory("Cut Out No Glass", fPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 71489, fOldValue, False)
            'Glass Moulding
            fPriceModValue = 0
            fPriceModValue = fPriceModValue + 3
            fOldValue = fPriceModValue
            fPriceModValue = fPriceModValue * winPMC.GetPriceModValue("Glass Moulding")
            winPMC.SetPriceModValue("Glass Moulding", fPriceModValue)
            AddPricingHistory("Glass Moulding", fPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 74788, fOldValue, False)
            'Contour Glass Moulding
            fPriceModValue = 0
            fPriceModValue = fPriceModValue + 3
            fOldValue = fPriceModValue
            fPriceModValue = fPriceModValue * winPMC.GetPriceModValue("Contour Glass Moulding")
            winPMC.SetPriceModValue("Contour Glass Moulding", fPriceModValue)
            AddPricingHistory("Contour Glass Moulding", fPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 74802, fOldValue, False)
            'Contemporary Glass Moulding
            fPriceModValue = 0
            fPriceModValue = fPriceModValue + 3
            fOldValue = fPriceModValue
            fPriceModValue = fPriceModValue * winPMC.GetPriceModValue("Contemporary Glass Moulding")
            winPMC.SetPriceModValue("Contemporary Glass Moulding", fPriceModValue)
            AddPricingHistory("Contemporary Glass Moulding", fPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 76731, fOldValue, False)
            'Contemporary Aluminum Moulding
            fPriceModValue = 0
            fPriceModValue = fPriceModValue + 3
            fOldValue = fPriceModValue
            fPriceModValue = fPriceModValue * winPMC.GetPriceModValue("Contemporary Aluminum Moulding")
            winPMC.SetPriceModValue("Contemporary Aluminum Moulding", fPriceModValue)
            AddPricingHistory("Contemporary Aluminum Moulding", fPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 87025, fOldValue, False)
            'Aluminum Glass Moulding
            fPriceModValue = 0
            fPriceModValue = fPriceModValue + 3
            fOldValue = fPriceModValue
            fPriceModValue = fPriceModValue * winPMC.GetPriceModValue("Aluminum Glass Moulding")
            winPMC.SetPriceModValue("Aluminum Glass Moulding", fPriceModValue)
            AddPricingHistory("Aluminum Glass Moulding", fPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 74795, fOldValue, False)
            'Lite Price
            fPriceModValue = 0
            fPriceModValue = fPriceModValue + 3
            fOldValue = fPriceModValue
            fPriceModValue = fPriceModValue * winPMC.GetPriceModValue("Lite Price")
            winPMC.SetPriceModValue("Lite Price", fPriceModValue)
            ' With factor 3 and a stored 2, Lite Price becomes 6 and the history shows old 3, new
            ' 6.
            AddPricingHistory("Lite Price", fPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 74768, fOldValue, False)
        End If
    End Sub

#End Region

#Region " Expanded Script Generated Method [ Line 74778 to 74827 in PB8.vb ] " 

    ''' <summary>
    ''' Factor 4 version in which Cut Out No Glass is scaled only for circle products; the other six
    ''' names are scaled for every window.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R74759(ByVal wrapProps As GeneratedScript_Pricing.WrapInfo_PB8, ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB8, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB8, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB8, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim fOldValue As Single
        Dim fPriceModValue As Single
        ' Reads winProps.iPType, so winProps must not be Nothing here. For a non-circle window Cut
        ' Out No Glass keeps whatever value it had and gets no history entry.
        If winProps.iPType = ProductTypes.Circle Then
            'Cut Out No Glass
            fPriceModValue = 0
            ' Example: for a circle with Cut Out No Glass stored as 1, the result is 4 and the
            ' history shows old 4, new 4.
            fPriceModValue = fPriceModValue + 4
            fOldValue = fPriceModValue
            fPriceModValue = fPriceModValue * winPMC.GetPriceModValue("Cut Out No Glass")
            winPMC.SetPriceModValue("Cut Out No Glass", fPriceModValue)
            AddPricingHistory("Cut Out No Glass", fPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 71490, fOldValue, False)
        End If
        ' Runs whatever the product type check above decided.
        If True Then
            'Glass Moulding
            fPriceModValue = 0
            fPriceModValue = fPriceModValue + 4
            fOldValue = fPriceModValue
            fPriceModValue = fPriceModValue * winPMC.GetPriceModValue("Glass Moulding")
            winPMC.SetPriceModValue("Glass Moulding", fPriceModValue)
            AddPricingHistory("Glass Moulding", fPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 74789, fOldValue, False)
            'Contour Glass Moulding
            fPriceModValue = 0
            fPriceModValue = fPriceModValue + 4
            fOldValue = fPriceModValue
            fPriceModValue = fPriceModValue * winPMC.GetPriceModValue("Contour Glass Moulding")
            winPMC.SetPriceModValue("Contour Glass Moulding", fPriceModValue)
            AddPricingHistory("Contour Glass Moulding", fPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 74803, fOldValue, False)
            'Contemporary Aluminum Moulding
            fPriceModValue = 0
            ' Contemporary Aluminum Moulding comes before Contemporary Glass Moulding here, unlike
            ' in the other methods; since each block touches only its own name, only the order of
            ' the two history calls differs.
            fPriceModValue = fPriceModValue + 4
            fOldValue = fPriceModValue
            fPriceModValue = fPriceModValue * winPMC.GetPriceModValue("Contemporary Aluminum Moulding")
            winPMC.SetPriceModValue("Contemporary Aluminum Moulding", fPriceModValue)
            AddPricingHistory("Contemporary Aluminum Moulding", fPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 87026, fOldValue, False)
            'Contemporary Glass Moulding
            fPriceModValue = 0
            fPriceModValue = fPriceModValue + 4
            fOldValue = fPriceModValue
            fPriceModValue = fPriceModValue * winPMC.GetPriceModValue("Contemporary Glass Moulding")
            winPMC.SetPriceModValue("Contemporary Glass Moulding", fPriceModValue)
            AddPricingHistory("Contemporary Glass Moulding", fPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 76732, fOldValue, False)
            'Aluminum Glass Moulding
            fPriceModValue = 0
            fPriceModValue = fPriceModValue + 4
            fOldValue = fPriceModValue
            fPriceModValue = fPriceModValue * winPMC.GetPriceModValue("Aluminum Glass Moulding")
            winPMC.SetPriceModValue("Aluminum Glass Moulding", fPriceModValue)
            AddPricingHistory("Aluminum Glass Moulding", fPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 74796, fOldValue, False)
            'Lite Price
            fPriceModValue = 0
            fPriceModValue = fPriceModValue + 4
            fOldValue = fPriceModValue
            fPriceModValue = fPriceModValue * winPMC.GetPriceModValue("Lite Price")
            winPMC.SetPriceModValue("Lite Price", fPriceModValue)
            ' Last step of the method; nothing is returned, so callers see the results only
            ' through winPMC and the pricing history.
            AddPricingHistory("Lite Price", fPriceModValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "x", 74769, fOldValue, False)
        End If
    End Sub

#End Region

End Class
