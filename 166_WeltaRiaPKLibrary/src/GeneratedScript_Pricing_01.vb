' Computes per-window price modifiers for handle paint, two-colour paint and woodgrain staining
' from a window's configured answers. Each rule checks an answer string and, in most rules, also
' checks IsVisible on the matching question. Each rule that matches writes a value into the
' window's PriceModContainer under a named key and logs it with AddPricingHistory, passing iUnit
' and a rule number. A value is either a fixed 61 or a DataAccess.LookupPricingAttr result for a
' feature name, winProps.iPType, the paint answer and m_iPriceBookID, and the staining methods
' double that result. The handle-paint method calls GeneratePriceMods_PB7_R82981 after it has
' stored "Paint - Handle", so that method reads and lowers the value just written.
Imports System
Imports System.Windows.Forms
Imports System.Math
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Generated Pricing Methods -- Do not change or add lines before End Region"
    ''' <summary>
    ''' Prices handle painting and two-colour painting for one window. Its "Paint - Handle" rules
    ''' must run before the call to GeneratePriceMods_PB7_R82981, because that call subtracts from
    ''' the stored handle value.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64851(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' fBasePrice is the value stored in winPMC, and fFinalPrice is the amount passed as the
        ' last price argument of AddPricingHistory; in this method the two are always equal.
        Dim fBasePrice As Single
        Dim fFinalPrice As Single
        Dim sPType As String = ""
        Dim sPColor As String = ""
        Dim sPFeature As String = ""
        ' Matches when the visible lock-colour answer is one of four named colours and the visible
        ' handle-paint answer is "Yes"; each of the four branches repeats the same handle-paint
        ' test.
        If (((winProps.QV46_Hardware_LockColorAnswer = "Color Match") AndAlso IsVisible(winProps.Q46_Hardware_LockColor)) AndAlso ((winProps.QV51_ColorFinish_PaintMortiseHandleAnswer = "Yes") AndAlso IsVisible(winProps.Q51_ColorFinish_PaintMortiseHandle))) OrElse (((winProps.QV46_Hardware_LockColorAnswer = "White ext White Int") AndAlso IsVisible(winProps.Q46_Hardware_LockColor)) AndAlso ((winProps.QV51_ColorFinish_PaintMortiseHandleAnswer = "Yes") AndAlso IsVisible(winProps.Q51_ColorFinish_PaintMortiseHandle))) OrElse (((winProps.QV46_Hardware_LockColorAnswer = "Euro White Ext White Int") AndAlso IsVisible(winProps.Q46_Hardware_LockColor)) AndAlso ((winProps.QV51_ColorFinish_PaintMortiseHandleAnswer = "Yes") AndAlso IsVisible(winProps.Q51_ColorFinish_PaintMortiseHandle))) OrElse (((winProps.QV46_Hardware_LockColorAnswer = "Contemporary White Ext White Int") AndAlso IsVisible(winProps.Q46_Hardware_LockColor)) AndAlso ((winProps.QV51_ColorFinish_PaintMortiseHandleAnswer = "Yes") AndAlso IsVisible(winProps.Q51_ColorFinish_PaintMortiseHandle))) Then
            fBasePrice = 0.0F
            ' Adds the fixed 61 to zero, so the stored handle value is exactly 61.
            fBasePrice += 61
            fFinalPrice = fBasePrice
            'Set the price mod value for the current window.
            winPMC.SetPriceModValue("Paint - Handle", fBasePrice)
            AddPricingHistory("Paint - Handle", fBasePrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 89274, fFinalPrice, False)
        End If
        ' Covers the opposite case, where the lock colour is visible and none of the four colours
        ' is chosen. Together with the previous rule, any visible lock colour plus a visible "Yes"
        ' stores 61, while a hidden lock-colour question stores nothing here.
        If ((winProps.QV46_Hardware_LockColorAnswer <> "Color Match") AndAlso IsVisible(winProps.Q46_Hardware_LockColor)) AndAlso ((winProps.QV46_Hardware_LockColorAnswer <> "White ext White Int") AndAlso IsVisible(winProps.Q46_Hardware_LockColor)) AndAlso ((winProps.QV46_Hardware_LockColorAnswer <> "Euro White Ext White Int") AndAlso IsVisible(winProps.Q46_Hardware_LockColor)) AndAlso ((winProps.QV46_Hardware_LockColorAnswer <> "Contemporary White Ext White Int") AndAlso IsVisible(winProps.Q46_Hardware_LockColor)) AndAlso ((winProps.QV51_ColorFinish_PaintMortiseHandleAnswer = "Yes") AndAlso IsVisible(winProps.Q51_ColorFinish_PaintMortiseHandle)) Then
            fBasePrice = 0.0F
            fBasePrice += 61
            fFinalPrice = fBasePrice
            'Set the price mod value for the current window.
            winPMC.SetPriceModValue("Paint - Handle", fBasePrice)
            AddPricingHistory("Paint - Handle", fBasePrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 82345, fFinalPrice, False)
        End If
        ' Uses the same handle-paint test as the two rules above, so the follow-up adjustments
        ' only run after one of them has been able to store 61.
        If ((winProps.QV51_ColorFinish_PaintMortiseHandleAnswer = "Yes") AndAlso IsVisible(winProps.Q51_ColorFinish_PaintMortiseHandle)) Then
            GeneratePriceMods_PB7_R82981(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Cambered Top or Round Top doors price two-sided paint from the "Paint STYL 2 Sides"
        ' feature row, looked up by the window's type and paint colour.
        If (((winProps.QV38_Garden_DoorModelAnswer = "Cambered Top") AndAlso IsVisible(winProps.Q38_Garden_DoorModel)) OrElse ((winProps.QV38_Garden_DoorModelAnswer = "Round Top") AndAlso IsVisible(winProps.Q38_Garden_DoorModel))) Then
            sPType = winProps.iPType
            sPColor = winProps.QV48_ColorFinish_PaintAnswer
            sPFeature = "Paint STYL 2 Sides"
            ' The result is stored unchanged; the staining methods below double the same kind of
            ' lookup instead.
            fBasePrice = DataAccess.LookupPricingAttr(sPFeature, "0", sPType, sPColor, m_iPriceBookID)
            fFinalPrice = fBasePrice
            'Set the price mod value for the current window.
            winPMC.SetPriceModValue("Paint - 2 Different Colors", fBasePrice)
            AddPricingHistory("Paint - 2 Different Colors", fBasePrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 63878, fFinalPrice, False)
        End If
        ' AndAlso binds tighter than OrElse, so this reads as "none of the four door models" OR
        ' series 1, 19, 18 or 24. It has no IsVisible check, so a listed series matches even when
        ' it also matched the rule above, and both rules then set the same key, this one last.
        If (((winProps.QV38_Garden_DoorModelAnswer <> "Embossed") AndAlso (winProps.QV38_Garden_DoorModelAnswer <> "Flat") AndAlso (winProps.QV38_Garden_DoorModelAnswer <> "Cambered Top") AndAlso (winProps.QV38_Garden_DoorModelAnswer <> "Round Top") OrElse winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 18 OrElse winProps.iSeriesID = 24)) Then
            sPType = winProps.iPType
            sPColor = winProps.QV48_ColorFinish_PaintAnswer
            sPFeature = "Slider Paint - 2 sides"
            fBasePrice = DataAccess.LookupPricingAttr(sPFeature, "0", sPType, sPColor, m_iPriceBookID)
            fFinalPrice = fBasePrice
            'Set the price mod value for the current window.
            winPMC.SetPriceModValue("Paint - 2 Different Colors", fBasePrice)
            AddPricingHistory("Paint - 2 Different Colors", fBasePrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 63886, fFinalPrice, False)
        End If
        ' Embossed or Flat doors use the garden slider feature row. Because this rule runs last,
        ' it is the final write to "Paint - 2 Different Colors" when a series match also triggered
        ' the previous rule.
        If (((winProps.QV38_Garden_DoorModelAnswer = "Embossed") AndAlso IsVisible(winProps.Q38_Garden_DoorModel)) OrElse ((winProps.QV38_Garden_DoorModelAnswer = "Flat") AndAlso IsVisible(winProps.Q38_Garden_DoorModel))) Then
            sPType = winProps.iPType
            sPColor = winProps.QV48_ColorFinish_PaintAnswer
            sPFeature = "Slider Paint Garden - 2 Sides"
            fBasePrice = DataAccess.LookupPricingAttr(sPFeature, "0", sPType, sPColor, m_iPriceBookID)
            fFinalPrice = fBasePrice
            'Set the price mod value for the current window.
            winPMC.SetPriceModValue("Paint - 2 Different Colors", fBasePrice)
            AddPricingHistory("Paint - 2 Different Colors", fBasePrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 72828, fFinalPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Lowers the "Paint - Handle" value stored by GeneratePriceMods_PB7_R64851 when the lock
    ''' colour is "Color Match" and certain lock types are combined with certain interior or
    ''' exterior colours.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R82981(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim fBasePrice As Single
        Dim fFinalPrice As Single
        ' AndAlso binds tighter than OrElse, so this is (regular backplate, Color Match, brown
        ' interior) OR ("D" backplate, Color Match, brown interior). The doubled quotes put a
        ' literal quote around D in the answer text.
        If ((winProps.QV40_Hardware_LockTypeAnswer = "Standard w/ Regular Backplate") AndAlso IsVisible(winProps.Q40_Hardware_LockType)) AndAlso ((winProps.QV46_Hardware_LockColorAnswer = "Color Match") AndAlso IsVisible(winProps.Q46_Hardware_LockColor)) AndAlso ((winProps.QV49_ColorFinish_InteriorColorAnswer = "A-19 gentek commercial brown") AndAlso IsVisible(winProps.Q49_ColorFinish_InteriorColor)) OrElse ((winProps.QV40_Hardware_LockTypeAnswer = "Standard w/ ""D"" Backplate") AndAlso IsVisible(winProps.Q40_Hardware_LockType)) AndAlso ((winProps.QV46_Hardware_LockColorAnswer = "Color Match") AndAlso IsVisible(winProps.Q46_Hardware_LockColor)) AndAlso ((winProps.QV49_ColorFinish_InteriorColorAnswer = "A-19 gentek commercial brown") AndAlso IsVisible(winProps.Q49_ColorFinish_InteriorColor)) Then
            fBasePrice = 0.0F
            fBasePrice += 61
            fFinalPrice = fBasePrice
            ' Subtracts from whatever is currently stored. After the caller has stored 61, this
            ' gives 61 - 61 = 0.
            fBasePrice = winPMC.GetPriceModValue("Paint - Handle") - fBasePrice
            'Set the price mod value for the current window.
            winPMC.SetPriceModValue("Paint - Handle", fBasePrice)
            ' Records "-" as the operation, with fFinalPrice holding the 61 that was subtracted
            ' and fBasePrice holding the resulting stored value.
            AddPricingHistory("Paint - Handle", fBasePrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "-", 82980, fFinalPrice, False)
        End If
        ' This rule tests the exterior colour rather than the interior colour and is checked
        ' independently of the rule above. A "D" backplate with brown on both sides matches both
        ' rules, so the value drops twice: 61 - 61 = 0, then 0 - 61 = -61.
        If ((winProps.QV40_Hardware_LockTypeAnswer = "Standard w/ ""D"" Backplate") AndAlso IsVisible(winProps.Q40_Hardware_LockType)) AndAlso ((winProps.QV46_Hardware_LockColorAnswer = "Color Match") AndAlso IsVisible(winProps.Q46_Hardware_LockColor)) AndAlso ((winProps.QV50_ColorFinish_ExteriorColorAnswer = "A-19 gentek commercial brown") AndAlso IsVisible(winProps.Q50_ColorFinish_ExteriorColor)) OrElse ((winProps.QV40_Hardware_LockTypeAnswer = "Level 40 Handle w/ ""D"" Backplate") AndAlso IsVisible(winProps.Q40_Hardware_LockType)) AndAlso ((winProps.QV46_Hardware_LockColorAnswer = "Color Match") AndAlso IsVisible(winProps.Q46_Hardware_LockColor)) AndAlso ((winProps.QV50_ColorFinish_ExteriorColorAnswer = "A-23 gentek black") AndAlso IsVisible(winProps.Q50_ColorFinish_ExteriorColor)) Then
            fBasePrice = 0.0F
            fBasePrice += 61
            fFinalPrice = fBasePrice
            ' Reads the value again, so it includes any subtraction already made by the first rule
            ' in this method.
            fBasePrice = winPMC.GetPriceModValue("Paint - Handle") - fBasePrice
            'Set the price mod value for the current window.
            winPMC.SetPriceModValue("Paint - Handle", fBasePrice)
            AddPricingHistory("Paint - Handle", fBasePrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "-", 82972, fFinalPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Prices one-sided woodgrain staining under "Woodgrain Staining - 1 Side". The feature row is
    ''' picked by door model or series, and each looked-up price is doubled.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R72376(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim fBasePrice As Single
        Dim fFinalPrice As Single
        Dim sPType As String = ""
        Dim sPColor As String = ""
        Dim sPFeature As String = ""
        ' Only this rule and the Embossed/Flat rule check that the door-model question is visible.
        If (((winProps.QV38_Garden_DoorModelAnswer = "Cambered Top") AndAlso IsVisible(winProps.Q38_Garden_DoorModel)) OrElse ((winProps.QV38_Garden_DoorModelAnswer = "Round Top") AndAlso IsVisible(winProps.Q38_Garden_DoorModel))) Then
            sPType = winProps.iPType
            sPColor = winProps.QV48_ColorFinish_PaintAnswer
            sPFeature = "Paint STYL 1 Side"
            fBasePrice = DataAccess.LookupPricingAttr(sPFeature, "0", sPType, sPColor, m_iPriceBookID)
            ' Doubles the one-side lookup, so a looked-up 25 is stored and logged as 50.
            fBasePrice = fBasePrice * 2
            fFinalPrice = fBasePrice
            'Set the price mod value for the current window.
            winPMC.SetPriceModValue("Woodgrain Staining - 1 Side", fBasePrice)
            AddPricingHistory("Woodgrain Staining - 1 Side", fBasePrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 72820, fFinalPrice, False)
        End If
        ' Embossed or Flat doors use the garden slider one-side feature row.
        If (((winProps.QV38_Garden_DoorModelAnswer = "Embossed") AndAlso IsVisible(winProps.Q38_Garden_DoorModel)) OrElse ((winProps.QV38_Garden_DoorModelAnswer = "Flat") AndAlso IsVisible(winProps.Q38_Garden_DoorModel))) Then
            sPType = winProps.iPType
            sPColor = winProps.QV48_ColorFinish_PaintAnswer
            sPFeature = "Slider Paint Garden - 1 side"
            fBasePrice = DataAccess.LookupPricingAttr(sPFeature, "0", sPType, sPColor, m_iPriceBookID)
            fBasePrice = fBasePrice * 2
            fFinalPrice = fBasePrice
            'Set the price mod value for the current window.
            winPMC.SetPriceModValue("Woodgrain Staining - 1 Side", fBasePrice)
            AddPricingHistory("Woodgrain Staining - 1 Side", fBasePrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 72821, fFinalPrice, False)
        End If
        ' Series 1, 19 or 18 always matches this rule, and so does any door model other than the
        ' four named ones, whether or not its question is visible. Because it runs last, its write
        ' is the final one for this key when another rule also matched.
        If (winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 18 OrElse ((winProps.QV38_Garden_DoorModelAnswer <> "Embossed") AndAlso (winProps.QV38_Garden_DoorModelAnswer <> "Flat") AndAlso (winProps.QV38_Garden_DoorModelAnswer <> "Cambered Top") AndAlso (winProps.QV38_Garden_DoorModelAnswer <> "Round Top"))) Then
            sPType = winProps.iPType
            sPColor = winProps.QV48_ColorFinish_PaintAnswer
            sPFeature = "Slider Paint - 1 Side"
            fBasePrice = DataAccess.LookupPricingAttr(sPFeature, "0", sPType, sPColor, m_iPriceBookID)
            fBasePrice = fBasePrice * 2
            fFinalPrice = fBasePrice
            'Set the price mod value for the current window.
            winPMC.SetPriceModValue("Woodgrain Staining - 1 Side", fBasePrice)
            AddPricingHistory("Woodgrain Staining - 1 Side", fBasePrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 72822, fFinalPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Prices two-sided woodgrain staining under "Woodgrain Staining - 2 Sides", using the same
    ''' door-model and series choices as the one-side method but with two-sided feature rows, and
    ''' doubles each lookup.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R72379(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim fBasePrice As Single
        Dim fFinalPrice As Single
        Dim sPType As String = ""
        Dim sPColor As String = ""
        Dim sPFeature As String = ""
        If (((winProps.QV38_Garden_DoorModelAnswer = "Cambered Top") AndAlso IsVisible(winProps.Q38_Garden_DoorModel)) OrElse ((winProps.QV38_Garden_DoorModelAnswer = "Round Top") AndAlso IsVisible(winProps.Q38_Garden_DoorModel))) Then
            sPType = winProps.iPType
            sPColor = winProps.QV48_ColorFinish_PaintAnswer
            sPFeature = "Paint STYL 2 Sides"
            ' The stored value is twice the two-sided paint price; for example, a lookup of 40
            ' stores 80.
            fBasePrice = DataAccess.LookupPricingAttr(sPFeature, "0", sPType, sPColor, m_iPriceBookID)
            fBasePrice = fBasePrice * 2
            fFinalPrice = fBasePrice
            'Set the price mod value for the current window.
            winPMC.SetPriceModValue("Woodgrain Staining - 2 Sides", fBasePrice)
            AddPricingHistory("Woodgrain Staining - 2 Sides", fBasePrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 72823, fFinalPrice, False)
        End If
        ' Same grouping as the other series rules: either none of the four door models, or series
        ' 1, 19 or 18. Series 24 is not in this list.
        If (((winProps.QV38_Garden_DoorModelAnswer <> "Embossed") AndAlso (winProps.QV38_Garden_DoorModelAnswer <> "Flat") AndAlso (winProps.QV38_Garden_DoorModelAnswer <> "Cambered Top") AndAlso (winProps.QV38_Garden_DoorModelAnswer <> "Round Top") OrElse winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 18)) Then
            sPType = winProps.iPType
            sPColor = winProps.QV48_ColorFinish_PaintAnswer
            sPFeature = "Slider Paint - 2 sides"
            fBasePrice = DataAccess.LookupPricingAttr(sPFeature, "0", sPType, sPColor, m_iPriceBookID)
            fBasePrice = fBasePrice * 2
            fFinalPrice = fBasePrice
            'Set the price mod value for the current window.
            winPMC.SetPriceModValue("Woodgrain Staining - 2 Sides", fBasePrice)
            AddPricingHistory("Woodgrain Staining - 2 Sides", fBasePrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 72824, fFinalPrice, False)
        End If
        ' Runs after the series rule, so for an Embossed or Flat door in a listed series, this
        ' garden value is the last one written to the key.
        If (((winProps.QV38_Garden_DoorModelAnswer = "Embossed") AndAlso IsVisible(winProps.Q38_Garden_DoorModel)) OrElse ((winProps.QV38_Garden_DoorModelAnswer = "Flat") AndAlso IsVisible(winProps.Q38_Garden_DoorModel))) Then
            sPType = winProps.iPType
            sPColor = winProps.QV48_ColorFinish_PaintAnswer
            sPFeature = "Slider Paint Garden - 2 Sides"
            fBasePrice = DataAccess.LookupPricingAttr(sPFeature, "0", sPType, sPColor, m_iPriceBookID)
            fBasePrice = fBasePrice * 2
            fFinalPrice = fBasePrice
            'Set the price mod value for the current window.
            winPMC.SetPriceModValue("Woodgrain Staining - 2 Sides", fBasePrice)
            AddPricingHistory("Woodgrain Staining - 2 Sides", fBasePrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 72825, fFinalPrice, False)
        End If
    End Sub
    ''' <summary>
    ''' Prices two-colour woodgrain staining under "Woodgrain Staining - 2 Different Colors" from
    ''' doubled slider paint lookups.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R72380(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim fBasePrice As Single
        Dim fFinalPrice As Single
        Dim sPType As String = ""
        Dim sPColor As String = ""
        Dim sPFeature As String = ""
        ' For Embossed or Flat doors, this block does the same lookup, doubling and set twice, and
        ' logs each pass with its own rule number, 63887 and then 72826.
        If (((winProps.QV38_Garden_DoorModelAnswer = "Embossed") AndAlso IsVisible(winProps.Q38_Garden_DoorModel)) OrElse ((winProps.QV38_Garden_DoorModelAnswer = "Flat") AndAlso IsVisible(winProps.Q38_Garden_DoorModel))) Then
            sPType = winProps.iPType
            sPColor = winProps.QV48_ColorFinish_PaintAnswer
            sPFeature = "Slider Paint Garden - 2 Sides"
            fBasePrice = DataAccess.LookupPricingAttr(sPFeature, "0", sPType, sPColor, m_iPriceBookID)
            fBasePrice = fBasePrice * 2
            fFinalPrice = fBasePrice
            'Set the price mod value for the current window.
            winPMC.SetPriceModValue("Woodgrain Staining - 2 Different Colors", fBasePrice)
            AddPricingHistory("Woodgrain Staining - 2 Different Colors", fBasePrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 63887, fFinalPrice, False)
            ' Repeats the same lookup and set with the same inputs, so the stored value is
            ' unchanged and only a second history entry is added.
            sPType = winProps.iPType
            sPColor = winProps.QV48_ColorFinish_PaintAnswer
            sPFeature = "Slider Paint Garden - 2 Sides"
            fBasePrice = DataAccess.LookupPricingAttr(sPFeature, "0", sPType, sPColor, m_iPriceBookID)
            fBasePrice = fBasePrice * 2
            fFinalPrice = fBasePrice
            'Set the price mod value for the current window.
            winPMC.SetPriceModValue("Woodgrain Staining - 2 Different Colors", fBasePrice)
            AddPricingHistory("Woodgrain Staining - 2 Different Colors", fBasePrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 72826, fFinalPrice, False)
        End If
        ' The series rule runs after the garden rule, so for an Embossed or Flat door in series 1,
        ' 19 or 18, the non-garden two-sided price is the value that ends up stored.
        If (((winProps.QV38_Garden_DoorModelAnswer <> "Embossed") AndAlso (winProps.QV38_Garden_DoorModelAnswer <> "Flat") AndAlso (winProps.QV38_Garden_DoorModelAnswer <> "Cambered Top") AndAlso (winProps.QV38_Garden_DoorModelAnswer <> "Round Top") OrElse winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 18)) Then
            sPType = winProps.iPType
            sPColor = winProps.QV48_ColorFinish_PaintAnswer
            sPFeature = "Slider Paint - 2 sides"
            fBasePrice = DataAccess.LookupPricingAttr(sPFeature, "0", sPType, sPColor, m_iPriceBookID)
            fBasePrice = fBasePrice * 2
            fFinalPrice = fBasePrice
            'Set the price mod value for the current window.
            winPMC.SetPriceModValue("Woodgrain Staining - 2 Different Colors", fBasePrice)
            AddPricingHistory("Woodgrain Staining - 2 Different Colors", fBasePrice, iUnit, -1, WeltaRia.SubUnitTypes.NotSpecified, -1, "=", 72827, fFinalPrice, False)
        End If
    End Sub

#End Region
#Region " Purposeful Placeholders for Pricing Methods -- DO NOT DELETE.  Used by system for placement of generated methods. "

    '--- PricingStartPlaceHolder_PB7



    '--- PricingEndPlaceHolder_PB7

#End Region

End Class
