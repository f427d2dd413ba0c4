' Computes price modifiers for one unit. Each method takes the same five arguments and reads the
' unit's option answers from winProps. Results are written into winPMC under named modifiers, and
' each written value is also logged through AddPricingHistory. Some methods only dispatch: they
' pick a pricing method by series ID or product type. The others either look up a width-based
' amount in the current price book (m_iPriceBookID) or set a fixed amount. The last method reads a
' modifier it wrote earlier and adds to it, so the order of its writes matters.
Imports System.Math
Imports WeltaRia.Data
Imports WeltaRia.SharedTypes
Imports System.Security.Cryptography
Imports WeltaRia.VSASerialization
Imports WeltaRia.VSAXMLExport

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Prices the interior J trim for the series that have no series-specific trim table. The "3
    ''' sides" and "4 Sides" branches test the same answer against different literals. At most one
    ''' of them fires, and each writes the same modifier name, "Interior PVC J Trim". If neither
    ''' answer matches, winPMC is left untouched.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77215(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        '-------'-------'-------'-------'-------'-------'
        'Line Number: 77215
        'Q17_Frame_InteriorPVCJTrim34
        'Condition: (Q17_Frame_InteriorPVCJTrim34Answer = "3 sides")
        'A1  PriceModifiers
        '3 Sides
        Dim myValue As Single, myBasePrice As Single
        If (winProps.QV17_Frame_InteriorPVCJTrim34Answer = "3 sides") Then
            ' The lookup is keyed by the containing unit's width. The pricing is therefore by
            ' size, not a flat charge.
            myBasePrice = winPMC.ContainingUnit.Width
            ' The table name selects the 3-sided moulding table. The "0" key and the 0 argument
            ' are passed unchanged. NoRound asks for the value unrounded. The result comes from
            ' the price book identified by m_iPriceBookID.
            myValue = Me.DataAccess.LookupPricingDim("Slider PVC Int J moulding 3-4 3 sides", "0", myBasePrice, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            ' myBasePrice is overwritten with the looked-up value. The history entry below
            ' therefore records the same number as both its value and its base, for example 42.5
            ' and 42.5, rather than the width.
            myBasePrice = myValue
            'Set the PriceModValue
            winPMC.SetPriceModValue("Interior PVC J Trim", myValue)
            'Pricing History Statement
            AddPricingHistory("Interior PVC J Trim", myValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 77969, myBasePrice, False)
        End If
        '4 Sides
        If (winProps.QV17_Frame_InteriorPVCJTrim34Answer = "4 Sides") Then
            myBasePrice = winPMC.ContainingUnit.Width
            myValue = Me.DataAccess.LookupPricingDim("Slider PVC Int J moulding 3-4 4 sides", "0", myBasePrice, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            myBasePrice = myValue
            'Set the PriceModValue
            winPMC.SetPriceModValue("Interior PVC J Trim", myValue)
            'Pricing History Statement
            AddPricingHistory("Interior PVC J Trim", myValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 77970, myBasePrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Routes J trim pricing by series ID. Series 5 and 4 go to R77193, and series 19, 2 and 6 go
    ''' to R77194. Any other series gets no J trim modifier from this method.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77216(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        '-------'-------'-------'-------'-------'-------'
        'Line Number: 77216
        'Q17_Frame_InteriorPVCJTrim34
        'Condition: ((winProps.iSeriesID = 5)) OR ((winProps.iSeriesID = 4))
        'A4  LineItemLevel_Script
        If (winProps.iSeriesID = 5) OrElse (winProps.iSeriesID = 4) Then
            ' Series 4 and 5 use the "Panel SL Ren S2" trim tables.
            GeneratePriceMods_PB9_R77193(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' The two series tests are disjoint, so at most one pricing method runs for a given unit.
        If (winProps.iSeriesID = 19) OrElse (winProps.iSeriesID = 2) OrElse (winProps.iSeriesID = 6) Then
            GeneratePriceMods_PB9_R77194(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Same shape as R77215, but the lookups use the "Panel SL Ren S2 Interior J" 3-sided and
    ''' 4-sided tables. Because the modifier name is shared with R77194, whichever of these methods
    ''' runs last for a unit determines the stored "Interior PVC J Trim" value.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77193(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        '-------'-------'-------'-------'-------'-------'
        'Line Number: 77193
        'Q17_Frame_InteriorPVCJTrim34
        'Condition: (Q17_Frame_InteriorPVCJTrim34Answer = "3 sides")
        'A1  PriceModifiers
        '3 sides
        Dim myValue As Single, myBasePrice As Single
        If (winProps.QV17_Frame_InteriorPVCJTrim34Answer = "3 sides") Then
            myBasePrice = winPMC.ContainingUnit.Width
            myValue = Me.DataAccess.LookupPricingDim("Panel SL Ren S2 Interior J 3 Sd", "0", myBasePrice, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            myBasePrice = myValue
            'Set the PriceModValue
            winPMC.SetPriceModValue("Interior PVC J Trim", myValue)
            'Pricing History Statement
            AddPricingHistory("Interior PVC J Trim", myValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78165, myBasePrice, False)
        End If
        '4 Sides
        If (winProps.QV17_Frame_InteriorPVCJTrim34Answer = "4 Sides") Then
            myBasePrice = winPMC.ContainingUnit.Width
            myValue = Me.DataAccess.LookupPricingDim("Panel SL Ren S2 Interior J 4 Sd", "0", myBasePrice, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            myBasePrice = myValue
            'Set the PriceModValue
            winPMC.SetPriceModValue("Interior PVC J Trim", myValue)
            'Pricing History Statement
            AddPricingHistory("Interior PVC J Trim", myValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78166, myBasePrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Prices J trim from the "Panel SL Wide Sash" tables. It is reached from R77216 for series 19,
    ''' 2 and 6. Like the other trim methods, it reads the width, stores the looked-up value as both
    ''' value and base, and records it with the "=" operator.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77194(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        '-------'-------'-------'-------'-------'-------'
        'Line Number: 77194
        'Q17_Frame_InteriorPVCJTrim34
        'Condition: (Q17_Frame_InteriorPVCJTrim34Answer = "3 sides")
        'A1  PriceModifiers
        '3 Sides
        Dim myValue As Single, myBasePrice As Single
        If (winProps.QV17_Frame_InteriorPVCJTrim34Answer = "3 sides") Then
            myBasePrice = winPMC.ContainingUnit.Width
            myValue = Me.DataAccess.LookupPricingDim("Panel SL Wide Sash Int J 3 Sides", "0", myBasePrice, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            myBasePrice = myValue
            'Set the PriceModValue
            winPMC.SetPriceModValue("Interior PVC J Trim", myValue)
            'Pricing History Statement
            AddPricingHistory("Interior PVC J Trim", myValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78167, myBasePrice, False)
        End If
        '4 Sides
        If (winProps.QV17_Frame_InteriorPVCJTrim34Answer = "4 Sides") Then
            myBasePrice = winPMC.ContainingUnit.Width
            myValue = Me.DataAccess.LookupPricingDim("Panel SL Wide Sash Int J 4 Sides", "0", myBasePrice, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            myBasePrice = myValue
            'Set the PriceModValue
            winPMC.SetPriceModValue("Interior PVC J Trim", myValue)
            'Pricing History Statement
            AddPricingHistory("Interior PVC J Trim", myValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78168, myBasePrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Routes garden panel pricing by product type. Sliding doors go to the double-panel tables
    ''' (R77233), swing doors to the triple tables (R77234), and French swing doors to the quad
    ''' tables (R77235). Other product types get nothing here.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77217(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        '-------'-------'-------'-------'-------'-------'
        'Line Number: 77217
        'Q20_Garden_DoorModel
        'Condition: (winProps.iPType = ProductTypes.PatioDoorSliding)
        'A4  LineItemLevel_Script
        If (winProps.iPType = ProductTypes.PatioDoorSliding) Then
            ' Each product type matches only one of these tests, so at most one of the three
            ' pricing methods runs.
            GeneratePriceMods_PB9_R77233(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If (winProps.iPType = ProductTypes.PatioDoorSwing) Then
            GeneratePriceMods_PB9_R77234(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If (winProps.iPType = ProductTypes.PatioDoorFrenchSwing) Then
            GeneratePriceMods_PB9_R77235(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Prices the garden panel for sliding doors from the "dbl" tables. "Flat" and "Embossed"
    ''' answers write different modifier names, "Garden Panel" and "Embossed Garden Panel". Both
    ''' branches also require the door model question to be visible. A hidden question therefore
    ''' adds no panel charge, whatever answer it still holds.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77233(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        '-------'-------'-------'-------'-------'-------'
        'Line Number: 77233
        'Q20_Garden_DoorModel
        'Condition: (Q20_Garden_DoorModelAnswer = "Flat") AND (IsVisible("Q20_Garden_DoorModel"))
        'A1  PriceModifiers
        Dim myValue As Single, myBasePrice As Single
        ' The visibility check comes after the answer test, and AndAlso short-circuits it.
        ' IsVisible is therefore only consulted when the answer matches.
        If (winProps.QV20_Garden_DoorModelAnswer = "Flat") AndAlso (IsVisible(winProps.Q20_Garden_DoorModel)) Then
            myBasePrice = winPMC.ContainingUnit.Width
            myValue = Me.DataAccess.LookupPricingDim("Slider Ren S2 Garden Panel Flat dbl", "0", myBasePrice, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            myBasePrice = myValue
            'Set the PriceModValue
            winPMC.SetPriceModValue("Garden Panel", myValue)
            'Pricing History Statement
            AddPricingHistory("Garden Panel", myValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 79022, myBasePrice, False)
        End If
        ' The answers are mutually exclusive, so only one of the two modifier names gets a value
        ' for a unit.
        If (winProps.QV20_Garden_DoorModelAnswer = "Embossed") AndAlso (IsVisible(winProps.Q20_Garden_DoorModel)) Then
            myBasePrice = winPMC.ContainingUnit.Width
            myValue = Me.DataAccess.LookupPricingDim("Slider Ren S2 Garden Panel Embossed dbl", "0", myBasePrice, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            myBasePrice = myValue
            'Set the PriceModValue
            winPMC.SetPriceModValue("Embossed Garden Panel", myValue)
            'Pricing History Statement
            AddPricingHistory("Embossed Garden Panel", myValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 79023, myBasePrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Triple-panel counterpart of R77233, reached for swing doors. It uses the same answer and
    ''' visibility rules and the same two modifier names, but reads the "Tripl"/"tripl" tables.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77234(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        '-------'-------'-------'-------'-------'-------'
        'Line Number: 77234
        'Q20_Garden_DoorModel
        'Condition: (Q20_Garden_DoorModelAnswer = "Embossed") AND (IsVisible("Q20_Garden_DoorModel"))
        'A1  PriceModifiers
        Dim myValue As Single, myBasePrice As Single
        ' An embossed answer prices the unit's width against the embossed triple table.
        If (winProps.QV20_Garden_DoorModelAnswer = "Embossed") AndAlso (IsVisible(winProps.Q20_Garden_DoorModel)) Then
            myBasePrice = winPMC.ContainingUnit.Width
            myValue = Me.DataAccess.LookupPricingDim("Slider Ren S2 Garden Panel Embossed Tripl", "0", myBasePrice, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            myBasePrice = myValue
            'Set the PriceModValue
            winPMC.SetPriceModValue("Embossed Garden Panel", myValue)
            'Pricing History Statement
            AddPricingHistory("Embossed Garden Panel", myValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 79024, myBasePrice, False)
        End If
        If (winProps.QV20_Garden_DoorModelAnswer = "Flat") AndAlso (IsVisible(winProps.Q20_Garden_DoorModel)) Then
            myBasePrice = winPMC.ContainingUnit.Width
            myValue = Me.DataAccess.LookupPricingDim("Slider Ren S2 Garden Panel Flat tripl", "0", myBasePrice, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            myBasePrice = myValue
            'Set the PriceModValue
            winPMC.SetPriceModValue("Garden Panel", myValue)
            'Pricing History Statement
            AddPricingHistory("Garden Panel", myValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 79025, myBasePrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Quad-panel counterpart, reached for French swing doors. Each branch looks up its own quad
    ''' table by width and writes either "Garden Panel" or "Embossed Garden Panel".
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77235(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        '-------'-------'-------'-------'-------'-------'
        'Line Number: 77235
        'Q20_Garden_DoorModel
        'Condition: (Q20_Garden_DoorModelAnswer = "Embossed") AND (IsVisible("Q20_Garden_DoorModel"))
        'A1  PriceModifiers
        Dim myValue As Single, myBasePrice As Single
        If (winProps.QV20_Garden_DoorModelAnswer = "Embossed") AndAlso (IsVisible(winProps.Q20_Garden_DoorModel)) Then
            myBasePrice = winPMC.ContainingUnit.Width
            myValue = Me.DataAccess.LookupPricingDim("Slider Ren S2 Garden Panel Embossed Quad", "0", myBasePrice, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            myBasePrice = myValue
            'Set the PriceModValue
            winPMC.SetPriceModValue("Embossed Garden Panel", myValue)
            'Pricing History Statement
            AddPricingHistory("Embossed Garden Panel", myValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 79026, myBasePrice, False)
        End If
        If (winProps.QV20_Garden_DoorModelAnswer = "Flat") AndAlso (IsVisible(winProps.Q20_Garden_DoorModel)) Then
            myBasePrice = winPMC.ContainingUnit.Width
            myValue = Me.DataAccess.LookupPricingDim("Slider Ren S2 Garden Panel Flat quad", "0", myBasePrice, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            myBasePrice = myValue
            'Set the PriceModValue
            winPMC.SetPriceModValue("Garden Panel", myValue)
            'Pricing History Statement
            AddPricingHistory("Garden Panel", myValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 79027, myBasePrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Routes garden panel pricing for series 5 and 4 only. This routing is independent of the
    ''' product-type routing in R77217. A unit that passes both can have the same modifier written
    ''' twice, and the later write replaces the earlier value.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77218(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        '-------'-------'-------'-------'-------'-------'
        'Line Number: 77218
        'Q20_Garden_DoorModel
        'Condition: ((winProps.iSeriesID = 5)) OR ((winProps.iSeriesID = 4))
        'A4  LineItemLevel_Script
        If (winProps.iSeriesID = 5) OrElse (winProps.iSeriesID = 4) Then
            ' R77236 uses the same "dbl" tables as the sliding-door path, but logs its entries
            ' with different history numbers.
            GeneratePriceMods_PB9_R77236(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Prices the double garden panel for series 4 and 5. It follows the R77233 rules: the answer
    ''' must match exactly, the question must be visible, and the width is looked up.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77236(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        '-------'-------'-------'-------'-------'-------'
        'Line Number: 77236
        'Q20_Garden_DoorModel
        'Condition: (Q20_Garden_DoorModelAnswer = "Embossed") AND (IsVisible("Q20_Garden_DoorModel"))
        'A1  PriceModifiers
        Dim myValue As Single, myBasePrice As Single
        If (winProps.QV20_Garden_DoorModelAnswer = "Embossed") AndAlso (IsVisible(winProps.Q20_Garden_DoorModel)) Then
            myBasePrice = winPMC.ContainingUnit.Width
            myValue = Me.DataAccess.LookupPricingDim("Slider Ren S2 Garden Panel Embossed dbl", "0", myBasePrice, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            myBasePrice = myValue
            'Set the PriceModValue
            winPMC.SetPriceModValue("Embossed Garden Panel", myValue)
            'Pricing History Statement
            AddPricingHistory("Embossed Garden Panel", myValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78169, myBasePrice, False)
        End If
        If (winProps.QV20_Garden_DoorModelAnswer = "Flat") AndAlso (IsVisible(winProps.Q20_Garden_DoorModel)) Then
            myBasePrice = winPMC.ContainingUnit.Width
            myValue = Me.DataAccess.LookupPricingDim("Slider Ren S2 Garden Panel Flat dbl", "0", myBasePrice, 0, PricingReturnCodes.NoRound, m_iPriceBookID)
            myBasePrice = myValue
            'Set the PriceModValue
            winPMC.SetPriceModValue("Garden Panel", myValue)
            'Pricing History Statement
            AddPricingHistory("Garden Panel", myValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 78170, myBasePrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Prices mortise lock options, with a fixed amount instead of a table lookup. The outer test
    ''' applies first. It requires a non-empty lock answer containing "Mortise" in any letter case,
    ''' and a visible lock question. Only then are the two inner options checked, independently of
    ''' each other.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77219(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        '-------'-------'-------'-------'-------'-------'
        'Line Number: 77219
        'Q14_Hardware_LockType
        'Condition: (Q14_Hardware_LockTypeAnswer IsNot Nothing AndAlso Q14_Hardware_LockTypeAnswer.IndexOf("Mortise", StringComparison.InvariantCultureIgnoreCase) >= 0) AND (IsVisible("Q14_Hardware_LockType"))
        'A1  PriceModifiers
        Dim myValue As Single, myBasePrice As Single
        ' String.IsNullOrEmpty guards IndexOf. A Nothing answer skips the block instead of
        ' throwing, and an empty answer is skipped as well.
        If (Not String.IsNullOrEmpty(winProps.QV14_Hardware_LockTypeAnswer) AndAlso winProps.QV14_Hardware_LockTypeAnswer.IndexOf("Mortise", StringComparison.InvariantCultureIgnoreCase) >= 0) AndAlso (IsVisible(winProps.Q14_Hardware_LockType)) Then
            ' This test depends on a second question, the keyed option. It writes a zero-valued
            ' "Mortise No Keylock" modifier, so the choice is recorded without adding cost.
            If (winProps.QV15_Hardware_KeyedOptionAnswer = "No Key Lock") AndAlso (IsVisible(winProps.Q15_Hardware_KeyedOption)) Then
                myBasePrice = 0
                myValue = myBasePrice
                'Set the PriceModValue
                winPMC.SetPriceModValue("Mortise No Keylock", myValue)
                'Pricing History Statement
                AddPricingHistory("Mortise No Keylock", myValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 79028, myBasePrice, False)
            End If
            ' This is an exact match, unlike the case-insensitive substring test above. An answer
            ' such as "mortise two point" passes the outer test but not this one.
            If (winProps.QV14_Hardware_LockTypeAnswer = "Mortise Two Point") AndAlso (IsVisible(winProps.Q14_Hardware_LockType)) Then
                myBasePrice = 0
                ' Fixed charge. Starting from 0 and adding 539 gives 539, which is stored as both
                ' value and base. Both inner branches can fire for one unit, because they write
                ' different modifier names.
                myBasePrice += 539
                myValue = myBasePrice
                'Set the PriceModValue
                winPMC.SetPriceModValue("Mortise 2 Pt", myValue)
                'Pricing History Statement
                AddPricingHistory("Mortise 2 Pt", myValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 79031, myBasePrice, False)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Sets the exterior frame extension charge by door type, then may add a sill surcharge on top
    ''' of it. The surcharge step reads the value written a moment earlier. It must therefore run
    ''' after the first two blocks, or it would add to a stale or unset modifier.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R84360(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        '-------'-------'-------'-------'-------'-------'
        'Line Number: 84360
        'Q3_FrameHeight
        'Condition: (winProps.iPType = ProductTypes.PatioDoorSliding)
        'A1  PriceModifiers
        Dim myValue As Single, myBasePrice As Single
        ' A sliding door gets a fixed 441.
        If (winProps.iPType = ProductTypes.PatioDoorSliding) Then
            myBasePrice = 0
            myBasePrice += 441
            myValue = myBasePrice
            'Set the PriceModValue
            winPMC.SetPriceModValue("Exterior Frame Extension", myValue)
            'Pricing History Statement
            AddPricingHistory("Exterior Frame Extension", myValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 84359, myBasePrice, False)
        End If
        ' Swing and French swing doors share a fixed 588. The product-type tests are disjoint, so
        ' only one of the two base amounts is written.
        If (winProps.iPType = ProductTypes.PatioDoorSwing) OrElse (winProps.iPType = ProductTypes.PatioDoorFrenchSwing) Then
            myBasePrice = 0
            myBasePrice += 588
            myValue = myBasePrice
            'Set the PriceModValue
            winPMC.SetPriceModValue("Exterior Frame Extension", myValue)
            'Pricing History Statement
            AddPricingHistory("Exterior Frame Extension", myValue, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 84361, myBasePrice, False)
        End If
        'Add PVC sills in new exterior frame extension
        Dim bCondition As Boolean = (winProps.DV3_FrameHeightValue > 81.188F) AndAlso (IsVisible(winProps.D3_FrameHeightFree))
        ' First case: the frame height exceeds 81.188 and the free height field is visible. This
        ' case applies only when the sills are not all PVC.
        If bCondition Then
            ' The "IsAllPVCSill" custom condition is evaluated at most once per winProps. After
            ' the first call its result is cached in CF_IsAllPVCSill, and the CFNotSet flag is
            ' cleared. Both places below reuse the cached result.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' An all-PVC unit drops out of the first case here. It is re-tested below against the
            ' higher threshold.
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' Second case: all-PVC sills use a higher height threshold of 81.5. For example, at a
        ' height of 81.3, a non-PVC unit gets the surcharge and an all-PVC unit does not. At a
        ' height of 82, both get it.
        If Not bCondition Then
            ' Reached when the first case failed, whether from low height, hidden field or all-PVC
            ' sills. A height at or below 81.188 fails here too, so only the all-PVC path can
            ' succeed.
            bCondition = (winProps.DV3_FrameHeightValue > 81.5F) AndAlso (IsVisible(winProps.D3_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' Here the cached condition must be true, the reverse of the first case.
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        ' myValue holds only the 98 surcharge, and myBasePrice becomes the new total.
        If bCondition Then
            myBasePrice = 0
            myBasePrice += 98
            myValue = myBasePrice
            ' The surcharge is added to the value already stored for this modifier. For a sliding
            ' door, 441 + 98 = 539 is written back. The history entry uses the "+" operator, with
            ' 539 as its value and 98 as its base.
            myBasePrice += winPMC.GetPriceModValue("Exterior Frame Extension")
            'Set the PriceModValue
            winPMC.SetPriceModValue("Exterior Frame Extension", myBasePrice)
            'Pricing History Statement
            AddPricingHistory("Exterior Frame Extension", myBasePrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "+", 84362, myValue, False)
        End If

    End Sub

End Class
