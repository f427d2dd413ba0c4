' Sets a window's "Base Price" price mod from a fixed table of amounts. The amount is chosen by
' the product type code, the frame width band, the frame height band and the base jamb depth
' answer. Control passes from the type dispatcher to the width dispatcher, then to one of four
' height splitters, then to a leaf method that writes the amount into the window's
' PriceModContainer and logs it with AddPricingHistory. The height cutoff depends on the
' "IsAllPVCSill" custom condition, which is evaluated lazily and stored on winProps behind the
' CFNotSet_IsAllPVCSill flag. Along the width path each step matches at most one branch, so one
' call writes at most one base price.
Imports System.Runtime.InteropServices
Imports System.Convert
Imports System.Math
Imports ZALDETIA.DataServicesCore
Imports ZALDETIA.Tools.XML.XMLUtilities
Imports TraceLevel = System.Diagnostics.TraceLevel
Imports ZALDETIA.ProductHierarchy
Imports ZALDETIA.DataObjects

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Pricing"

#Region "Price Mods - PB7"

#Region "Generation - PB7"

#Region "R63080_GeneratePriceMods_PB7_Window_Step(Pricebook)"

    ''' <summary>
    ''' Entry point for this step: picks the pricing path from winProps.iPType. Only codes 24, 25
    ''' and 26 do anything; any other code leaves winPMC unchanged. All five arguments are passed
    ''' through unchanged so the leaf methods can write into the same container and log against the
    ''' same unit index.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R63080(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The three tests are independent Ifs, but iPType cannot equal two codes at once, so at
        ' most one branch runs.
        If winProps.iPType = 24 Then
            GeneratePriceMods_PB7_R63160(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.iPType = 25 Then
            GeneratePriceMods_PB7_R63161(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.iPType = 26 Then
            GeneratePriceMods_PB7_R65286(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Width dispatcher for type 24. It sends the window to one of four height splitters by
    ''' DV5_FrameWidthValue. The bands are half-open: (0, 59.375], (59.375, 70.375], (70.375,
    ''' 83.375] and (83.375, 94.25]. A width of zero or less, a width above 94.25, or a width field
    ''' that IsVisible rejects matches no band, so no base price is set.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R63160(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Lowest band. It is the only band with an explicit "> 0" lower bound, which keeps zero or
        ' negative widths out. For example, a width of 59.375 lands here and not in the next band,
        ' because that band uses a strict ">".
        If winProps.DV5_FrameWidthValue > 0 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 59.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            GeneratePriceMods_PB7_R63162(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Second band. A width of 64 passes both "<= 70.375" and "> 59.375" and goes to R63163.
        If winProps.DV5_FrameWidthValue <= 70.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue > 59.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            GeneratePriceMods_PB7_R63163(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Third band: above 70.375 up to and including 83.375.
        If winProps.DV5_FrameWidthValue > 70.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 83.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            GeneratePriceMods_PB7_R63164(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Top band: above 83.375 up to and including 94.25. Nothing is priced past 94.25 by this
        ' method.
        If winProps.DV5_FrameWidthValue > 83.375 AndAlso IsVisible(winProps.D5_FrameWidthFree) AndAlso winProps.DV5_FrameWidthValue <= 94.25 AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            GeneratePriceMods_PB7_R65257(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Height splitter for the narrowest width band. It calls R65291 for the shorter height tier
    ''' and R65294 for the taller one. The cutoff is 81.1875 when the sill is not all PVC and 81.5
    ''' when IsAllPVCSill is true. With that condition fixed, the two tiers exclude each other, so
    ''' at most one leaf runs. If the height field is not visible, neither runs.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R63162(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The first test covers the non-PVC case: height <= 81.1875 together with Not
        ' IsAllPVCSill. The custom condition is only evaluated when the height test already
        ' passed, because of the AndAlso short circuit and this If.
        Dim bCondition As Boolean = winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            ' Lazy cache. CustomCondition runs only while CFNotSet_IsAllPVCSill is still True.
            ' After that the stored CF_IsAllPVCSill is reused, so later checks in this method do
            ' not call CustomCondition again. Clearing the flag after storing the result is
            ' required; without it every check would call CustomCondition again.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' This fallback covers the all-PVC case: height <= 81.5 with IsAllPVCSill true. Worked
        ' example, height 81.3 with an all-PVC sill: the first test fails because 81.3 > 81.1875,
        ' this test passes because 81.3 <= 81.5, and bCondition becomes True, so the short tier is
        ' chosen. The same height with a non-PVC sill leaves bCondition False here.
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
        ' The short tier writes the lower pair of amounts, 2592 or 2707 depending on jamb depth.
        If bCondition Then
            GeneratePriceMods_PB7_R65291(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Taller tier, built as the mirror image of the test above. With a non-PVC sill it needs
        ' height > 81.1875. With an all-PVC sill it needs height > 81.5. So a non-PVC window at
        ' 81.3 lands here (Not CF is True), while an all-PVC window at 81.3 fails both tests.
        bCondition = winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            ' This test is only reached when the first test failed. That happens when the height
            ' is <= 81.1875, when the height field is not visible, or when IsAllPVCSill is true.
            ' In the last case the height must exceed 81.5.
            bCondition = winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Reached at most once per call. Because the cached CF_IsAllPVCSill value does not change
        ' between the two blocks, this call and the one at the end of the first block cannot both
        ' happen.
        If bCondition Then
            GeneratePriceMods_PB7_R65294(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Leaf method: width band up to 59.375, short height tier. It sets "Base Price" to 2592 for a
    ''' jamb depth answer of 5 1/2" or 5 3/8", and to 2707 for 6 5/8" or 7 1/4". Any other answer,
    ''' including an empty one, matches neither exact string comparison, so no price is written and
    ''' no history is added.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R65291(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' The match is an exact string comparison, including the trailing inch mark (written as a
        ' doubled quote inside the literal). Answers formatted differently will not match.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            Dim fInitialBasePrice As Single
            Dim fInitialPrice As Single
            ' The amount is built by starting from 0 and adding the table constant, so the result
            ' is exactly 2592. fInitialPrice mirrors the same value so the history entry records
            ' the base amount and the resulting price as equal.
            fInitialBasePrice = 0
            fInitialBasePrice = fInitialBasePrice + 2592
            fInitialPrice = fInitialBasePrice
            ' SetPriceModValue replaces the "Base Price" entry in the window's container rather
            ' than adding to it. The history call that follows records the same value with the "="
            ' marker, the unit index iUnit and a fixed numeric identifier for this table cell.
            winPMC.SetPriceModValue("Base Price", fInitialBasePrice)
            AddPricingHistory("Base Price", fInitialBasePrice, iUnit, , , , "=", 63897, fInitialPrice)
        End If

        ' Deeper jamb depth option. The four depth answers split into two groups, and each group
        ' has its own amount in every leaf.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim fInitialBasePrice As Single
            Dim fInitialPrice As Single
            fInitialBasePrice = 0
            fInitialBasePrice = fInitialBasePrice + 2707
            fInitialPrice = fInitialBasePrice
            winPMC.SetPriceModValue("Base Price", fInitialBasePrice)
            AddPricingHistory("Base Price", fInitialBasePrice, iUnit, , , , "=", 65250, fInitialPrice)
        End If

    End Sub

    ''' <summary>
    ''' Leaf method: width band up to 59.375, taller height tier. It writes 4273 for the 5 1/2" / 5
    ''' 3/8" depths and 4408 for the 6 5/8" / 7 1/4" depths, each logged with its own identifier.
    ''' The two depth groups share no string, so at most one block runs.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R65294(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Same depth grouping and same set-then-log order as every other leaf method in this file.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            Dim fInitialBasePrice As Single
            Dim fInitialPrice As Single
            fInitialBasePrice = 0
            fInitialBasePrice = fInitialBasePrice + 4273
            fInitialPrice = fInitialBasePrice
            winPMC.SetPriceModValue("Base Price", fInitialBasePrice)
            AddPricingHistory("Base Price", fInitialBasePrice, iUnit, , , , "=", 65293, fInitialPrice)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim fInitialBasePrice As Single
            Dim fInitialPrice As Single
            fInitialBasePrice = 0
            fInitialBasePrice = fInitialBasePrice + 4408
            fInitialPrice = fInitialBasePrice
            winPMC.SetPriceModValue("Base Price", fInitialBasePrice)
            AddPricingHistory("Base Price", fInitialBasePrice, iUnit, , , , "=", 65292, fInitialPrice)
        End If

    End Sub

    ''' <summary>
    ''' Height splitter for the width band (59.375, 70.375]. It uses the same sill-dependent cutoffs
    ''' and the same lazy IsAllPVCSill cache as the first splitter, and routes to R65298 (short) or
    ''' R65297 (tall).
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R63163(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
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
        ' Short tier for this width band. For example, a 64-wide, 80-high window with a 5 1/2"
        ' jamb ends in R65298 with a base price of 2778.
        If bCondition Then
            GeneratePriceMods_PB7_R65298(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Tall-tier test, mirrored from the short-tier test above: > 81.1875 without an all-PVC
        ' sill, or > 81.5 with one.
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
            GeneratePriceMods_PB7_R65297(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Leaf method: width band (59.375, 70.375], short height tier. It sets "Base Price" to 2778
    ''' for the shallower depth group and 2898 for the deeper one.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R65298(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            Dim fInitialBasePrice As Single
            Dim fInitialPrice As Single
            fInitialBasePrice = 0
            fInitialBasePrice = fInitialBasePrice + 2778
            fInitialPrice = fInitialBasePrice
            winPMC.SetPriceModValue("Base Price", fInitialBasePrice)
            AddPricingHistory("Base Price", fInitialBasePrice, iUnit, , , , "=", 65251, fInitialPrice)
        End If

        ' The two depth strings appear in reverse order compared with some other leaf methods.
        ' OrElse makes the order irrelevant to the result.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            Dim fInitialBasePrice As Single
            Dim fInitialPrice As Single
            fInitialBasePrice = 0
            fInitialBasePrice = fInitialBasePrice + 2898
            fInitialPrice = fInitialBasePrice
            winPMC.SetPriceModValue("Base Price", fInitialBasePrice)
            AddPricingHistory("Base Price", fInitialBasePrice, iUnit, , , , "=", 65252, fInitialPrice)
        End If

    End Sub

    ''' <summary>
    ''' Leaf method: width band (59.375, 70.375], tall height tier. It writes 4655 or 4790 by depth
    ''' group. An unmatched depth answer leaves "Base Price" unset.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R65297(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            Dim fInitialBasePrice As Single
            Dim fInitialPrice As Single
            fInitialBasePrice = 0
            fInitialBasePrice = fInitialBasePrice + 4655
            fInitialPrice = fInitialBasePrice
            winPMC.SetPriceModValue("Base Price", fInitialBasePrice)
            AddPricingHistory("Base Price", fInitialBasePrice, iUnit, , , , "=", 65296, fInitialPrice)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            Dim fInitialBasePrice As Single
            Dim fInitialPrice As Single
            fInitialBasePrice = 0
            fInitialBasePrice = fInitialBasePrice + 4790
            fInitialPrice = fInitialBasePrice
            winPMC.SetPriceModValue("Base Price", fInitialBasePrice)
            AddPricingHistory("Base Price", fInitialBasePrice, iUnit, , , , "=", 65295, fInitialPrice)
        End If

    End Sub

    ''' <summary>
    ''' Height splitter for the width band (70.375, 83.375], routing to R75042 (short) or R75043
    ''' (tall). The threshold logic and the caching are identical to the other three splitters, so a
    ''' change to the cutoffs has to be made in all four.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R63164(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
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
        ' Example: width 80 and height 81.4 with a non-PVC sill. This block leaves bCondition
        ' False because the sill is not all PVC. The tall-tier block below then fires, since 81.4
        ' > 81.1875.
        If bCondition Then
            GeneratePriceMods_PB7_R75042(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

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
            GeneratePriceMods_PB7_R75043(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Leaf method: width band (70.375, 83.375], short height tier. It sets "Base Price" to 3592
    ''' for the 5 1/2" / 5 3/8" depths and 3726 for the 6 5/8" / 7 1/4" depths.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R75042(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            Dim fInitialBasePrice As Single
            Dim fInitialPrice As Single
            fInitialBasePrice = 0
            fInitialBasePrice = fInitialBasePrice + 3592
            fInitialPrice = fInitialBasePrice
            winPMC.SetPriceModValue("Base Price", fInitialBasePrice)
            AddPricingHistory("Base Price", fInitialBasePrice, iUnit, , , , "=", 65253, fInitialPrice)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim fInitialBasePrice As Single
            Dim fInitialPrice As Single
            fInitialBasePrice = 0
            fInitialBasePrice = fInitialBasePrice + 3726
            fInitialPrice = fInitialBasePrice
            winPMC.SetPriceModValue("Base Price", fInitialBasePrice)
            AddPricingHistory("Base Price", fInitialBasePrice, iUnit, , , , "=", 75040, fInitialPrice)
        End If

    End Sub

    ''' <summary>
    ''' Leaf method: width band (70.375, 83.375], tall height tier. It writes 5853 or 5988 by depth
    ''' group, each logged with its own fixed identifier.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R75043(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            Dim fInitialBasePrice As Single
            Dim fInitialPrice As Single
            fInitialBasePrice = 0
            fInitialBasePrice = fInitialBasePrice + 5853
            fInitialPrice = fInitialBasePrice
            winPMC.SetPriceModValue("Base Price", fInitialBasePrice)
            AddPricingHistory("Base Price", fInitialBasePrice, iUnit, , , , "=", 75041, fInitialPrice)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim fInitialBasePrice As Single
            Dim fInitialPrice As Single
            fInitialBasePrice = 0
            fInitialBasePrice = fInitialBasePrice + 5988
            fInitialPrice = fInitialBasePrice
            winPMC.SetPriceModValue("Base Price", fInitialBasePrice)
            AddPricingHistory("Base Price", fInitialBasePrice, iUnit, , , , "=", 65254, fInitialPrice)
        End If

    End Sub

    ''' <summary>
    ''' Height splitter for the widest band, (83.375, 94.25], routing to R65302 (short) or R65301
    ''' (tall). A window whose height field fails IsVisible reaches neither leaf and gets no base
    ''' price from this path.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R65257(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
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
        ' Short tier for the widest band. The lower amounts here are 4726 and 4861.
        If bCondition Then
            GeneratePriceMods_PB7_R65302(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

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
        ' Tall tier for the widest band. These are the largest amounts in the table.
        If bCondition Then
            GeneratePriceMods_PB7_R65301(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub

    ''' <summary>
    ''' Leaf method: width band (83.375, 94.25], short height tier. It sets "Base Price" to 4726 for
    ''' the shallower depth group and 4861 for the deeper group.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R65302(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            Dim fInitialBasePrice As Single
            Dim fInitialPrice As Single
            fInitialBasePrice = 0
            fInitialBasePrice = fInitialBasePrice + 4726
            fInitialPrice = fInitialBasePrice
            winPMC.SetPriceModValue("Base Price", fInitialBasePrice)
            AddPricingHistory("Base Price", fInitialBasePrice, iUnit, , , , "=", 65256, fInitialPrice)
        End If

        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim fInitialBasePrice As Single
            Dim fInitialPrice As Single
            fInitialBasePrice = 0
            fInitialBasePrice = fInitialBasePrice + 4861
            fInitialPrice = fInitialBasePrice
            winPMC.SetPriceModValue("Base Price", fInitialBasePrice)
            AddPricingHistory("Base Price", fInitialBasePrice, iUnit, , , , "=", 65255, fInitialPrice)
        End If

    End Sub

    ''' <summary>
    ''' Leaf method: width band (83.375, 94.25], tall height tier. It writes 6615 or 6762 by depth
    ''' group. For example, a 90-wide, 85-high window with a 7 1/4" jamb gets 6762, whatever the
    ''' sill setting, because 85 exceeds both cutoffs.
    ''' </summary>
    <JitInPKCachingAttribute()> _
    Private Sub GeneratePriceMods_PB7_R65301(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            Dim fInitialBasePrice As Single
            Dim fInitialPrice As Single
            fInitialBasePrice = 0
            fInitialBasePrice = fInitialBasePrice + 6615
            fInitialPrice = fInitialBasePrice
            winPMC.SetPriceModValue("Base Price", fInitialBasePrice)
            AddPricingHistory("Base Price", fInitialBasePrice, iUnit, , , , "=", 65300, fInitialPrice)
        End If

        ' The deeper depth group is priced 147 higher in this cell (6762 against 6615), while the
        ' other cells in the table differ by 115 to 150.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            Dim fInitialBasePrice As Single
            Dim fInitialPrice As Single
            fInitialBasePrice = 0
            fInitialBasePrice = fInitialBasePrice + 6762
            fInitialPrice = fInitialBasePrice
            winPMC.SetPriceModValue("Base Price", fInitialBasePrice)
            AddPricingHistory("Base Price", fInitialBasePrice, iUnit, , , , "=", 65299, fInitialPrice)
        End If

    End Sub

#End Region

#End Region

#End Region

#End Region

End Class
