' Sets dimension-dependent base prices for PB7 windows by walking a tree of small methods. Routing
' methods test frame width, frame height, an all-PVC sill condition or a product type, and each
' one calls a child method. Leaf methods write a fixed amount into the window's PriceModContainer
' and log it with AddPricingHistory. The width band picks a height-routing method, and the height
' cutoff, which shifts with the sill condition, picks a pair of leaves. Inside a leaf, the jamb
' depth answer picks the amount. The sill condition is computed once and cached on winProps
' through CFNotSet_IsAllPVCSill, so later checks reuse the stored value.
Imports WeltaRia.VSAPKLibrary
Imports WeltaRia.Data
Imports WeltaRia

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Dimensional Variable Price Mods"

    ''' <summary>
    ''' Chooses between two base price leaves by frame height, and the cutoff depends on the sill. A
    ''' window with an all-PVC sill stays in the lower leaf up to 81.5, while any other window stays
    ''' there only up to 81.1875. For example, a height of 81.25 reaches R79702 with a PVC sill and
    ''' R79703 without one. For a visible height, exactly one leaf is called. If the height field is
    ''' hidden, neither leaf is called.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64337(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bCond As Boolean
        ' First test for the lower leaf. A height at or below 81.1875 qualifies here only for
        ' non-PVC sills. PVC sills fall through to the 81.5 test below.
        bCond = winProps.DV24_FrameHeightValue <= 81.1875F AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCond Then
            ' Evaluates the custom condition lazily, and only the first time. Clearing the flag
            ' marks the cached CF_IsAllPVCSill value as valid, so every later test in these
            ' methods skips the CustomCondition call.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCond = Not winProps.CF_IsAllPVCSill
        End If
        ' Reached for PVC sills at any height, and for non-PVC sills above 81.1875 or with a
        ' hidden height. Only a PVC sill at or below 81.5 can turn bCond true here.
        If Not bCond Then
            bCond = winProps.DV24_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCond Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCond = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCond Then GeneratePriceMods_PB7_R79702(wsProps, winProps, gaProps, winPMC, iUnit)
        ' The second half mirrors the first with > tests. A non-PVC height of exactly 81.1875, or
        ' a PVC height of exactly 81.5, therefore stays with the lower leaf and does not reach
        ' R79703.
        bCond = winProps.DV24_FrameHeightValue > 81.1875F AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCond Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCond = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCond Then
            ' Only a PVC sill above 81.5 can pass here. A PVC height between 81.1875 and 81.5
            ' fails both tests, because it was already priced by the lower leaf.
            bCond = winProps.DV24_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCond Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCond = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCond Then GeneratePriceMods_PB7_R79703(wsProps, winProps, gaProps, winPMC, iUnit)
    End Sub

    ''' <summary>
    ''' Leaf for the lower height band in the widest routing shown here. Sets Base Price to 8698 for
    ''' a 5 1/2 or 5 3/8 inch jamb and to 8871 for a 6 5/8 or 7 1/4 inch jamb. The answer must match
    ''' one of these four strings exactly. Any other answer sets no value and writes no history.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R79702(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim cp_RetVal, cp_Temp As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            ' cp_Temp starts at 0 and receives one fixed addend, so the value stored and the value
            ' logged as the result are the same amount.
            cp_Temp = 0
            cp_Temp = cp_Temp + 8698
            cp_RetVal = cp_Temp
            winPMC.SetPriceModValue("Base Price", cp_Temp)
            ' The history entry records the mod name, the amount, the unit index and a number that
            ' differs per branch. This lets each charge be traced to the branch that wrote it.
            AddPricingHistory("Base Price", cp_Temp, iUnit, -1, -1, -1, "=", 64338, cp_RetVal, False)
        End If
        ' This test cannot overlap the one above because the four answer strings are distinct, so
        ' at most one Base Price is written per call.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            cp_Temp = 0
            cp_Temp = cp_Temp + 8871
            cp_RetVal = cp_Temp
            winPMC.SetPriceModValue("Base Price", cp_Temp)
            AddPricingHistory("Base Price", cp_Temp, iUnit, -1, -1, -1, "=", 64336, cp_RetVal, False)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for the upper height band, reached from R64337. Uses the same jamb depth split as
    ''' R79702, with amounts of 10199 for the shallower jambs and 10373 for the deeper ones.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R79703(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim cp_RetVal, cp_Temp As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            cp_Temp = 0
            cp_Temp = cp_Temp + 10199
            cp_RetVal = cp_Temp
            winPMC.SetPriceModValue("Base Price", cp_Temp)
            AddPricingHistory("Base Price", cp_Temp, iUnit, -1, -1, -1, "=", 75024, cp_RetVal, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            cp_Temp = 0
            cp_Temp = cp_Temp + 10373
            cp_RetVal = cp_Temp
            winPMC.SetPriceModValue("Base Price", cp_Temp)
            AddPricingHistory("Base Price", cp_Temp, iUnit, -1, -1, -1, "=", 75025, cp_RetVal, False)
        End If
    End Sub

    ''' <summary>
    ''' Picks the width band. Widths above 0 up to 116.1875 go to R64604, and widths above 116.1875
    ''' up to 138.1875 go to R64607, so 116.1875 itself belongs to the narrower band. A width of 0
    ''' or less, a width above 138.1875, or a hidden width field calls neither method, and Base
    ''' Price is left unchanged here.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64603(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If (winProps.DV5_FrameWidthValue > 0 AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso (winProps.DV5_FrameWidthValue <= 116.1875F AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then GeneratePriceMods_PB7_R64604(wsProps, winProps, gaProps, winPMC, iUnit)
        If (winProps.DV5_FrameWidthValue <= 138.1875F AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso (winProps.DV5_FrameWidthValue > 116.1875F AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then GeneratePriceMods_PB7_R64607(wsProps, winProps, gaProps, winPMC, iUnit)
    End Sub

    ''' <summary>
    ''' Uses the same sill-dependent height split as R64337, sending the narrower width band to
    ''' R79704 or R79705. A change to the cutoffs or to the sill rule has to be repeated in all
    ''' three routing methods to keep them consistent.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64604(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bCond As Boolean
        ' For example, a height of 81.4 with a non-PVC sill fails this test, fails the PVC test
        ' below, and is then priced by R79705.
        bCond = winProps.DV24_FrameHeightValue <= 81.1875F AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCond Then
            ' Reuses the cached sill result if an earlier routing method already computed it for
            ' this window.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCond = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCond Then
            bCond = winProps.DV24_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCond Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCond = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCond Then GeneratePriceMods_PB7_R79704(wsProps, winProps, gaProps, winPMC, iUnit)
        ' The > 81.1875 and > 81.5 tests complement the <= tests above, so a visible height
        ' reaches exactly one of the two leaves.
        bCond = winProps.DV24_FrameHeightValue > 81.1875F AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCond Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCond = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCond Then
            bCond = winProps.DV24_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCond Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCond = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCond Then GeneratePriceMods_PB7_R79705(wsProps, winProps, gaProps, winPMC, iUnit)
    End Sub

    ''' <summary>
    ''' Lower height leaf for the narrower width band. Sets 9222 for a 5 3/8 or 5 1/2 inch jamb and
    ''' 9369 for a 6 5/8 or 7 1/4 inch jamb. The string tests are listed in the opposite order from
    ''' R79702 but match the same four answers.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R79704(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim cp_RetVal, cp_Temp As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            cp_Temp = 0
            cp_Temp = cp_Temp + 9222
            cp_RetVal = cp_Temp
            winPMC.SetPriceModValue("Base Price", cp_Temp)
            ' The history number is specific to this branch, so changing the amount leaves the
            ' trace pointing at the same branch.
            AddPricingHistory("Base Price", cp_Temp, iUnit, -1, -1, -1, "=", 64605, cp_RetVal, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            cp_Temp = 0
            cp_Temp = cp_Temp + 9369
            cp_RetVal = cp_Temp
            winPMC.SetPriceModValue("Base Price", cp_Temp)
            AddPricingHistory("Base Price", cp_Temp, iUnit, -1, -1, -1, "=", 64602, cp_RetVal, False)
        End If
    End Sub

    ''' <summary>
    ''' Upper height leaf for the narrower width band. Sets 10518 or 10665 using the same jamb depth
    ''' split.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R79705(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim cp_RetVal, cp_Temp As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            cp_Temp = 0
            cp_Temp = cp_Temp + 10518
            cp_RetVal = cp_Temp
            winPMC.SetPriceModValue("Base Price", cp_Temp)
            AddPricingHistory("Base Price", cp_Temp, iUnit, -1, -1, -1, "=", 75026, cp_RetVal, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            cp_Temp = 0
            cp_Temp = cp_Temp + 10665
            cp_RetVal = cp_Temp
            winPMC.SetPriceModValue("Base Price", cp_Temp)
            AddPricingHistory("Base Price", cp_Temp, iUnit, -1, -1, -1, "=", 75027, cp_RetVal, False)
        End If
    End Sub

    ''' <summary>
    ''' Height split for the wider band, from 116.1875 to 138.1875, with logic identical to R64604.
    ''' It leads to R79706 for the lower height band and R79707 for the upper one.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64607(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bCond As Boolean
        ' For example, a height of 81.5 with a PVC sill fails here but passes the 81.5 test below,
        ' so it is priced by R79706.
        bCond = winProps.DV24_FrameHeightValue <= 81.1875F AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCond Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCond = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCond Then
            bCond = winProps.DV24_FrameHeightValue <= 81.5F AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCond Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCond = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCond Then GeneratePriceMods_PB7_R79706(wsProps, winProps, gaProps, winPMC, iUnit)
        bCond = winProps.DV24_FrameHeightValue > 81.1875F AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCond Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCond = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCond Then
            bCond = winProps.DV24_FrameHeightValue > 81.5F AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCond Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCond = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCond Then GeneratePriceMods_PB7_R79707(wsProps, winProps, gaProps, winPMC, iUnit)
    End Sub

    ''' <summary>
    ''' Lower height leaf for the wider width band. Sets 9717 or 9891 depending on jamb depth.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R79706(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim cp_RetVal, cp_Temp As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            cp_Temp = 0
            cp_Temp = cp_Temp + 9717
            cp_RetVal = cp_Temp
            winPMC.SetPriceModValue("Base Price", cp_Temp)
            AddPricingHistory("Base Price", cp_Temp, iUnit, -1, -1, -1, "=", 64608, cp_RetVal, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            cp_Temp = 0
            cp_Temp = cp_Temp + 9891
            cp_RetVal = cp_Temp
            winPMC.SetPriceModValue("Base Price", cp_Temp)
            AddPricingHistory("Base Price", cp_Temp, iUnit, -1, -1, -1, "=", 64606, cp_RetVal, False)
        End If
    End Sub

    ''' <summary>
    ''' Upper height leaf for the wider width band. Sets 11356 or 11530. In each of the six leaves
    ''' here, the deeper jamb pair costs more than the shallower pair.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R79707(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim cp_RetVal, cp_Temp As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            cp_Temp = 0
            cp_Temp = cp_Temp + 11356
            cp_RetVal = cp_Temp
            winPMC.SetPriceModValue("Base Price", cp_Temp)
            AddPricingHistory("Base Price", cp_Temp, iUnit, -1, -1, -1, "=", 75028, cp_RetVal, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            cp_Temp = 0
            cp_Temp = cp_Temp + 11530
            cp_RetVal = cp_Temp
            winPMC.SetPriceModValue("Base Price", cp_Temp)
            AddPricingHistory("Base Price", cp_Temp, iUnit, -1, -1, -1, "=", 75029, cp_RetVal, False)
        End If
    End Sub

    ''' <summary>
    ''' Writes a Base Price of 999998 on every call. For one glass type it then adds a separate
    ''' width-priced glass charge.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R63035(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim cp_RetVal, cp_Temp As Single
        ' The constant condition makes this block run unconditionally. Any Base Price written
        ' earlier in the container is replaced.
        If True Then
            cp_Temp = 0
            cp_Temp = cp_Temp + 999998
            cp_RetVal = cp_Temp
            winPMC.SetPriceModValue("Base Price", cp_Temp)
            ' This call passes one argument fewer than the leaf methods above, so the final
            ' parameter takes its declared default.
            AddPricingHistory("Base Price", cp_Temp, iUnit, -1, -1, -1, "=", 64815, cp_RetVal)
        End If
        ' The glass answer must equal the full text exactly. Other glass types leave the V-Groove
        ' Glass mod untouched.
        If winProps.QV36_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon" Then
            ' The width comes from the unit that owns the container rather than from
            ' winProps.DV5_FrameWidthValue, so it is not tested against the frame-width visibility
            ' checks used above.
            cp_Temp = winPMC.ContainingUnit.Width
            ' Looks up the named pricing table by that width under the current price book. The
            ' result replaces cp_Temp, so the stored charge is the table value rather than the
            ' width.
            cp_Temp = DataAccess.LookupPricingDim("Panel SL Ren S2 Glass VGroove", "0", cp_Temp, 0, CType(0, WeltaRia.Data.PricingReturnCodes), m_iPriceBookID)
            cp_RetVal = cp_Temp
            ' Stored as its own price mod, so it sits alongside Base Price instead of being added
            ' into it.
            winPMC.SetPriceModValue("V-Groove Glass", cp_Temp)
            AddPricingHistory("V-Groove Glass", cp_Temp, iUnit, -1, -1, -1, "=", 63695, cp_RetVal)
        End If
    End Sub

    ''' <summary>
    ''' Splits by product type. Type 27 goes to R63040 and every other value goes to R63039, so
    ''' exactly one of them runs per call.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R62935(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.iPType <> 27 Then GeneratePriceMods_PB7_R63039(wsProps, winProps, gaProps, winPMC, iUnit)
        If winProps.iPType = 27 Then GeneratePriceMods_PB7_R63040(wsProps, winProps, gaProps, winPMC, iUnit)
    End Sub
#End Region
End Class
