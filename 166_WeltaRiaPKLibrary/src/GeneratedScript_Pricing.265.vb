' Sets one base price for a window unit by walking a three-level decision tree. The entry router
' splits on frame width into four bands. Each band router splits on the glazing method answer into
' three groups, and each leaf splits on frame height at 81 and writes a fixed amount. Every test
' also requires the matching question to be visible, so a hidden width, glazing or height question
' ends the walk and leaves winPMC untouched. The width bands, glazing texts and height tests never
' overlap, so one call reaches at most one leaf and writes "Base Price" at most once. wsProps and
' gaProps are only passed along, never read.
Imports System.Math
Imports ZALDETIA.Language
Imports ZALDETIA.DataLayer

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing


#Region "Formula Implementations"
    ''' <summary>
    ''' Entry router that sends the unit to one of four width bands: (0,59], (59,70], (70,83] and
    ''' (83,94]. Each upper edge belongs to the lower band, so a width of exactly 59 goes to R77490
    ''' and exactly 70 goes to R77491. A width of 0 or less, above 94, or with the width question
    ''' hidden matches no band, and the unit gets no base price from this tree.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77076(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Outer and inner tests both repeat the visibility check, so the nesting acts as one
        ' combined test. A width of 0 passes the outer test but fails the inner one.
        If ((winProps.DV9_FrameWidthValue) <= (59) _
        AndAlso IsVisible(winProps.D9_FrameWidthFree) _
        ) Then
            If ((winProps.DV9_FrameWidthValue) > (0) _
            AndAlso IsVisible(winProps.D9_FrameWidthFree) _
            ) Then
                GeneratePriceMods_PB9_R77490(wsProps, winProps, gaProps, winPMC, iUnit)

            End If
        End If

        ' Uses a strict greater-than against 59, so this band never overlaps the first one.
        ' Example: width 65 fails the first block's inner test and passes both tests here.
        If ((winProps.DV9_FrameWidthValue) <= (70) _
        AndAlso IsVisible(winProps.D9_FrameWidthFree) _
        ) Then
            If ((winProps.DV9_FrameWidthValue) > (59) _
            AndAlso IsVisible(winProps.D9_FrameWidthFree) _
            ) Then
                GeneratePriceMods_PB9_R77491(wsProps, winProps, gaProps, winPMC, iUnit)

            End If
        End If

        ' The comparisons are mirrored here, lower bound outside and upper bound inside, but the
        ' band is still (70,83].
        If ((winProps.DV9_FrameWidthValue) > (70) _
        AndAlso IsVisible(winProps.D9_FrameWidthFree) _
        ) Then
            If ((winProps.DV9_FrameWidthValue) <= (83) _
            AndAlso IsVisible(winProps.D9_FrameWidthFree) _
            ) Then
                GeneratePriceMods_PB9_R77492(wsProps, winProps, gaProps, winPMC, iUnit)

            End If
        End If

        ' Last band. A width of 95 passes this outer test but fails the inner one, so nothing is
        ' priced.
        If ((winProps.DV9_FrameWidthValue) > (83) _
        AndAlso IsVisible(winProps.D9_FrameWidthFree) _
        ) Then
            If ((winProps.DV9_FrameWidthValue) <= (94) _
            AndAlso IsVisible(winProps.D9_FrameWidthFree) _
            ) Then
                GeneratePriceMods_PB9_R77493(wsProps, winProps, gaProps, winPMC, iUnit)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Glazing router for widths up to 59. It compares the answer text with seven exact strings. An
    ''' answer that matches none of them, or a hidden glazing question, prices nothing.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77490(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Only this answer leads to the R77494 leaf in this band.
        If ((winProps.QV4_Glass_GlazingMethodAnswer = ("Single Exterior & Interior")) _
        AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
        ) Then
            GeneratePriceMods_PB9_R77494(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        ' The answers are distinct strings, so at most one of the three blocks in this method
        ' runs.
        If ((winProps.QV4_Glass_GlazingMethodAnswer = ("Thermo Exterior & Interior")) _
        AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
        ) Then
            GeneratePriceMods_PB9_R77495(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        ' The five remaining answers share one leaf. OrElse stops at the first true clause. Each
        ' clause repeats the visibility check, so a hidden question fails all five.
        If ((winProps.QV4_Glass_GlazingMethodAnswer = ("Interior Set Only, Thermo")) AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) _
         OrElse ((winProps.QV4_Glass_GlazingMethodAnswer = ("Interior Set Only, Single")) AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) _
         OrElse ((winProps.QV4_Glass_GlazingMethodAnswer = ("Thermo Exterior Single Interior")) AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) _
         OrElse ((winProps.QV4_Glass_GlazingMethodAnswer = ("Exterior Set Only, Thermo")) AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) _
         OrElse ((winProps.QV4_Glass_GlazingMethodAnswer = ("Exterior Set Only, Single")) AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) _
        Then
            GeneratePriceMods_PB9_R77496(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

    ''' <summary>
    ''' Leaf for width (0,59] with "Single Exterior &amp; Interior". It writes 5797 when height is
    ''' above 81 and 3312 otherwise. If the height question is hidden, neither block runs.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77494(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Heights above 81 take the higher amount. Example: height 90 gives 5797, logged as record
        ' 78536.
        If ((winProps.DV3_FrameHeightValue) > (81) _
        AndAlso IsVisible(winProps.D3_FrameHeightFree) _
        ) Then
            ' tmpPM starts at 0 and adds one constant, so it equals the constant. histPM keeps
            ' that same figure for the history entry.
            Dim tmpPM As Single = 0
            tmpPM += (5797)
            Dim histPM As Single = tmpPM
            ' The container is written before the history entry, so the logged value matches what
            ' was stored.
            winPMC.SetPriceModValue("Base Price", tmpPM)
            ' "=" records the step as an assignment, and 78536 identifies this branch. The -1
            ' values and the CType(-1, SubUnitTypes) cast sit in the same argument positions in
            ' every leaf here.
            AddPricingHistory("Base Price", tmpPM, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78536, histPM, False)
        End If

        ' This is the complement of the test above, so exactly one of the two blocks runs when
        ' height is visible. A height of exactly 81 takes this lower amount, 3312, record 78537.
        If ((winProps.DV3_FrameHeightValue) <= (81) _
        AndAlso IsVisible(winProps.D3_FrameHeightFree) _
        ) Then
            Dim tmpPM As Single = 0
            tmpPM += (3312)
            Dim histPM As Single = tmpPM
            winPMC.SetPriceModValue("Base Price", tmpPM)
            AddPricingHistory("Base Price", tmpPM, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78537, histPM, False)
        End If

    End Sub

    ''' <summary>
    ''' Leaf for width (0,59] with "Thermo Exterior &amp; Interior". It writes 6941 above 81 (record
    ''' 78564) or 3967 at or below 81 (record 78565).
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77495(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If ((winProps.DV3_FrameHeightValue) > (81) _
        AndAlso IsVisible(winProps.D3_FrameHeightFree) _
        ) Then
            Dim tmpPM As Single = 0
            tmpPM += (6941)
            Dim histPM As Single = tmpPM
            winPMC.SetPriceModValue("Base Price", tmpPM)
            AddPricingHistory("Base Price", tmpPM, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78564, histPM, False)
        End If

        ' Example: height 81 fails the test above and lands here, storing 3967.
        If ((winProps.DV3_FrameHeightValue) <= (81) _
        AndAlso IsVisible(winProps.D3_FrameHeightFree) _
        ) Then
            Dim tmpPM As Single = 0
            tmpPM += (3967)
            Dim histPM As Single = tmpPM
            winPMC.SetPriceModValue("Base Price", tmpPM)
            AddPricingHistory("Base Price", tmpPM, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78565, histPM, False)
        End If

    End Sub

    ''' <summary>
    ''' Leaf for width (0,59] shared by the five remaining glazing answers. It writes 6328 above 81
    ''' (record 78550) or 3616 otherwise (record 78551).
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77496(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If ((winProps.DV3_FrameHeightValue) > (81) _
        AndAlso IsVisible(winProps.D3_FrameHeightFree) _
        ) Then
            Dim tmpPM As Single = 0
            tmpPM += (6328)
            Dim histPM As Single = tmpPM
            winPMC.SetPriceModValue("Base Price", tmpPM)
            AddPricingHistory("Base Price", tmpPM, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78550, histPM, False)
        End If

        ' Same height split as the other leaves. Only the amount and record number differ.
        If ((winProps.DV3_FrameHeightValue) <= (81) _
        AndAlso IsVisible(winProps.D3_FrameHeightFree) _
        ) Then
            Dim tmpPM As Single = 0
            tmpPM += (3616)
            Dim histPM As Single = tmpPM
            winPMC.SetPriceModValue("Base Price", tmpPM)
            AddPricingHistory("Base Price", tmpPM, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78551, histPM, False)
        End If

    End Sub

    ''' <summary>
    ''' Glazing router for widths in (59,70]. It has the same three-way split as R77490, but its
    ''' leaves carry their own amounts.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77491(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Example: width 65 with this answer reaches R77497.
        If ((winProps.QV4_Glass_GlazingMethodAnswer = ("Single Exterior & Interior")) _
        AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
        ) Then
            GeneratePriceMods_PB9_R77497(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        If ((winProps.QV4_Glass_GlazingMethodAnswer = ("Thermo Exterior & Interior")) _
        AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
        ) Then
            GeneratePriceMods_PB9_R77498(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        ' The five answers here are identical to those in R77490, so the grouping stays the same
        ' across bands.
        If ((winProps.QV4_Glass_GlazingMethodAnswer = ("Interior Set Only, Thermo")) AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) _
         OrElse ((winProps.QV4_Glass_GlazingMethodAnswer = ("Interior Set Only, Single")) AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) _
         OrElse ((winProps.QV4_Glass_GlazingMethodAnswer = ("Thermo Exterior Single Interior")) AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) _
         OrElse ((winProps.QV4_Glass_GlazingMethodAnswer = ("Exterior Set Only, Thermo")) AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) _
         OrElse ((winProps.QV4_Glass_GlazingMethodAnswer = ("Exterior Set Only, Single")) AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) _
        Then
            GeneratePriceMods_PB9_R77499(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

    ''' <summary>
    ''' Leaf for width (59,70] with "Single Exterior &amp; Interior". It writes 6042 above 81
    ''' (record 78540) or 3452 otherwise (record 78541).
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77497(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If ((winProps.DV3_FrameHeightValue) > (81) _
        AndAlso IsVisible(winProps.D3_FrameHeightFree) _
        ) Then
            Dim tmpPM As Single = 0
            tmpPM += (6042)
            Dim histPM As Single = tmpPM
            winPMC.SetPriceModValue("Base Price", tmpPM)
            AddPricingHistory("Base Price", tmpPM, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78540, histPM, False)
        End If

        ' Example: width 65 and height 70 store 3452.
        If ((winProps.DV3_FrameHeightValue) <= (81) _
        AndAlso IsVisible(winProps.D3_FrameHeightFree) _
        ) Then
            Dim tmpPM As Single = 0
            tmpPM += (3452)
            Dim histPM As Single = tmpPM
            winPMC.SetPriceModValue("Base Price", tmpPM)
            AddPricingHistory("Base Price", tmpPM, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78541, histPM, False)
        End If

    End Sub

    ''' <summary>
    ''' Leaf for width (59,70] with "Thermo Exterior &amp; Interior". It writes 7186 above 81
    ''' (record 78566) or 4106 otherwise (record 78567).
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77498(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Example: width 65 and height 90 go through R77076, R77491 and this method, storing 7186.
        If ((winProps.DV3_FrameHeightValue) > (81) _
        AndAlso IsVisible(winProps.D3_FrameHeightFree) _
        ) Then
            Dim tmpPM As Single = 0
            tmpPM += (7186)
            Dim histPM As Single = tmpPM
            winPMC.SetPriceModValue("Base Price", tmpPM)
            AddPricingHistory("Base Price", tmpPM, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78566, histPM, False)
        End If

        If ((winProps.DV3_FrameHeightValue) <= (81) _
        AndAlso IsVisible(winProps.D3_FrameHeightFree) _
        ) Then
            Dim tmpPM As Single = 0
            tmpPM += (4106)
            Dim histPM As Single = tmpPM
            winPMC.SetPriceModValue("Base Price", tmpPM)
            AddPricingHistory("Base Price", tmpPM, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78567, histPM, False)
        End If

    End Sub

    ''' <summary>
    ''' Leaf for width (59,70] shared by the five remaining answers. It writes 6573 above 81 (record
    ''' 78552) or 3756 otherwise (record 78553).
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77499(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If ((winProps.DV3_FrameHeightValue) > (81) _
        AndAlso IsVisible(winProps.D3_FrameHeightFree) _
        ) Then
            Dim tmpPM As Single = 0
            tmpPM += (6573)
            Dim histPM As Single = tmpPM
            winPMC.SetPriceModValue("Base Price", tmpPM)
            AddPricingHistory("Base Price", tmpPM, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78552, histPM, False)
        End If

        ' At or below 81 the amount is 3756. That is the same figure R77500 writes, but under a
        ' different record number.
        If ((winProps.DV3_FrameHeightValue) <= (81) _
        AndAlso IsVisible(winProps.D3_FrameHeightFree) _
        ) Then
            Dim tmpPM As Single = 0
            tmpPM += (3756)
            Dim histPM As Single = tmpPM
            winPMC.SetPriceModValue("Base Price", tmpPM)
            AddPricingHistory("Base Price", tmpPM, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78553, histPM, False)
        End If

    End Sub

    ''' <summary>
    ''' Glazing router for widths in (70,83]. The last clause lists the two "Exterior Set Only"
    ''' answers in swapped order, which does not change the result because any matching clause
    ''' selects the same leaf.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77492(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Example: width 83 with this answer reaches R77500.
        If ((winProps.QV4_Glass_GlazingMethodAnswer = ("Single Exterior & Interior")) _
        AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
        ) Then
            GeneratePriceMods_PB9_R77500(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        If ((winProps.QV4_Glass_GlazingMethodAnswer = ("Thermo Exterior & Interior")) _
        AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
        ) Then
            GeneratePriceMods_PB9_R77501(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        ' Any one of these five answers, with the question visible, selects R77502.
        If ((winProps.QV4_Glass_GlazingMethodAnswer = ("Interior Set Only, Thermo")) AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) _
         OrElse ((winProps.QV4_Glass_GlazingMethodAnswer = ("Interior Set Only, Single")) AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) _
         OrElse ((winProps.QV4_Glass_GlazingMethodAnswer = ("Thermo Exterior Single Interior")) AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) _
         OrElse ((winProps.QV4_Glass_GlazingMethodAnswer = ("Exterior Set Only, Single")) AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) _
         OrElse ((winProps.QV4_Glass_GlazingMethodAnswer = ("Exterior Set Only, Thermo")) AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) _
        Then
            GeneratePriceMods_PB9_R77502(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

    ''' <summary>
    ''' Leaf for width (70,83] with "Single Exterior &amp; Interior". It writes 6573 above 81
    ''' (record 78542) or 3756 otherwise (record 78543).
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77500(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' These amounts equal R77499's, but the history records stay distinct, so each branch can
        ' be traced separately.
        If ((winProps.DV3_FrameHeightValue) > (81) _
        AndAlso IsVisible(winProps.D3_FrameHeightFree) _
        ) Then
            Dim tmpPM As Single = 0
            tmpPM += (6573)
            Dim histPM As Single = tmpPM
            winPMC.SetPriceModValue("Base Price", tmpPM)
            AddPricingHistory("Base Price", tmpPM, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78542, histPM, False)
        End If

        If ((winProps.DV3_FrameHeightValue) <= (81) _
        AndAlso IsVisible(winProps.D3_FrameHeightFree) _
        ) Then
            Dim tmpPM As Single = 0
            tmpPM += (3756)
            Dim histPM As Single = tmpPM
            winPMC.SetPriceModValue("Base Price", tmpPM)
            AddPricingHistory("Base Price", tmpPM, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78543, histPM, False)
        End If

    End Sub

    ''' <summary>
    ''' Leaf for width (70,83] with "Thermo Exterior &amp; Interior". It writes 7838 above 81
    ''' (record 78568) or 4479 otherwise (record 78569).
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77501(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If ((winProps.DV3_FrameHeightValue) > (81) _
        AndAlso IsVisible(winProps.D3_FrameHeightFree) _
        ) Then
            Dim tmpPM As Single = 0
            tmpPM += (7838)
            Dim histPM As Single = tmpPM
            winPMC.SetPriceModValue("Base Price", tmpPM)
            AddPricingHistory("Base Price", tmpPM, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78568, histPM, False)
        End If

        ' Example: width 80 and height 81 store 4479.
        If ((winProps.DV3_FrameHeightValue) <= (81) _
        AndAlso IsVisible(winProps.D3_FrameHeightFree) _
        ) Then
            Dim tmpPM As Single = 0
            tmpPM += (4479)
            Dim histPM As Single = tmpPM
            winPMC.SetPriceModValue("Base Price", tmpPM)
            AddPricingHistory("Base Price", tmpPM, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78569, histPM, False)
        End If

    End Sub

    ''' <summary>
    ''' Leaf for width (70,83] shared by the five remaining answers. It writes 7144 above 81 (record
    ''' 78554) or 4082 otherwise (record 78555).
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77502(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        If ((winProps.DV3_FrameHeightValue) > (81) _
        AndAlso IsVisible(winProps.D3_FrameHeightFree) _
        ) Then
            Dim tmpPM As Single = 0
            tmpPM += (7144)
            Dim histPM As Single = tmpPM
            winPMC.SetPriceModValue("Base Price", tmpPM)
            AddPricingHistory("Base Price", tmpPM, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78554, histPM, False)
        End If

        ' The amounts are whole numbers, so the Single holds them exactly.
        If ((winProps.DV3_FrameHeightValue) <= (81) _
        AndAlso IsVisible(winProps.D3_FrameHeightFree) _
        ) Then
            Dim tmpPM As Single = 0
            tmpPM += (4082)
            Dim histPM As Single = tmpPM
            winPMC.SetPriceModValue("Base Price", tmpPM)
            AddPricingHistory("Base Price", tmpPM, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78555, histPM, False)
        End If

    End Sub

    ''' <summary>
    ''' Glazing router for the widest band, (83,94]. It sends each answer group to R77503, R77504 or
    ''' R77505 on the same three-way split as the other bands.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77493(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Example: width 90 with this answer reaches R77503.
        If ((winProps.QV4_Glass_GlazingMethodAnswer = ("Single Exterior & Interior")) _
        AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
        ) Then
            GeneratePriceMods_PB9_R77503(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        ' Thermo on both sides goes to R77504 in this band.
        If ((winProps.QV4_Glass_GlazingMethodAnswer = ("Thermo Exterior & Interior")) _
        AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod) _
        ) Then
            GeneratePriceMods_PB9_R77504(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        ' The five remaining answers, with the question visible, go to R77505.
        If ((winProps.QV4_Glass_GlazingMethodAnswer = ("Interior Set Only, Thermo")) AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) _
         OrElse ((winProps.QV4_Glass_GlazingMethodAnswer = ("Interior Set Only, Single")) AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) _
         OrElse ((winProps.QV4_Glass_GlazingMethodAnswer = ("Thermo Exterior Single Interior")) AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) _
         OrElse ((winProps.QV4_Glass_GlazingMethodAnswer = ("Exterior Set Only, Thermo")) AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) _
         OrElse ((winProps.QV4_Glass_GlazingMethodAnswer = ("Exterior Set Only, Single")) AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) _
        Then
            GeneratePriceMods_PB9_R77505(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

    ''' <summary>
    ''' Leaf for width (83,94] with "Single Exterior &amp; Interior". It writes 8009 above 81
    ''' (record 78544) or 4577 otherwise (record 78545).
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77503(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        ' Example: width 90 and height 100 store 8009 as the base price.
        If ((winProps.DV3_FrameHeightValue) > (81) _
        AndAlso IsVisible(winProps.D3_FrameHeightFree) _
        ) Then
            Dim tmpPM As Single = 0
            tmpPM += (8009)
            Dim histPM As Single = tmpPM
            winPMC.SetPriceModValue("Base Price", tmpPM)
            AddPricingHistory("Base Price", tmpPM, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78544, histPM, False)
        End If

        ' A height of 81 or less, including zero or negative values, takes 4577 when the height
        ' question is visible.
        If ((winProps.DV3_FrameHeightValue) <= (81) _
        AndAlso IsVisible(winProps.D3_FrameHeightFree) _
        ) Then
            Dim tmpPM As Single = 0
            tmpPM += (4577)
            Dim histPM As Single = tmpPM
            winPMC.SetPriceModValue("Base Price", tmpPM)
            AddPricingHistory("Base Price", tmpPM, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 78545, histPM, False)
        End If

    End Sub

#End Region

End Class
