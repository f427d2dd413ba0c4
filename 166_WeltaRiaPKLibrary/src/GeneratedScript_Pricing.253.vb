' Computes base price modifiers for one window in price book 9 by routing on its frame width,
' frame height, sill type, jamb depth, glass type and product type. Router methods test dimensions
' and pass control down to leaf methods. The leaves write a fixed or looked-up amount into the
' window's price mod container and log each write with AddPricingHistory. The all-PVC sill check
' is a custom condition whose answer is cached on winProps behind the CFNotSet_IsAllPVCSill flag,
' so every router here shares one evaluation per winProps object. Every method takes the same five
' arguments and passes them unchanged down the chain.
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Generated Functions"
    ''' <summary>
    ''' Splits on frame height with a limit that depends on the sill. The lower tier, R82695,
    ''' applies at 81.188 or less without an all-PVC sill, or at 81.5 or less with one. The upper
    ''' tier, R82696, applies above those same limits. If the height field is not visible, neither
    ''' tier runs. Example: height 81.3 with a PVC sill prices the lower tier, while 81.3 without
    ''' one prices the upper tier.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77528(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' First lower-tier test: only a visible height up to 81.188 gets past this line, and it
        ' then passes only when the sill is not all PVC.
        Dim bCondition As Boolean = winProps.DV3_FrameHeightValue <= 81.188! AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            'IsAllPVCSill()
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' Fallback for PVC sills: when the first test failed, the limit rises to 81.5 and the
        ' result now requires an all-PVC sill. A non-PVC window between 81.188 and 81.5 therefore
        ' ends false here.
        If Not bCondition Then
            bCondition = winProps.DV3_FrameHeightValue <= 81.5! AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bCondition Then
                'IsAllPVCSill()
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82695(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The upper tier mirrors the lower one with > in place of <=, so a visible height fires
        ' exactly one tier: non-PVC above 81.188, PVC above 81.5. bCondition is recomputed from
        ' scratch, so the lower tier's outcome does not carry over.
        bCondition = winProps.DV3_FrameHeightValue > 81.188! AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            'IsAllPVCSill()
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV3_FrameHeightValue > 81.5! AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bCondition Then
                'IsAllPVCSill()
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82696(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Lower-tier leaf: sets Base Price to a fixed amount chosen by the jamb depth answer, 5892 for
    ''' 5 1/2 or 5 3/8 inch and 6132 for 6 5/8 or 7 1/4 inch. For any other answer, including an
    ''' empty one, this method writes nothing.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82695(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'Select Case:  Frame Jamb Depth Value
        Dim fResult As Single
        ' Answers are compared as exact strings including the trailing inch mark, written as a
        ' doubled quote inside the literal, so any spacing or formatting difference fails to
        ' match.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            'Add to Price: Sliding Base Price
            fResult = 0
            ' Resetting fResult to 0 before adding makes the stored amount exactly the constant,
            ' independent of anything assigned earlier in the method.
            fResult += 5892
            ' fValue carries the same amount so the history entry records both the result and its
            ' source value. Each branch passes its own distinct number just before it.
            Dim fValue As Single = fResult
            winPMC.SetPriceModValue("Base Price", fResult)
            AddPricingHistory("Base Price", fResult, iUnit, -1, -1, -1, "=", 78375, fValue, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            'Add to Price: Sliding Base Price
            fResult = 0
            fResult += 6132
            Dim fValue As Single = fResult
            winPMC.SetPriceModValue("Base Price", fResult)
            AddPricingHistory("Base Price", fResult, iUnit, -1, -1, -1, "=", 78377, fValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Upper-tier leaf shaped like R82695 but with higher amounts: 9200 for the shallower jamb
    ''' depths and 9440 for the deeper ones, each logged with its own history number.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82696(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'Select Case:  Frame Jamb Depth Value
        Dim fResult As Single
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            'Add to Price: Sliding Base Price
            fResult = 0
            fResult += 9200
            Dim fValue As Single = fResult
            winPMC.SetPriceModValue("Base Price", fResult)
            AddPricingHistory("Base Price", fResult, iUnit, -1, -1, -1, "=", 78376, fValue, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            'Add to Price: Sliding Base Price
            fResult = 0
            fResult += 9440
            Dim fValue As Single = fResult
            winPMC.SetPriceModValue("Base Price", fResult)
            AddPricingHistory("Base Price", fResult, iUnit, -1, -1, -1, "=", 78378, fValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Splits on frame width into two bands. Above 0 up to 116.1875 goes to R77519, and above
    ''' 116.1875 up to 138.1875 goes to R77520. The bands do not overlap, so at most one runs. A
    ''' width of 0 or less, a width above 138.1875, or a hidden width field prices nothing here.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77255(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV9_FrameWidthValue > 0 AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue <= 116.1875! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            GeneratePriceMods_PB9_R77519(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.DV9_FrameWidthValue <= 138.1875! AndAlso IsVisible(winProps.D9_FrameWidthFree) AndAlso winProps.DV9_FrameWidthValue > 116.1875! AndAlso IsVisible(winProps.D9_FrameWidthFree) Then
            GeneratePriceMods_PB9_R77520(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Same sill-dependent height split as R77528, applied to the narrower width band, with the
    ''' lower tier sent to R82699 and the upper tier to R82700. Because the cached flag lives on
    ''' winProps, a sill answer computed by an earlier router is reused here without calling
    ''' CustomCondition again.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77519(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim bCondition As Boolean = winProps.DV3_FrameHeightValue <= 81.188! AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            'IsAllPVCSill()
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV3_FrameHeightValue <= 81.5! AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bCondition Then
                'IsAllPVCSill()
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82699(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Example: height 82 without a PVC sill passes here, because 82 exceeds 81.188 and the
        ' negated sill check is true, so R82700 runs.
        bCondition = winProps.DV3_FrameHeightValue > 81.188! AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            'IsAllPVCSill()
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV3_FrameHeightValue > 81.5! AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bCondition Then
                'IsAllPVCSill()
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82700(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Lower-tier leaf for the narrow band: 5880 for 5 3/8 or 5 1/2 inch jamb depth and 6074 for 6
    ''' 5/8 or 7 1/4 inch. The two answer sets are disjoint, so each call makes at most one write.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82699(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'Select Case:  Frame Jamb Depth Value
        Dim fResult As Single
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            'Add to Price: Sliding Base Price
            fResult = 0
            fResult += 5880
            Dim fValue As Single = fResult
            winPMC.SetPriceModValue("Base Price", fResult)
            AddPricingHistory("Base Price", fResult, iUnit, -1, -1, -1, "=", 78579, fValue, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            'Add to Price: Sliding Base Price
            fResult = 0
            fResult += 6074
            Dim fValue As Single = fResult
            winPMC.SetPriceModValue("Base Price", fResult)
            AddPricingHistory("Base Price", fResult, iUnit, -1, -1, -1, "=", 78581, fValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Upper-tier leaf for the narrow band: 8832 for the shallower jamb depths and 9026 for the
    ''' deeper ones.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82700(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'Select Case:  Frame Jamb Depth Value
        Dim fResult As Single
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            'Add to Price: Sliding Base Price
            fResult = 0
            fResult += 8832
            Dim fValue As Single = fResult
            winPMC.SetPriceModValue("Base Price", fResult)
            AddPricingHistory("Base Price", fResult, iUnit, -1, -1, -1, "=", 78580, fValue, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            'Add to Price: Sliding Base Price
            fResult = 0
            fResult += 9026
            Dim fValue As Single = fResult
            winPMC.SetPriceModValue("Base Price", fResult)
            AddPricingHistory("Base Price", fResult, iUnit, -1, -1, -1, "=", 78582, fValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Height split for the wider width band, with the same thresholds and sill handling as R77519,
    ''' routing the lower tier to R82697 and the upper tier to R82698.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77520(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim bCondition As Boolean = winProps.DV3_FrameHeightValue <= 81.188! AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            'IsAllPVCSill()
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV3_FrameHeightValue <= 81.5! AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bCondition Then
                'IsAllPVCSill()
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82697(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Example: height 81.4 with a PVC sill passes on height, but the negation makes it false.
        ' The fallback then needs more than 81.5 and also fails, so only R82697 above has run.
        bCondition = winProps.DV3_FrameHeightValue > 81.188! AndAlso IsVisible(winProps.D3_FrameHeightFree)
        If bCondition Then
            'IsAllPVCSill()
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = winProps.DV3_FrameHeightValue > 81.5! AndAlso IsVisible(winProps.D3_FrameHeightFree)
            If bCondition Then
                'IsAllPVCSill()
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82698(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Lower-tier leaf for the wide band: 6279 for the shallower jamb depths and 6519 for the
    ''' deeper ones.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82697(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'Select Case:  Frame Jamb Depth Value
        Dim fResult As Single
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            'Add to Price: Sliding Base Price
            fResult = 0
            fResult += 6279
            Dim fValue As Single = fResult
            winPMC.SetPriceModValue("Base Price", fResult)
            AddPricingHistory("Base Price", fResult, iUnit, -1, -1, -1, "=", 78583, fValue, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            'Add to Price: Sliding Base Price
            fResult = 0
            fResult += 6519
            Dim fValue As Single = fResult
            winPMC.SetPriceModValue("Base Price", fResult)
            AddPricingHistory("Base Price", fResult, iUnit, -1, -1, -1, "=", 78585, fValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Upper-tier leaf for the wide band: 9812 for the shallower jamb depths and 10052 for the
    ''' deeper ones, the largest fixed base amounts among the width and height leaves here.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82698(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        'Select Case:  Frame Jamb Depth Value
        Dim fResult As Single
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            'Add to Price: Sliding Base Price
            fResult = 0
            fResult += 9812
            Dim fValue As Single = fResult
            winPMC.SetPriceModValue("Base Price", fResult)
            AddPricingHistory("Base Price", fResult, iUnit, -1, -1, -1, "=", 78584, fValue, False)
        End If
        If winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            'Add to Price: Sliding Base Price
            fResult = 0
            fResult += 10052
            Dim fValue As Single = fResult
            winPMC.SetPriceModValue("Base Price", fResult)
            AddPricingHistory("Base Price", fResult, iUnit, -1, -1, -1, "=", 78586, fValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Sets Base Price unconditionally to 999998, then adds a V-Groove Glass modifier when the
    ''' glass answer matches exactly. The glass amount is stored under its own modifier name rather
    ''' than under Base Price.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77140(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim fResult As Single
        'Select Case:  Always Done
        If True Then
            'Add to Price: Sliding Base Price
            fResult = 0
            ' The If True block runs on every call, so this amount and its history entry do not
            ' depend on any window property.
            fResult += 999998
            Dim fValue As Single = fResult
            winPMC.SetPriceModValue("Base Price", fResult)
            AddPricingHistory("Base Price", fResult, iUnit, -1, -1, -1, "=", 78042, fValue, False)
        End If

        'Select Case:  Glass Type Answer
        If winProps.QV2_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon" Then
            'Add Price:
            fResult = winPMC.ContainingUnit.Width
            fResult = DataAccess.LookupPricingDim("Panel SL Ren S2 Glass VGroove", "0", fResult, 0, , m_iPriceBookID)
            Dim fValue As Single = fResult
            winPMC.SetPriceModValue("V-Groove Glass", fResult)
            AddPricingHistory("V-Groove Glass", fResult, iUnit, -1, -1, -1, "=", 78043, fValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Chooses a pricing path by product type: full transoms go to R77142 and every other type to
    ''' R77141. The two tests are exact complements, so exactly one path runs on each call.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77221(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If (winProps.iPType <> WeltaRia.ProductTypes.Transom_Full) Then
            GeneratePriceMods_PB9_R77141(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.iPType = WeltaRia.ProductTypes.Transom_Full) Then
            GeneratePriceMods_PB9_R77142(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

#End Region

End Class
