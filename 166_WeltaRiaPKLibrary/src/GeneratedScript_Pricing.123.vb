' Sets a window unit's "Base Price" price mod from its frame width, frame height, base jamb depth
' answer, product type and an "IsAllPVCSill" custom condition. Dispatcher methods test width or
' height bands and the product type, then call further dispatchers or leaf methods. Each leaf
' compares the jamb depth answer with fixed strings and writes one constant price into winPMC,
' logging each write with AddPricingHistory. The height dispatchers share a lazily computed,
' cached "IsAllPVCSill" result stored on winProps (CF_IsAllPVCSill, guarded by
' CFNotSet_IsAllPVCSill), so the custom condition runs at most once while that flag stays False.
Option Strict Off
Option Explicit On

Imports System.Math
Imports ZALDETIA.ProductLibrary.PKConfigure
Imports WeltaRia.PKCatalog.PowerBuilder
Imports WeltaRia.PKCatalog.PowerBuilder.PBPricing

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Leaf rule for one price band: sets Base Price to 14404 for the 5 3/8" or 5 1/2" jamb depth
    ''' answers, or to 14578 for 6 5/8" or 7 1/4". The two branches test different literals against
    ''' the same string, so at most one runs per call. If the answer matches none of the four
    ''' literals, or the jamb depth question is not visible, nothing is written or logged.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R79726(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'Rule 1.1.04.02.80003.1.1: Then: Use Base Jamb Depth = 5 3/8" or 5 1/2": Base Price = 14,404
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" AndAlso IsVisible(winProps.Q39_Frame_BaseJambDepth) OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" AndAlso IsVisible(winProps.Q39_Frame_BaseJambDepth) Then
            ' AndAlso binds tighter than OrElse, so the test above reads (answer is 5 3/8" and
            ' visible) or (answer is 5 1/2" and visible); the visibility check applies to both
            ' literals.
            Dim dPCERPrice As Single = 0.0
            Dim fOperationValue As Single = 0.0
            ' The price starts at zero and is increased by the rule constant, so it always equals
            ' that constant (14404 here); Single holds these whole numbers exactly.
            dPCERPrice += 14404
            ' The operation value is a copy of the price, so the history entry records the same
            ' figure in both the price and operation-value slots.
            fOperationValue = dPCERPrice
            ' The price mod is keyed by the literal "Base Price"; that key must match the one used
            ' in the history call below and in every other leaf method here.
            winPMC.SetPriceModValue("Base Price", dPCERPrice)
            ' Logs the write with the "=" operator, the unit index from the caller, and a numeric
            ' rule identifier that differs between the branches of each leaf.
            Me.AddPricingHistory("Base Price", dPCERPrice, iUnit, -1, -1, -1, "=", 79725, fOperationValue, False)
        End If

        'Rule 1.1.04.02.80003.1.2: Then: Use Base Jamb Depth = 6 5/8" or 7 1/4": Base Price = 14,578
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" AndAlso IsVisible(winProps.Q39_Frame_BaseJambDepth) OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" AndAlso IsVisible(winProps.Q39_Frame_BaseJambDepth) Then
            ' Second jamb depth group for this band: 6 5/8" or 7 1/4", again only when the
            ' question is visible, giving 14578.
            Dim dPCERPrice As Single = 0.0
            Dim fOperationValue As Single = 0.0
            dPCERPrice += 14578
            fOperationValue = dPCERPrice
            winPMC.SetPriceModValue("Base Price", dPCERPrice)
            Me.AddPricingHistory("Base Price", dPCERPrice, iUnit, -1, -1, -1, "=", 79727, fOperationValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Splits on frame height and the PVC-sill condition. The cutoff is 81.1875 for non-PVC sills
    ''' and 81.5 for PVC sills. Lower heights go to R79728 and higher heights to R79730. For a
    ''' visible height, exactly one of the two leaves is called, because the two tests below are
    ''' complements of each other. If the height is not visible, neither leaf runs and the custom
    ''' condition is never evaluated.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R64474(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Reused for both the first and second band tests. Each block sets it fresh from the
        ' height comparison before reading it.
        Dim bCondition As Boolean

        'Rule 1.1.04.02.10003.1.1: If:  Frame Height <= 81.1875: Then: Is All PVC Sill: Base Price = 9,932 
        bCondition = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        ' The first test passes only for a non-PVC sill at a height up to 81.1875. Before reading
        ' the sill flag, it makes sure the flag has been computed.
        If bCondition Then
            ' Lazy cache: the custom condition is evaluated only when the flag is still marked
            ' unset. After that, every method here that receives the same winProps reuses the
            ' stored value.
            If winProps.CFNotSet_IsAllPVCSill Then
                ' The condition is looked up by the name "IsAllPVCSill" and given the price mod
                ' container and this instance's price book ID.
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Inverted, because the 81.1875 cutoff applies only to sills that are not all PVC.
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' Reached when the height is above 81.1875 or the sill is all PVC. It retries with the
        ' wider 81.5 cutoff, which applies to PVC sills only.
        If Not bCondition Then
            ' Example: a PVC sill at height 81.25 fails the first test (Not True), then passes
            ' here because 81.25 <= 81.5. A non-PVC sill at 81.25 passes here too, but is rejected
            ' by the sill check below.
            bCondition = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' The sill flag is not inverted here. Only all-PVC sills qualify for the 81.5
                ' cutoff.
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        ' True for a non-PVC sill at a height up to 81.1875, or a PVC sill at a height up to 81.5.
        If bCondition Then
            ' Lower height band: the jamb depth leaf with prices 9932 and 10106.
            GeneratePriceMods_PB7_R79728(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        'Rule 1.1.04.02.10003.1.2: If:  Frame Height > 81.1875: Then: Is All PVC Sill: Base Price = 11,635 
        bCondition = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        ' Mirror of the first test. A non-PVC sill qualifies here when the height is above
        ' 81.1875.
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' A PVC sill qualifies only above 81.5. For example, a PVC sill at 81.25 fails both tests
        ' in this block, because it was already priced by the lower band.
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
        ' True for a non-PVC sill at a height above 81.1875, or a PVC sill at a height above 81.5.
        If bCondition Then
            GeneratePriceMods_PB7_R79730(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for the lower height band reached from R64474. It sets Base Price to 9932 for the 5
    ''' 3/8" or 5 1/2" answers, or 10106 for 6 5/8" or 7 1/4". Unlike R79726 and R79730, these tests
    ''' compare the answer string only, with no visibility check on the jamb depth question.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R79728(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'Rule 1.1.04.02.10003.1.3: Then: Use Base Jamb Depth = 5 3/8" or 5 1/2": Base Price = 9,932 
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            ' The price equals the rule constant, 9932. The same accumulate, copy, set and log
            ' steps run in every leaf.
            Dim dPCERPrice As Single = 0.0
            Dim fOperationValue As Single = 0.0
            dPCERPrice += 9932
            fOperationValue = dPCERPrice
            winPMC.SetPriceModValue("Base Price", dPCERPrice)
            Me.AddPricingHistory("Base Price", dPCERPrice, iUnit, -1, -1, -1, "=", 64475, fOperationValue, False)
        End If

        'Rule 1.1.04.02.10003.1.4: Then: Use Base Jamb Depth = 6 5/8" or 7 1/4": Base Price = 10,106
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim dPCERPrice As Single = 0.0
            Dim fOperationValue As Single = 0.0
            dPCERPrice += 10106
            fOperationValue = dPCERPrice
            winPMC.SetPriceModValue("Base Price", dPCERPrice)
            Me.AddPricingHistory("Base Price", dPCERPrice, iUnit, -1, -1, -1, "=", 64473, fOperationValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Leaf for the upper height band reached from R64474. It sets Base Price to 11635 or 11809,
    ''' using the same four jamb depth literals. Each pair of literals is gated by the question's
    ''' visibility, as in R79726.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R79730(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'Rule 1.1.04.02.90003.1.1: Then: Use Base Jamb Depth = 5 3/8" or 5 1/2": Base Price = 11,635 
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" AndAlso IsVisible(winProps.Q39_Frame_BaseJambDepth) OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" AndAlso IsVisible(winProps.Q39_Frame_BaseJambDepth) Then
            Dim dPCERPrice As Single = 0.0
            Dim fOperationValue As Single = 0.0
            dPCERPrice += 11635
            fOperationValue = dPCERPrice
            winPMC.SetPriceModValue("Base Price", dPCERPrice)
            Me.AddPricingHistory("Base Price", dPCERPrice, iUnit, -1, -1, -1, "=", 79729, fOperationValue, False)
        End If

        'Rule 1.1.04.02.90003.1.2: Then: Use Base Jamb Depth = 6 5/8" or 7 1/4": Base Price = 11,809 
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" AndAlso IsVisible(winProps.Q39_Frame_BaseJambDepth) OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" AndAlso IsVisible(winProps.Q39_Frame_BaseJambDepth) Then
            Dim dPCERPrice As Single = 0.0
            Dim fOperationValue As Single = 0.0
            dPCERPrice += 11809
            fOperationValue = dPCERPrice
            winPMC.SetPriceModValue("Base Price", dPCERPrice)
            Me.AddPricingHistory("Base Price", dPCERPrice, iUnit, -1, -1, -1, "=", 79731, fOperationValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Splits on frame width into two bands and forwards to the matching height dispatcher: (0,
    ''' 116.1875] goes to R64481 and (116.1875, 138.1875] goes to R64483. The bands do not overlap,
    ''' so at most one runs. A width of zero or less, a width above 138.1875, or a width that is not
    ''' visible leaves the price untouched.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R64480(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'Rule 1.1.04.02.10005.1.1: If:  Frame Width > 0 AND Frame Width <= 116.1875: Then: Is All PVC Sill: Base Price = 10,582 
        If winProps.DV5_FrameWidthValue > 0 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 116.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            ' Narrower width band: a height and sill split whose leaves price at 10582/10756
            ' (lower) or 15751/15925 (upper).
            GeneratePriceMods_PB7_R64481(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        'Rule 1.1.04.02.10005.1.2: If:  Frame Width > 116.1875 AND Frame Width <= 138.1875: Then: Is All PVC Sill: Base Price = 11,035 
        If winProps.DV5_FrameWidthValue > 116.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 138.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            ' Wider width band: a height and sill split whose leaves price at 11035/11209 (lower)
            ' or 13203/13377 (upper).
            GeneratePriceMods_PB7_R64483(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Same height and PVC-sill split as R64474, applied within the narrower width band. A non-PVC
    ''' sill up to 81.1875, or a PVC sill up to 81.5, goes to R82765. Anything visible above those
    ''' cutoffs goes to R82766. It shares the cached sill flag on winProps, so if R64474 already
    ''' computed it for this winProps, the flag is reused.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R64481(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bCondition As Boolean

        'Rule 1.1.04.02.10005.1.3: If:  Frame Height <= 81.1875: Then: Is All PVC Sill: Base Price = 10,582
        bCondition = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        ' First test: non-PVC sill at a height up to 81.1875, with the sill flag computed lazily
        ' if not yet set.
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
        ' Lower height band for this width: prices 10582 or 10756 depending on jamb depth.
        If bCondition Then
            GeneratePriceMods_PB7_R82765(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        'Rule 1.1.04.02.10005.1.4: If:  Frame Height > 81.1875: Then: Is All PVC Sill: Base Price = 15,751 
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
        ' Upper height band for this width: a non-PVC sill above 81.1875 or a PVC sill above 81.5,
        ' priced at 15751 or 15925.
        If bCondition Then
            GeneratePriceMods_PB7_R82766(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Leaf: Base Price is 10582 for the 5 3/8" or 5 1/2" answers and 10756 for 6 5/8" or 7 1/4".
    ''' It matches the answer string without checking the question's visibility, and writes nothing
    ''' for any other answer.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R82765(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'Rule 1.1.04.02.10005.1.5: Then: Use Base Jamb Depth = 5 3/8" or 5 1/2": Base Price = 10,582 
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim dPCERPrice As Single = 0.0
            Dim fOperationValue As Single = 0.0
            dPCERPrice += 10582
            fOperationValue = dPCERPrice
            winPMC.SetPriceModValue("Base Price", dPCERPrice)
            Me.AddPricingHistory("Base Price", dPCERPrice, iUnit, -1, -1, -1, "=", 64479, fOperationValue, False)
        End If

        'Rule 1.1.04.02.10005.1.6: Then: Use Base Jamb Depth = 6 5/8" or 7 1/4": Base Price = 10,756 
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim dPCERPrice As Single = 0.0
            Dim fOperationValue As Single = 0.0
            dPCERPrice += 10756
            fOperationValue = dPCERPrice
            winPMC.SetPriceModValue("Base Price", dPCERPrice)
            Me.AddPricingHistory("Base Price", dPCERPrice, iUnit, -1, -1, -1, "=", 64484, fOperationValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Leaf: Base Price is 15751 for the 5 3/8" or 5 1/2" answers and 15925 for 6 5/8" or 7 1/4".
    ''' It compares the answer string only.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R82766(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'Rule 1.1.04.02.90005.1.7: Then: Use Base Jamb Depth = 5 3/8" or 5 1/2": Base Price = 15,751 
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim dPCERPrice As Single = 0.0
            Dim fOperationValue As Single = 0.0
            dPCERPrice += 15751
            fOperationValue = dPCERPrice
            winPMC.SetPriceModValue("Base Price", dPCERPrice)
            Me.AddPricingHistory("Base Price", dPCERPrice, iUnit, -1, -1, -1, "=", 74938, fOperationValue, False)
        End If

        'Rule 1.1.04.02.90005.1.8: Then: Use Base Jamb Depth = 6 5/8" or 7 1/4": Base Price = 15,925 
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim dPCERPrice As Single = 0.0
            Dim fOperationValue As Single = 0.0
            dPCERPrice += 15925
            fOperationValue = dPCERPrice
            winPMC.SetPriceModValue("Base Price", dPCERPrice)
            Me.AddPricingHistory("Base Price", dPCERPrice, iUnit, -1, -1, -1, "=", 74939, fOperationValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Same height and PVC-sill split, applied within the wider width band (116.1875, 138.1875]. A
    ''' non-PVC sill up to 81.1875, or a PVC sill up to 81.5, goes to R82767. Visible heights above
    ''' those cutoffs go to R82768.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R64483(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bCondition As Boolean

        'Rule 1.1.04.02.10006.1.1: If:  Frame Height <= 81.1875: Then: Is All PVC Sill: Base Price = 11,035 
        bCondition = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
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
        ' Lower height band for the wider width: prices 11035 or 11209.
        If bCondition Then
            GeneratePriceMods_PB7_R82767(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        'Rule 1.1.04.02.10006.1.2: If:  Frame Height > 81.1875: Then: Is All PVC Sill: Base Price = 13,203 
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
        ' Upper height band for the wider width: prices 13203 or 13377.
        If bCondition Then
            GeneratePriceMods_PB7_R82768(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Leaf: Base Price is 11035 for the 5 3/8" or 5 1/2" answers and 11209 for 6 5/8" or 7 1/4".
    ''' It compares the answer string only.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R82767(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'Rule 1.1.04.02.10006.1.3: Then: Use Base Jamb Depth = 5 3/8" or 5 1/2": Base Price = 11,035 
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim dPCERPrice As Single = 0.0
            Dim fOperationValue As Single = 0.0
            dPCERPrice += 11035
            fOperationValue = dPCERPrice
            winPMC.SetPriceModValue("Base Price", dPCERPrice)
            Me.AddPricingHistory("Base Price", dPCERPrice, iUnit, -1, -1, -1, "=", 64482, fOperationValue, False)
        End If

        'Rule 1.1.04.02.10006.1.4: Then: Use Base Jamb Depth = 6 5/8" or 7 1/4": Base Price = 11,209 
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim dPCERPrice As Single = 0.0
            Dim fOperationValue As Single = 0.0
            dPCERPrice += 11209
            fOperationValue = dPCERPrice
            winPMC.SetPriceModValue("Base Price", dPCERPrice)
            Me.AddPricingHistory("Base Price", dPCERPrice, iUnit, -1, -1, -1, "=", 64485, fOperationValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Leaf: Base Price is 13203 for the 5 3/8" or 5 1/2" answers and 13377 for 6 5/8" or 7 1/4".
    ''' It compares the answer string only.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R82768(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'Rule 1.1.04.02.90006.1.5: Then: Use Base Jamb Depth = 5 3/8" or 5 1/2": Base Price = 13,203 
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            Dim dPCERPrice As Single = 0.0
            Dim fOperationValue As Single = 0.0
            dPCERPrice += 13203
            fOperationValue = dPCERPrice
            winPMC.SetPriceModValue("Base Price", dPCERPrice)
            Me.AddPricingHistory("Base Price", dPCERPrice, iUnit, -1, -1, -1, "=", 74940, fOperationValue, False)
        End If

        'Rule 1.1.04.02.90006.1.6: Then: Use Base Jamb Depth = 6 5/8" or 7 1/4": Base Price = 13,377 
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim dPCERPrice As Single = 0.0
            Dim fOperationValue As Single = 0.0
            dPCERPrice += 13377
            fOperationValue = dPCERPrice
            winPMC.SetPriceModValue("Base Price", dPCERPrice)
            Me.AddPricingHistory("Base Price", dPCERPrice, iUnit, -1, -1, -1, "=", 74941, fOperationValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Sets Base Price to a fixed 999998 on every call, with no test on the unit. The If True
    ''' wrapper keeps the same shape as the other leaves.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R63002(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'Rule 1.1.04.02.80701.1.1: Then: Base Price = 999,998
        If True Then
            Dim dPCERPrice As Single = 0.0
            Dim fOperationValue As Single = 0.0
            ' 999998 is well below the largest integer Single stores exactly, so the logged value
            ' is exactly 999998.
            dPCERPrice += 999998
            fOperationValue = dPCERPrice
            winPMC.SetPriceModValue("Base Price", dPCERPrice)
            Me.AddPricingHistory("Base Price", dPCERPrice, iUnit, -1, -1, -1, "=", 63648, fOperationValue, False)
        End If
    End Sub

    ''' <summary>
    ''' Routes on product type. Every type other than PT_WDMULL goes to R63003, and PT_WDMULL goes
    ''' to R63004. The two tests are complements, so exactly one branch runs on each call. Neither
    ''' branch sets a price here.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R62950(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'Rule 1.1.04.02.80704.1.1: If:  Mull Type != None: <<no calcaulation>>
        If winProps.iPType <> ProductTypes.PT_WDMULL Then
            ' Non-PT_WDMULL types continue to a further split by the three mull product types.
            GeneratePriceMods_PB7_R63003(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        'Rule 1.1.04.02.80704.1.2: If:  Mull Type = None: <<no calcaulation>>
        If winProps.iPType = ProductTypes.PT_WDMULL Then
            ' The PT_WDMULL case is handled by R63004.
            GeneratePriceMods_PB7_R63004(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Picks the width table by product type: PT_WD2MULL, PT_WD3MULL or PT_WD4MULL. Any other
    ''' product type reaching here matches none of the three and adds no price mod. Because iPType
    ''' holds a single value, at most one branch runs.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R63003(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'Rule 1.1.04.02.80704.1.3: If:  Mull Type = MH: <<no calcaulation>>
        If winProps.iPType = ProductTypes.PT_WD2MULL Then
            ' PT_WD2MULL uses the six-band width table in R64396.
            GeneratePriceMods_PB7_R64396(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        'Rule 1.1.04.02.80704.1.4: If:  Mull Type = MV: <<no calcaulation>>
        If winProps.iPType = ProductTypes.PT_WD3MULL Then
            ' PT_WD3MULL is priced by R64411.
            GeneratePriceMods_PB7_R64411(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        'Rule 1.1.04.02.80704.1.5: If:  Mull Type = FM: <<no calcaulation>>
        If winProps.iPType = ProductTypes.PT_WD4MULL Then
            ' PT_WD4MULL is priced by R64436.
            GeneratePriceMods_PB7_R64436(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Splits frame width into six contiguous, non-overlapping bands, each open at the bottom and
    ''' closed at the top, so at most one handler runs. The bands are (0, 59.375], (59.375, 70.375],
    ''' (70.375, 83.375], (83.375, 94.25], (94.25, 106.625] and (106.625, 120]. For example, a width
    ''' of exactly 70.375 falls in the second band and goes to R64400. Widths of zero or less, or
    ''' above 120, match no band.
    ''' </summary>
    <JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R64396(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'Rule 1.1.04.02.80705.1.1: If:  Frame Width <= 59.375 AND Frame Width > 0: Then: Base Price = 9,992 
        If winProps.DV5_FrameWidthValue <= 59.375 AndAlso winProps.DV5_FrameWidthValue > 0 Then
            ' Narrowest band. This test and the next two do not check width visibility, unlike the
            ' last three bands.
            GeneratePriceMods_PB7_R64397(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        'Rule 1.1.04.02.80705.1.2: If:  Frame Width > 59.375 AND Frame Width <= 70.375: Then: Base Price = 10,070 
        If winProps.DV5_FrameWidthValue > 59.375 AndAlso winProps.DV5_FrameWidthValue <= 70.375 Then
            ' Second band, (59.375, 70.375].
            GeneratePriceMods_PB7_R64400(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        'Rule 1.1.04.02.80705.1.3: If:  Frame Width > 70.375 AND Frame Width <= 83.375: Then: Base Price = 10,210 
        If winProps.DV5_FrameWidthValue > 70.375 AndAlso winProps.DV5_FrameWidthValue <= 83.375 Then
            GeneratePriceMods_PB7_R64404(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        'Rule 1.1.04.02.80705.1.4: If:  Frame Width > 83.375 AND Frame Width <= 94.25: Then: Base Price = 10,332 
        If winProps.DV5_FrameWidthValue > 83.375 AndAlso winProps.DV5_FrameWidthValue <= 94.25 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            ' Fourth band, (83.375, 94.25]. From this band on, the width question must also be
            ' visible.
            GeneratePriceMods_PB7_R64406(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        'Rule 1.1.04.02.80705.1.5: If:  Frame Width > 94.25 AND Frame Width <= 106.625: Then: Base Price = 10,426 
        If winProps.DV5_FrameWidthValue > 94.25 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 106.625 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            ' Fifth band, (94.25, 106.625]. The visibility check appears twice, but the result is
            ' the same as checking it once.
            GeneratePriceMods_PB7_R80358(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        'Rule 1.1.04.02.80705.1.6: If:  Frame Width > 106.625 AND Frame Width <= 120: Then: Base Price = 10,626 
        If winProps.DV5_FrameWidthValue <= 120 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue > 106.625 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            ' Last band. The operands are written upper bound first, but the band is still
            ' (106.625, 120], matching the rule comment.
            GeneratePriceMods_PB7_R80412(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
End Class
