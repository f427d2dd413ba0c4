' Computes PB1 price modifiers for the order's windows. It wraps the windows, window sets,
' wrapping, grille and glass data in PB1 info objects, then passes them in a fixed order to stages
' S2 through S14. A closing pass then prices a fixed list of options for each window at a base of
' 3.8 times the value already stored under that option's name, rounded to one decimal. Each result
' is written back into the window's price-mod container and logged to pricing history. The unit
' price-mod list must line up index for index with the windows collection.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Price Mods"

    ''' <summary>
    ''' Entry point for the PB1 price mods. The info arrays built here are the shared input for
    ''' every stage call, so they must be complete before the first stage runs.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Public Sub GeneratePriceMods_PB1()
        ' With no windows there is nothing to price, and the wrap info below reads Windows(0),
        ' which would fail on an empty collection.
        If m_Common.Windows.Count = 0 Then
            Exit Sub
        End If

        Dim h As WeltaRia.AWindow = Nothing
        Dim fTempValue As Single 'normally this would be a double, for now the database is using singles
        Dim fBasePrice As Single
        Dim w As Integer
        Dim wnf As WindowInfo_PB1()
        Dim grapp As GrilleAppInfo_PB1()
        ' Jagged array: g(w) holds one glass info per glass sub-unit of window w, so rows can
        ' differ in length.
        Dim g As GlassInfo_PB1()()
        Dim x As Integer
        Dim pc As NonCS_Pricing.PriceModContainer
        Dim pCont As NonCS_Pricing.PriceModContainer
        Dim wnInfo0 As WindowInfo_PB1
        Dim grInfo0 As GrilleAppInfo_PB1
        ' Built once from the first window's ParentWrapping and shared by every stage.
        Dim wrnf As WrapInfo_PB1
        Dim w6 As Integer

        Dim gcount1 As Integer

        Dim wsnf As WindowSetInfo_PB1()
        Dim wsnInfo0 As WindowSetInfo_PB1 = Nothing 'This is just a throw away to be the temp set.  It is never used and never returned.
        Dim w15 As Integer
        Dim tVisible As Boolean = True

        'Wrap info
        wrnf = New WrapInfo_PB1(m_Common.Windows(0).ParentWrapping)

        'Windowset info
        ReDim wsnf(m_Common.WindowSets.Count - 1)

        ' One window-set info per window set, at the same index as in m_Common.WindowSets.
        For w2 As Integer = 0 To m_Common.WindowSets.Count - 1
            wsnf(w2) = New WindowSetInfo_PB1(m_Common.WindowSets.Item(w2))
        Next

        'Create Window infos
        ReDim wnf(m_Common.Windows.Count - 1)
        ' grapp and g are sized in step with wnf, so index w means the same window in all three
        ' arrays.
        ReDim grapp(m_Common.Windows.Count - 1)
        ReDim g(m_Common.Windows.Count - 1)

        For w = 0 To m_Common.Windows.Count - 1
            h = m_Common.Windows.Item(w)

            wnf(w) = New WindowInfo_PB1(h)

            grapp(w) = New GrilleAppInfo_PB1(h.Grilleapp)


            ' The unit price-mod list is read by the same index as the windows collection, so
            ' entry w is taken to belong to window w. A shorter list would raise an out-of-range
            ' error here.
            pCont = CType(m_lUnitPriceMods, List(Of PriceModContainer)).Item(w)

            gcount1 = pCont.lSubUnits(SubUnitTypes.Glass).Count

            ' With no glass sub-units, gcount1 is 0 and this ReDim to -1 leaves an empty row
            ' rather than Nothing, so stages can loop over g(w) without a null check.
            ReDim g(w)(gcount1 - 1)

            For x = 0 To gcount1 - 1
                pc = pCont.lSubUnits(SubUnitTypes.Glass).Item(x)
                ' Each glass info wraps the unit that contains the glass sub-unit's container.
                g(w)(x) = New GlassInfo_PB1(pc.ContainingUnit)
            Next
        Next



        ' tVisible is set True above and not changed, so the stages always run. They run in
        ' numeric order and see the containers before the closing pass below rewrites them.
        If tVisible = True Then
            GeneratePriceMods_PB1_S2(wrnf, wsnf, wnf, grapp, g)
            GeneratePriceMods_PB1_S3(wrnf, wsnf, wnf, grapp, g)
            GeneratePriceMods_PB1_S4(wrnf, wsnf, wnf, grapp, g)
            GeneratePriceMods_PB1_S5(wrnf, wsnf, wnf, grapp, g)
            GeneratePriceMods_PB1_S6(wrnf, wsnf, wnf, grapp, g)
            GeneratePriceMods_PB1_S7(wrnf, wsnf, wnf, grapp, g)
            GeneratePriceMods_PB1_S8(wrnf, wsnf, wnf, grapp, g)
            GeneratePriceMods_PB1_S9(wrnf, wsnf, wnf, grapp, g)
            GeneratePriceMods_PB1_S10(wrnf, wsnf, wnf, grapp, g)
            GeneratePriceMods_PB1_S11(wrnf, wsnf, wnf, grapp, g)
            GeneratePriceMods_PB1_S12(wrnf, wsnf, wnf, grapp, g)
            GeneratePriceMods_PB1_S13(wrnf, wsnf, wnf, grapp, g)
            GeneratePriceMods_PB1_S14(wrnf, wsnf, wnf, grapp, g)
        End If


        ' Closing pass, one iteration per window, run only after every stage has finished.
        For w6 = 0 To m_Common.Windows.Count - 1

            ' Uses the same index alignment between the unit price-mod list and the windows as
            ' when the infos were built.
            pCont = CType(m_lUnitPriceMods, List(Of PriceModContainer)).Item(w6)
            wnInfo0 = wnf(w6)
            grInfo0 = grapp(w6)
            ' Finds the first window set whose Windows contain this window. The loop bound is the
            ' count of the window-set price-mod list, which is used as an index into wsnf, so both
            ' lists are expected to have the same length.
            For w15 = 0 To CType(m_lWindowsetPriceMods, List(Of PriceModContainer)).Count - 1
                If wsnf(w15).windowSet.Windows.Contains(wnInfo0.oWindow) Then
                    wsnInfo0 = wsnf(w15)
                    Exit For
                End If
            Next


            If tVisible = True Then
                ' Each block below follows one pattern: start from 0, add the 3.8 base, keep that
                ' base in fTempValue for the history, multiply by the value currently stored under
                ' the option name, round to one decimal, and store the product back under the same
                ' name. The stored value is a multiplier on entry and is replaced by the price, so
                ' running this pass twice on the same container would multiply again.
                fBasePrice = 0

                fBasePrice += 3.8
                fTempValue = fBasePrice
                ' The read must come before SetPriceModValue for the same name, since the set
                ' overwrites the multiplier this line depends on.
                fBasePrice *= pCont.GetPriceModValue("Staining Kit(s)") ' Linear
                ' Example: a stored value of 2 gives 3.8 × 2 = 7.6; a stored 3 gives 11.4 after
                ' rounding trims single-precision noise; a stored 0 gives 0.
                fBasePrice = Round(fBasePrice, 1, RoundingDirections.Nearest)
                pCont.SetPriceModValue("Staining Kit(s)", fBasePrice)
                ' History gets the option name, the final price, window index w6, -1 in the three
                ' further index positions, the "x" marker, a per-option id and the unscaled base
                ' held in fTempValue.
                AddPricingHistory("Staining Kit(s)", fBasePrice, w6, -1, -1, -1, "x", 87764, fTempValue, False)
                ' Reset so the next option starts from 0 rather than carrying this price forward.
                fBasePrice = 0

                fBasePrice += 3.8
                fTempValue = fBasePrice
                fBasePrice *= pCont.GetPriceModValue("Strike Prep") ' Linear
                fBasePrice = Round(fBasePrice, 1, RoundingDirections.Nearest)
                pCont.SetPriceModValue("Strike Prep", fBasePrice)
                AddPricingHistory("Strike Prep", fBasePrice, w6, -1, -1, -1, "x", 87765, fTempValue, False)
                fBasePrice = 0

                fBasePrice += 3.8
                fTempValue = fBasePrice
                fBasePrice *= pCont.GetPriceModValue("Thermal Break Color") ' Linear
                fBasePrice = Round(fBasePrice, 1, RoundingDirections.Nearest)
                pCont.SetPriceModValue("Thermal Break Color", fBasePrice)
                AddPricingHistory("Thermal Break Color", fBasePrice, w6, -1, -1, -1, "x", 87766, fTempValue, False)
                fBasePrice = 0

                fBasePrice += 3.8
                fTempValue = fBasePrice
                fBasePrice *= pCont.GetPriceModValue("Transom Brickmould or Nail Fin") ' Linear
                fBasePrice = Round(fBasePrice, 1, RoundingDirections.Nearest)
                pCont.SetPriceModValue("Transom Brickmould or Nail Fin", fBasePrice)
                ' Same 3.8 base; from block to block only the option name and the history id
                ' change, with ids rising by one per option.
                AddPricingHistory("Transom Brickmould or Nail Fin", fBasePrice, w6, -1, -1, -1, "x", 87767, fTempValue, False)
                fBasePrice = 0

                fBasePrice += 3.8
                fTempValue = fBasePrice
                fBasePrice *= pCont.GetPriceModValue("Transom Exterior Capping") ' Linear
                fBasePrice = Round(fBasePrice, 1, RoundingDirections.Nearest)
                pCont.SetPriceModValue("Transom Exterior Capping", fBasePrice)
                AddPricingHistory("Transom Exterior Capping", fBasePrice, w6, -1, -1, -1, "x", 87768, fTempValue, False)
                fBasePrice = 0

                fBasePrice += 3.8
                fTempValue = fBasePrice
                fBasePrice *= pCont.GetPriceModValue("Transom Exterior Capping Paint") ' Linear
                fBasePrice = Round(fBasePrice, 1, RoundingDirections.Nearest)
                pCont.SetPriceModValue("Transom Exterior Capping Paint", fBasePrice)
                AddPricingHistory("Transom Exterior Capping Paint", fBasePrice, w6, -1, -1, -1, "x", 87769, fTempValue, False)
                fBasePrice = 0

                fBasePrice += 3.8
                fTempValue = fBasePrice
                fBasePrice *= pCont.GetPriceModValue("Transom Exterior Extension") ' Linear
                fBasePrice = Round(fBasePrice, 1, RoundingDirections.Nearest)
                pCont.SetPriceModValue("Transom Exterior Extension", fBasePrice)
                AddPricingHistory("Transom Exterior Extension", fBasePrice, w6, -1, -1, -1, "x", 87770, fTempValue, False)
                fBasePrice = 0

                fBasePrice += 3.8
                fTempValue = fBasePrice
                fBasePrice *= pCont.GetPriceModValue("Transom Interior Capping") ' Linear
                fBasePrice = Round(fBasePrice, 1, RoundingDirections.Nearest)
                pCont.SetPriceModValue("Transom Interior Capping", fBasePrice)
                AddPricingHistory("Transom Interior Capping", fBasePrice, w6, -1, -1, -1, "x", 87771, fTempValue, False)
                fBasePrice = 0

                fBasePrice += 3.8
                fTempValue = fBasePrice
                fBasePrice *= pCont.GetPriceModValue("Transom Interior Capping Paint") ' Linear
                fBasePrice = Round(fBasePrice, 1, RoundingDirections.Nearest)
                pCont.SetPriceModValue("Transom Interior Capping Paint", fBasePrice)
                ' Interior capping paint is priced separately from interior capping, each with its
                ' own stored multiplier and history id.
                AddPricingHistory("Transom Interior Capping Paint", fBasePrice, w6, -1, -1, -1, "x", 87772, fTempValue, False)
                fBasePrice = 0

                fBasePrice += 3.8
                fTempValue = fBasePrice
                fBasePrice *= pCont.GetPriceModValue("Transom Interior Extension") ' Linear
                fBasePrice = Round(fBasePrice, 1, RoundingDirections.Nearest)
                pCont.SetPriceModValue("Transom Interior Extension", fBasePrice)
                AddPricingHistory("Transom Interior Extension", fBasePrice, w6, -1, -1, -1, "x", 87773, fTempValue, False)
                fBasePrice = 0

                fBasePrice += 3.8
                fTempValue = fBasePrice
                fBasePrice *= pCont.GetPriceModValue("Transom Nailfin Upcharge") ' Linear
                fBasePrice = Round(fBasePrice, 1, RoundingDirections.Nearest)
                pCont.SetPriceModValue("Transom Nailfin Upcharge", fBasePrice)
                AddPricingHistory("Transom Nailfin Upcharge", fBasePrice, w6, -1, -1, -1, "x", 87774, fTempValue, False)
                fBasePrice = 0

                fBasePrice += 3.8
                fTempValue = fBasePrice
                fBasePrice *= pCont.GetPriceModValue("Transom Paint Capping Clip") ' Linear
                fBasePrice = Round(fBasePrice, 1, RoundingDirections.Nearest)
                pCont.SetPriceModValue("Transom Paint Capping Clip", fBasePrice)
                AddPricingHistory("Transom Paint Capping Clip", fBasePrice, w6, -1, -1, -1, "x", 87775, fTempValue, False)
                fBasePrice = 0

                fBasePrice += 3.8
                fTempValue = fBasePrice
                fBasePrice *= pCont.GetPriceModValue("Transom Paint Charge") ' Linear
                fBasePrice = Round(fBasePrice, 1, RoundingDirections.Nearest)
                pCont.SetPriceModValue("Transom Paint Charge", fBasePrice)
                AddPricingHistory("Transom Paint Charge", fBasePrice, w6, -1, -1, -1, "x", 87776, fTempValue, False)
                fBasePrice = 0

                fBasePrice += 3.8
                fTempValue = fBasePrice
                fBasePrice *= pCont.GetPriceModValue("Woodgrain Staining - Dynastie Moulding") ' Linear
                fBasePrice = Round(fBasePrice, 1, RoundingDirections.Nearest)
                pCont.SetPriceModValue("Woodgrain Staining - Dynastie Moulding", fBasePrice)
                ' Woodgrain staining is split by moulding type, each entry read and overwritten
                ' under its own name.
                AddPricingHistory("Woodgrain Staining - Dynastie Moulding", fBasePrice, w6, -1, -1, -1, "x", 87777, fTempValue, False)
                fBasePrice = 0

                fBasePrice += 3.8
                fTempValue = fBasePrice
                fBasePrice *= pCont.GetPriceModValue("Woodgrain Staining - Glass Moulding") ' Linear
                fBasePrice = Round(fBasePrice, 1, RoundingDirections.Nearest)
                pCont.SetPriceModValue("Woodgrain Staining - Glass Moulding", fBasePrice)
                AddPricingHistory("Woodgrain Staining - Glass Moulding", fBasePrice, w6, -1, -1, -1, "x", 87778, fTempValue, False)
                fBasePrice = 0

                fBasePrice += 3.8
                ' Last option in the list, with id 87779. An added option follows the same block
                ' pattern with its own name and id.
                fTempValue = fBasePrice
                fBasePrice *= pCont.GetPriceModValue("Modular Sidelite") ' Linear
                fBasePrice = Round(fBasePrice, 1, RoundingDirections.Nearest)
                pCont.SetPriceModValue("Modular Sidelite", fBasePrice)
                AddPricingHistory("Modular Sidelite", fBasePrice, w6, -1, -1, -1, "x", 87779, fTempValue, False)
                ' Final reset leaves fBasePrice at 0 before the loop moves to the next window.
                fBasePrice = 0

            End If
        Next

    End Sub

#End Region

End Class
