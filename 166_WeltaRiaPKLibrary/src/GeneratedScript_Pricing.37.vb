' Scales a fixed list of named price modifiers for every window in the order and records each
' scaled value in the pricing history. For each window position the method takes that window's
' PriceModContainer from m_lUnitPriceMods and looks for the first window set that holds the
' window. It then runs sixty repeated blocks. Each block reads one named value from the container,
' combines it with a constant and rounds upward at one decimal. It then writes the result back
' under the same name and logs it through AddPricingHistory. The container is both input and
' output, so calling the method again on the same containers scales the values again. Window index
' wIdx ties m_lUnitPriceMods, lWinInfos and lGaInfos to m_Common.Windows, so all of them must
' share one ordering.
Imports WeltaRia.PKLibrary.GeneratedScript_Pricing.WindowInfo_PB1
Imports WeltaRia.PKLibrary.GeneratedScript_Pricing.WindowSetInfo_PB1
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region " JitCached Methods "

#Region " PB1 "
#Region " PriceMods "
    ''' <summary>
    ''' Runs the per-window modifier pass and returns nothing. Its effects are the values written
    ''' into the containers held in m_lUnitPriceMods and the rows added through AddPricingHistory.
    ''' lWinInfos and lGaInfos are read by window position, and lWsInfos is read by window-set
    ''' position.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB1_S14( _
        ByVal wrapProps As WrapInfo_PB1, ByVal lWsInfos() As WindowSetInfo_PB1, _
        ByVal lWinInfos() As WindowInfo_PB1, ByVal lGaInfos() As GrilleAppInfo_PB1, _
        ByVal lGlassInfos()() As GlassInfo_PB1)

        ' mod_result carries the value through the steps of one block. baseValue keeps the
        ' constant that block started from, so the history row can show the unscaled base beside
        ' the rounded result. Both are Single, so the constants 3.8F and 2.45F keep single
        ' precision throughout.
        Dim baseValue, mod_result As Single
        ' Set to Nothing once, before the window loop rather than inside it. When no window set
        ' contains a window, the set found for the previous window stays in wsInfo. For the first
        ' window it stays Nothing.
        Dim wsInfo As WindowSetInfo_PB1 = Nothing

        'Jitted Window Level PriceMods 
        Dim oPriceModBreakdown As PriceModContainer
        ' Reassigned at the top of each window pass, so these always describe the window at the
        ' current wIdx.
        Dim wInfo As WindowInfo_PB1
        Dim gaInfo As GrilleAppInfo_PB1
        Dim bShowComments As Boolean

        ' Window positions run from 0 to Count - 1. With no windows the body never runs, and no
        ' container or history entry changes.
        For wIdx As Integer = 0 To m_Common.Windows.Count - 1

            ' m_lUnitPriceMods needs an entry at every window position, or the indexer fails.
            ' DirectCast throws InvalidCastException if that entry is not a PriceModContainer.
            oPriceModBreakdown = DirectCast(m_lUnitPriceMods(wIdx), PriceModContainer)

            ' Read at the same position as the container, so lWinInfos and lGaInfos must be
            ' ordered exactly like m_Common.Windows.
            wInfo = lWinInfos(wIdx)
            gaInfo = lGaInfos(wIdx)

            ' The upper bound comes from m_lWindowsetPriceMods but the items come from lWsInfos,
            ' so lWsInfos must have at least that many entries or the indexer fails.
            For wsIdx As Integer = 0 To m_lWindowsetPriceMods.Count - 1

                ' Matches by the window object carried in wInfo.oWindow, using the window set's
                ' own Windows.Contains test, not by position.
                If lWsInfos(wsIdx).windowSet.Windows.Contains(wInfo.oWindow) Then

                    wsInfo = lWsInfos(wsIdx)

                    ' Stops at the first hit, so a window listed in several sets takes the one
                    ' with the lowest index.
                    Exit For

                End If

            Next


            ' The flag is assigned True right before it is tested, so the modifier blocks below
            ' run for every window.
            bShowComments = True
            If bShowComments Then

                ' Each block starts again from zero and then adds its constant, so nothing left in
                ' mod_result by the previous block leaks into this one.
                mod_result = 0
                mod_result += 3.8F
                ' Taken after the constant is added and before the stored value is applied, so
                ' baseValue holds only the constant, here 3.8.
                baseValue = mod_result
                ' The stored value acts as a factor. With 1.25 stored, the product is 3.8 × 1.25 =
                ' 4.75.
                mod_result *= oPriceModBreakdown.GetPriceModValue("Deadbolt Discount")
                ' Upward rounding at one decimal turns that 4.75 into 4.8. A stored 0 yields 0,
                ' which rounding leaves unchanged.
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                ' Writing under the name the value was read from replaces the factor. A later read
                ' of this name sees 4.8, not 1.25, and a second run of the method would multiply
                ' 4.8 by 3.8 again.
                oPriceModBreakdown.SetPriceModValue("Deadbolt Discount", mod_result)
                ' The arguments, in order, are the name, the rounded result, the unit index, -1,
                ' SubUnitTypes.NotSpecified, -1, the operation symbol, the entry's own history id, and the
                ' unscaled base. The final flag is False for top-level names.
                AddPricingHistory("Deadbolt Discount", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87704, baseValue, False)


                ' Every following block repeats these five steps: reset, add constant, apply the
                ' stored value, round, then store and log. Only the name, constant, operator and
                ' history id differ.
                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                ' A name with a colon joins a group name and an entry within it. The full string
                ' is the key, so this entry is read, scaled and stored apart from "Deadbolt
                ' Discount" itself, and neither result feeds the other.
                mod_result *= oPriceModBreakdown.GetPriceModValue("Deadbolt Discount:Deadbolt included")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Deadbolt Discount:Deadbolt included", mod_result)
                ' History ids rise by one per block, 87705 here after 87704 above, and run through
                ' 87763 in the last block. A new block needs an id that does not clash with this
                ' run.
                AddPricingHistory("Deadbolt Discount:Deadbolt included", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87705, baseValue, True)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Deadbolt Discount:Deadbolt Included Preferred Only")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Deadbolt Discount:Deadbolt Included Preferred Only", mod_result)
                AddPricingHistory("Deadbolt Discount:Deadbolt Included Preferred Only", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87706, baseValue, True)


                ' Each block reads and writes only its own name, so the blocks do not depend on
                ' one another. Reordering them would change only the order of the history rows,
                ' not any stored value.
                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Decorative Shelf")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Decorative Shelf", mod_result)
                AddPricingHistory("Decorative Shelf", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87707, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Pull Bar")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Pull Bar", mod_result)
                AddPricingHistory("Pull Bar", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87708, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Door Knocker Price")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Door Knocker Price", mod_result)
                AddPricingHistory("Door Knocker Price", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87709, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Door Viewer Discount")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Door Viewer Discount", mod_result)
                AddPricingHistory("Door Viewer Discount", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87710, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Door Viewer Discount:Free Door Viewer")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Door Viewer Discount:Free Door Viewer", mod_result)
                AddPricingHistory("Door Viewer Discount:Free Door Viewer", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87711, baseValue, True)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Dynastie Moulding")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Dynastie Moulding", mod_result)
                AddPricingHistory("Dynastie Moulding", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87712, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Edge Cap and 18in. lock block")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Edge Cap and 18in. lock block", mod_result)
                AddPricingHistory("Edge Cap and 18in. lock block", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87713, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                ' The group entry is scaled and logged before its sub-entries below. The history
                ' therefore lists "Edge Cap Discount" ahead of its two colon-named entries.
                mod_result *= oPriceModBreakdown.GetPriceModValue("Edge Cap Discount")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Edge Cap Discount", mod_result)
                AddPricingHistory("Edge Cap Discount", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87714, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Edge Cap Discount:Edge Cap Free")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Edge Cap Discount:Edge Cap Free", mod_result)
                AddPricingHistory("Edge Cap Discount:Edge Cap Free", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87715, baseValue, True)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Edge Cap Discount:Edge Cap Free Preferred Only")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Edge Cap Discount:Edge Cap Free Preferred Only", mod_result)
                AddPricingHistory("Edge Cap Discount:Edge Cap Free Preferred Only", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87716, baseValue, True)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Fiberglass Charge")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Fiberglass Charge", mod_result)
                AddPricingHistory("Fiberglass Charge", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87717, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Finial Price")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Finial Price", mod_result)
                AddPricingHistory("Finial Price", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87718, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Fire Rated")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Fire Rated", mod_result)
                AddPricingHistory("Fire Rated", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87719, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Frame Prep for Storm Door")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Frame Prep for Storm Door", mod_result)
                AddPricingHistory("Frame Prep for Storm Door", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87720, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Frame prepared to receive keepers charge")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Frame prepared to receive keepers charge", mod_result)
                AddPricingHistory("Frame prepared to receive keepers charge", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87721, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Frame Thickness Discount")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Frame Thickness Discount", mod_result)
                AddPricingHistory("Frame Thickness Discount", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87722, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                ' The key includes the "Frame Thickness Discount:" prefix. Renaming the group in
                ' one block without changing its entries would leave the entries on their old
                ' keys.
                mod_result *= oPriceModBreakdown.GetPriceModValue("Frame Thickness Discount:Free Thickness Pref Only")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Frame Thickness Discount:Free Thickness Pref Only", mod_result)
                AddPricingHistory("Frame Thickness Discount:Free Thickness Pref Only", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87723, baseValue, True)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Frame Thickness Discount:Free Thickness Upcharge")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Frame Thickness Discount:Free Thickness Upcharge", mod_result)
                AddPricingHistory("Frame Thickness Discount:Free Thickness Upcharge", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87724, baseValue, True)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                ' Unlike the other blocks, this one divides the stored value by the constant
                ' instead of multiplying by it. A stored 7.6 comes out at roughly 2 before
                ' rounding. The divisor is always the nonzero constant, so a stored 0 simply gives
                ' 0.
                mod_result = oPriceModBreakdown.GetPriceModValue("Glass Moulding") / mod_result
                ' Because rounding is upward, a quotient even slightly above a tenth boundary
                ' moves up to the next tenth.
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Glass Moulding", mod_result)
                ' Here baseValue is the divisor 3.8, and the operator argument "/" instead of "x"
                ' lets the history show that the constant was divided into the stored value.
                AddPricingHistory("Glass Moulding", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "/", 87725, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Hinge Price")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Hinge Price", mod_result)
                AddPricingHistory("Hinge Price", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87726, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                ' "Hinge Quantity" has no group prefix, yet its block passes True as the last
                ' argument of AddPricingHistory. Every other name without a colon passes False.
                mod_result *= oPriceModBreakdown.GetPriceModValue("Hinge Quantity")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Hinge Quantity", mod_result)
                AddPricingHistory("Hinge Quantity", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87727, baseValue, True)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Hinge Type Discount")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Hinge Type Discount", mod_result)
                AddPricingHistory("Hinge Type Discount", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87728, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Hinge Type Discount:Ball Bearing Free")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Hinge Type Discount:Ball Bearing Free", mod_result)
                AddPricingHistory("Hinge Type Discount:Ball Bearing Free", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87729, baseValue, True)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Hinge Type Discount:Ball Bearing Free Pref Only")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Hinge Type Discount:Ball Bearing Free Pref Only", mod_result)
                AddPricingHistory("Hinge Type Discount:Ball Bearing Free Pref Only", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87730, baseValue, True)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Interior Moulding")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Interior Moulding", mod_result)
                AddPricingHistory("Interior Moulding", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87731, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Keyed Alike Price")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Keyed Alike Price", mod_result)
                AddPricingHistory("Keyed Alike Price", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87732, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Latch with plate preparation charge")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Latch with plate preparation charge", mod_result)
                AddPricingHistory("Latch with plate preparation charge", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87733, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Lite Discount")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Lite Discount", mod_result)
                AddPricingHistory("Lite Discount", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87734, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Lite Price")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Lite Price", mod_result)
                AddPricingHistory("Lite Price", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87735, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Lite Price:Lite Price 15 pct off")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Lite Price:Lite Price 15 pct off", mod_result)
                AddPricingHistory("Lite Price:Lite Price 15 pct off", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87736, baseValue, True)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                ' The same entry text "Preferred QC pricing in ON" also appears later under "Pref.
                ' Selection Disc.". Because the group prefix is part of the key, the two are
                ' separate values and each is scaled once.
                mod_result *= oPriceModBreakdown.GetPriceModValue("Lite Price:Preferred QC pricing in ON")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Lite Price:Preferred QC pricing in ON", mod_result)
                AddPricingHistory("Lite Price:Preferred QC pricing in ON", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87737, baseValue, True)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Mail Slot Price")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Mail Slot Price", mod_result)
                AddPricingHistory("Mail Slot Price", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87738, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Mastergrain slab upcharge")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Mastergrain slab upcharge", mod_result)
                AddPricingHistory("Mastergrain slab upcharge", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87739, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Multipoint Hardware Price")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Multipoint Hardware Price", mod_result)
                AddPricingHistory("Multipoint Hardware Price", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87740, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Noble Panel")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Noble Panel", mod_result)
                AddPricingHistory("Noble Panel", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87741, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Non-Stock Slab Upcharge")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Non-Stock Slab Upcharge", mod_result)
                AddPricingHistory("Non-Stock Slab Upcharge", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87742, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                ' "Paint - Glass Moulding" is a different key from "Glass Moulding". This one is
                ' multiplied by 3.8, while the plain "Glass Moulding" value above was divided by
                ' it.
                mod_result *= oPriceModBreakdown.GetPriceModValue("Paint - Glass Moulding")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Paint - Glass Moulding", mod_result)
                AddPricingHistory("Paint - Glass Moulding", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87743, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Paint - Prestige Moulding")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Paint - Prestige Moulding", mod_result)
                AddPricingHistory("Paint - Prestige Moulding", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87744, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Paint - Slab, Glass Moulding and Sweep (U)", mod_result)
                AddPricingHistory("Paint - Slab, Glass Moulding and Sweep (U)", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87745, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Panel Size Upcharge")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Panel Size Upcharge", mod_result)
                AddPricingHistory("Panel Size Upcharge", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87746, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Part Price")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Part Price", mod_result)
                AddPricingHistory("Part Price", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87747, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Peep Site Price")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Peep Site Price", mod_result)
                AddPricingHistory("Peep Site Price", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87748, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Polyflex Strip")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Polyflex Strip", mod_result)
                AddPricingHistory("Polyflex Strip", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87749, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Post Interior Capping")
                ' The result is rounded before it is both stored and logged, so the container and
                ' the history row always hold the same one-decimal value.
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Post Interior Capping", mod_result)
                AddPricingHistory("Post Interior Capping", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87750, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Pref. Selection Disc.")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Pref. Selection Disc.", mod_result)
                AddPricingHistory("Pref. Selection Disc.", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87751, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Pref. Selection Disc.:Preferred QC pricing in ON")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Pref. Selection Disc.:Preferred QC pricing in ON", mod_result)
                AddPricingHistory("Pref. Selection Disc.:Preferred QC pricing in ON", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87752, baseValue, True)


                mod_result = 0
                ' This block and "Shipping and Handling" start from 2.45 instead of 3.8. With 1
                ' stored, the product is 2.45, which upward rounding turns into 2.5, and the
                ' history shows 2.45 as the base.
                mod_result += 2.45F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Prestige Moulding")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Prestige Moulding", mod_result)
                AddPricingHistory("Prestige Moulding", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87753, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Screen")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Screen", mod_result)
                AddPricingHistory("Screen", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87754, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Security Package Discount")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Security Package Discount", mod_result)
                AddPricingHistory("Security Package Discount", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87755, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Security Plate Price")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Security Plate Price", mod_result)
                AddPricingHistory("Security Plate Price", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87756, baseValue, False)


                mod_result = 0
                mod_result += 2.45F
                baseValue = mod_result
                ' Uses the same 2.45 constant as "Prestige Moulding"; the other multiply blocks
                ' and the one divide block use 3.8.
                mod_result *= oPriceModBreakdown.GetPriceModValue("Shipping and Handling")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Shipping and Handling", mod_result)
                AddPricingHistory("Shipping and Handling", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87757, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Sidelite Standard Glass Upcharge")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Sidelite Standard Glass Upcharge", mod_result)
                AddPricingHistory("Sidelite Standard Glass Upcharge", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87758, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Special Commodity Panel")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Special Commodity Panel", mod_result)
                AddPricingHistory("Special Commodity Panel", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87759, baseValue, False)


                ' A zero result is written back and logged like any other, so a name whose stored
                ' factor is 0 still gets a history row showing base 3.8 and result 0.
                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Spring Or Stainless Hinge Price")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Spring Or Stainless Hinge Price", mod_result)
                AddPricingHistory("Spring Or Stainless Hinge Price", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87760, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Stain Charges")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Stain Charges", mod_result)
                AddPricingHistory("Stain Charges", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87761, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                ' Like the paint entry for glass moulding, this staining key is multiplied by 3.8
                ' and does not share the division used for "Glass Moulding".
                mod_result *= oPriceModBreakdown.GetPriceModValue("Staining - Glass Moulding")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Staining - Glass Moulding", mod_result)
                AddPricingHistory("Staining - Glass Moulding", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87762, baseValue, False)


                mod_result = 0
                mod_result += 3.8F
                baseValue = mod_result
                mod_result *= oPriceModBreakdown.GetPriceModValue("Staining - Slab")
                mod_result = Round(mod_result, 1, RoundingDirections.Up)
                oPriceModBreakdown.SetPriceModValue("Staining - Slab", mod_result)
                ' The last block, with history id 87763. After it the loop moves to the next
                ' window, whose container is scaled on its own with that window's index passed to
                ' the history.
                AddPricingHistory("Staining - Slab", mod_result, wIdx, -1, SubUnitTypes.NotSpecified, -1, "x", 87763, baseValue, False)

            End If

        Next

    End Sub
#End Region
#End Region

#End Region

End Class
