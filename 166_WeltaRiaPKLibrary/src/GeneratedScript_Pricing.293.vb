' Builds window price modifiers for one unit. Each private method tests the window's product type,
' series, frame height or paint-finish answers, writes a named value into the shared
' PriceModContainer, and then records that write through AddPricingHistory. The record carries the
' unit index, an operator flag ("=" for a fixed amount, "x" for a multiplier), a numeric
' identifier and the partial value. Two methods only route: R77232 chooses between the
' interior-extension paint and woodgrain charges by whether the colour answer has an "ST-" prefix,
' and R77098 leads to the meeting-sash paint charge. R77045 instead scales values already in the
' container, so its result depends on what earlier code stored there and on how many times it
' runs.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Assigns a fixed woodgrain-staining brickmould amount by product type: Brickmould gets 123,
    ''' PATIO 294, and Wall_Unit or SGD 338. The three tests are separate If blocks, not an ElseIf
    ''' chain, so each is checked on its own. A window of any other product type writes nothing and
    ''' leaves the container as it was.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77554(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

If (winProps.iPType = ProductTypes.Brickmould) Then
        Dim dPMValue As Single = 0
        Dim dPartialPMValue As Single
        ' Starting from zero and adding a constant keeps the shape of formulas that combine
        ' several terms; here the result is just the constant, so the partial value logged equals
        ' the final one.
        dPMValue = dPMValue + 123
        dPartialPMValue = dPMValue

        winPMC.SetPriceModValue("Woodgrain Staining - Brickmould", dPMValue)

        ' The history entry mirrors the container write: the same name and value, "=" for a plain
        ' assignment, and 79080 to identify this branch. The partial value is the amount before
        ' any scaling, which here is the whole amount.
        AddPricingHistory("Woodgrain Staining - Brickmould", dPMValue, iUnit, -1, SubUnitTypes.Nothing, -1, "=", 79080, dPartialPMValue, False)
    End If
If (winProps.iPType = ProductTypes.PATIO) Then
        Dim dPMValue As Single = 0
        Dim dPartialPMValue As Single
        dPMValue = dPMValue + 294
        dPartialPMValue = dPMValue

        winPMC.SetPriceModValue("Woodgrain Staining - Brickmould", dPMValue)

        AddPricingHistory("Woodgrain Staining - Brickmould", dPMValue, iUnit, -1, SubUnitTypes.Nothing, -1, "=", 79081, dPartialPMValue, False)
    End If
If (winProps.iPType = ProductTypes.Wall_Unit) OrElse (winProps.iPType = ProductTypes.SGD) Then
        Dim dPMValue As Single = 0
        Dim dPartialPMValue As Single
        dPMValue = dPMValue + 338
        dPartialPMValue = dPMValue

        winPMC.SetPriceModValue("Woodgrain Staining - Brickmould", dPMValue)

        AddPricingHistory("Woodgrain Staining - Brickmould", dPMValue, iUnit, -1, SubUnitTypes.Nothing, -1, "=", 79082, dPartialPMValue, False)
    End If
    End Sub

    ''' <summary>
    ''' Routes paint-finish answers to one of two charge methods. In Visual Basic AndAlso binds
    ''' tighter than OrElse, so each condition reads as three alternatives, one per paint answer
    ''' ("Interior", "Same", "Different"). Each alternative also needs the paint question and the
    ''' relevant colour question to be visible.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77232(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

' This is the non-stained case: the relevant colour answer is empty, is Nothing, or lacks a
' case-insensitive "ST-" prefix. "Interior" and "Different" check the interior colour, while
' "Same" checks the paint colour. IsNullOrEmpty runs first so StartsWith is never called on
' Nothing. For example, the answer "Interior" with an empty interior colour leads to the Paint -
' Interior Extension charge.
If (winProps.QV48_ColorFinish_PaintAnswer = "Interior") AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) AndAlso (String.IsNullOrEmpty(winProps.QV49_ColorFinish_InteriorColorAnswer) OrElse Not winProps.QV49_ColorFinish_InteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) AndAlso IsVisible(winProps.Q49_ColorFinish_InteriorColor) OrElse (winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) AndAlso (String.IsNullOrEmpty(winProps.QV52_ColorFinish_PaintColorAnswer) OrElse Not winProps.QV52_ColorFinish_PaintColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) AndAlso IsVisible(winProps.Q52_ColorFinish_PaintColor) OrElse (winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)") AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) AndAlso (String.IsNullOrEmpty(winProps.QV49_ColorFinish_InteriorColorAnswer) OrElse Not winProps.QV49_ColorFinish_InteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) AndAlso IsVisible(winProps.Q49_ColorFinish_InteriorColor) Then
        GeneratePriceMods_PB9_R77555(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
' This is the exact complement of the prefix test above for the same answers, so for one window at
' most one of the two calls runs. For example, "Same" with the paint colour "st-Walnut" matches
' here because the comparison ignores case. An answer of "Exterior", or a hidden colour question,
' matches neither.
If (winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)") AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) AndAlso (Not String.IsNullOrEmpty(winProps.QV49_ColorFinish_InteriorColorAnswer) AndAlso winProps.QV49_ColorFinish_InteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) AndAlso IsVisible(winProps.Q49_ColorFinish_InteriorColor) OrElse (winProps.QV48_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)") AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) AndAlso (Not String.IsNullOrEmpty(winProps.QV52_ColorFinish_PaintColorAnswer) AndAlso winProps.QV52_ColorFinish_PaintColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) AndAlso IsVisible(winProps.Q52_ColorFinish_PaintColor) OrElse (winProps.QV48_ColorFinish_PaintAnswer = "Interior") AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) AndAlso (Not String.IsNullOrEmpty(winProps.QV49_ColorFinish_InteriorColorAnswer) AndAlso winProps.QV49_ColorFinish_InteriorColorAnswer.StartsWith("ST-", StringComparison.InvariantCultureIgnoreCase)) AndAlso IsVisible(winProps.Q49_ColorFinish_InteriorColor) Then
        GeneratePriceMods_PB9_R77556(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
    End Sub

    ''' <summary>
    ''' Writes the interior-extension paint amount: 169 for Wall_Unit or SGD, 147 for PATIO, and
    ''' nothing for other product types.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77555(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

If (winProps.iPType = ProductTypes.Wall_Unit) OrElse (winProps.iPType = ProductTypes.SGD) Then
        Dim dPMValue As Single = 0
        Dim dPartialPMValue As Single
        dPMValue = dPMValue + 169
        dPartialPMValue = dPMValue

        winPMC.SetPriceModValue("Paint - Interior Extension", dPMValue)

        AddPricingHistory("Paint - Interior Extension", dPMValue, iUnit, -1, SubUnitTypes.Nothing, -1, "=", 79085, dPartialPMValue, False)
    End If
If (winProps.iPType = ProductTypes.PATIO) Then
        Dim dPMValue As Single = 0
        Dim dPartialPMValue As Single
        dPMValue = dPMValue + 147
        dPartialPMValue = dPMValue

        winPMC.SetPriceModValue("Paint - Interior Extension", dPMValue)

        AddPricingHistory("Paint - Interior Extension", dPMValue, iUnit, -1, SubUnitTypes.Nothing, -1, "=", 79086, dPartialPMValue, False)
    End If
    End Sub

    ''' <summary>
    ''' Writes the interior-extension woodgrain amount, used when the colour begins with "ST-": 338
    ''' for Wall_Unit or SGD, 294 for PATIO, and nothing otherwise.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77556(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

If (winProps.iPType = ProductTypes.Wall_Unit) OrElse (winProps.iPType = ProductTypes.SGD) Then
        Dim dPMValue As Single = 0
        Dim dPartialPMValue As Single
        dPMValue = dPMValue + 338
        dPartialPMValue = dPMValue

        winPMC.SetPriceModValue("Woodgrain Staining - Interior Extension", dPMValue)

        AddPricingHistory("Woodgrain Staining - Interior Extension", dPMValue, iUnit, -1, SubUnitTypes.Nothing, -1, "=", 79087, dPartialPMValue, False)
    End If
If (winProps.iPType = ProductTypes.PATIO) Then
        Dim dPMValue As Single = 0
        Dim dPartialPMValue As Single
        dPMValue = dPMValue + 294
        dPartialPMValue = dPMValue

        winPMC.SetPriceModValue("Woodgrain Staining - Interior Extension", dPMValue)

        AddPricingHistory("Woodgrain Staining - Interior Extension", dPMValue, iUnit, -1, SubUnitTypes.Nothing, -1, "=", 79088, dPartialPMValue, False)
    End If
    End Sub

    ''' <summary>
    ''' Sets a fixed brickmould paint amount by product type: 61 for Brickmould, 123 for PATIO, and
    ''' 140 for Wall_Unit or SGD. Other types leave the value untouched.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77097(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

If (winProps.iPType = ProductTypes.Brickmould) Then
        Dim dPMValue As Single = 0
        Dim dPartialPMValue As Single
        dPMValue = dPMValue + 61
        dPartialPMValue = dPMValue

        winPMC.SetPriceModValue("Paint - Brickmould", dPMValue)

        AddPricingHistory("Paint - Brickmould", dPMValue, iUnit, -1, SubUnitTypes.Nothing, -1, "=", 79089, dPartialPMValue, False)
    End If
If (winProps.iPType = ProductTypes.PATIO) Then
        Dim dPMValue As Single = 0
        Dim dPartialPMValue As Single
        dPMValue = dPMValue + 123
        dPartialPMValue = dPMValue

        winPMC.SetPriceModValue("Paint - Brickmould", dPMValue)

        AddPricingHistory("Paint - Brickmould", dPMValue, iUnit, -1, SubUnitTypes.Nothing, -1, "=", 79090, dPartialPMValue, False)
    End If
If (winProps.iPType = ProductTypes.Wall_Unit) OrElse (winProps.iPType = ProductTypes.SGD) Then
        Dim dPMValue As Single = 0
        Dim dPartialPMValue As Single
        dPMValue = dPMValue + 140
        dPartialPMValue = dPMValue

        winPMC.SetPriceModValue("Paint - Brickmould", dPMValue)

        AddPricingHistory("Paint - Brickmould", dPMValue, iUnit, -1, SubUnitTypes.Nothing, -1, "=", 79091, dPartialPMValue, False)
    End If
    End Sub

    ''' <summary>
    ''' Acts as the gate for the meeting-sash paint charge.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77098(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

' Passes only when the paint question is visible and its answer is none of the four listed
' options, such as an empty answer. Visual Basic's string comparison treats Nothing like an empty
' string, so a Nothing answer also passes.
If (winProps.QV48_ColorFinish_PaintAnswer <> "Exterior") AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) AndAlso (winProps.QV48_ColorFinish_PaintAnswer <> "Interior") AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) AndAlso (winProps.QV48_ColorFinish_PaintAnswer <> "Yes (Exterior and Interior Same)") AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) AndAlso (winProps.QV48_ColorFinish_PaintAnswer <> "Yes (Exterior and Interior Different)") AndAlso IsVisible(winProps.Q48_ColorFinish_Paint) Then
        GeneratePriceMods_PB9_R77825(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
    End Sub

    ''' <summary>
    ''' Sets the meeting-sash paint amount: 93 for PATIO and 186 for Wall_Unit or SGD.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77825(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

If (winProps.iPType = ProductTypes.PATIO) Then
        Dim dPMValue As Single = 0
        Dim dPartialPMValue As Single
        dPMValue = dPMValue + 93
        dPartialPMValue = dPMValue

        winPMC.SetPriceModValue("Paint - Meeting Sash", dPMValue)

        AddPricingHistory("Paint - Meeting Sash", dPMValue, iUnit, -1, SubUnitTypes.Nothing, -1, "=", 79083, dPartialPMValue, False)
    End If
If (winProps.iPType = ProductTypes.Wall_Unit) OrElse (winProps.iPType = ProductTypes.SGD) Then
        Dim dPMValue As Single = 0
        Dim dPartialPMValue As Single
        dPMValue = dPMValue + 186
        dPartialPMValue = dPMValue

        winPMC.SetPriceModValue("Paint - Meeting Sash", dPMValue)

        AddPricingHistory("Paint - Meeting Sash", dPMValue, iUnit, -1, SubUnitTypes.Nothing, -1, "=", 79084, dPartialPMValue, False)
    End If
    End Sub

    ''' <summary>
    ''' Doubles hardware modifiers already in the container instead of setting them. Each block
    ''' reads the current value with GetPriceModValue, multiplies the factor 2 by it and writes the
    ''' product back. The result therefore depends on what was stored before, and running the method
    ''' twice quadruples the value. These tests use iBasePType, not iPType.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77045(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

' Keylock is doubled only for Wall_Unit bases outside series 1 and 18. For example, a stored 15
' becomes 30, while a series-18 window keeps 15.
If (winProps.iSeriesID <> 1) AndAlso (winProps.iBasePType = ProductTypes.Wall_Unit) AndAlso (winProps.iSeriesID <> 18) Then
        Dim dPMValue As Single = 0
        Dim dPartialPMValue As Single
        dPMValue = dPMValue + 2
        dPartialPMValue = dPMValue
        dPMValue = dPMValue * winPMC.GetPriceModValue("Keylock")

        winPMC.SetPriceModValue("Keylock", dPMValue)

        ' "x" marks a multiplier. The partial value logged is the factor 2, not the product, so
        ' the history shows the factor and the resulting value separately.
        AddPricingHistory("Keylock", dPMValue, iUnit, -1, SubUnitTypes.Nothing, -1, "x", 77893, dPartialPMValue, False)
    End If
If (winProps.iBasePType = ProductTypes.Wall_Unit) Then
        Dim dPMValue As Single = 0
        Dim dPartialPMValue As Single
        dPMValue = dPMValue + 2
        dPartialPMValue = dPMValue
        dPMValue = dPMValue * winPMC.GetPriceModValue("D No Keylock")

        winPMC.SetPriceModValue("D No Keylock", dPMValue)

        AddPricingHistory("D No Keylock", dPMValue, iUnit, -1, SubUnitTypes.Nothing, -1, "x", 77894, dPartialPMValue, False)
        ' dPMValue is reset to zero before each further modifier, so the factor starts again at 2
        ' instead of building on the previous product.
        dPMValue = 0
        dPMValue = dPMValue + 2
        dPartialPMValue = dPMValue
        dPMValue = dPMValue * winPMC.GetPriceModValue("D With Keylock")

        winPMC.SetPriceModValue("D With Keylock", dPMValue)

        AddPricingHistory("D With Keylock", dPMValue, iUnit, -1, SubUnitTypes.Nothing, -1, "x", 77895, dPartialPMValue, False)
        dPMValue = 0
        dPMValue = dPMValue + 2
        dPartialPMValue = dPMValue
        dPMValue = dPMValue * winPMC.GetPriceModValue("Keyed Alike Price")

        winPMC.SetPriceModValue("Keyed Alike Price", dPMValue)

        AddPricingHistory("Keyed Alike Price", dPMValue, iUnit, -1, SubUnitTypes.Nothing, -1, "x", 77896, dPartialPMValue, False)
        dPMValue = 0
        dPMValue = dPMValue + 2
        dPartialPMValue = dPMValue
        dPMValue = dPMValue * winPMC.GetPriceModValue("Mortise 2 Pt")

        winPMC.SetPriceModValue("Mortise 2 Pt", dPMValue)

        AddPricingHistory("Mortise 2 Pt", dPMValue, iUnit, -1, SubUnitTypes.Nothing, -1, "x", 77897, dPartialPMValue, False)
        dPMValue = 0
        dPMValue = dPMValue + 2
        dPartialPMValue = dPMValue
        dPMValue = dPMValue * winPMC.GetPriceModValue("Mortise No Keylock")

        winPMC.SetPriceModValue("Mortise No Keylock", dPMValue)

        AddPricingHistory("Mortise No Keylock", dPMValue, iUnit, -1, SubUnitTypes.Nothing, -1, "x", 77898, dPartialPMValue, False)
    End If
' For SGD bases, only the Mortise With Keylock value is doubled.
If (winProps.iBasePType = ProductTypes.SGD) Then
        Dim dPMValue As Single = 0
        Dim dPartialPMValue As Single
        dPMValue = dPMValue + 2
        dPartialPMValue = dPMValue
        dPMValue = dPMValue * winPMC.GetPriceModValue("Mortise With Keylock")

        winPMC.SetPriceModValue("Mortise With Keylock", dPMValue)

        AddPricingHistory("Mortise With Keylock", dPMValue, iUnit, -1, SubUnitTypes.Nothing, -1, "x", 77899, dPartialPMValue, False)
    End If
' This block's condition is the constant True, so the six metallic and contemporary mortise values
' are doubled for every window, whatever its type or series.
If (True) Then
        Dim dPMValue As Single = 0
        Dim dPartialPMValue As Single
        dPMValue = dPMValue + 2
        dPartialPMValue = dPMValue
        dPMValue = dPMValue * winPMC.GetPriceModValue("Metallic Mortise No keylock")

        winPMC.SetPriceModValue("Metallic Mortise No keylock", dPMValue)

        AddPricingHistory("Metallic Mortise No keylock", dPMValue, iUnit, -1, SubUnitTypes.Nothing, -1, "x", 82032, dPartialPMValue, False)
        dPMValue = 0
        dPMValue = dPMValue + 2
        dPartialPMValue = dPMValue
        dPMValue = dPMValue * winPMC.GetPriceModValue("Metallic Mortise With keylock")

        winPMC.SetPriceModValue("Metallic Mortise With keylock", dPMValue)

        AddPricingHistory("Metallic Mortise With keylock", dPMValue, iUnit, -1, SubUnitTypes.Nothing, -1, "x", 82033, dPartialPMValue, False)
        dPMValue = 0
        dPMValue = dPMValue + 2
        dPartialPMValue = dPMValue
        dPMValue = dPMValue * winPMC.GetPriceModValue("Contemporary Metallic Mortise NK")

        winPMC.SetPriceModValue("Contemporary Metallic Mortise NK", dPMValue)

        AddPricingHistory("Contemporary Metallic Mortise NK", dPMValue, iUnit, -1, SubUnitTypes.Nothing, -1, "x", 82034, dPartialPMValue, False)
        dPMValue = 0
        dPMValue = dPMValue + 2
        dPartialPMValue = dPMValue
        dPMValue = dPMValue * winPMC.GetPriceModValue("Contemporary Metallic Mortise WK")

        winPMC.SetPriceModValue("Contemporary Metallic Mortise WK", dPMValue)

        AddPricingHistory("Contemporary Metallic Mortise WK", dPMValue, iUnit, -1, SubUnitTypes.Nothing, -1, "x", 82035, dPartialPMValue, False)
        dPMValue = 0
        dPMValue = dPMValue + 2
        dPartialPMValue = dPMValue
        dPMValue = dPMValue * winPMC.GetPriceModValue("Contemporary Mortise No Keylock")

        winPMC.SetPriceModValue("Contemporary Mortise No Keylock", dPMValue)

        AddPricingHistory("Contemporary Mortise No Keylock", dPMValue, iUnit, -1, SubUnitTypes.Nothing, -1, "x", 82036, dPartialPMValue, False)
        dPMValue = 0
        dPMValue = dPMValue + 2
        dPartialPMValue = dPMValue
        dPMValue = dPMValue * winPMC.GetPriceModValue("Contemporary Mortise With Keylock")

        winPMC.SetPriceModValue("Contemporary Mortise With Keylock", dPMValue)

        AddPricingHistory("Contemporary Mortise With Keylock", dPMValue, iUnit, -1, SubUnitTypes.Nothing, -1, "x", 82037, dPartialPMValue, False)
    End If
    End Sub

    ''' <summary>
    ''' Sets Low E Argon Glass to zero when the series is not 5 and the frame height is visible and
    ''' exactly 95.375. The test is exact equality, so a height of 95.37 or 95.38 does not match.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77046(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

If (winProps.iSeriesID <> 5) AndAlso (winProps.DV3_FrameHeightValue = 95.375) AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
        Dim dPMValue As Single = 0
        Dim dPartialPMValue As Single
        ' No term is added, so the value stays zero, and zero is both stored and logged as the
        ' partial value.
        dPartialPMValue = dPMValue

        winPMC.SetPriceModValue("Low E Argon Glass", dPMValue)

        AddPricingHistory("Low E Argon Glass", dPMValue, iUnit, -1, SubUnitTypes.Nothing, -1, "=", 78845, dPartialPMValue, False)
    End If
    End Sub

End Class
