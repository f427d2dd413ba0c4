' Prices a window by walking a tree of rule routines. One branch picks by which operating panels
' the exterior-view answer names, then by frame-width band, then by frame height with a cutoff
' that depends on whether the sill is all PVC. Each path ends in a leaf that sets the "Base Price"
' mod in winPMC to a flat amount chosen by base jamb depth. Every width or height test also
' requires the field to be visible, so a hidden field prices nothing along that path. The sill
' result is computed lazily and cached on winProps, and each price that is set is logged through
' AddPricingHistory with a rule number and iUnit.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Chooses between R80408 and R80409 by frame height, where the cutoff is 81.1875 for a sill
    ''' that is not all PVC and 81.5 for an all-PVC sill. When the height is visible exactly one of
    ''' the two runs; when it is hidden neither does. Example: height 81.3 with a PVC sill fails the
    ''' sill test of the first clause, then passes 81.3 &lt;= 81.5 with the sill flag, so R80408
    ''' runs. The same height without a PVC sill goes to R80409.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R80405(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' First clause of (height <= 81.1875 and not PVC) or (height <= 81.5 and PVC). AndAlso
        ' stops at a failed height comparison, so neither IsVisible nor the sill condition is
        ' evaluated in that case.
        Dim bCondition As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            ' Lazy cache: CustomCondition runs only the first time any clause needs the sill, and
            ' clearing the flag makes every later block reuse CF_IsAllPVCSill. Because the cache
            ' lives on winProps, a sill result set by an earlier routine for the same window is
            ' reused here too.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' A PVC sill turns this clause false, which hands the decision to the looser 81.5
            ' cutoff below.
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' Reached when the height is above 81.1875, is hidden, or the sill is PVC. For a non-PVC
        ' sill this second clause always ends False, because it requires the sill flag.
        If Not bCondition Then
            ' The sill value is only read after this comparison holds, so a height above 81.5
            ' never triggers CustomCondition from this clause.
            bCondition = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R80408(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Mirror test for the taller band: (height > 81.1875 and not PVC) or (height > 81.5 and
        ' PVC). While the height is visible this is the exact complement of the test above.
        bCondition = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' Example: a PVC sill at height 81.3 fails the first clause on the sill and then fails
        ' 81.3 > 81.5, so R80409 is skipped, matching R80408 having run above.
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R80409(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for the shorter band. It sets Base Price to 12128 for a 5 3/8 or 5 1/2 inch jamb answer
    ''' and to 12275 for 6 5/8 or 7 1/4, which is 147 more. Any other answer, including an empty
    ''' one, leaves Base Price alone and writes no history. The two tests match disjoint strings, so
    ''' at most one branch runs.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R80408(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The comparisons are against exact strings that include the trailing inch mark, so an
        ' answer written differently matches neither branch.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim fNewPrice As Single = 0
            Dim fOldPrice As Single = Nothing
            ' The amount does not depend on any earlier state: 0 + 12128 = 12128.
            fNewPrice = fNewPrice + 12128.0F
            ' The old-price argument to the history receives this same value, so the entry carries
            ' the amount twice.
            fOldPrice = fNewPrice
            winPMC.SetPriceModValue("Base Price", fNewPrice)
            ' The "=" string and rule number 80407 go into the history entry; the deeper-jamb
            ' branch below logs 80406 instead.
            AddPricingHistory("Base Price", fNewPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 80407, fOldPrice, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim fNewPrice As Single = 0
            Dim fOldPrice As Single = Nothing
            fNewPrice = fNewPrice + 12275.0F
            fOldPrice = fNewPrice
            winPMC.SetPriceModValue("Base Price", fNewPrice)
            AddPricingHistory("Base Price", fNewPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 80406, fOldPrice, False)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for the taller band, built the same way as R80408. It sets 13769 for the two shallower
    ''' jamb answers and 13916 for the two deeper ones, a 147 difference, and logs rule numbers
    ''' 80404 and 80403.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R80409(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim fNewPrice As Single = 0
            Dim fOldPrice As Single = Nothing
            fNewPrice = fNewPrice + 13769.0F
            fOldPrice = fNewPrice
            winPMC.SetPriceModValue("Base Price", fNewPrice)
            AddPricingHistory("Base Price", fNewPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 80404, fOldPrice, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim fNewPrice As Single = 0
            Dim fOldPrice As Single = Nothing
            fNewPrice = fNewPrice + 13916.0F
            fOldPrice = fNewPrice
            winPMC.SetPriceModValue("Base Price", fNewPrice)
            AddPricingHistory("Base Price", fNewPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 80403, fOldPrice, False)
        End If
    End Sub

    ''' <summary>
    ''' Dispatches on the exterior-view answer, and only while that question is visible. The
    ''' left-and-right and single-side three-lite answers go to R64613; the two center-panel answers
    ''' go to R64614. Because the answer is a single string, at most one call happens, and any other
    ''' answer prices nothing here.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R64455(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) OrElse
           (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) OrElse
           (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) Then
            GeneratePriceMods_PB7_R64613(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) OrElse
           (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) Then
            GeneratePriceMods_PB7_R64614(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Routes by frame width into four half-open bands: (0, 86.125], (86.125, 102.625], (102.625,
    ''' 122.125] and (122.125, 138.5]. A width exactly on a boundary, such as 86.125, belongs to the
    ''' lower band. A width of zero or less, above 138.5, or hidden reaches no band. Because the
    ''' bands do not overlap, at most one routine runs.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R64613(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV5_FrameWidthValue <= 86.125 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            ' The inner > 0 test keeps zero or negative widths out of the first band, since the
            ' outer test alone would accept them.
            If winProps.DV5_FrameWidthValue > 0 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
                GeneratePriceMods_PB7_R64456(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        If winProps.DV5_FrameWidthValue <= 102.625 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            If winProps.DV5_FrameWidthValue > 86.125 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
                GeneratePriceMods_PB7_R64462(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        ' The bounds are checked in the opposite order from the other bands, but the band is still
        ' (102.625, 122.125].
        If winProps.DV5_FrameWidthValue > 102.625 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            If winProps.DV5_FrameWidthValue <= 122.125 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
                GeneratePriceMods_PB7_R64472(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        ' Example: width 130 fails every earlier band and passes 130 <= 138.5 and 130 > 122.125,
        ' so only R64478 runs.
        If winProps.DV5_FrameWidthValue <= 138.5 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            If winProps.DV5_FrameWidthValue > 122.125 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
                GeneratePriceMods_PB7_R64478(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The height and sill split for widths up to 86.125. It uses the same 81.1875 non-PVC and 81.5
    ''' PVC cutoffs as R80405, sending shorter frames to R82757 and taller ones to R82758.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R64456(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bCondition As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' A non-PVC sill above 81.1875 ends False here, since this clause also needs the sill
        ' flag; such frames are priced by the taller-band block below.
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R82757(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' This complement of the block above goes to R82758, so a visible height picks exactly one
        ' of the two leaves.
        bCondition = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R82758(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for the narrowest band with shorter frames. It sets 7718 for the 5 3/8 or 5 1/2 inch
    ''' jamb and 7852 for 6 5/8 or 7 1/4, a difference of 134 rather than the 147 seen in the other
    ''' leaves. It logs rules 64457 and 64454, and any other jamb answer leaves the price unset.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R82757(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim fNewPrice As Single = 0
            Dim fOldPrice As Single = Nothing
            fNewPrice = fNewPrice + 7718.0F
            fOldPrice = fNewPrice
            winPMC.SetPriceModValue("Base Price", fNewPrice)
            AddPricingHistory("Base Price", fNewPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64457, fOldPrice, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim fNewPrice As Single = 0
            Dim fOldPrice As Single = Nothing
            fNewPrice = fNewPrice + 7852.0F
            fOldPrice = fNewPrice
            winPMC.SetPriceModValue("Base Price", fNewPrice)
            AddPricingHistory("Base Price", fNewPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64454, fOldPrice, False)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for the narrowest band with taller frames. It sets 11589 or 11736 by jamb depth and
    ''' logs rules 74930 and 74931.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R82758(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim fNewPrice As Single = 0
            Dim fOldPrice As Single = Nothing
            fNewPrice = fNewPrice + 11589.0F
            fOldPrice = fNewPrice
            winPMC.SetPriceModValue("Base Price", fNewPrice)
            AddPricingHistory("Base Price", fNewPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 74930, fOldPrice, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim fNewPrice As Single = 0
            Dim fOldPrice As Single = Nothing
            fNewPrice = fNewPrice + 11736.0F
            fOldPrice = fNewPrice
            winPMC.SetPriceModValue("Base Price", fNewPrice)
            AddPricingHistory("Base Price", fNewPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 74931, fOldPrice, False)
        End If
    End Sub

    ''' <summary>
    ''' The height and sill split for widths in (86.125, 102.625], with the same cutoffs as R64456.
    ''' Shorter frames go to R82759 and taller ones to R82760.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R64462(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bCondition As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' Covers a PVC sill between 81.1875 and 81.5, which still counts as shorter here.
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R82759(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The taller side of the split. A hidden height fails both clauses, so neither leaf runs
        ' and Base Price is not set by this routine.
        bCondition = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R82760(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for the second width band with shorter frames. It sets 8269 for the shallower jamb
    ''' answers and 8416 for the deeper ones, and logs rules 64461 and 64463.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R82759(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim fNewPrice As Single = 0
            Dim fOldPrice As Single = Nothing
            fNewPrice = fNewPrice + 8269.0F
            fOldPrice = fNewPrice
            winPMC.SetPriceModValue("Base Price", fNewPrice)
            AddPricingHistory("Base Price", fNewPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64461, fOldPrice, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim fNewPrice As Single = 0
            Dim fOldPrice As Single = Nothing
            fNewPrice = fNewPrice + 8416.0F
            fOldPrice = fNewPrice
            winPMC.SetPriceModValue("Base Price", fNewPrice)
            AddPricingHistory("Base Price", fNewPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64463, fOldPrice, False)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for the second width band with taller frames. It sets 9678 or 9825 by jamb depth and
    ''' logs rules 74932 and 74933.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R82760(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim fNewPrice As Single = 0
            Dim fOldPrice As Single = Nothing
            fNewPrice = fNewPrice + 9678.0F
            fOldPrice = fNewPrice
            winPMC.SetPriceModValue("Base Price", fNewPrice)
            AddPricingHistory("Base Price", fNewPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 74932, fOldPrice, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim fNewPrice As Single = 0
            Dim fOldPrice As Single = Nothing
            fNewPrice = fNewPrice + 9825.0F
            fOldPrice = fNewPrice
            winPMC.SetPriceModValue("Base Price", fNewPrice)
            AddPricingHistory("Base Price", fNewPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 74933, fOldPrice, False)
        End If
    End Sub

    ''' <summary>
    ''' The height and sill split for widths in (102.625, 122.125]. Shorter frames, as decided by
    ''' the sill-dependent cutoff, go to R82761, and taller ones go to R82763.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R64472(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bCondition As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' Example: a non-PVC sill at height 81.0 already passed above, so this block is skipped
        ' and R82761 runs.
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R82761(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The taller band again uses the complement test, so a visible height reaches exactly one
        ' of R82761 and R82763.
        bCondition = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB7_R82763(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for the third width band with shorter frames. It sets 9212 for a 5 3/8 or 5 1/2 inch
    ''' jamb and 9359 for 6 5/8 or 7 1/4, logging rules 64470 and 64467. Any other answer leaves
    ''' Base Price unchanged.
    ''' </summary>
    <JitInPKCaching()>
    Private Sub GeneratePriceMods_PB7_R82761(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim fNewPrice As Single = 0
            Dim fOldPrice As Single = Nothing
            fNewPrice = fNewPrice + 9212.0F
            fOldPrice = fNewPrice
            winPMC.SetPriceModValue("Base Price", fNewPrice)
            AddPricingHistory("Base Price", fNewPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64470, fOldPrice, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim fNewPrice As Single = 0
            Dim fOldPrice As Single = Nothing
            fNewPrice = fNewPrice + 9359.0F
            fOldPrice = fNewPrice
            winPMC.SetPriceModValue("Base Price", fNewPrice)
            AddPricingHistory("Base Price", fNewPrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64467, fOldPrice, False)
        End If
    End Sub

End Class
