' Computes a window unit's "Base Price" modifier from its frame width, frame height, sill
' condition and base jamb depth answer. GeneratePriceMods_PB7_R63166 picks one of four frame-width
' bands and calls that band's height method. Each height method evaluates the IsAllPVCSill custom
' condition at most once per winProps and calls one of two leaf methods, with a height cutoff that
' depends on the sill result. A leaf writes a fixed amount, chosen by jamb depth, into winPMC and
' records the same amount through AddPricingHistory. The cached sill result and its not-set flag
' on winProps are the only state the height methods share.
Option Strict Off
Option Explicit On

Partial Public Class GeneratedScript_Pricing
    Inherits WeltaRia.PKLibrary.NonCS_Pricing

            ''' <summary>
            ''' Leaf pattern: sets the Base Price from the base jamb depth answer alone. It sets
            ''' 10344 for 5 1/2 or 5 3/8 inch and 10518 for 6 5/8 or 7 1/4 inch. The answer is
            ''' compared as an exact string, so any other text, including an empty answer or
            ''' differently spaced fractions, matches neither branch and leaves winPMC and the
            ''' history untouched.
            ''' </summary>
            <WeltaRia.JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R75059(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
    ' Both locals are Single. Every constant added in these leaves is a whole number far below
    ' 2^24, so each is stored exactly.
    Dim dbRunningTotal As Single
    Dim dbBeforePrice As Single
    ' The two If blocks compare the same string against different literals, so at most one of them
    ' runs per call.
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then
        dbBeforePrice = 0
        ' Starting at 0 and adding the constant gives an absolute amount, not an adjustment of an
        ' earlier price. The running total is therefore just this amount.
        dbBeforePrice = dbBeforePrice + 10344
        dbRunningTotal = dbBeforePrice
        ' The same value goes to the modifier container and, with the "=" operator and this rule's
        ' identifier, to the pricing history. This keeps the stored modifier and its history entry
        ' equal.
        winPMC.SetPriceModValue("Base Price", dbBeforePrice)
        Me.AddPricingHistory("Base Price", dbBeforePrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 65270, dbRunningTotal, False)
    End If
    ' This is the deeper jamb group. It follows the same steps with a higher amount and its own
    ' history identifier.
    If( winProps.QV39_Frame_BaseJambDepthAnswer="6 5/8""" ) OrElse ( winProps.QV39_Frame_BaseJambDepthAnswer="7 1/4""" ) Then
     dbBeforePrice = 0
     dbBeforePrice = dbBeforePrice + 10518
     dbRunningTotal = dbBeforePrice
     winPMC.SetPriceModValue("Base Price", dbBeforePrice)
        Me.AddPricingHistory("Base Price", dbBeforePrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1,  "=", 65269, dbRunningTotal, False)
    End If
End Sub
            ''' <summary>
            ''' Routes the unit to a height method by frame width. The four bands have inclusive
            ''' upper bounds: (0, 89.125], (89.125, 105.625], (105.625, 125.125] and (125.125,
            ''' 141.5]. The bands do not overlap, so at most one callee runs. A width of 0 or less,
            ''' a width above 141.5, or a width input that IsVisible rejects calls nothing, and no
            ''' Base Price is set on this path. Example: 105.625 goes to R65275, while 105.63 goes
            ''' to R65280.
            ''' </summary>
            <WeltaRia.JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R63166(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
         ' Every band repeats the IsVisible test on the width input. A hidden width field
         ' therefore blocks all bands, even when DV5_FrameWidthValue holds a number.
         If ((winProps.DV5_FrameWidthValue<=89.125)AndAlso(IsVisible(winProps.D5_FrameWidthFree))) Then
            ' 118 Width < Or = 89 1/8
            If ((winProps.DV5_FrameWidthValue>0)AndAlso(IsVisible(winProps.D5_FrameWidthFree))) Then
                ' 119 Width > 0
                     Call GeneratePriceMods_PB7_R65274(wsProps, winProps, gaProps, winPMC, iUnit) ' 120
        End If
    End If
         ' The lower bound is strict here and the previous band's upper bound is inclusive, so a
         ' width of exactly 89.125 is priced by the first band only.
         If ((winProps.DV5_FrameWidthValue > 89.125) AndAlso (IsVisible(winProps.D5_FrameWidthFree))) Then
         ' 121 Width > 89 1/8
         If ((winProps.DV5_FrameWidthValue <= 105.625) AndAlso (IsVisible(winProps.D5_FrameWidthFree))) Then
            ' 122 Width < Or = 105 5/8
             Call GeneratePriceMods_PB7_R65275(wsProps, winProps, gaProps, winPMC, iUnit) ' 123
        End If
    End If
         ' The third band spans widths above 105.625 up to and including 125.125.
         If ((winProps.DV5_FrameWidthValue > 105.625) AndAlso (IsVisible(winProps.D5_FrameWidthFree))) Then
         ' 124 Width > 105 5/8
         If ((winProps.DV5_FrameWidthValue <= 125.125) AndAlso (IsVisible(winProps.D5_FrameWidthFree))) Then
            ' 125 Width < Or = 125 1/8
             Call GeneratePriceMods_PB7_R65280(wsProps, winProps, gaProps, winPMC, iUnit) ' 126
        End If
    End If
         ' This is the last band. Widths above 141.5 fall past it with no call.
         If ((winProps.DV5_FrameWidthValue > 125.125) AndAlso (IsVisible(winProps.D5_FrameWidthFree))) Then
         ' 127 Width > 125 1/8
         If ((winProps.DV5_FrameWidthValue <= 141.5) AndAlso (IsVisible(winProps.D5_FrameWidthFree))) Then
            ' 130 Width < Or = 141 1/2
             Call GeneratePriceMods_PB7_R65283(wsProps, winProps, gaProps, winPMC, iUnit) ' 129
        End If
    End If
End Sub
            ''' <summary>
            ''' Picks one of two Base Price leaves for the first width band by frame height. Without
            ''' an all-PVC sill, R75062 covers heights up to 81.1875 and R75063 covers heights above
            ''' that. With an all-PVC sill the cutoff moves to 81.5. Example: height 81.25 with an
            ''' all-PVC sill reaches R75062, while the same height without one reaches R75063. If
            ''' IsVisible rejects the height input, neither leaf runs.
            ''' </summary>
            <WeltaRia.JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R65274(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
    Dim bMatch As Boolean
    ' The first candidate for the lower leaf is a height at or under 81.1875 with no all-PVC sill.
    ' The sill condition is only looked up once a height test has passed.
    bMatch = ((winProps.DV24_FrameHeightValue <= 81.1875) AndAlso (IsVisible(winProps.D24_FrameHeightFree)))
    If bMatch Then
        ' 73 Height < Or = 81 3/16
        If (winProps.CFNotSet_IsAllPVCSill) Then
            ' 74 Missing Definition: IsAllPVCSill
            winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            ' Clearing the flag after storing the result lets later checks on this winProps reuse
            ' CF_IsAllPVCSill instead of calling CustomCondition again. This applies in this
            ' method and in the other height methods.
            winProps.CFNotSet_IsAllPVCSill = False
        End If
        ' 75 !IsAllPVCSill
        bMatch = Not winProps.CF_IsAllPVCSill
    End If
    ' This runs when the first candidate failed: the height was above 81.1875, the sill is all
    ' PVC, or the height input is hidden. The second candidate accepts heights up to 81.5, but
    ' only for an all-PVC sill.
    If Not bMatch Then
        bMatch = ((winProps.DV24_FrameHeightValue <= 81.5) AndAlso (IsVisible(winProps.D24_FrameHeightFree)))
        If bMatch Then
            ' 76 Height < Or = 81 1/2
            If (winProps.CFNotSet_IsAllPVCSill) Then
                ' 77 Missing Definition: IsAllPVCSill
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                ' The sill result may already be cached from the first candidate. In that case the
                ' flag is already False and this block is skipped.
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' 78 IsAllPVCSill
            bMatch = winProps.CF_IsAllPVCSill
        End If
    End If
    ' bMatch is now true for (height <= 81.1875 and not all-PVC) or (height <= 81.5 and all-PVC).
    If bMatch Then
        Call GeneratePriceMods_PB7_R75062(wsProps, winProps, gaProps, winPMC, iUnit) ' 79
    End If
    ' bMatch is recomputed from scratch, so the upper test does not depend on whether the lower
    ' leaf ran. For a visible height the upper conditions are the exact complement of the lower
    ' ones, so exactly one leaf runs.
    bMatch = ((winProps.DV24_FrameHeightValue > 81.1875) AndAlso (IsVisible(winProps.D24_FrameHeightFree)))
    If bMatch Then
        ' 86 Height > 81 3/16
        If (winProps.CFNotSet_IsAllPVCSill) Then
            ' 87 Missing Definition: IsAllPVCSill
            winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsAllPVCSill = False
        End If
        ' 88 !IsAllPVCSill
        bMatch = Not winProps.CF_IsAllPVCSill
    End If
    ' A non-PVC sill that already matched above skips this block. An all-PVC sill always reaches
    ' it, because Not CF_IsAllPVCSill is False.
    If Not bMatch Then
        ' For an all-PVC sill the upper leaf needs a height strictly above 81.5. For example, 81.3
        ' fails here and was priced by the lower leaf instead.
        bMatch = ((winProps.DV24_FrameHeightValue > 81.5) AndAlso (IsVisible(winProps.D24_FrameHeightFree)))
        If bMatch Then
            ' 89 Height > 81 1/2
            If (winProps.CFNotSet_IsAllPVCSill) Then
                ' 90 Missing Definition: IsAllPVCSill
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' 91 IsAllPVCSill
            bMatch = winProps.CF_IsAllPVCSill
        End If
    End If
    ' bMatch is now true for (height > 81.1875 and not all-PVC) or (height > 81.5 and all-PVC).
    If bMatch Then
        Call GeneratePriceMods_PB7_R75063(wsProps, winProps, gaProps, winPMC, iUnit) ' 92
    End If
End Sub
            ''' <summary>
            ''' This leaf serves the first width band at the lower height. It sets 4493 for the 5
            ''' 1/2 or 5 3/8 inch jamb and 4628 for the 6 5/8 or 7 1/4 inch jamb.
            ''' </summary>
            <WeltaRia.JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R75062(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
    Dim dbRunningTotal As Single
    Dim dbBeforePrice As Single
    ' Only an exact match of one of the four listed answers produces a price.
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then
        dbBeforePrice = 0
        dbBeforePrice = dbBeforePrice + 4493
        dbRunningTotal = dbBeforePrice
        winPMC.SetPriceModValue("Base Price", dbBeforePrice)
        Me.AddPricingHistory("Base Price", dbBeforePrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 75061, dbRunningTotal, False)
    End If
    If( winProps.QV39_Frame_BaseJambDepthAnswer="6 5/8""" ) OrElse ( winProps.QV39_Frame_BaseJambDepthAnswer="7 1/4""" ) Then
     dbBeforePrice = 0
     dbBeforePrice = dbBeforePrice + 4628
     dbRunningTotal = dbBeforePrice
     winPMC.SetPriceModValue("Base Price", dbBeforePrice)
        Me.AddPricingHistory("Base Price", dbBeforePrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1,  "=", 75060, dbRunningTotal, False)
    End If
End Sub
            ''' <summary>
            ''' This leaf serves the first width band at the upper height. It sets 7855 for the
            ''' shallower jamb group and 7989 for the deeper one, so the deeper jamb adds 134 here.
            ''' </summary>
            <WeltaRia.JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R75063(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
    Dim dbRunningTotal As Single
    Dim dbBeforePrice As Single
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then
        dbBeforePrice = 0
        dbBeforePrice = dbBeforePrice + 7855
        dbRunningTotal = dbBeforePrice
        winPMC.SetPriceModValue("Base Price", dbBeforePrice)
        Me.AddPricingHistory("Base Price", dbBeforePrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 65273, dbRunningTotal, False)
    End If
    ' The deeper jamb group has its own history identifier, separate from the shallower group's.
    If( winProps.QV39_Frame_BaseJambDepthAnswer="6 5/8""" ) OrElse ( winProps.QV39_Frame_BaseJambDepthAnswer="7 1/4""" ) Then
     dbBeforePrice = 0
     dbBeforePrice = dbBeforePrice + 7989
     dbRunningTotal = dbBeforePrice
     winPMC.SetPriceModValue("Base Price", dbBeforePrice)
        Me.AddPricingHistory("Base Price", dbBeforePrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1,  "=", 65272, dbRunningTotal, False)
    End If
End Sub
            ''' <summary>
            ''' This is the height selection for the second width band. The logic and the 81.1875
            ''' and 81.5 cutoffs match R65274, but the leaves are R75066 and R75067.
            ''' </summary>
            <WeltaRia.JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R65275(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
    Dim bMatch As Boolean
    bMatch = ((winProps.DV24_FrameHeightValue <= 81.1875) AndAlso (IsVisible(winProps.D24_FrameHeightFree)))
    If bMatch Then
        ' 93 Height < Or = 81 3/16
        If (winProps.CFNotSet_IsAllPVCSill) Then
            ' 94 Missing Definition: IsAllPVCSill
            winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsAllPVCSill = False
        End If
        ' 95 !IsAllPVCSill
        bMatch = Not winProps.CF_IsAllPVCSill
    End If
    ' This is the all-PVC fallback: a height up to 81.5 with an all-PVC sill still selects the
    ' lower leaf.
    If Not bMatch Then
        bMatch = ((winProps.DV24_FrameHeightValue <= 81.5) AndAlso (IsVisible(winProps.D24_FrameHeightFree)))
        If bMatch Then
            ' 96 Height < Or = 81 1/2
            If (winProps.CFNotSet_IsAllPVCSill) Then
                ' 97 Missing Definition: IsAllPVCSill
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' 98 IsAllPVCSill
            bMatch = winProps.CF_IsAllPVCSill
        End If
    End If
    If bMatch Then
        ' This is the lower-height leaf for widths over 89.125 up to 105.625.
        Call GeneratePriceMods_PB7_R75066(wsProps, winProps, gaProps, winPMC, iUnit) ' 99
    End If
    ' This is the upper test. It is independent of the lower call, and for a visible height it is
    ' its complement.
    bMatch = ((winProps.DV24_FrameHeightValue > 81.1875) AndAlso (IsVisible(winProps.D24_FrameHeightFree)))
    If bMatch Then
        ' 100 Height > 81 3/16
        If (winProps.CFNotSet_IsAllPVCSill) Then
            ' 101 Missing Definition: IsAllPVCSill
            winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsAllPVCSill = False
        End If
        ' 102 !IsAllPVCSill
        bMatch = Not winProps.CF_IsAllPVCSill
    End If
    If Not bMatch Then
        bMatch = ((winProps.DV24_FrameHeightValue > 81.5) AndAlso (IsVisible(winProps.D24_FrameHeightFree)))
        If bMatch Then
            ' 103 Height > 81 1/2
            If (winProps.CFNotSet_IsAllPVCSill) Then
                ' 104 Missing Definition: IsAllPVCSill
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' 105 IsAllPVCSill
            bMatch = winProps.CF_IsAllPVCSill
        End If
    End If
    If bMatch Then
        ' This is the upper-height leaf for the second width band.
        Call GeneratePriceMods_PB7_R75067(wsProps, winProps, gaProps, winPMC, iUnit) ' 106
    End If
End Sub
            ''' <summary>
            ''' This leaf serves the second width band at the lower height. It sets 4827 for the
            ''' shallower jamb group and 4974 for the deeper one.
            ''' </summary>
            <WeltaRia.JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R75066(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
    Dim dbRunningTotal As Single
    Dim dbBeforePrice As Single
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then
        dbBeforePrice = 0
        dbBeforePrice = dbBeforePrice + 4827
        dbRunningTotal = dbBeforePrice
        winPMC.SetPriceModValue("Base Price", dbBeforePrice)
        Me.AddPricingHistory("Base Price", dbBeforePrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 75065, dbRunningTotal, False)
    End If
    If( winProps.QV39_Frame_BaseJambDepthAnswer="6 5/8""" ) OrElse ( winProps.QV39_Frame_BaseJambDepthAnswer="7 1/4""" ) Then
     dbBeforePrice = 0
     ' Each leaf resets dbBeforePrice to 0 before adding, so the result never carries over from
     ' the other branch or an earlier call.
     dbBeforePrice = dbBeforePrice + 4974
     dbRunningTotal = dbBeforePrice
     winPMC.SetPriceModValue("Base Price", dbBeforePrice)
        Me.AddPricingHistory("Base Price", dbBeforePrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1,  "=", 75064, dbRunningTotal, False)
    End If
End Sub
            ''' <summary>
            ''' This leaf serves the second width band at the upper height. It sets 8536 for the
            ''' shallower jamb group and 8683 for the deeper one.
            ''' </summary>
            <WeltaRia.JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R75067(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
    Dim dbRunningTotal As Single
    Dim dbBeforePrice As Single
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then
        dbBeforePrice = 0
        dbBeforePrice = dbBeforePrice + 8536
        dbRunningTotal = dbBeforePrice
        ' The value is set under the "Base Price" name, the same name every leaf here uses.
        winPMC.SetPriceModValue("Base Price", dbBeforePrice)
        Me.AddPricingHistory("Base Price", dbBeforePrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 65263, dbRunningTotal, False)
    End If
    If( winProps.QV39_Frame_BaseJambDepthAnswer="6 5/8""" ) OrElse ( winProps.QV39_Frame_BaseJambDepthAnswer="7 1/4""" ) Then
     dbBeforePrice = 0
     dbBeforePrice = dbBeforePrice + 8683
     dbRunningTotal = dbBeforePrice
     winPMC.SetPriceModValue("Base Price", dbBeforePrice)
        Me.AddPricingHistory("Base Price", dbBeforePrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1,  "=", 65262, dbRunningTotal, False)
    End If
End Sub
            ''' <summary>
            ''' This is the height selection for the third width band, over 105.625 up to 125.125.
            ''' It uses the same sill-dependent cutoffs as the other bands and calls R75070 or
            ''' R75071.
            ''' </summary>
            <WeltaRia.JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R65280(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
    Dim bMatch As Boolean
    bMatch = ((winProps.DV24_FrameHeightValue <= 81.1875) AndAlso (IsVisible(winProps.D24_FrameHeightFree)))
    If bMatch Then
        ' 107 Height < Or = 81 3/16
        If (winProps.CFNotSet_IsAllPVCSill) Then
            ' 108 Missing Definition: IsAllPVCSill
            winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsAllPVCSill = False
        End If
        ' 109 !IsAllPVCSill
        bMatch = Not winProps.CF_IsAllPVCSill
    End If
    ' This block is reached when the height exceeds 81.1875, the sill is all PVC, or the height
    ' input is hidden.
    If Not bMatch Then
        bMatch = ((winProps.DV24_FrameHeightValue <= 81.5) AndAlso (IsVisible(winProps.D24_FrameHeightFree)))
        If bMatch Then
            ' 110 Height < Or = 81 1/2
            If (winProps.CFNotSet_IsAllPVCSill) Then
                ' 111 Missing Definition: IsAllPVCSill
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' 112 IsAllPVCSill
            bMatch = winProps.CF_IsAllPVCSill
        End If
    End If
    If bMatch Then
        ' This is the lower-height leaf for the third width band.
        Call GeneratePriceMods_PB7_R75070(wsProps, winProps, gaProps, winPMC, iUnit) ' 113
    End If
    bMatch = ((winProps.DV24_FrameHeightValue > 81.1875) AndAlso (IsVisible(winProps.D24_FrameHeightFree)))
    If bMatch Then
        ' 114 Height > 81 3/16
        If (winProps.CFNotSet_IsAllPVCSill) Then
            ' 115 Missing Definition: IsAllPVCSill
            winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsAllPVCSill = False
        End If
        ' 116 !IsAllPVCSill
        bMatch = Not winProps.CF_IsAllPVCSill
    End If
    If Not bMatch Then
        ' Only heights above 81.5 with an all-PVC sill match here. A non-PVC height above 81.1875
        ' was already matched by the first upper candidate.
        bMatch = ((winProps.DV24_FrameHeightValue > 81.5) AndAlso (IsVisible(winProps.D24_FrameHeightFree)))
        If bMatch Then
            ' 117 Height > 81 1/2
            If (winProps.CFNotSet_IsAllPVCSill) Then
                ' 118 Missing Definition: IsAllPVCSill
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' 119 IsAllPVCSill
            bMatch = winProps.CF_IsAllPVCSill
        End If
    End If
    If bMatch Then
        ' This is the upper-height leaf for the third width band.
        Call GeneratePriceMods_PB7_R75071(wsProps, winProps, gaProps, winPMC, iUnit) ' 120
    End If
End Sub
            ''' <summary>
            ''' This leaf serves the third width band at the lower height. It sets 5618 for the
            ''' shallower jamb group and 5765 for the deeper one.
            ''' </summary>
            <WeltaRia.JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R75070(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
    Dim dbRunningTotal As Single
    Dim dbBeforePrice As Single
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then
        dbBeforePrice = 0
        dbBeforePrice = dbBeforePrice + 5618
        dbRunningTotal = dbBeforePrice
        winPMC.SetPriceModValue("Base Price", dbBeforePrice)
        Me.AddPricingHistory("Base Price", dbBeforePrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 75069, dbRunningTotal, False)
    End If
    If( winProps.QV39_Frame_BaseJambDepthAnswer="6 5/8""" ) OrElse ( winProps.QV39_Frame_BaseJambDepthAnswer="7 1/4""" ) Then
     dbBeforePrice = 0
     dbBeforePrice = dbBeforePrice + 5765
     dbRunningTotal = dbBeforePrice
     winPMC.SetPriceModValue("Base Price", dbBeforePrice)
        Me.AddPricingHistory("Base Price", dbBeforePrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1,  "=", 75068, dbRunningTotal, False)
    End If
End Sub
            ''' <summary>
            ''' This leaf serves the third width band at the upper height. It sets 9954 for the
            ''' shallower jamb group and 10101 for the deeper one.
            ''' </summary>
            <WeltaRia.JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R75071(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
    Dim dbRunningTotal As Single
    Dim dbBeforePrice As Single
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then
        dbBeforePrice = 0
        dbBeforePrice = dbBeforePrice + 9954
        dbRunningTotal = dbBeforePrice
        winPMC.SetPriceModValue("Base Price", dbBeforePrice)
        ' The history call passes the running total, which equals the amount just set, because
        ' nothing else is added in this leaf.
        Me.AddPricingHistory("Base Price", dbBeforePrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 65279, dbRunningTotal, False)
    End If
    If( winProps.QV39_Frame_BaseJambDepthAnswer="6 5/8""" ) OrElse ( winProps.QV39_Frame_BaseJambDepthAnswer="7 1/4""" ) Then
     dbBeforePrice = 0
     dbBeforePrice = dbBeforePrice + 10101
     dbRunningTotal = dbBeforePrice
     winPMC.SetPriceModValue("Base Price", dbBeforePrice)
        Me.AddPricingHistory("Base Price", dbBeforePrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1,  "=", 65278, dbRunningTotal, False)
    End If
End Sub
            ''' <summary>
            ''' This is the height selection for the fourth and widest band, over 125.125 up to
            ''' 141.5. It follows the same cutoffs and calls R75074 or R75075.
            ''' </summary>
            <WeltaRia.JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R65283(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
    Dim bMatch As Boolean
    bMatch = ((winProps.DV24_FrameHeightValue <= 81.1875) AndAlso (IsVisible(winProps.D24_FrameHeightFree)))
    If bMatch Then
        ' 121 Height < Or = 81 3/16
        If (winProps.CFNotSet_IsAllPVCSill) Then
            ' 122 Missing Definition: IsAllPVCSill
            winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsAllPVCSill = False
        End If
        ' 123 !IsAllPVCSill
        bMatch = Not winProps.CF_IsAllPVCSill
    End If
    ' This is the all-PVC fallback for the lower leaf of the widest band.
    If Not bMatch Then
        bMatch = ((winProps.DV24_FrameHeightValue <= 81.5) AndAlso (IsVisible(winProps.D24_FrameHeightFree)))
        If bMatch Then
            ' 124 Height < Or = 81 1/2
            If (winProps.CFNotSet_IsAllPVCSill) Then
                ' 125 Missing Definition: IsAllPVCSill
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' 126 IsAllPVCSill
            bMatch = winProps.CF_IsAllPVCSill
        End If
    End If
    If bMatch Then
        ' This is the lower-height leaf for the widest band.
        Call GeneratePriceMods_PB7_R75074(wsProps, winProps, gaProps, winPMC, iUnit) ' 127
    End If
    bMatch = ((winProps.DV24_FrameHeightValue > 81.1875) AndAlso (IsVisible(winProps.D24_FrameHeightFree)))
    If bMatch Then
        ' 128 Height > 81 3/16
        If (winProps.CFNotSet_IsAllPVCSill) Then
            ' 129 Missing Definition: IsAllPVCSill
            winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsAllPVCSill = False
        End If
        ' 130 !IsAllPVCSill
        bMatch = Not winProps.CF_IsAllPVCSill
    End If
    If Not bMatch Then
        ' This upper candidate only matters for an all-PVC sill, which needs a height above 81.5.
        bMatch = ((winProps.DV24_FrameHeightValue > 81.5) AndAlso (IsVisible(winProps.D24_FrameHeightFree)))
        If bMatch Then
            ' 131 Height > 81 1/2
            If (winProps.CFNotSet_IsAllPVCSill) Then
                ' 132 Missing Definition: IsAllPVCSill
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' 133 IsAllPVCSill
            bMatch = winProps.CF_IsAllPVCSill
        End If
    End If
    If bMatch Then
        ' For a visible height, this call and the lower-leaf call above never both run.
        Call GeneratePriceMods_PB7_R75075(wsProps, winProps, gaProps, winPMC, iUnit) ' 134
    End If
End Sub
            ''' <summary>
            ''' This leaf serves the widest band at the lower height. It sets 7061 for the shallower
            ''' jamb group and 7235 for the deeper one.
            ''' </summary>
            <WeltaRia.JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R75074(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
    Dim dbRunningTotal As Single
    Dim dbBeforePrice As Single
    If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""") Then
        dbBeforePrice = 0
        dbBeforePrice = dbBeforePrice + 7061
        dbRunningTotal = dbBeforePrice
        winPMC.SetPriceModValue("Base Price", dbBeforePrice)
        Me.AddPricingHistory("Base Price", dbBeforePrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1, "=", 75073, dbRunningTotal, False)
    End If
    If( winProps.QV39_Frame_BaseJambDepthAnswer="6 5/8""" ) OrElse ( winProps.QV39_Frame_BaseJambDepthAnswer="7 1/4""" ) Then
     dbBeforePrice = 0
     ' In this leaf the deeper jamb group costs 174 more than the shallower group.
     dbBeforePrice = dbBeforePrice + 7235
     dbRunningTotal = dbBeforePrice
     winPMC.SetPriceModValue("Base Price", dbBeforePrice)
        Me.AddPricingHistory("Base Price", dbBeforePrice, iUnit, -1, CType(-1, WeltaRia.SubUnitTypes), -1,  "=", 75072, dbRunningTotal, False)
    End If
End Sub
End Class
