Imports System
Imports ZALDETIA.ContractLibrary
Imports ZALDETIA.DataModelLibrary
Imports ZALDETIA.Foundation
Imports ZALDETIA.Services
Imports ZALDETIA.DataServiceLibrary
Imports ZALDETIA.ContractLibrary.DataContracts
Imports System.Data.SqlClient
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Picks the base price table for this width band from frame height and sill type. A non-PVC
    ''' sill moves to the upper table above 81.188, an all-PVC sill only above 81.5. For example, a
    ''' height of 81.3 goes to R82687 with an all-PVC sill and to R82688 without one. If the height
    ''' field is not visible, neither table runs and this step sets no base price.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77524(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, _
                                       ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, _
                                       ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        'Condition of Table R77524 = 1 , Enter the name and default value of the special price mod.
        Dim bCondition As Boolean = (winProps.DV3_FrameHeightValue <= 81.188F) AndAlso (IsVisible(winProps.D3_FrameHeightFree))
        If bCondition Then
            ' IsAllPVCSill is cached on winProps. Clearing the CFNotSet flag right after the
            ' lookup keeps later tables from calling CustomCondition again. The lookup only
            ' happens once a height test has passed, so a hidden height never triggers it.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            ' Up to 81.188 only a non-PVC sill qualifies here. A PVC sill falls through to the
            ' 81.5 test below, which gives it the wider band.
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        ' Reached when the height is over 81.188 or the sill is all-PVC. Only a PVC sill can still
        ' pass, and only up to 81.5. A non-PVC sill between 81.188 and 81.5 is left to the second
        ' block.
        If Not bCondition Then
            bCondition = (winProps.DV3_FrameHeightValue <= 81.5F) AndAlso (IsVisible(winProps.D3_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82687(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'End of special price mod for Table R77524 price mod condition


        'Condition of Table R77524 = 1 , Enter the name and default value of the special price mod.
        bCondition = (winProps.DV3_FrameHeightValue > 81.188F) AndAlso (IsVisible(winProps.D3_FrameHeightFree))
        ' For a visible height, this block is the exact complement of the first: over 81.188
        ' without a PVC sill, or over 81.5 with one. Keep both cut-offs the same in the two
        ' blocks, or a height near them runs both tables or neither.
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            ' Only a PVC sill gets here, and it needs a height over 81.5.
            bCondition = (winProps.DV3_FrameHeightValue > 81.5F) AndAlso (IsVisible(winProps.D3_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82688(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'End of special price mod for Table R77524 price mod condition

    End Sub
    ''' <summary>
    ''' Base price for the lower height table of R77524. Jambs of 5 1/2" or 5 3/8" cost 5892, and 6
    ''' 5/8" or 7 1/4" cost 6132, so the deeper jambs add 240. Any other jamb answer leaves the base
    ''' price unset here.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82687(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, _
                                       ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, _
                                       ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        'PriceModCalcSet for table  R82687
        Dim dPMValue As Single
        Dim dNewValue As Single

        'Condition for price set of table R82687

        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
            ' The two jamb conditions test disjoint answers, so at most one branch sets the price.
            ' The answer has to match the text exactly, inch mark included; the doubled quote in
            ' the literal stands for one quote character.
            dNewValue = 0

            ' Starting from 0, the result is just the table figure, 5892.
            dNewValue += 5892
            ' dPMValue is the value shown in the history. Here it always equals dNewValue.
            dPMValue = dNewValue
            ' The base price is replaced, as the "=" in the history says, not added to. The same
            ' figure is logged with this row's id so the history matches the price mod.
            winPMC.SetPriceModValue("Base Price", dNewValue)
            AddPricingHistory("Base Price", dNewValue, iUnit, -1, -1, -1, "=", 78371, dPMValue, False)
        End If

        'Condition for price set of table R82687

        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            ' This branch uses its own history row id, so the two jamb groups can be told apart in
            ' the pricing history.
            dNewValue = 0

            dNewValue += 6132
            dPMValue = dNewValue
            winPMC.SetPriceModValue("Base Price", dNewValue)
            AddPricingHistory("Base Price", dNewValue, iUnit, -1, -1, -1, "=", 78373, dPMValue, False)
        End If
        'End of base price price set
    End Sub
    ''' <summary>
    ''' Base price for the upper height table of R77524. Jambs of 5 1/2" or 5 3/8" cost 9200, and 6
    ''' 5/8" or 7 1/4" cost 9440 (+240). Other jamb answers set nothing.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82688(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, _
                                       ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, _
                                       ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        'PriceModCalcSet for table  R82688
        Dim dPMValue As Single
        Dim dNewValue As Single

        'Condition for price set of table R82688

        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
            dNewValue = 0

            dNewValue += 9200
            dPMValue = dNewValue
            winPMC.SetPriceModValue("Base Price", dNewValue)
            AddPricingHistory("Base Price", dNewValue, iUnit, -1, -1, -1, "=", 78372, dPMValue, False)
        End If

        'Condition for price set of table R82688

        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            dNewValue = 0

            dNewValue += 9440
            dPMValue = dNewValue
            winPMC.SetPriceModValue("Base Price", dNewValue)
            AddPricingHistory("Base Price", dNewValue, iUnit, -1, -1, -1, "=", 78374, dPMValue, False)
        End If
        'End of base price price set
    End Sub
    ''' <summary>
    ''' Dispatches on frame width: (0, 89.125] to R77525, (89.125, 105.625] to R77526, (105.625,
    ''' 125.125] to R77527 and (125.125, 141.5] to R77528. Upper bounds are inclusive, so a width of
    ''' exactly 105.625 goes to R77526. The bands do not overlap, so at most one branch runs. A
    ''' width of 0 or less, over 141.5, or a hidden width field matches no band and sets no base
    ''' price. Worked example: width 100, height 81.3, all-PVC sill and jamb 6 5/8" give R77526,
    ''' then R82691, then a base price of 4844. The same window without a PVC sill gives R82692 and
    ''' 7431.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77336(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, _
                                       ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, _
                                       ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        'Condition of Table R77336 = 1 , Enter the name and default value of the special price mod.
        If ((winProps.DV9_FrameWidthValue <= 89.125) AndAlso (IsVisible(winProps.D9_FrameWidthFree))) AndAlso ((winProps.DV9_FrameWidthValue > 0) AndAlso (IsVisible(winProps.D9_FrameWidthFree))) Then
            GeneratePriceMods_PB9_R77525(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
        'End of special price mod for Table R77336 price mod condition


        'Condition of Table R77336 = 1 , Enter the name and default value of the special price mod.
        If ((winProps.DV9_FrameWidthValue <= 105.625) AndAlso (IsVisible(winProps.D9_FrameWidthFree))) AndAlso ((winProps.DV9_FrameWidthValue > 89.125) AndAlso (IsVisible(winProps.D9_FrameWidthFree))) Then
            GeneratePriceMods_PB9_R77526(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
        'End of special price mod for Table R77336 price mod condition


        'Condition of Table R77336 = 1 , Enter the name and default value of the special price mod.
        If ((winProps.DV9_FrameWidthValue > 105.625) AndAlso (IsVisible(winProps.D9_FrameWidthFree))) AndAlso ((winProps.DV9_FrameWidthValue <= 125.125) AndAlso (IsVisible(winProps.D9_FrameWidthFree))) Then
            GeneratePriceMods_PB9_R77527(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
        'End of special price mod for Table R77336 price mod condition


        'Condition of Table R77336 = 1 , Enter the name and default value of the special price mod.
        If ((winProps.DV9_FrameWidthValue > 125.125) AndAlso (IsVisible(winProps.D9_FrameWidthFree))) AndAlso ((winProps.DV9_FrameWidthValue <= 141.5) AndAlso (IsVisible(winProps.D9_FrameWidthFree))) Then
            GeneratePriceMods_PB9_R77528(wsProps, winProps, gaProps, winPMC, iUnit)

        End If
        'End of special price mod for Table R77336 price mod condition

    End Sub
    ''' <summary>
    ''' Height and sill split for the narrowest width band, using the same rule as R77524. A non-PVC
    ''' sill changes table above 81.188, an all-PVC sill above 81.5. The lower table is R82689 and
    ''' the upper is R82690.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77525(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, _
                                       ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, _
                                       ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        'Condition of Table R77525 = 1 , Enter the name and default value of the special price mod.
        Dim bCondition As Boolean = (winProps.DV3_FrameHeightValue <= 81.188F) AndAlso (IsVisible(winProps.D3_FrameHeightFree))
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = (winProps.DV3_FrameHeightValue <= 81.5F) AndAlso (IsVisible(winProps.D3_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82689(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'End of special price mod for Table R77525 price mod condition


        'Condition of Table R77525 = 1 , Enter the name and default value of the special price mod.
        bCondition = (winProps.DV3_FrameHeightValue > 81.188F) AndAlso (IsVisible(winProps.D3_FrameHeightFree))
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = (winProps.DV3_FrameHeightValue > 81.5F) AndAlso (IsVisible(winProps.D3_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82690(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'End of special price mod for Table R77525 price mod condition

    End Sub
    ''' <summary>
    ''' Base price for the lower height table of the narrowest width band. Jambs of 5 1/2" or 5 3/8"
    ''' cost 4341, and 6 5/8" or 7 1/4" cost 4513 (+172). Other jamb answers set nothing.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82689(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, _
                                       ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, _
                                       ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        'PriceModCalcSet for table  R82689
        Dim dPMValue As Single
        Dim dNewValue As Single

        'Condition for price set of table R82689

        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
            dNewValue = 0

            dNewValue += 4341
            dPMValue = dNewValue
            winPMC.SetPriceModValue("Base Price", dNewValue)
            AddPricingHistory("Base Price", dNewValue, iUnit, -1, -1, -1, "=", 78351, dPMValue, False)
        End If

        'Condition for price set of table R82689

        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            dNewValue = 0

            dNewValue += 4513
            dPMValue = dNewValue
            winPMC.SetPriceModValue("Base Price", dNewValue)
            AddPricingHistory("Base Price", dNewValue, iUnit, -1, -1, -1, "=", 78353, dPMValue, False)
        End If
        'End of base price price set
    End Sub
    ''' <summary>
    ''' Base price for the upper height table of the narrowest width band. Jambs of 5 1/2" or 5 3/8"
    ''' cost 6490, and 6 5/8" or 7 1/4" cost 6662 (+172). Other jamb answers set nothing.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82690(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, _
                                       ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, _
                                       ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        'PriceModCalcSet for table  R82690
        Dim dPMValue As Single
        Dim dNewValue As Single

        'Condition for price set of table R82690

        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
            dNewValue = 0

            dNewValue += 6490
            dPMValue = dNewValue
            winPMC.SetPriceModValue("Base Price", dNewValue)
            AddPricingHistory("Base Price", dNewValue, iUnit, -1, -1, -1, "=", 78352, dPMValue, False)
        End If

        'Condition for price set of table R82690

        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            dNewValue = 0

            dNewValue += 6662
            dPMValue = dNewValue
            winPMC.SetPriceModValue("Base Price", dNewValue)
            AddPricingHistory("Base Price", dNewValue, iUnit, -1, -1, -1, "=", 78354, dPMValue, False)
        End If
        'End of base price price set
    End Sub
    ''' <summary>
    ''' Height and sill split for widths over 89.125 up to 105.625. The cut-offs are 81.188 for a
    ''' non-PVC sill and 81.5 for an all-PVC sill. The lower table is R82691 and the upper is
    ''' R82692.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77526(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, _
                                       ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, _
                                       ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        'Condition of Table R77526 = 1 , Enter the name and default value of the special price mod.
        Dim bCondition As Boolean = (winProps.DV3_FrameHeightValue <= 81.188F) AndAlso (IsVisible(winProps.D3_FrameHeightFree))
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = (winProps.DV3_FrameHeightValue <= 81.5F) AndAlso (IsVisible(winProps.D3_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82691(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'End of special price mod for Table R77526 price mod condition


        'Condition of Table R77526 = 1 , Enter the name and default value of the special price mod.
        bCondition = (winProps.DV3_FrameHeightValue > 81.188F) AndAlso (IsVisible(winProps.D3_FrameHeightFree))
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = (winProps.DV3_FrameHeightValue > 81.5F) AndAlso (IsVisible(winProps.D3_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82692(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'End of special price mod for Table R77526 price mod condition

    End Sub
    ''' <summary>
    ''' Base price for the lower height table of widths over 89.125 up to 105.625. Jambs of 5 1/2"
    ''' or 5 3/8" cost 4650, and 6 5/8" or 7 1/4" cost 4844 (+194). Other jamb answers set nothing.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82691(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, _
                                       ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, _
                                       ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        'PriceModCalcSet for table  R82691
        Dim dPMValue As Single
        Dim dNewValue As Single

        'Condition for price set of table R82691

        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
            dNewValue = 0

            dNewValue += 4650
            dPMValue = dNewValue
            winPMC.SetPriceModValue("Base Price", dNewValue)
            AddPricingHistory("Base Price", dNewValue, iUnit, -1, -1, -1, "=", 78359, dPMValue, False)
        End If

        'Condition for price set of table R82691

        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            dNewValue = 0

            dNewValue += 4844
            dPMValue = dNewValue
            winPMC.SetPriceModValue("Base Price", dNewValue)
            AddPricingHistory("Base Price", dNewValue, iUnit, -1, -1, -1, "=", 78361, dPMValue, False)
        End If
        'End of base price price set
    End Sub
    ''' <summary>
    ''' Base price for the upper height table of widths over 89.125 up to 105.625. Jambs of 5 1/2"
    ''' or 5 3/8" cost 7237, and 6 5/8" or 7 1/4" cost 7431 (+194). Other jamb answers set nothing.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82692(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, _
                                       ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, _
                                       ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        'PriceModCalcSet for table  R82692
        Dim dPMValue As Single
        Dim dNewValue As Single

        'Condition for price set of table R82692

        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
            dNewValue = 0

            dNewValue += 7237
            dPMValue = dNewValue
            winPMC.SetPriceModValue("Base Price", dNewValue)
            AddPricingHistory("Base Price", dNewValue, iUnit, -1, -1, -1, "=", 78360, dPMValue, False)
        End If

        'Condition for price set of table R82692

        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            dNewValue = 0

            dNewValue += 7431
            dPMValue = dNewValue
            winPMC.SetPriceModValue("Base Price", dNewValue)
            AddPricingHistory("Base Price", dNewValue, iUnit, -1, -1, -1, "=", 78362, dPMValue, False)
        End If
        'End of base price price set
    End Sub
    ''' <summary>
    ''' Height and sill split for widths over 105.625 up to 125.125. The cut-offs are 81.188 for a
    ''' non-PVC sill and 81.5 for an all-PVC sill. The lower table is R82693 and the upper is
    ''' R82694.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77527(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, _
                                       ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, _
                                       ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        'Condition of Table R77527 = 1 , Enter the name and default value of the special price mod.
        Dim bCondition As Boolean = (winProps.DV3_FrameHeightValue <= 81.188F) AndAlso (IsVisible(winProps.D3_FrameHeightFree))
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = (winProps.DV3_FrameHeightValue <= 81.5F) AndAlso (IsVisible(winProps.D3_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82693(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'End of special price mod for Table R77527 price mod condition


        'Condition of Table R77527 = 1 , Enter the name and default value of the special price mod.
        bCondition = (winProps.DV3_FrameHeightValue > 81.188F) AndAlso (IsVisible(winProps.D3_FrameHeightFree))
        If bCondition Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bCondition = Not winProps.CF_IsAllPVCSill
        End If
        If Not bCondition Then
            bCondition = (winProps.DV3_FrameHeightValue > 81.5F) AndAlso (IsVisible(winProps.D3_FrameHeightFree))
            If bCondition Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New NonCS_Pricing.CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bCondition = winProps.CF_IsAllPVCSill
            End If
        End If
        If bCondition Then
            GeneratePriceMods_PB9_R82694(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        'End of special price mod for Table R77527 price mod condition

    End Sub
    ''' <summary>
    ''' Base price for the lower height table of widths over 105.625 up to 125.125. Jambs of 5 1/2"
    ''' or 5 3/8" cost 5348, and 6 5/8" or 7 1/4" cost 5542 (+194). Other jamb answers set nothing.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82693(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, _
                                       ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, _
                                       ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        'PriceModCalcSet for table  R82693
        Dim dPMValue As Single
        Dim dNewValue As Single

        'Condition for price set of table R82693

        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
            dNewValue = 0

            dNewValue += 5348
            dPMValue = dNewValue
            winPMC.SetPriceModValue("Base Price", dNewValue)
            AddPricingHistory("Base Price", dNewValue, iUnit, -1, -1, -1, "=", 78363, dPMValue, False)
        End If

        'Condition for price set of table R82693

        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            dNewValue = 0

            dNewValue += 5542
            dPMValue = dNewValue
            winPMC.SetPriceModValue("Base Price", dNewValue)
            AddPricingHistory("Base Price", dNewValue, iUnit, -1, -1, -1, "=", 78365, dPMValue, False)
        End If
        'End of base price price set
    End Sub
    ''' <summary>
    ''' Base price for the upper height table of widths over 105.625 up to 125.125. Jambs of 5 1/2"
    ''' or 5 3/8" cost 8389, and 6 5/8" or 7 1/4" cost 8582 (+193). Other jamb answers set nothing.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R82694(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, _
                                       ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, _
                                       ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)

        'PriceModCalcSet for table  R82694
        Dim dPMValue As Single
        Dim dNewValue As Single

        'Condition for price set of table R82694

        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""")) Then
            dNewValue = 0

            dNewValue += 8389
            dPMValue = dNewValue
            winPMC.SetPriceModValue("Base Price", dNewValue)
            AddPricingHistory("Base Price", dNewValue, iUnit, -1, -1, -1, "=", 78364, dPMValue, False)
        End If

        'Condition for price set of table R82694

        If ((winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""") OrElse (winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""")) Then
            dNewValue = 0

            dNewValue += 8582
            dPMValue = dNewValue
            winPMC.SetPriceModValue("Base Price", dNewValue)
            AddPricingHistory("Base Price", dNewValue, iUnit, -1, -1, -1, "=", 78366, dPMValue, False)
        End If
        'End of base price price set
    End Sub

End Class
