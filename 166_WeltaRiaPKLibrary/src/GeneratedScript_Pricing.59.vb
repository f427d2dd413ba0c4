' Computes price modifiers for one unit by reading answers from winProps and writing values into
' the unit's PriceModContainer, logging each change through AddPricingHistory. Two methods set a
' "Color Options" base price by looking up a pricing table by the containing unit's width within
' the price book in m_iPriceBookID. The other two scale modifiers already in the container by a
' fixed factor. They read the current value and write the product back, so they only give the
' intended result after the base values are set, and calling one twice on the same container
' compounds the factor.
Imports WeltaRia.Data
Imports WeltaRia.Interface
Imports WeltaRia.Object
Imports WeltaRia.Assemblig.Interface
Imports WeltaRia.Data.Interface

' NOTE: DO NOT USE TAB CHARACTERS IN THIS FILE


' **********************************************************************************************************************************
' --- ATTENTION --------- ATTENTION --------- ATTENTION --------- ATTENTION --------- ATTENTION ---------------------------------
'  THIS FILE IS IDENTICAL ON ALL PARADIGM PLUS VSA'S. A SEPARATE GENERATED FILE WILL BE CREATED FOR EACH VSA. ANY CHANGES MADE SHOULD
'  VERY CAREFULLY CONCIDER ALL OTHER VSA'S AND BE CHECKED IN USING THE "VSACheckin" VSA.
'**********************************************************************************************************************************


Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing
    'DO NOT CHANGE THESE MEMBERS
