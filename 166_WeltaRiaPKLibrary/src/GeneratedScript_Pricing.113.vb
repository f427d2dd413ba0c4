' Sets a door unit's "Base Price" price modification by looking up a width-keyed price table. The
' table is chosen by frame height, jamb-depth answer, product branding and client conditions.
' R88600 routes on the jamb-depth answer. R88601 first writes a generic quad-door price, then
' calls brand- or client-specific scripts that each write "Base Price" again from their own table
' and log their own history entry. Custom conditions are cached on winProps through paired
' CFNotSet/CF fields, so every script sharing that winProps reuses one evaluation. Each leaf
' script has the same two-branch height split at 81.5.
Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

#Region "Pricing Functions"


    'Script ID: 88920
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R88920(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' dPriceModNewValue first holds the unit width and is then replaced by the looked-up
        ' price; dPriceModValue receives that same price, so both values passed to
        ' AddPricingHistory are equal.
        Dim dPriceModValue As Single
        Dim dPriceModNewValue As Single
        Dim iPricingErrCode As PricingReturnCodes

        'Hard-Break Condition
        If winProps.DV24_FrameHeightValue <= 81.5! Then

            'Begin Group Id: 88919
            dPriceModNewValue = winPMC.ContainingUnit.Width
            ' A frame height at or below 81.5 selects the TMBR triple-door "610" table; the width
            ' is the lookup dimension, "0" and 0 are fixed arguments, and the price book comes
            ' from m_iPriceBookID.
            dPriceModNewValue = DataAccess.LookupPricingDim("2023 ODYTMBR Triple Door Base Price OXO 7 610", "0", dPriceModNewValue, 0, iPricingErrCode, Me.m_iPriceBookID)
            dPriceModValue = dPriceModNewValue
            ' The price goes under the "Base Price" key of this unit's container, and the history
            ' entry that follows carries group id 88919, so the log shows which branch priced the
            ' unit.
            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 88919, dPriceModNewValue, False)
            'End Group Id: 88919
        End If


        'Hard-Break Condition
        If winProps.DV24_FrameHeightValue > 81.5! Then

            'Begin Group Id: 88918
            dPriceModNewValue = winPMC.ContainingUnit.Width
            ' Heights above 81.5 use the "80" table instead; because the tests are <= and >, a
            ' height of exactly 81.5 takes the 610 table, 81.6 takes this one, and one branch runs
            ' for any ordinary numeric height.
            dPriceModNewValue = DataAccess.LookupPricingDim("2023 ODYTMBR Triple Door Base Price OXO 7 80", "0", dPriceModNewValue, 0, iPricingErrCode, Me.m_iPriceBookID)
            dPriceModValue = dPriceModNewValue
            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 88918, dPriceModNewValue, False)
            'End Group Id: 88918
        End If

    End Sub
    'End Script ID: 88920

    'Script ID: 88954
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R88954(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Same structure as R88920, with the ODYOREA triple-door tables.
        Dim dPriceModValue As Single
        Dim dPriceModNewValue As Single
        Dim iPricingErrCode As PricingReturnCodes

        'Hard-Break Condition
        If winProps.DV24_FrameHeightValue <= 81.5! Then

            'Begin Group Id: 88955
            dPriceModNewValue = winPMC.ContainingUnit.Width
            ' Short frames price from the ODYOREA "610" table and are logged as group 88955.
            dPriceModNewValue = DataAccess.LookupPricingDim("2023 ODYOREA Triple Door Base Price OXO 7 610", "0", dPriceModNewValue, 0, iPricingErrCode, Me.m_iPriceBookID)
            dPriceModValue = dPriceModNewValue
            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 88955, dPriceModNewValue, False)
            'End Group Id: 88955
        End If


        'Hard-Break Condition
        If winProps.DV24_FrameHeightValue > 81.5! Then

            'Begin Group Id: 88956
            dPriceModNewValue = winPMC.ContainingUnit.Width
            ' Tall frames price from the ODYOREA "80" table and are logged as group 88956.
            dPriceModNewValue = DataAccess.LookupPricingDim("2023 ODYOREA Triple Door Base Price OXO 7 80", "0", dPriceModNewValue, 0, iPricingErrCode, Me.m_iPriceBookID)
            dPriceModValue = dPriceModNewValue
            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 88956, dPriceModNewValue, False)
            'End Group Id: 88956
        End If

    End Sub
    'End Script ID: 88954

    'Script ID: 89399
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R89399(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Same structure as R88920, with the ODYB6045 triple-door tables.
        Dim dPriceModValue As Single
        Dim dPriceModNewValue As Single
        Dim iPricingErrCode As PricingReturnCodes

        'Hard-Break Condition
        If winProps.DV24_FrameHeightValue <= 81.5! Then

            'Begin Group Id: 89400
            dPriceModNewValue = winPMC.ContainingUnit.Width
            ' The ODYB6045 "610" table prices frames up to 81.5, logged as group 89400.
            dPriceModNewValue = DataAccess.LookupPricingDim("2023 ODYB6045 Triple Door Base Price OXO 7 610", "0", dPriceModNewValue, 0, iPricingErrCode, Me.m_iPriceBookID)
            dPriceModValue = dPriceModNewValue
            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 89400, dPriceModNewValue, False)
            'End Group Id: 89400
        End If


        'Hard-Break Condition
        If winProps.DV24_FrameHeightValue > 81.5! Then

            'Begin Group Id: 89401
            dPriceModNewValue = winPMC.ContainingUnit.Width
            ' The ODYB6045 "80" table prices frames above 81.5, logged as group 89401.
            dPriceModNewValue = DataAccess.LookupPricingDim("2023 ODYB6045 Triple Door Base Price OXO 7 80", "0", dPriceModNewValue, 0, iPricingErrCode, Me.m_iPriceBookID)
            dPriceModValue = dPriceModNewValue
            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 89401, dPriceModNewValue, False)
            'End Group Id: 89401
        End If

    End Sub
    'End Script ID: 89399

    'Script ID: 88939
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R88939(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Same two-branch height split as the other triple-door scripts.
        Dim dPriceModValue As Single
        Dim dPriceModNewValue As Single
        Dim iPricingErrCode As PricingReturnCodes

        'Hard-Break Condition
        If winProps.DV24_FrameHeightValue <= 81.5! Then

            'Begin Group Id: 88940
            dPriceModNewValue = winPMC.ContainingUnit.Width
            ' Frames up to 81.5 price from the ODYNUA triple-door "610" table, logged as group
            ' 88940.
            dPriceModNewValue = DataAccess.LookupPricingDim("2023 ODYNUA Triple Door Base Price OXO 7 610", "0", dPriceModNewValue, 0, iPricingErrCode, Me.m_iPriceBookID)
            dPriceModValue = dPriceModNewValue
            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 88940, dPriceModNewValue, False)
            'End Group Id: 88940
        End If


        'Hard-Break Condition
        If winProps.DV24_FrameHeightValue > 81.5! Then

            'Begin Group Id: 88941
            dPriceModNewValue = winPMC.ContainingUnit.Width
            ' Frames above 81.5 price from the "2023 ODYOREA Triple Door Base Price OXO 7 80"
            ' table, logged as group 88941.
            dPriceModNewValue = DataAccess.LookupPricingDim("2023 ODYOREA Triple Door Base Price OXO 7 80", "0", dPriceModNewValue, 0, iPricingErrCode, Me.m_iPriceBookID)
            dPriceModValue = dPriceModNewValue
            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 88941, dPriceModNewValue, False)
            'End Group Id: 88941
        End If

    End Sub
    'End Script ID: 88939

    'Script ID: 88600
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R88600(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        'Begin Decision
        If (winProps.QV39_Frame_BaseJambDepthAnswer = "5 1/2""" AndAlso IsVisible(winProps.Q39_Frame_BaseJambDepth)) OrElse _
            winProps.QV39_Frame_BaseJambDepthAnswer = "5 3/8""" Then
            ' A 5 1/2" answer counts only when the Q39 jamb-depth question is visible, while 5
            ' 3/8" needs no visibility check; either one sends pricing to R88601.
            GeneratePriceMods_PB7_R88601(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Answers are compared as exact strings, including the trailing inch mark, so a given
        ' answer can match only one of the two routes; any other answer, or an empty one, sets no
        ' base price here.
        If winProps.QV39_Frame_BaseJambDepthAnswer = "7 1/4""" OrElse winProps.QV39_Frame_BaseJambDepthAnswer = "6 5/8""" Then
            GeneratePriceMods_PB7_R88604(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        'End Decision

    End Sub
    'End Script ID: 88600

    'Script ID: 88601
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R88601(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' bDecision holds the result of each OR-chain below and is reassigned at the start of each
        ' new decision.
        Dim dPriceModValue As Single
        Dim dPriceModNewValue As Single
        Dim iPricingErrCode As PricingReturnCodes
        Dim bDecision As Boolean

        'Hard-Break Condition
        If winProps.DV24_FrameHeightValue <= 81.5! Then

            'Begin Group Id: 88602
            dPriceModNewValue = winPMC.ContainingUnit.Width
            ' The generic ODY quad-door table prices the unit first. The decisions later in this
            ' method may call scripts that write "Base Price" again from client- or brand-specific
            ' tables, each adding its own history entry.
            dPriceModNewValue = DataAccess.LookupPricingDim("2023 ODY Quad Door Base Price 5 610", "0", dPriceModNewValue, 0, iPricingErrCode, Me.m_iPriceBookID)
            dPriceModValue = dPriceModNewValue
            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 88602, dPriceModNewValue, False)
            'End Group Id: 88602
        End If


        'Hard-Break Condition
        If winProps.DV24_FrameHeightValue > 81.5! Then

            'Begin Group Id: 88603
            dPriceModNewValue = winPMC.ContainingUnit.Width
            ' Frames taller than 81.5 take the generic "80" table, logged as group 88603.
            dPriceModNewValue = DataAccess.LookupPricingDim("2023 ODY Quad Door Base Price 5 80", "0", dPriceModNewValue, 0, iPricingErrCode, Me.m_iPriceBookID)
            dPriceModValue = dPriceModNewValue
            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 88603, dPriceModNewValue, False)
            'End Group Id: 88603
        End If


        'Begin Decision
        If winProps.CFNotSet_IsClientGroupCASTLE Then
            ' A custom condition is evaluated at most once per winProps. The CFNotSet flag is
            ' cleared only after the result is stored, so if CustomCondition throws, the flag
            ' stays set and the next script retries.
            winProps.CF_IsClientGroupCASTLE = CustomCondition("IsClientGroupCASTLE", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
            winProps.CFNotSet_IsClientGroupCASTLE = False
        End If
        ' The client-group checks form a short-circuit OR: each later condition is evaluated and
        ' cached only when all earlier ones were False. For example, a CASTLE client never
        ' triggers the TIMBR, BMR, ILDCO or R5080 evaluations.
        bDecision = winProps.CF_IsClientGroupCASTLE
        If Not bDecision Then
            If winProps.CFNotSet_IsClientGroupTIMBR Then
                winProps.CF_IsClientGroupTIMBR = CustomCondition("IsClientGroupTIMBR", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupTIMBR = False
            End If
            bDecision = winProps.CF_IsClientGroupTIMBR
        End If
        If Not bDecision Then
            If winProps.CFNotSet_IsClientGroupBMR Then
                winProps.CF_IsClientGroupBMR = CustomCondition("IsClientGroupBMR", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupBMR = False
            End If
            bDecision = winProps.CF_IsClientGroupBMR
        End If
        If Not bDecision Then
            If winProps.CFNotSet_IsClientGroupILDCO Then
                ' The name string, with its hyphen, is what CustomCondition receives; the field
                ' names here only serve as the cache on winProps.
                winProps.CF_IsClientGroupILDCO = CustomCondition("IsClientGroupILDC-O", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_IsClientGroupILDCO = False
            End If
            bDecision = winProps.CF_IsClientGroupILDCO
        End If
        If Not bDecision Then
            If winProps.CFNotSet_isClientIDR5080 Then
                winProps.CF_isClientIDR5080 = CustomCondition("isClientIDR5080", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                winProps.CFNotSet_isClientIDR5080 = False
            End If
            bDecision = winProps.CF_isClientIDR5080
        End If
        If bDecision Then
            ' If any of the five client conditions holds, pricing is sent to the TMBR quad-door
            ' tables.
            GeneratePriceMods_PB7_R88923(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        'Begin Decision
        bDecision = winProps.QV35_UnitType_ProductBrandingAnswer = "Nuance"
        ' Nuance and Omega qualify on branding alone, without evaluating any client condition.
        If Not bDecision Then
            bDecision = winProps.QV35_UnitType_ProductBrandingAnswer = "Omega"
        End If
        If Not bDecision Then
            ' Standard branding qualifies only together with client R1478 or, failing that, R1618;
            ' a Standard unit with neither leaves bDecision False.
            bDecision = winProps.QV35_UnitType_ProductBrandingAnswer = "Standard"
            If bDecision Then
                If winProps.CFNotSet_IsClientIDR1478 Then
                    winProps.CF_IsClientIDR1478 = CustomCondition("IsClientIDR1478", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsClientIDR1478 = False
                End If
                bDecision = winProps.CF_IsClientIDR1478
            End If
        End If
        ' This second Standard test re-reads the branding answer, so a non-Standard brand stays
        ' False here without evaluating IsClientIDR1618.
        If Not bDecision Then
            bDecision = winProps.QV35_UnitType_ProductBrandingAnswer = "Standard"
            If bDecision Then
                If winProps.CFNotSet_IsClientIDR1618 Then
                    winProps.CF_IsClientIDR1618 = CustomCondition("IsClientIDR1618", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
                    winProps.CFNotSet_IsClientIDR1618 = False
                End If
                bDecision = winProps.CF_IsClientIDR1618
            End If
        End If
        If bDecision Then
            ' Nuance, Omega and qualifying Standard units are routed to the ODYNUA quad-door
            ' tables.
            GeneratePriceMods_PB7_R88942(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        ' Oreana is tested independently of the earlier decisions, so an Oreana unit for a client
        ' in one of the five groups runs both R88923 and R88957.
        If winProps.QV35_UnitType_ProductBrandingAnswer = "Oreana" Then
            GeneratePriceMods_PB7_R88957(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        'Begin Decision
        If winProps.CFNotSet_IsClientIDB6045 Then
            ' IsClientIDB6045 is evaluated for every unit reaching this method, whatever its
            ' branding, and is cached like the other conditions.
            winProps.CF_IsClientIDB6045 = CustomCondition("IsClientIDB6045", New CustomPricingConditionParam(winPMC, Me.m_iPriceBookID))
            winProps.CFNotSet_IsClientIDB6045 = False
        End If
        If winProps.CF_IsClientIDB6045 Then
            ' As the last call in this method, R89402 writes "Base Price" after every earlier
            ' script here whenever the client matches.
            GeneratePriceMods_PB7_R89402(wsProps, winProps, gaProps, winPMC, iUnit)
        End If

        'End Decision
        'End Decision
        'End Decision

    End Sub
    'End Script ID: 88601

    'Script ID: 88923
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R88923(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Called from R88601 when any of the five client-group conditions holds, and overwrites
        ' the generic quad-door price written there.
        Dim dPriceModValue As Single
        Dim dPriceModNewValue As Single
        Dim iPricingErrCode As PricingReturnCodes

        'Hard-Break Condition
        If winProps.DV24_FrameHeightValue <= 81.5! Then

            'Begin Group Id: 88922
            dPriceModNewValue = winPMC.ContainingUnit.Width
            ' Frames up to 81.5 price from the TMBR quad-door "610" table, logged as group 88922.
            dPriceModNewValue = DataAccess.LookupPricingDim("2023 ODYTMBR Quad Door Base Price 5 610", "0", dPriceModNewValue, 0, iPricingErrCode, Me.m_iPriceBookID)
            dPriceModValue = dPriceModNewValue
            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 88922, dPriceModNewValue, False)
            'End Group Id: 88922
        End If


        'Hard-Break Condition
        If winProps.DV24_FrameHeightValue > 81.5! Then

            'Begin Group Id: 88921
            dPriceModNewValue = winPMC.ContainingUnit.Width
            ' Frames above 81.5 price from the TMBR quad-door "80" table, logged as group 88921.
            dPriceModNewValue = DataAccess.LookupPricingDim("2023 ODYTMBR Quad Door Base Price 5 80", "0", dPriceModNewValue, 0, iPricingErrCode, Me.m_iPriceBookID)
            dPriceModValue = dPriceModNewValue
            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 88921, dPriceModNewValue, False)
            'End Group Id: 88921
        End If

    End Sub
    'End Script ID: 88923

    'Script ID: 88942
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R88942(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Reached from R88601 for Nuance, Omega or qualifying Standard branding.
        Dim dPriceModValue As Single
        Dim dPriceModNewValue As Single
        Dim iPricingErrCode As PricingReturnCodes

        'Hard-Break Condition
        If winProps.DV24_FrameHeightValue <= 81.5! Then

            'Begin Group Id: 88943
            dPriceModNewValue = winPMC.ContainingUnit.Width
            ' Frames up to 81.5 price from the ODYNUA quad-door "610" table, logged as group
            ' 88943.
            dPriceModNewValue = DataAccess.LookupPricingDim("2023 ODYNUA Quad Door Base Price 5 610", "0", dPriceModNewValue, 0, iPricingErrCode, Me.m_iPriceBookID)
            dPriceModValue = dPriceModNewValue
            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 88943, dPriceModNewValue, False)
            'End Group Id: 88943
        End If


        'Hard-Break Condition
        If winProps.DV24_FrameHeightValue > 81.5! Then

            'Begin Group Id: 88944
            dPriceModNewValue = winPMC.ContainingUnit.Width
            ' Frames above 81.5 price from the ODYNUA quad-door "80" table, logged as group 88944.
            dPriceModNewValue = DataAccess.LookupPricingDim("2023 ODYNUA Quad Door Base Price 5 80", "0", dPriceModNewValue, 0, iPricingErrCode, Me.m_iPriceBookID)
            dPriceModValue = dPriceModNewValue
            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 88944, dPriceModNewValue, False)
            'End Group Id: 88944
        End If

    End Sub
    'End Script ID: 88942

    'Script ID: 88957
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R88957(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Reached from R88601 only for Oreana branding.
        Dim dPriceModValue As Single
        Dim dPriceModNewValue As Single
        Dim iPricingErrCode As PricingReturnCodes

        'Hard-Break Condition
        If winProps.DV24_FrameHeightValue <= 81.5! Then

            'Begin Group Id: 88958
            dPriceModNewValue = winPMC.ContainingUnit.Width
            ' Frames up to 81.5 price from the ODYOREA quad-door "610" table, logged as group
            ' 88958.
            dPriceModNewValue = DataAccess.LookupPricingDim("2023 ODYOREA Quad Door Base Price 5 610", "0", dPriceModNewValue, 0, iPricingErrCode, Me.m_iPriceBookID)
            dPriceModValue = dPriceModNewValue
            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 88958, dPriceModNewValue, False)
            'End Group Id: 88958
        End If


        'Hard-Break Condition
        If winProps.DV24_FrameHeightValue > 81.5! Then

            'Begin Group Id: 88959
            dPriceModNewValue = winPMC.ContainingUnit.Width
            ' Frames above 81.5 price from the ODYOREA quad-door "80" table, logged as group
            ' 88959.
            dPriceModNewValue = DataAccess.LookupPricingDim("2023 ODYOREA Quad Door Base Price 5 80", "0", dPriceModNewValue, 0, iPricingErrCode, Me.m_iPriceBookID)
            dPriceModValue = dPriceModNewValue
            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 88959, dPriceModNewValue, False)
            'End Group Id: 88959
        End If

    End Sub
    'End Script ID: 88957

    'Script ID: 89402
    <JitInPKCaching()> Private Sub GeneratePriceMods_PB7_R89402(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Reached from R88601 when the IsClientIDB6045 condition is True, after all the other
        ' quad-door scripts there.
        Dim dPriceModValue As Single
        Dim dPriceModNewValue As Single
        Dim iPricingErrCode As PricingReturnCodes

        'Hard-Break Condition
        If winProps.DV24_FrameHeightValue <= 81.5! Then

            'Begin Group Id: 89403
            dPriceModNewValue = winPMC.ContainingUnit.Width
            ' Frames up to 81.5 price from the ODYB6045 quad-door "610" table, logged as group
            ' 89403.
            dPriceModNewValue = DataAccess.LookupPricingDim("2023 ODYB6045 Quad Door Base Price 5 610", "0", dPriceModNewValue, 0, iPricingErrCode, Me.m_iPriceBookID)
            dPriceModValue = dPriceModNewValue
            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 89403, dPriceModNewValue, False)
            'End Group Id: 89403
        End If


        'Hard-Break Condition
        If winProps.DV24_FrameHeightValue > 81.5! Then

            'Begin Group Id: 89404
            dPriceModNewValue = winPMC.ContainingUnit.Width
            ' Frames above 81.5 price from the ODYB6045 quad-door "80" table, logged as group
            ' 89404.
            dPriceModNewValue = DataAccess.LookupPricingDim("2023 ODYB6045 Quad Door Base Price 5 80", "0", dPriceModNewValue, 0, iPricingErrCode, Me.m_iPriceBookID)
            dPriceModValue = dPriceModNewValue
            winPMC.SetPriceModValue("Base Price", dPriceModValue)
            AddPricingHistory("Base Price", dPriceModValue, iUnit, -1, CType(-1, SubUnitTypes), -1, "=", 89404, dPriceModNewValue, False)
            'End Group Id: 89404
        End If

    End Sub
    'End Script ID: 89402

#End Region

End Class
