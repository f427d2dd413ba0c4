' Computes the "Base Price" price modifier for one window unit through a tree of nested rule
' methods. GeneratePriceMods_PB9_R77803 is the entry point and dispatches on product type. For
' Vinyl windows the chain then narrows by frame-width band, by glazing-method answer and by frame
' height, ending in a method that overwrites "Base Price" with a fixed amount. Control returns to
' the entry point, which adds a flat 113 and may scale the total by a set-only glazing factor, so
' the absolute assignments must happen before those adjustments. Each step reads and writes the
' same PriceModContainer, passed down unchanged, and logs itself through AddPricingHistory; Option
' Strict Off lets Double literals such as 0.6 narrow into Single locals without casts.
Option Strict Off
Option Explicit On

Imports System
Imports WeltaRia


Partial Public Class GeneratedScript_Pricing
	Inherits WeltaRia.PKLibrary.NonCS_Pricing

    ''' <summary>
    ''' Entry rule for a window unit. The three product-type checks are separate Ifs, not ElseIf.
    ''' The first two test winProps.iPType, so at most one of them runs. The UnitVinyl test reads
    ''' wsProps.iWSPType, a different field, so R77807 can also run after R77805 or R77806 on the
    ''' same container. The steps below build on whatever "Base Price" those calls leave behind.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77803(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If (winProps.iPType = ProductTypes.Vinyl) Then
			GeneratePriceMods_PB9_R77805(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If (winProps.iPType = ProductTypes.Super8_Vinyl) Then
			GeneratePriceMods_PB9_R77806(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If (wsProps.iWSPType = ProductTypes.UnitVinyl) Then
			GeneratePriceMods_PB9_R77807(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		' Always runs and adds a flat 113 to the current "Base Price". dOldVal starts at the
		' modifier, so dNewVal keeps the raw 113 while dOldVal becomes the sum. AddPricingHistory
		' receives the "+" operator, the resulting total and that raw amount. Example: a base of
		' 3430 set by R77814 becomes 3543.
		If (True) Then
			Dim dNewVal As Single
			Dim dOldVal As Single = 0
			dOldVal += 113
			dNewVal = dOldVal
			dOldVal += winPMC.GetPriceModValue("Base Price")
			winPMC.SetPriceModValue("Base Price", dOldVal)
			AddPricingHistory("Base Price", dOldVal, iUnit, -1, -1, -1, "+", 78894, dNewVal, False)
		End If
		' AndAlso binds tighter than OrElse in VB, so this reads as (exterior single AND visible)
		' OR (interior single AND visible). The factor is applied after the +113, so the 3543
		' example becomes 3543 × 0.6 = 2125.8. If the glazing question is hidden, no scaling
		' happens.
		If (winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
			Dim dNewVal As Single
			Dim dOldVal As Single = 0
			dOldVal += 0.6
			dNewVal = dOldVal
			' Same accumulate pattern as the +113 step, but with *=. The logged dNewVal is
			' therefore the 0.6 factor, and the stored value is the scaled price.
			dOldVal *= winPMC.GetPriceModValue("Base Price")
			winPMC.SetPriceModValue("Base Price", dOldVal)
			AddPricingHistory("Base Price", dOldVal, iUnit, -1, -1, -1, "x", 78895, dNewVal, False)
		End If
		' Thermo set-only answers get 0.65 instead. The two answer pairs don't overlap, so at most
		' one factor applies. "Thermo Exterior Single Interior" and the two "Exterior & Interior"
		' answers get no factor at all. Example: 3896 + 113 = 4009, and 4009 × 0.65 = 2605.85,
		' subject to Single rounding.
		If (winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
			Dim dNewVal As Single
			Dim dOldVal As Single = 0
			dOldVal += 0.65
			dNewVal = dOldVal
			dOldVal *= winPMC.GetPriceModValue("Base Price")
			winPMC.SetPriceModValue("Base Price", dOldVal)
			AddPricingHistory("Base Price", dOldVal, iUnit, -1, -1, -1, "x", 78896, dNewVal, False)
		End If
	End Sub

    ''' <summary>
    ''' Vinyl path: picks one of four frame-width bands, (0, 58.125], (58.125, 70], (70, 83] and
    ''' (83, 94]. The bands are disjoint, and a width equal to a limit falls in the lower band, so
    ''' exactly 70 goes to R77809. A width of zero or less, a width above 94, or a hidden width
    ''' question matches no band. In that case "Base Price" is never assigned on this path, and
    ''' R77803 adds 113 to whatever the container already held.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77805(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		' IsVisible is repeated in both halves, but the band still only counts when the width
		' question is visible.
		If (winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 58.125 AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
			GeneratePriceMods_PB9_R77808(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If (winProps.DV9_FrameWidthValue > 58.125 AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue <= 70 AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
			GeneratePriceMods_PB9_R77809(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		' This band and the next list the upper bound first; the range is still the half-open (70,
		' 83].
		If (winProps.DV9_FrameWidthValue <= 83 AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue > 70 AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
			GeneratePriceMods_PB9_R77810(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If (winProps.DV9_FrameWidthValue <= 94 AndAlso IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.DV9_FrameWidthValue > 83 AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
			GeneratePriceMods_PB9_R77811(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

    ''' <summary>
    ''' Narrowest band (width up to 58.125): routes on the glazing answer into one of three
    ''' height-priced tables. The last five answers share one table. Each answer string belongs to
    ''' only one group, so at most one call is made. An answer outside these seven strings, or a
    ''' hidden glazing question, leaves "Base Price" unassigned.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77808(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If (winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
			GeneratePriceMods_PB9_R77812(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If (winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
			GeneratePriceMods_PB9_R77813(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		' Same precedence as in R77803: each answer is paired with its own visibility check, and
		' then the pairs are ORed.
		If (winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
			GeneratePriceMods_PB9_R77814(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

    ''' <summary>
    ''' "Single Exterior &amp; Interior" table for the narrowest band. The two height tests are
    ''' complements (&gt;81 and ≤81), so exactly one fires whenever the height question is visible.
    ''' A height of exactly 81 takes the lower price, 3126.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77812(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If (winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			Dim dNewVal As Single
			Dim dOldVal As Single = 0
			dOldVal += 5611
			dNewVal = dOldVal
			' Plain "=" assignment: the current "Base Price" is never read, so any value an
			' earlier step left is discarded. For this reason dNewVal equals the stored value in
			' the history entry.
			winPMC.SetPriceModValue("Base Price", dOldVal)
			AddPricingHistory("Base Price", dOldVal, iUnit, -1, -1, -1, "=", 78897, dNewVal, False)
		End If
		If (winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			Dim dNewVal As Single
			Dim dOldVal As Single = 0
			dOldVal += 3126
			dNewVal = dOldVal
			winPMC.SetPriceModValue("Base Price", dOldVal)
			AddPricingHistory("Base Price", dOldVal, iUnit, -1, -1, -1, "=", 78898, dNewVal, False)
		End If
	End Sub

    ''' <summary>
    ''' "Thermo Exterior &amp; Interior" table for the narrowest band: 6755 above 81 and 3780 at or
    ''' below. It has the same two-branch shape as R77812.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77813(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If (winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			Dim dNewVal As Single
			Dim dOldVal As Single = 0
			dOldVal += 6755
			dNewVal = dOldVal
			winPMC.SetPriceModValue("Base Price", dOldVal)
			AddPricingHistory("Base Price", dOldVal, iUnit, -1, -1, -1, "=", 78899, dNewVal, False)
		End If
		If (winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			Dim dNewVal As Single
			Dim dOldVal As Single = 0
			dOldVal += 3780
			dNewVal = dOldVal
			winPMC.SetPriceModValue("Base Price", dOldVal)
			AddPricingHistory("Base Price", dOldVal, iUnit, -1, -1, -1, "=", 78900, dNewVal, False)
		End If
	End Sub

    ''' <summary>
    ''' Table for the set-only and mixed answers in the narrowest band. The height ≤81 test comes
    ''' first here, but the branches are disjoint, so order doesn't change the result: 3430 or 6142.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77814(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If (winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			Dim dNewVal As Single
			Dim dOldVal As Single = 0
			dOldVal += 3430
			dNewVal = dOldVal
			winPMC.SetPriceModValue("Base Price", dOldVal)
			AddPricingHistory("Base Price", dOldVal, iUnit, -1, -1, -1, "=", 78901, dNewVal, False)
		End If
		If (winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			Dim dNewVal As Single
			Dim dOldVal As Single = 0
			dOldVal += 6142
			dNewVal = dOldVal
			winPMC.SetPriceModValue("Base Price", dOldVal)
			AddPricingHistory("Base Price", dOldVal, iUnit, -1, -1, -1, "=", 78902, dNewVal, False)
		End If
	End Sub

    ''' <summary>
    ''' Middle band (58.125, 70]: same three-way glazing routing as R77808. The five grouped answers
    ''' appear in a different order, but the set is identical, so routing is unchanged.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77809(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If (winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
			GeneratePriceMods_PB9_R77815(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If (winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
			GeneratePriceMods_PB9_R77816(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If (winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
			GeneratePriceMods_PB9_R77817(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

    ''' <summary>
    ''' Middle-band single-glazed table: 5856 above 81, 3266 at or below.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77815(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If (winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			Dim dNewVal As Single
			Dim dOldVal As Single = 0
			dOldVal += 5856
			dNewVal = dOldVal
			winPMC.SetPriceModValue("Base Price", dOldVal)
			AddPricingHistory("Base Price", dOldVal, iUnit, -1, -1, -1, "=", 78907, dNewVal, False)
		End If
		If (winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			Dim dNewVal As Single
			Dim dOldVal As Single = 0
			dOldVal += 3266
			dNewVal = dOldVal
			winPMC.SetPriceModValue("Base Price", dOldVal)
			AddPricingHistory("Base Price", dOldVal, iUnit, -1, -1, -1, "=", 78908, dNewVal, False)
		End If
	End Sub

    ''' <summary>
    ''' Middle-band "Thermo Exterior &amp; Interior" table: 7000 above 81, 3920 at or below.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77816(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If (winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			Dim dNewVal As Single
			Dim dOldVal As Single = 0
			dOldVal += 7000
			dNewVal = dOldVal
			winPMC.SetPriceModValue("Base Price", dOldVal)
			AddPricingHistory("Base Price", dOldVal, iUnit, -1, -1, -1, "=", 78903, dNewVal, False)
		End If
		If (winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			Dim dNewVal As Single
			Dim dOldVal As Single = 0
			dOldVal += 3920
			dNewVal = dOldVal
			winPMC.SetPriceModValue("Base Price", dOldVal)
			AddPricingHistory("Base Price", dOldVal, iUnit, -1, -1, -1, "=", 78904, dNewVal, False)
		End If
	End Sub

    ''' <summary>
    ''' Middle-band table for the set-only and mixed answers: 6387 above 81, 3570 at or below.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77817(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If (winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			Dim dNewVal As Single
			Dim dOldVal As Single = 0
			dOldVal += 6387
			dNewVal = dOldVal
			winPMC.SetPriceModValue("Base Price", dOldVal)
			AddPricingHistory("Base Price", dOldVal, iUnit, -1, -1, -1, "=", 78905, dNewVal, False)
		End If
		If (winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			Dim dNewVal As Single
			Dim dOldVal As Single = 0
			dOldVal += 3570
			dNewVal = dOldVal
			winPMC.SetPriceModValue("Base Price", dOldVal)
			AddPricingHistory("Base Price", dOldVal, iUnit, -1, -1, -1, "=", 78906, dNewVal, False)
		End If
	End Sub

    ''' <summary>
    ''' Band (70, 83]: same three-way glazing routing, handing off to R77818, R77819 or R77820.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77810(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If (winProps.QV4_Glass_GlazingMethodAnswer = "Single Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
			GeneratePriceMods_PB9_R77818(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If (winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior & Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
			GeneratePriceMods_PB9_R77819(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
		If (winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Thermo" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Thermo Exterior Single Interior" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Exterior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) OrElse winProps.QV4_Glass_GlazingMethodAnswer = "Interior Set Only, Single" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
			GeneratePriceMods_PB9_R77820(wsProps, winProps, gaProps, winPMC, iUnit)
		End If
	End Sub

    ''' <summary>
    ''' Single-glazed table for this band: 6387 or 3570. These amounts match R77817's, but they are
    ''' logged with their own history constants.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77818(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If (winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			Dim dNewVal As Single
			Dim dOldVal As Single = 0
			dOldVal += 6387
			dNewVal = dOldVal
			winPMC.SetPriceModValue("Base Price", dOldVal)
			AddPricingHistory("Base Price", dOldVal, iUnit, -1, -1, -1, "=", 78909, dNewVal, False)
		End If
		If (winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			Dim dNewVal As Single
			Dim dOldVal As Single = 0
			dOldVal += 3570
			dNewVal = dOldVal
			winPMC.SetPriceModValue("Base Price", dOldVal)
			AddPricingHistory("Base Price", dOldVal, iUnit, -1, -1, -1, "=", 78910, dNewVal, False)
		End If
	End Sub

    ''' <summary>
    ''' Thermo table for this band: 7651 above 81 and 4292 at or below, the largest amounts in these
    ''' tables.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77819(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If (winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			Dim dNewVal As Single
			Dim dOldVal As Single = 0
			dOldVal += 7651
			dNewVal = dOldVal
			winPMC.SetPriceModValue("Base Price", dOldVal)
			AddPricingHistory("Base Price", dOldVal, iUnit, -1, -1, -1, "=", 78911, dNewVal, False)
		End If
		If (winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			Dim dNewVal As Single
			Dim dOldVal As Single = 0
			dOldVal += 4292
			dNewVal = dOldVal
			winPMC.SetPriceModValue("Base Price", dOldVal)
			AddPricingHistory("Base Price", dOldVal, iUnit, -1, -1, -1, "=", 78912, dNewVal, False)
		End If
	End Sub

    ''' <summary>
    ''' Set-only and mixed table for this band. Worked path: width 75, height 90 and "Interior Set
    ''' Only, Thermo" route here and set 6958. R77803 then adds 113 to give 7071, then multiplies by
    ''' 0.65 to give 4596.15.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77820(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
		If (winProps.DV3_FrameHeightValue > 81 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			Dim dNewVal As Single
			Dim dOldVal As Single = 0
			dOldVal += 6958
			dNewVal = dOldVal
			winPMC.SetPriceModValue("Base Price", dOldVal)
			AddPricingHistory("Base Price", dOldVal, iUnit, -1, -1, -1, "=", 78913, dNewVal, False)
		End If
		If (winProps.DV3_FrameHeightValue <= 81 AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
			Dim dNewVal As Single
			Dim dOldVal As Single = 0
			dOldVal += 3896
			dNewVal = dOldVal
			winPMC.SetPriceModValue("Base Price", dOldVal)
			AddPricingHistory("Base Price", dOldVal, iUnit, -1, -1, -1, "=", 78914, dNewVal, False)
		End If
	End Sub
End Class
