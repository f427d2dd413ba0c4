Option Strict Off
Option Explicit On

Imports System.Math
Imports WeltaRia.VSAPKLibrary

Partial Public Class GeneratedScript_Pricing : Inherits NonCS_Pricing

#Region "Generated Script"
    ''' <summary>
    ''' Sets Base Price for an OXO triple door, keyed on the containing unit's width. One table
    ''' covers frame heights up to 81.5 and a second covers heights above it. The two height tests
    ''' are complementary, so for an ordinary height exactly one lookup and one history entry
    ''' happen.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89438(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer) 'Function Contributor - OXO 5/8" and Below # EQ 2023 ODY TDM OXOX 5/6_ Add Base Pricing - OXO
        If winProps.DV3_FrameHeightValue <= 81.5 Then
            Dim fAnswerValue As Single = winPMC.ContainingUnit.Width 'Answer's value
            ' The unit width is the lookup key and "0" is passed as the second argument. The price
            ' book id selects which book's table is read. For example, a unit 95.25 wide and 80
            ' high reads the first table at 95.25.
            Dim fPriceModValue As Single = DataAccess.LookupPricingDim("2023 ODY Triple Door Base Price OXO 5 610", "0", fAnswerValue,  , , m_iPriceBookID) 'PM value output from lookup
            ' The history records the looked-up value unchanged with the "=" operator, because
            ' nothing is added to or scaled from the lookup.
            Dim fCalculatedPrice As Single = fPriceModValue 'Calculated price for Pricing History

            'PriceModContainer should be used to set PriceMod value.
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            'Add Pricing History
            AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, -1, -1, "=", 89429, fCalculatedPrice)
        End If

        ' This test is strictly greater than, so a height of exactly 81.5 stays in the branch
        ' above. A height of 81.6 reads the second table.
        If winProps.DV3_FrameHeightValue > 81.5 Then
            Dim fAnswerValue As Single = winPMC.ContainingUnit.Width 'Answer's value
            Dim fPriceModValue As Single = DataAccess.LookupPricingDim("2023 ODY Triple Door Base Price OXO 5 80", "0", fAnswerValue,  , , m_iPriceBookID) 'PM value output from lookup
            Dim fCalculatedPrice As Single = fPriceModValue 'Calculated price for Pricing History

            'PriceModContainer should be used to set PriceMod value.
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            'Add Pricing History
            AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, -1, -1, "=", 89430, fCalculatedPrice)
        End If

    End Sub
    ''' <summary>
    ''' Same height split as R89438, but reading the OXO 7 tables. History ids 89440 and 89441
    ''' identify this method's two branches.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89439(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer) 'Function Contributor - OXO 7/8" # EQ 2023 ODY TDM OXOX 7/6_ Add Base Pricing - OXO
        If winProps.DV3_FrameHeightValue <= 81.5 Then
            Dim fAnswerValue As Single = winPMC.ContainingUnit.Width 'Answer's value
            Dim fPriceModValue As Single = DataAccess.LookupPricingDim("2023 ODY Triple Door Base Price OXO 7 610", "0", fAnswerValue,  , , m_iPriceBookID) 'PM value output from lookup
            Dim fCalculatedPrice As Single = fPriceModValue 'Calculated price for Pricing History

            'PriceModContainer should be used to set PriceMod value.
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            'Add Pricing History
            AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, -1, -1, "=", 89440, fCalculatedPrice)
        End If

        If winProps.DV3_FrameHeightValue > 81.5 Then
            Dim fAnswerValue As Single = winPMC.ContainingUnit.Width 'Answer's value
            Dim fPriceModValue As Single = DataAccess.LookupPricingDim("2023 ODY Triple Door Base Price OXO 7 80", "0", fAnswerValue,  , , m_iPriceBookID) 'PM value output from lookup
            Dim fCalculatedPrice As Single = fPriceModValue 'Calculated price for Pricing History

            'PriceModContainer should be used to set PriceMod value.
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            'Add Pricing History
            AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, -1, -1, "=", 89441, fCalculatedPrice)
        End If

    End Sub
    ''' <summary>
    ''' Routes XOX triple-door base pricing by jamb depth. 5 1/2" and 5 3/8" go to R89435, and 7
    ''' 1/4" and 6 5/8" go to R89434.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89431(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer) 'Function Contributor - XOX_5/8" and Below # EQ 2023 ODY TDM OXOX 5/6 XOX_ Add Base Price - XOX
        ' AndAlso binds tighter than OrElse, so only the 5 1/2" answer needs the jamb depth
        ' question to be visible. The 5 3/8" answer reaches R89435 even when that question is
        ' hidden.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" AndAlso IsVisible(winProps.Q11_Frame_BaseJambDepth) OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            GeneratePriceMods_PB9_R89435(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' These two answers are taken whether or not the jamb depth question is visible. The
        ' strings differ from those above, so at most one child runs. Any other jamb depth answer
        ' leaves Base Price unset by this method.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            GeneratePriceMods_PB9_R89434(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub
    ''' <summary>
    ''' Same height split, reading the XOX 5 triple-door tables. Only R89431 calls it, after the
    ''' jamb depth test.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89435(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer) 'Function Contributor - XOX 5/8" and Below # EQ 2023 ODY TDM OXOX 5/6 XOX_ Add Base Price - XOX
        If winProps.DV3_FrameHeightValue <= 81.5 Then
            Dim fAnswerValue As Single = winPMC.ContainingUnit.Width 'Answer's value
            Dim fPriceModValue As Single = DataAccess.LookupPricingDim("2023 ODY Triple Door Base Price XOX 5 610", "0", fAnswerValue,  , , m_iPriceBookID) 'PM value output from lookup
            Dim fCalculatedPrice As Single = fPriceModValue 'Calculated price for Pricing History

            'PriceModContainer should be used to set PriceMod value.
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            'Add Pricing History
            AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, -1, -1, "=", 89436, fCalculatedPrice)
        End If

        If winProps.DV3_FrameHeightValue > 81.5 Then
            Dim fAnswerValue As Single = winPMC.ContainingUnit.Width 'Answer's value
            Dim fPriceModValue As Single = DataAccess.LookupPricingDim("2023 ODY Triple Door Base Price XOX 5 80", "0", fAnswerValue,  , , m_iPriceBookID) 'PM value output from lookup
            Dim fCalculatedPrice As Single = fPriceModValue 'Calculated price for Pricing History

            'PriceModContainer should be used to set PriceMod value.
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            'Add Pricing History
            AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, -1, -1, "=", 89437, fCalculatedPrice)
        End If

    End Sub
    ''' <summary>
    ''' Same height split, reading the XOX 7 triple-door tables. Only R89431 calls it, for 7 1/4" or
    ''' 6 5/8".
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89434(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer) 'Function Contributor - XOX 7/8" # EQ 2023 ODY TDM OXOX 7/6 XOX_ Add Base Price - XOX
        If winProps.DV3_FrameHeightValue <= 81.5 Then
            Dim fAnswerValue As Single = winPMC.ContainingUnit.Width 'Answer's value
            Dim fPriceModValue As Single = DataAccess.LookupPricingDim("2023 ODY Triple Door Base Price XOX 7 610", "0", fAnswerValue,  , , m_iPriceBookID) 'PM value output from lookup
            Dim fCalculatedPrice As Single = fPriceModValue 'Calculated price for Pricing History

            'PriceModContainer should be used to set PriceMod value.
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            'Add Pricing History
            AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, -1, -1, "=", 89432, fCalculatedPrice)
        End If

        If winProps.DV3_FrameHeightValue > 81.5 Then
            Dim fAnswerValue As Single = winPMC.ContainingUnit.Width 'Answer's value
            Dim fPriceModValue As Single = DataAccess.LookupPricingDim("2023 ODY Triple Door Base Price XOX 7 80", "0", fAnswerValue,  , , m_iPriceBookID) 'PM value output from lookup
            Dim fCalculatedPrice As Single = fPriceModValue 'Calculated price for Pricing History

            'PriceModContainer should be used to set PriceMod value.
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            'Add Pricing History
            AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, -1, -1, "=", 89433, fCalculatedPrice)
        End If

    End Sub
    ''' <summary>
    ''' Quad door counterpart of R89431. The jamb depth routing and its AndAlso/OrElse grouping are
    ''' the same, leading into R89421 or R89424.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89420(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer) 'Function Contributor - XOX_5/8" and Below # EQ 2023 ODY QD 5/6 XOX_ Add Base Price - XOX
        ' As in R89431, only 5 1/2" is gated by visibility here; 5 3/8" reaches R89421 regardless.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" AndAlso IsVisible(winProps.Q11_Frame_BaseJambDepth) OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            GeneratePriceMods_PB9_R89421(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Like R89431, this pair has no visibility check, and its answers cannot overlap the first
        ' test.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            GeneratePriceMods_PB9_R89424(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub
    ''' <summary>
    ''' Quad door 5 tables with the same 81.5 split, so exactly one lookup runs for a given height.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89421(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer) 'Function Contributor - XOX_5/8" and Below # EQ 2023 ODY QD 5/6 XOX_ Add Base Price - XOX
        If winProps.DV3_FrameHeightValue <= 81.5 Then
            Dim fAnswerValue As Single = winPMC.ContainingUnit.Width 'Answer's value
            Dim fPriceModValue As Single = DataAccess.LookupPricingDim("2023 ODY Quad Door Base Price 5 610", "0", fAnswerValue,  , , m_iPriceBookID) 'PM value output from lookup
            Dim fCalculatedPrice As Single = fPriceModValue 'Calculated price for Pricing History

            'PriceModContainer should be used to set PriceMod value.
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            'Add Pricing History
            AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, -1, -1, "=", 89422, fCalculatedPrice)
        End If

        If winProps.DV3_FrameHeightValue > 81.5 Then
            Dim fAnswerValue As Single = winPMC.ContainingUnit.Width 'Answer's value
            Dim fPriceModValue As Single = DataAccess.LookupPricingDim("2023 ODY Quad Door Base Price 5 80", "0", fAnswerValue,  , , m_iPriceBookID) 'PM value output from lookup
            Dim fCalculatedPrice As Single = fPriceModValue 'Calculated price for Pricing History

            'PriceModContainer should be used to set PriceMod value.
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            'Add Pricing History
            AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, -1, -1, "=", 89423, fCalculatedPrice)
        End If

    End Sub
    ''' <summary>
    ''' Quad door 7 tables with the same 81.5 split, so exactly one lookup runs for a given height.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89424(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer) 'Function Contributor - XOX 7/8" # EQ 2023 ODY QD 7/6 XOX_ Add Base Price - XOX
        If winProps.DV3_FrameHeightValue <= 81.5 Then
            Dim fAnswerValue As Single = winPMC.ContainingUnit.Width 'Answer's value
            Dim fPriceModValue As Single = DataAccess.LookupPricingDim("2023 ODY Quad Door Base Price 7 610", "0", fAnswerValue,  , , m_iPriceBookID) 'PM value output from lookup
            Dim fCalculatedPrice As Single = fPriceModValue 'Calculated price for Pricing History

            'PriceModContainer should be used to set PriceMod value.
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            'Add Pricing History
            AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, -1, -1, "=", 89425, fCalculatedPrice)
        End If

        If winProps.DV3_FrameHeightValue > 81.5 Then
            Dim fAnswerValue As Single = winPMC.ContainingUnit.Width 'Answer's value
            Dim fPriceModValue As Single = DataAccess.LookupPricingDim("2023 ODY Quad Door Base Price 7 80", "0", fAnswerValue,  , , m_iPriceBookID) 'PM value output from lookup
            Dim fCalculatedPrice As Single = fPriceModValue 'Calculated price for Pricing History

            'PriceModContainer should be used to set PriceMod value.
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            'Add Pricing History
            AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, -1, -1, "=", 89426, fCalculatedPrice)
        End If

    End Sub
    ''' <summary>
    ''' Adds panel interior J trim for 3 or 4 sides and, separately, interior capping. The two trim
    ''' branches test different answers, so at most one writes Interior PVC J Trim. Capping is its
    ''' own price mod and can apply alongside either.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77251(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer) 'Function Contributor - Add Interior Roll-form H or J 3 Sides # EQ Add 3 Sides Charges Panel Interior J
        ' "3 sides" is lowercase while "4 Sides" below is capitalised. Under the default binary
        ' compare the test is case-sensitive, so each literal must match the answer text exactly
        ' or the charge is skipped.
        If winProps.QV17_Frame_InteriorPVCJTrim34Answer = "3 sides" AndAlso IsVisible(winProps.Q17_Frame_InteriorPVCJTrim34) Then
            Dim fAnswerValue As Single = winPMC.ContainingUnit.Width 'Answer's value
            Dim fPriceModValue As Single = DataAccess.LookupPricingDim("Panel SL Ren S2 Interior J 3 Sd", "0", fAnswerValue,  , , m_iPriceBookID) 'PM value output from lookup
            Dim fCalculatedPrice As Single = fPriceModValue 'Calculated price for Pricing History

            'PriceModContainer should be used to set PriceMod value.
            winPMC.SetPriceModValue("Interior PVC J Trim", fPriceModValue)
            'Add Pricing History
            AddPricingHistory("Interior PVC J Trim", fPriceModValue, iUnit, -1, -1, -1, "=", 78009, fCalculatedPrice)
        End If

        ' This branch writes the same price mod name as the 3 sides branch, so it must stay keyed
        ' on a different answer.
        If winProps.QV17_Frame_InteriorPVCJTrim34Answer = "4 Sides" AndAlso IsVisible(winProps.Q17_Frame_InteriorPVCJTrim34) Then
            Dim fAnswerValue As Single = winPMC.ContainingUnit.Width 'Answer's value
            Dim fPriceModValue As Single = DataAccess.LookupPricingDim("Panel SL Ren S2 Interior J 4 Sd", "0", fAnswerValue,  , , m_iPriceBookID) 'PM value output from lookup
            Dim fCalculatedPrice As Single = fPriceModValue 'Calculated price for Pricing History

            'PriceModContainer should be used to set PriceMod value.
            winPMC.SetPriceModValue("Interior PVC J Trim", fPriceModValue)
            'Add Pricing History
            AddPricingHistory("Interior PVC J Trim", fPriceModValue, iUnit, -1, -1, -1, "=", 78010, fCalculatedPrice)
        End If

        ' This step is keyed on the interior frame material question, not the J trim one, so it
        ' runs whether or not any trim was chosen. It also uses the unit width as the lookup key.
        If winProps.QV18_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside" AndAlso IsVisible(winProps.Q18_Frame_InteriorFrameMaterial) Then
            Dim fAnswerValue As Single = winPMC.ContainingUnit.Width 'Answer's value
            Dim fPriceModValue As Single = DataAccess.LookupPricingDim("Panel SL Ren S2 Interior Capping", "0", fAnswerValue,  , , m_iPriceBookID) 'PM value output from lookup
            Dim fCalculatedPrice As Single = fPriceModValue 'Calculated price for Pricing History

            'PriceModContainer should be used to set PriceMod value.
            winPMC.SetPriceModValue("Interior Capping", fPriceModValue)
            'Add Pricing History
            AddPricingHistory("Interior Capping", fPriceModValue, iUnit, -1, -1, -1, "=", 78011, fCalculatedPrice)
        End If

    End Sub
    ''' <summary>
    ''' Slider counterpart of R77251, reading the Slider Odyssey tables. It writes the same Interior
    ''' PVC J Trim price mod name but has no capping step.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R77252(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer) 'Function Contributor - Add 3 Sides Jamb Trim # 3 sides charge for Interior J trim on exterior trim
        ' The answer literals match R77251's exactly, casing included. If the casing changes in
        ' one method and not the other, the two products would stop charging for the same answer.
        If winProps.QV17_Frame_InteriorPVCJTrim34Answer = "3 sides" AndAlso IsVisible(winProps.Q17_Frame_InteriorPVCJTrim34) Then
            Dim fAnswerValue As Single = winPMC.ContainingUnit.Width 'Answer's value
            Dim fPriceModValue As Single = DataAccess.LookupPricingDim("Slider Odyssey Interior J Trim 3 sides", "0", fAnswerValue,  , , m_iPriceBookID) 'PM value output from lookup
            Dim fCalculatedPrice As Single = fPriceModValue 'Calculated price for Pricing History

            'PriceModContainer should be used to set PriceMod value.
            winPMC.SetPriceModValue("Interior PVC J Trim", fPriceModValue)
            'Add Pricing History
            AddPricingHistory("Interior PVC J Trim", fPriceModValue, iUnit, -1, -1, -1, "=", 78012, fCalculatedPrice)
        End If

        ' Writes the same price mod name as the 3 sides branch; the answers are exclusive, so only
        ' one value is set.
        If winProps.QV17_Frame_InteriorPVCJTrim34Answer = "4 Sides" AndAlso IsVisible(winProps.Q17_Frame_InteriorPVCJTrim34) Then
            Dim fAnswerValue As Single = winPMC.ContainingUnit.Width 'Answer's value
            Dim fPriceModValue As Single = DataAccess.LookupPricingDim("Slider Odyssey Interior J Trim 4 sides", "0", fAnswerValue,  , , m_iPriceBookID) 'PM value output from lookup
            Dim fCalculatedPrice As Single = fPriceModValue 'Calculated price for Pricing History

            'PriceModContainer should be used to set PriceMod value.
            winPMC.SetPriceModValue("Interior PVC J Trim", fPriceModValue)
            'Add Pricing History
            AddPricingHistory("Interior PVC J Trim", fPriceModValue, iUnit, -1, -1, -1, "=", 78014, fCalculatedPrice)
        End If

    End Sub
    ''' <summary>
    ''' Dispatches double-door base pricing on iPType. The three values are distinct, so at most one
    ''' child runs. Any other iPType sets no Base Price here.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89509(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer) 'Function Contributor - Double Door # 2023 REN Double Doors Base Price
        If winProps.iPType = 24 Then
            GeneratePriceMods_PB9_R89510(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.iPType = 25 Then
            GeneratePriceMods_PB9_R89517(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        If winProps.iPType = 26 Then
            GeneratePriceMods_PB9_R89532(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub
    ''' <summary>
    ''' Same jamb depth routing as R89431, leading into the REN double-door children R89511 and
    ''' R89514.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89510(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer) 'Function Contributor - XOX_5/8" and Below # EQ 2023 REN - Base Pricing XOX_
        ' As in R89431, only 5 1/2" is gated by visibility; 5 3/8" reaches R89511 regardless.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "5 1/2""" AndAlso IsVisible(winProps.Q11_Frame_BaseJambDepth) OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            GeneratePriceMods_PB9_R89511(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' No visibility check on this pair, and its answers cannot overlap the first test.
        If winProps.QV11_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV11_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            GeneratePriceMods_PB9_R89514(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

    End Sub
    ''' <summary>
    ''' REN double door 5 tables with the same 81.5 split; each branch records its own history id.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89511(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer) 'Function Contributor - XOX_5/8" and Below # EQ 2023 REN - Base Pricing XOX_
        If winProps.DV3_FrameHeightValue <= 81.5 Then
            Dim fAnswerValue As Single = winPMC.ContainingUnit.Width 'Answer's value
            Dim fPriceModValue As Single = DataAccess.LookupPricingDim("2023 REN Double Doors Base Price 5 610", "0", fAnswerValue,  , , m_iPriceBookID) 'PM value output from lookup
            Dim fCalculatedPrice As Single = fPriceModValue 'Calculated price for Pricing History

            'PriceModContainer should be used to set PriceMod value.
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            'Add Pricing History
            AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, -1, -1, "=", 89512, fCalculatedPrice)
        End If

        If winProps.DV3_FrameHeightValue > 81.5 Then
            Dim fAnswerValue As Single = winPMC.ContainingUnit.Width 'Answer's value
            Dim fPriceModValue As Single = DataAccess.LookupPricingDim("2023 REN Double Doors Base Price 5 80", "0", fAnswerValue,  , , m_iPriceBookID) 'PM value output from lookup
            Dim fCalculatedPrice As Single = fPriceModValue 'Calculated price for Pricing History

            'PriceModContainer should be used to set PriceMod value.
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            'Add Pricing History
            AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, -1, -1, "=", 89513, fCalculatedPrice)
        End If

    End Sub
    ''' <summary>
    ''' REN double door 7 tables with the same 81.5 split; each branch records its own history id.
    ''' </summary>
    <JitInPKCaching()> _
    Private Sub GeneratePriceMods_PB9_R89514(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB9, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB9, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB9, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer) 'Function Contributor - XOX 7/8" # EQ 2023 REN - Base Pricing XOX_
        If winProps.DV3_FrameHeightValue <= 81.5 Then
            Dim fAnswerValue As Single = winPMC.ContainingUnit.Width 'Answer's value
            Dim fPriceModValue As Single = DataAccess.LookupPricingDim("2023 REN Double Doors Base Price 7 610", "0", fAnswerValue,  , , m_iPriceBookID) 'PM value output from lookup
            Dim fCalculatedPrice As Single = fPriceModValue 'Calculated price for Pricing History

            'PriceModContainer should be used to set PriceMod value.
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            'Add Pricing History
            AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, -1, -1, "=", 89515, fCalculatedPrice)
        End If

        If winProps.DV3_FrameHeightValue > 81.5 Then
            Dim fAnswerValue As Single = winPMC.ContainingUnit.Width 'Answer's value
            Dim fPriceModValue As Single = DataAccess.LookupPricingDim("2023 REN Double Doors Base Price 7 80", "0", fAnswerValue,  , , m_iPriceBookID) 'PM value output from lookup
            Dim fCalculatedPrice As Single = fPriceModValue 'Calculated price for Pricing History

            'PriceModContainer should be used to set PriceMod value.
            winPMC.SetPriceModValue("Base Price", fPriceModValue)
            'Add Pricing History
            AddPricingHistory("Base Price", fPriceModValue, iUnit, -1, -1, -1, "=", 89516, fCalculatedPrice)
        End If

    End Sub

#End Region

End Class
