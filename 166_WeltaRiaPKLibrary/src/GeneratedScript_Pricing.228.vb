' Adds glass-option price modifiers for one window in price book 9. The first routine reads the
' window's glass type, glazing method, question visibility and iPType, then calls rule routines.
' Its sections are independent Ifs, so one window can pick up several mods. The middle routines
' only filter on iSeriesID and pass the same five arguments along. The leaf routines share one
' pattern: compute the calculated glass width, look that width up in a named pricing table, store
' the result in the window's PriceModContainer under an option name, and log it to pricing history
' with a rule number.
Option Strict Off
Option Explicit On

Imports System
Imports WeltaRia.VSAPKLibrary.cDebugTools
Imports WeltaRia.CustomFunctionLibrary
Imports WeltaRia.Data
Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "PriceBook 9"
#Region "Saved Price Path Methods"

#Region "Realized VSA Path Methods"

    ''' <summary>
    ''' Entry point for the glass rules. No section is an ElseIf, so every matching section runs in
    ''' order. For example, "Grey, Low-E/Argon" matches both the first section and the Grey section,
    ''' so a series 21 window gets a Low E Argon Glass mod and a Grey Glass mod. The routine also
    ''' writes to winProps by caching the IGLOO stock-size condition on it.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R89454(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim iTempRet As Integer
        Dim sPriceMod As String
        Dim vTempRet As PriceModTypeConstants
        Dim sPath As String
        Dim sRealizedPath As String
        Dim sSegPath As String
        Dim sTableName As String
        Dim vLookup As String
        Dim sRuleDesc As String
        Dim sRuleID As String
        ' Holds the calculated glass width first. The table lookup then overwrites it with the
        ' price that goes into the container and the history.
        Dim vValueToLookup As Single
        Dim vValueToLookup2 As Single
        Dim iReturnCode As Integer
        ' Keeps the width that was passed to the lookup, because vValueToLookup is overwritten by
        ' the price.
        Dim fBaseCost As Single
        ' Copy of the looked-up price. It is passed to AddPricingHistory next to the same value in
        ' vValueToLookup.
        Dim fCalcCost As Single

        'Rule ID: R89454
        'Rule Description: Low-E/Argon Glass
        'Begin Rule section  
        If (winProps.QV2_Glass_GlassTypeAnswer = "Low-E/Argon" Or winProps.QV2_Glass_GlassTypeAnswer = "Grey, Low-E/Argon" Or winProps.QV2_Glass_GlassTypeAnswer = "Bronze, Low-E/Argon") Then
            ' Covers all three answers that contain Low-E/Argon, including the tinted ones. R89455
            ' adds a mod only for series 21 or 22.
            Call GeneratePriceMods_PB9_R89455(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        'Begin Rule section  
        If (winProps.QV2_Glass_GlassTypeAnswer = "Clear") Then
            ' Clear glass is priced only through R90005, which needs series 21 and a frame height
            ' of at most 81.5. Any other Clear window gets no mod from this section.
            Call GeneratePriceMods_PB9_R90005(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        'Begin Rule section  
        If (winProps.QV2_Glass_GlassTypeAnswer = "Grey" Or winProps.QV2_Glass_GlassTypeAnswer = "Grey, Low-E/Argon") Then
            ' The tinted Low-E answer also reaches this section, so it gets the Grey mod on top of
            ' the Low-E mod from the first section.
            Call GeneratePriceMods_PB9_R89457(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        'Begin Rule section  
        If (winProps.QV2_Glass_GlassTypeAnswer = "Bronze" Or winProps.QV2_Glass_GlassTypeAnswer = "Bronze, Low-E/Argon") Then
            ' Same as the Grey section: "Bronze, Low-E/Argon" gets both the Low-E mod and the
            ' Bronze mod.
            Call GeneratePriceMods_PB9_R89468(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        'Begin Rule section  
        If ((winProps.QV4_Glass_GlazingMethodAnswer = "Double - Sealed Unit" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) AndAlso winProps.QV2_Glass_GlassTypeAnswer = "Prime LowE") Then
            ' Needs the Double - Sealed Unit method and a visible glazing-method question, so an
            ' answer left on a hidden question adds no mod. The Double and Triple tests exclude
            ' each other, so Prime LowE Glass comes from this path or from the Triple Prime LowE
            ' section, never from both for one window.
            Call GeneratePriceMods_PB9_R90373(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        'Begin Rule section  
        If (winProps.QV2_Glass_GlassTypeAnswer = "LowE-PLUS") Then
            ' The custom condition is computed at most once per winProps object. After the first
            ' call the NotSet flag is cleared and the result is cached in CF_IsIGLOOStockSize,
            ' where later sections and later calls with the same object read it.
            If winProps.CFNotSet_IsIGLOOStockSize Then
                winProps.CF_IsIGLOOStockSize = CustomCondition("IsIGLOOStockSize", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsIGLOOStockSize = False
            End If
            ' LowE-PLUS windows that pass the stock-size check go to R89460.
            If winProps.CF_IsIGLOOStockSize Then
                Call GeneratePriceMods_PB9_R89460(wsProps, winProps, gaProps, winPMC, iUnit)

            End If
        End If

        'Begin Rule section  
        If (winProps.QV2_Glass_GlassTypeAnswer = "LowE-PLUS") Then
            ' For a LowE-PLUS window the section above has already cleared the flag, so this check
            ' normally does nothing and the cached result is reused without calling
            ' CustomCondition again.
            If winProps.CFNotSet_IsIGLOOStockSize Then
                winProps.CF_IsIGLOOStockSize = CustomCondition("IsIGLOOStockSize", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsIGLOOStockSize = False
            End If
            ' Negates the previous test on the same cached Boolean, so each LowE-PLUS window takes
            ' exactly one of R89460 and R89471.
            If Not winProps.CF_IsIGLOOStockSize Then
                Call GeneratePriceMods_PB9_R89471(wsProps, winProps, gaProps, winPMC, iUnit)

            End If
        End If

        'Begin Rule section  
        If (winProps.QV4_Glass_GlazingMethodAnswer = "Triple - Sealed Unit" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
            ' Width for the lookup: the GlassWidthCalculated variable of the containing unit, from
            ' nominal dimensions, with both rounding arguments set to the nearest 0.01. A raw
            ' width of 23.456 is therefore asked to round to 23.46.
            vValueToLookup = CalculateOtherPricingVariable(winPMC.ContainingUnit, _
            Nothing, _
            DimensionSets.NominalDimensions, _
            RoundingDirections.ToNearest, 0.01, _
            RoundingDirections.ToNearest, 0.01, _
            "GlassWidthCalculated")

            fBaseCost = vValueToLookup
            ' Every lookup in this file passes the fixed key "0", so only the table name and the
            ' width change from rule to rule.
            vLookup = "0"

            ' DirectCast needs the running object to derive from VSAPKLibrary and throws
            ' InvalidCastException if it does not. The value returned replaces the width in
            ' vValueToLookup.
            vValueToLookup = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("2023 PVC WS Glass Option Triple Thermo", _
            vLookup, vValueToLookup, _
            0, iReturnCode, _
            m_iPriceBookID)

            fCalcCost = vValueToLookup

            'Add results to table
            winPMC.SetPriceModValue("Triple Thermo", vValueToLookup)
            ' Each history entry records the option name, the price, the unit index and a rule
            ' number, here 89703. The -1 arguments, "=" and False are the same in every call in
            ' this file, and fCalcCost repeats the price.
            Call AddPricingHistory("Triple Thermo", vValueToLookup, iUnit, -1, -1, -1, "=", 89703, fCalcCost, False)
        End If

        'Begin Rule section  
        If ((winProps.QV4_Glass_GlazingMethodAnswer = "Triple - Sealed Unit" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) AndAlso winProps.QV2_Glass_GlassTypeAnswer = "Prime LowE" AndAlso IsVisible(winProps.Q2_Glass_GlassType)) Then
            ' Can run together with the Triple section above. A visible Triple - Sealed Unit
            ' method with a visible Prime LowE answer therefore gets both a Triple Thermo mod and
            ' a Prime LowE Glass mod.
            vValueToLookup = CalculateOtherPricingVariable(winPMC.ContainingUnit, _
            Nothing, _
            DimensionSets.NominalDimensions, _
            RoundingDirections.ToNearest, 0.01, _
            RoundingDirections.ToNearest, 0.01, _
            "GlassWidthCalculated")

            fBaseCost = vValueToLookup
            vLookup = "0"

            ' Triple glazing with Prime LowE reads its own TT table, not the one R90374 uses for
            ' Double glazing.
            vValueToLookup = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("2023 PVC WS Glass Option TT Prime LowE 610", _
            vLookup, vValueToLookup, _
            0, iReturnCode, _
            m_iPriceBookID)

            fCalcCost = vValueToLookup

            'Add results to table
            winPMC.SetPriceModValue("Prime LowE Glass", vValueToLookup)
            Call AddPricingHistory("Prime LowE Glass", vValueToLookup, iUnit, -1, -1, -1, "=", 90443, fCalcCost, False)
        End If

        'Begin Rule section  
        If (winProps.QV4_Glass_GlazingMethodAnswer = "Laminated - Sealed Unit" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) Then
            ' Laminated depends only on the glazing method and its visibility, so it applies with
            ' any glass type answer.
            vValueToLookup = CalculateOtherPricingVariable(winPMC.ContainingUnit, _
            Nothing, _
            DimensionSets.NominalDimensions, _
            RoundingDirections.ToNearest, 0.01, _
            RoundingDirections.ToNearest, 0.01, _
            "GlassWidthCalculated")

            fBaseCost = vValueToLookup
            vLookup = "0"

            vValueToLookup = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("2023 PVC WS Glass Option Laminated", _
            vLookup, vValueToLookup, _
            0, iReturnCode, _
            m_iPriceBookID)

            fCalcCost = vValueToLookup

            'Add results to table
            winPMC.SetPriceModValue("Laminated Glass", vValueToLookup)
            Call AddPricingHistory("Laminated Glass", vValueToLookup, iUnit, -1, -1, -1, "=", 89704, fCalcCost, False)
        End If

        'Begin Rule section  
        If ((winProps.QV4_Glass_GlazingMethodAnswer = "Double - Sealed Unit" AndAlso IsVisible(winProps.Q4_Glass_GlazingMethod)) AndAlso winProps.QV2_Glass_GlassTypeAnswer = "Internal Blinds (Raise/Lower, TIlt)" AndAlso IsVisible(winProps.Q2_Glass_GlassType)) Then
            ' Internal blinds need the Double method and the blinds answer exactly as written
            ' here, and both questions must be visible.
            vValueToLookup = CalculateOtherPricingVariable(winPMC.ContainingUnit, _
            Nothing, _
            DimensionSets.NominalDimensions, _
            RoundingDirections.ToNearest, 0.01, _
            RoundingDirections.ToNearest, 0.01, _
            "GlassWidthCalculated")

            fBaseCost = vValueToLookup
            vLookup = "0"

            ' Priced by width alone from the Internal Blinds table, and stored under the Internal
            ' Blinds option name.
            vValueToLookup = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("2023 PVC WS Glass Option Internal Blinds", _
            vLookup, vValueToLookup, _
            0, iReturnCode, _
            m_iPriceBookID)

            fCalcCost = vValueToLookup

            'Add results to table
            winPMC.SetPriceModValue("Internal Blinds", vValueToLookup)
            Call AddPricingHistory("Internal Blinds", vValueToLookup, iUnit, -1, -1, -1, "=", 89711, fCalcCost, False)
        End If

        'Begin Rule section  
        If (winProps.iPType = 24) Then
            ' The last three sections dispatch on iPType instead of the glass answers. Their
            ' values 24, 25 and 26 differ, so at most one of the three calls runs.
            Call GeneratePriceMods_PB9_R89463(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        'Begin Rule section  
        If (winProps.iPType = 25) Then
            Call GeneratePriceMods_PB9_R89476(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        'Begin Rule section  
        If (winProps.iPType = 26) Then
            Call GeneratePriceMods_PB9_R89483(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

    ''' <summary>
    ''' Low-E/Argon branch. Only series 21 and 22 go on to R89686, so windows of other series get no
    ''' Low-E/Argon mod from this path.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R89455(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim iTempRet As Integer
        Dim sPriceMod As String
        Dim vTempRet As PriceModTypeConstants
        Dim sPath As String
        Dim sRealizedPath As String
        Dim sSegPath As String
        Dim sTableName As String
        Dim vLookup As String
        Dim sRuleDesc As String
        Dim sRuleID As String
        Dim vValueToLookup As Single
        Dim vValueToLookup2 As Single
        Dim iReturnCode As Integer
        Dim fBaseCost As Single
        Dim fCalcCost As Single

        'Rule ID: R89455
        'Rule Description: IGLOO Series gorgeous TC365
        'Begin Rule section  
        If (winProps.iSeriesID = 21 Or winProps.iSeriesID = 22) Then
            Call GeneratePriceMods_PB9_R89686(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

    ''' <summary>
    ''' Chooses the Low-E table by frame height. The tests &lt;= 81.5 and &gt; 81.5 split the range,
    ''' so a height of 81.5 uses the 610 table and 81.6 uses the 80 table. Both branches set Low E
    ''' Argon Glass, and the history rule numbers 89453 and 89456 tell them apart.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R89686(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim iTempRet As Integer
        Dim sPriceMod As String
        Dim vTempRet As PriceModTypeConstants
        Dim sPath As String
        Dim sRealizedPath As String
        Dim sSegPath As String
        Dim sTableName As String
        Dim vLookup As String
        Dim sRuleDesc As String
        Dim sRuleID As String
        Dim vValueToLookup As Single
        Dim vValueToLookup2 As Single
        Dim iReturnCode As Integer
        Dim fBaseCost As Single
        Dim fCalcCost As Single

        'Rule ID: R89686
        'Rule Description: IGLOO Series gorgeous 610
        'Begin Rule section  
        If (winProps.DV3_FrameHeightValue <= 81.5) Then
            vValueToLookup = CalculateOtherPricingVariable(winPMC.ContainingUnit, _
            Nothing, _
            DimensionSets.NominalDimensions, _
            RoundingDirections.ToNearest, 0.01, _
            RoundingDirections.ToNearest, 0.01, _
            "GlassWidthCalculated")

            fBaseCost = vValueToLookup
            vLookup = "0"

            ' Differs from the branch below only in table name and history rule number; the width,
            ' key and option name are the same.
            vValueToLookup = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("2023 Glass Option LowE 610", _
            vLookup, vValueToLookup, _
            0, iReturnCode, _
            m_iPriceBookID)

            fCalcCost = vValueToLookup

            'Add results to table
            winPMC.SetPriceModValue("Low E Argon Glass", vValueToLookup)
            Call AddPricingHistory("Low E Argon Glass", vValueToLookup, iUnit, -1, -1, -1, "=", 89453, fCalcCost, False)
        End If

        'Rule Description: IGLOO Series gorgeous 80
        'Begin Rule section  
        If (winProps.DV3_FrameHeightValue > 81.5) Then
            vValueToLookup = CalculateOtherPricingVariable(winPMC.ContainingUnit, _
            Nothing, _
            DimensionSets.NominalDimensions, _
            RoundingDirections.ToNearest, 0.01, _
            RoundingDirections.ToNearest, 0.01, _
            "GlassWidthCalculated")

            fBaseCost = vValueToLookup
            vLookup = "0"

            ' Heights above 81.5 read the LowE 80 table instead.
            vValueToLookup = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("2023 Glass Option LowE 80", _
            vLookup, vValueToLookup, _
            0, iReturnCode, _
            m_iPriceBookID)

            fCalcCost = vValueToLookup

            'Add results to table
            winPMC.SetPriceModValue("Low E Argon Glass", vValueToLookup)
            Call AddPricingHistory("Low E Argon Glass", vValueToLookup, iUnit, -1, -1, -1, "=", 89456, fCalcCost, False)
        End If

    End Sub

    ''' <summary>
    ''' Clear glass: only series 21 continues, to R90006. Series 22 to 24 get no Clear mod.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R90005(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim iTempRet As Integer
        Dim sPriceMod As String
        Dim vTempRet As PriceModTypeConstants
        Dim sPath As String
        Dim sRealizedPath As String
        Dim sSegPath As String
        Dim sTableName As String
        Dim vLookup As String
        Dim sRuleDesc As String
        Dim sRuleID As String
        Dim vValueToLookup As Single
        Dim vValueToLookup2 As Single
        Dim iReturnCode As Integer
        Dim fBaseCost As Single
        Dim fCalcCost As Single

        'Rule ID: R90005
        'Rule Description: Clear Glass
        'Begin Rule section  
        If (winProps.iSeriesID = 21) Then
            Call GeneratePriceMods_PB9_R90006(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

    ''' <summary>
    ''' Prices only heights up to 81.5, so a taller Clear window adds nothing here. The result goes
    ''' under the same Low E Argon Glass name that R89686 uses. Clear and the Low-E/Argon answers
    ''' are different strings, so the two routines never both run for one window, and history rule
    ''' 90007 marks this source.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R90006(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim iTempRet As Integer
        Dim sPriceMod As String
        Dim vTempRet As PriceModTypeConstants
        Dim sPath As String
        Dim sRealizedPath As String
        Dim sSegPath As String
        Dim sTableName As String
        Dim vLookup As String
        Dim sRuleDesc As String
        Dim sRuleID As String
        Dim vValueToLookup As Single
        Dim vValueToLookup2 As Single
        Dim iReturnCode As Integer
        Dim fBaseCost As Single
        Dim fCalcCost As Single

        'Rule ID: R90006
        'Rule Description: Clear 610
        'Begin Rule section  
        If (winProps.DV3_FrameHeightValue <= 81.5) Then
            vValueToLookup = CalculateOtherPricingVariable(winPMC.ContainingUnit, _
            Nothing, _
            DimensionSets.NominalDimensions, _
            RoundingDirections.ToNearest, 0.01, _
            RoundingDirections.ToNearest, 0.01, _
            "GlassWidthCalculated")

            fBaseCost = vValueToLookup
            vLookup = "0"

            ' Reads the Clear 610 table with the same width and key pattern as the Low-E routine.
            vValueToLookup = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("2023 Glass Option Clear 610", _
            vLookup, vValueToLookup, _
            0, iReturnCode, _
            m_iPriceBookID)

            fCalcCost = vValueToLookup

            'Add results to table
            winPMC.SetPriceModValue("Low E Argon Glass", vValueToLookup)
            Call AddPricingHistory("Low E Argon Glass", vValueToLookup, iUnit, -1, -1, -1, "=", 90007, fCalcCost, False)
        End If

    End Sub

    ''' <summary>
    ''' Both checks read the window's series. The two tests cover different series, so at most
    ''' one runs for one unit.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R89457(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim iTempRet As Integer
        Dim sPriceMod As String
        Dim vTempRet As PriceModTypeConstants
        Dim sPath As String
        Dim sRealizedPath As String
        Dim sSegPath As String
        Dim sTableName As String
        Dim vLookup As String
        Dim sRuleDesc As String
        Dim sRuleID As String
        Dim vValueToLookup As Single
        Dim vValueToLookup2 As Single
        Dim iReturnCode As Integer
        Dim fBaseCost As Single
        Dim fCalcCost As Single

        'Rule ID: R89457
        'Rule Description: Grey Glass
        'Begin Rule section  
        If (winProps.iSeriesID = 21 Or winProps.iSeriesID = 22) Then
            ' Series 21 and 22 use the IGLOO-style Grey table through R89690.
            Call GeneratePriceMods_PB9_R89690(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        'Rule ID: R89459
        'Rule Description: Grey Glass Window only
        'Begin Rule section  
        If (winProps.iSeriesID = 23 Or winProps.iSeriesID = 24) Then
            ' Series 23 and 24 use the PVC WS GreyBronze table through R89689.
            Call GeneratePriceMods_PB9_R89689(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

    ''' <summary>
    ''' Grey glass for series 21 and 22, split on a frame height of 81.5. Both branches query the
    ''' Grey glass 610 table and set Grey Glass. The branch chosen changes only the history rule
    ''' number: 89458 at or below 81.5, 89459 above.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R89690(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim iTempRet As Integer
        Dim sPriceMod As String
        Dim vTempRet As PriceModTypeConstants
        Dim sPath As String
        Dim sRealizedPath As String
        Dim sSegPath As String
        Dim sTableName As String
        Dim vLookup As String
        Dim sRuleDesc As String
        Dim sRuleID As String
        Dim vValueToLookup As Single
        Dim vValueToLookup2 As Single
        Dim iReturnCode As Integer
        Dim fBaseCost As Single
        Dim fCalcCost As Single

        'Rule ID: R89690
        'Rule Description: IGLOO Series gorgeous 610
        'Begin Rule section  
        If (winProps.DV3_FrameHeightValue <= 81.5) Then
            vValueToLookup = CalculateOtherPricingVariable(winPMC.ContainingUnit, _
            Nothing, _
            DimensionSets.NominalDimensions, _
            RoundingDirections.ToNearest, 0.01, _
            RoundingDirections.ToNearest, 0.01, _
            "GlassWidthCalculated")

            fBaseCost = vValueToLookup
            vLookup = "0"

            vValueToLookup = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("2023 Glass Option Grey glass 610", _
            vLookup, vValueToLookup, _
            0, iReturnCode, _
            m_iPriceBookID)

            fCalcCost = vValueToLookup

            'Add results to table
            winPMC.SetPriceModValue("Grey Glass", vValueToLookup)
            Call AddPricingHistory("Grey Glass", vValueToLookup, iUnit, -1, -1, -1, "=", 89458, fCalcCost, False)
        End If

        'Rule ID: R89691
        'Rule Description: IGLOO Series gorgeous 80
        'Begin Rule section  
        If (winProps.DV3_FrameHeightValue > 81.5) Then
            vValueToLookup = CalculateOtherPricingVariable(winPMC.ContainingUnit, _
            Nothing, _
            DimensionSets.NominalDimensions, _
            RoundingDirections.ToNearest, 0.01, _
            RoundingDirections.ToNearest, 0.01, _
            "GlassWidthCalculated")

            fBaseCost = vValueToLookup
            vLookup = "0"

            ' Uses the same table as the branch above, so for a given width both branches return
            ' the same price.
            vValueToLookup = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("2023 Glass Option Grey glass 610", _
            vLookup, vValueToLookup, _
            0, iReturnCode, _
            m_iPriceBookID)

            fCalcCost = vValueToLookup

            'Add results to table
            winPMC.SetPriceModValue("Grey Glass", vValueToLookup)
            Call AddPricingHistory("Grey Glass", vValueToLookup, iUnit, -1, -1, -1, "=", 89459, fCalcCost, False)
        End If

    End Sub

    ''' <summary>
    ''' Grey glass for windows in series 23 and 24. Both height branches read the GreyBronze
    ''' table.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R89689(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim iTempRet As Integer
        Dim sPriceMod As String
        Dim vTempRet As PriceModTypeConstants
        Dim sPath As String
        Dim sRealizedPath As String
        Dim sSegPath As String
        Dim sTableName As String
        Dim vLookup As String
        Dim sRuleDesc As String
        Dim sRuleID As String
        Dim vValueToLookup As Single
        Dim vValueToLookup2 As Single
        Dim iReturnCode As Integer
        Dim fBaseCost As Single
        Dim fCalcCost As Single

        'Rule ID: R89689
        'Rule Description: PVC WS Grey Glass 610
        'Begin Rule section  
        If (winProps.DV3_FrameHeightValue <= 81.5) Then
            ' Heights up to 81.5 are logged with rule 89688. Heights above 81.5 reach the next
            ' section and are logged with 89687.
            vValueToLookup = CalculateOtherPricingVariable(winPMC.ContainingUnit, _
            Nothing, _
            DimensionSets.NominalDimensions, _
            RoundingDirections.ToNearest, 0.01, _
            RoundingDirections.ToNearest, 0.01, _
            "GlassWidthCalculated")

            fBaseCost = vValueToLookup
            vLookup = "0"

            vValueToLookup = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("2023 PVC WS Glass Option GreyBronze", _
            vLookup, vValueToLookup, _
            0, iReturnCode, _
            m_iPriceBookID)

            fCalcCost = vValueToLookup

            'Add results to table
            winPMC.SetPriceModValue("Grey Glass", vValueToLookup)
            Call AddPricingHistory("Grey Glass", vValueToLookup, iUnit, -1, -1, -1, "=", 89688, fCalcCost, False)
        End If

        'Rule ID: R89691
        'Rule Description: PVC WS Grey Glass 80
        'Begin Rule section  
        If (winProps.DV3_FrameHeightValue > 81.5) Then
            vValueToLookup = CalculateOtherPricingVariable(winPMC.ContainingUnit, _
            Nothing, _
            DimensionSets.NominalDimensions, _
            RoundingDirections.ToNearest, 0.01, _
            RoundingDirections.ToNearest, 0.01, _
            "GlassWidthCalculated")

            fBaseCost = vValueToLookup
            vLookup = "0"

            ' The table name is the same as in the branch above, so only the history rule number
            ' depends on the height.
            vValueToLookup = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("2023 PVC WS Glass Option GreyBronze", _
            vLookup, vValueToLookup, _
            0, iReturnCode, _
            m_iPriceBookID)

            fCalcCost = vValueToLookup

            'Add results to table
            winPMC.SetPriceModValue("Grey Glass", vValueToLookup)
            Call AddPricingHistory("Grey Glass", vValueToLookup, iUnit, -1, -1, -1, "=", 89687, fCalcCost, False)
        End If

    End Sub

    ''' <summary>
    ''' Bronze follows the Grey routing: series 21 and 22 go to R89694, series 23 and 24 go to
    ''' R89693. The two series tests never both match.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R89468(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim iTempRet As Integer
        Dim sPriceMod As String
        Dim vTempRet As PriceModTypeConstants
        Dim sPath As String
        Dim sRealizedPath As String
        Dim sSegPath As String
        Dim sTableName As String
        Dim vLookup As String
        Dim sRuleDesc As String
        Dim sRuleID As String
        Dim vValueToLookup As Single
        Dim vValueToLookup2 As Single
        Dim iReturnCode As Integer
        Dim fBaseCost As Single
        Dim fCalcCost As Single

        'Rule ID: R89468
        'Rule Description: Bronze Glass
        'Begin Rule section  
        If (winProps.iSeriesID = 22 Or winProps.iSeriesID = 21) Then
            Call GeneratePriceMods_PB9_R89694(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        'Rule ID: R89470
        'Rule Description: Bronze Glass Window only
        'Begin Rule section  
        If (winProps.iSeriesID = 23 Or winProps.iSeriesID = 24) Then
            Call GeneratePriceMods_PB9_R89693(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

    ''' <summary>
    ''' Bronze for series 21 and 22. Both height branches read the Grey glass 610 table and set
    ''' Bronze Glass. History gets 89469 at or below 81.5 and 89470 above.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R89694(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim iTempRet As Integer
        Dim sPriceMod As String
        Dim vTempRet As PriceModTypeConstants
        Dim sPath As String
        Dim sRealizedPath As String
        Dim sSegPath As String
        Dim sTableName As String
        Dim vLookup As String
        Dim sRuleDesc As String
        Dim sRuleID As String
        Dim vValueToLookup As Single
        Dim vValueToLookup2 As Single
        Dim iReturnCode As Integer
        Dim fBaseCost As Single
        Dim fCalcCost As Single

        'Rule ID: R89694
        'Rule Description: IGLOO Series Bronze gorgeous 610
        'Begin Rule section  
        If (winProps.DV3_FrameHeightValue <= 81.5) Then
            vValueToLookup = CalculateOtherPricingVariable(winPMC.ContainingUnit, _
            Nothing, _
            DimensionSets.NominalDimensions, _
            RoundingDirections.ToNearest, 0.01, _
            RoundingDirections.ToNearest, 0.01, _
            "GlassWidthCalculated")

            fBaseCost = vValueToLookup
            vLookup = "0"

            vValueToLookup = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("2023 Glass Option Grey glass 610", _
            vLookup, vValueToLookup, _
            0, iReturnCode, _
            m_iPriceBookID)

            fCalcCost = vValueToLookup

            'Add results to table
            winPMC.SetPriceModValue("Bronze Glass", vValueToLookup)
            Call AddPricingHistory("Bronze Glass", vValueToLookup, iUnit, -1, -1, -1, "=", 89469, fCalcCost, False)
        End If

        'Rule ID: R89470
        'Rule Description: IGLOO Series Bronze gorgeous 80
        'Begin Rule section  
        If (winProps.DV3_FrameHeightValue > 81.5) Then
            vValueToLookup = CalculateOtherPricingVariable(winPMC.ContainingUnit, _
            Nothing, _
            DimensionSets.NominalDimensions, _
            RoundingDirections.ToNearest, 0.01, _
            RoundingDirections.ToNearest, 0.01, _
            "GlassWidthCalculated")

            fBaseCost = vValueToLookup
            vLookup = "0"

            ' Same table and option name as the branch above. Only the history rule number 89470
            ' identifies the taller case.
            vValueToLookup = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("2023 Glass Option Grey glass 610", _
            vLookup, vValueToLookup, _
            0, iReturnCode, _
            m_iPriceBookID)

            fCalcCost = vValueToLookup

            'Add results to table
            winPMC.SetPriceModValue("Bronze Glass", vValueToLookup)
            Call AddPricingHistory("Bronze Glass", vValueToLookup, iUnit, -1, -1, -1, "=", 89470, fCalcCost, False)
        End If

    End Sub

    ''' <summary>
    ''' Bronze for series 23 and 24 through the shared GreyBronze table, the same table R89689 uses
    ''' for Grey. The Bronze Glass option name keeps this mod separate in the container. A plain
    ''' Grey answer never reaches this routine because the Bronze section tests for Bronze answers
    ''' only.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R89693(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim iTempRet As Integer
        Dim sPriceMod As String
        Dim vTempRet As PriceModTypeConstants
        Dim sPath As String
        Dim sRealizedPath As String
        Dim sSegPath As String
        Dim sTableName As String
        Dim vLookup As String
        Dim sRuleDesc As String
        Dim sRuleID As String
        Dim vValueToLookup As Single
        Dim vValueToLookup2 As Single
        Dim iReturnCode As Integer
        Dim fBaseCost As Single
        Dim fCalcCost As Single

        'Rule ID: R89693
        'Rule Description: PVC WS Bronze Glass 610
        'Begin Rule section  
        If (winProps.DV3_FrameHeightValue <= 81.5) Then
            vValueToLookup = CalculateOtherPricingVariable(winPMC.ContainingUnit, _
            Nothing, _
            DimensionSets.NominalDimensions, _
            RoundingDirections.ToNearest, 0.01, _
            RoundingDirections.ToNearest, 0.01, _
            "GlassWidthCalculated")

            fBaseCost = vValueToLookup
            vLookup = "0"

            ' Heights up to 81.5 are logged as rule 89692, and taller frames in the next section
            ' as 89691.
            vValueToLookup = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("2023 PVC WS Glass Option GreyBronze", _
            vLookup, vValueToLookup, _
            0, iReturnCode, _
            m_iPriceBookID)

            fCalcCost = vValueToLookup

            'Add results to table
            winPMC.SetPriceModValue("Bronze Glass", vValueToLookup)
            Call AddPricingHistory("Bronze Glass", vValueToLookup, iUnit, -1, -1, -1, "=", 89692, fCalcCost, False)
        End If

        'Rule ID: R89692
        'Rule Description: PVC WS Bronze Glass 80
        'Begin Rule section  
        If (winProps.DV3_FrameHeightValue > 81.5) Then
            vValueToLookup = CalculateOtherPricingVariable(winPMC.ContainingUnit, _
            Nothing, _
            DimensionSets.NominalDimensions, _
            RoundingDirections.ToNearest, 0.01, _
            RoundingDirections.ToNearest, 0.01, _
            "GlassWidthCalculated")

            fBaseCost = vValueToLookup
            vLookup = "0"

            vValueToLookup = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("2023 PVC WS Glass Option GreyBronze", _
            vLookup, vValueToLookup, _
            0, iReturnCode, _
            m_iPriceBookID)

            fCalcCost = vValueToLookup

            'Add results to table
            winPMC.SetPriceModValue("Bronze Glass", vValueToLookup)
            Call AddPricingHistory("Bronze Glass", vValueToLookup, iUnit, -1, -1, -1, "=", 89691, fCalcCost, False)
        End If

    End Sub

    ''' <summary>
    ''' Prime LowE with Double glazing, reached only from the entry routine. Series 21 and 22 go to
    ''' R90374 and series 23 and 24 to R90377. Other series add no Prime LowE mod from this path.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R90373(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim iTempRet As Integer
        Dim sPriceMod As String
        Dim vTempRet As PriceModTypeConstants
        Dim sPath As String
        Dim sRealizedPath As String
        Dim sSegPath As String
        Dim sTableName As String
        Dim vLookup As String
        Dim sRuleDesc As String
        Dim sRuleID As String
        Dim vValueToLookup As Single
        Dim vValueToLookup2 As Single
        Dim iReturnCode As Integer
        Dim fBaseCost As Single
        Dim fCalcCost As Single

        'Rule ID: R90373
        'Rule Description: Prime LowE
        'Begin Rule section  
        If (winProps.iSeriesID = 21 Or winProps.iSeriesID = 22) Then
            Call GeneratePriceMods_PB9_R90374(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

        'Rule ID: R90375
        'Rule Description: Prime LowE window only
        'Begin Rule section  
        If (winProps.iSeriesID = 24 Or winProps.iSeriesID = 23) Then
            Call GeneratePriceMods_PB9_R90377(wsProps, winProps, gaProps, winPMC, iUnit)

        End If

    End Sub

    ''' <summary>
    ''' The guard is If (True), so every call prices Prime LowE. Unlike the other IGLOO-style glass
    ''' routines here, it has no split on frame height.
    ''' </summary>
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB9_R90374(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)

        Dim iTempRet As Integer
        Dim sPriceMod As String
        Dim vTempRet As PriceModTypeConstants
        Dim sPath As String
        Dim sRealizedPath As String
        Dim sSegPath As String
        Dim sTableName As String
        Dim vLookup As String
        Dim sRuleDesc As String
        Dim sRuleID As String
        Dim vValueToLookup As Single
        Dim vValueToLookup2 As Single
        Dim iReturnCode As Integer
        Dim fBaseCost As Single
        Dim fCalcCost As Single

        'Rule ID: R90374
        'Rule Description: Prime LowE 610
        'Begin Rule section  
        If (True) Then
            vValueToLookup = CalculateOtherPricingVariable(winPMC.ContainingUnit, _
            Nothing, _
            DimensionSets.NominalDimensions, _
            RoundingDirections.ToNearest, 0.01, _
            RoundingDirections.ToNearest, 0.01, _
            "GlassWidthCalculated")

            fBaseCost = vValueToLookup
            vLookup = "0"

            ' Reads the Prime LowE 610 table, which is separate from the TT Prime LowE table used
            ' for Triple glazing in the entry routine.
            vValueToLookup = DirectCast(Me, VSAPKLibrary).DataAccess.LookupPricingDim("2023 Glass Option Prime LowE 610", _
            vLookup, vValueToLookup, _
            0, iReturnCode, _
            m_iPriceBookID)

            fCalcCost = vValueToLookup

            'Add results to table
            winPMC.SetPriceModValue("Prime LowE Glass", vValueToLookup)
            ' History rule 90375 marks this Double-glazing Prime LowE path. The Triple path logs
            ' 90443 under the same option name.
            Call AddPricingHistory("Prime LowE Glass", vValueToLookup, iUnit, -1, -1, -1, "=", 90375, fCalcCost, False)
        End If

    End Sub

#End Region

#End Region
#End Region

End Class