#If Not PocketPC Then
    ''' <summary>
    ''' Sets "Color Options" from the model and base color answers. At most one of the four lookups
    ''' below can run per call: the side blocks need side True, which excludes Embossed and Flat;
    ''' the garden blocks need exactly those two answers; and each pair splits on Tan versus Kaki.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB4_R60220(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer) 'Script Date: 10/21/2015 5:58:20 AM
        ' side is True unless the model answer contains "Garden" in any letter case or is
        ' "Embossed" or "Flat". A null or empty answer also counts as side.
        Dim side As Boolean
        ' IsNullOrEmpty guards the IndexOf call, which would throw on a null answer. The Embossed
        ' and Flat tests use VB string equality, which treats Nothing as empty and needs no guard.
        ' For example, "GARDEN" or "Garden Door" gives False.
        If ((Not String.IsNullOrEmpty(winProps.QV2_Garden_DoorModelAnswer)) AndAlso (winProps.QV2_Garden_DoorModelAnswer.IndexOf("Garden", StringComparison.InvariantCultureIgnoreCase) >= 0)) OrElse winProps.QV2_Garden_DoorModelAnswer = "Embossed" OrElse winProps.QV2_Garden_DoorModelAnswer = "Flat" Then
            side = False
        Else
            side = True
        End If
        ' An "Embossed" or "Flat" answer sets side to False, so only the garden block below
        ' sets "Color Options" for it.
        If side AndAlso winProps.QV27_BaseColor_BaseColorAnswer = "Tan" Then
            Dim mpValue As Single
            ' Width is the only lookup key here, and the "0" and zero arguments are the same in
            ' every lookup of this file, so the table name alone picks the price for a given
            ' width.
            Dim lookupValue As Single = winPMC.ContainingUnit.Width
            ' Door Color Base Price
            mpValue = DataAccess.LookupPricingDim("Slider Ren S2 Color Options Reg Door Tan", "0", lookupValue, 0, Nothing, m_iPriceBookID)
            ' The looked-up price is also passed to the history as its base value, so the record
            ' shows the same number that was set.
            Dim lookupValueBase As Single = mpValue
            winPMC.SetPriceModValue("Color Options", mpValue)
            ' The "=" marker records this as a set value, unlike the "x" records written by the
            ' scaling methods below.
            AddPricingHistory("Color Options", mpValue, iUnit, -1, -1, -1, "=", 38044, lookupValueBase, False)
        End If
        ' A Kaki base color reads the table named with Sandstone. Tan and Kaki exclude each other,
        ' so at most one of the two side blocks runs.
        If side AndAlso winProps.QV27_BaseColor_BaseColorAnswer = "Kaki" Then
            Dim mpValue As Single
            Dim lookupValue As Single = winPMC.ContainingUnit.Width
            ' Door Color Base Price
            mpValue = DataAccess.LookupPricingDim("Slider Ren S2 Color Options Reg Door Sandstone", "0", lookupValue, 0, Nothing, m_iPriceBookID)
            Dim lookupValueBase As Single = mpValue
            winPMC.SetPriceModValue("Color Options", mpValue)
            AddPricingHistory("Color Options", mpValue, iUnit, -1, -1, -1, "=", 38041, lookupValueBase, False)
        End If
        ' AndAlso binds tighter than OrElse, so this reads (Embossed and Tan) or (Flat and Tan). A
        ' model answer that merely contains "Garden" matches neither garden block, so this method
        ' leaves Color Options untouched for it.
        If winProps.QV2_Garden_DoorModelAnswer = "Embossed" AndAlso winProps.QV27_BaseColor_BaseColorAnswer = "Tan" OrElse winProps.QV2_Garden_DoorModelAnswer = "Flat" AndAlso winProps.QV27_BaseColor_BaseColorAnswer = "Tan" Then
            Dim mpValue As Single
            Dim lookupValue As Single = winPMC.ContainingUnit.Width
            ' Door Color Base Price
            mpValue = DataAccess.LookupPricingDim("Slider Ren S2 Color Options Garden Door Tan", "0", lookupValue, 0, Nothing, m_iPriceBookID)
            Dim lookupValueBase As Single = mpValue
            winPMC.SetPriceModValue("Color Options", mpValue)
            AddPricingHistory("Color Options", mpValue, iUnit, -1, -1, -1, "=", 38052, lookupValueBase, False)
        End If
        ' Same grouping as the Tan garden block, reading the Sandstone garden table for a Kaki
        ' base color.
        If winProps.QV2_Garden_DoorModelAnswer = "Embossed" AndAlso winProps.QV27_BaseColor_BaseColorAnswer = "Kaki" OrElse winProps.QV2_Garden_DoorModelAnswer = "Flat" AndAlso winProps.QV27_BaseColor_BaseColorAnswer = "Kaki" Then
            Dim mpValue As Single
            Dim lookupValue As Single = winPMC.ContainingUnit.Width
            ' Door Color Base Price
            mpValue = DataAccess.LookupPricingDim("Slider Ren S2 Color Options Garden Door Sandstone", "0", lookupValue, 0, Nothing, m_iPriceBookID)
            Dim lookupValueBase As Single = mpValue
            winPMC.SetPriceModValue("Color Options", mpValue)
            AddPricingHistory("Color Options", mpValue, iUnit, -1, -1, -1, "=", 38048, lookupValueBase, False)
        End If
    End Sub
    ''' <summary>
    ''' Sets "Color Options" from a table chosen by regular versus Embossed/Flat model and by Tan
    ''' versus Kaki base color, but only while both the model and base color questions are visible.
    ''' If either is hidden, no block runs and the container is left as it was. Unlike the method
    ''' above, a model containing "Garden" counts as regular here.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB4_R60211(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer) 'Script Date: 10/21/2015 5:58:20 AM
        ' A null model answer compares as empty in VB, so it passes both <> tests. It then takes
        ' the regular Tan table when the base color is Tan and both questions are visible.
        If winProps.QV2_Garden_DoorModelAnswer <> "Embossed" AndAlso IsVisible(winProps.Q2_Garden_DoorModel) AndAlso winProps.QV2_Garden_DoorModelAnswer <> "Flat" AndAlso IsVisible(winProps.Q2_Garden_DoorModel) AndAlso winProps.QV27_BaseColor_BaseColorAnswer = "Tan" AndAlso IsVisible(winProps.Q27_BaseColor_BaseColor) Then
            Dim mpValue As Single
            Dim lookupValue As Single = winPMC.ContainingUnit.Width
            ' Door Color Base Price
            mpValue = DataAccess.LookupPricingDim("Panel SL Ren S2 Color Option Tan Regular", "0", lookupValue, 0, Nothing, m_iPriceBookID)
            Dim lookupValueBase As Single = mpValue
            winPMC.SetPriceModValue("Color Options", mpValue)
            AddPricingHistory("Color Options", mpValue, iUnit, -1, -1, -1, "=", 60209, lookupValueBase, False)
        End If
        ' Tan and Kaki exclude each other, and these regular blocks exclude the Embossed/Flat
        ' blocks below, so at most one of the four lookups runs per call.
        If winProps.QV2_Garden_DoorModelAnswer <> "Embossed" AndAlso IsVisible(winProps.Q2_Garden_DoorModel) AndAlso winProps.QV2_Garden_DoorModelAnswer <> "Flat" AndAlso IsVisible(winProps.Q2_Garden_DoorModel) AndAlso winProps.QV27_BaseColor_BaseColorAnswer = "Kaki" AndAlso IsVisible(winProps.Q27_BaseColor_BaseColor) Then
            Dim mpValue As Single
            Dim lookupValue As Single = winPMC.ContainingUnit.Width
            ' Door Color Base Price
            mpValue = DataAccess.LookupPricingDim("Panel SL Ren S2 Color Option Sandstone Reg", "0", lookupValue, 0, Nothing, m_iPriceBookID)
            Dim lookupValueBase As Single = mpValue
            winPMC.SetPriceModValue("Color Options", mpValue)
            AddPricingHistory("Color Options", mpValue, iUnit, -1, -1, -1, "=", 60208, lookupValueBase, False)
        End If
        ' Because AndAlso binds tighter than OrElse, each side of the OrElse carries its own
        ' visibility checks. Both questions must therefore be visible whichever of Embossed or
        ' Flat matched.
        If winProps.QV2_Garden_DoorModelAnswer = "Embossed" AndAlso IsVisible(winProps.Q2_Garden_DoorModel) AndAlso winProps.QV27_BaseColor_BaseColorAnswer = "Tan" AndAlso IsVisible(winProps.Q27_BaseColor_BaseColor) OrElse winProps.QV2_Garden_DoorModelAnswer = "Flat" AndAlso IsVisible(winProps.Q2_Garden_DoorModel) AndAlso winProps.QV27_BaseColor_BaseColorAnswer = "Tan" AndAlso IsVisible(winProps.Q27_BaseColor_BaseColor) Then
            Dim mpValue As Single
            Dim lookupValue As Single = winPMC.ContainingUnit.Width
            ' Door Color Base Price
            mpValue = DataAccess.LookupPricingDim("Panel SL Ren S2 Color Option Tan Embossed", "0", lookupValue, 0, Nothing, m_iPriceBookID)
            Dim lookupValueBase As Single = mpValue
            winPMC.SetPriceModValue("Color Options", mpValue)
            AddPricingHistory("Color Options", mpValue, iUnit, -1, -1, -1, "=", 60207, lookupValueBase, False)
        End If
        If winProps.QV2_Garden_DoorModelAnswer = "Embossed" AndAlso IsVisible(winProps.Q2_Garden_DoorModel) AndAlso winProps.QV27_BaseColor_BaseColorAnswer = "Kaki" AndAlso IsVisible(winProps.Q27_BaseColor_BaseColor) OrElse winProps.QV2_Garden_DoorModelAnswer = "Flat" AndAlso IsVisible(winProps.Q2_Garden_DoorModel) AndAlso winProps.QV27_BaseColor_BaseColorAnswer = "Kaki" AndAlso IsVisible(winProps.Q27_BaseColor_BaseColor) Then
            Dim mpValue As Single
            Dim lookupValue As Single = winPMC.ContainingUnit.Width
            ' Door Color Base Price
            mpValue = DataAccess.LookupPricingDim("Panel SL Ren S2 Color Option Sandstone Emb", "0", lookupValue, 0, Nothing, m_iPriceBookID)
            Dim lookupValueBase As Single = mpValue
            winPMC.SetPriceModValue("Color Options", mpValue)
            AddPricingHistory("Color Options", mpValue, iUnit, -1, -1, -1, "=", 60206, lookupValueBase, False)
        End If
    End Sub
    ''' <summary>
    ''' Multiplies four trim modifiers by 1.35 on every call, since the condition is always True.
    ''' For example, a Brickmould value of 40 becomes 54, and a modifier at 0 stays 0.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB4_R59499(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer) 'Script Date: 10/21/2015 5:58:19 AM
        If True Then
            Dim mtValue As Single
            Dim purchasedValue As Single
            ' mtValue is reset to 0 before each modifier, so every product starts from the bare
            ' factor and no earlier result carries into the next one.
            mtValue = 0
            mtValue += 1.35F
            ' purchasedValue keeps the factor from before the multiply, so the history entry
            ' records 1.35 alongside the scaled result.
            purchasedValue = mtValue
            ' The current container value is read and then overwritten. A second call on the same
            ' container would give 1.35 squared, about 1.82 times the base.
            mtValue *= winPMC.GetPriceModValue("Brickmould")
            winPMC.SetPriceModValue("Brickmould", mtValue)
            AddPricingHistory("Brickmould", mtValue, iUnit, -1, -1, -1, "x", 59498, purchasedValue, False)
            mtValue = 0
            mtValue += 1.35F
            purchasedValue = mtValue
            mtValue *= winPMC.GetPriceModValue("Interior Capping")
            winPMC.SetPriceModValue("Interior Capping", mtValue)
            AddPricingHistory("Interior Capping", mtValue, iUnit, -1, -1, -1, "x", 59500, purchasedValue, False)
            mtValue = 0
            mtValue += 1.35F
            purchasedValue = mtValue
            mtValue *= winPMC.GetPriceModValue("Interior Frame Extension")
            winPMC.SetPriceModValue("Interior Frame Extension", mtValue)
            AddPricingHistory("Interior Frame Extension", mtValue, iUnit, -1, -1, -1, "x", 59501, purchasedValue, False)
            mtValue = 0
            mtValue += 1.35F
            purchasedValue = mtValue
            mtValue *= winPMC.GetPriceModValue("Interior PVC J Trim")
            winPMC.SetPriceModValue("Interior PVC J Trim", mtValue)
            AddPricingHistory("Interior PVC J Trim", mtValue, iUnit, -1, -1, -1, "x", 59502, purchasedValue, False)
        End If
    End Sub
    ''' <summary>
    ''' Doubles seven lock and hardware modifiers, but only when iBasePType equals 25; any other
    ''' value leaves them unchanged.
    ''' </summary>
    <JitInPKCaching>
    Private Sub GeneratePriceMods_PB4_R59942(ByVal wsProps As WindowSetInfo_PB4, ByVal winProps As WindowInfo_PB4, ByVal gaProps As GrilleAppInfo_PB4, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer) 'Script Date: 10/21/2015 5:58:19 AM
        If winProps.iBasePType = 25 Then
            Dim mtValue As Single
            Dim purchasedValue As Single
            mtValue = 0
            mtValue += 2
            purchasedValue = mtValue
            ' Same read-scale-write steps as the trim method. A Keylock value of 15 becomes 30,
            ' and the history gets factor 2, result 30 and the "x" marker.
            mtValue *= winPMC.GetPriceModValue("Keylock")
            winPMC.SetPriceModValue("Keylock", mtValue)
            AddPricingHistory("Keylock", mtValue, iUnit, -1, -1, -1, "x", 38738, purchasedValue, False)
            mtValue = 0
            mtValue += 2
            purchasedValue = mtValue
            mtValue *= winPMC.GetPriceModValue("D No Keylock")
            winPMC.SetPriceModValue("D No Keylock", mtValue)
            AddPricingHistory("D No Keylock", mtValue, iUnit, -1, -1, -1, "x", 59936, purchasedValue, False)
            mtValue = 0
            mtValue += 2
            purchasedValue = mtValue
            mtValue *= winPMC.GetPriceModValue("D With Keylock")
            winPMC.SetPriceModValue("D With Keylock", mtValue)
            AddPricingHistory("D With Keylock", mtValue, iUnit, -1, -1, -1, "x", 59937, purchasedValue, False)
            mtValue = 0
            mtValue += 2
            purchasedValue = mtValue
            mtValue *= winPMC.GetPriceModValue("Keyed Alike Price")
            winPMC.SetPriceModValue("Keyed Alike Price", mtValue)
            AddPricingHistory("Keyed Alike Price", mtValue, iUnit, -1, -1, -1, "x", 59938, purchasedValue, False)
            mtValue = 0
            mtValue += 2
            purchasedValue = mtValue
            mtValue *= winPMC.GetPriceModValue("Mortise 2 Pt")
            winPMC.SetPriceModValue("Mortise 2 Pt", mtValue)
            AddPricingHistory("Mortise 2 Pt", mtValue, iUnit, -1, -1, -1, "x", 59939, purchasedValue, False)
            mtValue = 0
            mtValue += 2
            purchasedValue = mtValue
            mtValue *= winPMC.GetPriceModValue("Mortise No Keylock")
            winPMC.SetPriceModValue("Mortise No Keylock", mtValue)
            AddPricingHistory("Mortise No Keylock", mtValue, iUnit, -1, -1, -1, "x", 59940, purchasedValue, False)
            mtValue = 0
            mtValue += 2
            purchasedValue = mtValue
            mtValue *= winPMC.GetPriceModValue("Mortise With Keylock")
            winPMC.SetPriceModValue("Mortise With Keylock", mtValue)
            ' Each modifier reads and writes only its own key, so the order of these seven steps
            ' does not change any result.
            AddPricingHistory("Mortise With Keylock", mtValue, iUnit, -1, -1, -1, "x", 59941, purchasedValue, False)
        End If
    End Sub
#End If
    'DO NOT CHANGE THESE MEMBERS
End Class
