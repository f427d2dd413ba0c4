' Sets the "Base Price" price modifier for one window unit through a tree of private rule methods
' that all take the same five arguments and pass them down unchanged. Dispatch methods read
' answers from winProps and call a child only when the controlling field is visible and its value
' falls in a band. R77399 splits on the operating-panel answer, R77409 on frame width, and R77412
' to R77415 and R77423 on frame height at 81.1875. Leaf methods pick one of two fixed prices by
' jamb depth, write it into winPMC and log it through AddPricingHistory. Because the bands and
' jamb-depth groups never overlap, one call into R77409 or R77423 sets the base price at most
' once, and unmatched input leaves winPMC unchanged.
Option Strict Off
Option Explicit On
Imports WeltaRia.ClassLibrary
Imports WeltaRia.Interface
Imports WeltaRia.DataAccessInterface

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region " PB9 -- R77751 "
    ''' <summary>
    ''' Leaf rule with no caller in this file: prices 6715 for the 5 3/8" or 5 1/2" jamb depths and
    ''' 6813 for 6 5/8" or 7 1/4", a step of 98. Any other jamb-depth answer, including an empty
    ''' one, matches neither block, so nothing is written or logged.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77751(ByVal wsProps As WindowSetInfo_PB9, _
                                 ByVal winProps As WindowInfo_PB9, _
                                 ByVal gaProps As GrilleAppInfo_PB9, _
                                 ByVal winPMC As PriceModContainer, _
                                 ByVal iUnit As Integer)


        ' Single holds these whole-number prices exactly, since they are far below the range where
        ' Single loses integer precision.
        Dim dBasePrice As Single
        Dim dBasePriceBeforeOverride As Single

        ' The two jamb-depth groups share no string, so at most one of the two blocks below runs
        ' on any call.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
           winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            ' Resetting to zero and then adding keeps each block independent of whatever the other
            ' block might have left in the local.
            dBasePrice = 0

            dBasePrice += 6715

            ' No override step runs between here and the call below, so the "before override"
            ' figure passed to the history always equals the price that was set.
            dBasePriceBeforeOverride = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            ' Records the assignment with the "=" operation and the id 79349, which identifies
            ' this branch; the second block uses 79350, so the history shows which jamb-depth
            ' group produced the price.
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 79349, dBasePriceBeforeOverride, False)

        End If

        ' Deeper jambs cost 98 more in this rule: 6813 against 6715.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
           winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            dBasePrice = 0

            dBasePrice += 6813

            dBasePriceBeforeOverride = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 79350, dBasePriceBeforeOverride, False)

        End If

    End Sub
#End Region

#Region " PB9 -- R77423 "
    ''' <summary>
    ''' Height split with no width check: sends the unit to R77752 or R77753 depending on frame
    ''' height, but only while the free frame-height field is visible.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77423(ByVal wsProps As WindowSetInfo_PB9, _
                                 ByVal winProps As WindowInfo_PB9, _
                                 ByVal gaProps As GrilleAppInfo_PB9, _
                                 ByVal winPMC As PriceModContainer, _
                                 ByVal iUnit As Integer)


        ' A height of exactly 81.1875 falls in this lower branch because the test is <=; there is
        ' no lower bound, so zero or negative heights also land here.
        If (winProps.DV3_FrameHeightValue <= 81.1875 AndAlso _
    IsVisible(winProps.D3_FrameHeightFree)) Then
            GeneratePriceMods_PB9_R77752(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' The strict > makes this branch the exact complement of the one above, so for a visible
        ' height exactly one child runs; if the field is hidden, neither runs and no price is set.
        If (winProps.DV3_FrameHeightValue > 81.1875 AndAlso _
    IsVisible(winProps.D3_FrameHeightFree)) Then
            GeneratePriceMods_PB9_R77753(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub
#End Region

#Region " PB9 -- R77752 "
    ''' <summary>
    ''' Leaf for the lower height band under R77423: 4123 for the shallower jambs, 4221 for the
    ''' deeper ones.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77752(ByVal wsProps As WindowSetInfo_PB9, _
                                 ByVal winProps As WindowInfo_PB9, _
                                 ByVal gaProps As GrilleAppInfo_PB9, _
                                 ByVal winPMC As PriceModContainer, _
                                 ByVal iUnit As Integer)


        Dim dBasePrice As Single
        Dim dBasePriceBeforeOverride As Single

        ' Example: height 80, answer "5 1/2"" gives a base price of 4123, logged under id 78843.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
           winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            dBasePrice = 0

            dBasePrice += 4123

            dBasePriceBeforeOverride = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 78843, dBasePriceBeforeOverride, False)

        End If

        ' The deeper jamb adds 98 here: 4221 - 4123.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
           winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            dBasePrice = 0

            dBasePrice += 4221

            dBasePriceBeforeOverride = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 78844, dBasePriceBeforeOverride, False)

        End If

    End Sub
