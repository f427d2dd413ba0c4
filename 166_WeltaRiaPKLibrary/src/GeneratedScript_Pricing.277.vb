' Sets a window unit's "Base Price" price modifier by walking a tree of private routines that
' branch on the unit's answers and dimensions. R77297 picks a table by operating-panel answer.
' R77347 picks one of four frame-width bands. The band routines and R77346 then split on frame
' height at 81.1875. Each leaf routine chooses one of two fixed amounts by base jamb depth answer,
' writes it to the passed PriceModContainer, and records it through AddPricingHistory. At every
' level the tests are mutually exclusive, so a single top call reaches at most one leaf, and any
' answer outside the listed cases writes nothing.
Option Strict Off
Option Explicit On

Imports WeltaRia.DataAccessInterface
Imports ZALDETIA.EsRATSubInterface
Imports ZALDETIA.EsRATInterface
Imports WeltaRia.Interface
Imports WeltaRia.ClassLibrary

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing
#Region "Script Methods"

#Region "System Generated"

#Region "Merged Script Methods"

    'This is the Merged version of the Script Method
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77355(ByVal wsProps As PKLibrary.GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As PKLibrary.GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As PKLibrary.GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Amount passed to SetPriceModValue. Each branch resets it to zero before adding its
        ' constant, so the value written is that constant alone, never a sum carried over from
        ' another branch.
        Dim returnValue As Single
        ' Copy of returnValue taken right after the amount is formed, so the history call receives
        ' the same figure twice, for example 4550 and 4550.
        Dim oldreturnValue As Single
        ' Exact string match against the two shallower jamb depth answers; the doubled quote
        ' inside each literal is the inch mark. Any other text, including an empty answer or
        ' different spacing, fails both blocks, and this routine then leaves Base Price untouched.
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            returnValue = 0.0!
            ' Shallower jamb depths price at 4550.
            returnValue = returnValue + CType(4550, Single)
            oldreturnValue = returnValue
            ' The write happens before the history entry, so the history records the value already
            ' stored for this unit.
            winPMC.SetPriceModValue("Base Price", returnValue)
            ' The call records the amount and its copy, the unit index, the "=" marker and a fixed
            ' number of its own: 79129 here and 79130 in the block below.
            AddPricingHistory("Base Price", returnValue, iUnit, -1.0!, CType(-1, SubUnitTypes), -1.0!, "=", 79129, oldreturnValue, False)
        End If
        ' The deeper pair prices at 4648, 98 more than the shallower pair. One answer cannot equal
        ' both a 5-inch and a 6- or 7-inch literal, so at most one of the two blocks runs per
        ' call.
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            returnValue = 0.0!
            returnValue = returnValue + CType(4648, Single)
            oldreturnValue = returnValue
            winPMC.SetPriceModValue("Base Price", returnValue)
            AddPricingHistory("Base Price", returnValue, iUnit, -1.0!, CType(-1, SubUnitTypes), -1.0!, "=", 79130, oldreturnValue, False)
        End If
        Exit Sub
    End Sub


    'This is the Merged version of the Script Method
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77346(ByVal wsProps As PKLibrary.GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As PKLibrary.GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As PKLibrary.GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Splits on frame height at 81.1875, and a height of exactly 81.1875 takes this lower
        ' branch. Both tests also need IsVisible on the free-height field to be true, so when it
        ' is false neither leaf runs and Base Price is not written.
        If (winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
            GeneratePriceMods_PB9_R77676(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The strict greater-than makes this the complement of the test above, so a visible field
        ' calls exactly one leaf. For example, height 90 with "7 1/4"" reaches R77677 and sets
        ' 6257.
        If (winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
            GeneratePriceMods_PB9_R77677(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        Exit Sub
    End Sub


    'This is the Merged version of the Script Method
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77676(ByVal wsProps As PKLibrary.GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As PKLibrary.GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As PKLibrary.GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim returnValue As Single
        Dim oldreturnValue As Single
        ' Leaf for the lower height band with no width split: the two shallower jamb depths price
        ' at 2533.
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            returnValue = 0.0!
            returnValue = returnValue + CType(2533, Single)
            oldreturnValue = returnValue
            winPMC.SetPriceModValue("Base Price", returnValue)
            ' Same history pattern as the other leaves, with its own fixed number, 78811.
            AddPricingHistory("Base Price", returnValue, iUnit, -1.0!, CType(-1, SubUnitTypes), -1.0!, "=", 78811, oldreturnValue, False)
        End If
        ' The deeper jamb depths price at 2631, again 98 above the shallower pair.
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            returnValue = 0.0!
            returnValue = returnValue + CType(2631, Single)
            oldreturnValue = returnValue
            winPMC.SetPriceModValue("Base Price", returnValue)
            AddPricingHistory("Base Price", returnValue, iUnit, -1.0!, CType(-1, SubUnitTypes), -1.0!, "=", 78812, oldreturnValue, False)
        End If
        Exit Sub
    End Sub


    'This is the Merged version of the Script Method
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77677(ByVal wsProps As PKLibrary.GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As PKLibrary.GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As PKLibrary.GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim returnValue As Single
        Dim oldreturnValue As Single
        ' Leaf for heights above 81.1875: 6150 for the shallower jamb depths.
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            returnValue = 0.0!
            returnValue = returnValue + CType(6150, Single)
            oldreturnValue = returnValue
            winPMC.SetPriceModValue("Base Price", returnValue)
            AddPricingHistory("Base Price", returnValue, iUnit, -1.0!, CType(-1, SubUnitTypes), -1.0!, "=", 78809, oldreturnValue, False)
        End If
        ' The deeper jamb depths price at 6257, a step of 107 over the shallower pair.
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            returnValue = 0.0!
            returnValue = returnValue + CType(6257, Single)
            oldreturnValue = returnValue
            winPMC.SetPriceModValue("Base Price", returnValue)
            AddPricingHistory("Base Price", returnValue, iUnit, -1.0!, CType(-1, SubUnitTypes), -1.0!, "=", 78810, oldreturnValue, False)
        End If
        Exit Sub
    End Sub


    'This is the Merged version of the Script Method
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77297(ByVal wsProps As PKLibrary.GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As PKLibrary.GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As PKLibrary.GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Routes by the operating-panel answer, each test also gated on IsVisible for that
        ' question. The three side-operating answers (left, right, or both) all share the
        ' width-and-height table that starts in R77347.
        If (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) Then
            GeneratePriceMods_PB9_R77347(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The strings must match exactly, including the parenthesised text and its capitalisation;
        ' "Right Operating Panel" on its own would fall through every test.
        If (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) Then
            GeneratePriceMods_PB9_R77347(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' "Left & Right Operating Panels" goes to the same table as a single side panel, so a
        ' two-panel unit gets no separate amount here.
        If (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) Then
            GeneratePriceMods_PB9_R77347(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Both centre-panel answers go to R77348 instead. An answer matching none of the five
        ' strings, or a hidden question, calls nothing, and Base Price stays as it was.
        If (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) Then
            GeneratePriceMods_PB9_R77348(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView)) Then
            GeneratePriceMods_PB9_R77348(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        Exit Sub
    End Sub


    'This is the Merged version of the Script Method
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77347(ByVal wsProps As PKLibrary.GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As PKLibrary.GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As PKLibrary.GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Outer guard: a width of zero or less, or a free-width field for which IsVisible is
        ' false, skips every band, so no Base Price is written.
        If (winProps.DV9_FrameWidthValue > 0.0!) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            ' First band: widths up to and including 87.6875.
            If (winProps.DV9_FrameWidthValue <= 87.6875!) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                GeneratePriceMods_PB9_R77356(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
            ' The nested tests form the half-open band (87.6875, 104.1875]. For example, width 100
            ' passes both 100 <= 104.1875 and 100 > 87.6875, so R77357 runs, while width 87.6875
            ' itself stays in the first band.
            If (winProps.DV9_FrameWidthValue <= 104.1875!) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                If (winProps.DV9_FrameWidthValue > 87.6875!) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                    GeneratePriceMods_PB9_R77357(wsProps, winProps, gaProps, winPMC, iUnit)
                End If
            End If
            ' Third band, (104.1875, 123.6875]. Its lower bound is the previous band's upper
            ' bound, so the bands neither overlap nor leave gaps.
            If (winProps.DV9_FrameWidthValue <= 123.6875!) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                If (winProps.DV9_FrameWidthValue > 104.1875!) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                    GeneratePriceMods_PB9_R77358(wsProps, winProps, gaProps, winPMC, iUnit)
                End If
            End If
            ' Last band, (123.6875, 140]. Widths above 140 match no band, so for them this routine
            ' writes nothing.
            If (winProps.DV9_FrameWidthValue > 123.6875!) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                If (winProps.DV9_FrameWidthValue <= 140.0!) AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
                    GeneratePriceMods_PB9_R77359(wsProps, winProps, gaProps, winPMC, iUnit)
                End If
            End If
        End If
        Exit Sub
    End Sub


    'This is the Merged version of the Script Method
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77356(ByVal wsProps As PKLibrary.GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As PKLibrary.GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As PKLibrary.GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Same 81.1875 height split as R77346, here within the narrowest width band. A hidden
        ' height field again skips both leaves.
        If (winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
            GeneratePriceMods_PB9_R77678(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
            GeneratePriceMods_PB9_R77679(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        Exit Sub
    End Sub


    'This is the Merged version of the Script Method
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77678(ByVal wsProps As PKLibrary.GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As PKLibrary.GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As PKLibrary.GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim returnValue As Single
        Dim oldreturnValue As Single
        ' Narrowest width, lower height: 3557 for the shallower jamb depths.
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            returnValue = 0.0!
            returnValue = returnValue + CType(3557, Single)
            oldreturnValue = returnValue
            winPMC.SetPriceModValue("Base Price", returnValue)
            ' History number 79131 for this block and 79132 for the next, following the same
            ' pattern as the other leaves.
            AddPricingHistory("Base Price", returnValue, iUnit, -1.0!, CType(-1, SubUnitTypes), -1.0!, "=", 79131, oldreturnValue, False)
        End If
        ' The deeper jamb depths price at 3655.
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            returnValue = 0.0!
            returnValue = returnValue + CType(3655, Single)
            oldreturnValue = returnValue
            winPMC.SetPriceModValue("Base Price", returnValue)
            AddPricingHistory("Base Price", returnValue, iUnit, -1.0!, CType(-1, SubUnitTypes), -1.0!, "=", 79132, oldreturnValue, False)
        End If
        Exit Sub
    End Sub


    'This is the Merged version of the Script Method
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77679(ByVal wsProps As PKLibrary.GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As PKLibrary.GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As PKLibrary.GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim returnValue As Single
        Dim oldreturnValue As Single
        ' Narrowest width, taller frame: 6341 for the shallower jamb depths.
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            returnValue = 0.0!
            returnValue = returnValue + CType(6341, Single)
            oldreturnValue = returnValue
            winPMC.SetPriceModValue("Base Price", returnValue)
            AddPricingHistory("Base Price", returnValue, iUnit, -1.0!, CType(-1, SubUnitTypes), -1.0!, "=", 79133, oldreturnValue, False)
        End If
        ' The deeper jamb depths price at 6439. A jamb depth answer outside the four listed values
        ' leaves the price unset even after the width and height tests have passed.
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            returnValue = 0.0!
            returnValue = returnValue + CType(6439, Single)
            oldreturnValue = returnValue
            winPMC.SetPriceModValue("Base Price", returnValue)
            AddPricingHistory("Base Price", returnValue, iUnit, -1.0!, CType(-1, SubUnitTypes), -1.0!, "=", 79134, oldreturnValue, False)
        End If
        Exit Sub
    End Sub


    'This is the Merged version of the Script Method
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77357(ByVal wsProps As PKLibrary.GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As PKLibrary.GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As PKLibrary.GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Height split for the second width band, (87.6875, 104.1875].
        If (winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
            GeneratePriceMods_PB9_R77680(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
            GeneratePriceMods_PB9_R77681(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        Exit Sub
    End Sub


    'This is the Merged version of the Script Method
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77680(ByVal wsProps As PKLibrary.GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As PKLibrary.GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As PKLibrary.GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim returnValue As Single
        Dim oldreturnValue As Single
        ' Second width band, lower height: 3827 for the shallower jamb depths. Worked path: width
        ' 100, height 80 and "6 5/8"" go through R77347, then R77357, then here, which sets 3935
        ' from the block below.
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            returnValue = 0.0!
            returnValue = returnValue + CType(3827, Single)
            oldreturnValue = returnValue
            winPMC.SetPriceModValue("Base Price", returnValue)
            AddPricingHistory("Base Price", returnValue, iUnit, -1.0!, CType(-1, SubUnitTypes), -1.0!, "=", 79135, oldreturnValue, False)
        End If
        ' The deeper jamb depths price at 3935, a step of 108.
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            returnValue = 0.0!
            returnValue = returnValue + CType(3935, Single)
            oldreturnValue = returnValue
            winPMC.SetPriceModValue("Base Price", returnValue)
            AddPricingHistory("Base Price", returnValue, iUnit, -1.0!, CType(-1, SubUnitTypes), -1.0!, "=", 79136, oldreturnValue, False)
        End If
        Exit Sub
    End Sub


    'This is the Merged version of the Script Method
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77681(ByVal wsProps As PKLibrary.GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As PKLibrary.GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As PKLibrary.GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim returnValue As Single
        Dim oldreturnValue As Single
        ' Second width band, taller frame: 6853 for the shallower jamb depths.
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            returnValue = 0.0!
            returnValue = returnValue + CType(6853, Single)
            oldreturnValue = returnValue
            winPMC.SetPriceModValue("Base Price", returnValue)
            AddPricingHistory("Base Price", returnValue, iUnit, -1.0!, CType(-1, SubUnitTypes), -1.0!, "=", 79137, oldreturnValue, False)
        End If
        ' The deeper jamb depths price at 6960.
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            returnValue = 0.0!
            returnValue = returnValue + CType(6960, Single)
            oldreturnValue = returnValue
            winPMC.SetPriceModValue("Base Price", returnValue)
            AddPricingHistory("Base Price", returnValue, iUnit, -1.0!, CType(-1, SubUnitTypes), -1.0!, "=", 79138, oldreturnValue, False)
        End If
        Exit Sub
    End Sub


    'This is the Merged version of the Script Method
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77358(ByVal wsProps As PKLibrary.GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As PKLibrary.GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As PKLibrary.GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Height split for the third width band, (104.1875, 123.6875].
        If (winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
            GeneratePriceMods_PB9_R77682(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
            GeneratePriceMods_PB9_R77683(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        Exit Sub
    End Sub


    'This is the Merged version of the Script Method
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77682(ByVal wsProps As PKLibrary.GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As PKLibrary.GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As PKLibrary.GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim returnValue As Single
        Dim oldreturnValue As Single
        ' Third width band, lower height: 4469 for the shallower jamb depths.
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            returnValue = 0.0!
            returnValue = returnValue + CType(4469, Single)
            oldreturnValue = returnValue
            winPMC.SetPriceModValue("Base Price", returnValue)
            AddPricingHistory("Base Price", returnValue, iUnit, -1.0!, CType(-1, SubUnitTypes), -1.0!, "=", 79139, oldreturnValue, False)
        End If
        ' The deeper jamb depths price at 4577.
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            returnValue = 0.0!
            returnValue = returnValue + CType(4577, Single)
            oldreturnValue = returnValue
            winPMC.SetPriceModValue("Base Price", returnValue)
            AddPricingHistory("Base Price", returnValue, iUnit, -1.0!, CType(-1, SubUnitTypes), -1.0!, "=", 79140, oldreturnValue, False)
        End If
        Exit Sub
    End Sub


    'This is the Merged version of the Script Method
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77683(ByVal wsProps As PKLibrary.GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As PKLibrary.GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As PKLibrary.GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim returnValue As Single
        Dim oldreturnValue As Single
        ' Third width band, taller frame: 7936 for the shallower jamb depths.
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            returnValue = 0.0!
            returnValue = returnValue + CType(7936, Single)
            oldreturnValue = returnValue
            winPMC.SetPriceModValue("Base Price", returnValue)
            AddPricingHistory("Base Price", returnValue, iUnit, -1.0!, CType(-1, SubUnitTypes), -1.0!, "=", 79141, oldreturnValue, False)
        End If
        ' The deeper jamb depths price at 8043.
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            returnValue = 0.0!
            returnValue = returnValue + CType(8043, Single)
            oldreturnValue = returnValue
            winPMC.SetPriceModValue("Base Price", returnValue)
            AddPricingHistory("Base Price", returnValue, iUnit, -1.0!, CType(-1, SubUnitTypes), -1.0!, "=", 79142, oldreturnValue, False)
        End If
        Exit Sub
    End Sub


    'This is the Merged version of the Script Method
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77359(ByVal wsProps As PKLibrary.GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As PKLibrary.GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As PKLibrary.GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Height split for the widest band, (123.6875, 140]. This routine runs only from the last
        ' band test in R77347.
        If (winProps.DV3_FrameHeightValue <= 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
            GeneratePriceMods_PB9_R77684(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.DV3_FrameHeightValue > 81.1875! AndAlso IsVisible(winProps.D3_FrameHeightFree)) Then
            GeneratePriceMods_PB9_R77685(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        Exit Sub
    End Sub


    'This is the Merged version of the Script Method
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77684(ByVal wsProps As PKLibrary.GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As PKLibrary.GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As PKLibrary.GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim returnValue As Single
        Dim oldreturnValue As Single
        ' Widest band, lower height: 5640 for the shallower jamb depths.
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            returnValue = 0.0!
            returnValue = returnValue + CType(5640, Single)
            oldreturnValue = returnValue
            winPMC.SetPriceModValue("Base Price", returnValue)
            AddPricingHistory("Base Price", returnValue, iUnit, -1.0!, CType(-1, SubUnitTypes), -1.0!, "=", 79143, oldreturnValue, False)
        End If
        ' The deeper jamb depths price at 5767, a step of 127, larger than the steps in the
        ' narrower bands.
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            returnValue = 0.0!
            returnValue = returnValue + CType(5767, Single)
            oldreturnValue = returnValue
            winPMC.SetPriceModValue("Base Price", returnValue)
            AddPricingHistory("Base Price", returnValue, iUnit, -1.0!, CType(-1, SubUnitTypes), -1.0!, "=", 79144, oldreturnValue, False)
        End If
        Exit Sub
    End Sub


    'This is the Merged version of the Script Method
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77685(ByVal wsProps As PKLibrary.GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As PKLibrary.GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As PKLibrary.GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim returnValue As Single
        Dim oldreturnValue As Single
        ' Widest band, taller frame: 9349 for the shallower jamb depths. Together with 9477 below,
        ' these are the largest amounts in this tree, reached only for visible widths in
        ' (123.6875, 140] and heights above 81.1875.
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""") Then
            returnValue = 0.0!
            returnValue = returnValue + CType(9349, Single)
            oldreturnValue = returnValue
            winPMC.SetPriceModValue("Base Price", returnValue)
            AddPricingHistory("Base Price", returnValue, iUnit, -1.0!, CType(-1, SubUnitTypes), -1.0!, "=", 79145, oldreturnValue, False)
        End If
        ' The deeper jamb depths price at 9477. As in every leaf, the amount is written whole
        ' rather than added to an earlier figure.
        If (winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""") Then
            returnValue = 0.0!
            returnValue = returnValue + CType(9477, Single)
            oldreturnValue = returnValue
            winPMC.SetPriceModValue("Base Price", returnValue)
            AddPricingHistory("Base Price", returnValue, iUnit, -1.0!, CType(-1, SubUnitTypes), -1.0!, "=", 79146, oldreturnValue, False)
        End If
        Exit Sub
    End Sub
#End Region 'Merged Script Methods

#End Region 'System Generated


#End Region 'Script Methods
End Class
