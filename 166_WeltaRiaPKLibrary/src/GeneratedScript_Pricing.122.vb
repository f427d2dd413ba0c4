' Computes a window's base price for price book PB7 by walking a fixed decision tree over its
' answers and writing the chosen amount into the window's price-mod container. The width method
' sorts the frame width into bands. Each band method then splits on frame height combined with
' whether the sill is all-PVC. Each leaf method picks one of two amounts from the base jamb depth
' answer, sets "Base Price" and records the step with AddPricingHistory. The all-PVC sill result
' is stored on winProps behind a not-set flag, so once the flag is cleared every later branch
' reuses it instead of calling CustomCondition again.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing
#Region "PriceBook ""PB7"""
    ''' <summary>
    ''' Sets the base price from the jamb depth answer alone: 14404 for the two shallower depths and
    ''' 14578 for the two deeper ones, a 174 step. Any other answer matches neither block and leaves
    ''' Base Price as it was.
    ''' </summary>
    <JitInPKCachingAttribute()> _
      Private Sub GeneratePriceMods_PB7_R82763(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
	Dim PriceBefore, OptionPrice As Single 
	' The depth strings are compared exactly, including the trailing inch mark, so the two If
	' blocks can never both fire for one answer.
	If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
		OptionPrice = 0
		' Starting from zero makes the amount just this constant, and Single holds whole numbers
		' of this size exactly. PriceBefore is taken after the add, so the history entry gets the
		' same figure for price and before-price.
		OptionPrice += 14404
		PriceBefore = OptionPrice
		winPMC.SetPriceModValue("Base Price", OptionPrice)
		' Each block logs its own id, so the history shows which depth group priced the window.
		AddPricingHistory("Base Price", OptionPrice, iUnit, -1, -1, -1, "=", 74934, PriceBefore, False)
	End If
	If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
		OptionPrice = 0
		OptionPrice += 14578
		PriceBefore = OptionPrice
		winPMC.SetPriceModValue("Base Price", OptionPrice)
		AddPricingHistory("Base Price", OptionPrice, iUnit, -1, -1, -1, "=", 74935, PriceBefore, False)
	End If
End Sub

''' <summary>
''' Chooses between two leaf tables by frame height, with a cutoff that moves with the sill: 81.1875
''' for sills that are not all-PVC and 81.5 for all-PVC sills. Example: at height 81.25 an all-PVC
''' sill goes to R82762 and any other sill to R82764; at 81.0 both go to R82762. If the height field
''' is not visible, neither leaf runs.
''' </summary>
<JitInPKCachingAttribute()> _
  Private Sub GeneratePriceMods_PB7_R64478(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
	Dim bCondition As Boolean
	' The sill condition is only looked up once a height test passes, so a hidden height never
	' triggers CustomCondition.
	bCondition = (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
	If bCondition Then
		' CustomCondition is called only while the not-set flag is true. Clearing it afterwards
		' makes later checks here, and in any other method given the same winProps, reuse
		' CF_IsAllPVCSill.
		If winProps.CFNotSet_IsAllPVCSill Then
			winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
			winProps.CFNotSet_IsAllPVCSill = False
		End If
		' At or below 81.1875 the lower table is taken at once only for sills that are not
		' all-PVC; all-PVC sills fall through to the looser test below.
		bCondition = Not winProps.CF_IsAllPVCSill
	End If
	If Not bCondition Then
		' All-PVC sills stay in the lower table up to 81.5. A sill that is not all-PVC, at a
		' height between 81.1875 and 81.5, ends false here and is picked up by the upper-table
		' test.
		bCondition = (winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = winProps.CF_IsAllPVCSill
		End If
	End If
	If bCondition Then
		Call GeneratePriceMods_PB7_R82762(wsProps, winProps, gaProps, winPMC, iUnit)
	End If
	' Mirror image of the first test: above 81.1875 a sill that is not all-PVC goes to the upper
	' table at once, while an all-PVC sill must exceed 81.5. Together with the first test, exactly
	' one leaf is chosen for any visible height.
	bCondition = (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
	If bCondition Then
		If winProps.CFNotSet_IsAllPVCSill Then
			winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
			winProps.CFNotSet_IsAllPVCSill = False
		End If
		bCondition = Not winProps.CF_IsAllPVCSill
	End If
	If Not bCondition Then
		' An all-PVC sill between 81.1875 and 81.5 fails this test, which matches its earlier
		' choice of the lower table.
		bCondition = (winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = winProps.CF_IsAllPVCSill
		End If
	End If
	If bCondition Then
		Call GeneratePriceMods_PB7_R82764(wsProps, winProps, gaProps, winPMC, iUnit)
	End If
End Sub

''' <summary>
''' Lower-height leaf of R64478: 9932 for "5 3/8" or "5 1/2" answers and 10106 for "6 5/8" or "7
''' 1/4", a 174 step.
''' </summary>
<JitInPKCachingAttribute()> _
  Private Sub GeneratePriceMods_PB7_R82762(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
	Dim PriceBefore, OptionPrice As Single 
	If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
		OptionPrice = 0
		OptionPrice += 9932
		PriceBefore = OptionPrice
		winPMC.SetPriceModValue("Base Price", OptionPrice)
		AddPricingHistory("Base Price", OptionPrice, iUnit, -1, -1, -1, "=", 64476, PriceBefore, False)
	End If
	If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
		OptionPrice = 0
		OptionPrice += 10106
		PriceBefore = OptionPrice
		winPMC.SetPriceModValue("Base Price", OptionPrice)
		AddPricingHistory("Base Price", OptionPrice, iUnit, -1, -1, -1, "=", 64477, PriceBefore, False)
	End If
End Sub

''' <summary>
''' Upper-height leaf of R64478: 11635 or 11809, again 174 apart. At either depth the taller frame
''' costs 1703 more than in R82762.
''' </summary>
<JitInPKCachingAttribute()> _
  Private Sub GeneratePriceMods_PB7_R82764(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
	Dim PriceBefore, OptionPrice As Single 
	If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
		OptionPrice = 0
		OptionPrice += 11635
		PriceBefore = OptionPrice
		winPMC.SetPriceModValue("Base Price", OptionPrice)
		AddPricingHistory("Base Price", OptionPrice, iUnit, -1, -1, -1, "=", 74936, PriceBefore, False)
	End If
	If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
		OptionPrice = 0
		OptionPrice += 11809
		PriceBefore = OptionPrice
		winPMC.SetPriceModValue("Base Price", OptionPrice)
		AddPricingHistory("Base Price", OptionPrice, iUnit, -1, -1, -1, "=", 74937, PriceBefore, False)
	End If
End Sub

''' <summary>
''' Sorts a visible frame width into one of four bands with upper bounds 90.125, 106.625, 126.125
''' and 142.5. Each band excludes its lower bound and includes its upper one. Example: width 106.625
''' goes to R64466, while 106.626 goes to R64468. A width at or below zero, above 142.5, or hidden
''' matches no band and leaves Base Price as it was.
''' </summary>
<JitInPKCachingAttribute()> _
  Private Sub GeneratePriceMods_PB7_R64614(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
' Visibility is tested in both halves of the condition, but both read the same field, so the
' result equals checking it once.
If (winProps.DV5_FrameWidthValue > 0 AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso (winProps.DV5_FrameWidthValue <= 90.125 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
	Call GeneratePriceMods_PB7_R64459(wsProps, winProps, gaProps, winPMC, iUnit)
End If
If (winProps.DV5_FrameWidthValue > 90.125 AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso (winProps.DV5_FrameWidthValue <= 106.625 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
	Call GeneratePriceMods_PB7_R64466(wsProps, winProps, gaProps, winPMC, iUnit)
End If
' This band lists its bounds upper-first, but it still covers widths above 106.625 up to 126.125.
If (winProps.DV5_FrameWidthValue <= 126.125 AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso (winProps.DV5_FrameWidthValue > 106.625 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
	Call GeneratePriceMods_PB7_R64468(wsProps, winProps, gaProps, winPMC, iUnit)
End If
' Widest band; no width above 142.5 is priced by this method.
If (winProps.DV5_FrameWidthValue > 126.125 AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso (winProps.DV5_FrameWidthValue <= 142.5 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
	Call GeneratePriceMods_PB7_R64474(wsProps, winProps, gaProps, winPMC, iUnit)
End If
End Sub

''' <summary>
''' Applies the same height and sill split as R64478 to widths up to 90.125, choosing R79716 for the
''' lower height range and R79718 for the upper one.
''' </summary>
<JitInPKCachingAttribute()> _
  Private Sub GeneratePriceMods_PB7_R64459(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
	Dim bCondition As Boolean
	bCondition = (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
	If bCondition Then
		If winProps.CFNotSet_IsAllPVCSill Then
			winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
			winProps.CFNotSet_IsAllPVCSill = False
		End If
		bCondition = Not winProps.CF_IsAllPVCSill
	End If
	If Not bCondition Then
		bCondition = (winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = winProps.CF_IsAllPVCSill
		End If
	End If
	' The two leaf calls run lower first, but their conditions exclude each other for a visible
	' height, so the order does not change the final Base Price.
	If bCondition Then
		Call GeneratePriceMods_PB7_R79716(wsProps, winProps, gaProps, winPMC, iUnit)
	End If
	bCondition = (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
	If bCondition Then
		If winProps.CFNotSet_IsAllPVCSill Then
			winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
			winProps.CFNotSet_IsAllPVCSill = False
		End If
		bCondition = Not winProps.CF_IsAllPVCSill
	End If
	If Not bCondition Then
		bCondition = (winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = winProps.CF_IsAllPVCSill
		End If
	End If
	If bCondition Then
		Call GeneratePriceMods_PB7_R79718(wsProps, winProps, gaProps, winPMC, iUnit)
	End If
End Sub

''' <summary>
''' Lower-height leaf for the narrowest band: 7718 or 7852, a 134 step between the depth groups.
''' </summary>
<JitInPKCachingAttribute()> _
  Private Sub GeneratePriceMods_PB7_R79716(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
	Dim PriceBefore, OptionPrice As Single 
	If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
		OptionPrice = 0
		OptionPrice += 7718
		PriceBefore = OptionPrice
		winPMC.SetPriceModValue("Base Price", OptionPrice)
		AddPricingHistory("Base Price", OptionPrice, iUnit, -1, -1, -1, "=", 64458, PriceBefore, False)
	End If
	If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
		OptionPrice = 0
		OptionPrice += 7852
		PriceBefore = OptionPrice
		winPMC.SetPriceModValue("Base Price", OptionPrice)
		AddPricingHistory("Base Price", OptionPrice, iUnit, -1, -1, -1, "=", 64460, PriceBefore, False)
	End If
End Sub

''' <summary>
''' Upper-height leaf for the narrowest band: 11589 or 11736, 147 apart. Unlike the plain leaves,
''' each depth match also requires the jamb depth question to be visible, so a hidden question
''' leaves Base Price unset even when the answer string matches.
''' </summary>
<JitInPKCachingAttribute()> _
  Private Sub GeneratePriceMods_PB7_R79718(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
	Dim PriceBefore, OptionPrice As Single 
	' AndAlso binds tighter than OrElse in Visual Basic, so this reads as ("5 3/8" and visible) or
	' ("5 1/2" and visible).
	If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" AndAlso IsVisible(winProps.Q39_Frame_BaseJambDepth) OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" AndAlso IsVisible(winProps.Q39_Frame_BaseJambDepth) Then
		OptionPrice = 0
		OptionPrice += 11589
		PriceBefore = OptionPrice
		winPMC.SetPriceModValue("Base Price", OptionPrice)
		AddPricingHistory("Base Price", OptionPrice, iUnit, -1, -1, -1, "=", 79717, PriceBefore, False)
	End If
	' Same grouping as above, for the two deeper answers.
	If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" AndAlso IsVisible(winProps.Q39_Frame_BaseJambDepth) OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" AndAlso IsVisible(winProps.Q39_Frame_BaseJambDepth) Then
		OptionPrice = 0
		OptionPrice += 11736
		PriceBefore = OptionPrice
		winPMC.SetPriceModValue("Base Price", OptionPrice)
		AddPricingHistory("Base Price", OptionPrice, iUnit, -1, -1, -1, "=", 79719, PriceBefore, False)
	End If
End Sub

''' <summary>
''' Height and sill split for widths above 90.125 up to 106.625, routing to R79720 for the lower
''' height range or R79722 for the upper one.
''' </summary>
<JitInPKCachingAttribute()> _
  Private Sub GeneratePriceMods_PB7_R64466(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
	Dim bCondition As Boolean
	bCondition = (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
	If bCondition Then
		If winProps.CFNotSet_IsAllPVCSill Then
			winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
			winProps.CFNotSet_IsAllPVCSill = False
		End If
		bCondition = Not winProps.CF_IsAllPVCSill
	End If
	If Not bCondition Then
		bCondition = (winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = winProps.CF_IsAllPVCSill
		End If
	End If
	If bCondition Then
		Call GeneratePriceMods_PB7_R79720(wsProps, winProps, gaProps, winPMC, iUnit)
	End If
	bCondition = (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
	If bCondition Then
		' The sill lookup happens here only if neither earlier test needed it. At height 90, for
		' example, both tests above fail on height, so this is the first call to CustomCondition.
		If winProps.CFNotSet_IsAllPVCSill Then
			winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
			winProps.CFNotSet_IsAllPVCSill = False
		End If
		bCondition = Not winProps.CF_IsAllPVCSill
	End If
	If Not bCondition Then
		bCondition = (winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = winProps.CF_IsAllPVCSill
		End If
	End If
	' For a hidden height both tests stay false, and this band sets no Base Price.
	If bCondition Then
		Call GeneratePriceMods_PB7_R79722(wsProps, winProps, gaProps, winPMC, iUnit)
	End If
End Sub

''' <summary>
''' Lower-height leaf for the 90.125–106.625 band: 8269 or 8416, a 147 step.
''' </summary>
<JitInPKCachingAttribute()> _
  Private Sub GeneratePriceMods_PB7_R79720(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
	Dim PriceBefore, OptionPrice As Single 
	If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
		OptionPrice = 0
		OptionPrice += 8269
		PriceBefore = OptionPrice
		winPMC.SetPriceModValue("Base Price", OptionPrice)
		AddPricingHistory("Base Price", OptionPrice, iUnit, -1, -1, -1, "=", 64464, PriceBefore, False)
	End If
	If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
		OptionPrice = 0
		OptionPrice += 8416
		PriceBefore = OptionPrice
		winPMC.SetPriceModValue("Base Price", OptionPrice)
		AddPricingHistory("Base Price", OptionPrice, iUnit, -1, -1, -1, "=", 64465, PriceBefore, False)
	End If
End Sub

''' <summary>
''' Upper-height leaf for the 90.125–106.625 band: 9678 or 9825. Like R79718, it also requires the
''' jamb depth question to be visible before either amount is applied.
''' </summary>
<JitInPKCachingAttribute()> _
  Private Sub GeneratePriceMods_PB7_R79722(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
	Dim PriceBefore, OptionPrice As Single 
	' Visibility is repeated inside each OrElse operand, so a visible question with an unlisted
	' answer and a hidden question with a listed answer both skip this block.
	If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" AndAlso IsVisible(winProps.Q39_Frame_BaseJambDepth) OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" AndAlso IsVisible(winProps.Q39_Frame_BaseJambDepth) Then
		OptionPrice = 0
		OptionPrice += 9678
		PriceBefore = OptionPrice
		winPMC.SetPriceModValue("Base Price", OptionPrice)
		AddPricingHistory("Base Price", OptionPrice, iUnit, -1, -1, -1, "=", 79721, PriceBefore, False)
	End If
	If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" AndAlso IsVisible(winProps.Q39_Frame_BaseJambDepth) OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" AndAlso IsVisible(winProps.Q39_Frame_BaseJambDepth) Then
		OptionPrice = 0
		OptionPrice += 9825
		PriceBefore = OptionPrice
		winPMC.SetPriceModValue("Base Price", OptionPrice)
		AddPricingHistory("Base Price", OptionPrice, iUnit, -1, -1, -1, "=", 79723, PriceBefore, False)
	End If
End Sub

''' <summary>
''' Height and sill split for widths above 106.625 up to 126.125, routing to R79724 for the lower
''' height range or R79726 for the upper one.
''' </summary>
<JitInPKCachingAttribute()> _
  Private Sub GeneratePriceMods_PB7_R64468(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
	Dim bCondition As Boolean
	bCondition = (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
	If bCondition Then
		If winProps.CFNotSet_IsAllPVCSill Then
			winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
			winProps.CFNotSet_IsAllPVCSill = False
		End If
		bCondition = Not winProps.CF_IsAllPVCSill
	End If
	If Not bCondition Then
		bCondition = (winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = winProps.CF_IsAllPVCSill
		End If
	End If
	' Reaching this call means a visible height at or below 81.1875 with a sill that is not
	' all-PVC, or at or below 81.5 with an all-PVC sill.
	If bCondition Then
		Call GeneratePriceMods_PB7_R79724(wsProps, winProps, gaProps, winPMC, iUnit)
	End If
	bCondition = (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
	If bCondition Then
		If winProps.CFNotSet_IsAllPVCSill Then
			winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
			winProps.CFNotSet_IsAllPVCSill = False
		End If
		bCondition = Not winProps.CF_IsAllPVCSill
	End If
	If Not bCondition Then
		bCondition = (winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
		If bCondition Then
			If winProps.CFNotSet_IsAllPVCSill Then
				winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
				winProps.CFNotSet_IsAllPVCSill = False
			End If
			bCondition = winProps.CF_IsAllPVCSill
		End If
	End If
	' Reaching this call means a visible height above 81.1875 with a sill that is not all-PVC, or
	' above 81.5 with an all-PVC sill.
	If bCondition Then
		Call GeneratePriceMods_PB7_R79726(wsProps, winProps, gaProps, winPMC, iUnit)
	End If
End Sub

''' <summary>
''' Lower-height leaf for the 106.625–126.125 band: 9212 or 9359, 147 apart. It matches on the
''' answer string alone and does not check the question's visibility.
''' </summary>
<JitInPKCachingAttribute()> _
  Private Sub GeneratePriceMods_PB7_R79724(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
	Dim PriceBefore, OptionPrice As Single 
	If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
		OptionPrice = 0
		OptionPrice += 9212
		PriceBefore = OptionPrice
		winPMC.SetPriceModValue("Base Price", OptionPrice)
		AddPricingHistory("Base Price", OptionPrice, iUnit, -1, -1, -1, "=", 64469, PriceBefore, False)
	End If
	If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
		OptionPrice = 0
		OptionPrice += 9359
		PriceBefore = OptionPrice
		winPMC.SetPriceModValue("Base Price", OptionPrice)
		AddPricingHistory("Base Price", OptionPrice, iUnit, -1, -1, -1, "=", 64471, PriceBefore, False)
	End If
End Sub

#End Region


End Class
