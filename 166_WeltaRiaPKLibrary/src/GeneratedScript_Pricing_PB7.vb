' Sets one unit's base price by walking a decision tree. The operating-panel answer picks a
' branch, the frame width picks one of four width bands, the frame height picks a short or tall
' row, and the jamb depth answer picks a fixed amount. The all-PVC-sill condition moves the height
' split. Each leaf writes its amount into winPMC under "Base Price" and records it through
' AddPricingHistory with its own identifier. Every method passes the same five arguments down
' unchanged, reads answers only from winProps, and caches the sill condition on winProps. An
' answer or measurement outside the tested values falls through every branch and leaves winPMC
' untouched.
Option Strict Off
Option Explicit On

Imports ZALDETIA.Services.Logging
Imports ZALDETIA.PK1Library
Imports WeltaRia
Imports ZALDETIA.Parser
Imports ZALDETIA.ComObjects.Interface
Imports ZALDETIA.DataService


Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Entry of this subtree, routing on the Q32 operating-panel answer. Every alternative repeats
    ''' the IsVisible test, so a hidden question stops all pricing here even if an answer string is
    ''' still present. The answer is a single string compared for equality, so the two blocks test
    ''' disjoint values and at most one delegate runs per call.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R63161(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)" _
         AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) _
         OrElse (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)" _
         AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) _
         OrElse (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" _
         AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) Then
' The left, right and both-sides panel answers all share the width-banded pricing below.
GeneratePriceMods_PB7_R63165(wsProps, winProps, gaProps, winPMC, iUnit)
End If
' AndAlso binds tighter than OrElse, so this reads as (center-left and visible) or (center-right
' and visible), the same grouping as the first block without its outer parentheses.
If winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" _
     AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView) _
 OrElse (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" _
     AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) Then
GeneratePriceMods_PB7_R63166(wsProps, winProps, gaProps, winPMC, iUnit)
End If

    End Sub

    ''' <summary>
    ''' Picks one frame-width band, each with an exclusive lower and inclusive upper bound: (0,
    ''' 87.6875], (87.6875, 104.1875], (104.1875, 123.6875] and (123.6875, 140]. The bands touch
    ''' without overlapping, so at most one height router runs. For example, a width of exactly
    ''' 104.1875 passes the second test and fails the third's strict lower bound. A width of 0 or
    ''' less, above 140, or a hidden D5 width field prices nothing.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R63165(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' First band; the > 0 test keeps an unset or zero width from being priced.
        If (winProps.DV5_FrameWidthValue > 0 AndAlso IsVisible(winProps.D5_FrameWidthFree)) _
         AndAlso (winProps.DV5_FrameWidthValue <= 87.6875 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
GeneratePriceMods_PB7_R65260(wsProps, winProps, gaProps, winPMC, iUnit)
End If
' Second band, 87.6875 exclusive to 104.1875 inclusive.
If (winProps.DV5_FrameWidthValue <= 104.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree)) _
 AndAlso (winProps.DV5_FrameWidthValue > 87.6875 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
GeneratePriceMods_PB7_R65264(wsProps, winProps, gaProps, winPMC, iUnit)
End If
' Third band, 104.1875 exclusive to 123.6875 inclusive.
If (winProps.DV5_FrameWidthValue <= 123.6875 AndAlso IsVisible(winProps.D5_FrameWidthFree)) _
 AndAlso (winProps.DV5_FrameWidthValue > 104.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
GeneratePriceMods_PB7_R65268(wsProps, winProps, gaProps, winPMC, iUnit)
End If
' Last band; 140 is the upper limit, and wider frames get no base price from this tree.
If (winProps.DV5_FrameWidthValue > 123.6875 AndAlso IsVisible(winProps.D5_FrameWidthFree)) _
 AndAlso (winProps.DV5_FrameWidthValue <= 140 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
GeneratePriceMods_PB7_R65271(wsProps, winProps, gaProps, winPMC, iUnit)
End If

    End Sub

    ''' <summary>
    ''' Height router for the first width band. A visible height picks exactly one leaf: the short
    ''' row up to 81.1875, or up to 81.5 when the sill is all PVC, and the tall row above that same
    ''' limit. Example: height 81.3 with a non-PVC sill fails the first test, passes the second but
    ''' takes Not-PVC, so it goes tall; the same height with a PVC sill goes short. A hidden height
    ''' field calls neither leaf. The other three routers repeat this logic with their own leaves.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R65260(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bMatch As Boolean
        bMatch = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bMatch Then
            ' Lazy evaluation of the custom condition. CustomCondition runs only when a height
            ' test has already passed. Once the NotSet flag is cleared, every later check, here
            ' and in the other width bands, reuses the stored CF_IsAllPVCSill instead of calling
            ' it again.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' At or below 81.1875 the short row applies at once to a non-PVC sill. A PVC sill
            ' drops to the next test, which gives it the wider limit.
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        ' Reached when the height is above 81.1875 or the sill is all PVC. Only a PVC sill can
        ' qualify here, at any height up to 81.5.
        If Not bMatch Then
            bMatch = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        ' bMatch is overwritten next, so the short and tall tests are independent rather than an
        ' If/Else; their mirrored limits keep them exclusive.
        If bMatch Then
            GeneratePriceMods_PB7_R75046(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Above 81.1875 a non-PVC sill is tall at once; a PVC sill falls through to the 81.5 test.
        bMatch = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            ' Example: a PVC sill at 81.3 fails this test, so only the short leaf fired for it; at
            ' 81.6 it passes and the tall leaf runs.
            bMatch = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R75047(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Short-row leaf for the first width band. Pairs of jamb depth answers share one amount: 4493
    ''' for the two shallower depths and 4628, which is 135 more, for the two deeper ones. Any other
    ''' answer matches no Case, so neither the price mod nor the history entry is written.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R75046(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim FinalPrice As Single
        Select Case winProps.QV39_Frame_BaseJambDepthAnswer

            Case "5 1/2""", "5 3/8"""
                Dim CalcPriceMod As Single
                CalcPriceMod = 0
                ' Starting from 0 and adding a constant makes the result equal to that constant;
                ' FinalPrice is just a copy of it.
                CalcPriceMod = CalcPriceMod + 4493
                FinalPrice = CalcPriceMod
                ' SetPriceModValue is always followed by AddPricingHistory with the same amount,
                ' passed both as the value and as FinalPrice, plus the branch identifier 75045.
                ' Keep the two calls in step when changing an amount.
                winPMC.SetPriceModValue("Base Price", CalcPriceMod)
                AddPricingHistory("Base Price", CalcPriceMod, iUnit, -1, -1, -1, "=", 75045, FinalPrice, False)
            Case "6 5/8""", "7 1/4"""
                Dim CalcPriceMod As Single
                CalcPriceMod = 0
                CalcPriceMod = CalcPriceMod + 4628
                FinalPrice = CalcPriceMod
                winPMC.SetPriceModValue("Base Price", CalcPriceMod)
                AddPricingHistory("Base Price", CalcPriceMod, iUnit, -1, -1, -1, "=", 75044, FinalPrice, False)
        End Select

    End Sub

    ''' <summary>
    ''' Tall-row leaf for the first width band: 7855 for the shallower depth pair and 7989 for the
    ''' deeper pair, a difference of 134. Other depth answers leave winPMC and the history
    ''' unchanged.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R75047(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim FinalPrice As Single
        Select Case winProps.QV39_Frame_BaseJambDepthAnswer

            Case "5 1/2""", "5 3/8"""
                Dim CalcPriceMod As Single
                CalcPriceMod = 0
                CalcPriceMod = CalcPriceMod + 7855
                FinalPrice = CalcPriceMod
                winPMC.SetPriceModValue("Base Price", CalcPriceMod)
                ' Logged under identifier 65259; the deeper pair below uses 65258.
                AddPricingHistory("Base Price", CalcPriceMod, iUnit, -1, -1, -1, "=", 65259, FinalPrice, False)
            Case "6 5/8""", "7 1/4"""
                Dim CalcPriceMod As Single
                CalcPriceMod = 0
                CalcPriceMod = CalcPriceMod + 7989
                FinalPrice = CalcPriceMod
                winPMC.SetPriceModValue("Base Price", CalcPriceMod)
                AddPricingHistory("Base Price", CalcPriceMod, iUnit, -1, -1, -1, "=", 65258, FinalPrice, False)
        End Select

    End Sub

    ''' <summary>
    ''' Height router for the second width band, with the same PVC-sill rule as the first. Example:
    ''' width 95, height 80, a non-PVC sill and depth "6 5/8"" pass the first test and reach the
    ''' short leaf, which sets 4974. The same window at height 82 reaches the tall leaf and sets
    ''' 8683.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R65264(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bMatch As Boolean
        bMatch = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bMatch Then
            ' Reuses the cached sill result if an earlier check has already cleared the NotSet
            ' flag.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R75050(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        bMatch = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        ' Covers a PVC sill above 81.1875; it qualifies for the tall row only beyond 81.5.
        If Not bMatch Then
            bMatch = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R75051(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Short-row leaf for the second width band: 4827 for the shallower depth pair and 4974 for the
    ''' deeper pair, 147 apart. Unmatched depth answers set nothing.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R75050(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim FinalPrice As Single
        Select Case winProps.QV39_Frame_BaseJambDepthAnswer

            Case "5 1/2""", "5 3/8"""
                Dim CalcPriceMod As Single
                CalcPriceMod = 0
                CalcPriceMod = CalcPriceMod + 4827
                FinalPrice = CalcPriceMod
                winPMC.SetPriceModValue("Base Price", CalcPriceMod)
                ' History identifier 75049 here and 75048 for the deeper pair.
                AddPricingHistory("Base Price", CalcPriceMod, iUnit, -1, -1, -1, "=", 75049, FinalPrice, False)
            Case "6 5/8""", "7 1/4"""
                Dim CalcPriceMod As Single
                CalcPriceMod = 0
                CalcPriceMod = CalcPriceMod + 4974
                FinalPrice = CalcPriceMod
                winPMC.SetPriceModValue("Base Price", CalcPriceMod)
                AddPricingHistory("Base Price", CalcPriceMod, iUnit, -1, -1, -1, "=", 75048, FinalPrice, False)
        End Select

    End Sub

    ''' <summary>
    ''' Tall-row leaf for the second width band: 8536 for the shallower depth pair and 8683 for the
    ''' deeper pair, again 147 apart.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R75051(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim FinalPrice As Single
        Select Case winProps.QV39_Frame_BaseJambDepthAnswer

            Case "5 1/2""", "5 3/8"""
                Dim CalcPriceMod As Single
                CalcPriceMod = 0
                CalcPriceMod = CalcPriceMod + 8536
                FinalPrice = CalcPriceMod
                winPMC.SetPriceModValue("Base Price", CalcPriceMod)
                ' History identifier 65277 here and 65276 for the deeper pair.
                AddPricingHistory("Base Price", CalcPriceMod, iUnit, -1, -1, -1, "=", 65277, FinalPrice, False)
            Case "6 5/8""", "7 1/4"""
                Dim CalcPriceMod As Single
                CalcPriceMod = 0
                CalcPriceMod = CalcPriceMod + 8683
                FinalPrice = CalcPriceMod
                winPMC.SetPriceModValue("Base Price", CalcPriceMod)
                AddPricingHistory("Base Price", CalcPriceMod, iUnit, -1, -1, -1, "=", 65276, FinalPrice, False)
        End Select

    End Sub

    ''' <summary>
    ''' Height router for the third width band, above 104.1875 up to 123.6875. It uses the same
    ''' thresholds and cached sill condition as the others and calls the 75054 or 75055 leaf.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R65268(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bMatch As Boolean
        bMatch = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' A non-PVC sill at or below 81.1875 takes the short row without consulting the 81.5
            ' limit.
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R75054(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Starts the tall-row test fresh; when the short leaf has already run, this test fails for
        ' the same height and sill.
        bMatch = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R75055(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Short-row leaf for the third width band: 5618 for the shallower depth pair and 5765 for the
    ''' deeper pair.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R75054(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim FinalPrice As Single
        Select Case winProps.QV39_Frame_BaseJambDepthAnswer

            Case "5 1/2""", "5 3/8"""
                Dim CalcPriceMod As Single
                CalcPriceMod = 0
                CalcPriceMod = CalcPriceMod + 5618
                FinalPrice = CalcPriceMod
                winPMC.SetPriceModValue("Base Price", CalcPriceMod)
                ' Logged with identifier 75053; the deeper pair uses 75052.
                AddPricingHistory("Base Price", CalcPriceMod, iUnit, -1, -1, -1, "=", 75053, FinalPrice, False)
            Case "6 5/8""", "7 1/4"""
                Dim CalcPriceMod As Single
                CalcPriceMod = 0
                CalcPriceMod = CalcPriceMod + 5765
                FinalPrice = CalcPriceMod
                winPMC.SetPriceModValue("Base Price", CalcPriceMod)
                AddPricingHistory("Base Price", CalcPriceMod, iUnit, -1, -1, -1, "=", 75052, FinalPrice, False)
        End Select

    End Sub

    ''' <summary>
    ''' Tall-row leaf for the third width band: 9954 for the shallower depth pair and 10101 for the
    ''' deeper pair.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R75055(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim FinalPrice As Single
        Select Case winProps.QV39_Frame_BaseJambDepthAnswer

            Case "5 1/2""", "5 3/8"""
                Dim CalcPriceMod As Single
                CalcPriceMod = 0
                CalcPriceMod = CalcPriceMod + 9954
                FinalPrice = CalcPriceMod
                winPMC.SetPriceModValue("Base Price", CalcPriceMod)
                ' Logged with identifier 65267; the deeper pair uses 65266.
                AddPricingHistory("Base Price", CalcPriceMod, iUnit, -1, -1, -1, "=", 65267, FinalPrice, False)
            Case "6 5/8""", "7 1/4"""
                Dim CalcPriceMod As Single
                CalcPriceMod = 0
                CalcPriceMod = CalcPriceMod + 10101
                FinalPrice = CalcPriceMod
                winPMC.SetPriceModValue("Base Price", CalcPriceMod)
                AddPricingHistory("Base Price", CalcPriceMod, iUnit, -1, -1, -1, "=", 65266, FinalPrice, False)
        End Select

    End Sub

    ''' <summary>
    ''' Height router for the last width band, above 123.6875 up to 140. It applies the same short
    ''' and tall limits and calls the 75058 leaf for the short row and the 75059 leaf for the tall
    ''' row.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R65271(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bMatch As Boolean
        bMatch = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R75058(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' For a non-PVC sill the tall row starts just above 81.1875. For a PVC sill it starts
        ' above 81.5, tested further down.
        bMatch = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R75059(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Short-row leaf for the last width band: 7061 for the shallower depth pair and 7235 for the
    ''' deeper pair, 174 apart, the largest gap between depth pairs in these leaves.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R75058(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim FinalPrice As Single
        Select Case winProps.QV39_Frame_BaseJambDepthAnswer

            Case "5 1/2""", "5 3/8"""
                Dim CalcPriceMod As Single
                CalcPriceMod = 0
                CalcPriceMod = CalcPriceMod + 7061
                FinalPrice = CalcPriceMod
                winPMC.SetPriceModValue("Base Price", CalcPriceMod)
                ' History identifier 75057 here and 75056 for the deeper pair. As elsewhere, a
                ' depth answer outside both Cases records nothing.
                AddPricingHistory("Base Price", CalcPriceMod, iUnit, -1, -1, -1, "=", 75057, FinalPrice, False)
            Case "6 5/8""", "7 1/4"""
                Dim CalcPriceMod As Single
                CalcPriceMod = 0
                CalcPriceMod = CalcPriceMod + 7235
                FinalPrice = CalcPriceMod
                winPMC.SetPriceModValue("Base Price", CalcPriceMod)
                AddPricingHistory("Base Price", CalcPriceMod, iUnit, -1, -1, -1, "=", 75056, FinalPrice, False)
        End Select

    End Sub

End Class
