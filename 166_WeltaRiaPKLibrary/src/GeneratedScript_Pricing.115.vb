' Sets the "Base Price" price modifier for triple-door (XOX and OXO) and quad-door units by
' looking up the containing unit's width in a pricing table. The table is chosen from the jamb
' depth answer, the frame height and the product branding. The dispatchers R88630, R88637 and
' R88622 route by jamb depth into leaf methods for the "5" or "7" table family. Each leaf picks
' the "80" or "610" table by whether the frame height exceeds 81.5, writes Base Price into winPMC,
' and records a history entry tagged with a number unique to that branch. For Nuance or Omega
' branding, a leaf then calls a branded counterpart that repeats the lookup against the BVENUA
' tables, so the branded Base Price is written after the standard one.
Imports WeltaRia
Imports WeltaRia.Data


Partial Public Class GeneratedScript_Pricing : Inherits NonCS_Pricing

  ''' <summary>
  ''' Routes an XOX triple-door unit by jamb depth. "5 1/2" and "5 3/8" go to the 5 tables in
  ''' R88631, and "7 1/4" and "6 5/8" go to the 7 tables in R88634.
  ''' </summary>
  <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R88630(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)

    ' The answers are compared as exact strings that include the trailing inch mark, written as a
    ' doubled quote. An answer with a different spelling or without the mark matches neither If,
    ' and no Base Price is set here.
    If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" _
    OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then

      GeneratePriceMods_PB7_R88631(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' This is a separate If rather than an ElseIf, but the four strings are distinct, so at most
    ' one leaf runs per call.
    If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" _
    OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then

      GeneratePriceMods_PB7_R88634(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

  End Sub


  ''' <summary>
  ''' Sets the standard XOX Base Price from one of the two 5 tables, then hands branded units to
  ''' R88965 for a second lookup.
  ''' </summary>
  <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R88631(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)

    Dim dPriceModValue As Single
    Dim dBaseValue As Single
    Dim eRC As PricingReturnCodes

    ' The two height tests are complementary. For example, a height of 82 is greater than 81.5 and
    ' selects the "80" table, while exactly 81.5 falls to the "610" branch below. A NaN height
    ' satisfies neither comparison, so no Base Price is written.
    If winProps.DV24_FrameHeightValue > 81.5F Then

      ' The lookup input is the width of the unit that owns winPMC, not a value from winProps.
      dBaseValue = winPMC.ContainingUnit.Width

      eRC = 0
      ' eRC is reset to zero before each lookup. The returned value replaces the width in
      ' dBaseValue and becomes the price itself.
      dBaseValue = DataAccess.LookupPricingDim("2023 BVE Triple Door Base Price XOX 5 80", "0", dBaseValue, 0, eRC, m_iPriceBookID)
      dPriceModValue = dBaseValue
      winPMC.SetPriceModValue("Base Price", dBaseValue)
      ' 88632 tags this entry as the tall-frame branch of this rule. The short-frame branch below
      ' uses 88633, so the history shows which table supplied the price.
      AddPricingHistory("Base Price", dBaseValue, iUnit, -1, -1, -1, "=", 88632, dPriceModValue, False)
    End If 'DV24_FrameHeightValue

    If winProps.DV24_FrameHeightValue <= 81.5F Then

      dBaseValue = winPMC.ContainingUnit.Width

      eRC = 0
      dBaseValue = DataAccess.LookupPricingDim("2023 BVE Triple Door Base Price XOX 5 610", "0", dBaseValue, 0, eRC, m_iPriceBookID)
      dPriceModValue = dBaseValue
      winPMC.SetPriceModValue("Base Price", dBaseValue)
      AddPricingHistory("Base Price", dBaseValue, iUnit, -1, -1, -1, "=", 88633, dPriceModValue, False)
    End If 'DV24_FrameHeightValue

    ' This check runs only after a standard Base Price has been written. For Nuance or Omega
    ' units, the later write from R88965 follows it under the same "Base Price" key.
    If winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance" _
    OrElse winProps.QV35_UnitType_ProductBrandingAnswer = "Omega" Then

      GeneratePriceMods_PB7_R88965(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

  End Sub

  ''' <summary>
  ''' Branded XOX 5 pricing. It has the same height split as R88631 but reads the BVENUA tables and
  ''' logs 88964 (tall) or 88963 (short). It is reached only through R88631 for Nuance or Omega
  ''' units.
  ''' </summary>
  <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R88965(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)

    Dim dPriceModValue As Single
    Dim dBaseValue As Single
    Dim eRC As PricingReturnCodes

    ' The 81.5 threshold must stay identical to the caller's, or a unit could get its standard and
    ' branded prices from tables of different heights.
    If winProps.DV24_FrameHeightValue > 81.5F Then

      dBaseValue = winPMC.ContainingUnit.Width

      eRC = 0
      dBaseValue = DataAccess.LookupPricingDim("2023 BVENUA Triple Door Base Price XOX 5 80", "0", dBaseValue, 0, eRC, m_iPriceBookID)
      dPriceModValue = dBaseValue
      winPMC.SetPriceModValue("Base Price", dBaseValue)
      AddPricingHistory("Base Price", dBaseValue, iUnit, -1, -1, -1, "=", 88964, dPriceModValue, False)
    End If 'DV24_FrameHeightValue

    If winProps.DV24_FrameHeightValue <= 81.5F Then

      dBaseValue = winPMC.ContainingUnit.Width

      eRC = 0
      dBaseValue = DataAccess.LookupPricingDim("2023 BVENUA Triple Door Base Price XOX 5 610", "0", dBaseValue, 0, eRC, m_iPriceBookID)
      dPriceModValue = dBaseValue
      winPMC.SetPriceModValue("Base Price", dBaseValue)
      AddPricingHistory("Base Price", dBaseValue, iUnit, -1, -1, -1, "=", 88963, dPriceModValue, False)
    End If 'DV24_FrameHeightValue

  End Sub
  ''' <summary>
  ''' Standard XOX pricing from the 7 tables. The short-frame test comes first here, but because the
  ''' tests are exclusive the order does not change which table is used.
  ''' </summary>
  <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R88634(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)

    Dim dPriceModValue As Single
    Dim dBaseValue As Single
    Dim eRC As PricingReturnCodes

    If winProps.DV24_FrameHeightValue <= 81.5F Then

      dBaseValue = winPMC.ContainingUnit.Width

      eRC = 0
      dBaseValue = DataAccess.LookupPricingDim("2023 BVE Triple Door Base Price XOX 7 610", "0", dBaseValue, 0, eRC, m_iPriceBookID)
      dPriceModValue = dBaseValue
      winPMC.SetPriceModValue("Base Price", dBaseValue)
      ' 88635 marks the short-frame branch of this rule, and 88636 below marks the tall one.
      AddPricingHistory("Base Price", dBaseValue, iUnit, -1, -1, -1, "=", 88635, dPriceModValue, False)
    End If 'DV24_FrameHeightValue

    If winProps.DV24_FrameHeightValue > 81.5F Then

      dBaseValue = winPMC.ContainingUnit.Width

      eRC = 0
      dBaseValue = DataAccess.LookupPricingDim("2023 BVE Triple Door Base Price XOX 7 80", "0", dBaseValue, 0, eRC, m_iPriceBookID)
      dPriceModValue = dBaseValue
      winPMC.SetPriceModValue("Base Price", dBaseValue)
      AddPricingHistory("Base Price", dBaseValue, iUnit, -1, -1, -1, "=", 88636, dPriceModValue, False)
    End If 'DV24_FrameHeightValue

    ' Branded units are priced again by R88968 after the standard 7-table value is set.
    If winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance" _
    OrElse winProps.QV35_UnitType_ProductBrandingAnswer = "Omega" Then

      GeneratePriceMods_PB7_R88968(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

  End Sub

  ''' <summary>
  ''' Branded XOX 7 pricing against the BVENUA tables, logging 88967 for heights up to and including
  ''' 81.5 and 88966 above that.
  ''' </summary>
  <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R88968(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)

    Dim dPriceModValue As Single
    Dim dBaseValue As Single
    Dim eRC As PricingReturnCodes

    If winProps.DV24_FrameHeightValue <= 81.5F Then

      dBaseValue = winPMC.ContainingUnit.Width

      eRC = 0
      dBaseValue = DataAccess.LookupPricingDim("2023 BVENUA Triple Door Base Price XOX 7 610", "0", dBaseValue, 0, eRC, m_iPriceBookID)
      dPriceModValue = dBaseValue
      winPMC.SetPriceModValue("Base Price", dBaseValue)
      AddPricingHistory("Base Price", dBaseValue, iUnit, -1, -1, -1, "=", 88967, dPriceModValue, False)
    End If 'DV24_FrameHeightValue

    If winProps.DV24_FrameHeightValue > 81.5F Then

      dBaseValue = winPMC.ContainingUnit.Width

      eRC = 0
      dBaseValue = DataAccess.LookupPricingDim("2023 BVENUA Triple Door Base Price XOX 7 80", "0", dBaseValue, 0, eRC, m_iPriceBookID)
      dPriceModValue = dBaseValue
      winPMC.SetPriceModValue("Base Price", dBaseValue)
      AddPricingHistory("Base Price", dBaseValue, iUnit, -1, -1, -1, "=", 88966, dPriceModValue, False)
    End If 'DV24_FrameHeightValue

  End Sub

  ''' <summary>
  ''' OXO counterpart of R88630, with the same jamb-depth strings. The 5-inch group goes to R88638
  ''' and the 7-inch group to R88641.
  ''' </summary>
  <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R88637(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)

    If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" _
    OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then

      GeneratePriceMods_PB7_R88638(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' As in R88630, a depth outside the four listed answers reaches no leaf.
    If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" _
    OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then

      GeneratePriceMods_PB7_R88641(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

  End Sub

  ''' <summary>
  ''' Standard OXO 5 pricing, logging 88639 for heights up to 81.5 and 88640 above. Branded units
  ''' continue to R88971.
  ''' </summary>
  <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R88638(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)

    Dim dPriceModValue As Single
    Dim dBaseValue As Single
    Dim eRC As PricingReturnCodes

    If winProps.DV24_FrameHeightValue <= 81.5F Then

      dBaseValue = winPMC.ContainingUnit.Width

      eRC = 0
      dBaseValue = DataAccess.LookupPricingDim("2023 BVE Triple Door Base Price OXO 5 610", "0", dBaseValue, 0, eRC, m_iPriceBookID)
      dPriceModValue = dBaseValue
      winPMC.SetPriceModValue("Base Price", dBaseValue)
      ' The history records the same figure as both the base value and the price-mod value,
      ' because no adjustment is applied between lookup and storage.
      AddPricingHistory("Base Price", dBaseValue, iUnit, -1, -1, -1, "=", 88639, dPriceModValue, False)
    End If 'DV24_FrameHeightValue

    If winProps.DV24_FrameHeightValue > 81.5F Then

      dBaseValue = winPMC.ContainingUnit.Width

      eRC = 0
      dBaseValue = DataAccess.LookupPricingDim("2023 BVE Triple Door Base Price OXO 5 80", "0", dBaseValue, 0, eRC, m_iPriceBookID)
      dPriceModValue = dBaseValue
      winPMC.SetPriceModValue("Base Price", dBaseValue)
      AddPricingHistory("Base Price", dBaseValue, iUnit, -1, -1, -1, "=", 88640, dPriceModValue, False)
    End If 'DV24_FrameHeightValue

    ' The branding test is exact string equality against "Nuance" and "Omega". Any other branding
    ' keeps the standard OXO 5 price.
    If winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance" _
    OrElse winProps.QV35_UnitType_ProductBrandingAnswer = "Omega" Then

      GeneratePriceMods_PB7_R88971(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

  End Sub

  ''' <summary>
  ''' Branded OXO 5 pricing from the BVENUA tables, logging 88970 (short) or 88969 (tall). Its
  ''' result follows the value written by R88638.
  ''' </summary>
  <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R88971(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)

    Dim dPriceModValue As Single
    Dim dBaseValue As Single
    Dim eRC As PricingReturnCodes

    If winProps.DV24_FrameHeightValue <= 81.5F Then

      dBaseValue = winPMC.ContainingUnit.Width

      eRC = 0
      dBaseValue = DataAccess.LookupPricingDim("2023 BVENUA Triple Door Base Price OXO 5 610", "0", dBaseValue, 0, eRC, m_iPriceBookID)
      dPriceModValue = dBaseValue
      winPMC.SetPriceModValue("Base Price", dBaseValue)
      AddPricingHistory("Base Price", dBaseValue, iUnit, -1, -1, -1, "=", 88970, dPriceModValue, False)
    End If 'DV24_FrameHeightValue

    If winProps.DV24_FrameHeightValue > 81.5F Then

      dBaseValue = winPMC.ContainingUnit.Width

      eRC = 0
      dBaseValue = DataAccess.LookupPricingDim("2023 BVENUA Triple Door Base Price OXO 5 80", "0", dBaseValue, 0, eRC, m_iPriceBookID)
      dPriceModValue = dBaseValue
      winPMC.SetPriceModValue("Base Price", dBaseValue)
      AddPricingHistory("Base Price", dBaseValue, iUnit, -1, -1, -1, "=", 88969, dPriceModValue, False)
    End If 'DV24_FrameHeightValue

  End Sub

  ''' <summary>
  ''' Standard OXO 7 pricing, logging 88642 for short frames and 88643 for tall ones, then passing
  ''' branded units to R88974.
  ''' </summary>
  <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R88641(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)

    Dim dPriceModValue As Single
    Dim dBaseValue As Single
    Dim eRC As PricingReturnCodes

    If winProps.DV24_FrameHeightValue <= 81.5F Then

      dBaseValue = winPMC.ContainingUnit.Width

      eRC = 0
      dBaseValue = DataAccess.LookupPricingDim("2023 BVE Triple Door Base Price OXO 7 610", "0", dBaseValue, 0, eRC, m_iPriceBookID)
      dPriceModValue = dBaseValue
      winPMC.SetPriceModValue("Base Price", dBaseValue)
      AddPricingHistory("Base Price", dBaseValue, iUnit, -1, -1, -1, "=", 88642, dPriceModValue, False)
    End If 'DV24_FrameHeightValue

    If winProps.DV24_FrameHeightValue > 81.5F Then

      dBaseValue = winPMC.ContainingUnit.Width

      eRC = 0
      dBaseValue = DataAccess.LookupPricingDim("2023 BVE Triple Door Base Price OXO 7 80", "0", dBaseValue, 0, eRC, m_iPriceBookID)
      dPriceModValue = dBaseValue
      winPMC.SetPriceModValue("Base Price", dBaseValue)
      AddPricingHistory("Base Price", dBaseValue, iUnit, -1, -1, -1, "=", 88643, dPriceModValue, False)
    End If 'DV24_FrameHeightValue

    If winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance" _
    OrElse winProps.QV35_UnitType_ProductBrandingAnswer = "Omega" Then

      ' The same five arguments are forwarded unchanged, so the branded method sees the same unit
      ' and container.
      GeneratePriceMods_PB7_R88974(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

  End Sub

  ''' <summary>
  ''' Branded OXO 7 pricing against the BVENUA tables, logging 88973 for heights up to 81.5 and
  ''' 88972 above.
  ''' </summary>
  <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R88974(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)

    Dim dPriceModValue As Single
    Dim dBaseValue As Single
    Dim eRC As PricingReturnCodes

    If winProps.DV24_FrameHeightValue <= 81.5F Then

      dBaseValue = winPMC.ContainingUnit.Width

      eRC = 0
      dBaseValue = DataAccess.LookupPricingDim("2023 BVENUA Triple Door Base Price OXO 7 610", "0", dBaseValue, 0, eRC, m_iPriceBookID)
      dPriceModValue = dBaseValue
      winPMC.SetPriceModValue("Base Price", dBaseValue)
      AddPricingHistory("Base Price", dBaseValue, iUnit, -1, -1, -1, "=", 88973, dPriceModValue, False)
    End If 'DV24_FrameHeightValue

    If winProps.DV24_FrameHeightValue > 81.5F Then

      dBaseValue = winPMC.ContainingUnit.Width

      eRC = 0
      dBaseValue = DataAccess.LookupPricingDim("2023 BVENUA Triple Door Base Price OXO 7 80", "0", dBaseValue, 0, eRC, m_iPriceBookID)
      dPriceModValue = dBaseValue
      winPMC.SetPriceModValue("Base Price", dBaseValue)
      AddPricingHistory("Base Price", dBaseValue, iUnit, -1, -1, -1, "=", 88972, dPriceModValue, False)
    End If 'DV24_FrameHeightValue

  End Sub
  ''' <summary>
  ''' Quad-door dispatcher. Unlike the triple-door dispatchers, one of its depth answers is also
  ''' gated on the visibility of the jamb depth question.
  ''' </summary>
  <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R88622(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)

    ' AndAlso binds tighter than OrElse, so this reads as ("5 1/2" And visible) Or "5 3/8". For
    ' example, a hidden question answered "5 1/2" skips R88623, while "5 3/8" reaches it whether
    ' or not the question is visible.
    If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" AndAlso IsVisible(winProps.Q39_Frame_BaseJambDepth) _
    OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then

      GeneratePriceMods_PB7_R88623(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

    ' The 7-inch group has no visibility condition.
    If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" _
    OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then

      GeneratePriceMods_PB7_R88626(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

  End Sub

  ''' <summary>
  ''' Standard quad-door 5 pricing with no layout variant in the table name. It logs 88624 for
  ''' heights up to 81.5 and 88625 above, then sends branded units to R88977.
  ''' </summary>
  <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R88623(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)

    Dim dPriceModValue As Single
    Dim dBaseValue As Single
    Dim eRC As PricingReturnCodes

    If winProps.DV24_FrameHeightValue <= 81.5F Then

      dBaseValue = winPMC.ContainingUnit.Width

      eRC = 0
      ' The height split matches the triple-door leaves, so the same 81.5 boundary decides between
      ' the "610" and "80" tables.
      dBaseValue = DataAccess.LookupPricingDim("2023 BVE Quad Door Base Price 5 610", "0", dBaseValue, 0, eRC, m_iPriceBookID)
      dPriceModValue = dBaseValue
      winPMC.SetPriceModValue("Base Price", dBaseValue)
      AddPricingHistory("Base Price", dBaseValue, iUnit, -1, -1, -1, "=", 88624, dPriceModValue, False)
    End If 'DV24_FrameHeightValue

    If winProps.DV24_FrameHeightValue > 81.5F Then

      dBaseValue = winPMC.ContainingUnit.Width

      eRC = 0
      dBaseValue = DataAccess.LookupPricingDim("2023 BVE Quad Door Base Price 5 80", "0", dBaseValue, 0, eRC, m_iPriceBookID)
      dPriceModValue = dBaseValue
      winPMC.SetPriceModValue("Base Price", dBaseValue)
      AddPricingHistory("Base Price", dBaseValue, iUnit, -1, -1, -1, "=", 88625, dPriceModValue, False)
    End If 'DV24_FrameHeightValue

    If winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance" _
    OrElse winProps.QV35_UnitType_ProductBrandingAnswer = "Omega" Then

      GeneratePriceMods_PB7_R88977(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

  End Sub

  ''' <summary>
  ''' Branded quad-door 5 pricing from the BVENUA tables, logging 88976 (short) or 88975 (tall). Its
  ''' write comes after the standard value from R88623.
  ''' </summary>
  <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R88977(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)

    Dim dPriceModValue As Single
    Dim dBaseValue As Single
    Dim eRC As PricingReturnCodes

    If winProps.DV24_FrameHeightValue <= 81.5F Then

      dBaseValue = winPMC.ContainingUnit.Width

      eRC = 0
      dBaseValue = DataAccess.LookupPricingDim("2023 BVENUA Quad Door Base Price 5 610", "0", dBaseValue, 0, eRC, m_iPriceBookID)
      dPriceModValue = dBaseValue
      winPMC.SetPriceModValue("Base Price", dBaseValue)
      AddPricingHistory("Base Price", dBaseValue, iUnit, -1, -1, -1, "=", 88976, dPriceModValue, False)
    End If 'DV24_FrameHeightValue

    If winProps.DV24_FrameHeightValue > 81.5F Then

      dBaseValue = winPMC.ContainingUnit.Width

      eRC = 0
      dBaseValue = DataAccess.LookupPricingDim("2023 BVENUA Quad Door Base Price 5 80", "0", dBaseValue, 0, eRC, m_iPriceBookID)
      dPriceModValue = dBaseValue
      winPMC.SetPriceModValue("Base Price", dBaseValue)
      AddPricingHistory("Base Price", dBaseValue, iUnit, -1, -1, -1, "=", 88975, dPriceModValue, False)
    End If 'DV24_FrameHeightValue

  End Sub
  ''' <summary>
  ''' Standard quad-door 7 pricing, logging 88627 for short frames and 88628 for tall ones.
  ''' </summary>
  <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R88626(wsProps As WindowSetInfo_PB7, winProps As WindowInfo_PB7, gaProps As GrilleAppInfo_PB7, winPMC As PriceModContainer, iUnit As Integer)

    Dim dPriceModValue As Single
    Dim dBaseValue As Single
    Dim eRC As PricingReturnCodes

    If winProps.DV24_FrameHeightValue <= 81.5F Then

      dBaseValue = winPMC.ContainingUnit.Width

      eRC = 0
      dBaseValue = DataAccess.LookupPricingDim("2023 BVE Quad Door Base Price 7 610", "0", dBaseValue, 0, eRC, m_iPriceBookID)
      dPriceModValue = dBaseValue
      winPMC.SetPriceModValue("Base Price", dBaseValue)
      AddPricingHistory("Base Price", dBaseValue, iUnit, -1, -1, -1, "=", 88627, dPriceModValue, False)
    End If 'DV24_FrameHeightValue

    If winProps.DV24_FrameHeightValue > 81.5F Then

      dBaseValue = winPMC.ContainingUnit.Width

      eRC = 0
      dBaseValue = DataAccess.LookupPricingDim("2023 BVE Quad Door Base Price 7 80", "0", dBaseValue, 0, eRC, m_iPriceBookID)
      dPriceModValue = dBaseValue
      winPMC.SetPriceModValue("Base Price", dBaseValue)
      AddPricingHistory("Base Price", dBaseValue, iUnit, -1, -1, -1, "=", 88628, dPriceModValue, False)
    End If 'DV24_FrameHeightValue

    ' Nuance and Omega units are passed to R88980 after the standard quad 7 Base Price has been
    ' written.
    If winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance" _
    OrElse winProps.QV35_UnitType_ProductBrandingAnswer = "Omega" Then

      GeneratePriceMods_PB7_R88980(wsProps, winProps, gaProps, winPMC, iUnit)
    End If

  End Sub

End Class
