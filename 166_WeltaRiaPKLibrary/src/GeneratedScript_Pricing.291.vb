' Computes paint and woodgrain-staining price modifiers for one window unit. Each routine checks
' the garden door model answer, its visibility and the series ID to choose a pricing style name.
' It looks up an amount by that style, the product type, the paint color answer and the current
' price book, stores it in winPMC under a fixed modifier name, and logs it through
' AddPricingHistory with iUnit and a numeric tag unique to each block. The If blocks inside a
' routine are separate rather than an ElseIf chain, so several can fire for one unit and each then
' sets the same modifier name in turn. Staining routines double the looked-up amount, and the
' mortise handle charge is a fixed number instead of a lookup.
Imports System
Imports WeltaRia.VSAPKLibrary
Imports ZALDETIA.Shared.Data.AccessWrapper
Imports WeltaRia.DataAccessInterface.SharedCommandNames
Imports WeltaRia.DataAccessInterface.ZALDETIA_ParadigmPlusCommandNames

Partial Public Class GeneratedScript_Pricing
	Inherits NonCS_Pricing

	' -------------------------------------------------------------------------------------------

	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77225(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

   ' Prices the Paint - 1 Side modifier and the optional mortise handle charge. PaintBase and
   ' PaintMultiplier end every block holding the same value, which is sent both as the amount and
   ' as the ninth argument of AddPricingHistory.
   Dim PaintMultiplier As Single
   Dim PaintBase As Single
   ' Every block assigns ProdType, ColorCode and StyleName before calling the lookup, so these
   ' starting values are never used.
   Dim ProdType As String = ""
   Dim ColorCode As String = ""
   Dim StyleName As String = ""

   ' AndAlso binds tighter than OrElse, so this reads as (Cambered Top and the question visible)
   ' or (Round Top and the question visible); an answer kept on a hidden question does not
   ' qualify.
   If winProps.QV20_Garden_DoorModelAnswer = "Cambered Top" AndAlso IsVisible(winProps.Q20_Garden_DoorModel) OrElse winProps.QV20_Garden_DoorModelAnswer = "Round Top" AndAlso IsVisible(winProps.Q20_Garden_DoorModel) Then
     ' Paint - 1 Side
     ProdType = winProps.iPType
     ColorCode = winProps.QV48_ColorFinish_PaintAnswer
     StyleName = "Paint STYL 1 Side"
     ' The second lookup argument is always the literal "0" in this file; the others key the
     ' amount on style name, product type, chosen paint color and the m_iPriceBookID field.
     PaintBase = DataAccess.LookupPricingAttr(StyleName, "0", ProdType, ColorCode, m_iPriceBookID)
     PaintMultiplier = PaintBase
     ' The container may receive this same modifier name again from a later block in this routine
     ' when more than one condition holds.
     winPMC.SetPriceModValue("Paint - 1 Side", PaintBase)
     ' The -1 arguments, the "=" operator text and the False flag are identical in every history
     ' call here; only the name, amounts and numeric tag change per block.
     AddPricingHistory("Paint - 1 Side", PaintBase, iUnit, -1, -1, -1, "=", 78645, PaintMultiplier, False)
   End If
   ' Embossed and Flat door models use the garden slider style instead of the STYL style;
   ' visibility is required just as above.
   If winProps.QV20_Garden_DoorModelAnswer = "Embossed" AndAlso IsVisible(winProps.Q20_Garden_DoorModel) OrElse winProps.QV20_Garden_DoorModelAnswer = "Flat" AndAlso IsVisible(winProps.Q20_Garden_DoorModel) Then
     ' Paint - 1 Side
     ProdType = winProps.iPType
     ColorCode = winProps.QV48_ColorFinish_PaintAnswer
     StyleName = "Slider Paint Garden - 1 side"
     PaintBase = DataAccess.LookupPricingAttr(StyleName, "0", ProdType, ColorCode, m_iPriceBookID)
     PaintMultiplier = PaintBase
     winPMC.SetPriceModValue("Paint - 1 Side", PaintBase)
     AddPricingHistory("Paint - 1 Side", PaintBase, iUnit, -1, -1, -1, "=", 78646, PaintMultiplier, False)
   End If
   ' Grouped by precedence as series 1, 19 or 18, or an answer matching none of the four door
   ' models, or series 24, with no visibility check. Series 1 with a visible Round Top answer runs
   ' both the first block and this one, so this Slider lookup is the last one set; series 5 with a
   ' hidden question still answered Flat matches nothing and gets no paint modifier.
   If winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 18 OrElse winProps.QV20_Garden_DoorModelAnswer <> "Embossed" AndAlso winProps.QV20_Garden_DoorModelAnswer <> "Flat" AndAlso winProps.QV20_Garden_DoorModelAnswer <> "Cambered Top" AndAlso winProps.QV20_Garden_DoorModelAnswer <> "Round Top" OrElse winProps.iSeriesID = 24 Then
     ' Paint - 1 Side
     ProdType = winProps.iPType
     ColorCode = winProps.QV48_ColorFinish_PaintAnswer
     StyleName = "Slider Paint - 1 Side"
     PaintBase = DataAccess.LookupPricingAttr(StyleName, "0", ProdType, ColorCode, m_iPriceBookID)
     PaintMultiplier = PaintBase
     winPMC.SetPriceModValue("Paint - 1 Side", PaintBase)
     AddPricingHistory("Paint - 1 Side", PaintBase, iUnit, -1, -1, -1, "=", 78647, PaintMultiplier, False)
   End If
   ' Charged only when the mortise handle paint question is answered Yes and is visible,
   ' independently of which paint block ran above.
   If winProps.QV51_ColorFinish_PaintMortiseHandleAnswer = "Yes" AndAlso IsVisible(winProps.Q51_ColorFinish_PaintMortiseHandle) Then
     ' Paint - Mortaise Handle
     PaintMultiplier = 0
     ' Resetting to zero and adding 25 always yields 25, discarding whatever amount the paint
     ' blocks left in PaintMultiplier, and PaintBase is then set equal to it.
     PaintMultiplier += 25
     PaintBase = PaintMultiplier
     winPMC.SetPriceModValue("Paint - Mortaise Handle", PaintMultiplier)
     AddPricingHistory("Paint - Mortaise Handle", PaintMultiplier, iUnit, -1, -1, -1, "=", 81829, PaintBase, False)
   End If

	End Sub

	' -------------------------------------------------------------------------------------------

	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77226(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

   ' Same structure as the 1 Side routine, but for the Paint - 2 Sides modifier, with two-sided
   ' style names and a mortise handle charge of 49.
   Dim PaintMultiplier As Single
   Dim PaintBase As Single
   Dim ProdType As String = ""
   Dim ColorCode As String = ""
   Dim StyleName As String = ""

   ' Selected by the same visible Cambered Top or Round Top test as in the 1 Side routine.
   If winProps.QV20_Garden_DoorModelAnswer = "Cambered Top" AndAlso IsVisible(winProps.Q20_Garden_DoorModel) OrElse winProps.QV20_Garden_DoorModelAnswer = "Round Top" AndAlso IsVisible(winProps.Q20_Garden_DoorModel) Then
     ' Paint - 2 Sides
     ProdType = winProps.iPType
     ColorCode = winProps.QV48_ColorFinish_PaintAnswer
     StyleName = "Paint STYL 2 Sides"
     PaintBase = DataAccess.LookupPricingAttr(StyleName, "0", ProdType, ColorCode, m_iPriceBookID)
     PaintMultiplier = PaintBase
     winPMC.SetPriceModValue("Paint - 2 Sides", PaintBase)
     AddPricingHistory("Paint - 2 Sides", PaintBase, iUnit, -1, -1, -1, "=", 78648, PaintMultiplier, False)
   End If
   ' Unlike the 1 Side routine, this Slider block omits series 24 and comes before the Garden
   ' block. For series 18 with a visible Embossed answer both fire and the Garden amount below is
   ' set last, whereas the 1 Side routine leaves the Slider amount last in that case.
   If winProps.QV20_Garden_DoorModelAnswer <> "Embossed" AndAlso winProps.QV20_Garden_DoorModelAnswer <> "Flat" AndAlso winProps.QV20_Garden_DoorModelAnswer <> "Cambered Top" AndAlso winProps.QV20_Garden_DoorModelAnswer <> "Round Top" OrElse winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 18 Then
     ' Paint - 2 Sides
     ProdType = winProps.iPType
     ColorCode = winProps.QV48_ColorFinish_PaintAnswer
     StyleName = "Slider Paint - 2 sides"
     PaintBase = DataAccess.LookupPricingAttr(StyleName, "0", ProdType, ColorCode, m_iPriceBookID)
     PaintMultiplier = PaintBase
     winPMC.SetPriceModValue("Paint - 2 Sides", PaintBase)
     AddPricingHistory("Paint - 2 Sides", PaintBase, iUnit, -1, -1, -1, "=", 78649, PaintMultiplier, False)
   End If
   ' Checked after the Slider block, so a visible Embossed or Flat answer always ends with the
   ' garden two-sided amount in the container for this modifier.
   If winProps.QV20_Garden_DoorModelAnswer = "Embossed" AndAlso IsVisible(winProps.Q20_Garden_DoorModel) OrElse winProps.QV20_Garden_DoorModelAnswer = "Flat" AndAlso IsVisible(winProps.Q20_Garden_DoorModel) Then
     ' Paint - 2 Sides
     ProdType = winProps.iPType
     ColorCode = winProps.QV48_ColorFinish_PaintAnswer
     StyleName = "Slider Paint Garden - 2 Sides"
     PaintBase = DataAccess.LookupPricingAttr(StyleName, "0", ProdType, ColorCode, m_iPriceBookID)
     PaintMultiplier = PaintBase
     winPMC.SetPriceModValue("Paint - 2 Sides", PaintBase)
     AddPricingHistory("Paint - 2 Sides", PaintBase, iUnit, -1, -1, -1, "=", 78650, PaintMultiplier, False)
   End If
   If winProps.QV51_ColorFinish_PaintMortiseHandleAnswer = "Yes" AndAlso IsVisible(winProps.Q51_ColorFinish_PaintMortiseHandle) Then
     ' Paint - Mortaise Handle
     PaintMultiplier = 0
     ' Fixed 49, not the 25 charged by the 1 Side routine.
     PaintMultiplier += 49
     PaintBase = PaintMultiplier
     winPMC.SetPriceModValue("Paint - Mortaise Handle", PaintMultiplier)
     AddPricingHistory("Paint - Mortaise Handle", PaintMultiplier, iUnit, -1, -1, -1, "=", 81830, PaintBase, False)
   End If

	End Sub

	' -------------------------------------------------------------------------------------------

	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77227(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

   ' Prices Paint - 2 Different Colors with exactly the same style names, conditions and order as
   ' the 2 Sides routine, so with identical lookup arguments both modifiers receive the same
   ' amounts; only the modifier name and history tags differ.
   Dim PaintMultiplier As Single
   Dim PaintBase As Single
   Dim ProdType As String = ""
   Dim ColorCode As String = ""
   Dim StyleName As String = ""

   If winProps.QV20_Garden_DoorModelAnswer = "Cambered Top" AndAlso IsVisible(winProps.Q20_Garden_DoorModel) OrElse winProps.QV20_Garden_DoorModelAnswer = "Round Top" AndAlso IsVisible(winProps.Q20_Garden_DoorModel) Then
     ' Paint - 2 Different Colors
     ProdType = winProps.iPType
     ColorCode = winProps.QV48_ColorFinish_PaintAnswer
     StyleName = "Paint STYL 2 Sides"
     PaintBase = DataAccess.LookupPricingAttr(StyleName, "0", ProdType, ColorCode, m_iPriceBookID)
     PaintMultiplier = PaintBase
     winPMC.SetPriceModValue("Paint - 2 Different Colors", PaintBase)
     AddPricingHistory("Paint - 2 Different Colors", PaintBase, iUnit, -1, -1, -1, "=", 78651, PaintMultiplier, False)
   End If
   ' As in the 2 Sides routine, series 1, 19 or 18, or an answer outside the four door models,
   ' selects the plain slider two-sided style.
   If winProps.QV20_Garden_DoorModelAnswer <> "Embossed" AndAlso winProps.QV20_Garden_DoorModelAnswer <> "Flat" AndAlso winProps.QV20_Garden_DoorModelAnswer <> "Cambered Top" AndAlso winProps.QV20_Garden_DoorModelAnswer <> "Round Top" OrElse winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 18 Then
     ' Paint - 2 Different Colors
     ProdType = winProps.iPType
     ColorCode = winProps.QV48_ColorFinish_PaintAnswer
     StyleName = "Slider Paint - 2 sides"
     PaintBase = DataAccess.LookupPricingAttr(StyleName, "0", ProdType, ColorCode, m_iPriceBookID)
     PaintMultiplier = PaintBase
     winPMC.SetPriceModValue("Paint - 2 Different Colors", PaintBase)
     AddPricingHistory("Paint - 2 Different Colors", PaintBase, iUnit, -1, -1, -1, "=", 78652, PaintMultiplier, False)
   End If
   If winProps.QV20_Garden_DoorModelAnswer = "Embossed" AndAlso IsVisible(winProps.Q20_Garden_DoorModel) OrElse winProps.QV20_Garden_DoorModelAnswer = "Flat" AndAlso IsVisible(winProps.Q20_Garden_DoorModel) Then
     ' Paint - 2 Different Colors
     ProdType = winProps.iPType
     ColorCode = winProps.QV48_ColorFinish_PaintAnswer
     StyleName = "Slider Paint Garden - 2 Sides"
     PaintBase = DataAccess.LookupPricingAttr(StyleName, "0", ProdType, ColorCode, m_iPriceBookID)
     PaintMultiplier = PaintBase
     winPMC.SetPriceModValue("Paint - 2 Different Colors", PaintBase)
     AddPricingHistory("Paint - 2 Different Colors", PaintBase, iUnit, -1, -1, -1, "=", 78653, PaintMultiplier, False)
   End If
   If winProps.QV51_ColorFinish_PaintMortiseHandleAnswer = "Yes" AndAlso IsVisible(winProps.Q51_ColorFinish_PaintMortiseHandle) Then
     ' Paint - Mortaise Handle
     PaintMultiplier = 0
     ' Same fixed 49 mortise charge as the 2 Sides routine, logged under its own tag.
     PaintMultiplier += 49
     PaintBase = PaintMultiplier
     winPMC.SetPriceModValue("Paint - Mortaise Handle", PaintMultiplier)
     AddPricingHistory("Paint - Mortaise Handle", PaintMultiplier, iUnit, -1, -1, -1, "=", 81831, PaintBase, False)
   End If

	End Sub

	' -------------------------------------------------------------------------------------------

	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77228(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

   ' Prices Woodgrain Staining - 1 Side from the same style names and paint color answer as the
   ' Paint - 1 Side routine, then doubles the amount; no mortise handle charge is added here.
   Dim PaintMultiplier As Single
   Dim PaintBase As Single
   Dim ProdType As String = ""
   Dim ColorCode As String = ""
   Dim StyleName As String = ""

   If winProps.QV20_Garden_DoorModelAnswer = "Cambered Top" AndAlso IsVisible(winProps.Q20_Garden_DoorModel) OrElse winProps.QV20_Garden_DoorModelAnswer = "Round Top" AndAlso IsVisible(winProps.Q20_Garden_DoorModel) Then
     ' Woodgrain Staining - 1 Side
     ProdType = winProps.iPType
     ColorCode = winProps.QV48_ColorFinish_PaintAnswer
     StyleName = "Paint STYL 1 Side"
     PaintBase = DataAccess.LookupPricingAttr(StyleName, "0", ProdType, ColorCode, m_iPriceBookID)
     PaintMultiplier = PaintBase
     ' Doubling: a looked-up 30 becomes 60, and PaintBase is overwritten with 60 so the container
     ' and both history amounts carry the doubled value.
     PaintMultiplier *= 2
     PaintBase = PaintMultiplier
     winPMC.SetPriceModValue("Woodgrain Staining - 1 Side", PaintMultiplier)
     AddPricingHistory("Woodgrain Staining - 1 Side", PaintMultiplier, iUnit, -1, -1, -1, "=", 79068, PaintBase, False)
   End If
   If winProps.QV20_Garden_DoorModelAnswer = "Embossed" AndAlso IsVisible(winProps.Q20_Garden_DoorModel) OrElse winProps.QV20_Garden_DoorModelAnswer = "Flat" AndAlso IsVisible(winProps.Q20_Garden_DoorModel) Then
     ' Woodgrain Staining - 1 Side
     ProdType = winProps.iPType
     ColorCode = winProps.QV48_ColorFinish_PaintAnswer
     StyleName = "Slider Paint Garden - 1 side"
     PaintBase = DataAccess.LookupPricingAttr(StyleName, "0", ProdType, ColorCode, m_iPriceBookID)
     PaintMultiplier = PaintBase
     PaintMultiplier *= 2
     PaintBase = PaintMultiplier
     winPMC.SetPriceModValue("Woodgrain Staining - 1 Side", PaintMultiplier)
     AddPricingHistory("Woodgrain Staining - 1 Side", PaintMultiplier, iUnit, -1, -1, -1, "=", 79069, PaintBase, False)
   End If
   ' Same test as the paint 1 Side Slider block minus series 24. Series 24 with a hidden question
   ' answered Flat gets no staining modifier, while series 24 with a visible Embossed answer gets
   ' only the doubled garden amount set above.
   If winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 18 OrElse winProps.QV20_Garden_DoorModelAnswer <> "Embossed" AndAlso winProps.QV20_Garden_DoorModelAnswer <> "Flat" AndAlso winProps.QV20_Garden_DoorModelAnswer <> "Cambered Top" AndAlso winProps.QV20_Garden_DoorModelAnswer <> "Round Top" Then
     ' Woodgrain Staining - 1 Side
     ProdType = winProps.iPType
     ColorCode = winProps.QV48_ColorFinish_PaintAnswer
     StyleName = "Slider Paint - 1 Side"
     PaintBase = DataAccess.LookupPricingAttr(StyleName, "0", ProdType, ColorCode, m_iPriceBookID)
     PaintMultiplier = PaintBase
     PaintMultiplier *= 2
     PaintBase = PaintMultiplier
     winPMC.SetPriceModValue("Woodgrain Staining - 1 Side", PaintMultiplier)
     AddPricingHistory("Woodgrain Staining - 1 Side", PaintMultiplier, iUnit, -1, -1, -1, "=", 79070, PaintBase, False)
   End If

	End Sub

	' -------------------------------------------------------------------------------------------

	<WeltaRia.JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77229(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

   ' Prices Woodgrain Staining - 2 Sides from the two-sided style names, doubling each looked-up
   ' amount, with the branch order of the 2 Sides paint routine.
   Dim PaintMultiplier As Single
   Dim PaintBase As Single
   Dim ProdType As String = ""
   Dim ColorCode As String = ""
   Dim StyleName As String = ""

   If winProps.QV20_Garden_DoorModelAnswer = "Cambered Top" AndAlso IsVisible(winProps.Q20_Garden_DoorModel) OrElse winProps.QV20_Garden_DoorModelAnswer = "Round Top" AndAlso IsVisible(winProps.Q20_Garden_DoorModel) Then
     ' Woodgrain Staining - 2 Sides
     ProdType = winProps.iPType
     ColorCode = winProps.QV48_ColorFinish_PaintAnswer
     StyleName = "Paint STYL 2 Sides"
     PaintBase = DataAccess.LookupPricingAttr(StyleName, "0", ProdType, ColorCode, m_iPriceBookID)
     PaintMultiplier = PaintBase
     PaintMultiplier *= 2
     PaintBase = PaintMultiplier
     winPMC.SetPriceModValue("Woodgrain Staining - 2 Sides", PaintMultiplier)
     AddPricingHistory("Woodgrain Staining - 2 Sides", PaintMultiplier, iUnit, -1, -1, -1, "=", 79071, PaintBase, False)
   End If
   ' Series 1, 19 or 18, or an answer outside the four door models, selects the plain slider
   ' style; this runs before the garden block, so a visible Embossed or Flat answer ends with the
   ' doubled garden amount.
   If winProps.QV20_Garden_DoorModelAnswer <> "Embossed" AndAlso winProps.QV20_Garden_DoorModelAnswer <> "Flat" AndAlso winProps.QV20_Garden_DoorModelAnswer <> "Cambered Top" AndAlso winProps.QV20_Garden_DoorModelAnswer <> "Round Top" OrElse winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 18 Then
     ' Woodgrain Staining - 2 Sides
     ProdType = winProps.iPType
     ColorCode = winProps.QV48_ColorFinish_PaintAnswer
     StyleName = "Slider Paint - 2 sides"
     PaintBase = DataAccess.LookupPricingAttr(StyleName, "0", ProdType, ColorCode, m_iPriceBookID)
     PaintMultiplier = PaintBase
     PaintMultiplier *= 2
     PaintBase = PaintMultiplier
     winPMC.SetPriceModValue("Woodgrain Staining - 2 Sides", PaintMultiplier)
     AddPricingHistory("Woodgrain Staining - 2 Sides", PaintMultiplier, iUnit, -1, -1, -1, "=", 79072, PaintBase, False)
   End If
   If winProps.QV20_Garden_DoorModelAnswer = "Embossed" AndAlso IsVisible(winProps.Q20_Garden_DoorModel) OrElse winProps.QV20_Garden_DoorModelAnswer = "Flat" AndAlso IsVisible(winProps.Q20_Garden_DoorModel) Then
     ' Woodgrain Staining - 2 Sides
     ProdType = winProps.iPType
     ColorCode = winProps.QV48_ColorFinish_PaintAnswer
     StyleName = "Slider Paint Garden - 2 Sides"
     PaintBase = DataAccess.LookupPricingAttr(StyleName, "0", ProdType, ColorCode, m_iPriceBookID)
     PaintMultiplier = PaintBase
     ' As in the other staining blocks, the doubled amount replaces PaintBase before both the
     ' container and the history receive it.
     PaintMultiplier *= 2
     PaintBase = PaintMultiplier
     winPMC.SetPriceModValue("Woodgrain Staining - 2 Sides", PaintMultiplier)
     AddPricingHistory("Woodgrain Staining - 2 Sides", PaintMultiplier, iUnit, -1, -1, -1, "=", 79073, PaintBase, False)
   End If

	End Sub

End Class
