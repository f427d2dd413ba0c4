' Builds part of the PB7 pricing rule tree. Each GeneratePriceMods method takes the same
' window-set, window, grille and price-mod-container arguments. It tests answers and dimensions on
' winProps, then either calls further rule methods or writes a Base Price into winPMC. Leaf
' methods look up a base price by unit width, from a table chosen by frame height. They may then
' call a client-group method that overwrites that value from a second table, so the later write
' wins. Custom conditions are evaluated at most once per winProps through paired CFNotSet_/CF_
' fields, and every method that reads them reuses the cached result.
Imports WeltaRia.Data

Imports WeltaRia
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Generated Script PART 125 - BEGIN"


#Region "Pricing Script - BEGIN"
    
    
    ''' <summary>
    ''' Sets Base Price for this unit from one of two tables chosen by frame height. If the window
    ''' belongs to any of four client groups, it then hands off to GeneratePriceMods_PB7_R88894,
    ''' which overwrites Base Price from that group's tables. Because of this order, the group price
    ''' replaces the standard one rather than the reverse.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>  _
    Private Sub GeneratePriceMods_PB7_R88674(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' The two height tests are complementary, so exactly one table is read: a height of 81.5
        ' takes this branch and 81.6 takes the next one.
        If winProps.DV24_FrameHeightValue <= 81.5  Then
            Dim checkDim As Single = winPMC.ContainingUnit.Width
            Dim preCheckDim As Single = checkDim
            Dim status As PricingReturnCodes
            ' The width of the containing unit is the lookup key. The returned value replaces
            ' checkDim, while preCheckDim keeps the width so the history entry records both the
            ' input and the resulting price.
            checkDim = DataAccess.LookupPricingDim("2023 REN Triple Door Base Price OXO 7 610", "0", checkDim, 0, status, m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price",  checkDim)
            ' The history entry uses the "=" operator because the value is assigned, not added.
            ' The -1 arguments and the final False are the same in every history call in this
            ' file.
            AddPricingHistory("Base Price", checkDim, iUnit, -1, -1, -1, "=", 88588, preCheckDim, False)
        End If
        If winProps.DV24_FrameHeightValue > 81.5  Then
            Dim checkDim As Single = winPMC.ContainingUnit.Width
            Dim preCheckDim As Single = checkDim
            Dim status As PricingReturnCodes
            checkDim = DataAccess.LookupPricingDim("2023 REN Triple Door Base Price OXO 7 80", "0", checkDim, 0, status, m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price",  checkDim)
            AddPricingHistory("Base Price", checkDim, iUnit, -1, -1, -1, "=", 88589, preCheckDim, False)
        End If
        ' Client-group flags are computed lazily. CFNotSet_ marks the CF_ value as not yet
        ' evaluated, so CustomCondition runs once per winProps and later rules reuse the stored
        ' result.
        If winProps.CFNotSet_IsClientGroupRONA Then
            winProps.CF_IsClientGroupRONA = CustomCondition("IsClientGroupRONA", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsClientGroupRONA = False
        End If
        Dim bTestValue As Boolean = winProps.CF_IsClientGroupRONA
        ' Each further group is checked only while no earlier one matched, forming an OR that
        ' stops evaluating and caching at the first true condition. A group left unevaluated keeps
        ' its CFNotSet_ flag True for a later method.
        If Not bTestValue Then
            If winProps.CFNotSet_IsClientGroupCOUPA Then
                winProps.CF_IsClientGroupCOUPA = CustomCondition("IsClientGroupCOUPA", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupCOUPA = False
            End If
            bTestValue = winProps.CF_IsClientGroupCOUPA
        End If
        If Not bTestValue Then
            If winProps.CFNotSet_IsClientGroupLOWES Then
                winProps.CF_IsClientGroupLOWES = CustomCondition("IsClientGroupLOWES", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupLOWES = False
            End If
            bTestValue = winProps.CF_IsClientGroupLOWES
        End If
        If Not bTestValue Then
            If winProps.CFNotSet_IsClientGroupRONAI Then
                ' The string passed to CustomCondition contains a hyphen that the field name
                ' omits; the field only caches the result for that string.
                winProps.CF_IsClientGroupRONAI = CustomCondition("IsClientGroupRONA-I", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupRONAI = False
            End If
            bTestValue = winProps.CF_IsClientGroupRONAI
        End If
        ' If any of the four groups matched, the group-specific base price replaces the value just
        ' set.
        If bTestValue Then
            GeneratePriceMods_PB7_R88894(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    
    ''' <summary>
    ''' Group-specific counterpart of the parent's triple-door lookup. It keeps the same height
    ''' split and width key but uses different tables and rule numbers, and it overwrites the Base
    ''' Price already written by GeneratePriceMods_PB7_R88674.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>  _
    Private Sub GeneratePriceMods_PB7_R88894(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV24_FrameHeightValue <= 81.5  Then
            Dim checkDim As Single = winPMC.ContainingUnit.Width
            Dim preCheckDim As Single = checkDim
            Dim status As PricingReturnCodes
            checkDim = DataAccess.LookupPricingDim("2023 RENRONA Triple Door Base Price OXO 7 610", "0", checkDim, 0, status, m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price",  checkDim)
            AddPricingHistory("Base Price", checkDim, iUnit, -1, -1, -1, "=", 88895, preCheckDim, False)
        End If
        If winProps.DV24_FrameHeightValue > 81.5  Then
            Dim checkDim As Single = winPMC.ContainingUnit.Width
            Dim preCheckDim As Single = checkDim
            Dim status As PricingReturnCodes
            checkDim = DataAccess.LookupPricingDim("2023 RENRONA Triple Door Base Price OXO 7 80", "0", checkDim, 0, status, m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price",  checkDim)
            AddPricingHistory("Base Price", checkDim, iUnit, -1, -1, -1, "=", 88896, preCheckDim, False)
        End If
    End Sub
    
    ''' <summary>
    ''' Dispatches on the base jamb depth answer: two answers lead to GeneratePriceMods_PB7_R88608
    ''' and two to GeneratePriceMods_PB7_R88611, and any other answer sets no price here. The
    ''' answers are exact string matches, with the inch mark written as a doubled quote.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>  _
    Private Sub GeneratePriceMods_PB7_R88607(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' Only this answer also requires the jamb-depth question to be visible; the other three
        ' match on the stored answer alone.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" AndAlso IsVisible(winProps.Q39_Frame_BaseJambDepth) Then
            GeneratePriceMods_PB7_R88608(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            GeneratePriceMods_PB7_R88608(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" Then
            GeneratePriceMods_PB7_R88611(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            GeneratePriceMods_PB7_R88611(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    
    ''' <summary>
    ''' Same structure as GeneratePriceMods_PB7_R88674 with different tables: a height-selected base
    ''' price keyed by width, then a client-group override through GeneratePriceMods_PB7_R88897.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>  _
    Private Sub GeneratePriceMods_PB7_R88608(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV24_FrameHeightValue <= 81.5  Then
            Dim checkDim As Single = winPMC.ContainingUnit.Width
            Dim preCheckDim As Single = checkDim
            Dim status As PricingReturnCodes
            checkDim = DataAccess.LookupPricingDim("2023 REN Quad Door Base Price 5 610", "0", checkDim, 0, status, m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price",  checkDim)
            AddPricingHistory("Base Price", checkDim, iUnit, -1, -1, -1, "=", 88609, preCheckDim, False)
        End If
        If winProps.DV24_FrameHeightValue > 81.5  Then
            Dim checkDim As Single = winPMC.ContainingUnit.Width
            Dim preCheckDim As Single = checkDim
            Dim status As PricingReturnCodes
            checkDim = DataAccess.LookupPricingDim("2023 REN Quad Door Base Price 5 80", "0", checkDim, 0, status, m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price",  checkDim)
            AddPricingHistory("Base Price", checkDim, iUnit, -1, -1, -1, "=", 88610, preCheckDim, False)
        End If
        ' Reuses any client-group result already cached on winProps by an earlier rule, so
        ' repeated checks across these methods cost one CustomCondition call per group.
        If winProps.CFNotSet_IsClientGroupRONA Then
            winProps.CF_IsClientGroupRONA = CustomCondition("IsClientGroupRONA", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsClientGroupRONA = False
        End If
        Dim bTestValue As Boolean = winProps.CF_IsClientGroupRONA
        If Not bTestValue Then
            If winProps.CFNotSet_IsClientGroupCOUPA Then
                winProps.CF_IsClientGroupCOUPA = CustomCondition("IsClientGroupCOUPA", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupCOUPA = False
            End If
            bTestValue = winProps.CF_IsClientGroupCOUPA
        End If
        If Not bTestValue Then
            If winProps.CFNotSet_IsClientGroupLOWES Then
                winProps.CF_IsClientGroupLOWES = CustomCondition("IsClientGroupLOWES", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupLOWES = False
            End If
            bTestValue = winProps.CF_IsClientGroupLOWES
        End If
        If Not bTestValue Then
            If winProps.CFNotSet_IsClientGroupRONAI Then
                winProps.CF_IsClientGroupRONAI = CustomCondition("IsClientGroupRONA-I", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupRONAI = False
            End If
            bTestValue = winProps.CF_IsClientGroupRONAI
        End If
        If bTestValue Then
            GeneratePriceMods_PB7_R88897(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    
    ''' <summary>
    ''' Overrides Base Price for client-group windows reached from GeneratePriceMods_PB7_R88608. It
    ''' runs after that method's own lookup, so its value is the one left in winPMC.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>  _
    Private Sub GeneratePriceMods_PB7_R88897(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV24_FrameHeightValue <= 81.5  Then
            Dim checkDim As Single = winPMC.ContainingUnit.Width
            Dim preCheckDim As Single = checkDim
            Dim status As PricingReturnCodes
            checkDim = DataAccess.LookupPricingDim("2023 RENRONA Quad Door Base Price 5 610", "0", checkDim, 0, status, m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price",  checkDim)
            AddPricingHistory("Base Price", checkDim, iUnit, -1, -1, -1, "=", 88898, preCheckDim, False)
        End If
        If winProps.DV24_FrameHeightValue > 81.5  Then
            Dim checkDim As Single = winPMC.ContainingUnit.Width
            Dim preCheckDim As Single = checkDim
            Dim status As PricingReturnCodes
            checkDim = DataAccess.LookupPricingDim("2023 RENRONA Double Doors Base Price 5 80", "0", checkDim, 0, status, m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price",  checkDim)
            AddPricingHistory("Base Price", checkDim, iUnit, -1, -1, -1, "=", 88899, preCheckDim, False)
        End If
    End Sub
    
    ''' <summary>
    ''' Counterpart of GeneratePriceMods_PB7_R88608 for the two answers routed here. It reads its
    ''' own pair of height-selected tables before the same client-group check.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>  _
    Private Sub GeneratePriceMods_PB7_R88611(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV24_FrameHeightValue <= 81.5  Then
            Dim checkDim As Single = winPMC.ContainingUnit.Width
            Dim preCheckDim As Single = checkDim
            Dim status As PricingReturnCodes
            checkDim = DataAccess.LookupPricingDim("2023 REN Quad Door Base Price 7 610", "0", checkDim, 0, status, m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price",  checkDim)
            AddPricingHistory("Base Price", checkDim, iUnit, -1, -1, -1, "=", 88612, preCheckDim, False)
        End If
        If winProps.DV24_FrameHeightValue > 81.5  Then
            Dim checkDim As Single = winPMC.ContainingUnit.Width
            Dim preCheckDim As Single = checkDim
            Dim status As PricingReturnCodes
            checkDim = DataAccess.LookupPricingDim("2023 REN Quad Door Base Price 7 80", "0", checkDim, 0, status, m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price",  checkDim)
            AddPricingHistory("Base Price", checkDim, iUnit, -1, -1, -1, "=", 88613, preCheckDim, False)
        End If
        If winProps.CFNotSet_IsClientGroupRONA Then
            winProps.CF_IsClientGroupRONA = CustomCondition("IsClientGroupRONA", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
            winProps.CFNotSet_IsClientGroupRONA = False
        End If
        Dim bTestValue As Boolean = winProps.CF_IsClientGroupRONA
        If Not bTestValue Then
            If winProps.CFNotSet_IsClientGroupCOUPA Then
                winProps.CF_IsClientGroupCOUPA = CustomCondition("IsClientGroupCOUPA", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupCOUPA = False
            End If
            bTestValue = winProps.CF_IsClientGroupCOUPA
        End If
        If Not bTestValue Then
            If winProps.CFNotSet_IsClientGroupLOWES Then
                winProps.CF_IsClientGroupLOWES = CustomCondition("IsClientGroupLOWES", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupLOWES = False
            End If
            bTestValue = winProps.CF_IsClientGroupLOWES
        End If
        If Not bTestValue Then
            If winProps.CFNotSet_IsClientGroupRONAI Then
                winProps.CF_IsClientGroupRONAI = CustomCondition("IsClientGroupRONA-I", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupRONAI = False
            End If
            bTestValue = winProps.CF_IsClientGroupRONAI
        End If
        ' Matching groups hand off to GeneratePriceMods_PB7_R88900, which replaces the Base Price
        ' set above.
        If bTestValue Then
            GeneratePriceMods_PB7_R88900(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    
    ''' <summary>
    ''' Client-group override for GeneratePriceMods_PB7_R88611. The width of the containing unit
    ''' again drives the lookup, and the result is assigned, not added.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>  _
    Private Sub GeneratePriceMods_PB7_R88900(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV24_FrameHeightValue <= 81.5  Then
            Dim checkDim As Single = winPMC.ContainingUnit.Width
            Dim preCheckDim As Single = checkDim
            Dim status As PricingReturnCodes
            checkDim = DataAccess.LookupPricingDim("2023 RENRONA Double Doors Base Price 7 610", "0", checkDim, 0, status, m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price",  checkDim)
            AddPricingHistory("Base Price", checkDim, iUnit, -1, -1, -1, "=", 88901, preCheckDim, False)
        End If
        If winProps.DV24_FrameHeightValue > 81.5  Then
            Dim checkDim As Single = winPMC.ContainingUnit.Width
            Dim preCheckDim As Single = checkDim
            Dim status As PricingReturnCodes
            checkDim = DataAccess.LookupPricingDim("2023 RENRONA Double Doors Base Price 7 80", "0", checkDim, 0, status, m_iPriceBookID)
            winPMC.SetPriceModValue("Base Price",  checkDim)
            AddPricingHistory("Base Price", checkDim, iUnit, -1, -1, -1, "=", 88902, preCheckDim, False)
        End If
    End Sub
    
    ''' <summary>
    ''' Adds a flat 120 to the current Base Price. It reads the existing value from winPMC, so it
    ''' must run after a base price has been assigned; if run earlier, it adds to whatever
    ''' GetPriceModValue returns at that time.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>  _
    Private Sub GeneratePriceMods_PB7_R89328(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        Dim dCheck1 As Single = 0
        ' The condition is constant, so the addition runs every time this method is called.
        If True Then
            dCheck1 = 0.0!
            dCheck1 = dCheck1 + 120.0!
            ' preCheckDim holds the 120 addend, not the old price. With a Base Price of 950, the
            ' history gets 1070 as the result and 120 as the prior value, with the "+" operator.
            Dim preCheckDim As Single = dCheck1
            dCheck1 = dCheck1 + winPMC.GetPriceModValue("Base Price")
            winPMC.SetPriceModValue("Base Price",  dCheck1)
            AddPricingHistory("Base Price", dCheck1, iUnit, -1, -1, -1, "+", 89326, preCheckDim, False)
        End If
    End Sub
    
    ''' <summary>
    ''' Series 19 goes to GeneratePriceMods_PB7_R62949, and two door-model answers go to
    ''' GeneratePriceMods_PB7_R62950. The tests are separate Ifs, so a series-19 unit with one of
    ''' those models runs both.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>  _
    Private Sub GeneratePriceMods_PB7_R62974(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If winProps.iSeriesID = 19 Then
            GeneratePriceMods_PB7_R62949(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Both model answers lead to the same method. A single answer can equal only one of the
        ' strings, so these tests call it at most once.
        If winProps.QV38_Garden_DoorModelAnswer = "Prima" Then
            GeneratePriceMods_PB7_R62950(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV38_Garden_DoorModelAnswer = "Eclispe" Then
            GeneratePriceMods_PB7_R62950(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    
    ''' <summary>
    ''' Splits by product type: doors go to GeneratePriceMods_PB7_R63002 and every other type to
    ''' GeneratePriceMods_PB7_R63001. The two conditions are complements, so exactly one runs.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>  _
    Private Sub GeneratePriceMods_PB7_R62949(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If winProps.iPType <> ProductTypes.Door Then
            GeneratePriceMods_PB7_R63001(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.iPType = ProductTypes.Door Then
            GeneratePriceMods_PB7_R63002(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    
    ''' <summary>
    ''' Routes non-door units by product type to the transom, sidelight or window rules. Any other
    ''' type falls through with no price change here.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>  _
    Private Sub GeneratePriceMods_PB7_R63001(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If winProps.iPType = ProductTypes.Transom Then
            GeneratePriceMods_PB7_R64442(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.iPType = ProductTypes.Sidelight Then
            GeneratePriceMods_PB7_R64455(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.iPType = ProductTypes.Window Then
            GeneratePriceMods_PB7_R64480(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    
    ''' <summary>
    ''' Picks one width band for a transom and calls its rule. The bands are (0, 59.375], (59.375,
    ''' 70.375], (70.375, 83.375], (83.375, 94.25], (94.25, 106.625] and (106.625, 120], each with
    ''' an inclusive upper bound, so a width of 72 lands only in the third band and 59.375 in the
    ''' first. Widths of zero or less, widths above 120, or a width field that is not visible match
    ''' no band.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>  _
    Private Sub GeneratePriceMods_PB7_R64442(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        If winProps.DV5_FrameWidthValue > 0  AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            If winProps.DV5_FrameWidthValue <= 59.375  AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
                GeneratePriceMods_PB7_R64443(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        If winProps.DV5_FrameWidthValue <= 70.375  AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            If winProps.DV5_FrameWidthValue > 59.375  AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
                GeneratePriceMods_PB7_R64446(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        If winProps.DV5_FrameWidthValue > 70.375  AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            If winProps.DV5_FrameWidthValue <= 83.375  AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
                GeneratePriceMods_PB7_R64449(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        If winProps.DV5_FrameWidthValue > 83.375  AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            If winProps.DV5_FrameWidthValue <= 94.25  AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
                GeneratePriceMods_PB7_R64452(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        If winProps.DV5_FrameWidthValue > 94.25  AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            If winProps.DV5_FrameWidthValue <= 106.625  AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
                GeneratePriceMods_PB7_R80366(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
        If winProps.DV5_FrameWidthValue > 106.625  AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
            If winProps.DV5_FrameWidthValue <= 120  AndAlso IsVisible(winProps.D5_FrameWidthFree) Then
                GeneratePriceMods_PB7_R80405(wsProps, winProps, gaProps, winPMC, iUnit)
            End If
        End If
    End Sub
    
    ''' <summary>
    ''' Chooses between two height rules whose cutoff depends on the sill condition: without an
    ''' all-PVC sill the split is at 81.1875, and with one it moves to 81.5. For a visible height,
    ''' exactly one of GeneratePriceMods_PB7_R82749 and GeneratePriceMods_PB7_R82750 runs; if the
    ''' height field is not visible, neither does.
    ''' </summary>
    <WeltaRia.JitInPKCaching()>  _
    Private Sub GeneratePriceMods_PB7_R64443(ByVal wsProps As GeneratedScript_Pricing.WindowSetInfo_PB7, ByVal winProps As GeneratedScript_Pricing.WindowInfo_PB7, ByVal gaProps As GeneratedScript_Pricing.GrilleAppInfo_PB7, ByVal winPMC As NonCS_Pricing.PriceModContainer, ByVal iUnit As Integer)
        ' The first half is true when height is at most 81.1875 without the sill condition, or,
        ' through the fallback below, at most 81.5 with it. Example: height 81.3 with the
        ' condition fails here (Not True) but passes the fallback, so GeneratePriceMods_PB7_R82749
        ' runs.
        Dim bTestValue As Boolean = winProps.DV24_FrameHeightValue <= 81.1875  AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bTestValue Then
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bTestValue = Not(winProps.CF_IsAllPVCSill)
        End If
        ' The fallback runs only when the first test failed, so it covers both a PVC-sill window
        ' and a height in the gap between 81.1875 and 81.5. For 81.3 without the condition, the
        ' cached value is False and nothing is called.
        If Not bTestValue Then
            bTestValue = winProps.DV24_FrameHeightValue <= 81.5  AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bTestValue Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bTestValue = winProps.CF_IsAllPVCSill
            End If
        End If
        If bTestValue Then
            GeneratePriceMods_PB7_R82749(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' The second half mirrors the first with the comparisons reversed: height above 81.1875
        ' without the condition, or above 81.5 with it. So height 81.3 without the condition runs
        ' GeneratePriceMods_PB7_R82750, while 81.3 with it does not.
        bTestValue = winProps.DV24_FrameHeightValue > 81.1875  AndAlso IsVisible(winProps.D24_FrameHeightFree)
        If bTestValue Then
            ' If the first half already evaluated the condition, the cached value is reused and
            ' CustomCondition is not called again.
            If winProps.CFNotSet_IsAllPVCSill Then
                winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsAllPVCSill = False
            End If
            bTestValue = Not(winProps.CF_IsAllPVCSill)
        End If
        If Not bTestValue Then
            bTestValue = winProps.DV24_FrameHeightValue > 81.5  AndAlso IsVisible(winProps.D24_FrameHeightFree)
            If bTestValue Then
                If winProps.CFNotSet_IsAllPVCSill Then
                    winProps.CF_IsAllPVCSill = CustomCondition("IsAllPVCSill", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsAllPVCSill = False
                End If
                bTestValue = winProps.CF_IsAllPVCSill
            End If
        End If
        If bTestValue Then
            GeneratePriceMods_PB7_R82750(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    
#End Region           'Pricing Script - END
    
#End Region

End Class
