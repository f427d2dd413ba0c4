' Sets a window's "Base Price" price modifier from its frame answers. Dispatcher methods split
' windows into a lower and an upper frame-height band and call one band-specific method. The
' cut-off is 81.188 for windows without an all-PVC sill and 81.5 for windows with one. Each band
' method picks one of two fixed amounts from the base jamb depth answer, stores it in the
' PriceModContainer and records it through AddPricingHistory. The IsAllPVCSill custom condition is
' computed lazily and cached on the WindowInfo_PB9 object through the CFNotSet_IsAllPVCSill flag,
' so the dispatchers share one evaluation per window object. A separate dispatcher routes on the
' operating panel answer.
Option Strict Off
Option Explicit On
Imports System.Math
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.Interface
Imports WeltaRia.BaseClasses

Partial Public Class GeneratedScript_Pricing
	Inherits NonCS_Pricing

	''' <summary>
	''' Sets the base price to 6659 for a 5 3/8 or 5 1/2 inch jamb depth answer and to 6757 for a 6
	''' 5/8 or 7 1/4 inch answer. The two conditions test disjoint answers, so at most one branch
	''' runs. An answer matching none of the four strings leaves both the container and the history
	''' untouched.
	''' </summary>
	<JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB9_R82704(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		Dim dSetPrice As Single
		Dim dPrice As Single
		' The comparison is an exact string match that includes the trailing inch mark, which the
		' doubled quote inside each literal supplies. An answer such as 5 3/8 without the mark, or
		' with different spacing, matches neither branch.
		If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
			' The running total is reset before the fixed amount is added, so the value written
			' never carries over from an earlier branch. Under Option Strict Off the Double
			' literal narrows to Single, and whole numbers of this size are exact in Single.
			dSetPrice = 0.0#

			dSetPrice = dSetPrice + 6659


			dPrice = dSetPrice
			winPMC.SetPriceModValue("Base Price", dSetPrice)
			' The history call receives the same amount twice, as the set value and as the
			' resulting price, together with the "=" operator string and a number that differs
			' between this branch and the deeper-jamb branch.
			AddPricingHistory("Base Price", dSetPrice, iUnit, -1.0#, CType(-1, SubUnitTypes), -1.0#, "=", 78474, dPrice, False)
		End If


		' This is tested independently rather than as ElseIf. The answer pairs are disjoint, so
		' the outcome is the same either way, and a depth answer outside both pairs writes
		' nothing.
		If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
			dSetPrice = 0.0#

			dSetPrice = dSetPrice + 6757


			dPrice = dSetPrice
			winPMC.SetPriceModValue("Base Price", dSetPrice)
			AddPricingHistory("Base Price", dSetPrice, iUnit, -1.0#, CType(-1, SubUnitTypes), -1.0#, "=", 78476, dPrice, False)
		End If

	End Sub

	''' <summary>
	''' Chooses exactly one band when the frame height field is visible, and neither band when it is
	''' hidden. The lower band R82705 takes heights up to 81.188 without an all-PVC sill, or up to
	''' 81.5 with one; otherwise the upper band R82706 runs. For example, height 81.3 with a PVC
	''' sill fails the first test (81.3 &gt; 81.188) but passes the second (81.3 &lt;= 81.5), so
	''' R82705 runs. The upper checks then fail, because the sill is PVC and 81.3 is not above 81.5.
	''' The same height without a PVC sill prices through R82706.
	''' </summary>
	<JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB9_R77480(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		Dim bApply As Boolean
		' AndAlso short-circuits, so IsVisible is consulted only when the height is in range, and
		' the sill condition below is evaluated only when both pass. A hidden height field
		' therefore never triggers CustomCondition.
		bApply = ((winProps.DV3_FrameHeightValue <= 81.188!) AndAlso IsVisible(winProps.D3_FrameHeightFree))
		If (bApply) Then
			' CustomCondition runs only while CFNotSet_IsAllPVCSill is True, and then the flag is
			' cleared. Every later sill check on this window, here or in the other dispatchers,
			' reads the stored CF_IsAllPVCSill. The value is stored before the flag is cleared, so
			' if CustomCondition throws, the flag stays True and the next check evaluates again.
			If (winProps.CFNotSet_IsAllPVCSill) Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			' A height at or below 81.188 qualifies directly only for a non-PVC sill; a PVC sill
			' falls through to the 81.5 test below.
			bApply = Not winProps.CF_IsAllPVCSill
		End If

		' This is reached only when the first test failed. For a non-PVC sill the height test can
		' pass here but is then rejected by the sill value, so non-PVC windows between 81.188 and
		' 81.5 stay out of the lower band.
		If (Not bApply) Then
			bApply = ((winProps.DV3_FrameHeightValue <= 81.5!) AndAlso IsVisible(winProps.D3_FrameHeightFree))
			If (bApply) Then
				If (winProps.CFNotSet_IsAllPVCSill) Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bApply = winProps.CF_IsAllPVCSill
			End If
		End If

		If (bApply) Then
			GeneratePriceMods_PB9_R82705(wsProps, winProps, gaProps, winPMC, iUnit)

		End If


		' The upper band mirrors the lower one using strict greater-than, so the thresholds are
		' complementary. A non-PVC window above 81.188 or a PVC window above 81.5 lands here, and
		' no visible height lands in both bands.
		bApply = ((winProps.DV3_FrameHeightValue > 81.188!) AndAlso IsVisible(winProps.D3_FrameHeightFree))
		If (bApply) Then
			If (winProps.CFNotSet_IsAllPVCSill) Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bApply = Not winProps.CF_IsAllPVCSill
		End If

		' Non-PVC windows were already decided above. Because bApply takes the sill value itself,
		' this retry only lets PVC-sill windows above 81.5 through.
		If (Not bApply) Then
			bApply = ((winProps.DV3_FrameHeightValue > 81.5!) AndAlso IsVisible(winProps.D3_FrameHeightFree))
			If (bApply) Then
				If (winProps.CFNotSet_IsAllPVCSill) Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bApply = winProps.CF_IsAllPVCSill
			End If
		End If

		If (bApply) Then
			Call GeneratePriceMods_PB9_R82706(wsProps, winProps, gaProps, winPMC, iUnit)

		End If


	End Sub
	''' <summary>
	''' Lower-band prices for R77480: 4633 for the 5 3/8 or 5 1/2 inch jamb depth answer and 4731
	''' for 6 5/8 or 7 1/4. It follows the same two-branch pattern as R82704 and makes no change
	''' when the answer matches neither pair.
	''' </summary>
	<JitInPKCachingAttribute()> _
  Private Sub GeneratePriceMods_PB9_R82705(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

    Dim dSetPrice As Single
    Dim dPrice As Single
    If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
      dSetPrice = 0.0#

      dSetPrice = dSetPrice + 4633


      dPrice = dSetPrice
      winPMC.SetPriceModValue("Base Price", dSetPrice)
      AddPricingHistory("Base Price", dSetPrice, iUnit, -1.0#, CType(-1, SubUnitTypes), -1.0#, "=", 78477, dPrice, False)
    End If


    If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
      dSetPrice = 0.0#

      dSetPrice = dSetPrice + 4731


      dPrice = dSetPrice
      winPMC.SetPriceModValue("Base Price", dSetPrice)
      AddPricingHistory("Base Price", dSetPrice, iUnit, -1.0#, CType(-1, SubUnitTypes), -1.0#, "=", 78479, dPrice, False)
    End If

  End Sub
  ''' <summary>
  ''' Upper-band prices for R77480: 8107 or 8205, with the deeper jamb adding 98. A PVC-sill window
  ''' of height 81.6 with a 7 1/4 inch jamb reaches this method, because 81.6 &gt; 81.5, and gets a
  ''' base price of 8205.
  ''' </summary>
  <JitInPKCachingAttribute()> _
  Private Sub GeneratePriceMods_PB9_R82706(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

    Dim dSetPrice As Single
    Dim dPrice As Single
    If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
      dSetPrice = 0.0#

      dSetPrice = dSetPrice + 8107


      dPrice = dSetPrice
      winPMC.SetPriceModValue("Base Price", dSetPrice)
      AddPricingHistory("Base Price", dSetPrice, iUnit, -1.0#, CType(-1, SubUnitTypes), -1.0#, "=", 78478, dPrice, False)
    End If


    If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
      dSetPrice = 0.0#

      dSetPrice = dSetPrice + 8205


      dPrice = dSetPrice
      winPMC.SetPriceModValue("Base Price", dSetPrice)
      AddPricingHistory("Base Price", dSetPrice, iUnit, -1.0#, CType(-1, SubUnitTypes), -1.0#, "=", 78480, dPrice, False)
    End If

  End Sub
	''' <summary>
	''' Applies the same band split as R77480 and reads and fills the same cached sill condition,
	''' but routes to R82707 for the lower band and R82708 for the upper band. If another dispatcher
	''' already evaluated the sill condition on this window, it is not evaluated again here.
	''' </summary>
	<JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB9_R77481(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		Dim bApply As Boolean
		bApply = ((winProps.DV3_FrameHeightValue <= 81.188!) AndAlso IsVisible(winProps.D3_FrameHeightFree))
		If (bApply) Then
			If (winProps.CFNotSet_IsAllPVCSill) Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bApply = Not winProps.CF_IsAllPVCSill
		End If

		If (Not bApply) Then
			bApply = ((winProps.DV3_FrameHeightValue <= 81.5!) AndAlso IsVisible(winProps.D3_FrameHeightFree))
			If (bApply) Then
				If (winProps.CFNotSet_IsAllPVCSill) Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bApply = winProps.CF_IsAllPVCSill
			End If
		End If

		If (bApply) Then
			GeneratePriceMods_PB9_R82707(wsProps, winProps, gaProps, winPMC, iUnit)

		End If


		' The lower test uses <= and this test is strict. A non-PVC window of height exactly
		' 81.188 therefore prices only through R82707.
		bApply = ((winProps.DV3_FrameHeightValue > 81.188!) AndAlso IsVisible(winProps.D3_FrameHeightFree))
		If (bApply) Then
			If (winProps.CFNotSet_IsAllPVCSill) Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bApply = Not winProps.CF_IsAllPVCSill
		End If

		If (Not bApply) Then
			bApply = ((winProps.DV3_FrameHeightValue > 81.5!) AndAlso IsVisible(winProps.D3_FrameHeightFree))
			If (bApply) Then
				If (winProps.CFNotSet_IsAllPVCSill) Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bApply = winProps.CF_IsAllPVCSill
			End If
		End If

		If (bApply) Then
			Call GeneratePriceMods_PB9_R82708(wsProps, winProps, gaProps, winPMC, iUnit)

		End If


	End Sub
	''' <summary>
	''' Lower-band prices for R77481: 5101 for the shallower pair of jamb depth answers and 5199 for
	''' the deeper pair.
	''' </summary>
	<JitInPKCachingAttribute()> _
  Private Sub GeneratePriceMods_PB9_R82707(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

    Dim dSetPrice As Single
    Dim dPrice As Single
    If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
      dSetPrice = 0.0#

      dSetPrice = dSetPrice + 5101


      dPrice = dSetPrice
      winPMC.SetPriceModValue("Base Price", dSetPrice)
      AddPricingHistory("Base Price", dSetPrice, iUnit, -1.0#, CType(-1, SubUnitTypes), -1.0#, "=", 78481, dPrice, False)
    End If


    If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
      dSetPrice = 0.0#

      dSetPrice = dSetPrice + 5199


      dPrice = dSetPrice
      winPMC.SetPriceModValue("Base Price", dSetPrice)
      AddPricingHistory("Base Price", dSetPrice, iUnit, -1.0#, CType(-1, SubUnitTypes), -1.0#, "=", 78483, dPrice, False)
    End If

  End Sub
  ''' <summary>
  ''' Upper-band prices for R77481: 8928 or 9036. The deeper jamb adds 108 here, while the other
  ''' band methods use 98, 135 or 147, so each amount pair has to be edited on its own.
  ''' </summary>
  <JitInPKCachingAttribute()> _
  Private Sub GeneratePriceMods_PB9_R82708(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

    Dim dSetPrice As Single
    Dim dPrice As Single
    If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
      dSetPrice = 0.0#

      dSetPrice = dSetPrice + 8928


      dPrice = dSetPrice
      winPMC.SetPriceModValue("Base Price", dSetPrice)
      AddPricingHistory("Base Price", dSetPrice, iUnit, -1.0#, CType(-1, SubUnitTypes), -1.0#, "=", 78482, dPrice, False)
    End If


    If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
      dSetPrice = 0.0#

      dSetPrice = dSetPrice + 9036


      dPrice = dSetPrice
      winPMC.SetPriceModValue("Base Price", dSetPrice)
      AddPricingHistory("Base Price", dSetPrice, iUnit, -1.0#, CType(-1, SubUnitTypes), -1.0#, "=", 78484, dPrice, False)
    End If

  End Sub
	''' <summary>
	''' Uses the same band split again, with R80376 for the lower band and R80377 for the upper
	''' band. A non-PVC window of height 80 with a 5 1/2 inch jamb passes the first lower test, so
	''' R80376 writes 10780.
	''' </summary>
	<JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB9_R80373(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		Dim bApply As Boolean
		bApply = ((winProps.DV3_FrameHeightValue <= 81.188!) AndAlso IsVisible(winProps.D3_FrameHeightFree))
		If (bApply) Then
			If (winProps.CFNotSet_IsAllPVCSill) Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bApply = Not winProps.CF_IsAllPVCSill
		End If

		If (Not bApply) Then
			bApply = ((winProps.DV3_FrameHeightValue <= 81.5!) AndAlso IsVisible(winProps.D3_FrameHeightFree))
			If (bApply) Then
				If (winProps.CFNotSet_IsAllPVCSill) Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bApply = winProps.CF_IsAllPVCSill
			End If
		End If

		If (bApply) Then
			GeneratePriceMods_PB9_R80376(wsProps, winProps, gaProps, winPMC, iUnit)

		End If


		' When the height field is hidden, both band tests in this dispatcher evaluate False and
		' it writes no base price.
		bApply = ((winProps.DV3_FrameHeightValue > 81.188!) AndAlso IsVisible(winProps.D3_FrameHeightFree))
		If (bApply) Then
			If (winProps.CFNotSet_IsAllPVCSill) Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bApply = Not winProps.CF_IsAllPVCSill
		End If

		If (Not bApply) Then
			bApply = ((winProps.DV3_FrameHeightValue > 81.5!) AndAlso IsVisible(winProps.D3_FrameHeightFree))
			If (bApply) Then
				If (winProps.CFNotSet_IsAllPVCSill) Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bApply = winProps.CF_IsAllPVCSill
			End If
		End If

		If (bApply) Then
			Call GeneratePriceMods_PB9_R80377(wsProps, winProps, gaProps, winPMC, iUnit)

		End If


	End Sub
	''' <summary>
	''' Lower-band prices for R80373: 10780 or 10915, a step of 135 for the deeper jamb answers.
	''' </summary>
	<JitInPKCachingAttribute()> _
  Private Sub GeneratePriceMods_PB9_R80376(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

    Dim dSetPrice As Single
    Dim dPrice As Single
    If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
      dSetPrice = 0.0#

      dSetPrice = dSetPrice + 10780


      dPrice = dSetPrice
      winPMC.SetPriceModValue("Base Price", dSetPrice)
      AddPricingHistory("Base Price", dSetPrice, iUnit, -1.0#, CType(-1, SubUnitTypes), -1.0#, "=", 80372, dPrice, False)
    End If


    If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
      dSetPrice = 0.0#

      dSetPrice = dSetPrice + 10915


      dPrice = dSetPrice
      winPMC.SetPriceModValue("Base Price", dSetPrice)
      AddPricingHistory("Base Price", dSetPrice, iUnit, -1.0#, CType(-1, SubUnitTypes), -1.0#, "=", 80371, dPrice, False)
    End If

  End Sub
  ''' <summary>
  ''' Upper-band prices for R80373: 12250 or 12385, keeping the same step of 135 as the lower band.
  ''' </summary>
  <JitInPKCachingAttribute()> _
  Private Sub GeneratePriceMods_PB9_R80377(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

    Dim dSetPrice As Single
    Dim dPrice As Single
    If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
      dSetPrice = 0.0#

      dSetPrice = dSetPrice + 12250


      dPrice = dSetPrice
      winPMC.SetPriceModValue("Base Price", dSetPrice)
      AddPricingHistory("Base Price", dSetPrice, iUnit, -1.0#, CType(-1, SubUnitTypes), -1.0#, "=", 80375, dPrice, False)
    End If


    If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
      dSetPrice = 0.0#

      dSetPrice = dSetPrice + 12385


      dPrice = dSetPrice
      winPMC.SetPriceModValue("Base Price", dSetPrice)
      AddPricingHistory("Base Price", dSetPrice, iUnit, -1.0#, CType(-1, SubUnitTypes), -1.0#, "=", 80374, dPrice, False)
    End If

  End Sub
	''' <summary>
	''' Uses the same height and sill split as R77480. R80394 prices the lower band and R80395 the
	''' upper band.
	''' </summary>
	<JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB9_R80390(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		Dim bApply As Boolean
		' The first sill check to run on this window evaluates CustomCondition with the given
		' container and this class's m_iPriceBookID. Later checks reuse that cached result,
		' whatever container they were given.
		bApply = ((winProps.DV3_FrameHeightValue <= 81.188!) AndAlso IsVisible(winProps.D3_FrameHeightFree))
		If (bApply) Then
			If (winProps.CFNotSet_IsAllPVCSill) Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bApply = Not winProps.CF_IsAllPVCSill
		End If

		If (Not bApply) Then
			bApply = ((winProps.DV3_FrameHeightValue <= 81.5!) AndAlso IsVisible(winProps.D3_FrameHeightFree))
			If (bApply) Then
				If (winProps.CFNotSet_IsAllPVCSill) Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bApply = winProps.CF_IsAllPVCSill
			End If
		End If

		' R80394 prices the lower band. R80395 prices the upper band below.
		If (bApply) Then
			GeneratePriceMods_PB9_R80394(wsProps, winProps, gaProps, winPMC, iUnit)

		End If


		' A PVC-sill window of height exactly 81.5 stays in the lower band, because this retry
		' requires a height strictly above 81.5.
		bApply = ((winProps.DV3_FrameHeightValue > 81.188!) AndAlso IsVisible(winProps.D3_FrameHeightFree))
		If (bApply) Then
			If (winProps.CFNotSet_IsAllPVCSill) Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bApply = Not winProps.CF_IsAllPVCSill
		End If

		If (Not bApply) Then
			bApply = ((winProps.DV3_FrameHeightValue > 81.5!) AndAlso IsVisible(winProps.D3_FrameHeightFree))
			If (bApply) Then
				If (winProps.CFNotSet_IsAllPVCSill) Then
					winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
					winProps.CFNotSet_IsAllPVCSill = False
				End If
				bApply = winProps.CF_IsAllPVCSill
			End If
		End If

		If (bApply) Then
			Call GeneratePriceMods_PB9_R80395(wsProps, winProps, gaProps, winPMC, iUnit)

		End If


	End Sub
	''' <summary>
	''' Lower-band prices for R80390: 12128 or 12275, with the deeper jamb answers adding 147.
	''' </summary>
	<JitInPKCachingAttribute()> _
  Private Sub GeneratePriceMods_PB9_R80394(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

    Dim dSetPrice As Single
    Dim dPrice As Single
    If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
      dSetPrice = 0.0#

      dSetPrice = dSetPrice + 12128


      dPrice = dSetPrice
      winPMC.SetPriceModValue("Base Price", dSetPrice)
      AddPricingHistory("Base Price", dSetPrice, iUnit, -1.0#, CType(-1, SubUnitTypes), -1.0#, "=", 80393, dPrice, False)
    End If


    If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
      dSetPrice = 0.0#

      dSetPrice = dSetPrice + 12275


      dPrice = dSetPrice
      winPMC.SetPriceModValue("Base Price", dSetPrice)
      AddPricingHistory("Base Price", dSetPrice, iUnit, -1.0#, CType(-1, SubUnitTypes), -1.0#, "=", 80392, dPrice, False)
    End If

  End Sub
  ''' <summary>
  ''' Upper-band prices for R80390: 13769 or 13904. Like each band method here, it writes the Base
  ''' Price entry and one history row only when the jamb depth answer is one of the four listed.
  ''' </summary>
  <JitInPKCachingAttribute()> _
  Private Sub GeneratePriceMods_PB9_R80395(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

    Dim dSetPrice As Single
    Dim dPrice As Single
    If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") Then
      dSetPrice = 0.0#

      dSetPrice = dSetPrice + 13769


      dPrice = dSetPrice
      winPMC.SetPriceModValue("Base Price", dSetPrice)
      AddPricingHistory("Base Price", dSetPrice, iUnit, -1.0#, CType(-1, SubUnitTypes), -1.0#, "=", 80389, dPrice, False)
    End If


    If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
      dSetPrice = 0.0#

      dSetPrice = dSetPrice + 13904


      dPrice = dSetPrice
      winPMC.SetPriceModValue("Base Price", dSetPrice)
      AddPricingHistory("Base Price", dSetPrice, iUnit, -1.0#, CType(-1, SubUnitTypes), -1.0#, "=", 80388, dPrice, False)
    End If

  End Sub
	''' <summary>
	''' Routes on the exterior-view operating panel answer: the three side-operating answers call
	''' R77483 and the two center-panel answers call R77484. The five strings are distinct, so at
	''' most one of the two calls runs, and any other answer or a hidden question calls neither.
	''' </summary>
	<JitInPKCachingAttribute()> _
	Private Sub GeneratePriceMods_PB9_R77238(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

		' Visibility is tested inside each alternative. Since every alternative reads the same
		' question, the effect is one visibility test applied to an exact three-way string match,
		' parenthesised exterior-view text included.
		If ((winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels") AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) _
			OrElse ((winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)") AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) _
			OrElse ((winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)") AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) Then
			GeneratePriceMods_PB9_R77483(wsProps, winProps, gaProps, winPMC, iUnit)

		End If


		If ((winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) _
			OrElse ((winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) Then
			GeneratePriceMods_PB9_R77484(wsProps, winProps, gaProps, winPMC, iUnit)

		End If


	End Sub
End Class
