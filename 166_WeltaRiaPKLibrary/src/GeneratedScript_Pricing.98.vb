' Sets two glass price modifiers, "LowE-Plus Glass - Stock" and "LowE-Plus Glass - Non-Stock", on
' a window's PriceModContainer by looking up a fixed amount from the frame width and frame height.
' R86613 picks a width dispatcher from the exterior-view operating panel answer: R86635 for the
' two center-panel answers, R86614 for any other. Each dispatcher picks a leaf method by width
' band, and R85902 is a separate two-band dispatcher over its own leaves. Every leaf splits on
' height at 81.1875. It writes the same amount to both modifier names and records each write with
' AddPricingHistory under its own numeric id. Each dimension test also needs the free-entry
' dimension question to be visible; when it is not, no modifier is written on that path.
Partial Public Class GeneratedScript_Pricing
  Inherits NonCS_Pricing

  ''' <summary>
  ''' Chooses between two width tables based on the operating panel answer from the exterior view.
  ''' It writes nothing itself; all modifier values come from the leaf methods reached below.
  ''' </summary>
  <JitInPKCachingAttribute()>
  Private Sub GeneratePriceMods_PB7_R86613(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

    ' True only when the question is visible and the answer is neither center-panel value. The
    ' visibility check sits inside both halves, so a hidden question makes this false whatever the
    ' stale answer text holds.
    If (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) AndAlso (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) Then
      GeneratePriceMods_PB7_R86614(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' For a visible question this is the exact complement of the test above, so one of R86614 or
    ' R86635 runs, never both. For a hidden question neither runs, and the glass modifiers keep
    ' whatever value they already had.
    If (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) OrElse (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) Then
      GeneratePriceMods_PB7_R86635(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
  End Sub

  ''' <summary>
  ''' Splits frame width into four bands for the non-center-panel case: up to 85.9375, up to
  ''' 102.625, up to 122.125, and above. Each band calls one leaf, which sets the glass modifiers
  ''' from the frame height.
  ''' </summary>
  <JitInPKCachingAttribute()>
  Private Sub GeneratePriceMods_PB7_R86614(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

    ' The upper edge is inclusive, so a width of exactly 85.9375 goes to R86615 and not R86620.
    If (winProps.DV5_FrameWidthValue <= 85.9375 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
      GeneratePriceMods_PB7_R86615(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' The nested tests form half-open bands with a strict lower edge and an inclusive upper edge.
    ' For example, width 100 passes here (above 85.9375) and below (at most 102.625), so it
    ' reaches R86620.
    If (winProps.DV5_FrameWidthValue > 85.9375 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
      If (winProps.DV5_FrameWidthValue <= 102.625 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
        GeneratePriceMods_PB7_R86620(wsProps, winProps, gaProps, winPMC, iUnit)
      End If

      ' A width of 110 fails the 102.625 test above, passes this one, and then passes the 122.125
      ' test to reach R86625.
      If (winProps.DV5_FrameWidthValue > 102.625 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
        If (winProps.DV5_FrameWidthValue <= 122.125 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
          GeneratePriceMods_PB7_R86625(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
      End If
    End If

    ' This test stands outside the nested block but is still exclusive with the bands above,
    ' because those all stop at 122.125. For example, width 130 goes only to R86630.
    If (winProps.DV5_FrameWidthValue > 122.125 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
      GeneratePriceMods_PB7_R86630(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
  End Sub

  ''' <summary>
  ''' Leaf for the narrowest non-center band. It sets both glass modifiers to 757 for frames up to
  ''' 81.1875 tall and to 992 for taller ones.
  ''' </summary>
  <JitInPKCachingAttribute()>
  Private Sub GeneratePriceMods_PB7_R86615(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    ' One Single is reused for both modifiers in whichever height branch runs.
    Dim dPriceModValueNew As Single

    ' The 81.1875 edge is inclusive here, and the branch below uses a strict greater-than, so each
    ' visible height takes exactly one branch.
    If (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then

      ' Starting from zero before adding makes the result the plain table amount. Without the
      ' reset before the Non-Stock write further down, that modifier would get 757 + 757 = 1514
      ' instead of 757.
      dPriceModValueNew = 0
      dPriceModValueNew += 757

      ' PMV1 captures the value just computed and is passed to the history call as its own
      ' argument beside the working variable. At this point the two are equal.
      Dim PMV1 As Single = dPriceModValueNew
      ' The modifier is set by name in the container passed in by the caller. Because the height
      ' branches exclude each other, each name is written at most once per call.
      winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dPriceModValueNew)
      ' Each write carries its own history id (86616 to 86619 in this method). This shows which
      ' height branch and which modifier name produced a value, even when amounts repeat.
      AddPricingHistory("LowE-Plus Glass - Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 86616, PMV1, False)
      dPriceModValueNew = 0
      dPriceModValueNew += 757

      Dim PMV2 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Non-Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 86617, PMV2, False)
    End If

    ' Taller frames in this width band get 992 on both the Stock and Non-Stock modifiers.
    If (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then

      dPriceModValueNew = 0
      dPriceModValueNew += 992

      Dim PMV3 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 86618, PMV3, False)
      dPriceModValueNew = 0
      dPriceModValueNew += 992

      Dim PMV4 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Non-Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 86619, PMV4, False)
    End If
  End Sub

  ''' <summary>
  ''' Leaf for widths above 85.9375 up to 102.625. It sets 902 for frames up to 81.1875 tall and
  ''' 1176 above that, logged under ids 86621 to 86624.
  ''' </summary>
  <JitInPKCachingAttribute()>
  Private Sub GeneratePriceMods_PB7_R86620(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim dPriceModValueNew As Single

    If (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then

      ' The reset here keeps the amount at exactly 902, so it does not grow with earlier uses of
      ' the variable.
      dPriceModValueNew = 0
      dPriceModValueNew += 902

      Dim PMV1 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 86621, PMV1, False)
      dPriceModValueNew = 0
      dPriceModValueNew += 902

      Dim PMV2 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Non-Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 86622, PMV2, False)
    End If

    ' Frames taller than 81.1875 in this band get 1176 on both modifiers.
    If (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then

      dPriceModValueNew = 0
      dPriceModValueNew += 1176

      Dim PMV3 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 86623, PMV3, False)
      dPriceModValueNew = 0
      dPriceModValueNew += 1176

      Dim PMV4 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Non-Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 86624, PMV4, False)
    End If
  End Sub

  ''' <summary>
  ''' Leaf for widths above 102.625 up to 122.125. Both height branches set 1213, so height does not
  ''' change the amount. Ids 86626 to 86629 still record which branch ran.
  ''' </summary>
  <JitInPKCachingAttribute()>
  Private Sub GeneratePriceMods_PB7_R86625(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim dPriceModValueNew As Single

    ' For example, a height of 80 takes this branch and a height of 90 the next one; both give
    ' 1213.
    If (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then

      dPriceModValueNew = 0
      dPriceModValueNew += 1213

      Dim PMV1 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 86626, PMV1, False)
      dPriceModValueNew = 0
      dPriceModValueNew += 1213

      Dim PMV2 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Non-Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 86627, PMV2, False)
    End If

    If (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then

      dPriceModValueNew = 0
      dPriceModValueNew += 1213

      Dim PMV3 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 86628, PMV3, False)
      dPriceModValueNew = 0
      dPriceModValueNew += 1213

      Dim PMV4 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Non-Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 86629, PMV4, False)
    End If
  End Sub

  ''' <summary>
  ''' Leaf for widths above 122.125. It sets 1330 for frames up to 81.1875 tall and 1749 for taller
  ''' ones, under ids 86631 to 86634.
  ''' </summary>
  <JitInPKCachingAttribute()>
  Private Sub GeneratePriceMods_PB7_R86630(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim dPriceModValueNew As Single

    If (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then

      dPriceModValueNew = 0
      dPriceModValueNew += 1330

      Dim PMV1 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 86631, PMV1, False)
      dPriceModValueNew = 0
      dPriceModValueNew += 1330

      Dim PMV2 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Non-Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 86632, PMV2, False)
    End If

    ' This gives the largest amount of the non-center table, 1749, for the widest and tallest
    ' frames.
    If (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then

      dPriceModValueNew = 0
      dPriceModValueNew += 1749

      Dim PMV3 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 86633, PMV3, False)
      dPriceModValueNew = 0
      dPriceModValueNew += 1749

      Dim PMV4 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Non-Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 86634, PMV4, False)
    End If
  End Sub

  ''' <summary>
  ''' Width dispatcher for the two center-panel answers. It has the same four-band shape as R86614,
  ''' but with edges at 90.125, 106.625 and 126.125.
  ''' </summary>
  <JitInPKCachingAttribute()>
  Private Sub GeneratePriceMods_PB7_R86635(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

    ' Because these edges differ from R86614, the same frame can land in different leaves. For
    ' example, width 88 reaches R86620 for other answers but R86636 here.
    If (winProps.DV5_FrameWidthValue <= 90.125 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
      GeneratePriceMods_PB7_R86636(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' The band above 90.125 up to 106.625 goes to R86641. For example, width 100 lands here.
    If (winProps.DV5_FrameWidthValue > 90.125 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
      If (winProps.DV5_FrameWidthValue <= 106.625 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
        GeneratePriceMods_PB7_R86641(wsProps, winProps, gaProps, winPMC, iUnit)
      End If

      ' The band above 106.625 up to 126.125 reaches R86646 through the inner test. For example,
      ' width 120 lands there.
      If (winProps.DV5_FrameWidthValue > 106.625 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
        If (winProps.DV5_FrameWidthValue <= 126.125 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
          GeneratePriceMods_PB7_R86646(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
      End If
    End If

    ' Widths above 126.125 go to R86651. For example, width 124 would still be in R86646 here but
    ' in R86630 under the non-center table.
    If (winProps.DV5_FrameWidthValue > 126.125 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
      GeneratePriceMods_PB7_R86651(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
  End Sub

  ''' <summary>
  ''' Narrowest center-panel leaf. It sets 757 for frames up to 81.1875 tall, like R86615, but 2205
  ''' for taller ones, under ids 86637 to 86640.
  ''' </summary>
  <JitInPKCachingAttribute()>
  Private Sub GeneratePriceMods_PB7_R86636(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim dPriceModValueNew As Single

    If (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then

      dPriceModValueNew = 0
      dPriceModValueNew += 757

      Dim PMV1 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 86637, PMV1, False)
      dPriceModValueNew = 0
      dPriceModValueNew += 757

      Dim PMV2 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Non-Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 86638, PMV2, False)
    End If

    ' Taller frames here get 2205, compared with 992 for the matching non-center band.
    If (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then

      dPriceModValueNew = 0
      dPriceModValueNew += 2205

      Dim PMV3 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 86639, PMV3, False)
      dPriceModValueNew = 0
      dPriceModValueNew += 2205

      Dim PMV4 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Non-Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 86640, PMV4, False)
    End If
  End Sub

  ''' <summary>
  ''' Second center-panel band. Its amounts, 902 and 1176, match R86620, but its history ids are
  ''' 86642 to 86645.
  ''' </summary>
  <JitInPKCachingAttribute()>
  Private Sub GeneratePriceMods_PB7_R86641(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim dPriceModValueNew As Single

    If (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then

      dPriceModValueNew = 0
      dPriceModValueNew += 902

      Dim PMV1 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 86642, PMV1, False)
      dPriceModValueNew = 0
      dPriceModValueNew += 902

      Dim PMV2 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Non-Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 86643, PMV2, False)
    End If

    ' Frames taller than 81.1875 get 1176 on both modifiers.
    If (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then

      dPriceModValueNew = 0
      dPriceModValueNew += 1176

      Dim PMV3 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 86644, PMV3, False)
      dPriceModValueNew = 0
      dPriceModValueNew += 1176

      Dim PMV4 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Non-Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 86645, PMV4, False)
    End If
  End Sub

  ''' <summary>
  ''' Third center-panel band. Both height branches set 1213, as in R86625, logged under ids 86647
  ''' to 86650.
  ''' </summary>
  <JitInPKCachingAttribute()>
  Private Sub GeneratePriceMods_PB7_R86646(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim dPriceModValueNew As Single

    If (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then

      dPriceModValueNew = 0
      dPriceModValueNew += 1213

      Dim PMV1 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 86647, PMV1, False)
      dPriceModValueNew = 0
      dPriceModValueNew += 1213

      Dim PMV2 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Non-Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 86648, PMV2, False)
    End If

    ' The amount here equals the shorter-frame branch above, so only the history id shows which
    ' branch ran.
    If (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then

      dPriceModValueNew = 0
      dPriceModValueNew += 1213

      Dim PMV3 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 86649, PMV3, False)
      dPriceModValueNew = 0
      dPriceModValueNew += 1213

      Dim PMV4 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Non-Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 86650, PMV4, False)
    End If
  End Sub

  ''' <summary>
  ''' Widest center-panel band. It sets 1330 for shorter frames and 1749 for taller ones, as in
  ''' R86630, under ids 86652 to 86655.
  ''' </summary>
  <JitInPKCachingAttribute()>
  Private Sub GeneratePriceMods_PB7_R86651(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim dPriceModValueNew As Single

    If (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then

      dPriceModValueNew = 0
      dPriceModValueNew += 1330

      Dim PMV1 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 86652, PMV1, False)
      dPriceModValueNew = 0
      dPriceModValueNew += 1330

      Dim PMV2 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Non-Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 86653, PMV2, False)
    End If

    ' A frame wider than 126.125 and taller than 81.1875 ends here with 1749 on both modifiers.
    If (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then

      dPriceModValueNew = 0
      dPriceModValueNew += 1749

      Dim PMV3 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 86654, PMV3, False)
      dPriceModValueNew = 0
      dPriceModValueNew += 1749

      Dim PMV4 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Non-Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 86655, PMV4, False)
    End If
  End Sub

  ''' <summary>
  ''' A separate width dispatcher that does not test the operating panel answer. It has only two
  ''' bands, split at 116.1875, each leading to a leaf with its own amounts.
  ''' </summary>
  <JitInPKCachingAttribute()>
  Private Sub GeneratePriceMods_PB7_R85902(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

    ' The split is inclusive at 116.1875. For example, width 116.1875 goes to R85903 and width 117
    ' to R85906.
    If (winProps.DV5_FrameWidthValue <= 116.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
      GeneratePriceMods_PB7_R85903(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    If (winProps.DV5_FrameWidthValue > 116.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
      GeneratePriceMods_PB7_R85906(wsProps, winProps, gaProps, winPMC, iUnit)
    End If
  End Sub

  ''' <summary>
  ''' Lower width band for R85902. It sets 1009 for frames up to 81.1875 tall and 1323 for taller
  ''' ones. Here the Stock ids (85904, 85905) and Non-Stock ids (85925, 85926) are not consecutive
  ''' pairs.
  ''' </summary>
  <JitInPKCachingAttribute()>
  Private Sub GeneratePriceMods_PB7_R85903(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim dPriceModValueNew As Single

    ' The same inclusive 81.1875 height edge as every other leaf in this class.
    If (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then

      dPriceModValueNew = 0
      dPriceModValueNew += 1009

      Dim PMV1 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 85904, PMV1, False)
      dPriceModValueNew = 0
      dPriceModValueNew += 1009

      Dim PMV2 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Non-Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 85925, PMV2, False)
    End If

    ' Taller frames in this band get 1323 on both modifiers.
    If (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then

      dPriceModValueNew = 0
      dPriceModValueNew += 1323

      Dim PMV3 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 85905, PMV3, False)
      dPriceModValueNew = 0
      dPriceModValueNew += 1323

      Dim PMV4 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Non-Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 85926, PMV4, False)
    End If
  End Sub

  ''' <summary>
  ''' Upper width band for R85902, for widths above 116.1875. It sets 1201 for shorter frames and
  ''' 1568 for taller ones, logged under Stock ids 85907 and 85908 and Non-Stock ids 85927 and
  ''' 85928.
  ''' </summary>
  <JitInPKCachingAttribute()>
  Private Sub GeneratePriceMods_PB7_R85906(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
    Dim dPriceModValueNew As Single

    If (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then

      dPriceModValueNew = 0
      dPriceModValueNew += 1201

      Dim PMV1 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 85907, PMV1, False)
      dPriceModValueNew = 0
      dPriceModValueNew += 1201

      Dim PMV2 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Non-Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 85927, PMV2, False)
    End If

    ' For example, a frame 120 wide and 85 tall reaches this branch through R85902 and gets 1568
    ' on both modifiers.
    If (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)) Then

      dPriceModValueNew = 0
      dPriceModValueNew += 1568

      Dim PMV3 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 85908, PMV3, False)
      dPriceModValueNew = 0
      dPriceModValueNew += 1568

      Dim PMV4 As Single = dPriceModValueNew
      winPMC.SetPriceModValue("LowE-Plus Glass - Non-Stock", dPriceModValueNew)
      AddPricingHistory("LowE-Plus Glass - Non-Stock", dPriceModValueNew, iUnit, -1, -1, -1, "=", 85928, PMV4, False)
    End If
  End Sub

End Class
