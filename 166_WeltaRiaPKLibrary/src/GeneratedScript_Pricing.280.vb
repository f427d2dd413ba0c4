' Sets a window's base price through a tree of private pricing methods that branch on frame width,
' then frame height, then base jamb depth. R77369 picks a width band and calls one band method.
' Each band method, and R77375 to R77377, tests the frame height against 81 3/16 (81.1875) and
' calls one leaf. Each leaf matches the jamb depth answer against two pairs of strings. A matching
' leaf writes a fixed amount as the Base Price into the PriceModContainer handed down the chain
' and logs that amount through AddPricingHistory with the same unit index. All methods share one
' signature and pass every argument on unchanged, so the leaves write into the caller's container
' for the caller's unit.
Partial Public Class GeneratedScript_Pricing
  Inherits NonCS_Pricing
  ''' <summary>
  ''' Leaf that sets the Base Price from the jamb depth alone. It charges 4961 for a 5 1/2 or 5 3/8
  ''' inch answer and 5059 for a 7 1/4 or 6 5/8 inch answer. The two If blocks test four distinct
  ''' strings, so at most one of them fires. An answer outside those four, or Nothing (which Visual
  ''' Basic string equality treats as an empty string), sets no price and writes no history entry.
  ''' In that case the container keeps whatever Base Price it already had.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB9_R77704(ByVal wsProps As WindowSetInfo_PB9, _
                               ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, _
                               ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    ' Both locals are Single. Every amount in this file is a whole number well under 2^24, so each
    ' one is held exactly.
    Dim dblUnitPrice, dblDelta As Single


    '781   If (PB9.QV11_Frame_BaseJambDepthAnswer.Value = "5 1/2""" OrElse PB9.QV11_Frame_BaseJambDepthAnswer.Value = "5 3/8""") Then
    If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then
      ' The running price is reset to 0 before the amount is added. Because of this, the value
      ' written equals the amount itself, whatever an earlier block left in the local.
      dblUnitPrice = 0
      dblUnitPrice += 4961
      ' The delta is taken after the reset, so it equals the whole price rather than a change from
      ' an earlier amount. Every branch in this file passes the "=" operator with it.
      dblDelta = dblUnitPrice
      ' The container is the caller's object, so the price set here is what the caller sees after
      ' this method returns.
      winPMC.SetPriceModValue("Base Price", dblUnitPrice)
      ' The history entry is written after the price is set and carries the same amount, the
      ' caller's unit index and a number of its own. Across this file, consecutive branches pass
      ' consecutive numbers.
      AddPricingHistory("Base Price", dblUnitPrice, iUnit, -1, SubUnitTypes.DM, -1, "=", 79211, dblDelta, False)
    End If


    '784   If (PB9.QV11_Frame_BaseJambDepthAnswer.Value = "7 1/4""" OrElse PB9.QV11_Frame_BaseJambDepthAnswer.Value = "6 5/8""") Then
    If (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then
      ' The deeper pair of answers uses the same steps as the block above; only the amount (5059)
      ' and the history number differ.
      dblUnitPrice = 0
      dblUnitPrice += 5059
      dblDelta = dblUnitPrice
      winPMC.SetPriceModValue("Base Price", dblUnitPrice)
      AddPricingHistory("Base Price", dblUnitPrice, iUnit, -1, SubUnitTypes.DM, -1, "=", 79212, dblDelta, False)
    End If
  End Sub

  ''' <summary>
  ''' Leaf with the same structure as R77704 at a higher tier: 8492 for 5 1/2 or 5 3/8 inch, and
  ''' 8590 for 7 1/4 or 6 5/8 inch. The deeper pair again costs 98 more.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB9_R77705(ByVal wsProps As WindowSetInfo_PB9, _
                               ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, _
                               ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim dblUnitPrice, dblDelta As Single


    '793   If (PB9.QV11_Frame_BaseJambDepthAnswer.Value = "5 1/2""" OrElse PB9.QV11_Frame_BaseJambDepthAnswer.Value = "5 3/8""") Then
    If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then
      ' Reset then add, so the Base Price written is exactly 8492 and the logged delta is 8492.
      dblUnitPrice = 0
      dblUnitPrice += 8492
      dblDelta = dblUnitPrice
      winPMC.SetPriceModValue("Base Price", dblUnitPrice)
      AddPricingHistory("Base Price", dblUnitPrice, iUnit, -1, SubUnitTypes.DM, -1, "=", 79213, dblDelta, False)
    End If


    '796   If (PB9.QV11_Frame_BaseJambDepthAnswer.Value = "7 1/4""" OrElse PB9.QV11_Frame_BaseJambDepthAnswer.Value = "6 5/8""") Then
    If (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then
      ' Chosen only for the 7 1/4 or 6 5/8 inch strings, and it writes 8590.
      dblUnitPrice = 0
      dblUnitPrice += 8590
      dblDelta = dblUnitPrice
      winPMC.SetPriceModValue("Base Price", dblUnitPrice)
      AddPricingHistory("Base Price", dblUnitPrice, iUnit, -1, SubUnitTypes.DM, -1, "=", 79214, dblDelta, False)
    End If
  End Sub

  ''' <summary>
  ''' Height split with no width test of its own. When the height field is visible, heights up to
  ''' 81.1875 go to R77706 and taller heights go to R77707. When the field is hidden, neither leaf
  ''' runs and no Base Price is set.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB9_R77375(ByVal wsProps As WindowSetInfo_PB9, _
                               ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, _
                               ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


    ' The bound is inclusive on this side. A height of 81.1875 goes to R77706, and 81.25 fails
    ' here and passes the next test.
    If (winProps.DV3_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then GeneratePriceMods_PB9_R77706(wsProps, winProps, gaProps, winPMC, iUnit)


    ' This test is the exact complement of the one above on the height value, so a visible height
    ' reaches exactly one leaf.
    If (winProps.DV3_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then GeneratePriceMods_PB9_R77707(wsProps, winProps, gaProps, winPMC, iUnit)
  End Sub

  ''' <summary>
  ''' Leaf for the lower height under R77375: 5341 for 5 1/2 or 5 3/8 inch, and 5449 for 7 1/4 or 6
  ''' 5/8 inch. Any other answer leaves the container unchanged.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB9_R77706(ByVal wsProps As WindowSetInfo_PB9, _
                               ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, _
                               ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim dblUnitPrice, dblDelta As Single


    '804   If (PB9.QV11_Frame_BaseJambDepthAnswer.Value = "5 1/2""" OrElse PB9.QV11_Frame_BaseJambDepthAnswer.Value = "5 3/8""") Then
    If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then
      dblUnitPrice = 0
      dblUnitPrice += 5341
      dblDelta = dblUnitPrice
      winPMC.SetPriceModValue("Base Price", dblUnitPrice)
      AddPricingHistory("Base Price", dblUnitPrice, iUnit, -1, SubUnitTypes.DM, -1, "=", 79215, dblDelta, False)
    End If


    '807   If (PB9.QV11_Frame_BaseJambDepthAnswer.Value = "7 1/4""" OrElse PB9.QV11_Frame_BaseJambDepthAnswer.Value = "6 5/8""") Then
    If (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then
      ' The deeper depth pair costs 108 more here (5449 against 5341).
      dblUnitPrice = 0
      dblUnitPrice += 5449
      dblDelta = dblUnitPrice
      winPMC.SetPriceModValue("Base Price", dblUnitPrice)
      AddPricingHistory("Base Price", dblUnitPrice, iUnit, -1, SubUnitTypes.DM, -1, "=", 79216, dblDelta, False)
    End If
  End Sub

  ''' <summary>
  ''' Leaf for heights above 81.1875 under R77375: 9518 for 5 1/2 or 5 3/8 inch, and 9626 for 7 1/4
  ''' or 6 5/8 inch.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB9_R77707(ByVal wsProps As WindowSetInfo_PB9, _
                               ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, _
                               ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim dblUnitPrice, dblDelta As Single


    '816   If (PB9.QV11_Frame_BaseJambDepthAnswer.Value = "5 1/2""" OrElse PB9.QV11_Frame_BaseJambDepthAnswer.Value = "5 3/8""") Then
    If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then
      ' The amount is written as an absolute Base Price, not added to the lower-height price from
      ' R77706; only one of the two leaves runs for a given height.
      dblUnitPrice = 0
      dblUnitPrice += 9518
      dblDelta = dblUnitPrice
      winPMC.SetPriceModValue("Base Price", dblUnitPrice)
      AddPricingHistory("Base Price", dblUnitPrice, iUnit, -1, SubUnitTypes.DM, -1, "=", 79217, dblDelta, False)
    End If


    '819   If (PB9.QV11_Frame_BaseJambDepthAnswer.Value = "7 1/4""" OrElse PB9.QV11_Frame_BaseJambDepthAnswer.Value = "6 5/8""") Then
    If (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then
      dblUnitPrice = 0
      dblUnitPrice += 9626
      dblDelta = dblUnitPrice
      winPMC.SetPriceModValue("Base Price", dblUnitPrice)
      AddPricingHistory("Base Price", dblUnitPrice, iUnit, -1, SubUnitTypes.DM, -1, "=", 79218, dblDelta, False)
    End If
  End Sub

  ''' <summary>
  ''' Height split like R77375, routing to R77708 when the visible height is at most 81.1875 and to
  ''' R77709 when it is above.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB9_R77376(ByVal wsProps As WindowSetInfo_PB9, _
                               ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, _
                               ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


    ' Example: a visible height of 72 passes here and reaches R77708. A hidden height field fails
    ' both tests whatever its value.
    If (winProps.DV3_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then GeneratePriceMods_PB9_R77708(wsProps, winProps, gaProps, winPMC, iUnit)


    If (winProps.DV3_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then GeneratePriceMods_PB9_R77709(wsProps, winProps, gaProps, winPMC, iUnit)
  End Sub

  ''' <summary>
  ''' Leaf for the lower height under R77376: 6199 for 5 1/2 or 5 3/8 inch, and 6306 for 7 1/4 or 6
  ''' 5/8 inch.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB9_R77708(ByVal wsProps As WindowSetInfo_PB9, _
                               ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, _
                               ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim dblUnitPrice, dblDelta As Single


    '827   If (PB9.QV11_Frame_BaseJambDepthAnswer.Value = "5 1/2""" OrElse PB9.QV11_Frame_BaseJambDepthAnswer.Value = "5 3/8""") Then
    If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then
      dblUnitPrice = 0
      dblUnitPrice += 6199
      dblDelta = dblUnitPrice
      winPMC.SetPriceModValue("Base Price", dblUnitPrice)
      AddPricingHistory("Base Price", dblUnitPrice, iUnit, -1, SubUnitTypes.DM, -1, "=", 79219, dblDelta, False)
    End If


    '830   If (PB9.QV11_Frame_BaseJambDepthAnswer.Value = "7 1/4""" OrElse PB9.QV11_Frame_BaseJambDepthAnswer.Value = "6 5/8""") Then
    If (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then
      dblUnitPrice = 0
      dblUnitPrice += 6306
      dblDelta = dblUnitPrice
      winPMC.SetPriceModValue("Base Price", dblUnitPrice)
      AddPricingHistory("Base Price", dblUnitPrice, iUnit, -1, SubUnitTypes.DM, -1, "=", 79220, dblDelta, False)
    End If
  End Sub

  ''' <summary>
  ''' Leaf for the taller height under R77376: 11027 for 5 1/2 or 5 3/8 inch, and 11135 for 7 1/4 or
  ''' 6 5/8 inch. These are the largest amounts after those of R77711.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB9_R77709(ByVal wsProps As WindowSetInfo_PB9, _
                               ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, _
                               ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim dblUnitPrice, dblDelta As Single


    '839   If (PB9.QV11_Frame_BaseJambDepthAnswer.Value = "5 1/2""" OrElse PB9.QV11_Frame_BaseJambDepthAnswer.Value = "5 3/8""") Then
    If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then
      dblUnitPrice = 0
      dblUnitPrice += 11027
      dblDelta = dblUnitPrice
      winPMC.SetPriceModValue("Base Price", dblUnitPrice)
      AddPricingHistory("Base Price", dblUnitPrice, iUnit, -1, SubUnitTypes.DM, -1, "=", 79221, dblDelta, False)
    End If


    '842   If (PB9.QV11_Frame_BaseJambDepthAnswer.Value = "7 1/4""" OrElse PB9.QV11_Frame_BaseJambDepthAnswer.Value = "6 5/8""") Then
    If (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then
      dblUnitPrice = 0
      dblUnitPrice += 11135
      dblDelta = dblUnitPrice
      winPMC.SetPriceModValue("Base Price", dblUnitPrice)
      AddPricingHistory("Base Price", dblUnitPrice, iUnit, -1, SubUnitTypes.DM, -1, "=", 79222, dblDelta, False)
    End If
  End Sub

  ''' <summary>
  ''' Height split like R77375, routing to R77710 at or below 81.1875 and to R77711 above it.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB9_R77377(ByVal wsProps As WindowSetInfo_PB9, _
                               ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, _
                               ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


    If (winProps.DV3_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then GeneratePriceMods_PB9_R77710(wsProps, winProps, gaProps, winPMC, iUnit)


    If (winProps.DV3_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then GeneratePriceMods_PB9_R77711(wsProps, winProps, gaProps, winPMC, iUnit)
  End Sub

  ''' <summary>
  ''' Leaf for the lower height under R77377: 6892 for 5 1/2 or 5 3/8 inch, and 7019 for 7 1/4 or 6
  ''' 5/8 inch. Here the deeper pair costs 127 more.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB9_R77710(ByVal wsProps As WindowSetInfo_PB9, _
                               ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, _
                               ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim dblUnitPrice, dblDelta As Single


    '850   If (PB9.QV11_Frame_BaseJambDepthAnswer.Value = "5 1/2""" OrElse PB9.QV11_Frame_BaseJambDepthAnswer.Value = "5 3/8""") Then
    If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then
      dblUnitPrice = 0
      dblUnitPrice += 6892
      dblDelta = dblUnitPrice
      winPMC.SetPriceModValue("Base Price", dblUnitPrice)
      AddPricingHistory("Base Price", dblUnitPrice, iUnit, -1, SubUnitTypes.DM, -1, "=", 79223, dblDelta, False)
    End If


    '853   If (PB9.QV11_Frame_BaseJambDepthAnswer.Value = "7 1/4""" OrElse PB9.QV11_Frame_BaseJambDepthAnswer.Value = "6 5/8""") Then
    If (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then
      dblUnitPrice = 0
      dblUnitPrice += 7019
      dblDelta = dblUnitPrice
      winPMC.SetPriceModValue("Base Price", dblUnitPrice)
      AddPricingHistory("Base Price", dblUnitPrice, iUnit, -1, SubUnitTypes.DM, -1, "=", 79224, dblDelta, False)
    End If
  End Sub

  ''' <summary>
  ''' Leaf for the taller height under R77377: 12177 for 5 1/2 or 5 3/8 inch, and 12304 for 7 1/4 or
  ''' 6 5/8 inch. These are the highest Base Prices written in this file.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB9_R77711(ByVal wsProps As WindowSetInfo_PB9, _
                               ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, _
                               ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim dblUnitPrice, dblDelta As Single


    '862   If (PB9.QV11_Frame_BaseJambDepthAnswer.Value = "5 1/2""" OrElse PB9.QV11_Frame_BaseJambDepthAnswer.Value = "5 3/8""") Then
    If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then
      ' As in every leaf, the local is zeroed first, so 12177 is written and logged as both price
      ' and delta.
      dblUnitPrice = 0
      dblUnitPrice += 12177
      dblDelta = dblUnitPrice
      winPMC.SetPriceModValue("Base Price", dblUnitPrice)
      AddPricingHistory("Base Price", dblUnitPrice, iUnit, -1, SubUnitTypes.DM, -1, "=", 79225, dblDelta, False)
    End If


    '865   If (PB9.QV11_Frame_BaseJambDepthAnswer.Value = "7 1/4""" OrElse PB9.QV11_Frame_BaseJambDepthAnswer.Value = "6 5/8""") Then
    If (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then
      dblUnitPrice = 0
      dblUnitPrice += 12304
      dblDelta = dblUnitPrice
      winPMC.SetPriceModValue("Base Price", dblUnitPrice)
      AddPricingHistory("Base Price", dblUnitPrice, iUnit, -1, SubUnitTypes.DM, -1, "=", 79226, dblDelta, False)
    End If
  End Sub

  ''' <summary>
  ''' Width dispatcher sitting above the height splits. It reads only the width value and its
  ''' visibility; the height and depth tests happen in the methods it calls.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB9_R77369(ByVal wsProps As WindowSetInfo_PB9, _
                               ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, _
                               ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


    ' Each width band is its own If, so every band whose test passes runs, in this order: above 0
    ' up to 90 1/8 calls R77378, above 90 1/8 up to 106 5/8 calls R77379, above 106 5/8 up to 126
    ' 1/8 calls R77380, and above 126 1/8 up to 142 1/2 calls R77381. A width of zero or less, a
    ' width above 142 1/2, or a hidden width field calls nothing, and no base price is set here.
    If (winProps.DV9_FrameWidthValue <= 90.125 AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue > 0.0) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then GeneratePriceMods_PB9_R77378(wsProps, winProps, gaProps, winPMC, iUnit)


    ' Worked trace: a visible width of 100 is above 90.125 and at most 106.625, so only this call
    ' runs. With a visible height of 70, R77379 then calls R77714, and a "7 1/4" inch answer sets
    ' the Base Price to 5449.
    If (winProps.DV9_FrameWidthValue <= 106.625 AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue > 90.125 AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then GeneratePriceMods_PB9_R77379(wsProps, winProps, gaProps, winPMC, iUnit)


    ' Upper bounds are inclusive, so a width of exactly 106.625 stays in the band above and does
    ' not reach R77380.
    If (winProps.DV9_FrameWidthValue <= 126.125 AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue > 106.625 AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then GeneratePriceMods_PB9_R77380(wsProps, winProps, gaProps, winPMC, iUnit)


    ' A width of 150 fails all four tests, so this method sets no price for it.
    If (winProps.DV9_FrameWidthValue <= 142.5 AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue > 126.125 AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then GeneratePriceMods_PB9_R77381(wsProps, winProps, gaProps, winPMC, iUnit)
  End Sub

  ''' <summary>
  ''' First width band, split on height into R77712 or R77713. Those leaves charge the same amounts
  ''' as R77704 and R77705, but log different history numbers.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB9_R77378(ByVal wsProps As WindowSetInfo_PB9, _
                               ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, _
                               ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


    ' Heights at or below 81.1875 take the cheaper leaf in this band.
    If (winProps.DV3_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then GeneratePriceMods_PB9_R77712(wsProps, winProps, gaProps, winPMC, iUnit)


    If (winProps.DV3_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then GeneratePriceMods_PB9_R77713(wsProps, winProps, gaProps, winPMC, iUnit)
  End Sub

  ''' <summary>
  ''' Leaf for the first width band and lower height: 4961 for 5 1/2 or 5 3/8 inch, and 5059 for 7
  ''' 1/4 or 6 5/8 inch.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB9_R77712(ByVal wsProps As WindowSetInfo_PB9, _
                               ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, _
                               ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim dblUnitPrice, dblDelta As Single


    '878   If (PB9.QV11_Frame_BaseJambDepthAnswer.Value = "5 1/2""" OrElse PB9.QV11_Frame_BaseJambDepthAnswer.Value = "5 3/8""") Then
    If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then
      dblUnitPrice = 0
      dblUnitPrice += 4961
      dblDelta = dblUnitPrice
      winPMC.SetPriceModValue("Base Price", dblUnitPrice)
      AddPricingHistory("Base Price", dblUnitPrice, iUnit, -1, SubUnitTypes.DM, -1, "=", 79227, dblDelta, False)
    End If


    '881   If (PB9.QV11_Frame_BaseJambDepthAnswer.Value = "7 1/4""" OrElse PB9.QV11_Frame_BaseJambDepthAnswer.Value = "6 5/8""") Then
    If (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then
      dblUnitPrice = 0
      dblUnitPrice += 5059
      dblDelta = dblUnitPrice
      winPMC.SetPriceModValue("Base Price", dblUnitPrice)
      AddPricingHistory("Base Price", dblUnitPrice, iUnit, -1, SubUnitTypes.DM, -1, "=", 79228, dblDelta, False)
    End If
  End Sub

  ''' <summary>
  ''' Leaf for the first width band and taller height: 8492 for 5 1/2 or 5 3/8 inch, and 8590 for 7
  ''' 1/4 or 6 5/8 inch.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB9_R77713(ByVal wsProps As WindowSetInfo_PB9, _
                               ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, _
                               ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim dblUnitPrice, dblDelta As Single


    '886   If (PB9.QV11_Frame_BaseJambDepthAnswer.Value = "5 1/2""" OrElse PB9.QV11_Frame_BaseJambDepthAnswer.Value = "5 3/8""") Then
    If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then
      dblUnitPrice = 0
      dblUnitPrice += 8492
      dblDelta = dblUnitPrice
      winPMC.SetPriceModValue("Base Price", dblUnitPrice)
      AddPricingHistory("Base Price", dblUnitPrice, iUnit, -1, SubUnitTypes.DM, -1, "=", 79229, dblDelta, False)
    End If


    '889   If (PB9.QV11_Frame_BaseJambDepthAnswer.Value = "7 1/4""" OrElse PB9.QV11_Frame_BaseJambDepthAnswer.Value = "6 5/8""") Then
    If (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then
      dblUnitPrice = 0
      dblUnitPrice += 8590
      dblDelta = dblUnitPrice
      winPMC.SetPriceModValue("Base Price", dblUnitPrice)
      AddPricingHistory("Base Price", dblUnitPrice, iUnit, -1, SubUnitTypes.DM, -1, "=", 79230, dblDelta, False)
    End If
  End Sub

  ''' <summary>
  ''' Second width band, above 90 1/8 up to 106 5/8, split on height into R77714 or R77715. Those
  ''' leaves repeat the amounts of R77706 and R77707.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB9_R77379(ByVal wsProps As WindowSetInfo_PB9, _
                               ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, _
                               ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


    ' Example: a visible height of 80 takes this branch. A visible height of 85 skips it and takes
    ' the next one.
    If (winProps.DV3_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then GeneratePriceMods_PB9_R77714(wsProps, winProps, gaProps, winPMC, iUnit)


    If (winProps.DV3_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then GeneratePriceMods_PB9_R77715(wsProps, winProps, gaProps, winPMC, iUnit)
  End Sub

  ''' <summary>
  ''' Leaf for the second width band and lower height: 5341 for 5 1/2 or 5 3/8 inch, and 5449 for 7
  ''' 1/4 or 6 5/8 inch.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB9_R77714(ByVal wsProps As WindowSetInfo_PB9, _
                               ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, _
                               ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim dblUnitPrice, dblDelta As Single


    '896   If (PB9.QV11_Frame_BaseJambDepthAnswer.Value = "5 1/2""" OrElse PB9.QV11_Frame_BaseJambDepthAnswer.Value = "5 3/8""") Then
    If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then
      dblUnitPrice = 0
      dblUnitPrice += 5341
      dblDelta = dblUnitPrice
      winPMC.SetPriceModValue("Base Price", dblUnitPrice)
      AddPricingHistory("Base Price", dblUnitPrice, iUnit, -1, SubUnitTypes.DM, -1, "=", 79231, dblDelta, False)
    End If


    '899   If (PB9.QV11_Frame_BaseJambDepthAnswer.Value = "7 1/4""" OrElse PB9.QV11_Frame_BaseJambDepthAnswer.Value = "6 5/8""") Then
    If (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then
      dblUnitPrice = 0
      dblUnitPrice += 5449
      dblDelta = dblUnitPrice
      winPMC.SetPriceModValue("Base Price", dblUnitPrice)
      AddPricingHistory("Base Price", dblUnitPrice, iUnit, -1, SubUnitTypes.DM, -1, "=", 79232, dblDelta, False)
    End If
  End Sub

  ''' <summary>
  ''' Leaf for the second width band and taller height: 9518 for 5 1/2 or 5 3/8 inch, and 9626 for 7
  ''' 1/4 or 6 5/8 inch.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB9_R77715(ByVal wsProps As WindowSetInfo_PB9, _
                               ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, _
                               ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim dblUnitPrice, dblDelta As Single


    '904   If (PB9.QV11_Frame_BaseJambDepthAnswer.Value = "5 1/2""" OrElse PB9.QV11_Frame_BaseJambDepthAnswer.Value = "5 3/8""") Then
    If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then
      dblUnitPrice = 0
      dblUnitPrice += 9518
      dblDelta = dblUnitPrice
      winPMC.SetPriceModValue("Base Price", dblUnitPrice)
      AddPricingHistory("Base Price", dblUnitPrice, iUnit, -1, SubUnitTypes.DM, -1, "=", 79233, dblDelta, False)
    End If


    '907   If (PB9.QV11_Frame_BaseJambDepthAnswer.Value = "7 1/4""" OrElse PB9.QV11_Frame_BaseJambDepthAnswer.Value = "6 5/8""") Then
    If (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") Then
      ' Example: a width of 100, a height of 85 and a "6 5/8" inch answer end here, with a Base
      ' Price of 9626.
      dblUnitPrice = 0
      dblUnitPrice += 9626
      dblDelta = dblUnitPrice
      winPMC.SetPriceModValue("Base Price", dblUnitPrice)
      AddPricingHistory("Base Price", dblUnitPrice, iUnit, -1, SubUnitTypes.DM, -1, "=", 79234, dblDelta, False)
    End If
  End Sub

  ''' <summary>
  ''' Third width band, above 106 5/8 up to 126 1/8, split on height into R77716 or R77717.
  ''' </summary>
  <JitInPKCaching()> _
  Private Sub GeneratePriceMods_PB9_R77380(ByVal wsProps As WindowSetInfo_PB9, _
                               ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, _
                               ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)


    ' Same inclusive bound as the other height splits: 81.1875 goes to R77716, and anything taller
    ' goes to R77717.
    If (winProps.DV3_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then GeneratePriceMods_PB9_R77716(wsProps, winProps, gaProps, winPMC, iUnit)


    ' A hidden height field fails this test and the one above, so neither leaf runs for this width
    ' band.
    If (winProps.DV3_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then GeneratePriceMods_PB9_R77717(wsProps, winProps, gaProps, winPMC, iUnit)
  End Sub


End Class
