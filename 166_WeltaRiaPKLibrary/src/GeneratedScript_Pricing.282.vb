' Sets a window's "Base Price" price modifier from its frame height, frame width, jamb depth
' answer and operating panel answer. Each method is a node in a decision tree: R77306 picks a
' branch by operating panel, R77602 picks a width band, R77606/R77607/R77608 pick a height side,
' and the leaf methods pick an amount by jamb depth. Every leaf writes the amount to winPMC
' through SetPriceModValue and then logs it with AddPricingHistory, tagged with a constant that
' differs per branch. R77599, R77600 and R77601 test height and depth together in one method
' instead of nesting. All methods share winProps, winPMC and iUnit unchanged down the chain.
Option Strict Off
Option Explicit On

Imports ZALDETIA.ProcessKitInterface
Imports ZALDETIA.ExpressionTreeEngine
Imports System.Runtime.InteropServices.Marshal



Partial Public Class GeneratedScript_Pricing
	Inherits NonCS_Pricing
	
       ''' <summary>
       ''' Picks one of four base prices from the frame height side and the jamb depth. The height
       ''' sides (&lt;= or &gt; 81.1875) and the two depth pairs ("5 3/8"/"5 1/2" versus "6 5/8"/"7
       ''' 1/4") do not overlap, so at most one branch runs. If the height field is not visible, or
       ''' the depth answer is none of the four strings, winPMC is left untouched.
       ''' </summary>
       <JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77599(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		
           ' AndAlso binds tighter than OrElse, so this reads (low height AND visible AND "5 3/8")
           ' OR (low height AND visible AND "5 1/2"). A height of exactly 81.1875 counts as low.
           ' That value is 81 + 3/16, so it is exact in Single and the <= / > split has no
           ' rounding gap. The doubled quote inside each literal stands for one inch mark, and the
           ' match is an exact string comparison.
           If winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
               ' Both locals are Single despite the name defDblPrice. Option Strict Off lets the
               ' Double literal 0.0 and the integer amount convert implicitly.
               Dim defPrice As Single
               Dim defDblPrice As Single
               defDblPrice = 0.0
               ' Starts from zero and adds a fixed amount, so the result is just that amount: here
               ' 1970.
               defDblPrice += 1970
               defPrice = defDblPrice
               ' The value is stored first and then recorded in the history. The same number is
               ' passed twice, as defDblPrice and as defPrice, together with the unit number
               ' widened to Single.
               winPMC.SetPriceModValue("Base Price", defDblPrice)
               AddPricingHistory("Base Price", defDblPrice, CSng(iUnit), -1.0!, -1, -1.0!, "=", 78195, defPrice, False)
           End If
           ' Same depth pair as the first branch, but for heights strictly above 81.1875, where
           ' the amount rises to 3815.
           If winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
               Dim defPrice As Single
               Dim defDblPrice As Single
               defDblPrice = 0.0
               defDblPrice += 3815
               defPrice = defDblPrice
               winPMC.SetPriceModValue("Base Price", defDblPrice)
               AddPricingHistory("Base Price", defDblPrice, CSng(iUnit), -1.0!, -1, -1.0!, "=", 78196, defPrice, False)
           End If
           ' Low-height case for the deeper jambs ("6 5/8" or "7 1/4"): 2058.
           If winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
               Dim defPrice As Single
               Dim defDblPrice As Single
               defDblPrice = 0.0
               defDblPrice += 2058
               defPrice = defDblPrice
               winPMC.SetPriceModValue("Base Price", defDblPrice)
               AddPricingHistory("Base Price", defDblPrice, CSng(iUnit), -1.0!, -1, -1.0!, "=", 78197, defPrice, False)
           End If
           ' High-height case for the deeper jambs: 3913. For example, height 90 with "7 1/4" and
           ' a visible height field lands here.
           If winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
               Dim defPrice As Single
               Dim defDblPrice As Single
               defDblPrice = 0.0
               defDblPrice += 3913
               defPrice = defDblPrice
               winPMC.SetPriceModValue("Base Price", defDblPrice)
               AddPricingHistory("Base Price", defDblPrice, CSng(iUnit), -1.0!, -1, -1.0!, "=", 78198, defPrice, False)
           End If
		
	End Sub
	
       ''' <summary>
       ''' Same four-way height/depth table as R77599 with different amounts. The branches are
       ''' listed in a different order, but they are still mutually exclusive, so the order does not
       ''' change the result.
       ''' </summary>
       <JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77600(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		
           ' Low height with the shallow pair gives 2533. The deep pair gives 2631 in the next
           ' branch.
           If winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
               Dim defPrice As Single
               Dim defDblPrice As Single
               defDblPrice = 0.0
               defDblPrice += 2533
               defPrice = defDblPrice
               winPMC.SetPriceModValue("Base Price", defDblPrice)
               AddPricingHistory("Base Price", defDblPrice, CSng(iUnit), -1.0!, -1, -1.0!, "=", 78785, defPrice, False)
           End If
           If winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
               Dim defPrice As Single
               Dim defDblPrice As Single
               defDblPrice = 0.0
               defDblPrice += 2631
               defPrice = defDblPrice
               winPMC.SetPriceModValue("Base Price", defDblPrice)
               AddPricingHistory("Base Price", defDblPrice, CSng(iUnit), -1.0!, -1, -1.0!, "=", 78786, defPrice, False)
           End If
           ' High height with the shallow pair gives 4550. The deep pair gives 4648 in the next
           ' branch.
           If winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
               Dim defPrice As Single
               Dim defDblPrice As Single
               defDblPrice = 0.0
               defDblPrice += 4550
               defPrice = defDblPrice
               winPMC.SetPriceModValue("Base Price", defDblPrice)
               AddPricingHistory("Base Price", defDblPrice, CSng(iUnit), -1.0!, -1, -1.0!, "=", 78787, defPrice, False)
           End If
           If winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
               Dim defPrice As Single
               Dim defDblPrice As Single
               defDblPrice = 0.0
               defDblPrice += 4648
               defPrice = defDblPrice
               winPMC.SetPriceModValue("Base Price", defDblPrice)
               AddPricingHistory("Base Price", defDblPrice, CSng(iUnit), -1.0!, -1, -1.0!, "=", 78788, defPrice, False)
           End If
		
	End Sub
	
       ''' <summary>
       ''' Prices only two of the four height/depth combinations: low height with the shallow pair,
       ''' and high height with the deep pair. For any other combination this method leaves winPMC
       ''' untouched. Each branch that fires makes two set-and-record passes.
       ''' </summary>
       <JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77601(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		
           ' Low height and "5 3/8" or "5 1/2": 3361 is set and recorded, then set and recorded
           ' again under a second history tag.
           If winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
               Dim defPrice As Single
               Dim defDblPrice As Single
               defDblPrice = 0.0
               defDblPrice += 3361
               defPrice = defDblPrice
               winPMC.SetPriceModValue("Base Price", defDblPrice)
               AddPricingHistory("Base Price", defDblPrice, CSng(iUnit), -1.0!, -1, -1.0!, "=", 79064, defPrice, False)

               ' Reuses the locals declared above. Both are reset to zero before the add, so
               ' nothing from the first pass carries over.
               defDblPrice = 0.0
               defDblPrice += 3361
               defPrice = defDblPrice
               winPMC.SetPriceModValue("Base Price", defDblPrice)
               AddPricingHistory("Base Price", defDblPrice, CSng(iUnit), -1.0!, -1, -1.0!, "=", 79065, defPrice, False)
           End If
           ' High height with "6 5/8" or "7 1/4". Two passes are made here too, but with different
           ' amounts.
           If winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) AndAlso winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
               Dim defPrice As Single
               Dim defDblPrice As Single
               defDblPrice = 0.0
               defDblPrice += 6150
               defPrice = defDblPrice
               winPMC.SetPriceModValue("Base Price", defDblPrice)
               AddPricingHistory("Base Price", defDblPrice, CSng(iUnit), -1.0!, -1, -1.0!, "=", 79066, defPrice, False)

               ' The first pass set 6150. This pass calls SetPriceModValue again with 6257, so
               ' 6257 is the last value written for "Base Price". Both amounts still appear in the
               ' history under separate tags.
               defDblPrice = 0.0
               defDblPrice += 6257
               defPrice = defDblPrice
               winPMC.SetPriceModValue("Base Price", defDblPrice)
               AddPricingHistory("Base Price", defDblPrice, CSng(iUnit), -1.0!, -1, -1.0!, "=", 79067, defPrice, False)
           End If

	End Sub
	
       ''' <summary>
       ''' Routes by the operating panel answer, which is only honoured when that question is
       ''' visible. Three answers lead to R77602 and two to R77603. One string cannot equal two
       ''' literals, so at most one route is taken.
       ''' </summary>
       <JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77306(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		
           ' Each clause is (answer = literal AND question visible), joined by OrElse. The match
           ' is exact, so a string that differs in case or spacing takes neither route.
           If winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) OrElse winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) OrElse winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) Then
               GeneratePriceMods_PB9_R77602(wsProps, winProps, gaProps, winPMC, iUnit)
           End If
           ' Center-panel answers, in either direction, go to R77603.
           If winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) OrElse winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) Then
               GeneratePriceMods_PB9_R77603(wsProps, winProps, gaProps, winPMC, iUnit)
           End If
		
	End Sub
	
	
       ''' <summary>
       ''' Splits frame width into four bands: (0, 87.6875], (87.6875, 104.1875], (104.1875,
       ''' 123.6875] and (123.6875, 140]. All bounds are multiples of 1/16, so they are exact in
       ''' Single. A width of zero or less, a width over 140, or a hidden width field selects no
       ''' band.
       ''' </summary>
       <JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77602(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		
           ' Lower band. The > 0 test keeps a zero or negative width from being priced here. The
           ' repeated IsVisible test gives the same answer twice.
           If winProps.DV9_FrameWidthValue <= 87.6875! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 0.0! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
               GeneratePriceMods_PB9_R77606(wsProps, winProps, gaProps, winPMC, iUnit)
           End If
           ' Example: a width of exactly 104.1875 still falls in this band, because the upper
           ' bound is inclusive.
           If winProps.DV9_FrameWidthValue > 87.6875! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 104.1875! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
               GeneratePriceMods_PB9_R77607(wsProps, winProps, gaProps, winPMC, iUnit)
           End If
           ' The third band starts strictly above 104.1875, so it cannot overlap the second.
           If winProps.DV9_FrameWidthValue > 104.1875! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 123.6875! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
               GeneratePriceMods_PB9_R77608(wsProps, winProps, gaProps, winPMC, iUnit)
           End If
           ' The bounds are written in the reverse order here, but the range is the same: above
           ' 123.6875 up to and including 140.
           If winProps.DV9_FrameWidthValue <= 140.0! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 123.6875! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
               GeneratePriceMods_PB9_R77609(wsProps, winProps, gaProps, winPMC, iUnit)
           End If
		
	End Sub
	
       ''' <summary>
       ''' Narrowest width band: sends the window to a height-specific leaf, R77610 for heights
       ''' &lt;= 81.1875 and R77611 for taller ones. A hidden height field calls neither.
       ''' </summary>
       <JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77606(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		
           ' The same 81.1875 threshold is used throughout, so every height maps to exactly one of
           ' the two leaves.
           If winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
               GeneratePriceMods_PB9_R77610(wsProps, winProps, gaProps, winPMC, iUnit)
           End If
           If winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
               GeneratePriceMods_PB9_R77611(wsProps, winProps, gaProps, winPMC, iUnit)
           End If
		
	End Sub
	
       ''' <summary>
       ''' Leaf for narrow width and low height. The amount depends only on which jamb depth pair
       ''' matched, because width, height and visibility were already checked by the callers.
       ''' </summary>
       <JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77610(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		
           ' Unlike the flat methods above, no visibility check is made on the depth answer here.
           ' Only the string value decides.
           If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
               Dim defPrice As Single
               Dim defDblPrice As Single
               defDblPrice = 0.0
               defDblPrice += 3655
               defPrice = defDblPrice
               winPMC.SetPriceModValue("Base Price", defDblPrice)
               AddPricingHistory("Base Price", defDblPrice, CSng(iUnit), -1.0!, -1, -1.0!, "=", 79171, defPrice, False)
           End If
           ' The shallow pair is priced lower at this size: 3557 against 3655 for the deep pair.
           If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
               Dim defPrice As Single
               Dim defDblPrice As Single
               defDblPrice = 0.0
               defDblPrice += 3557
               defPrice = defDblPrice
               winPMC.SetPriceModValue("Base Price", defDblPrice)
               AddPricingHistory("Base Price", defDblPrice, CSng(iUnit), -1.0!, -1, -1.0!, "=", 79172, defPrice, False)
           End If
		
	End Sub
	
       ''' <summary>
       ''' Leaf for narrow width and tall height. It uses the same depth split as R77610, with
       ''' amounts of 6341 (shallow) and 6439 (deep).
       ''' </summary>
       <JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77611(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		
           If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
               Dim defPrice As Single
               Dim defDblPrice As Single
               defDblPrice = 0.0
               defDblPrice += 6341
               defPrice = defDblPrice
               winPMC.SetPriceModValue("Base Price", defDblPrice)
               AddPricingHistory("Base Price", defDblPrice, CSng(iUnit), -1.0!, -1, -1.0!, "=", 79173, defPrice, False)
           End If
           If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
               Dim defPrice As Single
               Dim defDblPrice As Single
               defDblPrice = 0.0
               defDblPrice += 6439
               defPrice = defDblPrice
               winPMC.SetPriceModValue("Base Price", defDblPrice)
               AddPricingHistory("Base Price", defDblPrice, CSng(iUnit), -1.0!, -1, -1.0!, "=", 79174, defPrice, False)
           End If
		
	End Sub
	
       ''' <summary>
       ''' Second width band: the same height split as R77606, leading to R77612 or R77613.
       ''' </summary>
       <JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77607(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		
           If winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
               GeneratePriceMods_PB9_R77612(wsProps, winProps, gaProps, winPMC, iUnit)
           End If
           If winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
               GeneratePriceMods_PB9_R77613(wsProps, winProps, gaProps, winPMC, iUnit)
           End If
		
	End Sub
	
       ''' <summary>
       ''' Worked path: operating panel "Left &amp; Right Operating Panels", width 90, height 80 and
       ''' depth "5 1/2". This goes through R77306, R77602 (90 is in the second band), R77607 (80
       ''' &lt;= 81.1875) and lands here, setting 3827.
       ''' </summary>
       <JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77612(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		
           ' The deep pair costs 3935 at this size.
           If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
               Dim defPrice As Single
               Dim defDblPrice As Single
               defDblPrice = 0.0
               defDblPrice += 3935
               defPrice = defDblPrice
               winPMC.SetPriceModValue("Base Price", defDblPrice)
               AddPricingHistory("Base Price", defDblPrice, CSng(iUnit), -1.0!, -1, -1.0!, "=", 79175, defPrice, False)
           End If
           If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
               Dim defPrice As Single
               Dim defDblPrice As Single
               defDblPrice = 0.0
               defDblPrice += 3827
               defPrice = defDblPrice
               winPMC.SetPriceModValue("Base Price", defDblPrice)
               AddPricingHistory("Base Price", defDblPrice, CSng(iUnit), -1.0!, -1, -1.0!, "=", 79176, defPrice, False)
           End If
		
	End Sub
	
       ''' <summary>
       ''' Leaf for the second width band with tall height: 6853 for the shallow pair, 6960 for the
       ''' deep pair. Any other depth answer sets nothing.
       ''' </summary>
       <JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77613(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		
           If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
               Dim defPrice As Single
               Dim defDblPrice As Single
               defDblPrice = 0.0
               defDblPrice += 6853
               defPrice = defDblPrice
               winPMC.SetPriceModValue("Base Price", defDblPrice)
               AddPricingHistory("Base Price", defDblPrice, CSng(iUnit), -1.0!, -1, -1.0!, "=", 79177, defPrice, False)
           End If
           If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
               Dim defPrice As Single
               Dim defDblPrice As Single
               defDblPrice = 0.0
               defDblPrice += 6960
               defPrice = defDblPrice
               winPMC.SetPriceModValue("Base Price", defDblPrice)
               AddPricingHistory("Base Price", defDblPrice, CSng(iUnit), -1.0!, -1, -1.0!, "=", 79178, defPrice, False)
           End If
		
	End Sub
	
       ''' <summary>
       ''' Third width band: splits on the same height threshold and hands off to R77614 or R77615.
       ''' </summary>
       <JitInPKCaching()> _
	Private Sub GeneratePriceMods_PB9_R77608(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		
           ' A height of exactly 81.1875 goes to R77614. Anything above goes to R77615 through the
           ' next test.
           If winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
               GeneratePriceMods_PB9_R77614(wsProps, winProps, gaProps, winPMC, iUnit)
           End If
           If winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree) Then
               GeneratePriceMods_PB9_R77615(wsProps, winProps, gaProps, winPMC, iUnit)
           End If
		
	End Sub
	
End Class
