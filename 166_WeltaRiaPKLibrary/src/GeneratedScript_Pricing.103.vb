' Sets the "Base Price" price mod of one window unit from its operating-panel answer, frame width,
' frame height, an all-PVC-sill custom condition and its base jamb depth answer. Control runs as a
' tree. R63147 picks a branch by panel answer, and R64611 picks one of four frame width bands.
' Each band routine then picks a short or tall height leaf, and each leaf writes a fixed price
' into winPMC and logs it through AddPricingHistory. The IsAllPVCSill result is cached on winProps
' behind the CFNotSet_IsAllPVCSill flag, so CustomCondition runs only while that flag is still
' True. A unit whose inputs fall outside every band or answer list reaches no leaf, so no base
' price is written by these routines.
Imports WeltaRia.DataAccessInterface
Imports Microsoft.Win32
Imports System.Math

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Entry point of this tree. The three panel answers in the first test and the two in the
    ''' second are different strings, so at most one of the two calls runs. Each test also requires
    ''' the operating-panel question to be visible, so a hidden question prices nothing here even if
    ''' its answer text matches.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R63147(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        '*** This sub acts as a wrapper to call other Rule subs in this module.


        If (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) OrElse (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Left & Right Operating Panels" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) OrElse (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Right Operating Panel (Exterior View 3LITE)" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) Then
            ' Left, right, or both operating panels all share the width-band pricing of R64611.
            Call GeneratePriceMods_PB7_R64611(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Center-panel configurations are handed to R64612 instead of the width bands.
        If (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) OrElse (winProps.QV32_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right" AndAlso IsVisible(winProps.Q32_UnitType_OperatingPanelExteriorView)) Then
            Call GeneratePriceMods_PB7_R64612(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub
    ''' <summary>
    ''' Sorts the unit into one of four frame width bands: (0, 87.6875], (87.6875, 104.1875],
    ''' (104.1875, 123.6875] and (123.6875, 140]. Adjacent bands share a boundary that is open on
    ''' one side, so a visible width matches at most one call. A width of 0 or less, a width above
    ''' 140, or a hidden width field matches none. Example: width 104.1875 fails the third test,
    ''' which needs more than 104.1875, and passes the second, so R62994 runs.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R64611(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        '*** This sub acts as a wrapper to call other Rule subs in this module.


        If (winProps.DV5_FrameWidthValue > 0.0 AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso (winProps.DV5_FrameWidthValue <= 87.6875 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
            Call GeneratePriceMods_PB7_R62992(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Example: width 100 is above 87.6875 and at most 104.1875, so only this band runs.
        If (winProps.DV5_FrameWidthValue <= 104.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso (winProps.DV5_FrameWidthValue > 87.6875 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
            Call GeneratePriceMods_PB7_R62994(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Width 123.6875 lands here, not in the last band, because the last band's lower bound is
        ' exclusive.
        If (winProps.DV5_FrameWidthValue <= 123.6875 AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso (winProps.DV5_FrameWidthValue > 104.1875 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
            Call GeneratePriceMods_PB7_R64378(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' The upper limit 140 is inclusive; a width of 140.0625 gets no base price from this
        ' routine.
        If (winProps.DV5_FrameWidthValue > 123.6875 AndAlso IsVisible(winProps.D5_FrameWidthFree)) AndAlso (winProps.DV5_FrameWidthValue <= 140.0 AndAlso IsVisible(winProps.D5_FrameWidthFree)) Then
            Call GeneratePriceMods_PB7_R64388(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub
    ''' <summary>
    ''' Chooses between the short and tall price for the narrowest band. The height cut-off depends
    ''' on the sill: without an all-PVC sill a height up to 81.1875 counts as short, and with one
    ''' the limit rises to 81.5. The two groups below compute the two sides of that split, so a
    ''' visible height reaches exactly one leaf and a hidden height reaches none. Example: height
    ''' 81.3 with an all-PVC sill fails 81.1875, passes 81.5 with the sill true, and goes to R79660;
    ''' the same height without the sill goes to R79661.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R62992(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        '*** This sub acts as a wrapper to call other Rule subs in this module.
        Dim bConditionMet As Boolean

        ' First alternative of the short case: height at or under 81.1875 with the sill condition
        ' false.
        bConditionMet = (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bConditionMet Then
            ' Lazy fill of the shared cache. The custom condition is computed on first use only,
            ' then the flag is cleared so later checks in this routine and the sibling band
            ' routines reuse the stored value. It is reached only after a height test has passed,
            ' so with a hidden height field it is never evaluated.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' A PVC sill at this height does not end the short case. It falls through to the 81.5
            ' test below, which gives PVC sills the higher limit.
            bConditionMet = Not winProps.CF_IsAllPVCSill
        End If
        ' Second alternative: height at or under 81.5 with the sill condition true. This is also
        ' reached when the height exceeded 81.1875.
        If Not bConditionMet Then
            bConditionMet = (winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bConditionMet Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bConditionMet = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Short-frame price for widths up to 87.6875.
        If bConditionMet Then
            Call GeneratePriceMods_PB7_R79660(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Mirror of the short test: height above 81.1875 without the PVC sill, or above 81.5 with
        ' it. Because each cut-off is the complement of the one above, a given height and sill
        ' value satisfy exactly one of the two groups. Example: height 81.5 with the PVC sill
        ' fails both alternatives here, since 81.5 is not above 81.5, matching its short result
        ' above.
        bConditionMet = (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bConditionMet Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bConditionMet = Not winProps.CF_IsAllPVCSill
        End If
        ' Above 81.5 with the PVC sill. A PVC-sill unit between 81.1875 and 81.5 fails here
        ' because it was already priced as short.
        If Not bConditionMet Then
            bConditionMet = (winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bConditionMet Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bConditionMet = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Tall-frame price for widths up to 87.6875.
        If bConditionMet Then
            Call GeneratePriceMods_PB7_R79661(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub
    ''' <summary>
    ''' Leaf routine that writes the short-frame, narrowest-band base price chosen by base jamb
    ''' depth. The two shallower depths share 5608 and the two deeper share 5743. Any other answer,
    ''' including an empty one, leaves the Base Price mod untouched. wsProps and gaProps are not
    ''' read.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R79660(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        '*** Single CASE statement with 2 conditions
        Dim NewValue As Single
        Dim basePrice As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            basePrice = 0.0
            ' basePrice starts at zero, so the mod value equals the constant. The whole numbers
            ' used here are exactly representable as Single.
            basePrice = basePrice + 5608.0
            NewValue = basePrice
            ' basePrice is passed to SetPriceModValue under the name Base Price. The history entry
            ' that follows records the same value with the operator "=" and a rule number unique
            ' to this branch: 63332 here, and 63333 for the deeper depths.
            winPMC.SetPriceModValue("Base Price", basePrice)
            Call AddPricingHistory("Base Price", basePrice, iUnit, -1.0, -1, -1.0, "=", 63332, NewValue, False)
        ElseIf winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            basePrice = 0.0
            basePrice = basePrice + 5743.0
            NewValue = basePrice
            winPMC.SetPriceModValue("Base Price", basePrice)
            Call AddPricingHistory("Base Price", basePrice, iUnit, -1.0, -1, -1.0, "=", 63333, NewValue, False)
        End If
    End Sub
    ''' <summary>
    ''' Tall-frame counterpart of R79660 for widths up to 87.6875. It writes 7049 for the two
    ''' shallower depths and 7183 for the deeper ones, logged under rule numbers 74950 and 74951.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R79661(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        '*** Single CASE statement with 2 conditions
        Dim NewValue As Single
        Dim basePrice As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            basePrice = 0.0
            basePrice = basePrice + 7049.0
            NewValue = basePrice
            winPMC.SetPriceModValue("Base Price", basePrice)
            Call AddPricingHistory("Base Price", basePrice, iUnit, -1.0, -1, -1.0, "=", 74950, NewValue, False)
        ElseIf winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            basePrice = 0.0
            basePrice = basePrice + 7183.0
            NewValue = basePrice
            winPMC.SetPriceModValue("Base Price", basePrice)
            Call AddPricingHistory("Base Price", basePrice, iUnit, -1.0, -1, -1.0, "=", 74951, NewValue, False)
        End If
    End Sub
    ''' <summary>
    ''' Applies the same height and sill split as R62992 to widths over 87.6875 up to 104.1875.
    ''' Short frames go to R79662 and tall frames to R79663.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R62994(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        '*** This sub acts as a wrapper to call other Rule subs in this module.
        Dim bConditionMet As Boolean

        bConditionMet = (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bConditionMet Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bConditionMet = Not winProps.CF_IsAllPVCSill
        End If
        If Not bConditionMet Then
            bConditionMet = (winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bConditionMet Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bConditionMet = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Height and sill picked the short case for the second band.
        If bConditionMet Then
            Call GeneratePriceMods_PB7_R79662(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        bConditionMet = (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bConditionMet Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bConditionMet = Not winProps.CF_IsAllPVCSill
        End If
        If Not bConditionMet Then
            bConditionMet = (winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bConditionMet Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bConditionMet = winProps.CF_IsAllPVCSill
            End If
        End If
        ' Height and sill picked the tall case for the second band.
        If bConditionMet Then
            Call GeneratePriceMods_PB7_R79663(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub
    ''' <summary>
    ''' Short-frame price for the second width band: 6047 for "5 3/8""" or "5 1/2""", and 6194 for
    ''' "6 5/8""" or "7 1/4""". The depth answers are tested in the reverse order to R79660, which
    ''' changes nothing because the two lists share no value.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R79662(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        '*** Single CASE statement with 2 conditions
        Dim NewValue As Single
        Dim basePrice As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            basePrice = 0.0
            basePrice = basePrice + 6047.0
            NewValue = basePrice
            winPMC.SetPriceModValue("Base Price", basePrice)
            Call AddPricingHistory("Base Price", basePrice, iUnit, -1.0, -1, -1.0, "=", 64372, NewValue, False)
        ElseIf winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            basePrice = 0.0
            basePrice = basePrice + 6194.0
            NewValue = basePrice
            winPMC.SetPriceModValue("Base Price", basePrice)
            Call AddPricingHistory("Base Price", basePrice, iUnit, -1.0, -1, -1.0, "=", 64373, NewValue, False)
        End If
    End Sub
    ''' <summary>
    ''' Tall-frame price for the second width band: 7470 or 7617 by jamb depth, logged as rules
    ''' 74952 and 74953.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R79663(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        '*** Single CASE statement with 2 conditions
        Dim NewValue As Single
        Dim basePrice As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            basePrice = 0.0
            basePrice = basePrice + 7470.0
            NewValue = basePrice
            winPMC.SetPriceModValue("Base Price", basePrice)
            Call AddPricingHistory("Base Price", basePrice, iUnit, -1.0, -1, -1.0, "=", 74952, NewValue, False)
        ElseIf winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            basePrice = 0.0
            basePrice = basePrice + 7617.0
            NewValue = basePrice
            winPMC.SetPriceModValue("Base Price", basePrice)
            Call AddPricingHistory("Base Price", basePrice, iUnit, -1.0, -1, -1.0, "=", 74953, NewValue, False)
        End If
    End Sub
    ''' <summary>
    ''' Third width band, over 104.1875 up to 123.6875, with the same sill-dependent 81.1875 / 81.5
    ''' height split. Short frames go to R79664 and tall frames to R79665.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R64378(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        '*** This sub acts as a wrapper to call other Rule subs in this module.
        Dim bConditionMet As Boolean

        bConditionMet = (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bConditionMet Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bConditionMet = Not winProps.CF_IsAllPVCSill
        End If
        If Not bConditionMet Then
            bConditionMet = (winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bConditionMet Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bConditionMet = winProps.CF_IsAllPVCSill
            End If
        End If
        If bConditionMet Then
            Call GeneratePriceMods_PB7_R79664(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        bConditionMet = (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bConditionMet Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bConditionMet = Not winProps.CF_IsAllPVCSill
        End If
        If Not bConditionMet Then
            bConditionMet = (winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bConditionMet Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bConditionMet = winProps.CF_IsAllPVCSill
            End If
        End If
        If bConditionMet Then
            Call GeneratePriceMods_PB7_R79665(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub
    ''' <summary>
    ''' Short-frame price for the third band: 6801 for the shallower depths and 6948 for the deeper,
    ''' logged as rules 64379 and 64377 respectively.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R79664(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        '*** Single CASE statement with 2 conditions
        Dim NewValue As Single
        Dim basePrice As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            basePrice = 0.0
            basePrice = basePrice + 6801.0
            NewValue = basePrice
            winPMC.SetPriceModValue("Base Price", basePrice)
            Call AddPricingHistory("Base Price", basePrice, iUnit, -1.0, -1, -1.0, "=", 64379, NewValue, False)
        ElseIf winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            basePrice = 0.0
            basePrice = basePrice + 6948.0
            NewValue = basePrice
            winPMC.SetPriceModValue("Base Price", basePrice)
            Call AddPricingHistory("Base Price", basePrice, iUnit, -1.0, -1, -1.0, "=", 64377, NewValue, False)
        End If
    End Sub
    ''' <summary>
    ''' Tall-frame price for the third band: 9357 or 9531. For the shallower depths this is a rise
    ''' of 2556 over the short price of 6801, the largest short-to-tall step among the leaves in
    ''' this file.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R79665(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        '*** Single CASE statement with 2 conditions
        Dim NewValue As Single
        Dim basePrice As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            basePrice = 0.0
            basePrice = basePrice + 9357.0
            NewValue = basePrice
            winPMC.SetPriceModValue("Base Price", basePrice)
            Call AddPricingHistory("Base Price", basePrice, iUnit, -1.0, -1, -1.0, "=", 74954, NewValue, False)
        ElseIf winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            basePrice = 0.0
            basePrice = basePrice + 9531.0
            NewValue = basePrice
            winPMC.SetPriceModValue("Base Price", basePrice)
            Call AddPricingHistory("Base Price", basePrice, iUnit, -1.0, -1, -1.0, "=", 74955, NewValue, False)
        End If
    End Sub
    ''' <summary>
    ''' Widest band, over 123.6875 up to 140. Short frames go to R79666 and tall frames go to
    ''' R79667.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R64388(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        '*** This sub acts as a wrapper to call other Rule subs in this module.
        Dim bConditionMet As Boolean

        bConditionMet = (winProps.DV24_FrameHeightValue <= 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bConditionMet Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bConditionMet = Not winProps.CF_IsAllPVCSill
        End If
        If Not bConditionMet Then
            bConditionMet = (winProps.DV24_FrameHeightValue <= 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bConditionMet Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bConditionMet = winProps.CF_IsAllPVCSill
            End If
        End If
        If bConditionMet Then
            Call GeneratePriceMods_PB7_R79666(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        bConditionMet = (winProps.DV24_FrameHeightValue > 81.1875 AndAlso IsVisible(winProps.D24_FrameHeightFree))
        If bConditionMet Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bConditionMet = Not winProps.CF_IsAllPVCSill
        End If
        If Not bConditionMet Then
            bConditionMet = (winProps.DV24_FrameHeightValue > 81.5 AndAlso IsVisible(winProps.D24_FrameHeightFree))
            If bConditionMet Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bConditionMet = winProps.CF_IsAllPVCSill
            End If
        End If
        If bConditionMet Then
            Call GeneratePriceMods_PB7_R79667(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub
    ''' <summary>
    ''' Short-frame price for the widest band: 7894 for the shallower depths and 8068 for the
    ''' deeper, logged as rules 64386 and 64387. If the depth answer matches neither list, any Base
    ''' Price already in winPMC stays as it was.
    ''' </summary>
    <WeltaRia.JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R79666(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Int32)
        '*** Single CASE statement with 2 conditions
        Dim NewValue As Single
        Dim basePrice As Single
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" Then
            basePrice = 0.0
            basePrice = basePrice + 7894.0
            NewValue = basePrice
            winPMC.SetPriceModValue("Base Price", basePrice)
            Call AddPricingHistory("Base Price", basePrice, iUnit, -1.0, -1, -1.0, "=", 64386, NewValue, False)
        ElseIf winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            basePrice = 0.0
            basePrice = basePrice + 8068.0
            NewValue = basePrice
            winPMC.SetPriceModValue("Base Price", basePrice)
            Call AddPricingHistory("Base Price", basePrice, iUnit, -1.0, -1, -1.0, "=", 64387, NewValue, False)
        End If
    End Sub

End Class
