' Prices the Dynastie Moulding option for one door unit from the window's answers, as part of the
' pricing class. A single routine runs four condition blocks in fixed order: two for the exterior
' face that assign the price mod, then two for the interior face that add to it. Each matching
' block looks up a unit cost in the current price book, keyed by a reinforcement label ("Dynastie
' White" or "Dynastie Painted") and the executive panel answer. It stores the result in the shared
' price mod container under "Dynastie Moulding" and logs a pricing history row. This block order
' is what makes the interior cost accumulate onto the exterior one.
Imports WeltaRia.VSAPKLibrary
Imports WeltaRia.DABase.Utility.DAAppServerUtilities
Imports WeltaRia.DABase

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Generated - Do not modify"

#Region "WorkBook Object PB60R71069 Answers"
    'SubRoutine for Barrel: 71069, Budget Line Projects, Type: PB8, WorkBook: PB60R71069
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB8_R71069(ByVal wrapProps As WrapInfo_PB8, ByVal wsProps As WindowSetInfo_PB8, ByVal winProps As WindowInfo_PB8, _
               ByVal gaProps As GrilleAppInfo_PB8, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' These are the lookup keys. Each block overwrites all three before its lookup, so the
        ' empty initial values never reach a lookup.
        Dim material As String = ""
        Dim thickness As String = ""
        Dim reinforcement As String = ""

        ' price carries the running value written to the container. startingPrice keeps the raw
        ' lookup, so the history row can show both the amount found and the resulting total.
        Dim price As Single
        Dim startingPrice As Single
        ' Exterior white matches when the pattern is Dynastie, the moulding is on Both Sides or
        ' Exterior Only, and the exterior face is unpainted (paint answer "No" or "Interior"). It
        ' also matches when the exterior is painted different colours on a "Primed" or "White
        ' #141" slab. Every clause only compares strings, so their order inside the OrElse chain
        ' does not change the outcome.
        If ((winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern") AndAlso _
        (winProps.QV134_DoorPanel_DynastieMouldingInstallationAnswer = "Both Sides") AndAlso _
        (winProps.QV66_ColorFinish_PaintAnswer = "No")) OrElse _
        ((winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern") AndAlso _
        (winProps.QV134_DoorPanel_DynastieMouldingInstallationAnswer = "Both Sides") AndAlso _
        (winProps.QV66_ColorFinish_PaintAnswer = "Interior")) OrElse _
        ((winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern") AndAlso _
        (winProps.QV134_DoorPanel_DynastieMouldingInstallationAnswer = "Both Sides") AndAlso _
        (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors") AndAlso _
        (winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer = "Primed")) OrElse _
        ((winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern") AndAlso _
        (winProps.QV134_DoorPanel_DynastieMouldingInstallationAnswer = "Both Sides") AndAlso _
        (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors") AndAlso _
        (winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer = "White #141")) OrElse _
        ((winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern") AndAlso _
        (winProps.QV134_DoorPanel_DynastieMouldingInstallationAnswer = "Exterior Only") AndAlso _
        (winProps.QV66_ColorFinish_PaintAnswer = "No")) OrElse _
        ((winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern") AndAlso _
        (winProps.QV134_DoorPanel_DynastieMouldingInstallationAnswer = "Exterior Only") AndAlso _
        (winProps.QV66_ColorFinish_PaintAnswer = "Interior")) OrElse _
        ((winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern") AndAlso _
        (winProps.QV134_DoorPanel_DynastieMouldingInstallationAnswer = "Exterior Only") AndAlso _
        (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors") AndAlso _
        (winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer = "White #141")) OrElse _
        ((winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern") AndAlso _
        (winProps.QV134_DoorPanel_DynastieMouldingInstallationAnswer = "Exterior Only") AndAlso _
        (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors") AndAlso _
        (winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer = "Primed")) Then
            ' Material comes from the executive panel answer, so the same white label can price
            ' differently per panel. Thickness is empty in every block here, and the second key is
            ' the fixed string "0".
            material = winProps.QV135_DoorPanel_ExecutivePanelAnswer
            thickness = String.Empty
            reinforcement = "Dynastie White"
            ' Passes the class's m_iPriceBookID, so the cost comes from the price book in use for
            ' this pricing run.
            price = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(reinforcement, "0", material, thickness, m_iPriceBookID)
            startingPrice = price
            ' This assigns rather than adds and discards any value already held under "Dynastie
            ' Moulding". When an exterior block matches, the total therefore restarts from its
            ' cost.
            winPMC.SetPriceModValue("Dynastie Moulding", price)
            ' The "=" operator and rule 71508 mark this as an assignment in the history. price and
            ' startingPrice are equal here because nothing was accumulated.
            Me.AddPricingHistory("Dynastie Moulding", price, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 71508, startingPrice, False) ' #71508, Dynastie Moulding unit cost($)
        End If
        ' Exterior painted applies to a custom exterior slab colour (anything but "Unanswered",
        ' "Primed" or "White #141"), to an all-same exterior colour, or to the same paint on both
        ' sides. The last clause tests the paint answer for any installation except Interior Only.
        ' If this block and the white block both match, this Set runs later and its price
        ' replaces the white one.
        If ((winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern") AndAlso _
        (winProps.QV134_DoorPanel_DynastieMouldingInstallationAnswer = "Both Sides") AndAlso _
        (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors") AndAlso _
        (winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "Unanswered") AndAlso _
        (winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "Primed") AndAlso _
        (winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "White #141")) OrElse _
        ((winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern") AndAlso _
        (winProps.QV134_DoorPanel_DynastieMouldingInstallationAnswer = "Both Sides") AndAlso _
         (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color")) OrElse _
        ((winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern") AndAlso _
        (winProps.QV134_DoorPanel_DynastieMouldingInstallationAnswer = "Exterior Only") AndAlso _
        (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors") AndAlso _
        (winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "White #141") AndAlso _
        (winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "Unanswered") AndAlso _
        (winProps.QV78_ColorFinish_ExteriorSlabStandardColorAnswer <> "Primed")) OrElse _
        ((winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern") AndAlso _
        (winProps.QV134_DoorPanel_DynastieMouldingInstallationAnswer = "Exterior Only") AndAlso _
         (winProps.QV69_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color")) OrElse _
        ((winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern") AndAlso _
        (winProps.QV134_DoorPanel_DynastieMouldingInstallationAnswer <> "Interior Only") AndAlso _
        (winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)")) Then
            ' The keys differ from the white block only in the reinforcement label. The painted
            ' and white costs for a given panel therefore come from parallel price book rows.
            material = winProps.QV135_DoorPanel_ExecutivePanelAnswer
            thickness = String.Empty
            reinforcement = "Dynastie Painted"
            price = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(reinforcement, "0", material, thickness, m_iPriceBookID)
            startingPrice = price
            winPMC.SetPriceModValue("Dynastie Moulding", price)
            ' Logged as an assignment under rule 71509, with price equal to startingPrice, just as
            ' in the white block.
            Me.AddPricingHistory("Dynastie Moulding", price, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 71509, startingPrice, False) ' #71509, Dynastie Moulding unit cost($)
        End If
        ' Interior white mirrors the exterior white test using the interior answers. The
        ' installation must be Both Sides or Interior Only, and the interior face unpainted (paint
        ' answer "No" or "Exterior") or painted different colours on a "Primed" or "White #141"
        ' slab. With Both Sides and paint "No", this block and the exterior white block both
        ' match, so the moulding is charged once per face.
        If ((winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern") AndAlso _
        (winProps.QV134_DoorPanel_DynastieMouldingInstallationAnswer = "Both Sides") AndAlso _
        (winProps.QV66_ColorFinish_PaintAnswer = "No")) OrElse _
        ((winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern") AndAlso _
        (winProps.QV134_DoorPanel_DynastieMouldingInstallationAnswer = "Both Sides") AndAlso _
        (winProps.QV66_ColorFinish_PaintAnswer = "Exterior")) OrElse _
        ((winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern") AndAlso _
        (winProps.QV134_DoorPanel_DynastieMouldingInstallationAnswer = "Both Sides") AndAlso _
        (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors") AndAlso _
        (winProps.QV76_ColorFinish_InteriorSlabColorAnswer = "White #141")) OrElse _
        ((winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern") AndAlso _
        (winProps.QV134_DoorPanel_DynastieMouldingInstallationAnswer = "Both Sides") AndAlso _
        (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors") AndAlso _
        (winProps.QV76_ColorFinish_InteriorSlabColorAnswer = "Primed")) OrElse _
        ((winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern") AndAlso _
        (winProps.QV134_DoorPanel_DynastieMouldingInstallationAnswer = "Interior Only") AndAlso _
        (winProps.QV66_ColorFinish_PaintAnswer = "No")) OrElse _
        ((winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern") AndAlso _
        (winProps.QV134_DoorPanel_DynastieMouldingInstallationAnswer = "Interior Only") AndAlso _
        (winProps.QV66_ColorFinish_PaintAnswer = "Exterior")) OrElse _
        ((winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern") AndAlso _
        (winProps.QV134_DoorPanel_DynastieMouldingInstallationAnswer = "Interior Only") AndAlso _
        (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors") AndAlso _
        (winProps.QV76_ColorFinish_InteriorSlabColorAnswer = "Primed")) OrElse _
        ((winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern") AndAlso _
        (winProps.QV134_DoorPanel_DynastieMouldingInstallationAnswer = "Interior Only") AndAlso _
        (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors") AndAlso _
        (winProps.QV76_ColorFinish_InteriorSlabColorAnswer = "White #141")) Then
            material = winProps.QV135_DoorPanel_ExecutivePanelAnswer
            thickness = String.Empty
            reinforcement = "Dynastie White"
            price = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(reinforcement, "0", material, thickness, m_iPriceBookID)
            startingPrice = price
            ' This adds onto the value already in the container, which is the exterior cost when
            ' an exterior block matched. Worked case: Both Sides, paint "No", and a white cost of
            ' 12.5. Exterior white sets 12.5, then this line makes 12.5 + 12.5 = 25, provided no
            ' painted clause also matches. For Interior Only no exterior block can match, so the
            ' sum builds on whatever the container held on entry.
            price = price + winPMC.GetPriceModValue("Dynastie Moulding")
            winPMC.SetPriceModValue("Dynastie Moulding", price)
            ' startingPrice is the looked-up amount and price is the new total. The "+" operator
            ' records this step as an addition, not a replacement.
            Me.AddPricingHistory("Dynastie Moulding", price, iUnit, -1, CType(-1, SubUnitTypes), -1, "+", 71510, startingPrice, False) ' #71510, Dynastie Moulding unit cost($)
        End If
        ' Interior painted matches a custom interior slab colour (not "Unanswered", "Primed" or
        ' "White #141"), an all-same interior colour, or the same paint on both sides. Its last
        ' clause excludes only Exterior Only, mirroring the exterior painted test. Unlike the
        ' exterior pair, this block adds, so if the interior white block also matched, both
        ' interior costs are summed rather than one replacing the other.
        If ((winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern") AndAlso _
        (winProps.QV134_DoorPanel_DynastieMouldingInstallationAnswer = "Both Sides") AndAlso _
        (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors") AndAlso _
        (winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "Unanswered") AndAlso _
        (winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "Primed") AndAlso _
        (winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "White #141")) OrElse _
        ((winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern") AndAlso _
        (winProps.QV134_DoorPanel_DynastieMouldingInstallationAnswer = "Both Sides") AndAlso _
        (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color")) OrElse _
        ((winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern") AndAlso _
        (winProps.QV134_DoorPanel_DynastieMouldingInstallationAnswer = "Interior Only") AndAlso _
        (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors") AndAlso _
        (winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "White #141") AndAlso _
        (winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "Primed") AndAlso _
        (winProps.QV76_ColorFinish_InteriorSlabColorAnswer <> "Unanswered")) OrElse _
        ((winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern") AndAlso _
        (winProps.QV134_DoorPanel_DynastieMouldingInstallationAnswer = "Interior Only") AndAlso _
         (winProps.QV71_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color")) OrElse _
        ((winProps.QV32_DoorPanel_SteelSlabStyleAnswer = "Dynastie Moulding Pattern") AndAlso _
        (winProps.QV134_DoorPanel_DynastieMouldingInstallationAnswer <> "Exterior Only") AndAlso _
        (winProps.QV66_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)")) Then
            material = winProps.QV135_DoorPanel_ExecutivePanelAnswer
            thickness = String.Empty
            reinforcement = "Dynastie Painted"
            price = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingAttr(reinforcement, "0", material, thickness, m_iPriceBookID)
            startingPrice = price
            ' The running total read here may already include the exterior cost and the interior
            ' white cost.
            price = price + winPMC.GetPriceModValue("Dynastie Moulding")
            winPMC.SetPriceModValue("Dynastie Moulding", price)
            ' Rule 71511 logs this addition. After it, the container holds the accumulated
            ' moulding cost for the unit.
            Me.AddPricingHistory("Dynastie Moulding", price, iUnit, -1, CType(-1, SubUnitTypes), -1, "+", 71511, startingPrice, False) ' #71511, Dynastie Moulding unit cost($)
        End If

    End Sub
#End Region

#End Region

End Class
