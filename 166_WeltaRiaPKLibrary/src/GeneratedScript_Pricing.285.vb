' Picks a fixed base price for a window unit by walking a decision tree over its configuration
' answers, and writes that figure into the unit's price-mod container. In R77310, the
' operating-panel answer selects R77644 or R77645. Those two split on frame-width bands, the
' R77646 to R77649 layer splits on frame height, and the leaf methods split on base jamb depth.
' Each leaf that matches stores one constant under "Base Price" and logs a pricing-history entry
' with the same value. Where no branch matches at some level, nothing is written and the container
' keeps whatever base price it already held.
Imports System
Imports WeltaRia.RenderLibrary
Imports WeltaRia.DataLayer
Imports WeltaRia.UnitLibrary
Imports WeltaRia.Interface

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing
    ''' <summary>
    ''' Jamb-depth leaf that R77310's tree does not reach. The two shallower depths share 4123 and
    ''' the two deeper depths share 4221. Any other answer writes nothing.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77642(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
            ' The doubled quotes put an inch mark at the end of each literal, and the whole answer
            ' string is compared. An answer stored as "5 1/2" without the mark therefore matches
            ' neither block.
            If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
                Dim prevPrice As Single
                Dim tempPrice As Single
                ' tempPrice starts from zero and takes only the constant, so no earlier base price
                ' feeds the result. prevPrice is copied after the addition, so AddPricingHistory
                ' receives the new price in both of its price arguments.
                tempPrice = 0
                tempPrice += 4123
                prevPrice = tempPrice
                ' The container and the history entry are both keyed by the literal "Base Price".
                ' Renaming the key in one call and not the other would make the log disagree with
                ' the stored modifier.
                winPMC.SetPriceModValue("Base Price", tempPrice)
                AddPricingHistory("Base Price", tempPrice, CSng(iUnit), -1, CType(-1, SubUnitTypes), -1, "=", 78799, prevPrice, False)
            End If
            ' This is a separate If rather than ElseIf. An answer can equal only one of the four
            ' strings, though, so at most one block runs per call.
            If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
                Dim prevPrice As Single
                Dim tempPrice As Single
                tempPrice = 0
                tempPrice += 4221
                prevPrice = tempPrice
                winPMC.SetPriceModValue("Base Price", tempPrice)
                AddPricingHistory("Base Price", tempPrice, CSng(iUnit), -1, CType(-1, SubUnitTypes), -1, "=", 78800, prevPrice, False)
            End If
    End Sub
    ''' <summary>
    ''' Same shape as R77642 with larger constants. "5 1/2"" or "5 3/8"" gives 7343, and "7 1/4"" or
    ''' "6 5/8"" gives 7450, a step of 107 for the deeper pair.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77643(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
            If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
                Dim prevPrice As Single
                Dim tempPrice As Single
                tempPrice = 0
                tempPrice += 7343
                prevPrice = tempPrice
                winPMC.SetPriceModValue("Base Price", tempPrice)
                AddPricingHistory("Base Price", tempPrice, CSng(iUnit), -1, CType(-1, SubUnitTypes), -1, "=", 78797, prevPrice, False)
            End If
            If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
                Dim prevPrice As Single
                Dim tempPrice As Single
                tempPrice = 0
                tempPrice += 7450
                prevPrice = tempPrice
                winPMC.SetPriceModValue("Base Price", tempPrice)
                AddPricingHistory("Base Price", tempPrice, CSng(iUnit), -1, CType(-1, SubUnitTypes), -1, "=", 78798, prevPrice, False)
            End If
    End Sub
    ''' <summary>
    ''' Entry point of the tree in this class. Only the operating-panel answer is checked here;
    ''' width, height and jamb depth are tested further down.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77310(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
            ' VB gives AndAlso higher precedence than OrElse, so each of the three answers is
            ' paired with its own visibility test. If the operating-panel question is hidden, none
            ' of the answers leads anywhere and no base price is set.
            If winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)" AndAlso Me.IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) OrElse winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" AndAlso Me.IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) OrElse winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)" AndAlso Me.IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) Then
                Me.GeneratePriceMods_PB9_R77644(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
            ' The two centre-panel answers go to R77645, whose width bands sit higher than
            ' R77644's. The answer sets of the two If blocks do not overlap, so at most one
            ' subtree runs.
            If winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso Me.IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) OrElse winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso Me.IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView) Then
                Me.GeneratePriceMods_PB9_R77645(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
    End Sub
    ''' <summary>
    ''' Splits frame width into four touching bands, each open at the bottom and closed at the top:
    ''' (0, 85.9375], (85.9375, 102.4375], (102.4375, 121.9375] and (121.9375, 138.25]. A width of
    ''' exactly 102.4375 goes to R77647, while 102.5 goes to R77648. A width at or below zero, above
    ''' 138.25, or with the width field hidden reaches no leaf.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77644(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
            ' The lower limit uses > 0 and the upper limit uses <=. Every boundary value therefore
            ' belongs to the band below it, and the four conditions cannot both hold for one
            ' width.
            If winProps.DV9_FrameWidthValue <= 85.9375 AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 0 AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
                Me.GeneratePriceMods_PB9_R77646(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
            If winProps.DV9_FrameWidthValue > 85.9375 AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 102.4375 AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
                Me.GeneratePriceMods_PB9_R77647(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
            If winProps.DV9_FrameWidthValue > 102.4375 AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 121.9375 AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
                Me.GeneratePriceMods_PB9_R77648(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
            If winProps.DV9_FrameWidthValue > 121.9375 AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 138.25 AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
                Me.GeneratePriceMods_PB9_R77649(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
    End Sub
    ''' <summary>
    ''' Height split for the narrowest R77644 band. Any visible height up to and including 81.1875
    ''' takes R77650, and anything above takes R77651. There is no lower bound on height, so even a
    ''' zero height priced here lands in R77650.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77646(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
            ' If the height field is hidden, both conditions fail and nothing is written. This
            ' holds even though a width band has already been chosen.
            If winProps.DV3_FrameHeightValue <= 81.1875 AndAlso Me.IsVisible(winProps.D3_FrameHeightFree) Then
                Me.GeneratePriceMods_PB9_R77650(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
            If winProps.DV3_FrameHeightValue > 81.1875 AndAlso Me.IsVisible(winProps.D3_FrameHeightFree) Then
                Me.GeneratePriceMods_PB9_R77651(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
    End Sub
    ''' <summary>
    ''' Leaf for the narrowest width and shorter height. The shallower jamb depths set 4961 and the
    ''' deeper ones set 5059.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77650(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
            If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
                Dim prevPrice As Single
                Dim tempPrice As Single
                tempPrice = 0
                ' The price is a flat constant per branch. Changing a rate means editing the
                ' number here and in the matching deeper-jamb branch below.
                tempPrice += 4961
                prevPrice = tempPrice
                winPMC.SetPriceModValue("Base Price", tempPrice)
                AddPricingHistory("Base Price", tempPrice, CSng(iUnit), -1, CType(-1, SubUnitTypes), -1, "=", 79251, prevPrice, False)
            End If
            If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
                Dim prevPrice As Single
                Dim tempPrice As Single
                tempPrice = 0
                tempPrice += 5059
                prevPrice = tempPrice
                winPMC.SetPriceModValue("Base Price", tempPrice)
                AddPricingHistory("Base Price", tempPrice, CSng(iUnit), -1, CType(-1, SubUnitTypes), -1, "=", 79252, prevPrice, False)
            End If
    End Sub
    ''' <summary>
    ''' Leaf for the narrowest width and taller height. The constants are 8492 and 8590, each 98
    ''' above its shallower-jamb counterpart, the same step as in R77650.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77651(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
            If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
                Dim prevPrice As Single
                Dim tempPrice As Single
                tempPrice = 0
                tempPrice += 8492
                prevPrice = tempPrice
                winPMC.SetPriceModValue("Base Price", tempPrice)
                AddPricingHistory("Base Price", tempPrice, CSng(iUnit), -1, CType(-1, SubUnitTypes), -1, "=", 79253, prevPrice, False)
            End If
            If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
                Dim prevPrice As Single
                Dim tempPrice As Single
                tempPrice = 0
                tempPrice += 8590
                prevPrice = tempPrice
                winPMC.SetPriceModValue("Base Price", tempPrice)
                AddPricingHistory("Base Price", tempPrice, CSng(iUnit), -1, CType(-1, SubUnitTypes), -1, "=", 79254, prevPrice, False)
            End If
    End Sub
    ''' <summary>
    ''' Height split for the (85.9375, 102.4375] width band. It uses the same 81.1875 threshold as
    ''' the other height splits. For example, a width of 100 and a height of 80 arrive here and
    ''' continue to R77652.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77647(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
            ' A height of exactly 81.1875 satisfies <= and so goes to R77652. 81.25 goes to
            ' R77653.
            If winProps.DV3_FrameHeightValue <= 81.1875 AndAlso Me.IsVisible(winProps.D3_FrameHeightFree) Then
                Me.GeneratePriceMods_PB9_R77652(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
            If winProps.DV3_FrameHeightValue > 81.1875 AndAlso Me.IsVisible(winProps.D3_FrameHeightFree) Then
                Me.GeneratePriceMods_PB9_R77653(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
    End Sub
    ''' <summary>
    ''' Leaf for the second width band and shorter height. Tracing width 100, height 80 and jamb "6
    ''' 5/8"" through R77310, R77644 and R77647 ends in the second block here, storing 5449.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77652(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
            If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
                Dim prevPrice As Single
                Dim tempPrice As Single
                tempPrice = 0
                tempPrice += 5341
                prevPrice = tempPrice
                winPMC.SetPriceModValue("Base Price", tempPrice)
                AddPricingHistory("Base Price", tempPrice, CSng(iUnit), -1, CType(-1, SubUnitTypes), -1, "=", 79255, prevPrice, False)
            End If
            If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
                Dim prevPrice As Single
                Dim tempPrice As Single
                tempPrice = 0
                tempPrice += 5449
                prevPrice = tempPrice
                winPMC.SetPriceModValue("Base Price", tempPrice)
                AddPricingHistory("Base Price", tempPrice, CSng(iUnit), -1, CType(-1, SubUnitTypes), -1, "=", 79256, prevPrice, False)
            End If
    End Sub
    ''' <summary>
    ''' Leaf for the second width band and taller height. The shallower jamb depths set 9518 and the
    ''' deeper ones set 9626.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77653(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
            If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
                Dim prevPrice As Single
                Dim tempPrice As Single
                tempPrice = 0
                tempPrice += 9518
                prevPrice = tempPrice
                winPMC.SetPriceModValue("Base Price", tempPrice)
                AddPricingHistory("Base Price", tempPrice, CSng(iUnit), -1, CType(-1, SubUnitTypes), -1, "=", 79257, prevPrice, False)
            End If
            If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
                Dim prevPrice As Single
                Dim tempPrice As Single
                tempPrice = 0
                tempPrice += 9626
                prevPrice = tempPrice
                winPMC.SetPriceModValue("Base Price", tempPrice)
                AddPricingHistory("Base Price", tempPrice, CSng(iUnit), -1, CType(-1, SubUnitTypes), -1, "=", 79258, prevPrice, False)
            End If
    End Sub
    ''' <summary>
    ''' Height split for the (102.4375, 121.9375] width band. Lower heights continue to R77654 and
    ''' higher heights to R77655.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77648(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
            If winProps.DV3_FrameHeightValue <= 81.1875 AndAlso Me.IsVisible(winProps.D3_FrameHeightFree) Then
                Me.GeneratePriceMods_PB9_R77654(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
            If winProps.DV3_FrameHeightValue > 81.1875 AndAlso Me.IsVisible(winProps.D3_FrameHeightFree) Then
                Me.GeneratePriceMods_PB9_R77655(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
    End Sub
    ''' <summary>
    ''' Leaf for the third width band and shorter height. The constants are 6199 and 6306, so the
    ''' deeper jamb here adds 107 rather than 98.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77654(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
            If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
                Dim prevPrice As Single
                Dim tempPrice As Single
                tempPrice = 0
                tempPrice += 6199
                prevPrice = tempPrice
                winPMC.SetPriceModValue("Base Price", tempPrice)
                AddPricingHistory("Base Price", tempPrice, CSng(iUnit), -1, CType(-1, SubUnitTypes), -1, "=", 79259, prevPrice, False)
            End If
            If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
                Dim prevPrice As Single
                Dim tempPrice As Single
                tempPrice = 0
                tempPrice += 6306
                prevPrice = tempPrice
                winPMC.SetPriceModValue("Base Price", tempPrice)
                AddPricingHistory("Base Price", tempPrice, CSng(iUnit), -1, CType(-1, SubUnitTypes), -1, "=", 79260, prevPrice, False)
            End If
    End Sub
    ''' <summary>
    ''' Leaf for the third width band and taller height. The constants are 11027 and 11135.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77655(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
            If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
                Dim prevPrice As Single
                Dim tempPrice As Single
                tempPrice = 0
                ' Both constants exceed 8388608 by nowhere near enough to lose precision in
                ' Single. Integer prices of this size are stored exactly.
                tempPrice += 11027
                prevPrice = tempPrice
                winPMC.SetPriceModValue("Base Price", tempPrice)
                AddPricingHistory("Base Price", tempPrice, CSng(iUnit), -1, CType(-1, SubUnitTypes), -1, "=", 79261, prevPrice, False)
            End If
            If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
                Dim prevPrice As Single
                Dim tempPrice As Single
                tempPrice = 0
                tempPrice += 11135
                prevPrice = tempPrice
                winPMC.SetPriceModValue("Base Price", tempPrice)
                AddPricingHistory("Base Price", tempPrice, CSng(iUnit), -1, CType(-1, SubUnitTypes), -1, "=", 79262, prevPrice, False)
            End If
    End Sub
    ''' <summary>
    ''' Height split for the widest R77644 band, (121.9375, 138.25]. A frame wider than 138.25 never
    ''' reaches this method.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77649(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
            If winProps.DV3_FrameHeightValue <= 81.1875 AndAlso Me.IsVisible(winProps.D3_FrameHeightFree) Then
                Me.GeneratePriceMods_PB9_R77656(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
            If winProps.DV3_FrameHeightValue > 81.1875 AndAlso Me.IsVisible(winProps.D3_FrameHeightFree) Then
                Me.GeneratePriceMods_PB9_R77657(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
    End Sub
    ''' <summary>
    ''' Leaf for the widest band and shorter height. The constants are 6892 and 7019, a step of 127
    ''' between jamb pairs.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77656(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
            If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
                Dim prevPrice As Single
                Dim tempPrice As Single
                tempPrice = 0
                tempPrice += 6892
                prevPrice = tempPrice
                winPMC.SetPriceModValue("Base Price", tempPrice)
                AddPricingHistory("Base Price", tempPrice, CSng(iUnit), -1, CType(-1, SubUnitTypes), -1, "=", 79263, prevPrice, False)
            End If
            If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
                Dim prevPrice As Single
                Dim tempPrice As Single
                tempPrice = 0
                tempPrice += 7019
                prevPrice = tempPrice
                winPMC.SetPriceModValue("Base Price", tempPrice)
                AddPricingHistory("Base Price", tempPrice, CSng(iUnit), -1, CType(-1, SubUnitTypes), -1, "=", 79264, prevPrice, False)
            End If
    End Sub
    ''' <summary>
    ''' Leaf for the widest band and taller height. The constants are 12177 and 12304, the largest
    ''' base prices reachable through R77644.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77657(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
            If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
                Dim prevPrice As Single
                Dim tempPrice As Single
                tempPrice = 0
                ' Only this block's two answers produce a price. A visible frame with a jamb depth
                ' outside the four listed strings leaves "Base Price" unchanged even at this leaf.
                tempPrice += 12177
                prevPrice = tempPrice
                winPMC.SetPriceModValue("Base Price", tempPrice)
                AddPricingHistory("Base Price", tempPrice, CSng(iUnit), -1, CType(-1, SubUnitTypes), -1, "=", 79265, prevPrice, False)
            End If
            If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
                Dim prevPrice As Single
                Dim tempPrice As Single
                tempPrice = 0
                tempPrice += 12304
                prevPrice = tempPrice
                winPMC.SetPriceModValue("Base Price", tempPrice)
                AddPricingHistory("Base Price", tempPrice, CSng(iUnit), -1, CType(-1, SubUnitTypes), -1, "=", 79266, prevPrice, False)
            End If
    End Sub
    ''' <summary>
    ''' Width split for the centre-panel answers. Its bands are (0, 90.125], (90.125, 106.625],
    ''' (106.625, 126.125] and (126.125, 142.5], leading to R77658 through R77661. Each upper limit
    ''' is higher than the matching R77644 limit, so the same width can fall in different bands. For
    ''' example, a width of 88 is in R77644's second band but in the first band here.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB9_R77645(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
            ' No band here covers zero or below either. A non-positive width, a width above 142.5,
            ' or a hidden width field stops the walk without a price.
            If winProps.DV9_FrameWidthValue > 0 AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 90.125 AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
                Me.GeneratePriceMods_PB9_R77658(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
            If winProps.DV9_FrameWidthValue > 90.125 AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 106.625 AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
                Me.GeneratePriceMods_PB9_R77659(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
            If winProps.DV9_FrameWidthValue > 106.625 AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 126.125 AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
                Me.GeneratePriceMods_PB9_R77660(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
            ' The top band ends at 142.5 inclusive. 142.5 itself goes to R77661, while 142.5625
            ' matches no band.
            If winProps.DV9_FrameWidthValue > 126.125 AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 142.5 AndAlso Me.IsVisible(winProps.D9_FrameWidthFree) Then
                Me.GeneratePriceMods_PB9_R77661(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
    End Sub
End Class
