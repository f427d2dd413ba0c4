' Applies one batch of pricing rules for units: per-unit hardware and glass-moulding charges, plus
' shared screen, paint, capping, post, stopper and kick-panel charges. It walks the units three
' times by index. Each pass pairs entries of m_lUnitPriceMods, lWinInfos and lGaInfos and searches
' lWsInfos for the set holding the unit's window. The shared rules between those passes test only
' the first unit's answers. Each matched rule sets a literal amount, multiplies a value already
' stored under the same key, or looks up an amount in price book m_iPriceBookID, then logs it with
' AddPricingHistory. Later rules can overwrite or scale earlier values, so the order of the blocks
' is part of the result.
Option Strict Off
Option Explicit On

Imports WeltaRia.DataAccessInterface

Partial Public Class GeneratedScript_Pricing
	Inherits NonCS_Pricing

	''' <summary>
	''' Adds hardware, screen and paint adjustments. Per-unit rules write to that unit's
	''' container in m_lUnitPriceMods and pass the unit index to history. Shared rules read the
	''' first unit, write to m_CommonPriceMods and pass -1. Looked-up amounts come from the
	''' price book m_iPriceBookID, and the rest are literal amounts or factors.
	''' </summary>
	<JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB1_S9( _
		ByVal wrapProps As WrapInfo_PB1, _
		ByVal lWsInfos As WindowSetInfo_PB1(), _
		ByVal lWinInfos As WindowInfo_PB1(), _
		ByVal lGaInfos As GrilleAppInfo_PB1(), _
		ByVal lGlassInfos As GlassInfo_PB1()() _
		)
		' Both price variables are Single, so every amount here carries single precision.
		Dim dblPrice As Single
		' Holds each looked-up amount. It is copied into dblPrice, so for every lookup rule
		' history shows the same figure as both the amount and the displayed price.
		Dim dBasePrice As Single
		Dim grilleAppInfo As GrilleAppInfo_PB1
		' The three lookup arguments are reassigned before every lookup call, so no value carries
		' from one rule into the next. The initial empty strings only give them a defined starting
		' value.
		Dim strValueField1 As String = ""
		Dim strValueField2 As String = ""
		Dim strCodeField As String = ""
		' One flag carries each rule's whole condition. Every test ANDs onto it, and an "If Not
		' blnResult" block starts a fresh alternative only when all earlier alternatives ended
		' False.
		Dim blnResult As Boolean
		' Points at the current unit's container. It is rebound at the top of every per-unit loop,
		' so a per-unit write always lands in the container of the unit being tested.
		Dim cpm As PriceModContainer
		Dim winInfo As WindowInfo_PB1
		' Starts as Nothing, so if the first unit matches no window set it stays Nothing until the
		' shared section assigns the first set.
		Dim WinSetInfo As WindowSetInfo_PB1 = Nothing
		' Loop counters. z serves both as a window-set index and as a unit index, and v serves
		' both roles too. Each For resets its counter, so no value carries over between loops.
		Dim y As Integer
		Dim z As Integer
		Dim w As Integer
		Dim v As Integer

		' The index y selects the same position in m_lUnitPriceMods, lWinInfos and lGaInfos.
		' All three need at least m_Common.Windows.Count entries, in the same unit order.
		For y = 0 To m_Common.Windows.Count - 1
			' CType on a reference only converts it. If an entry isn't a PriceModContainer, the
			' cast throws InvalidCastException at run time.
			cpm = CType(m_lUnitPriceMods(y), PriceModContainer)
			winInfo = CType(lWinInfos(y), WindowInfo_PB1)
			grilleAppInfo = CType(lGaInfos(y), GrilleAppInfo_PB1)
			' If m_lWindowsetPriceMods is empty, this scan runs zero times and WinSetInfo keeps
			' its earlier value, which is Nothing for the first unit.
			For z = 0 To m_lWindowsetPriceMods.Count - 1
				' Finds the first window set whose window list holds this unit's window. The
				' scan runs to m_lWindowsetPriceMods.Count, so lWsInfos needs at least that
				' many entries, and each windowSet.Windows must be an ArrayList or the cast
				' fails. If no set matches, WinSetInfo keeps the set from the previous unit.
				If CType(lWsInfos(z).windowSet.Windows, System.Collections.ArrayList).Contains(winInfo.oWindow) Then
					WinSetInfo = CType(lWsInfos(z), WindowSetInfo_PB1)
					' Exit For leaves only the set scan. When a window appears in more than one
					' set, the first matching set in lWsInfos order wins.
					Exit For
				End If
			Next

			' Each unit whose strike option is exactly "Security plate" gets a fixed 19.
			blnResult = winInfo.QV104_Hardware_StrikeOptionAnswer = "Security plate"
			If blnResult Then
				' tmpPrice is built from 0, so the figure passed is exactly 19 and doesn't depend
				' on anything already held in the container.
				Dim tmpPrice As Single = 0
				tmpPrice += 19
				' dblPrice is the figure history shows beside the amount. For "=" rules it
				' equals the stored amount, and for "x" rules it holds the factor.
				dblPrice = tmpPrice
				' Per-unit rule: the amount goes into this unit's container, and history gets y
				' converted to Single, so the third unit is logged with index 2.
				cpm.SetPriceModValue("Security Plate Price", tmpPrice)
				AddPricingHistory( _
					"Security Plate Price", _
					tmpPrice, _
					CType(y, Single), _
					-1, CType(-1, SubUnitTypes), -1, "=", 56373, dblPrice, False)
			End If
		Next
		' From here the shared rules read only the first unit and store into m_CommonPriceMods
		' with unit index -1. Each of lWinInfos, lGaInfos and lWsInfos needs at least one
		' entry or this indexing fails.
		winInfo = CType(lWinInfos(0), WindowInfo_PB1)
		grilleAppInfo = CType(lGaInfos(0), GrilleAppInfo_PB1)
		' WinSetInfo is forced to the first set rather than searched for, so for the shared rules
		' it need not be the set that contains unit 0's window.
		WinSetInfo = CType(lWsInfos(0), WindowSetInfo_PB1)
		' The prep price applies when the first unit's iPType is neither 39 nor 1. The
		' looked-up amount is stored as is.
		blnResult = Not winInfo.iPType = 39 AndAlso _
			 Not winInfo.iPType = 1
		' With iPType 5, both inequality tests pass and the lookup runs. With 39 or 1, nothing is
		' stored and no history entry is written for this key.
		If blnResult Then
			' The slab-prep answer is passed as it stands, with no visibility or "Unanswered"
			' test. An unanswered question is still looked up, and the price book decides what it
			' costs.
			strValueField1 = winInfo.QV75_Hardware_SlabPrepforDoorCloserPanicBarAnswer
			strValueField2 = String.Empty
			strCodeField = "Prep for Door Closer or Panic Bar"
			' The second argument is the literal "0" and the last is m_iPriceBookID. Every lookup
			' in this method has that shape and varies only the code and the two values.
			dBasePrice = Me.DataAccess.LookupPricingAttr( _
				strCodeField, _
				"0", _
				strValueField1, _
				strValueField2, _
				m_iPriceBookID)
			dblPrice = dBasePrice
			' Stored under the same text as the lookup code. Several later rules store under a key
			' that differs from the code they look up.
			m_CommonPriceMods.SetPriceModValue("Prep for Door Closer or Panic Bar", dBasePrice)
			AddPricingHistory( _
				"Prep for Door Closer or Panic Bar", _
				dBasePrice, _
				-1, _
				-1, CType(-1, SubUnitTypes), -1, "=", 8815, dblPrice, False)
		End If
		' A unit's pull-bar price and its multipliers run in the same iteration, so each
		' multiplier scales only that unit's own value.
		For z = 0 To m_Common.Windows.Count - 1
			' A second pass over the units. cpm still points at the last unit from the first loop
			' and winInfo at unit 0, so both are rebound here.
			cpm = CType(m_lUnitPriceMods(z), PriceModContainer)
			winInfo = CType(lWinInfos(z), WindowInfo_PB1)
			grilleAppInfo = CType(lGaInfos(z), GrilleAppInfo_PB1)
			' For unit 0, a failed search leaves WinSetInfo at lWsInfos(0) from the shared
			' section, not at Nothing.
			For v = 0 To m_lWindowsetPriceMods.Count - 1
				If CType(lWsInfos(v).windowSet.Windows, System.Collections.ArrayList).Contains(winInfo.oWindow) Then
					WinSetInfo = CType(lWsInfos(v), WindowSetInfo_PB1)
					Exit For
				End If
			Next

			' An answer left on a hidden hardware-type question doesn't count, because
			' IsVisible must also hold.
			blnResult = Not winInfo.iPType = 39 AndAlso _
				 Not winInfo.iPType = 1 AndAlso _
				 winInfo.QV74_Hardware_HardwareTypeAnswer = "Pull Bar" AndAlso _
				 IsVisible(winInfo.Q74_Hardware_HardwareType)
			' Visibility is checked only on the hardware-type question. The style, color and
			' length answers feed the lookup as they are, even if their questions are hidden.
			If blnResult Then
				' The first lookup value joins style and color with "||", as in
				' "<style>||<color>", and the length goes in the second value. Price-book rows
				' must be keyed in that form to match.
				strValueField1 = winInfo.QV105_Hardware_PullBarStyleAnswer & "||" & winInfo.QV107_Hardware_PullBarColorAnswer
				' The length goes in as the raw answer text, with no numeric parsing. An answer of
				' "48" reaches the price book as "48".
				strValueField2 = winInfo.QV106_Hardware_PullBarLengthAnswer
				strCodeField = "Pull Bar Price"
				dBasePrice = Me.DataAccess.LookupPricingAttr( _
					strCodeField, _
					"0", _
					strValueField1, _
					strValueField2, _
					m_iPriceBookID)
				dblPrice = dBasePrice
				' Written to this unit's container, which is the one the multiplier rules below
				' read back through cpm.
				cpm.SetPriceModValue("Pull Bar", dBasePrice)
				AddPricingHistory( _
					"Pull Bar", _
					dBasePrice, _
					CType(z, Single), _
					-1, CType(-1, SubUnitTypes), -1, "=", 85275, dblPrice, False)
			End If

			' The three multiplier rules test one iBasePType value, so at most one of them
			' fires per unit. They don't repeat the pull-bar conditions, so they scale
			' whatever "Pull Bar" value the container holds at this point.
			blnResult = winInfo.iBasePType = 31 OrElse _
				winInfo.iBasePType = 36 OrElse _
				winInfo.iBasePType = 28
			If blnResult Then
				Dim tmpPrice As Single = 0
				' The factor is built as 0 + 2. tmpPrice first holds the factor, which is copied
				' to dblPrice, and is then turned into the product.
				tmpPrice += 2
				dblPrice = tmpPrice
				' This multiplier reads the "Pull Bar" value already in this unit's container,
				' so it must stay after the lookup above. For example, with a looked-up 50 and
				' base type 31, the stored value becomes 2 x 50 = 100. History records 2 as
				' dblPrice and 100 as the amount.
				tmpPrice *= cpm.GetPriceModValue("Pull Bar")
				' The product overwrites the looked-up amount under the same key. History keeps
				' both the "=" entry and this "x" entry for the unit.
				cpm.SetPriceModValue("Pull Bar", tmpPrice)
				AddPricingHistory( _
					"Pull Bar", _
					tmpPrice, _
					CType(z, Single), _
					-1, CType(-1, SubUnitTypes), -1, "x", 85346, dblPrice, False)
			End If

			' Same pattern with a factor of 3, so a stored 50 becomes 150.
			blnResult = winInfo.iBasePType = 37
			If blnResult Then
				Dim tmpPrice As Single = 0
				tmpPrice += 3
				dblPrice = tmpPrice
				' Since at most one base-type rule fires per unit, the value read here has not
				' been scaled by another multiplier in this iteration.
				tmpPrice *= cpm.GetPriceModValue("Pull Bar")
				cpm.SetPriceModValue("Pull Bar", tmpPrice)
				AddPricingHistory( _
					"Pull Bar", _
					tmpPrice, _
					CType(z, Single), _
					-1, CType(-1, SubUnitTypes), -1, "x", 85347, dblPrice, False)
			End If

			' Same pattern with a factor of 4, so a stored 50 becomes 200.
			blnResult = winInfo.iBasePType = 38
			If blnResult Then
				Dim tmpPrice As Single = 0
				tmpPrice += 4
				dblPrice = tmpPrice
				tmpPrice *= cpm.GetPriceModValue("Pull Bar")
				cpm.SetPriceModValue("Pull Bar", tmpPrice)
				AddPricingHistory( _
					"Pull Bar", _
					tmpPrice, _
					CType(z, Single), _
					-1, CType(-1, SubUnitTypes), -1, "x", 85348, dblPrice, False)
			End If
		Next
		' Back to unit 0 for the screen and paint rules. From here until the glass-moulding loop,
		' every write goes to m_CommonPriceMods, and cpm isn't used.
		winInfo = CType(lWinInfos(0), WindowInfo_PB1)
		grilleAppInfo = CType(lGaInfos(0), GrilleAppInfo_PB1)
		WinSetInfo = CType(lWsInfos(0), WindowSetInfo_PB1)
		' Each test ANDs onto blnResult. Once one fails, the rest short-circuit, and their
		' IsVisible calls are not made.
		blnResult = winInfo.QV109_Screen_ScreenOptionAnswer = "No Screen" AndAlso _
			IsVisible(winInfo.Q109_Screen_ScreenOption)
		blnResult = blnResult AndAlso _
			 winInfo.QV109_Screen_ScreenOptionAnswer = "None" AndAlso _
			 IsVisible(winInfo.Q109_Screen_ScreenOption)
		blnResult = blnResult AndAlso _
			 winInfo.QV109_Screen_ScreenOptionAnswer <> "Unanswered" AndAlso _
			 IsVisible(winInfo.Q109_Screen_ScreenOption)
		blnResult = blnResult AndAlso _
			 winInfo.QV42_ColorFinish_PaintAnswer = "Interior" AndAlso _
			 IsVisible(winInfo.Q42_ColorFinish_Paint)
		blnResult = blnResult AndAlso _
			 winInfo.QV42_ColorFinish_PaintAnswer = "No" AndAlso _
			 IsVisible(winInfo.Q42_ColorFinish_Paint)
		blnResult = blnResult AndAlso _
			 winInfo.QV42_ColorFinish_PaintAnswer <> "Unanswered" AndAlso _
			 IsVisible(winInfo.Q42_ColorFinish_Paint)
		blnResult = blnResult AndAlso _
			 winInfo.QV110_ColorFinish_PaintColorAnswer = "White #137" AndAlso _
			 IsVisible(winInfo.Q110_ColorFinish_PaintColor)
		' The alternative chain runs only if the first chain ended False, and it rebuilds
		' blnResult from scratch instead of combining with the earlier result.
		If Not blnResult Then
			blnResult = winInfo.QV111_ColorFinish_ScreenColorAnswer <> "Unanswered" AndAlso _
				 IsVisible(winInfo.Q111_ColorFinish_ScreenColor)
			blnResult = blnResult AndAlso _
				 winInfo.QV111_ColorFinish_ScreenColorAnswer = "White #141" AndAlso _
				 IsVisible(winInfo.Q111_ColorFinish_ScreenColor)
			blnResult = blnResult AndAlso _
				 winInfo.QV111_ColorFinish_ScreenColorAnswer = "White #137" AndAlso _
				 IsVisible(winInfo.Q111_ColorFinish_ScreenColor)
		End If
		If blnResult Then
			Dim tmpPrice As Single = 0
			tmpPrice += 76
			dblPrice = tmpPrice
			' The fixed amount goes into the shared container with unit index -1. This is the
			' value that the screen-count rule just below reads and scales.
			m_CommonPriceMods.SetPriceModValue("Paint - Screen ", tmpPrice)
			AddPricingHistory( _
				"Paint - Screen ", _
				tmpPrice, _
				-1, _
				-1, CType(-1, SubUnitTypes), -1, "=", 57832, dblPrice, False)
		End If

		' The second answer is tested only if the first didn't match. Either one on a visible
		' screen question triggers the factor of 2 below.
		blnResult = winInfo.QV109_Screen_ScreenOptionAnswer = "Two Screens" AndAlso _
			IsVisible(winInfo.Q109_Screen_ScreenOption)
		If Not blnResult Then
			blnResult = winInfo.QV109_Screen_ScreenOptionAnswer = "Two Sliding Screens" AndAlso _
				 IsVisible(winInfo.Q109_Screen_ScreenOption)
		End If
		If blnResult Then
			Dim tmpPrice As Single = 0
			tmpPrice += 2
			dblPrice = tmpPrice
			' This multiplies the value already stored under "Paint - Screen ", trailing space
			' included, and writes the product back under that key. Get and set only hit the
			' same entry if the spelling matches exactly. A stored 40 becomes 80, and history
			' records 2 as the factor.
			tmpPrice *= m_CommonPriceMods.GetPriceModValue("Paint - Screen ")
			m_CommonPriceMods.SetPriceModValue("Paint - Screen ", tmpPrice)
			AddPricingHistory( _
				"Paint - Screen ", _
				tmpPrice, _
				-1, _
				-1, CType(-1, SubUnitTypes), -1, "x", 57833, dblPrice, False)
		End If


		' Brickmould paint for units with iPConf 0. Each later branch runs only when the
		' earlier ones failed, so the branches combine as an OR, and the price is looked up
		' once after all of them.
		blnResult = winInfo.iPConf = 0 AndAlso _
			 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, Ext Sill 1 1/4"""
		' Every iPConf 0 branch excludes the same seven frame answers, so only a frame answer
		' outside that list reaches the lookup. A Nothing answer passes these tests because it
		' equals none of them.
		blnResult = blnResult AndAlso _
			 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Unanswered"
		blnResult = blnResult AndAlso _
			 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "None"
		blnResult = blnResult AndAlso _
			 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, 1 1/2"""
		blnResult = blnResult AndAlso _
			 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only"
		blnResult = blnResult AndAlso _
			 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "2"" Wood Brickmould"
		blnResult = blnResult AndAlso _
			 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Contour Wood Brickmould 2"""
		' In this first branch, only the "Yes (Exterior and Interior Same)" paint answer
		' qualifies, and then only if the shared paint color isn't White #137.
		blnResult = blnResult AndAlso _
			 winInfo.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)"
		blnResult = blnResult AndAlso _
			 winInfo.QV110_ColorFinish_PaintColorAnswer <> "White #137"
		' Inswing branches test the exterior paint answers, and outswing branches test the
		' interior ones.
		If Not blnResult Then
			blnResult = winInfo.iPConf = 0 AndAlso _
				 winInfo.QV23_UnitType_SwingOrientationAnswer = "Inswing"
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Contour Wood Brickmould 2"""
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only"
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, Ext Sill 1 1/4"""
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Unanswered"
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "None"
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, 1 1/2"""
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "2"" Wood Brickmould"
			' Besides the frame tests, an inswing unit here needs the exterior painted in
			' different colors, plus a brickmould color that is answered and is neither "Primed"
			' nor "No Paint".
			blnResult = blnResult AndAlso _
				 winInfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors"
			blnResult = blnResult AndAlso _
				 winInfo.QV112_ColorFinish_BrickmouldPaintColorsAnswer <> "Unanswered"
			blnResult = blnResult AndAlso _
				 winInfo.QV112_ColorFinish_BrickmouldPaintColorsAnswer <> "Primed"
			blnResult = blnResult AndAlso _
				 winInfo.QV112_ColorFinish_BrickmouldPaintColorsAnswer <> "No Paint"
		End If
		If Not blnResult Then
			blnResult = winInfo.iPConf = 0 AndAlso _
				 winInfo.QV23_UnitType_SwingOrientationAnswer = "Outswing"
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "None"
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, Ext Sill 1 1/4"""
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, 1 1/2"""
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Contour Wood Brickmould 2"""
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "2"" Wood Brickmould"
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only"
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Unanswered"
			' An outswing unit uses the interior answer instead, needing "Interior painted
			' different colors" and the same three brickmould-color exclusions as the inswing
			' branch.
			blnResult = blnResult AndAlso _
				 winInfo.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors"
			blnResult = blnResult AndAlso _
				 winInfo.QV112_ColorFinish_BrickmouldPaintColorsAnswer <> "Primed"
			blnResult = blnResult AndAlso _
				 winInfo.QV112_ColorFinish_BrickmouldPaintColorsAnswer <> "No Paint"
			blnResult = blnResult AndAlso _
				 winInfo.QV112_ColorFinish_BrickmouldPaintColorsAnswer <> "Unanswered"
		End If
		If Not blnResult Then
			blnResult = winInfo.iPConf = 0 AndAlso _
				 winInfo.QV23_UnitType_SwingOrientationAnswer = "Inswing"
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, 1 1/2"""
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Unanswered"
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "None"
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Contour Wood Brickmould 2"""
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, Ext Sill 1 1/4"""
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "2"" Wood Brickmould"
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only"
			' This inswing "all same color" branch tests no brickmould color. It needs only an
			' exterior color other than White #137.
			blnResult = blnResult AndAlso _
				 winInfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color"
			blnResult = blnResult AndAlso _
				 winInfo.QV113_ColorFinish_ExteriorColorAnswer <> "White #137"
		End If
		If Not blnResult Then
			blnResult = winInfo.iPConf = 0 AndAlso _
				 winInfo.QV23_UnitType_SwingOrientationAnswer = "Outswing"
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Contour Wood Brickmould 2"""
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "None"
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "2"" Wood Brickmould"
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, 1 1/2"""
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, Ext Sill 1 1/4"""
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Unanswered"
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only"
			blnResult = blnResult AndAlso _
				 winInfo.QV113_ColorFinish_ExteriorColorAnswer <> "White #137"
			' This outswing branch needs both the exterior and the interior color to differ from
			' White #137. A unit with a White #137 exterior fails it whatever its interior.
			blnResult = blnResult AndAlso _
				 winInfo.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color"
			blnResult = blnResult AndAlso _
				 winInfo.QV114_ColorFinish_InteriorColorAnswer <> "White #137"
		End If
		If blnResult Then
			' The base type is passed as its decimal string, so 31 becomes "31".
			strValueField1 = CType(winInfo.iBasePType, System.String)
			strValueField2 = String.Empty
			strCodeField = "Paint - Ext Brickmould"
			' The base type alone keys this lookup, so every iPConf 0 unit with the same base type
			' gets the same brickmould paint amount from a given price book.
			dBasePrice = Me.DataAccess.LookupPricingAttr(strCodeField, "0", strValueField1, strValueField2, m_iPriceBookID)
			dblPrice = dBasePrice
			' Stored under "Paint - Brickmould" although the code looked up is "Paint - Ext
			' Brickmould". Anything reading the result must use the storage key.
			m_CommonPriceMods.SetPriceModValue("Paint - Brickmould", dBasePrice)
			AddPricingHistory("Paint - Brickmould", dBasePrice, -1, -1, CType(-1, SubUnitTypes), -1, "=", 35269, dblPrice, False)
		End If

		' These are the same rules for iPConf other than 0. This block and the one above are
		' complementary on iPConf, so only one of them writes "Paint - Brickmould".
		blnResult = Not winInfo.iPConf = 0 AndAlso _
			 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Unanswered"
		' The non-zero iPConf branches exclude only four frame answers. "Wood Brickmould, 1 1/2"",
		' "2" Wood Brickmould" and "Contour Wood Brickmould 2"" can therefore be charged here,
		' though never in the iPConf 0 block.
		blnResult = blnResult AndAlso _
			 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "None"
		blnResult = blnResult AndAlso _
			 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, Ext Sill 1 1/4"""
		blnResult = blnResult AndAlso _
			 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only"
		blnResult = blnResult AndAlso _
			 winInfo.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)"
		blnResult = blnResult AndAlso _
			 winInfo.QV110_ColorFinish_PaintColorAnswer <> "White #137"
		If Not blnResult Then
			' This block has four branches: shared color, inswing with different exterior colors,
			' outswing with different interior colors, and outswing all same. An inswing "all same
			' color" unit can reach the lookup only through the first branch.
			blnResult = Not winInfo.iPConf = 0 AndAlso _
				 winInfo.QV23_UnitType_SwingOrientationAnswer = "Inswing"
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "None"
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Unanswered"
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, Ext Sill 1 1/4"""
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only"
			blnResult = blnResult AndAlso _
				 winInfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso _
				 IsVisible(winInfo.Q44_ColorFinish_ExteriorPaintColor)
			' Unlike the iPConf 0 version, each brickmould-color test here also requires that
			' question to be visible, so a hidden brickmould question blocks this branch.
			blnResult = blnResult AndAlso _
				 winInfo.QV112_ColorFinish_BrickmouldPaintColorsAnswer <> "No Paint" AndAlso _
				 IsVisible(winInfo.Q112_ColorFinish_BrickmouldPaintColors)
			blnResult = blnResult AndAlso _
				 winInfo.QV112_ColorFinish_BrickmouldPaintColorsAnswer <> "Primed" AndAlso _
				 IsVisible(winInfo.Q112_ColorFinish_BrickmouldPaintColors)
			blnResult = blnResult AndAlso _
				 winInfo.QV112_ColorFinish_BrickmouldPaintColorsAnswer <> "Unanswered" AndAlso _
				 IsVisible(winInfo.Q112_ColorFinish_BrickmouldPaintColors)
		End If
		If Not blnResult Then
			blnResult = Not winInfo.iPConf = 0 AndAlso _
				 winInfo.QV23_UnitType_SwingOrientationAnswer = "Outswing"
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "None"
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Unanswered"
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, Ext Sill 1 1/4"""
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only"
			blnResult = blnResult AndAlso _
				 winInfo.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso _
				 IsVisible(winInfo.Q46_ColorFinish_InteriorPaintColor)
			blnResult = blnResult AndAlso _
				 winInfo.QV112_ColorFinish_BrickmouldPaintColorsAnswer <> "Unanswered" AndAlso _
				 IsVisible(winInfo.Q112_ColorFinish_BrickmouldPaintColors)
			blnResult = blnResult AndAlso _
				 winInfo.QV112_ColorFinish_BrickmouldPaintColorsAnswer <> "No Paint" AndAlso _
				 IsVisible(winInfo.Q112_ColorFinish_BrickmouldPaintColors)
			blnResult = blnResult AndAlso _
				 winInfo.QV112_ColorFinish_BrickmouldPaintColorsAnswer <> "Primed" AndAlso _
				 IsVisible(winInfo.Q112_ColorFinish_BrickmouldPaintColors)
		End If
		If Not blnResult Then
			blnResult = Not winInfo.iPConf = 0 AndAlso _
				 winInfo.QV23_UnitType_SwingOrientationAnswer = "Outswing"
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Unanswered"
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "None"
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Wood Brickmould, Ext Sill 1 1/4"""
			blnResult = blnResult AndAlso _
				 winInfo.QV20_Frame_BrickmouldorNailFinAnswer <> "Nail Fin Only"
			blnResult = blnResult AndAlso _
				 winInfo.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color" AndAlso _
				 IsVisible(winInfo.Q46_ColorFinish_InteriorPaintColor)
			' This branch tests only the interior color against White #137 and leaves the exterior
			' color unchecked, unlike its iPConf 0 counterpart.
			blnResult = blnResult AndAlso _
				 winInfo.QV114_ColorFinish_InteriorColorAnswer <> "White #137" AndAlso _
				 IsVisible(winInfo.Q114_ColorFinish_InteriorColor)
		End If
		If blnResult Then
			strValueField1 = CType(winInfo.iBasePType, System.String)
			' Sidelite variants also pass iPConf as the second lookup value, so iPConf 2 gives
			' "2". The price book then needs a row for each pair of base type and
			' configuration.
			strValueField2 = CType(winInfo.iPConf, System.String)
			strCodeField = "Paint - Ext Brickmould w.Sidelite"
			' With base type 31 and iPConf 2, the lookup is "Paint - Ext Brickmould w.Sidelite"
			' with values "31" and "2".
			dBasePrice = Me.DataAccess.LookupPricingAttr(strCodeField, "0", strValueField1, strValueField2, m_iPriceBookID)
			dblPrice = dBasePrice
			m_CommonPriceMods.SetPriceModValue("Paint - Brickmould", dBasePrice)
			AddPricingHistory("Paint - Brickmould", dBasePrice, -1, -1, CType(-1, SubUnitTypes), -1, "=", 35285, dblPrice, False)
		End If

		' Exterior capping for iPConf 0 covers PVC frames, plus aluminum-capped frames whose
		' color passes the tests below.
		blnResult = winInfo.iPConf = 0 AndAlso _
			 winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC"
		blnResult = blnResult AndAlso _
			 winInfo.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)"
		blnResult = blnResult AndAlso _
			 winInfo.QV110_ColorFinish_PaintColorAnswer <> "White #137"
		' The second PVC branch takes the exterior-color route instead of the shared color:
		' "Exterior painted all same color" with a color other than White #137.
		If Not blnResult Then
			blnResult = winInfo.iPConf = 0 AndAlso _
				 winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC"
			blnResult = blnResult AndAlso _
				 winInfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color"
			blnResult = blnResult AndAlso _
				 winInfo.QV113_ColorFinish_ExteriorColorAnswer <> "White #137"
		End If
		If Not blnResult Then
			' The third PVC branch needs a visible frame-material question and a frame paint color
			' that is answered and isn't "No Paint". No white color is excluded here, so "White
			' #137" still qualifies.
			blnResult = winInfo.iPConf = 0 AndAlso _
				 winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC" AndAlso _
				 IsVisible(winInfo.Q25_Frame_ExteriorFrameMaterial)
			blnResult = blnResult AndAlso _
				 winInfo.QV115_ColorFinish_ExteriorFramePaintColorsAnswer <> "Unanswered" AndAlso _
				 IsVisible(winInfo.Q115_ColorFinish_ExteriorFramePaintColors)
			blnResult = blnResult AndAlso _
				 winInfo.QV115_ColorFinish_ExteriorFramePaintColorsAnswer <> "No Paint" AndAlso _
				 IsVisible(winInfo.Q115_ColorFinish_ExteriorFramePaintColors)
		End If
		If Not blnResult Then
			blnResult = winInfo.iPConf = 0 AndAlso _
				 winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
			blnResult = blnResult AndAlso _
				 winInfo.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)"
			' For aluminum capping the shared color must be answered. A Nothing color passes this
			' test, the null-or-empty check and the White #137 test, so it qualifies.
			blnResult = blnResult AndAlso _
				 winInfo.QV110_ColorFinish_PaintColorAnswer <> "Unanswered"
			' A null or empty color passes this test. Any color starting with "A" or "a" is
			' excluded, whatever the culture.
			blnResult = blnResult AndAlso _
				 (String.IsNullOrEmpty(winInfo.QV110_ColorFinish_PaintColorAnswer) OrElse _
				 Not winInfo.QV110_ColorFinish_PaintColorAnswer.StartsWith("A", System.StringComparison.InvariantCultureIgnoreCase))
			blnResult = blnResult AndAlso _
				 winInfo.QV110_ColorFinish_PaintColorAnswer <> "White #137"
		End If
		If Not blnResult Then
			blnResult = winInfo.iPConf = 0 AndAlso _
				 winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
			blnResult = blnResult AndAlso _
				 winInfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color"
			blnResult = blnResult AndAlso _
				 winInfo.QV113_ColorFinish_ExteriorColorAnswer <> "Unanswered"
			blnResult = blnResult AndAlso _
				 (String.IsNullOrEmpty(winInfo.QV113_ColorFinish_ExteriorColorAnswer) OrElse _
				 Not winInfo.QV113_ColorFinish_ExteriorColorAnswer.StartsWith("A", System.StringComparison.InvariantCultureIgnoreCase))
			blnResult = blnResult AndAlso _
				 winInfo.QV113_ColorFinish_ExteriorColorAnswer <> "White #137"
		End If
		If Not blnResult Then
			blnResult = winInfo.iPConf = 0 AndAlso _
				 winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
			blnResult = blnResult AndAlso _
				 winInfo.QV115_ColorFinish_ExteriorFramePaintColorsAnswer <> "Unanswered"
			' This frame-color branch excludes both whites and any color starting with "A". A
			' color such as "Almond" is rejected by the StartsWith test, while "Bronze" passes.
			blnResult = blnResult AndAlso _
				 winInfo.QV115_ColorFinish_ExteriorFramePaintColorsAnswer <> "No Paint"
			blnResult = blnResult AndAlso _
				 winInfo.QV115_ColorFinish_ExteriorFramePaintColorsAnswer <> "White #141"
			blnResult = blnResult AndAlso _
				 winInfo.QV115_ColorFinish_ExteriorFramePaintColorsAnswer <> "White #137"
			blnResult = blnResult AndAlso _
				 (String.IsNullOrEmpty(winInfo.QV115_ColorFinish_ExteriorFramePaintColorsAnswer) OrElse _
				 Not winInfo.QV115_ColorFinish_ExteriorFramePaintColorsAnswer.StartsWith("A", System.StringComparison.InvariantCultureIgnoreCase))
		End If
		' Both capping blocks store under "Paint - Exterior Capping", whichever code was
		' looked up.
		If blnResult Then
			strValueField1 = CType(winInfo.iBasePType, System.String)
			strValueField2 = String.Empty
			' Keyed by base type only. A base type of 31 looks up "Paint - Ext Capping" with
			' values "31" and an empty second value.
			strCodeField = "Paint - Ext Capping"
			dBasePrice = Me.DataAccess.LookupPricingAttr(strCodeField, "0", strValueField1, strValueField2, m_iPriceBookID)
			dblPrice = dBasePrice
			m_CommonPriceMods.SetPriceModValue("Paint - Exterior Capping", dBasePrice)
			AddPricingHistory("Paint - Exterior Capping", dBasePrice, -1, -1, CType(-1, SubUnitTypes), -1, "=", 15188, dblPrice, False)
		End If

		' This block is complementary to the one above on iPConf, so only one of them writes
		' "Paint - Exterior Capping".
		blnResult = Not winInfo.iPConf = 0 AndAlso _
			 winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC"
		blnResult = blnResult AndAlso _
			 winInfo.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)"
		blnResult = blnResult AndAlso _
			 winInfo.QV110_ColorFinish_PaintColorAnswer <> "White #137"
		If Not blnResult Then
			blnResult = Not winInfo.iPConf = 0 AndAlso _
				 winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC"
			blnResult = blnResult AndAlso _
				 winInfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color"
			blnResult = blnResult AndAlso _
				 winInfo.QV113_ColorFinish_ExteriorColorAnswer <> "White #137"
		End If
		' As in the iPConf 0 block, only this third PVC branch checks visibility. The other
		' capping branches read their answers whether or not the questions are shown.
		If Not blnResult Then
			blnResult = Not winInfo.iPConf = 0 AndAlso _
				 winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "PVC" AndAlso _
				 IsVisible(winInfo.Q25_Frame_ExteriorFrameMaterial)
			blnResult = blnResult AndAlso _
				 winInfo.QV115_ColorFinish_ExteriorFramePaintColorsAnswer <> "Unanswered" AndAlso _
				 IsVisible(winInfo.Q115_ColorFinish_ExteriorFramePaintColors)
			blnResult = blnResult AndAlso _
				 winInfo.QV115_ColorFinish_ExteriorFramePaintColorsAnswer <> "No Paint" AndAlso _
				 IsVisible(winInfo.Q115_ColorFinish_ExteriorFramePaintColors)
		End If
		If Not blnResult Then
			blnResult = Not winInfo.iPConf = 0 AndAlso _
				 winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
			blnResult = blnResult AndAlso _
				 winInfo.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)"
			blnResult = blnResult AndAlso _
				 winInfo.QV110_ColorFinish_PaintColorAnswer <> "Unanswered"
			blnResult = blnResult AndAlso _
				 (String.IsNullOrEmpty(winInfo.QV110_ColorFinish_PaintColorAnswer) OrElse _
				 Not winInfo.QV110_ColorFinish_PaintColorAnswer.StartsWith("A", System.StringComparison.InvariantCultureIgnoreCase))
			blnResult = blnResult AndAlso _
				 winInfo.QV110_ColorFinish_PaintColorAnswer <> "White #137"
		End If
		If Not blnResult Then
			blnResult = Not winInfo.iPConf = 0 AndAlso _
				 winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
			blnResult = blnResult AndAlso _
				 winInfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color"
			blnResult = blnResult AndAlso _
				 winInfo.QV113_ColorFinish_ExteriorColorAnswer <> "Unanswered"
			blnResult = blnResult AndAlso _
				 (String.IsNullOrEmpty(winInfo.QV113_ColorFinish_ExteriorColorAnswer) OrElse _
				 Not winInfo.QV113_ColorFinish_ExteriorColorAnswer.StartsWith("A", System.StringComparison.InvariantCultureIgnoreCase))
			blnResult = blnResult AndAlso _
				 winInfo.QV113_ColorFinish_ExteriorColorAnswer <> "White #137"
		End If
		If Not blnResult Then
			blnResult = Not winInfo.iPConf = 0 AndAlso _
				 winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Aluminum Capped Outside"
			blnResult = blnResult AndAlso _
				 winInfo.QV115_ColorFinish_ExteriorFramePaintColorsAnswer <> "Unanswered"
			blnResult = blnResult AndAlso _
				 winInfo.QV115_ColorFinish_ExteriorFramePaintColorsAnswer <> "No Paint"
			blnResult = blnResult AndAlso _
				 winInfo.QV115_ColorFinish_ExteriorFramePaintColorsAnswer <> "White #141"
			blnResult = blnResult AndAlso _
				 winInfo.QV115_ColorFinish_ExteriorFramePaintColorsAnswer <> "White #137"
			blnResult = blnResult AndAlso _
				 (String.IsNullOrEmpty(winInfo.QV115_ColorFinish_ExteriorFramePaintColorsAnswer) OrElse _
				 Not winInfo.QV115_ColorFinish_ExteriorFramePaintColorsAnswer.StartsWith("A", System.StringComparison.InvariantCultureIgnoreCase))
		End If
		If blnResult Then
			strValueField1 = CType(winInfo.iBasePType, System.String)
			strValueField2 = CType(winInfo.iPConf, System.String)
			strCodeField = "Paint - Ext Capping w.Sidelite"
			' With base type 28 and iPConf 1, the lookup is "Paint - Ext Capping w.Sidelite" with
			' values "28" and "1", so the price book needs a row for that pair.
			dBasePrice = Me.DataAccess.LookupPricingAttr(strCodeField, "0", strValueField1, strValueField2, m_iPriceBookID)
			dblPrice = dBasePrice
			m_CommonPriceMods.SetPriceModValue("Paint - Exterior Capping", dBasePrice)
			AddPricingHistory("Paint - Exterior Capping", dBasePrice, -1, -1, CType(-1, SubUnitTypes), -1, "=", 35350, dblPrice, False)
		End If

		' Glass moulding is priced per unit in that unit's own container, unlike the shared
		' paint rules around it.
		For v = 0 To m_Common.Windows.Count - 1
			' Third unit pass. Its writes go only to cpm, so the shared container is untouched by
			' this loop.
			cpm = CType(m_lUnitPriceMods(v), PriceModContainer)
			winInfo = CType(lWinInfos(v), WindowInfo_PB1)
			grilleAppInfo = CType(lGaInfos(v), GrilleAppInfo_PB1)
			' For unit 0, a failed search leaves WinSetInfo at lWsInfos(0), which was assigned
			' just before the post-paint rules.
			For w = 0 To m_lWindowsetPriceMods.Count - 1
				If CType(lWsInfos(w).windowSet.Windows, System.Collections.ArrayList).Contains(winInfo.oWindow) Then
					WinSetInfo = CType(lWsInfos(w), WindowSetInfo_PB1)
					Exit For
				End If
			Next

			' There are four one-side alternatives. Steel branches need the visible "Different"
			' paint answer, "No Paint" on that side's slab color and a moulding color outside five
			' excluded answers. Fiberglass branches need "No Paint" slab painting and "Paint"
			' moulding painting on that side, and they exclude only four moulding colors, leaving
			' "No Paint" allowed.
			blnResult = winInfo.QV78_UnitType_SlabMaterialAnswer = "Steel" AndAlso _
				 IsVisible(winInfo.Q78_UnitType_SlabMaterial)
			blnResult = blnResult AndAlso _
				 winInfo.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso _
				 IsVisible(winInfo.Q42_ColorFinish_Paint)
			blnResult = blnResult AndAlso _
				 winInfo.QV47_ColorFinish_InteriorSlabColorAnswer = "No Paint"
			blnResult = blnResult AndAlso _
				 winInfo.QV72_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "No Paint"
			blnResult = blnResult AndAlso _
				 winInfo.QV72_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "Color match"
			blnResult = blnResult AndAlso _
				 winInfo.QV72_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "Reproduction of Color Match"
			blnResult = blnResult AndAlso _
				 winInfo.QV72_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "Other Gentek Color"
			blnResult = blnResult AndAlso _
				 winInfo.QV72_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "Unanswered"
			If Not blnResult Then
				blnResult = winInfo.QV78_UnitType_SlabMaterialAnswer = "Steel" AndAlso _
					 IsVisible(winInfo.Q78_UnitType_SlabMaterial)
				blnResult = blnResult AndAlso _
					 winInfo.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso _
					 IsVisible(winInfo.Q42_ColorFinish_Paint)
				blnResult = blnResult AndAlso _
					 winInfo.QV45_ColorFinish_ExteriorSlabStandardColorAnswer = "No Paint"
				blnResult = blnResult AndAlso _
					 winInfo.QV71_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "Color match"
				blnResult = blnResult AndAlso _
					 winInfo.QV71_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "No Paint"
				blnResult = blnResult AndAlso _
					 winInfo.QV71_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "Reproduction of Color Match"
				blnResult = blnResult AndAlso _
					 winInfo.QV71_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "Unanswered"
				blnResult = blnResult AndAlso _
					 winInfo.QV71_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "Other Gentek Color"
			End If
			If Not blnResult Then
				' In this fiberglass exterior branch, the moulding-painting answer is read without
				' a visibility check, while the slab-painting and moulding-color tests all require
				' visible questions.
				blnResult = winInfo.QV78_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso _
					 IsVisible(winInfo.Q78_UnitType_SlabMaterial)
				blnResult = blnResult AndAlso _
					 winInfo.QV116_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "No Paint" AndAlso _
					 IsVisible(winInfo.Q116_ColorFinish_ExteriorFiberglassSlabPainting)
				blnResult = blnResult AndAlso _
					 winInfo.QV117_ColorFinish_ExteriorGlassMouldingPaintingAnswer = "Paint"
				blnResult = blnResult AndAlso _
					 winInfo.QV71_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "Reproduction of Color Match" AndAlso _
					 IsVisible(winInfo.Q71_ColorFinish_ExteriorGlassMouldingPaintColors)
				blnResult = blnResult AndAlso _
					 winInfo.QV71_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "Other Gentek Color" AndAlso _
					 IsVisible(winInfo.Q71_ColorFinish_ExteriorGlassMouldingPaintColors)
				blnResult = blnResult AndAlso _
					 winInfo.QV71_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "Unanswered" AndAlso _
					 IsVisible(winInfo.Q71_ColorFinish_ExteriorGlassMouldingPaintColors)
				blnResult = blnResult AndAlso _
					 winInfo.QV71_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "Color match" AndAlso _
					 IsVisible(winInfo.Q71_ColorFinish_ExteriorGlassMouldingPaintColors)
			End If
			If Not blnResult Then
				blnResult = winInfo.QV78_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso _
					 IsVisible(winInfo.Q78_UnitType_SlabMaterial)
				blnResult = blnResult AndAlso _
					 winInfo.QV118_ColorFinish_InteriorFiberglassSlabPaintingAnswer = "No Paint" AndAlso _
					 IsVisible(winInfo.Q118_ColorFinish_InteriorFiberglassSlabPainting)
				blnResult = blnResult AndAlso _
					 winInfo.QV119_ColorFinish_InteriorGlassMouldingPaintingAnswer = "Paint" AndAlso _
					 IsVisible(winInfo.Q119_ColorFinish_InteriorGlassMouldingPainting)
				' In the fiberglass interior branch, the moulding-color tests have no visibility
				' check, while the slab-painting and moulding-painting tests do.
				blnResult = blnResult AndAlso _
					 winInfo.QV72_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "Reproduction of Color Match"
				blnResult = blnResult AndAlso _
					 winInfo.QV72_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "Other Gentek Color"
				blnResult = blnResult AndAlso _
					 winInfo.QV72_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "Color match"
				blnResult = blnResult AndAlso _
					 winInfo.QV72_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "Unanswered"
			End If
			' One painted side costs a fixed 65 per unit.
			If blnResult Then
				Dim tmpPrice As Single = 0
				tmpPrice += 65
				dblPrice = tmpPrice
				' Each unit gets its own 65, so two units with identical answers each carry the
				' amount in their own containers.
				cpm.SetPriceModValue("Paint - Glass Moulding", tmpPrice)
				AddPricingHistory( _
					"Paint - Glass Moulding", _
					tmpPrice, _
					CType(v, Single), _
					-1, CType(-1, SubUnitTypes), -1, "=", 62114, dblPrice, False)
			End If

			' For steel, both sides must pass: both slab colors are "No Paint" and both moulding
			' colors lie outside the same five excluded answers.
			blnResult = winInfo.QV78_UnitType_SlabMaterialAnswer = "Steel" AndAlso _
				 IsVisible(winInfo.Q78_UnitType_SlabMaterial)
			blnResult = blnResult AndAlso _
				 winInfo.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso _
				 IsVisible(winInfo.Q42_ColorFinish_Paint)
			blnResult = blnResult AndAlso _
				 winInfo.QV45_ColorFinish_ExteriorSlabStandardColorAnswer = "No Paint"
			blnResult = blnResult AndAlso _
				 winInfo.QV71_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "No Paint"
			blnResult = blnResult AndAlso _
				 winInfo.QV71_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "Unanswered"
			blnResult = blnResult AndAlso _
				 winInfo.QV71_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "Color match"
			blnResult = blnResult AndAlso _
				 winInfo.QV71_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "Other Gentek Color"
			blnResult = blnResult AndAlso _
				 winInfo.QV71_ColorFinish_ExteriorGlassMouldingPaintColorsAnswer <> "Reproduction of Color Match"
			blnResult = blnResult AndAlso _
				 winInfo.QV47_ColorFinish_InteriorSlabColorAnswer = "No Paint"
			blnResult = blnResult AndAlso _
				 winInfo.QV72_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "Unanswered"
			blnResult = blnResult AndAlso _
				 winInfo.QV72_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "Other Gentek Color"
			blnResult = blnResult AndAlso _
				 winInfo.QV72_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "No Paint"
			blnResult = blnResult AndAlso _
				 winInfo.QV72_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "Color match"
			blnResult = blnResult AndAlso _
				 winInfo.QV72_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "Reproduction of Color Match"
			If Not blnResult Then
				' The fiberglass both-sides branch tests no moulding colors. A unit whose two
				' moulding colors are both "Color match" fails both one-side fiberglass branches,
				' yet gets 130 here.
				blnResult = winInfo.QV78_UnitType_SlabMaterialAnswer = "Fiberglass" AndAlso _
					 IsVisible(winInfo.Q78_UnitType_SlabMaterial)
				blnResult = blnResult AndAlso _
					 winInfo.QV116_ColorFinish_ExteriorFiberglassSlabPaintingAnswer = "No Paint" AndAlso _
					 IsVisible(winInfo.Q116_ColorFinish_ExteriorFiberglassSlabPainting)
				blnResult = blnResult AndAlso _
					 winInfo.QV117_ColorFinish_ExteriorGlassMouldingPaintingAnswer = "Paint" AndAlso _
					 IsVisible(winInfo.Q117_ColorFinish_ExteriorGlassMouldingPainting)
				blnResult = blnResult AndAlso _
					 winInfo.QV118_ColorFinish_InteriorFiberglassSlabPaintingAnswer = "No Paint" AndAlso _
					 IsVisible(winInfo.Q118_ColorFinish_InteriorFiberglassSlabPainting)
				blnResult = blnResult AndAlso _
					 winInfo.QV119_ColorFinish_InteriorGlassMouldingPaintingAnswer = "Paint" AndAlso _
					 IsVisible(winInfo.Q119_ColorFinish_InteriorGlassMouldingPainting)
			End If
			' A steel unit that passes this test also meets the first branch of the
			' single-side test above. It is first set to 65, and this step then replaces that
			' with 130, so its history holds both entries.
			If blnResult Then
				Dim tmpPrice As Single = 0
				tmpPrice += 130
				dblPrice = tmpPrice
				cpm.SetPriceModValue("Paint - Glass Moulding", tmpPrice)
				AddPricingHistory( _
					"Paint - Glass Moulding", _
					tmpPrice, _
					CType(v, Single), _
					-1, CType(-1, SubUnitTypes), -1, "=", 62115, dblPrice, False)
			End If
		Next

		winInfo = CType(lWinInfos(0), WindowInfo_PB1)
		grilleAppInfo = CType(lGaInfos(0), GrilleAppInfo_PB1)
		WinSetInfo = CType(lWsInfos(0), WindowSetInfo_PB1)
		' Post paint for iPConf 0 with continuous-structural mulling. Both White #137 and
		' White #141 are excluded here.
		blnResult = winInfo.iPConf = 0 AndAlso _
			 winInfo.QV120_UnitType_MullingConstructionMethodAnswer = "Continuous-Structural"
		blnResult = blnResult AndAlso _
			 winInfo.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)"
		blnResult = blnResult AndAlso _
			 winInfo.QV110_ColorFinish_PaintColorAnswer <> "White #137"
		blnResult = blnResult AndAlso _
			 winInfo.QV110_ColorFinish_PaintColorAnswer <> "White #141"
		If Not blnResult Then
			blnResult = winInfo.iPConf = 0 AndAlso _
				 winInfo.QV120_UnitType_MullingConstructionMethodAnswer = "Continuous-Structural"
			blnResult = blnResult AndAlso _
				 winInfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color"
			blnResult = blnResult AndAlso _
				 winInfo.QV113_ColorFinish_ExteriorColorAnswer <> "White #137"
			blnResult = blnResult AndAlso _
				 winInfo.QV113_ColorFinish_ExteriorColorAnswer <> "White #141"
		End If
		' The third branch takes an exterior post color that is answered, isn't "No Paint" and
		' isn't either White.
		If Not blnResult Then
			blnResult = winInfo.iPConf = 0 AndAlso _
				 winInfo.QV120_UnitType_MullingConstructionMethodAnswer = "Continuous-Structural"
			blnResult = blnResult AndAlso _
				 winInfo.QV121_ColorFinish_ExteriorPostColorAnswer <> "No Paint"
			blnResult = blnResult AndAlso _
				 winInfo.QV121_ColorFinish_ExteriorPostColorAnswer <> "Unanswered"
			blnResult = blnResult AndAlso _
				 winInfo.QV121_ColorFinish_ExteriorPostColorAnswer <> "White #141"
			blnResult = blnResult AndAlso _
				 winInfo.QV121_ColorFinish_ExteriorPostColorAnswer <> "White #137"
		End If
		If Not blnResult Then
			blnResult = winInfo.iPConf = 0 AndAlso _
				 winInfo.QV120_UnitType_MullingConstructionMethodAnswer = "Continuous-Structural"
			blnResult = blnResult AndAlso _
				 winInfo.QV122_ColorFinish_InteriorPostColorAnswer = "No Paint"
			blnResult = blnResult AndAlso _
				 winInfo.QV122_ColorFinish_InteriorPostColorAnswer = "Unanswered"
			blnResult = blnResult AndAlso _
				 winInfo.QV122_ColorFinish_InteriorPostColorAnswer = "White #137"
			blnResult = blnResult AndAlso _
				 winInfo.QV122_ColorFinish_InteriorPostColorAnswer = "White #141"
		End If
		' Any branch leads to one lookup keyed by base type alone, stored in the shared container
		' under "Paint - Post".
		If blnResult Then
			strValueField1 = CType(winInfo.iBasePType, System.String)
			strValueField2 = String.Empty
			strCodeField = "Paint - Post"
			dBasePrice = Me.DataAccess.LookupPricingAttr(strCodeField, "0", strValueField1, strValueField2, m_iPriceBookID)
			dblPrice = dBasePrice
			m_CommonPriceMods.SetPriceModValue("Paint - Post", dBasePrice)
			AddPricingHistory("Paint - Post", dBasePrice, -1, -1, CType(-1, SubUnitTypes), -1, "=", 35433, dblPrice, False)
		End If

		' This block is complementary to the one above on iPConf, so only one of them writes
		' "Paint - Post".
		blnResult = Not winInfo.iPConf = 0 AndAlso _
			 winInfo.QV120_UnitType_MullingConstructionMethodAnswer = "Continuous-Structural" AndAlso _
			 IsVisible(winInfo.Q120_UnitType_MullingConstructionMethod)
		blnResult = blnResult AndAlso _
			 winInfo.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)" AndAlso _
			 IsVisible(winInfo.Q42_ColorFinish_Paint)
		' Only White #137 is excluded in these first two branches. A non-zero iPConf unit with
		' White #141 is charged here, though the iPConf 0 block rejects it.
		blnResult = blnResult AndAlso _
			 winInfo.QV110_ColorFinish_PaintColorAnswer <> "White #137" AndAlso _
			 IsVisible(winInfo.Q110_ColorFinish_PaintColor)
		If Not blnResult Then
			blnResult = Not winInfo.iPConf = 0 AndAlso _
				 winInfo.QV120_UnitType_MullingConstructionMethodAnswer = "Continuous-Structural" AndAlso _
				 IsVisible(winInfo.Q120_UnitType_MullingConstructionMethod)
			blnResult = blnResult AndAlso _
				 winInfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color" AndAlso _
				 IsVisible(winInfo.Q44_ColorFinish_ExteriorPaintColor)
			blnResult = blnResult AndAlso _
				 winInfo.QV113_ColorFinish_ExteriorColorAnswer <> "White #137" AndAlso _
				 IsVisible(winInfo.Q113_ColorFinish_ExteriorColor)
		End If
		If Not blnResult Then
			blnResult = Not winInfo.iPConf = 0 AndAlso _
				 winInfo.QV120_UnitType_MullingConstructionMethodAnswer = "Continuous-Structural" AndAlso _
				 IsVisible(winInfo.Q120_UnitType_MullingConstructionMethod)
			' The third and fourth branches need the "Yes (Exterior and Interior Different)" paint
			' answer. One side must be painted in different colors, with that side's post color
			' answered and not "No Paint".
			blnResult = blnResult AndAlso _
				 winInfo.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso _
				 IsVisible(winInfo.Q42_ColorFinish_Paint)
			blnResult = blnResult AndAlso _
				 winInfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso _
				 IsVisible(winInfo.Q44_ColorFinish_ExteriorPaintColor)
			blnResult = blnResult AndAlso _
				 winInfo.QV121_ColorFinish_ExteriorPostColorAnswer <> "Unanswered"
			blnResult = blnResult AndAlso _
				 winInfo.QV121_ColorFinish_ExteriorPostColorAnswer <> "No Paint"
		End If
		If Not blnResult Then
			blnResult = Not winInfo.iPConf = 0 AndAlso _
				 winInfo.QV120_UnitType_MullingConstructionMethodAnswer = "Continuous-Structural" AndAlso _
				 IsVisible(winInfo.Q120_UnitType_MullingConstructionMethod)
			blnResult = blnResult AndAlso _
				 winInfo.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Different)" AndAlso _
				 IsVisible(winInfo.Q42_ColorFinish_Paint)
			blnResult = blnResult AndAlso _
				 winInfo.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso _
				 IsVisible(winInfo.Q46_ColorFinish_InteriorPaintColor)
			blnResult = blnResult AndAlso _
				 winInfo.QV122_ColorFinish_InteriorPostColorAnswer <> "Unanswered" AndAlso _
				 IsVisible(winInfo.Q122_ColorFinish_InteriorPostColor)
			blnResult = blnResult AndAlso _
				 winInfo.QV122_ColorFinish_InteriorPostColorAnswer <> "No Paint" AndAlso _
				 IsVisible(winInfo.Q122_ColorFinish_InteriorPostColor)
		End If
		If blnResult Then
			strValueField1 = CType(winInfo.iBasePType, System.String)
			' With base type 36 and iPConf 2, the lookup is "Paint - Post Sidelite" with values
			' "36" and "2".
			strValueField2 = CType(winInfo.iPConf, System.String)
			strCodeField = "Paint - Post Sidelite"
			dBasePrice = Me.DataAccess.LookupPricingAttr(strCodeField, "0", strValueField1, strValueField2, m_iPriceBookID)
			dblPrice = dBasePrice
			m_CommonPriceMods.SetPriceModValue("Paint - Post", dBasePrice)
			AddPricingHistory("Paint - Post", dBasePrice, -1, -1, CType(-1, SubUnitTypes), -1, "=", 35437, dblPrice, False)
		End If


		' Interior PVC capping for iPConf 0. The next block also tests iPConf 0 and writes the
		' same key with the same code.
		blnResult = winInfo.iPConf = 0 AndAlso _
			 winInfo.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside"
		blnResult = blnResult AndAlso _
			 winInfo.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)"
		blnResult = blnResult AndAlso _
			 winInfo.QV110_ColorFinish_PaintColorAnswer <> "White #137"
		If Not blnResult Then
			blnResult = winInfo.iPConf = 0 AndAlso _
				 winInfo.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside"
			blnResult = blnResult AndAlso _
				 winInfo.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color"
			blnResult = blnResult AndAlso _
				 winInfo.QV114_ColorFinish_InteriorColorAnswer <> "White #137"
		End If
		' The third branch requires the interior-frame questions to be visible, and accepts any
		' frame color that is answered and isn't "No Paint", including either White.
		If Not blnResult Then
			blnResult = winInfo.iPConf = 0 AndAlso _
				 winInfo.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso _
				 IsVisible(winInfo.Q18_Frame_InteriorFrameMaterial)
			blnResult = blnResult AndAlso _
				 winInfo.QV123_ColorFinish_InteriorFramePaintColorsAnswer <> "Unanswered" AndAlso _
				 IsVisible(winInfo.Q123_ColorFinish_InteriorFramePaintColors)
			blnResult = blnResult AndAlso _
				 winInfo.QV123_ColorFinish_InteriorFramePaintColorsAnswer <> "No Paint" AndAlso _
				 IsVisible(winInfo.Q123_ColorFinish_InteriorFramePaintColors)
		End If
		If blnResult Then
			strValueField1 = CType(winInfo.iBasePType, System.String)
			strValueField2 = String.Empty
			strCodeField = "Paint - Int PVC Capping"
			dBasePrice = Me.DataAccess.LookupPricingAttr(strCodeField, "0", strValueField1, strValueField2, m_iPriceBookID)
			dblPrice = dBasePrice
			m_CommonPriceMods.SetPriceModValue("Paint - Interior Capping", dBasePrice)
			AddPricingHistory("Paint - Interior Capping", dBasePrice, -1, -1, CType(-1, SubUnitTypes), -1, "=", 35445, dblPrice, False)
		End If

		blnResult = winInfo.iPConf = 0 AndAlso _
			 winInfo.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside"
		blnResult = blnResult AndAlso _
			 winInfo.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)"
		blnResult = blnResult AndAlso _
			 winInfo.QV110_ColorFinish_PaintColorAnswer <> "White #137"
		If Not blnResult Then
			blnResult = winInfo.iPConf = 0 AndAlso _
				 winInfo.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside"
			blnResult = blnResult AndAlso _
				 winInfo.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color"
			blnResult = blnResult AndAlso _
				 winInfo.QV114_ColorFinish_InteriorColorAnswer <> "White #137"
		End If
		' Only these last two branches differ from the block above. The frame color must now avoid
		' both Whites, and an interior post color that is answered, isn't "No Paint" and isn't
		' either White also qualifies.
		If Not blnResult Then
			blnResult = winInfo.iPConf = 0 AndAlso _
				 winInfo.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside"
			blnResult = blnResult AndAlso _
				 winInfo.QV123_ColorFinish_InteriorFramePaintColorsAnswer <> "Unanswered"
			blnResult = blnResult AndAlso _
				 winInfo.QV123_ColorFinish_InteriorFramePaintColorsAnswer <> "White #141"
			blnResult = blnResult AndAlso _
				 winInfo.QV123_ColorFinish_InteriorFramePaintColorsAnswer <> "No Paint"
			blnResult = blnResult AndAlso _
				 winInfo.QV123_ColorFinish_InteriorFramePaintColorsAnswer <> "White #137"
		End If
		If Not blnResult Then
			blnResult = winInfo.iPConf = 0 AndAlso _
				 winInfo.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside"
			blnResult = blnResult AndAlso _
				 winInfo.QV122_ColorFinish_InteriorPostColorAnswer <> "Unanswered"
			blnResult = blnResult AndAlso _
				 winInfo.QV122_ColorFinish_InteriorPostColorAnswer <> "No Paint"
			blnResult = blnResult AndAlso _
				 winInfo.QV122_ColorFinish_InteriorPostColorAnswer <> "White #141"
			blnResult = blnResult AndAlso _
				 winInfo.QV122_ColorFinish_InteriorPostColorAnswer <> "White #137"
		End If
		' When this block and the previous one both match, the same code is looked up again
		' and stored under the same key. The value ends up the same, but history gets a second
		' "Paint - Interior Capping" entry.
		If blnResult Then
			strValueField1 = CType(winInfo.iBasePType, System.String)
			strValueField2 = String.Empty
			strCodeField = "Paint - Int PVC Capping"
			dBasePrice = Me.DataAccess.LookupPricingAttr(strCodeField, "0", strValueField1, strValueField2, m_iPriceBookID)
			dblPrice = dBasePrice
			m_CommonPriceMods.SetPriceModValue("Paint - Interior Capping", dBasePrice)
			AddPricingHistory("Paint - Interior Capping", dBasePrice, -1, -1, CType(-1, SubUnitTypes), -1, "=", 35457, dblPrice, False)
		End If

		' This block is complementary on iPConf to the two above, so a unit with nonzero
		' iPConf only ever gets the sidelite capping code.
		blnResult = Not winInfo.iPConf = 0 AndAlso _
			 winInfo.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside"
		' The first two branches test the same answers as in the iPConf 0 blocks. The last two add
		' visibility checks and accept frame or post colors without excluding either White.
		blnResult = blnResult AndAlso _
			 winInfo.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)"
		blnResult = blnResult AndAlso _
			 winInfo.QV110_ColorFinish_PaintColorAnswer <> "White #137"
		If Not blnResult Then
			blnResult = Not winInfo.iPConf = 0 AndAlso _
				 winInfo.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside"
			blnResult = blnResult AndAlso _
				 winInfo.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted all same color"
			blnResult = blnResult AndAlso _
				 winInfo.QV114_ColorFinish_InteriorColorAnswer <> "White #137"
		End If
		If Not blnResult Then
			blnResult = Not winInfo.iPConf = 0 AndAlso _
				 winInfo.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso _
				 IsVisible(winInfo.Q18_Frame_InteriorFrameMaterial)
			blnResult = blnResult AndAlso _
				 winInfo.QV123_ColorFinish_InteriorFramePaintColorsAnswer <> "Unanswered" AndAlso _
				 IsVisible(winInfo.Q123_ColorFinish_InteriorFramePaintColors)
			blnResult = blnResult AndAlso _
				 winInfo.QV123_ColorFinish_InteriorFramePaintColorsAnswer <> "No Paint" AndAlso _
				 IsVisible(winInfo.Q123_ColorFinish_InteriorFramePaintColors)
		End If
		If Not blnResult Then
			blnResult = Not winInfo.iPConf = 0 AndAlso _
				 winInfo.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso _
				 IsVisible(winInfo.Q18_Frame_InteriorFrameMaterial)
			blnResult = blnResult AndAlso _
				 winInfo.QV122_ColorFinish_InteriorPostColorAnswer <> "Unanswered" AndAlso _
				 IsVisible(winInfo.Q122_ColorFinish_InteriorPostColor)
			blnResult = blnResult AndAlso _
				 winInfo.QV122_ColorFinish_InteriorPostColorAnswer <> "No Paint" AndAlso _
				 IsVisible(winInfo.Q122_ColorFinish_InteriorPostColor)
		End If
		If blnResult Then
			strValueField1 = CType(winInfo.iBasePType, System.String)
			strValueField2 = CType(winInfo.iPConf, System.String)
			' Both interior capping codes store under "Paint - Interior Capping". Only the code
			' and the second value differ, here the iPConf text such as "3".
			strCodeField = "Paint - Int PVC Capping w. Sidelite"
			dBasePrice = Me.DataAccess.LookupPricingAttr(strCodeField, "0", strValueField1, strValueField2, m_iPriceBookID)
			dblPrice = dBasePrice
			m_CommonPriceMods.SetPriceModValue("Paint - Interior Capping", dBasePrice)
			AddPricingHistory("Paint - Interior Capping", dBasePrice, -1, -1, CType(-1, SubUnitTypes), -1, "=", 35469, dblPrice, False)
		End If


		' Door stopper paint applies only to wood exterior frames that have a stopper chosen.
		blnResult = winInfo.iPConf = 0 AndAlso _
			 winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
		' A Nothing stopper answer equals no literal, so it passes this test. A unit with no
		' stopper answer can still be charged if the paint tests match.
		blnResult = blnResult AndAlso _
			 winInfo.QV22_Frame_PVCMultipurposemouldingAnswer <> "No Door Stopper"
		blnResult = blnResult AndAlso _
			 winInfo.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)"
		blnResult = blnResult AndAlso _
			 winInfo.QV110_ColorFinish_PaintColorAnswer <> "White #137"
		If Not blnResult Then
			blnResult = winInfo.iPConf = 0 AndAlso _
				 winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
			blnResult = blnResult AndAlso _
				 winInfo.QV22_Frame_PVCMultipurposemouldingAnswer <> "No Door Stopper"
			blnResult = blnResult AndAlso _
				 winInfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color"
			blnResult = blnResult AndAlso _
				 winInfo.QV113_ColorFinish_ExteriorColorAnswer <> "White #137"
		End If
		If Not blnResult Then
			blnResult = winInfo.iPConf = 0 AndAlso _
				 winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
			blnResult = blnResult AndAlso _
				 winInfo.QV22_Frame_PVCMultipurposemouldingAnswer <> "No Door Stopper"
			' The third branch needs a stopper color that is answered and isn't either White. None
			' of the door-stopper tests check visibility.
			blnResult = blnResult AndAlso _
				 winInfo.QV124_ColorFinish_ExteriorFrameStopperColorAnswer <> "Unanswered"
			blnResult = blnResult AndAlso _
				 winInfo.QV124_ColorFinish_ExteriorFrameStopperColorAnswer <> "White #141"
			blnResult = blnResult AndAlso _
				 winInfo.QV124_ColorFinish_ExteriorFrameStopperColorAnswer <> "White #137"
		End If
		If blnResult Then
			strValueField1 = CType(winInfo.iBasePType, System.String)
			strValueField2 = String.Empty
			strCodeField = "Paint - Door Stopper"
			dBasePrice = Me.DataAccess.LookupPricingAttr(strCodeField, "0", strValueField1, strValueField2, m_iPriceBookID)
			dblPrice = dBasePrice
			m_CommonPriceMods.SetPriceModValue("Paint - Door Stopper", dBasePrice)
			AddPricingHistory("Paint - Door Stopper", dBasePrice, -1, -1, CType(-1, SubUnitTypes), -1, "=", 35480, dblPrice, False)
		End If

		' This block is complementary on iPConf to the one above, so only one of them writes
		' "Paint - Door Stopper".
		blnResult = Not winInfo.iPConf = 0 AndAlso _
			 winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
		blnResult = blnResult AndAlso _
			 winInfo.QV22_Frame_PVCMultipurposemouldingAnswer <> "No Door Stopper"
		blnResult = blnResult AndAlso _
			 winInfo.QV42_ColorFinish_PaintAnswer = "Yes (Exterior and Interior Same)"
		blnResult = blnResult AndAlso _
			 winInfo.QV110_ColorFinish_PaintColorAnswer <> "White #137"
		If Not blnResult Then
			' These three branches repeat the iPConf 0 block test for test, differing only in the
			' iPConf test, so the two blocks pick the same units apart from configuration.
			blnResult = Not winInfo.iPConf = 0 AndAlso _
				 winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
			blnResult = blnResult AndAlso _
				 winInfo.QV22_Frame_PVCMultipurposemouldingAnswer <> "No Door Stopper"
			blnResult = blnResult AndAlso _
				 winInfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted all same color"
			blnResult = blnResult AndAlso _
				 winInfo.QV113_ColorFinish_ExteriorColorAnswer <> "White #137"
		End If
		If Not blnResult Then
			blnResult = Not winInfo.iPConf = 0 AndAlso _
				 winInfo.QV25_Frame_ExteriorFrameMaterialAnswer = "Wood"
			blnResult = blnResult AndAlso _
				 winInfo.QV22_Frame_PVCMultipurposemouldingAnswer <> "No Door Stopper"
			blnResult = blnResult AndAlso _
				 winInfo.QV124_ColorFinish_ExteriorFrameStopperColorAnswer <> "Unanswered"
			blnResult = blnResult AndAlso _
				 winInfo.QV124_ColorFinish_ExteriorFrameStopperColorAnswer <> "White #141"
			blnResult = blnResult AndAlso _
				 winInfo.QV124_ColorFinish_ExteriorFrameStopperColorAnswer <> "White #137"
		End If
		If blnResult Then
			strValueField1 = CType(winInfo.iBasePType, System.String)
			strValueField2 = CType(winInfo.iPConf, System.String)
			' The SL code takes the base type and iPConf together, the same way as the other
			' sidelite lookups.
			strCodeField = "Paint - Door Stopper SL"
			dBasePrice = Me.DataAccess.LookupPricingAttr(strCodeField, "0", strValueField1, strValueField2, m_iPriceBookID)
			dblPrice = dBasePrice
			m_CommonPriceMods.SetPriceModValue("Paint - Door Stopper", dBasePrice)
			AddPricingHistory("Paint - Door Stopper", dBasePrice, -1, -1, CType(-1, SubUnitTypes), -1, "=", 35491, dblPrice, False)
		End If

		blnResult = winInfo.QV11_UnitType_DirectSetSideliteOptionsAnswer <> "Unanswered" AndAlso _
			 IsVisible(winInfo.Q11_UnitType_DirectSetSideliteOptions)
		blnResult = blnResult AndAlso _
			 winInfo.QV11_UnitType_DirectSetSideliteOptionsAnswer = "Steel Sidelite" AndAlso _
			 IsVisible(winInfo.Q11_UnitType_DirectSetSideliteOptions)
		blnResult = blnResult AndAlso _
			 winInfo.QV11_UnitType_DirectSetSideliteOptionsAnswer = "PVC Direct Set" AndAlso _
			 IsVisible(winInfo.Q11_UnitType_DirectSetSideliteOptions)
		blnResult = blnResult AndAlso _
			 winInfo.QV11_UnitType_DirectSetSideliteOptionsAnswer = "Full Lite" AndAlso _
			 IsVisible(winInfo.Q11_UnitType_DirectSetSideliteOptions)
		blnResult = blnResult AndAlso _
			 winInfo.QV44_ColorFinish_ExteriorPaintColorAnswer = "Exterior painted different colors" AndAlso _
			 IsVisible(winInfo.Q44_ColorFinish_ExteriorPaintColor)
		If Not blnResult Then
			blnResult = winInfo.QV11_UnitType_DirectSetSideliteOptionsAnswer = "Steel Sidelite" AndAlso _
				 IsVisible(winInfo.Q11_UnitType_DirectSetSideliteOptions)
			blnResult = blnResult AndAlso _
				 winInfo.QV11_UnitType_DirectSetSideliteOptionsAnswer <> "Unanswered" AndAlso _
				 IsVisible(winInfo.Q11_UnitType_DirectSetSideliteOptions)
			blnResult = blnResult AndAlso _
				 winInfo.QV11_UnitType_DirectSetSideliteOptionsAnswer = "PVC Direct Set" AndAlso _
				 IsVisible(winInfo.Q11_UnitType_DirectSetSideliteOptions)
			blnResult = blnResult AndAlso _
				 winInfo.QV11_UnitType_DirectSetSideliteOptionsAnswer = "Full Lite" AndAlso _
				 IsVisible(winInfo.Q11_UnitType_DirectSetSideliteOptions)
			blnResult = blnResult AndAlso _
				 winInfo.QV46_ColorFinish_InteriorPaintColorAnswer = "Interior painted different colors" AndAlso _
				 IsVisible(winInfo.Q46_ColorFinish_InteriorPaintColor)
		End If
		' A fixed 40 goes into the shared container with unit index -1. Nothing later in this
		' method scales or replaces it.
		If blnResult Then
			Dim tmpPrice As Single = 0
			tmpPrice += 40
			dblPrice = tmpPrice
			m_CommonPriceMods.SetPriceModValue("Paint - Kick Panel", tmpPrice)
			AddPricingHistory( _
				"Paint - Kick Panel", _
				tmpPrice, _
				-1, _
				-1, CType(-1, SubUnitTypes), -1, "=", 61443, dblPrice, False)
		End If

	End Sub

End Class
