' Sets the "Base Price" price mod for arch, half-moon, extended-arch and ellipse transom units
' from the window's frame jamb answers. Each shape runs the same three tiers in order: a
' standard-jamb tier, an extension tier up to 9.25, and a custom tier above 9.25 up to 12.25. Each
' tier looks up the unit width in its own pricing dimension table. Custom widths above 12.25 get a
' fixed value instead. Every matching block calls SetPriceModValue and AddPricingHistory, so when
' several blocks match for one window, the block written later is applied last.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Prices one window unit. It reads answers and visibility from winProps and writes into
    ''' winPMC, and iUnit tags every history entry. Table lookups use winPMC.ContainingUnit.Width
    ''' and the class field m_iPriceBookID, so both must hold the unit's values before the call.
    ''' Each block tests one iShape value, so only one shape's blocks can match in a call.
    ''' </summary>
    <Global.WeltaRia.JitInPKCaching()> _
   Private Sub GeneratePriceMods_PB1_R56916(ByVal wrapProps As WrapInfo_PB1, ByVal wsProps As WindowSetInfo_PB1, ByVal winProps As WindowInfo_PB1, ByVal gaProps As GrilleAppInfo_PB1, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' One flag is shared by every block. Each block's first assignment sets it from scratch,
        ' so one block's result never carries into the next block's test.
        Dim bMatch As Boolean
        Dim fPrice As Single
        ' Kept separate from fPrice because the history call takes both. Every block here gives it
        ' the same value as fPrice.
        Dim fHistoryPrice As Single

        ' Transom Arch
        bMatch = winProps.iShape = WindowTypes.Arch AndAlso winProps.QV17_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q17_Frame_JambWidth)
        ' Tier 1 matches the standard 4 5/8 jamb width answer or, failing that, the 4 9/16 base
        ' jamb depth answer, each only while its question is visible. The Not bMatch guard turns
        ' the second test into an OR fallback instead of replacing a true result.
        If Not bMatch Then
            bMatch = winProps.iShape = WindowTypes.Arch AndAlso winProps.QV32_Frame_BaseJambDepthAnswer = "4 9/16""" AndAlso IsVisible(winProps.Q32_Frame_BaseJambDepth)
        End If
        If bMatch Then
            ' The unit width is the dimension looked up in the tier's table.
            fPrice = winPMC.ContainingUnit.Width
            ' The Me cast throws InvalidCastException if the instance does not derive from
            ' VSAPKLibrary. For a unit 36 wide, this returns the "Transom Arch 4 9-16" table value
            ' for 36 in the current price book, unrounded because of NoRound.
            fPrice = DirectCast(Me, Global.WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Arch 4 9-16", "0", fPrice, 0, Global.WeltaRia.Data.PricingReturnCodes.NoRound, m_iPriceBookID)
            fHistoryPrice = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            ' Records the assignment with operator "=" and a numeric code. The code is different
            ' in each of the sixteen blocks, so it identifies which block set the price.
            AddPricingHistory("Base Price", fPrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 11110, fHistoryPrice, False)
        End If

        ' Tier 2 starts with any answered jamb width other than the standard one, while visible.
        ' "Other (Jamb Extension Included)" passes this test, so a window that also meets tier 3
        ' is priced by both, and tier 3 is applied last.
        bMatch = winProps.iShape = WindowTypes.Arch AndAlso winProps.QV17_Frame_JambWidthAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q17_Frame_JambWidth)
        bMatch = bMatch AndAlso winProps.QV17_Frame_JambWidthAnswer <> "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q17_Frame_JambWidth)
        If Not bMatch Then
            ' Fallbacks on the extension width question come next: the fixed 8 1/4 and 9 1/4
            ' answers, each while visible.
            bMatch = winProps.iShape = WindowTypes.Arch AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "8 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q29_Frame_OtherJambExtensionWidth)
        End If
        If Not bMatch Then
            bMatch = winProps.iShape = WindowTypes.Arch AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "9 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q29_Frame_OtherJambExtensionWidth)
        End If
        If Not bMatch Then
            ' A custom extension matches only with its overall width in the half-open range above
            ' 5.5 and up to 9.25. For example, 5.5 fails, 9.25 matches and 9.3 fails here.
            bMatch = winProps.iShape = WindowTypes.Arch AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(winProps.Q29_Frame_OtherJambExtensionWidth)
            ' The conditions are chained with AndAlso, so once the Custom test is false the
            ' numeric width is not compared at all.
            bMatch = bMatch AndAlso winProps.QV27_Frame_CustomJambOverallWidthFloatValue <= 9.25F AndAlso IsVisible(winProps.Q27_Frame_CustomJambOverallWidthFreeNumeric)
            bMatch = bMatch AndAlso winProps.QV27_Frame_CustomJambOverallWidthFloatValue > 5.5F AndAlso IsVisible(winProps.Q27_Frame_CustomJambOverallWidthFreeNumeric)
        End If
        ' Tier 2 prices from the 9 1/4 table with the same width lookup and history pattern as
        ' tier 1.
        If bMatch Then
            fPrice = winPMC.ContainingUnit.Width
            fPrice = DirectCast(Me, Global.WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Arch 9 1-4", "0", fPrice, 0, Global.WeltaRia.Data.PricingReturnCodes.NoRound, m_iPriceBookID)
            fHistoryPrice = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 11116, fHistoryPrice, False)
        End If

        ' Tier 3 checks no IsVisible at all and needs jamb width Other, extension Custom and a
        ' custom width above 9.25 up to 12.25. Example: an arch with Q17 visible and custom width
        ' 10.5 first matches tier 2 through the jamb width test and gets the 9 1/4 table price. It
        ' then matches here and gets the 12 1/4 table price.
        bMatch = winProps.iShape = WindowTypes.Arch AndAlso winProps.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bMatch = bMatch AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom"
        ' The bounds leave no gap with tier 2's custom range: 9.25 belongs to tier 2 and 12.25 to
        ' this tier. Anything above 12.25 falls to the fixed-price blocks at the end.
        bMatch = bMatch AndAlso winProps.QV27_Frame_CustomJambOverallWidthFloatValue > 9.25F
        bMatch = bMatch AndAlso winProps.QV27_Frame_CustomJambOverallWidthFloatValue <= 12.25F
        If bMatch Then
            fPrice = winPMC.ContainingUnit.Width
            fPrice = DirectCast(Me, Global.WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Arch 12 1-4 ", "0", fPrice, 0, Global.WeltaRia.Data.PricingReturnCodes.NoRound, m_iPriceBookID)
            fHistoryPrice = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 11523, fHistoryPrice, False)
        End If

        ' Transom Half Moon
        bMatch = winProps.iShape = WindowTypes.HalfMoon AndAlso winProps.QV17_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q17_Frame_JambWidth)
        ' The half-moon tier 1 uses the same standard-width or base-depth OR as the arch blocks,
        ' but with its own table and history code.
        If Not bMatch Then
            bMatch = winProps.iShape = WindowTypes.HalfMoon AndAlso winProps.QV32_Frame_BaseJambDepthAnswer = "4 9/16""" AndAlso IsVisible(winProps.Q32_Frame_BaseJambDepth)
        End If
        If bMatch Then
            fPrice = winPMC.ContainingUnit.Width
            fPrice = DirectCast(Me, Global.WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Half Moon 4 9-16", "0", fPrice, 0, Global.WeltaRia.Data.PricingReturnCodes.NoRound, m_iPriceBookID)
            fHistoryPrice = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 17915, fHistoryPrice, False)
        End If

        ' Half-moon tier 2 has the same answered, non-standard test, so jamb width Other again
        ' reaches this tier before tier 3.
        bMatch = winProps.iShape = WindowTypes.HalfMoon AndAlso winProps.QV17_Frame_JambWidthAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q17_Frame_JambWidth)
        bMatch = bMatch AndAlso winProps.QV17_Frame_JambWidthAnswer <> "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q17_Frame_JambWidth)
        If Not bMatch Then
            bMatch = winProps.iShape = WindowTypes.HalfMoon AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "8 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q29_Frame_OtherJambExtensionWidth)
        End If
        If Not bMatch Then
            bMatch = winProps.iShape = WindowTypes.HalfMoon AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "9 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q29_Frame_OtherJambExtensionWidth)
        End If
        If Not bMatch Then
            ' The same Custom range applies as for arches, above 5.5 and up to 9.25, with both Q29
            ' and Q27 visible.
            bMatch = winProps.iShape = WindowTypes.HalfMoon AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(winProps.Q29_Frame_OtherJambExtensionWidth)
            bMatch = bMatch AndAlso winProps.QV27_Frame_CustomJambOverallWidthFloatValue <= 9.25F AndAlso IsVisible(winProps.Q27_Frame_CustomJambOverallWidthFreeNumeric)
            bMatch = bMatch AndAlso winProps.QV27_Frame_CustomJambOverallWidthFloatValue > 5.5F AndAlso IsVisible(winProps.Q27_Frame_CustomJambOverallWidthFreeNumeric)
        End If
        If bMatch Then
            fPrice = winPMC.ContainingUnit.Width
            fPrice = DirectCast(Me, Global.WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Half Moon 9 1-4", "0", fPrice, 0, Global.WeltaRia.Data.PricingReturnCodes.NoRound, m_iPriceBookID)
            fHistoryPrice = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 17922, fHistoryPrice, False)
        End If

        ' Half-moon tier 3 also checks no visibility. Its table key differs from the arch key only
        ' in the shape name.
        bMatch = winProps.iShape = WindowTypes.HalfMoon AndAlso winProps.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bMatch = bMatch AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom"
        bMatch = bMatch AndAlso winProps.QV27_Frame_CustomJambOverallWidthFloatValue > 9.25F
        bMatch = bMatch AndAlso winProps.QV27_Frame_CustomJambOverallWidthFloatValue <= 12.25F
        If bMatch Then
            fPrice = winPMC.ContainingUnit.Width
            fPrice = DirectCast(Me, Global.WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Half Moon 12 1-4", "0", fPrice, 0, Global.WeltaRia.Data.PricingReturnCodes.NoRound, m_iPriceBookID)
            fHistoryPrice = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 17926, fHistoryPrice, False)
        End If

        ' Transom Extended Arch
        bMatch = winProps.iShape = WindowTypes.ExtendedArch AndAlso winProps.QV17_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q17_Frame_JambWidth)
        ' The extended-arch tier 1 mirrors the other shapes, with the OR fallback on the 4 9/16
        ' base jamb depth answer.
        If Not bMatch Then
            bMatch = winProps.iShape = WindowTypes.ExtendedArch AndAlso winProps.QV32_Frame_BaseJambDepthAnswer = "4 9/16""" AndAlso IsVisible(winProps.Q32_Frame_BaseJambDepth)
        End If
        If bMatch Then
            fPrice = winPMC.ContainingUnit.Width
            fPrice = DirectCast(Me, Global.WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Extended Arch 4 9-16", "0", fPrice, 0, Global.WeltaRia.Data.PricingReturnCodes.NoRound, m_iPriceBookID)
            fHistoryPrice = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 11120, fHistoryPrice, False)
        End If

        ' Extended-arch tier 2 matches on an answered, non-standard jamb width or on one of the
        ' extension answers that follow.
        bMatch = winProps.iShape = WindowTypes.ExtendedArch AndAlso winProps.QV17_Frame_JambWidthAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q17_Frame_JambWidth)
        bMatch = bMatch AndAlso winProps.QV17_Frame_JambWidthAnswer <> "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q17_Frame_JambWidth)
        If Not bMatch Then
            bMatch = winProps.iShape = WindowTypes.ExtendedArch AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "8 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q29_Frame_OtherJambExtensionWidth)
        End If
        If Not bMatch Then
            bMatch = winProps.iShape = WindowTypes.ExtendedArch AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "9 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q29_Frame_OtherJambExtensionWidth)
        End If
        If Not bMatch Then
            bMatch = winProps.iShape = WindowTypes.ExtendedArch AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(winProps.Q29_Frame_OtherJambExtensionWidth)
            bMatch = bMatch AndAlso winProps.QV27_Frame_CustomJambOverallWidthFloatValue <= 9.25F AndAlso IsVisible(winProps.Q27_Frame_CustomJambOverallWidthFreeNumeric)
            bMatch = bMatch AndAlso winProps.QV27_Frame_CustomJambOverallWidthFloatValue > 5.5F AndAlso IsVisible(winProps.Q27_Frame_CustomJambOverallWidthFreeNumeric)
        End If
        If bMatch Then
            fPrice = winPMC.ContainingUnit.Width
            fPrice = DirectCast(Me, Global.WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Extended Arch 9 1-4", "0", fPrice, 0, Global.WeltaRia.Data.PricingReturnCodes.NoRound, m_iPriceBookID)
            fHistoryPrice = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 17884, fHistoryPrice, False)
        End If

        ' Extended-arch tier 3 covers custom widths above 9.25 up to 12.25 and is tested after
        ' tier 2, so its price is applied last when both match.
        bMatch = winProps.iShape = WindowTypes.ExtendedArch AndAlso winProps.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bMatch = bMatch AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom"
        bMatch = bMatch AndAlso winProps.QV27_Frame_CustomJambOverallWidthFloatValue > 9.25F
        bMatch = bMatch AndAlso winProps.QV27_Frame_CustomJambOverallWidthFloatValue <= 12.25F
        If bMatch Then
            fPrice = winPMC.ContainingUnit.Width
            fPrice = DirectCast(Me, Global.WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Extended Arch 12 1-4", "0", fPrice, 0, Global.WeltaRia.Data.PricingReturnCodes.NoRound, m_iPriceBookID)
            fHistoryPrice = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 11129, fHistoryPrice, False)
        End If

        ' Transom Ellipse
        bMatch = winProps.iShape = WindowTypes.Ellipse AndAlso winProps.QV17_Frame_JambWidthAnswer = "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q17_Frame_JambWidth)
        ' The ellipse tier 1 uses the same standard-width or base-depth OR.
        If Not bMatch Then
            bMatch = winProps.iShape = WindowTypes.Ellipse AndAlso winProps.QV32_Frame_BaseJambDepthAnswer = "4 9/16""" AndAlso IsVisible(winProps.Q32_Frame_BaseJambDepth)
        End If
        If bMatch Then
            fPrice = winPMC.ContainingUnit.Width
            fPrice = DirectCast(Me, Global.WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Ellipse 4 9-16", "0", fPrice, 0, Global.WeltaRia.Data.PricingReturnCodes.NoRound, m_iPriceBookID)
            fHistoryPrice = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 11094, fHistoryPrice, False)
        End If

        ' Ellipse tier 2 uses the same answered, non-standard jamb width test and extension
        ' fallbacks as the other shapes.
        bMatch = winProps.iShape = WindowTypes.Ellipse AndAlso winProps.QV17_Frame_JambWidthAnswer <> "Unanswered" AndAlso IsVisible(winProps.Q17_Frame_JambWidth)
        bMatch = bMatch AndAlso winProps.QV17_Frame_JambWidthAnswer <> "4 5/8"" (Standard Jamb Width - No Extension)" AndAlso IsVisible(winProps.Q17_Frame_JambWidth)
        If Not bMatch Then
            bMatch = winProps.iShape = WindowTypes.Ellipse AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "8 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q29_Frame_OtherJambExtensionWidth)
        End If
        If Not bMatch Then
            bMatch = winProps.iShape = WindowTypes.Ellipse AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "9 1/4"" (Extended to Interior)" AndAlso IsVisible(winProps.Q29_Frame_OtherJambExtensionWidth)
        End If
        If Not bMatch Then
            bMatch = winProps.iShape = WindowTypes.Ellipse AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso IsVisible(winProps.Q29_Frame_OtherJambExtensionWidth)
            bMatch = bMatch AndAlso winProps.QV27_Frame_CustomJambOverallWidthFloatValue <= 9.25F AndAlso IsVisible(winProps.Q27_Frame_CustomJambOverallWidthFreeNumeric)
            bMatch = bMatch AndAlso winProps.QV27_Frame_CustomJambOverallWidthFloatValue > 5.5F AndAlso IsVisible(winProps.Q27_Frame_CustomJambOverallWidthFreeNumeric)
        End If
        If bMatch Then
            fPrice = winPMC.ContainingUnit.Width
            fPrice = DirectCast(Me, Global.WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Ellipse 9 1-4", "0", fPrice, 0, Global.WeltaRia.Data.PricingReturnCodes.NoRound, m_iPriceBookID)
            fHistoryPrice = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 17813, fHistoryPrice, False)
        End If

        ' Ellipse tier 3 covers custom widths above 9.25 up to 12.25 without visibility checks.
        bMatch = winProps.iShape = WindowTypes.Ellipse AndAlso winProps.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bMatch = bMatch AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom"
        bMatch = bMatch AndAlso winProps.QV27_Frame_CustomJambOverallWidthFloatValue > 9.25F
        bMatch = bMatch AndAlso winProps.QV27_Frame_CustomJambOverallWidthFloatValue <= 12.25F
        If bMatch Then
            fPrice = winPMC.ContainingUnit.Width
            fPrice = DirectCast(Me, Global.WeltaRia.VSAPKLibrary).DataAccess.LookupPricingDim("Transom Ellipse 12 1-4", "0", fPrice, 0, Global.WeltaRia.Data.PricingReturnCodes.NoRound, m_iPriceBookID)
            fHistoryPrice = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 11100, fHistoryPrice, False)
        End If

        ' Custom jamb widths over 12 1/4
        bMatch = winProps.iShape = WindowTypes.HalfMoon AndAlso winProps.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        ' Custom widths above 12.25 have no upper bound and no lookup: the price is a fixed
        ' constant. These blocks come after all table tiers. For a half-moon with Q17 visible and
        ' custom width 13, tier 2 first sets the 9 1/4 table price, and this block then sets the
        ' price again.
        bMatch = bMatch AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom"
        bMatch = bMatch AndAlso winProps.QV27_Frame_CustomJambOverallWidthFloatValue > 12.25F
        If bMatch Then
            ' The reset to zero comes before the addition, so a value left in fPrice from an
            ' earlier lookup in this call is not added to the constant.
            fPrice = 0
            fPrice += 999998
            fHistoryPrice = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 11491, fHistoryPrice, False)
        End If

        ' The ellipse check for widths above 12.25 uses the same three answers and sets the same
        ' fixed price, with its own history code.
        bMatch = winProps.iShape = WindowTypes.Ellipse AndAlso winProps.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bMatch = bMatch AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom"
        bMatch = bMatch AndAlso winProps.QV27_Frame_CustomJambOverallWidthFloatValue > 12.25F
        If bMatch Then
            fPrice = 0
            fPrice += 999998
            fHistoryPrice = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 11516, fHistoryPrice, False)
        End If

        ' The arch check for widths above 12.25 comes after the arch tier 3 block, so for widths
        ' above 12.25 the fixed value is applied after any tier 2 price.
        bMatch = winProps.iShape = WindowTypes.Arch AndAlso winProps.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bMatch = bMatch AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom"
        bMatch = bMatch AndAlso winProps.QV27_Frame_CustomJambOverallWidthFloatValue > 12.25F
        If bMatch Then
            fPrice = 0
            fPrice += 999998
            fHistoryPrice = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 11529, fHistoryPrice, False)
        End If

        ' The extended-arch check for widths above 12.25 is the last block, so its fixed price is
        ' the final one written for an extended arch in this range.
        bMatch = winProps.iShape = WindowTypes.ExtendedArch AndAlso winProps.QV17_Frame_JambWidthAnswer = "Other (Jamb Extension Included)"
        bMatch = bMatch AndAlso winProps.QV29_Frame_OtherJambExtensionWidthAnswer = "Custom"
        bMatch = bMatch AndAlso winProps.QV27_Frame_CustomJambOverallWidthFloatValue > 12.25F
        If bMatch Then
            fPrice = 0
            fPrice += 999998
            fHistoryPrice = fPrice
            winPMC.SetPriceModValue("Base Price", fPrice)
            AddPricingHistory("Base Price", fPrice, iUnit, -1, SubUnitTypes.NotSpecified, -1, "=", 11539, fHistoryPrice, False)
        End If
   End Sub
End Class
