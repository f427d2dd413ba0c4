' Sets the base price of a picture window unit in pricebook 7 by walking a three-level decision
' tree. The entry method picks one of four frame-width bands and calls that band's height method.
' The height method uses the frame height together with the all-PVC-sill condition to choose
' between two leaf methods. Each leaf reads the base jamb depth answer and, for the four
' recognised depths, writes a fixed "Base Price" into the unit's price mod container and logs the
' same value to the pricing history. The sill condition is computed on first need and then read
' back from the WindowInfo_PB7 object, so every later check shares it. A width or height outside
' every band, or one that is not visible, leaves the price unset.
Option Strict Off
Option Explicit On

Imports WeltaRia

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing
#Region "Pricebook 7"

#Region "116A Picture Window A (none/both-picture) - PictureWindow_Type_Picture_None_Both"
    ''' <summary>
    ''' Entry point for this family. It tests the frame width against four bands, each with an
    ''' exclusive lower bound and an inclusive upper bound: (0, 59.375], (59.375, 70.375], (70.375,
    ''' 83.375] and (83.375, 94.25]. It then calls the matching height method. The bands do not
    ''' overlap, so at most one call is made. A width of zero or less, a width above 94.25, or a
    ''' free-width field that is not visible adds no price.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64940(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Visibility is checked in both the outer and the inner If, so each pair acts as one
        ' conjunction. For example, a width of 40 passes 40 <= 59.375 and 40 > 0 and goes to
        ' R64941.
        If winProps.DV5_FrameWidthValue <= 59.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            If winProps.DV5_FrameWidthValue > 0 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
                GeneratePriceMods_PB7_R64941(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        ' A width of 65 is above 59.375 and at most 70.375, so it reaches R64944. A width of
        ' exactly 59.375 stays in the previous band.
        If winProps.DV5_FrameWidthValue > 59.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            If winProps.DV5_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
                GeneratePriceMods_PB7_R64944(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        ' Here the upper bound is tested first and the lower bound inside, which gives the same
        ' result as the other bands. A width of 83.375 itself falls in this band.
        If winProps.DV5_FrameWidthValue <= 83.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            If winProps.DV5_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
                GeneratePriceMods_PB7_R64948(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        ' The last band ends at 94.25 inclusive. A width of 94.3 matches no band, and the method
        ' returns without calling any price method.
        If winProps.DV5_FrameWidthValue <= 94.25 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            If winProps.DV5_FrameWidthValue > 83.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
                GeneratePriceMods_PB7_R64951(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
    End Sub
#End Region

#Region "116A Picture Window A (none/both-picture) - PictureWindow_Type_Picture_None_Both>60"
    ''' <summary>
    ''' Splits the first width band by frame height into two disjoint cases that hinge on whether
    ''' the sill is all PVC. The lower case takes heights up to 81.1875, or up to 81.5 when the sill
    ''' is all PVC; the upper case takes every visible height above those limits. With a visible
    ''' height exactly one of R81934 and R81935 runs, and with a hidden height neither does.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64941(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' First test for the lower case: heights at or below 81.1875 without an all-PVC sill.
        Dim bMatch As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bMatch Then
            ' The custom condition is evaluated lazily and cached on winProps. The NotSet flag is
            ' cleared after storing the result, so later checks, here or in the other height
            ' methods given the same window, read the cached value instead of calling
            ' CustomCondition again.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Not All PVC - Dependent on Lookup "PC_capcolor = Black or Brown"
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        ' Second chance for the lower case, where an all-PVC sill is allowed 0.3125 more height.
        ' At 81.3 with an all-PVC sill the first test fails, this one passes and bMatch becomes
        ' True; without an all-PVC sill both fail. A height of 80 with an all-PVC sill also lands
        ' here, because the first test turns it down.
        If Not bMatch Then
            bMatch = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' All PVC
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        ' The lower case takes its prices from R81934.
        If bMatch Then
            GeneratePriceMods_PB7_R81934(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' bMatch is reset rather than negated, because the upper case is built from its own
        ' mirrored tests, starting with heights above 81.1875 without an all-PVC sill.
        bMatch = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Not All PVC - Dependent on Lookup "PC_capcolor = Black or Brown"
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        ' With an all-PVC sill the height must exceed 81.5 to reach the upper case. At 81.3 with
        ' an all-PVC sill both upper tests fail, so only the lower case fired.
        If Not bMatch Then
            bMatch = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' All PVC
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R81935(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
#End Region

#Region "116A Picture Window A (none/both-picture) - PictureWindow_Type_Picture_none/both<60"
    ''' <summary>
    ''' Leaf price for the lower height case of the first width band. It chooses 4148 for a 5 3/8 or
    ''' 5 1/2 inch jamb and 4263 for a 6 5/8 or 7 1/4 inch jamb; any other answer sets nothing. The
    ''' answer is compared as an exact string, where the doubled quote in each literal stands for
    ''' one inch-mark character.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R81934(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fPMV As Single
        Dim fHistBasePrice As Single
        ' The two depth groups are disjoint, so at most one of these blocks runs per call.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            ' The price is built up from zero, and the same total goes both to the container as
            ' "Base Price" and to AddPricingHistory with "=" and the id 64942.
            fHistBasePrice = 0
            fHistBasePrice = fHistBasePrice + 4148.0F
            fPMV = fHistBasePrice
            winPMC.SetPriceModValue("Base Price", fHistBasePrice)
            AddPricingHistory("Base Price", fHistBasePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64942, fPMV, False)
        End If
        ' The deeper jamb group costs 115 more in this case (4263 - 4148).
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fHistBasePrice = 0
            fHistBasePrice = fHistBasePrice + 4263.0F
            fPMV = fHistBasePrice
            winPMC.SetPriceModValue("Base Price", fHistBasePrice)
            AddPricingHistory("Base Price", fHistBasePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64943, fPMV, False)
        End If
    End Sub
#End Region

#Region "116A Picture Window A (none/both-picture) - PictureWindow_Type_Picture_none/both>60"
    ''' <summary>
    ''' Leaf price for the upper height case of the first width band. It follows the same pattern as
    ''' R81934 with 5603 and 5738; for example, a 7 1/4 inch jamb gives a Base Price of 5738, logged
    ''' under id 65787.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R81935(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fPMV As Single
        Dim fHistBasePrice As Single
        ' An answer that lacks the inch mark matches neither group and leaves the price unset.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            fHistBasePrice = 0
            fHistBasePrice = fHistBasePrice + 5603.0F
            fPMV = fHistBasePrice
            winPMC.SetPriceModValue("Base Price", fHistBasePrice)
            AddPricingHistory("Base Price", fHistBasePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65788, fPMV, False)
        End If
        ' The step between the depth groups here is 135.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fHistBasePrice = 0
            fHistBasePrice = fHistBasePrice + 5738.0F
            fPMV = fHistBasePrice
            winPMC.SetPriceModValue("Base Price", fHistBasePrice)
            AddPricingHistory("Base Price", fHistBasePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65787, fPMV, False)
        End If
    End Sub
#End Region

#Region "116B Picture Window W/ Transom (both-picture) - PictureWindow_Type_Picture_Both"
    ''' <summary>
    ''' Height method for the second width band (59.375, 70.375]. It applies the same lower/upper
    ''' split as R64941, sending the lower case to R81933 and the upper case to R81932.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64944(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bMatch As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bMatch Then
            ' Reuses the sill result if an earlier check on this window already cached it.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Not All PVC - Dependent on Lookup "PC_capcolor = Black or Brown"
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        ' The lower limit rises from 81.1875 to 81.5 when the sill is all PVC.
        If Not bMatch Then
            bMatch = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' All PVC
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R81933(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Upper case: above 81.1875 without an all-PVC sill, or above 81.5 with one. For example,
        ' a height of 82 sends either sill type to R81932.
        bMatch = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Not All PVC - Dependent on Lookup "PC_capcolor = Black or Brown"
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' All PVC
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R81932(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
#End Region

#Region "116B Picture Window W/ Transom (both-picture) - PictureWindow_Type_Picture_Both<60"
    ''' <summary>
    ''' Lower-height leaf for the second band. It sets 4447 for the 5 3/8 and 5 1/2 inch jambs and
    ''' 4567 for the 6 5/8 and 7 1/4 inch jambs, and no price for other answers.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R81933(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fPMV As Single
        Dim fHistBasePrice As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            fHistBasePrice = 0
            fHistBasePrice = fHistBasePrice + 4447.0F
            fPMV = fHistBasePrice
            winPMC.SetPriceModValue("Base Price", fHistBasePrice)
            AddPricingHistory("Base Price", fHistBasePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64988, fPMV, False)
        End If
        ' The history ids passed here (64946) and in the first block (64988) differ, so each
        ' logged entry carries a distinct id per depth group.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fHistBasePrice = 0
            fHistBasePrice = fHistBasePrice + 4567.0F
            fPMV = fHistBasePrice
            winPMC.SetPriceModValue("Base Price", fHistBasePrice)
            AddPricingHistory("Base Price", fHistBasePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64946, fPMV, False)
        End If
    End Sub
#End Region

#Region "116B Picture Window W/ Transom (both-picture) - PictureWindow_Type_Picture_Both>60"
    ''' <summary>
    ''' Upper-height leaf for the second band. It sets 6248 or 6382 by jamb depth group, logged
    ''' under 64945 or 64989.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R81932(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fPMV As Single
        Dim fHistBasePrice As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            ' In each block fPMV is copied from fHistBasePrice, so both history arguments carry
            ' the same number.
            fHistBasePrice = 0
            fHistBasePrice = fHistBasePrice + 6248.0F
            fPMV = fHistBasePrice
            winPMC.SetPriceModValue("Base Price", fHistBasePrice)
            AddPricingHistory("Base Price", fHistBasePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64945, fPMV, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fHistBasePrice = 0
            fHistBasePrice = fHistBasePrice + 6382.0F
            fPMV = fHistBasePrice
            winPMC.SetPriceModValue("Base Price", fHistBasePrice)
            AddPricingHistory("Base Price", fHistBasePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64989, fPMV, False)
        End If
    End Sub
#End Region

#Region "116C Picture Window W/ Transom (none-picture) - PictureWindow_Type_Picture_None"
    ''' <summary>
    ''' Height method for the third width band (70.375, 83.375]. It sends the lower case to R81936
    ''' and the upper case to R81937, using the same thresholds and cached sill condition as the
    ''' other height methods.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64948(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bMatch As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Not All PVC - Dependent on Lookup "PC_capcolor = Black or Brown"
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        ' A height of 81.4 with a sill that is not all PVC fails both lower tests here and then
        ' passes the first upper test below.
        If Not bMatch Then
            bMatch = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' All PVC
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R81936(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Any visible height that did not take the lower case satisfies one of the two upper
        ' tests, so the two calls are mutually exclusive.
        bMatch = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Not All PVC - Dependent on Lookup "PC_capcolor = Black or Brown"
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' All PVC
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R81937(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
#End Region

#Region "116C Picture Window W/ Transom (none-picture) - PictureWindow_Type_Picture_None<60"
    ''' <summary>
    ''' Lower-height leaf for the third band: 5346 or 5481 by jamb depth group.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R81936(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fPMV As Single
        Dim fHistBasePrice As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            fHistBasePrice = 0
            fHistBasePrice = fHistBasePrice + 5346.0F
            fPMV = fHistBasePrice
            winPMC.SetPriceModValue("Base Price", fHistBasePrice)
            AddPricingHistory("Base Price", fHistBasePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64949, fPMV, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fHistBasePrice = 0
            fHistBasePrice = fHistBasePrice + 5481.0F
            fPMV = fHistBasePrice
            winPMC.SetPriceModValue("Base Price", fHistBasePrice)
            AddPricingHistory("Base Price", fHistBasePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65785, fPMV, False)
        End If
    End Sub
#End Region

#Region "116C Picture Window W/ Transom (none-picture) - PictureWindow_Type_Picture_None>60"
    ''' <summary>
    ''' Upper-height leaf for the third band: 7529 or 7664, a step of 135 between the depth groups.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R81937(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fPMV As Single
        Dim fHistBasePrice As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            fHistBasePrice = 0
            fHistBasePrice = fHistBasePrice + 7529.0F
            fPMV = fHistBasePrice
            winPMC.SetPriceModValue("Base Price", fHistBasePrice)
            AddPricingHistory("Base Price", fHistBasePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 65786, fPMV, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fHistBasePrice = 0
            fHistBasePrice = fHistBasePrice + 7664.0F
            fPMV = fHistBasePrice
            winPMC.SetPriceModValue("Base Price", fHistBasePrice)
            AddPricingHistory("Base Price", fHistBasePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64947, fPMV, False)
        End If
    End Sub
#End Region

#Region "116D Picture Window W/ Transom (both-picture) - PictureWindow_Type_Picture_Both-Diaphragm_Glass_Divider_Grille"
    ''' <summary>
    ''' Height method for the widest band (83.375, 94.25]. It uses the same split, sending the lower
    ''' case to R81938 and the upper case to R81939.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R64951(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim bMatch As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Not All PVC - Dependent on Lookup "PC_capcolor = Black or Brown"
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' All PVC
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R81938(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Mirrors the lower-case tests above, so the two leaf calls cannot both run for one
        ' window.
        bMatch = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bMatch Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Not All PVC - Dependent on Lookup "PC_capcolor = Black or Brown"
            bMatch = Not winProps.CF_IsAllPVCSill
        End If
        If Not bMatch Then
            bMatch = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bMatch Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                ' All PVC
                bMatch = winProps.CF_IsAllPVCSill
            End If
        End If
        If bMatch Then
            GeneratePriceMods_PB7_R81939(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
#End Region

#Region "116D Picture Window W/ Transom (both-picture) - PictureWindow_Type_Picture_Both-Diaphragm_Glass_Divider_Grille<60"
    ''' <summary>
    ''' Lower-height leaf for the widest band: 5860 or 5995 by jamb depth group, logged under 64990
    ''' or 64950.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R81938(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fPMV As Single
        Dim fHistBasePrice As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            fHistBasePrice = 0
            fHistBasePrice = fHistBasePrice + 5860.0F
            fPMV = fHistBasePrice
            winPMC.SetPriceModValue("Base Price", fHistBasePrice)
            AddPricingHistory("Base Price", fHistBasePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64990, fPMV, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fHistBasePrice = 0
            fHistBasePrice = fHistBasePrice + 5995.0F
            fPMV = fHistBasePrice
            winPMC.SetPriceModValue("Base Price", fHistBasePrice)
            AddPricingHistory("Base Price", fHistBasePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64950, fPMV, False)
        End If
    End Sub
#End Region

#Region "116D Picture Window W/ Transom (both-picture) - PictureWindow_Type_Picture_Both-Diaphragm_Glass_Divider_Grille>60"
    ''' <summary>
    ''' Upper-height leaf for the widest band. It sets 8217 or 8364, the largest base prices in this
    ''' family, with a step of 147 between the depth groups.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB7_R81939(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fPMV As Single
        Dim fHistBasePrice As Single
        ' As in every leaf, a jamb depth answer outside the four listed strings reaches neither
        ' block and adds no Base Price or history entry.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            fHistBasePrice = 0
            fHistBasePrice = fHistBasePrice + 8217.0F
            fPMV = fHistBasePrice
            winPMC.SetPriceModValue("Base Price", fHistBasePrice)
            AddPricingHistory("Base Price", fHistBasePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64952, fPMV, False)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            fHistBasePrice = 0
            fHistBasePrice = fHistBasePrice + 8364.0F
            fPMV = fHistBasePrice
            winPMC.SetPriceModValue("Base Price", fHistBasePrice)
            AddPricingHistory("Base Price", fHistBasePrice, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 64991, fPMV, False)
        End If
    End Sub
#End Region

#End Region

End Class
