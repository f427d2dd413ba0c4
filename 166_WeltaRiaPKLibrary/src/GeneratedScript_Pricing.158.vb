' Works out price modifications for a window unit by walking a tree of rule methods, each of which
' tests configuration answers or dimensions on winProps before calling deeper rule methods or
' writing a value. Branch methods split on product type, frame width bands, or frame height
' combined with the IsAllPVCSill custom condition. Leaf methods write a fixed value under a named
' modifier into winPMC, then record the same value with its rule number through AddPricingHistory.
' The IsAllPVCSill result is cached on winProps through the CFNotSet_IsAllPVCSill flag, so every
' height split on the same window shares one evaluation of that condition.
Imports ZALDETIA.Resources
Imports ZALDETIA.Language

Partial Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

'NOTE: THIS CODE IS GENERATED!  DO NOT MODIFY MANUALLY!


    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R65246(ByVal wsProps As WindowSetInfo_PB7, _
        ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, _
        ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Taken together, the two tests send the unit to R75202 when the visible frame height is
        ' at most 81.1875 without an all-PVC sill, or at most 81.5 with one. For example, a height
        ' of 81.25 reaches R75202 only when the sill is all PVC. If the height field is not
        ' visible, neither this branch nor the next one fires.
        Dim bCondition As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            ' Lazy cache shared by every height split in this class: CustomCondition runs only
            ' when a height test has already passed and the flag is still set. Clearing the flag
            ' makes later checks on the same winProps reuse CF_IsAllPVCSill.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' A non-PVC sill settles the lower band here. A PVC sill leaves bCondition False so
            ' the wider 81.5 limit below is tried instead.
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' Also reached when the height exceeds 81.1875. The 81.5 limit then admits heights up to
        ' 81.5, but only for an all-PVC sill.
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
        ' Calls R75202 only when one of the two height limits matched.
        If bCondition Then
            ' Rule 75202
            GeneratePriceMods_PB7_R75202(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Complement of the split above, with the same sill-dependent thresholds, so a visible
        ' height sends the unit into exactly one of R75202 and R75203. For example, with a non-PVC
        ' sill, 81.25 lands here. With a PVC sill it lands here only above 81.5.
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
            ' Rule 75203
            GeneratePriceMods_PB7_R75203(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Leaf for the lower height band. It sets "Base Price" according to the base jamb depth
    ''' answer. The two answer pairs do not overlap, so at most one rule writes. Any other answer
    ''' leaves Base Price unset by this method.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R75202(ByVal wsProps As WindowSetInfo_PB7, _
        ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, _
        ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Rule 75201
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            ' The accumulator starts at zero and has one constant added to it. The result is a
            ' flat assignment rather than an increment of an earlier price.
            Dim dblPriceModValue As Single = 0.0
            dblPriceModValue += 10366
            Dim dblRuleBasePrice As Single = CSng(dblPriceModValue)
            ' The modifier is written into the container first, and the history entry then records
            ' the same value as both the modifier and the rule base price, tagged "=" with its
            ' rule number.
            winPMC.SetPriceModValue("Base Price", dblPriceModValue)
            AddPricingHistory("Base Price", _
              dblPriceModValue, iUnit, , , , "=", 75201, _
              dblRuleBasePrice, False)
        End If
        ' Rule 75200
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            ' Deeper jamb answers get a separate, slightly higher constant under the same modifier
            ' name.
            Dim dblPriceModValue As Single = 0.0
            dblPriceModValue += 10513
            Dim dblRuleBasePrice As Single = CSng(dblPriceModValue)
            winPMC.SetPriceModValue("Base Price", dblPriceModValue)
            AddPricingHistory("Base Price", _
              dblPriceModValue, iUnit, , , , "=", 75200, _
              dblRuleBasePrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Leaf for the taller band chosen in R65246. It has the same jamb-depth split and modifier
    ''' name as R75202 but larger constants.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R75203(ByVal wsProps As WindowSetInfo_PB7, _
        ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, _
        ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Rule 65244
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim dblPriceModValue As Single = 0.0
            dblPriceModValue += 15621
            Dim dblRuleBasePrice As Single = CSng(dblPriceModValue)
            winPMC.SetPriceModValue("Base Price", dblPriceModValue)
            AddPricingHistory("Base Price", _
              dblPriceModValue, iUnit, , , , "=", 65244, _
              dblRuleBasePrice, False)
        End If
        ' Rule 65243
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim dblPriceModValue As Single = 0.0
            dblPriceModValue += 15768
            Dim dblRuleBasePrice As Single = CSng(dblPriceModValue)
            winPMC.SetPriceModValue("Base Price", dblPriceModValue)
            AddPricingHistory("Base Price", _
              dblPriceModValue, iUnit, , , , "=", 65243, _
              dblRuleBasePrice, False)
        End If

    End Sub


    ''' <summary>
    ''' Same sill-dependent height split as R65246: at most 81.1875 (non-PVC) or 81.5 (PVC) goes to
    ''' R75206, and above those limits goes to R75207. It reads and fills the same IsAllPVCSill
    ''' cache on winProps.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R65249(ByVal wsProps As WindowSetInfo_PB7, _
        ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, _
        ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bCondition As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' The cached sill result decides whether the 81.1875 limit is final or whether the
            ' 81.5 limit must be tried.
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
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
            ' Rule 75206
            GeneratePriceMods_PB7_R75206(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' This upper-band test is the complement of the one above, so a visible height reaches
        ' exactly one of the two leaves.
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
            ' Rule 75207
            GeneratePriceMods_PB7_R75207(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Lower-band leaf for R65249. It sets Base Price from the jamb depth answer and does nothing
    ''' when the answer is outside both pairs.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R75206(ByVal wsProps As WindowSetInfo_PB7, _
        ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, _
        ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Rule 75205
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim dblPriceModValue As Single = 0.0
            dblPriceModValue += 11125
            Dim dblRuleBasePrice As Single = CSng(dblPriceModValue)
            winPMC.SetPriceModValue("Base Price", dblPriceModValue)
            AddPricingHistory("Base Price", _
              dblPriceModValue, iUnit, , , , "=", 75205, _
              dblRuleBasePrice, False)
        End If
        ' Rule 75204
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim dblPriceModValue As Single = 0.0
            dblPriceModValue += 11299
            Dim dblRuleBasePrice As Single = CSng(dblPriceModValue)
            winPMC.SetPriceModValue("Base Price", dblPriceModValue)
            AddPricingHistory("Base Price", _
              dblPriceModValue, iUnit, , , , "=", 75204, _
              dblRuleBasePrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Upper-band leaf for R65249. It uses the same jamb answer pairs, with each writing its own
    ''' constant into Base Price.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R75207(ByVal wsProps As WindowSetInfo_PB7, _
        ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, _
        ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Rule 65248
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim dblPriceModValue As Single = 0.0
            dblPriceModValue += 17459
            Dim dblRuleBasePrice As Single = CSng(dblPriceModValue)
            winPMC.SetPriceModValue("Base Price", dblPriceModValue)
            AddPricingHistory("Base Price", _
              dblPriceModValue, iUnit, , , , "=", 65248, _
              dblRuleBasePrice, False)
        End If
        ' Rule 65247
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim dblPriceModValue As Single = 0.0
            dblPriceModValue += 17633
            Dim dblRuleBasePrice As Single = CSng(dblPriceModValue)
            winPMC.SetPriceModValue("Base Price", dblPriceModValue)
            AddPricingHistory("Base Price", _
              dblPriceModValue, iUnit, , , , "=", 65247, _
              dblRuleBasePrice, False)
        End If

    End Sub


    ''' <summary>
    ''' Footlock and "D No Keylock" are always written as zero. Keylock is written as zero only for
    ''' the listed branding, lock and key answers. These zeros still create history entries, so the
    ''' rules show as applied even though they add nothing.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79582(ByVal wsProps As WindowSetInfo_PB7, _
        ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, _
        ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Rule 63613
        If True Then
            Dim dblPriceModValue As Single = 0.0
            Dim dblRuleBasePrice As Single = CSng(dblPriceModValue)
            winPMC.SetPriceModValue("Footlock", dblPriceModValue)
            AddPricingHistory("Footlock", _
              dblPriceModValue, iUnit, , , , "=", 63613, _
              dblRuleBasePrice, False)
        End If
        ' Rule 63614
        If winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance" _
            AndAlso winProps.QV40_Hardware_LockTypeAnswer = "Standard w/ ""D"" Backplate" _
            AndAlso winProps.QV20_Hardware_KeyedOptionAnswer = "No Key Lock" Then
            ' Unlike rule 81886 below, this test does not check visibility of the answered
            ' questions.
            Dim dblPriceModValue As Single = 0.0
            Dim dblRuleBasePrice As Single = CSng(dblPriceModValue)
            winPMC.SetPriceModValue("Keylock", dblPriceModValue)
            AddPricingHistory("Keylock", _
              dblPriceModValue, iUnit, , , , "=", 63614, _
              dblRuleBasePrice, False)
        End If
        ' Rule 63616
        If True Then
            ' Unconditional, so "D No Keylock" is set to zero even when the keylock answers would
            ' call for a charge.
            Dim dblPriceModValue As Single = 0.0
            Dim dblRuleBasePrice As Single = CSng(dblPriceModValue)
            winPMC.SetPriceModValue("D No Keylock", dblPriceModValue)
            AddPricingHistory("D No Keylock", _
              dblPriceModValue, iUnit, , , , "=", 63616, _
              dblRuleBasePrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Dispatches on product type first. Because iPType holds one value, at most one of the three
    ''' sub-rule methods runs. The Nail Fin and keylock rules below are then checked independently
    ''' of product type.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R81888(ByVal wsProps As WindowSetInfo_PB7, _
        ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, _
        ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' For this product type, sizing is delegated to the width-band method R81948.
        If winProps.iPType = ProductTypes.FloorRail Then
            ' Rule 81948
            GeneratePriceMods_PB7_R81948(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.iPType = ProductTypes.Fin Then
            ' Rule 81949
            GeneratePriceMods_PB7_R81949(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.iPType = ProductTypes.Jamb Then
            ' Rule 81950
            GeneratePriceMods_PB7_R81950(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Rule 81905
        If winProps.DV5_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso _
            winProps.QV12_Frame_BrickmouldorNailFinAnswer = "Nail Fin Only" AndAlso IsVisible(winProps.Q12_Frame_BrickmouldorNailFin) Then
            ' A flat 100 is written under "Nail Fin" when the visible frame width is at most
            ' 70.375 and a visible nail-fin question says "Nail Fin Only". A width of 70.5 or a
            ' hidden question skips it.
            Dim dblPriceModValue As Single = 0.0
            dblPriceModValue += 100
            Dim dblRuleBasePrice As Single = CSng(dblPriceModValue)
            winPMC.SetPriceModValue("Nail Fin", dblPriceModValue)
            AddPricingHistory("Nail Fin", _
              dblPriceModValue, iUnit, , , , "=", 81905, _
              dblRuleBasePrice, False)
        End If
        ' Rule 81886
        If winProps.QV40_Hardware_LockTypeAnswer = "Standard w/ ""D"" Backplate" AndAlso IsVisible(winProps.Q40_Hardware_LockType) AndAlso _
            winProps.QV20_Hardware_KeyedOptionAnswer = "With Keylock" AndAlso IsVisible(winProps.Q20_Hardware_KeyedOption) Then
            ' Both hardware questions must be visible and answered as shown. The doubled quotes
            ' are VB escapes for a literal quote inside the answer text.
            Dim dblPriceModValue As Single = 0.0
            dblPriceModValue += 120
            Dim dblRuleBasePrice As Single = CSng(dblPriceModValue)
            winPMC.SetPriceModValue("D With Keylock", dblPriceModValue)
            AddPricingHistory("D With Keylock", _
              dblPriceModValue, iUnit, , , , "=", 81886, _
              dblRuleBasePrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Picks one width band, each open at the bottom and closed at the top: (0, 59.375], (59.375,
    ''' 70.375], (70.375, 83.375], (83.375, 94.25], (94.25, 106.625], (106.625, 126.125]. Widths of
    ''' zero or less, widths above 126.125, or a hidden width field match no band.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R81948(ByVal wsProps As WindowSetInfo_PB7, _
        ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, _
        ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Visibility is tested twice with the same field. Only the width bounds matter for the
        ' result. For example, 59.375 falls in this band, while 59.5 goes to R81954.
        If winProps.DV5_FrameWidthValue > 0.0 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso _
                winProps.DV5_FrameWidthValue <= 59.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            ' Rule 81953
            GeneratePriceMods_PB7_R81953(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' A width of exactly 70.375 lands here, because this band's upper bound is inclusive.
        If winProps.DV5_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso _
                winProps.DV5_FrameWidthValue > 59.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            ' Rule 81954
            GeneratePriceMods_PB7_R81954(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' For example, 80 satisfies 70.375 < 80 <= 83.375 and goes to R81956.
        If winProps.DV5_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso _
                winProps.DV5_FrameWidthValue <= 83.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            ' Rule 81956
            GeneratePriceMods_PB7_R81956(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.DV5_FrameWidthValue > 83.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso _
                winProps.DV5_FrameWidthValue <= 94.25 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            ' Rule 81957
            GeneratePriceMods_PB7_R81957(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.DV5_FrameWidthValue > 94.25 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso _
                winProps.DV5_FrameWidthValue <= 106.625 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            ' Rule 82587
            GeneratePriceMods_PB7_R82587(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' This is the top band. Nothing in this method handles widths beyond 126.125.
        If winProps.DV5_FrameWidthValue > 106.625 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso _
                winProps.DV5_FrameWidthValue <= 126.125 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            ' Rule 82590
            GeneratePriceMods_PB7_R82590(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Applies the same sill-dependent height split as R65246 within the narrowest width band.
    ''' Lower heights go to R82273 and taller ones to R82300.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R81953(ByVal wsProps As WindowSetInfo_PB7, _
        ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, _
        ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' It shares the IsAllPVCSill cache, so if an earlier split already evaluated the condition
        ' on this winProps, no new CustomCondition call is made here.
        Dim bCondition As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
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
            ' Rule 82273
            GeneratePriceMods_PB7_R82273(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Complementary upper band: above 81.1875 without a PVC sill, or above 81.5 with one.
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
            ' Rule 82300
            GeneratePriceMods_PB7_R82300(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub

    ''' <summary>
    ''' Base Price leaf for the narrow width and lower height. It uses the same jamb answer pairs as
    ''' the other leaves, with smaller constants.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R82273(ByVal wsProps As WindowSetInfo_PB7, _
        ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, _
        ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Rule 81904
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim dblPriceModValue As Single = 0.0
            dblPriceModValue += 5782
            Dim dblRuleBasePrice As Single = CSng(dblPriceModValue)
            winPMC.SetPriceModValue("Base Price", dblPriceModValue)
            AddPricingHistory("Base Price", _
              dblPriceModValue, iUnit, , , , "=", 81904, _
              dblRuleBasePrice, False)
        End If
        ' Rule 82314
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim dblPriceModValue As Single = 0.0
            dblPriceModValue += 5897
            Dim dblRuleBasePrice As Single = CSng(dblPriceModValue)
            winPMC.SetPriceModValue("Base Price", dblPriceModValue)
            AddPricingHistory("Base Price", _
              dblPriceModValue, iUnit, , , , "=", 82314, _
              dblRuleBasePrice, False)
        End If

    End Sub

    ''' <summary>
    ''' Base Price leaf for the narrow width and taller height. If the jamb answer matches neither
    ''' pair, no Base Price is written and no history is added.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R82300(ByVal wsProps As WindowSetInfo_PB7, _
        ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, _
        ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Rule 82272
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim dblPriceModValue As Single = 0.0
            dblPriceModValue += 8979
            Dim dblRuleBasePrice As Single = CSng(dblPriceModValue)
            winPMC.SetPriceModValue("Base Price", dblPriceModValue)
            AddPricingHistory("Base Price", _
              dblPriceModValue, iUnit, , , , "=", 82272, _
              dblRuleBasePrice, False)
        End If
        ' Rule 82315
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim dblPriceModValue As Single = 0.0
            dblPriceModValue += 9114
            Dim dblRuleBasePrice As Single = CSng(dblPriceModValue)
            winPMC.SetPriceModValue("Base Price", dblPriceModValue)
            AddPricingHistory("Base Price", _
              dblPriceModValue, iUnit, , , , "=", 82315, _
              dblRuleBasePrice, False)
        End If

    End Sub

End Class 'GeneratedScript_Pricing