#End Region

#Region " PB9 -- R77753 "
    ''' <summary>
    ''' Leaf for heights above 81.1875 under R77423: 7343 or 7450, a jamb-depth step of 107 instead
    ''' of the 98 used in the lower band.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77753(ByVal wsProps As WindowSetInfo_PB9, _
                                 ByVal winProps As WindowInfo_PB9, _
                                 ByVal gaProps As GrilleAppInfo_PB9, _
                                 ByVal winPMC As PriceModContainer, _
                                 ByVal iUnit As Integer)


        Dim dBasePrice As Single
        Dim dBasePriceBeforeOverride As Single

        ' Example: height 90, answer "5 3/8"" gives 7343, logged under id 78841. Note that the
        ' history ids here come before those of R77752.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
           winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            dBasePrice = 0

            dBasePrice += 7343

            dBasePriceBeforeOverride = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 78841, dBasePriceBeforeOverride, False)

        End If

        ' For 6 5/8" or 7 1/4" the price is 7450, logged under id 78842.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
           winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            dBasePrice = 0

            dBasePrice += 7450

            dBasePriceBeforeOverride = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 78842, dBasePriceBeforeOverride, False)

        End If

    End Sub
#End Region

#Region " PB9 -- R77399 "
    ''' <summary>
    ''' Entry for operating-panel configurations. The answer is compared against fixed option texts,
    ''' so any wording change in the option list stops the match and silently skips pricing.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77399(ByVal wsProps As WindowSetInfo_PB9, _
                                 ByVal winProps As WindowInfo_PB9, _
                                 ByVal gaProps As GrilleAppInfo_PB9, _
                                 ByVal winPMC As PriceModContainer, _
                                 ByVal iUnit As Integer)


        ' Three configurations (right, left, or both operating panels) share the width and height
        ' price table that R77409 starts. Each alternative also needs the panel question to be
        ' visible, so a hidden question with a stale answer is ignored.
        If (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)" AndAlso _
        IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) OrElse _
(winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" AndAlso _
            IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) OrElse _
(winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)" AndAlso _
            IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) Then
            GeneratePriceMods_PB9_R77409(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' The two center-panel variants go to a separate rule. No answer can satisfy both Ifs, so
        ' at most one child runs.
        If (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso _
        IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) OrElse _
(winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso _
            IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) Then
            GeneratePriceMods_PB9_R77410(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub
#End Region

#Region " PB9 -- R77409 "
    ''' <summary>
    ''' Chooses one of four frame-width bands, each closed at its upper edge: (0, 85.9375],
    ''' (85.9375, 102.4375], (102.4375, 121.9375] and (121.9375, 138.25]. Widths of zero or less,
    ''' above 138.25, or with the width field hidden match no band and set no price.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77409(ByVal wsProps As WindowSetInfo_PB9, _
                                 ByVal winProps As WindowInfo_PB9, _
                                 ByVal gaProps As GrilleAppInfo_PB9, _
                                 ByVal winPMC As PriceModContainer, _
                                 ByVal iUnit As Integer)


        ' Only this first band has an explicit lower bound of greater than 0. A width of exactly
        ' 85.9375 is priced here, not in the next band.
        If (winProps.DV9_FrameWidthValue <= 85.9375 AndAlso IsVisible(winProps.D9_FrameWidthFree)) _
        AndAlso (winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
            GeneratePriceMods_PB9_R77412(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        'Error:Collection Not In Sequential Order or Has Missing Sets
        If (winProps.DV9_FrameWidthValue > 85.9375 AndAlso IsVisible(winProps.D9_FrameWidthFree)) _
        AndAlso (winProps.DV9_FrameWidthValue <= 102.4375 AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
            ' Example: width 90 is above 85.9375 and at most 102.4375, so it goes to R77413.
            GeneratePriceMods_PB9_R77413(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        'Error:Collection Not In Sequential Order or Has Missing Sets
        If (winProps.DV9_FrameWidthValue > 102.4375 AndAlso IsVisible(winProps.D9_FrameWidthFree)) _
        AndAlso (winProps.DV9_FrameWidthValue <= 121.9375 AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
            ' A width of exactly 102.4375 was already taken by the band above, so this band starts
            ' just past it.
            GeneratePriceMods_PB9_R77414(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        'Error:Collection Not In Sequential Order or Has Missing Sets
        If (winProps.DV9_FrameWidthValue > 121.9375 AndAlso IsVisible(winProps.D9_FrameWidthFree)) _
        AndAlso (winProps.DV9_FrameWidthValue <= 138.25 AndAlso IsVisible(winProps.D9_FrameWidthFree)) Then
            ' 138.25 is the widest width priced. Anything beyond it leaves "Base Price" unchanged
            ' in winPMC.
            GeneratePriceMods_PB9_R77415(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
#End Region

#Region " PB9 -- R77412 "
    ''' <summary>
    ''' Height split for the narrowest width band. It uses the same 81.1875 threshold and inclusive
    ''' lower branch as every other height split in this tree.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77412(ByVal wsProps As WindowSetInfo_PB9, _
                                 ByVal winProps As WindowInfo_PB9, _
                                 ByVal gaProps As GrilleAppInfo_PB9, _
                                 ByVal winPMC As PriceModContainer, _
                                 ByVal iUnit As Integer)


        ' Heights up to and including 81.1875 go to the cheaper table.
        If (winProps.DV3_FrameHeightValue <= 81.1875 AndAlso _
    IsVisible(winProps.D3_FrameHeightFree)) Then
            GeneratePriceMods_PB9_R77728(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Taller frames go to R77729. Across all four width bands, the taller table costs between
        ' roughly 1.7 and 1.8 times the shorter one.
        If (winProps.DV3_FrameHeightValue > 81.1875 AndAlso _
    IsVisible(winProps.D3_FrameHeightFree)) Then
            GeneratePriceMods_PB9_R77729(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub
#End Region

#Region " PB9 -- R77728 "
    ''' <summary>
    ''' Narrow and short: 4961 for the shallower jambs, 5059 for the deeper ones, a step of 98.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77728(ByVal wsProps As WindowSetInfo_PB9, _
                                 ByVal winProps As WindowInfo_PB9, _
                                 ByVal gaProps As GrilleAppInfo_PB9, _
                                 ByVal winPMC As PriceModContainer, _
                                 ByVal iUnit As Integer)


        Dim dBasePrice As Single
        Dim dBasePriceBeforeOverride As Single

        ' Example: width 80, height 78, answer "5 3/8"" gives 4961, logged under id 79331.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
           winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            dBasePrice = 0

            dBasePrice += 4961

            dBasePriceBeforeOverride = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 79331, dBasePriceBeforeOverride, False)

        End If

        ' Deeper jambs give 5059, logged under id 79332.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
           winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            dBasePrice = 0

            dBasePrice += 5059

            dBasePriceBeforeOverride = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 79332, dBasePriceBeforeOverride, False)

        End If

    End Sub
#End Region

#Region " PB9 -- R77729 "
    ''' <summary>
    ''' Narrow and tall: 8492 or 8590. The step stays at 98, as in R77728.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77729(ByVal wsProps As WindowSetInfo_PB9, _
                                 ByVal winProps As WindowInfo_PB9, _
                                 ByVal gaProps As GrilleAppInfo_PB9, _
                                 ByVal winPMC As PriceModContainer, _
                                 ByVal iUnit As Integer)


        Dim dBasePrice As Single
        Dim dBasePriceBeforeOverride As Single

        ' With the shallower jambs, 8492 is logged under id 79333.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
           winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            dBasePrice = 0

            dBasePrice += 8492

            dBasePriceBeforeOverride = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 79333, dBasePriceBeforeOverride, False)

        End If

        ' With the deeper jambs, 8590 is logged under id 79334.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
           winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            dBasePrice = 0

            dBasePrice += 8590

            dBasePriceBeforeOverride = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 79334, dBasePriceBeforeOverride, False)

        End If

    End Sub
#End Region

#Region " PB9 -- R77413 "
    ''' <summary>
    ''' Height split for widths in (85.9375, 102.4375]. It follows the same pattern as R77412 but
    ''' leads to the 77730/77731 leaves.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77413(ByVal wsProps As WindowSetInfo_PB9, _
                                 ByVal winProps As WindowInfo_PB9, _
                                 ByVal gaProps As GrilleAppInfo_PB9, _
                                 ByVal winPMC As PriceModContainer, _
                                 ByVal iUnit As Integer)


        ' Example: width 90 and height 80 reach R77730, because 80 <= 81.1875.
        If (winProps.DV3_FrameHeightValue <= 81.1875 AndAlso _
    IsVisible(winProps.D3_FrameHeightFree)) Then
            GeneratePriceMods_PB9_R77730(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If (winProps.DV3_FrameHeightValue > 81.1875 AndAlso _
    IsVisible(winProps.D3_FrameHeightFree)) Then
            GeneratePriceMods_PB9_R77731(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub
#End Region

#Region " PB9 -- R77730 "
    ''' <summary>
    ''' Second width band, short: 5341 or 5449. The jamb-depth step here is 108.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77730(ByVal wsProps As WindowSetInfo_PB9, _
                                 ByVal winProps As WindowInfo_PB9, _
                                 ByVal gaProps As GrilleAppInfo_PB9, _
                                 ByVal winPMC As PriceModContainer, _
                                 ByVal iUnit As Integer)


        Dim dBasePrice As Single
        Dim dBasePriceBeforeOverride As Single

        ' For the example width 90, height 80 and "5 1/2"", the price is 5341, logged under id
        ' 79335.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
           winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            dBasePrice = 0

            dBasePrice += 5341

            dBasePriceBeforeOverride = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 79335, dBasePriceBeforeOverride, False)

        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
           winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            dBasePrice = 0

            dBasePrice += 5449

            dBasePriceBeforeOverride = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 79336, dBasePriceBeforeOverride, False)

        End If

    End Sub
#End Region

#Region " PB9 -- R77731 "
    ''' <summary>
    ''' Second width band, tall: 9518 or 9626, again a step of 108.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77731(ByVal wsProps As WindowSetInfo_PB9, _
                                 ByVal winProps As WindowInfo_PB9, _
                                 ByVal gaProps As GrilleAppInfo_PB9, _
                                 ByVal winPMC As PriceModContainer, _
                                 ByVal iUnit As Integer)


        Dim dBasePrice As Single
        Dim dBasePriceBeforeOverride As Single

        ' The shallower jambs give 9518, logged under id 79337. The deeper branch below gives 9626
        ' under id 79338.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
           winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            dBasePrice = 0

            dBasePrice += 9518

            dBasePriceBeforeOverride = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 79337, dBasePriceBeforeOverride, False)

        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
           winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            dBasePrice = 0

            dBasePrice += 9626

            dBasePriceBeforeOverride = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 79338, dBasePriceBeforeOverride, False)

        End If

    End Sub
#End Region

#Region " PB9 -- R77414 "
    ''' <summary>
    ''' Height split for widths in (102.4375, 121.9375], leading to the 77732/77733 leaves.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77414(ByVal wsProps As WindowSetInfo_PB9, _
                                 ByVal winProps As WindowInfo_PB9, _
                                 ByVal gaProps As GrilleAppInfo_PB9, _
                                 ByVal winPMC As PriceModContainer, _
                                 ByVal iUnit As Integer)


        ' Lower heights, including exactly 81.1875, use the 6199/6306 table.
        If (winProps.DV3_FrameHeightValue <= 81.1875 AndAlso _
    IsVisible(winProps.D3_FrameHeightFree)) Then
            GeneratePriceMods_PB9_R77732(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If (winProps.DV3_FrameHeightValue > 81.1875 AndAlso _
    IsVisible(winProps.D3_FrameHeightFree)) Then
            GeneratePriceMods_PB9_R77733(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub
#End Region

#Region " PB9 -- R77732 "
    ''' <summary>
    ''' Third width band, short: 6199 or 6306. This is the only leaf in the width tree with a step
    ''' of 107.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77732(ByVal wsProps As WindowSetInfo_PB9, _
                                 ByVal winProps As WindowInfo_PB9, _
                                 ByVal gaProps As GrilleAppInfo_PB9, _
                                 ByVal winPMC As PriceModContainer, _
                                 ByVal iUnit As Integer)


        Dim dBasePrice As Single
        Dim dBasePriceBeforeOverride As Single

        ' Example: width 110, height 70, answer "5 3/8"" gives 6199, logged under id 79339.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
           winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            dBasePrice = 0

            dBasePrice += 6199

            dBasePriceBeforeOverride = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 79339, dBasePriceBeforeOverride, False)

        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
           winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            dBasePrice = 0

            dBasePrice += 6306

            dBasePriceBeforeOverride = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 79340, dBasePriceBeforeOverride, False)

        End If

    End Sub
#End Region

#Region " PB9 -- R77733 "
    ''' <summary>
    ''' Third width band, tall: 11027 or 11135, a step of 108. These are the first prices in the
    ''' tree above 10000.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77733(ByVal wsProps As WindowSetInfo_PB9, _
                                 ByVal winProps As WindowInfo_PB9, _
                                 ByVal gaProps As GrilleAppInfo_PB9, _
                                 ByVal winPMC As PriceModContainer, _
                                 ByVal iUnit As Integer)


        Dim dBasePrice As Single
        Dim dBasePriceBeforeOverride As Single

        ' The shallower jambs give 11027 under id 79341. The deeper ones give 11135 under id
        ' 79342.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
           winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            dBasePrice = 0

            dBasePrice += 11027

            dBasePriceBeforeOverride = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 79341, dBasePriceBeforeOverride, False)

        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
           winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            dBasePrice = 0

            dBasePrice += 11135

            dBasePriceBeforeOverride = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 79342, dBasePriceBeforeOverride, False)

        End If

    End Sub
#End Region

#Region " PB9 -- R77415 "
    ''' <summary>
    ''' Height split for the widest band, (121.9375, 138.25], leading to the 77734/77735 leaves.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77415(ByVal wsProps As WindowSetInfo_PB9, _
                                 ByVal winProps As WindowInfo_PB9, _
                                 ByVal gaProps As GrilleAppInfo_PB9, _
                                 ByVal winPMC As PriceModContainer, _
                                 ByVal iUnit As Integer)


        ' Example: width 130 and height 81.1875 take this branch, because the comparison is
        ' inclusive.
        If (winProps.DV3_FrameHeightValue <= 81.1875 AndAlso _
    IsVisible(winProps.D3_FrameHeightFree)) Then
            GeneratePriceMods_PB9_R77734(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If (winProps.DV3_FrameHeightValue > 81.1875 AndAlso _
    IsVisible(winProps.D3_FrameHeightFree)) Then
            GeneratePriceMods_PB9_R77735(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub
#End Region

#Region " PB9 -- R77734 "
    ''' <summary>
    ''' Widest band, short: 6892 or 7019. The jamb-depth step grows to 127 in this band.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77734(ByVal wsProps As WindowSetInfo_PB9, _
                                 ByVal winProps As WindowInfo_PB9, _
                                 ByVal gaProps As GrilleAppInfo_PB9, _
                                 ByVal winPMC As PriceModContainer, _
                                 ByVal iUnit As Integer)


        Dim dBasePrice As Single
        Dim dBasePriceBeforeOverride As Single

        ' With the shallower jambs, 6892 is logged under id 79343.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
           winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            dBasePrice = 0

            dBasePrice += 6892

            dBasePriceBeforeOverride = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 79343, dBasePriceBeforeOverride, False)

        End If

        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
           winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            dBasePrice = 0

            dBasePrice += 7019

            dBasePriceBeforeOverride = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 79344, dBasePriceBeforeOverride, False)

        End If

    End Sub
#End Region

#Region " PB9 -- R77735 "
    ''' <summary>
    ''' Widest band, tall: 12177 or 12304. These are the highest base prices set anywhere in this
    ''' tree, again with a step of 127.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77735(ByVal wsProps As WindowSetInfo_PB9, _
                                 ByVal winProps As WindowInfo_PB9, _
                                 ByVal gaProps As GrilleAppInfo_PB9, _
                                 ByVal winPMC As PriceModContainer, _
                                 ByVal iUnit As Integer)


        Dim dBasePrice As Single
        Dim dBasePriceBeforeOverride As Single

        ' Example: width 135, height 90, answer "5 1/2"" gives 12177, logged under id 79345.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
           winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then

            dBasePrice = 0

            dBasePrice += 12177

            dBasePriceBeforeOverride = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 79345, dBasePriceBeforeOverride, False)

        End If

        ' The deeper jambs give 12304 under id 79346, which completes the sequence of ids from
        ' 79331 to 79346 used by the width tree.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
           winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then

            dBasePrice = 0

            dBasePrice += 12304

            dBasePriceBeforeOverride = dBasePrice
            winPMC.SetPriceModValue("Base Price", dBasePrice)
            AddPricingHistory("Base Price", dBasePrice, iUnit, -1, -1, -1, "=", 79346, dBasePriceBeforeOverride, False)

        End If

    End Sub
#End Region

End Class
