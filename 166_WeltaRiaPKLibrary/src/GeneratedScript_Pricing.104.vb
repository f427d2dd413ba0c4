' Sets a window's "Base Price" price mod in winPMC from its frame width, frame height, a sill
' custom condition and its base jamb depth answer. GeneratePriceMods_PB7_R64612 places the frame
' width in one of four bands and calls that band's method. That method picks one of two price
' methods by frame height, with a cutoff of 81.1875 normally and 81.5 when the IsAllPVCSill custom
' condition holds. Each price method writes a fixed amount chosen by the jamb depth answer and
' records it through AddPricingHistory. The IsAllPVCSill result is cached on winProps behind the
' CFNotSet_IsAllPVCSill flag, so once it has been set, later checks reuse it instead of calling
' CustomCondition again; wsProps and gaProps are only passed along and never read here.
Option Strict Off
Option Explicit On


Imports System
Imports System.Security
Imports ZALDETIA.Contracts
Imports ZALDETIA.DataServiceProxy
Imports ZALDETIA.Contracts.Common
Imports ZALDETIA.DataServiceProxy.Common

Imports Microsoft.VisualBasic
Imports System.IO.MemoryStream
Imports OPTANonCS

Imports ZALDETIA.Services
Imports ZALDETIA.Services.DataTypes
Imports ZALDETIA.Services.PriceForwarder.Contracts



Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Range PriceMods"

    ''' <summary>
    ''' Price method: sets Base Price to 9357 for a jamb depth answer of 5 3/8" or 5 1/2" and to
    ''' 9531 for 6 5/8" or 7 1/4". Any other answer, an empty one included, matches neither branch
    ''' and leaves whatever Base Price winPMC already holds.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79667(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Code gen for Pattern 7 variables
        Dim varMyPrice As Single

        ' The answer must equal one of the literals, inch mark included. The two pairs share no
        ' value, so at most one of the two branches in this method runs for a given answer.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
        winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            ' The price restarts from zero in every branch, so the result is just the constant (0
            ' + 9357 = 9357), whatever an earlier branch or call computed.
            varMyPrice = 0.0!
            varMyPrice = varMyPrice + 9357.0!

            ' varOldPrice is captured after the price has been computed, so the new and old values
            ' passed to AddPricingHistory are the same number.
            Dim varOldPrice As Single = varMyPrice
            winPMC.SetPriceModValue("Base Price", varMyPrice)
            ' Logs the assignment with the "=" label and a number specific to this branch; the
            ' other branch passes a different number.
            AddPricingHistory("Base Price", varMyPrice, iUnit, , , , "=", 74956, varOldPrice)
        End If
        ' A separate If rather than ElseIf; because the answer pairs are disjoint, the outcome is
        ' the same either way.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
                winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            varMyPrice = 0.0!
            varMyPrice = varMyPrice + 9531.0!

            Dim varOldPrice As Single = varMyPrice
            winPMC.SetPriceModValue("Base Price", varMyPrice)
            AddPricingHistory("Base Price", varMyPrice, iUnit, , , , "=", 74957, varOldPrice)
        End If
    End Sub

    ''' <summary>
    ''' Width dispatcher: calls at most one band method, and only when IsVisible reports the width
    ''' field as visible. The bands are (0, 89.125], (89.125, 105.625], (105.625, 125.125] and
    ''' (125.125, 141.5]. They meet without overlapping, so 105.625 goes to R64376 and 105.63 to
    ''' R64382. A width of 0 or less, a width above 141.5, or a width field that is not visible adds
    ''' no price.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R64612(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Code gen for Pattern 1 variables

        Dim bEval As Boolean
        ' Upper bound of the first band only; the lower bound is applied by the next statement,
        ' which ANDs onto bEval.
        If (winProps.DV5_FrameWidthValue <= 89.125) AndAlso _
                    IsVisible(winProps.D5_FrameWidthFree) Then
            bEval = True
        Else
            bEval = False
        End If

        ' A width of 0 or below fails here, so it never reaches R62993 even though it passes the
        ' upper bound.
        bEval = bEval AndAlso ( _
                      (winProps.DV5_FrameWidthValue > 0) AndAlso _
                      IsVisible(winProps.D5_FrameWidthFree) _
                     )

        ' Example: a visible width of 60 passes both halves, so the height split for the narrowest
        ' band runs.
        If bEval Then
            ' Code gen for Pattern 6 variables
            GeneratePriceMods_PB7_R62993(wsProps, winProps, gaProps, _
                                      winPMC, iUnit)
        End If

        ' bEval is rebuilt from scratch for each band, so the first band's result does not carry
        ' over. A width of 100 passes both halves here and calls R64376.
        bEval = (winProps.DV5_FrameWidthValue > 89.125) AndAlso _
                IsVisible(winProps.D5_FrameWidthFree)

        bEval = bEval AndAlso ( _
                      (winProps.DV5_FrameWidthValue <= 105.625) AndAlso _
                      IsVisible(winProps.D5_FrameWidthFree) _
                     )

        If bEval Then
            ' Code gen for Pattern 6 variables
            GeneratePriceMods_PB7_R64376(wsProps, winProps, gaProps, _
                                      winPMC, iUnit)
        End If

        ' Third band: 105.625 < width <= 125.125. For example, a width of 120 calls R64382.
        bEval = (winProps.DV5_FrameWidthValue > 105.625) AndAlso _
                IsVisible(winProps.D5_FrameWidthFree)

        bEval = bEval AndAlso ( _
                      (winProps.DV5_FrameWidthValue <= 125.125) AndAlso _
                      IsVisible(winProps.D5_FrameWidthFree) _
                     )

        If bEval Then
            ' Code gen for Pattern 6 variables
            GeneratePriceMods_PB7_R64382(wsProps, winProps, gaProps, _
                                      winPMC, iUnit)
        End If

        ' The fourth band tests its upper bound first and its lower bound second; the order does
        ' not change the result. Widths above 141.5 match no band at all.
        bEval = (winProps.DV5_FrameWidthValue <= 141.5) AndAlso _
                IsVisible(winProps.D5_FrameWidthFree)

        bEval = bEval AndAlso ( _
                      (winProps.DV5_FrameWidthValue > 125.125) AndAlso _
                      IsVisible(winProps.D5_FrameWidthFree) _
                     )

        If bEval Then
            ' Code gen for Pattern 6 variables
            GeneratePriceMods_PB7_R64384(wsProps, winProps, gaProps, _
                                      winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Height split for the narrowest width band: R79668 prices the lower height range and R79669
    ''' the upper one. Without IsAllPVCSill, heights up to 81.1875 count as lower; with it, heights
    ''' up to 81.5 do. Example: a height of 81.3 goes to R79669 when the condition is false and to
    ''' R79668 when it is true. If the height field is not visible, neither method is called and
    ''' CustomCondition is never evaluated.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R62993(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Code gen for Pattern 1 variables

        Dim bEval As Boolean
        ' First half of the lower test: height at most 81.1875. The sill condition is applied
        ' right after.
        If (winProps.DV24_FrameHeightValue <= 81.1875) AndAlso _
                    IsVisible(winProps.D24_FrameHeightFree) Then
            bEval = True
        Else
            bEval = False
        End If

        If bEval Then
            ' Lazy evaluation: CustomCondition runs only the first time a visible height test
            ' passes for this winProps. The result is stored on winProps, so later tests on the
            ' same winProps, in this or any other band method, reuse it.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                ' The flag is cleared only after the value has been stored. That ordering is what
                ' stops CustomCondition from running again.
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' The 81.1875 cutoff counts only for windows where the sill condition is false.
            bEval = Not winProps.CF_IsAllPVCSill
        End If

        ' Second chance for sill-condition windows: a height up to 81.5 counts as lower only when
        ' IsAllPVCSill is true. This is how heights in (81.1875, 81.5] reach the lower price.
        If Not bEval Then
            bEval = (winProps.DV24_FrameHeightValue <= 81.5) AndAlso _
                    IsVisible(winProps.D24_FrameHeightFree)

            If bEval Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' For a false condition this leaves bEval false, so a non-PVC height of 81.3 does
                ' not get the lower price.
                bEval = winProps.CF_IsAllPVCSill
            End If
        End If

        ' bEval is now true for non-PVC heights up to 81.1875 and for PVC heights up to 81.5.
        If bEval Then
            ' Code gen for Pattern 6 variables
            GeneratePriceMods_PB7_R79668(wsProps, winProps, gaProps, _
                                      winPMC, iUnit)
        End If

        ' The upper test mirrors the lower one with strict greater-than. Given the sill condition,
        ' each visible height therefore lands in exactly one of the two calls.
        bEval = (winProps.DV24_FrameHeightValue > 81.1875) AndAlso _
                IsVisible(winProps.D24_FrameHeightFree)

        If bEval Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' With the condition false, any visible height above 81.1875 passes here and goes to
            ' the upper method.
            bEval = Not winProps.CF_IsAllPVCSill
        End If

        ' With the condition true, heights in (81.1875, 81.5] fail this test and stay with the
        ' lower method chosen above.
        If Not bEval Then
            bEval = (winProps.DV24_FrameHeightValue > 81.5) AndAlso _
                    IsVisible(winProps.D24_FrameHeightFree)

            If bEval Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bEval = winProps.CF_IsAllPVCSill
            End If
        End If

        If bEval Then
            ' Code gen for Pattern 6 variables
            GeneratePriceMods_PB7_R79669(wsProps, winProps, gaProps, _
                                      winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Price method for the first width band, lower height: 5608 for a 5 3/8" or 5 1/2" answer and
    ''' 5743 for 7 1/4" or 6 5/8". Other answers leave Base Price unchanged.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79668(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Code gen for Pattern 7 variables
        Dim varMyPrice As Single

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
        winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            varMyPrice = 0.0!
            varMyPrice = varMyPrice + 5608.0!

            Dim varOldPrice As Single = varMyPrice
            winPMC.SetPriceModValue("Base Price", varMyPrice)
            AddPricingHistory("Base Price", varMyPrice, iUnit, , , , "=", 64371, varOldPrice)
        End If
        ' The second pair is listed in the reverse order from the other price methods; with
        ' equality tests, the order makes no difference.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse _
                winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            varMyPrice = 0.0!
            varMyPrice = varMyPrice + 5743.0!

            Dim varOldPrice As Single = varMyPrice
            winPMC.SetPriceModValue("Base Price", varMyPrice)
            AddPricingHistory("Base Price", varMyPrice, iUnit, , , , "=", 64370, varOldPrice)
        End If
    End Sub

    ''' <summary>
    ''' Price method for the first width band, upper height: 7049 or 7183, chosen by the same two
    ''' jamb depth pairs.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79669(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Code gen for Pattern 7 variables
        Dim varMyPrice As Single

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
        winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            varMyPrice = 0.0!
            varMyPrice = varMyPrice + 7049.0!

            Dim varOldPrice As Single = varMyPrice
            winPMC.SetPriceModValue("Base Price", varMyPrice)
            AddPricingHistory("Base Price", varMyPrice, iUnit, , , , "=", 74958, varOldPrice)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse _
                winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            varMyPrice = 0.0!
            varMyPrice = varMyPrice + 7183.0!

            Dim varOldPrice As Single = varMyPrice
            winPMC.SetPriceModValue("Base Price", varMyPrice)
            AddPricingHistory("Base Price", varMyPrice, iUnit, , , , "=", 74959, varOldPrice)
        End If
    End Sub

    ''' <summary>
    ''' Height split for the (89.125, 105.625] width band, with the same cutoffs and the same cached
    ''' sill condition as R62993. It calls R79670 for the lower height range and R79671 for the
    ''' upper one.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R64376(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Code gen for Pattern 1 variables

        Dim bEval As Boolean
        If (winProps.DV24_FrameHeightValue <= 81.1875) AndAlso _
                    IsVisible(winProps.D24_FrameHeightFree) Then
            bEval = True
        Else
            bEval = False
        End If

        If bEval Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bEval = Not winProps.CF_IsAllPVCSill
        End If

        If Not bEval Then
            bEval = (winProps.DV24_FrameHeightValue <= 81.5) AndAlso _
                    IsVisible(winProps.D24_FrameHeightFree)

            If bEval Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bEval = winProps.CF_IsAllPVCSill
            End If
        End If

        ' Example: width 100, height 81.4, sill condition true: the 81.5 fallback passes and
        ' R79670 runs.
        If bEval Then
            ' Code gen for Pattern 6 variables
            GeneratePriceMods_PB7_R79670(wsProps, winProps, gaProps, _
                                      winPMC, iUnit)
        End If

        bEval = (winProps.DV24_FrameHeightValue > 81.1875) AndAlso _
                IsVisible(winProps.D24_FrameHeightFree)

        If bEval Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bEval = Not winProps.CF_IsAllPVCSill
        End If

        If Not bEval Then
            bEval = (winProps.DV24_FrameHeightValue > 81.5) AndAlso _
                    IsVisible(winProps.D24_FrameHeightFree)

            If bEval Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bEval = winProps.CF_IsAllPVCSill
            End If
        End If

        ' Example: width 100, height 81.4, sill condition false: this call runs instead of R79670.
        If bEval Then
            ' Code gen for Pattern 6 variables
            GeneratePriceMods_PB7_R79671(wsProps, winProps, gaProps, _
                                      winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Price method for the second width band, lower height: 6047 for 5 3/8" or 5 1/2", and 6194
    ''' for 6 5/8" or 7 1/4".
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79670(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Code gen for Pattern 7 variables
        Dim varMyPrice As Single

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
        winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            varMyPrice = 0.0!
            varMyPrice = varMyPrice + 6047.0!

            Dim varOldPrice As Single = varMyPrice
            winPMC.SetPriceModValue("Base Price", varMyPrice)
            AddPricingHistory("Base Price", varMyPrice, iUnit, , , , "=", 64375, varOldPrice)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
                winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            varMyPrice = 0.0!
            varMyPrice = varMyPrice + 6194.0!

            Dim varOldPrice As Single = varMyPrice
            winPMC.SetPriceModValue("Base Price", varMyPrice)
            AddPricingHistory("Base Price", varMyPrice, iUnit, , , , "=", 64374, varOldPrice)
        End If
    End Sub

    ''' <summary>
    ''' Price method for the second width band, upper height: 7470 or 7617, by the same jamb depth
    ''' pairs.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79671(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Code gen for Pattern 7 variables
        Dim varMyPrice As Single

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
        winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            varMyPrice = 0.0!
            varMyPrice = varMyPrice + 7470.0!

            Dim varOldPrice As Single = varMyPrice
            winPMC.SetPriceModValue("Base Price", varMyPrice)
            AddPricingHistory("Base Price", varMyPrice, iUnit, , , , "=", 74960, varOldPrice)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
                winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            varMyPrice = 0.0!
            varMyPrice = varMyPrice + 7617.0!

            Dim varOldPrice As Single = varMyPrice
            winPMC.SetPriceModValue("Base Price", varMyPrice)
            AddPricingHistory("Base Price", varMyPrice, iUnit, , , , "=", 74961, varOldPrice)
        End If
    End Sub

    ''' <summary>
    ''' Height split for the (105.625, 125.125] width band, with the same cutoffs and cached sill
    ''' condition. R79672 prices the lower height range and R79673 the upper one.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R64382(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Code gen for Pattern 1 variables

        Dim bEval As Boolean
        If (winProps.DV24_FrameHeightValue <= 81.1875) AndAlso _
                    IsVisible(winProps.D24_FrameHeightFree) Then
            bEval = True
        Else
            bEval = False
        End If

        If bEval Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bEval = Not winProps.CF_IsAllPVCSill
        End If

        If Not bEval Then
            bEval = (winProps.DV24_FrameHeightValue <= 81.5) AndAlso _
                    IsVisible(winProps.D24_FrameHeightFree)

            If bEval Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bEval = winProps.CF_IsAllPVCSill
            End If
        End If

        If bEval Then
            ' Code gen for Pattern 6 variables
            GeneratePriceMods_PB7_R79672(wsProps, winProps, gaProps, _
                                      winPMC, iUnit)
        End If

        bEval = (winProps.DV24_FrameHeightValue > 81.1875) AndAlso _
                IsVisible(winProps.D24_FrameHeightFree)

        If bEval Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bEval = Not winProps.CF_IsAllPVCSill
        End If

        If Not bEval Then
            bEval = (winProps.DV24_FrameHeightValue > 81.5) AndAlso _
                    IsVisible(winProps.D24_FrameHeightFree)

            If bEval Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bEval = winProps.CF_IsAllPVCSill
            End If
        End If

        If bEval Then
            ' Code gen for Pattern 6 variables
            GeneratePriceMods_PB7_R79673(wsProps, winProps, gaProps, _
                                      winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Price method for the third width band, lower height: 6801 or 6948, chosen by jamb depth.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79672(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Code gen for Pattern 7 variables
        Dim varMyPrice As Single

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
        winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            varMyPrice = 0.0!
            varMyPrice = varMyPrice + 6801.0!

            Dim varOldPrice As Single = varMyPrice
            winPMC.SetPriceModValue("Base Price", varMyPrice)
            AddPricingHistory("Base Price", varMyPrice, iUnit, , , , "=", 64381, varOldPrice)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
                winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            varMyPrice = 0.0!
            varMyPrice = varMyPrice + 6948.0!

            Dim varOldPrice As Single = varMyPrice
            winPMC.SetPriceModValue("Base Price", varMyPrice)
            AddPricingHistory("Base Price", varMyPrice, iUnit, , , , "=", 64380, varOldPrice)
        End If
    End Sub

    ''' <summary>
    ''' Price method for the third width band, upper height: 9357 or 9531, the same amounts R79667
    ''' sets for the same answers.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79673(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Code gen for Pattern 7 variables
        Dim varMyPrice As Single

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
        winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            varMyPrice = 0.0!
            varMyPrice = varMyPrice + 9357.0!

            Dim varOldPrice As Single = varMyPrice
            winPMC.SetPriceModValue("Base Price", varMyPrice)
            AddPricingHistory("Base Price", varMyPrice, iUnit, , , , "=", 74962, varOldPrice)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
                winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            varMyPrice = 0.0!
            varMyPrice = varMyPrice + 9531.0!

            Dim varOldPrice As Single = varMyPrice
            winPMC.SetPriceModValue("Base Price", varMyPrice)
            AddPricingHistory("Base Price", varMyPrice, iUnit, , , , "=", 74963, varOldPrice)
        End If
    End Sub

    ''' <summary>
    ''' Height split for the widest (125.125, 141.5] width band, with the same cutoffs and cached
    ''' sill condition. R79674 handles the lower height range and R79675 the upper one.
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R64384(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Code gen for Pattern 1 variables

        Dim bEval As Boolean
        If (winProps.DV24_FrameHeightValue <= 81.1875) AndAlso _
                    IsVisible(winProps.D24_FrameHeightFree) Then
            bEval = True
        Else
            bEval = False
        End If

        If bEval Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bEval = Not winProps.CF_IsAllPVCSill
        End If

        If Not bEval Then
            bEval = (winProps.DV24_FrameHeightValue <= 81.5) AndAlso _
                    IsVisible(winProps.D24_FrameHeightFree)

            If bEval Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bEval = winProps.CF_IsAllPVCSill
            End If
        End If

        If bEval Then
            ' Code gen for Pattern 6 variables
            GeneratePriceMods_PB7_R79674(wsProps, winProps, gaProps, _
                                      winPMC, iUnit)
        End If

        bEval = (winProps.DV24_FrameHeightValue > 81.1875) AndAlso _
                IsVisible(winProps.D24_FrameHeightFree)

        If bEval Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bEval = Not winProps.CF_IsAllPVCSill
        End If

        If Not bEval Then
            bEval = (winProps.DV24_FrameHeightValue > 81.5) AndAlso _
                    IsVisible(winProps.D24_FrameHeightFree)

            If bEval Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bEval = winProps.CF_IsAllPVCSill
            End If
        End If

        ' The upper height range of the widest band is priced by R79675, which receives the same
        ' arguments as every other price method here.
        If bEval Then
            ' Code gen for Pattern 6 variables
            GeneratePriceMods_PB7_R79675(wsProps, winProps, gaProps, _
                                      winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Price method for the fourth width band, lower height: 7894 for 5 3/8" or 5 1/2", and 8068
    ''' for 6 5/8" or 7 1/4".
    ''' </summary>
    <WeltaRia.JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R79674(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, _
                                             ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Code gen for Pattern 7 variables
        Dim varMyPrice As Single

        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse _
        winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            varMyPrice = 0.0!
            varMyPrice = varMyPrice + 7894.0!

            Dim varOldPrice As Single = varMyPrice
            winPMC.SetPriceModValue("Base Price", varMyPrice)
            AddPricingHistory("Base Price", varMyPrice, iUnit, , , , "=", 64385, varOldPrice)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse _
                winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            varMyPrice = 0.0!
            ' Example: a visible width of 130, a height of 80, no PVC sill and a 7 1/4" answer
            ' reach this line through R64612 and R64384, and Base Price becomes 8068.
            varMyPrice = varMyPrice + 8068.0!

            Dim varOldPrice As Single = varMyPrice
            winPMC.SetPriceModValue("Base Price", varMyPrice)
            AddPricingHistory("Base Price", varMyPrice, iUnit, , , , "=", 64383, varOldPrice)
        End If
    End Sub

#End Region
End Class
