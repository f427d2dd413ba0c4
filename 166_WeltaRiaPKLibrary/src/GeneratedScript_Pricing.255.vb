' Sets the "Grille Price" modifier on a window's price-mod container, choosing either a flat
' amount or a width-based table lookup. The choice depends on product type, iGPI code, series,
' frame width and the operating-panel answer. The main routine walks a fixed list of independent
' rules and, for some series, hands off to four helper routines that add wider-frame charges for
' type D units. Every charging rule also needs the IsTypicalGrillePattern custom condition, which
' is computed at most once and kept on winProps behind its CFNotSet_ flag, so all routines share
' one result. Each charge goes to SetPriceModValue and is logged through AddPricingHistory with
' the unit index.
Option Explicit On
Option Strict On
Imports System
Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing

    ''' <summary>
    ''' Runs every rule in source order with no Else or early exit, so a window that matches several
    ''' rules gets one SetPriceModValue call and one history entry per match, with the later rule's
    ''' call coming last. Example: type V, iGPI 5, a visible frame width of 90 and a true custom
    ''' condition first gets 98, then 123 from the wider-frame rule that follows. wsProps and
    ''' gaProps are only passed on to the helpers.
    ''' </summary>
    <JitInPKCachingAttribute()>  _
    Private Sub GeneratePriceMods_PB9_R77172(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fCustomCondition As Single
        Dim fTotal As Single
        Dim eReturnCode As PricingReturnCodes
        ' Each rule has the same shape: product type and iGPI select the rule, then the custom
        ' condition decides whether it charges. Here type V with iGPI 2 charges 228.
        If (winProps.iPType = ProductTypes.V) AndAlso (winProps.iGPI = 2) Then
            ' The custom condition is evaluated only once a rule's other tests pass, and only the
            ' first time. After that, every later rule in this routine and in the helpers reads
            ' the value stored on winProps instead of calling CustomCondition again.
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                ' The flag is cleared only after the result is stored. If CustomCondition throws,
                ' the flag stays set and a later rule will try again.
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            ' A false condition leaves the container and history untouched for this rule and does
            ' not undo a price set by an earlier rule.
            If winProps.CF_IsTypicalGrillePattern Then
                ' fTotal restarts at zero, so the charge is the flat amount alone.
                ' fCustomCondition receives the same value and is logged beside it.
                fTotal = 0
                fTotal = fTotal + 228
                fCustomCondition = fTotal
                winPMC.SetPriceModValue("Grille Price", fTotal)
                AddPricingHistory("Grille Price", fTotal, iUnit, -1, SubUnitTypes.sbNone, -1, "=", 78596, fCustomCondition, False)   '-22452580
            End If
        End If
        ' Type D with iGPI 2 charges 343, and type F with the same iGPI charges 456 in the next
        ' rule.
        If (winProps.iPType = ProductTypes.D) AndAlso (winProps.iGPI = 2) Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            If winProps.CF_IsTypicalGrillePattern Then
                fTotal = 0
                fTotal = fTotal + 343
                fCustomCondition = fTotal
                winPMC.SetPriceModValue("Grille Price", fTotal)
                AddPricingHistory("Grille Price", fTotal, iUnit, -1, SubUnitTypes.sbNone, -1, "=", 78597, fCustomCondition, False)   '-22452579
            End If
        End If
        If (winProps.iPType = ProductTypes.F) AndAlso (winProps.iGPI = 2) Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            If winProps.CF_IsTypicalGrillePattern Then
                fTotal = 0
                fTotal = fTotal + 456
                fCustomCondition = fTotal
                winPMC.SetPriceModValue("Grille Price", fTotal)
                AddPricingHistory("Grille Price", fTotal, iUnit, -1, SubUnitTypes.sbNone, -1, "=", 78598, fCustomCondition, False)   '-22452578
            End If
        End If
        ' The iGPI 5 rules for F (196) and D (147). For type D, a series helper called below may
        ' follow with a wider-frame charge.
        If (winProps.iPType = ProductTypes.F) AndAlso (winProps.iGPI = 5) Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            If winProps.CF_IsTypicalGrillePattern Then
                fTotal = 0
                fTotal = fTotal + 196
                fCustomCondition = fTotal
                winPMC.SetPriceModValue("Grille Price", fTotal)
                AddPricingHistory("Grille Price", fTotal, iUnit, -1, SubUnitTypes.sbNone, -1, "=", 78599, fCustomCondition, False)   '-22452577
            End If
        End If
        If (winProps.iPType = ProductTypes.D) AndAlso (winProps.iGPI = 5) Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            If winProps.CF_IsTypicalGrillePattern Then
                fTotal = 0
                fTotal = fTotal + 147
                fCustomCondition = fTotal
                winPMC.SetPriceModValue("Grille Price", fTotal)
                AddPricingHistory("Grille Price", fTotal, iUnit, -1, SubUnitTypes.sbNone, -1, "=", 78600, fCustomCondition, False)   '-22452576
            End If
        End If
        ' Series 5, 4, 21 and 22 go to the iGPI 5 helper with the 123.69 and 125.126 thresholds.
        ' It runs after the type D iGPI 5 rule above, so a wide enough D frame gets 147 first and
        ' then 184.
        If (winProps.iSeriesID = 5) OrElse (winProps.iSeriesID = 4) OrElse (winProps.iSeriesID = 21) OrElse (winProps.iSeriesID = 22) Then
            GeneratePriceMods_PB9_R80100(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Series 6, 2 and 23 use the iGPI 5 helper with the 121.94 and 126.126 thresholds. A
        ' series in neither list skips both helpers and gets only the flat rules.
        If (winProps.iSeriesID = 6) OrElse (winProps.iSeriesID = 2) OrElse (winProps.iSeriesID = 23) Then
            GeneratePriceMods_PB9_R80101(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Type V with iGPI 5 charges 98. The next rule can follow it with 123 when the frame is
        ' wider.
        If (winProps.iPType = ProductTypes.V) AndAlso (winProps.iGPI = 5) Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            If winProps.CF_IsTypicalGrillePattern Then
                fTotal = 0
                fTotal = fTotal + 98
                fCustomCondition = fTotal
                winPMC.SetPriceModValue("Grille Price", fTotal)
                AddPricingHistory("Grille Price", fTotal, iUnit, -1, SubUnitTypes.sbNone, -1, "=", 78601, fCustomCondition, False)   '-22452575
            End If
        End If
        ' The width test is strict and also needs the frame-width field visible. A visible width
        ' of exactly 83.376 stays at 98, 83.5 is followed by 123, and a hidden field never matches
        ' whatever its value. The ! suffix makes the literal a Single, like the width.
        If (winProps.iPType = ProductTypes.V) AndAlso (winProps.DV9_FrameWidthValue > 83.376!) AndAlso (IsVisible(winProps.D9_FrameWidthFree)) AndAlso (winProps.iGPI = 5) Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            If winProps.CF_IsTypicalGrillePattern Then
                fTotal = 0
                fTotal = fTotal + 123
                fCustomCondition = fTotal
                winPMC.SetPriceModValue("Grille Price", fTotal)
                AddPricingHistory("Grille Price", fTotal, iUnit, -1, SubUnitTypes.sbNone, -1, "=", 79409, fCustomCondition, False)   '-22452574
            End If
        End If
        ' Type D with iGPI 1 charges 394. The iGPI 1 helpers below run after it and can follow
        ' with 630 for wide frames.
        If (winProps.iPType = ProductTypes.D) AndAlso (winProps.iGPI = 1) Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            If winProps.CF_IsTypicalGrillePattern Then
                fTotal = 0
                fTotal = fTotal + 394
                fCustomCondition = fTotal
                winPMC.SetPriceModValue("Grille Price", fTotal)
                AddPricingHistory("Grille Price", fTotal, iUnit, -1, SubUnitTypes.sbNone, -1, "=", 78602, fCustomCondition, False)   '-22452573
            End If
        End If
        ' The two series lists here share no value, so at most one of these helpers runs, and
        ' calling them in the opposite order from the iGPI 5 pair has no effect.
        If (winProps.iSeriesID = 6) OrElse (winProps.iSeriesID = 2) OrElse (winProps.iSeriesID = 23) Then
            GeneratePriceMods_PB9_R80102(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If (winProps.iSeriesID = 5) OrElse (winProps.iSeriesID = 4) OrElse (winProps.iSeriesID = 21) OrElse (winProps.iSeriesID = 22) Then
            GeneratePriceMods_PB9_R80103(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' Type F with iGPI 1 charges 524.
        If (winProps.iPType = ProductTypes.F) AndAlso (winProps.iGPI = 1) Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            If winProps.CF_IsTypicalGrillePattern Then
                fTotal = 0
                fTotal = fTotal + 524
                fCustomCondition = fTotal
                winPMC.SetPriceModValue("Grille Price", fTotal)
                AddPricingHistory("Grille Price", fTotal, iUnit, -1, SubUnitTypes.sbNone, -1, "=", 78603, fCustomCondition, False)   '-22452572
            End If
        End If
        ' Type V with iGPI 1 is the only rule in this routine whose amount is not a constant.
        If (winProps.iPType = ProductTypes.V) AndAlso (winProps.iGPI = 1) Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            If winProps.CF_IsTypicalGrillePattern Then
                ' Starts from the containing unit's width rather than from zero.
                fTotal = winPMC.ContainingUnit.Width
                ' The width is the key into the named pricing-dimension table for the current
                ' price book. The returned value replaces fTotal and becomes the charge, and
                ' eReturnCode receives the lookup status.
                fTotal = DataAccess.LookupPricingDim("Slider PVC Carrelage Flat Georgian STD", "0", fTotal, 0.0!, eReturnCode, m_iPriceBookID)
                fCustomCondition = fTotal
                winPMC.SetPriceModValue("Grille Price", fTotal)
                AddPricingHistory("Grille Price", fTotal, iUnit, -1, SubUnitTypes.sbNone, -1, "=", 78604, fCustomCondition, False)   '-22452571
            End If
        End If
    End Sub

    ''' <summary>
    ''' Charges 184 for a type D, iGPI 5 window whose frame is wider than a threshold set by the
    ''' operating-panel answer. The threshold is 123.69 when the answer is neither center-panel
    ''' value and 125.126 for either of them. Three tiers are tried in order, the first to pass sets
    ''' bCondition, and the charge is applied once at the end. Example: a visible width of 124 with
    ''' "Center Panel Operating Left" fails tier one on the answer and tier two on width, so nothing
    ''' is charged.
    ''' </summary>
    <JitInPKCachingAttribute()>  _
    Private Sub GeneratePriceMods_PB9_R80100(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fCustomCondition As Single
        Dim fTotal As Single
        Dim bCondition As Boolean
        ' Each tier is built with AndAlso, so later tests, including the string comparisons and
        ' the custom condition, are skipped once one fails.
        bCondition = (winProps.iPType = ProductTypes.D) AndAlso (winProps.DV9_FrameWidthValue > 123.69!) AndAlso (IsVisible(winProps.D9_FrameWidthFree))   'ENG-47826
        ' Tier one needs the operating-panel question visible. With it hidden, every tier fails,
        ' because tiers two and three require it too.
        bCondition = bCondition AndAlso (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left") AndAlso (IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView))
        bCondition = bCondition AndAlso (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right") AndAlso (IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView))
        bCondition = bCondition AndAlso (winProps.iGPI = 5)
        If bCondition Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            ' If the width and answer tests pass but the custom condition is false, bCondition
            ' turns false here and the later tiers are still tried. They cannot match, because
            ' they need an answer that tier one excluded.
            bCondition = winProps.CF_IsTypicalGrillePattern
        End If
        If Not bCondition Then
            ' Center-panel answers need the wider 125.126 threshold. A width between 123.69 and
            ' 125.126 is charged only for other answers.
            bCondition = (winProps.iPType = ProductTypes.D) AndAlso (winProps.DV9_FrameWidthValue > 125.126!) AndAlso (IsVisible(winProps.D9_FrameWidthFree))   'ENG-47826
            bCondition = bCondition AndAlso (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") AndAlso (IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView))
            bCondition = bCondition AndAlso (winProps.iGPI = 5)
            If bCondition Then
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                bCondition = winProps.CF_IsTypicalGrillePattern
            End If
        End If
        ' Same test as tier two, for the right-hand center-panel answer.
        If Not bCondition Then
            bCondition = (winProps.iPType = ProductTypes.D) AndAlso (winProps.DV9_FrameWidthValue > 125.126!) AndAlso (IsVisible(winProps.D9_FrameWidthFree))   'ENG-47826
            bCondition = bCondition AndAlso (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") AndAlso (IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView))
            bCondition = bCondition AndAlso (winProps.iGPI = 5)
            If bCondition Then
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                bCondition = winProps.CF_IsTypicalGrillePattern
            End If
        End If
        ' Whichever tier matched, this routine adds at most one charge.
        If bCondition Then
            fTotal = 0
            fTotal = fTotal + 184
            fCustomCondition = fTotal
            winPMC.SetPriceModValue("Grille Price", fTotal)
            AddPricingHistory("Grille Price", fTotal, iUnit, -1, SubUnitTypes.sbNone, -1, "=", 79410, fCustomCondition, False)   '-22452570
        End If
    End Sub

    ''' <summary>
    ''' Same three-tier logic for series 6, 2 and 23 with iGPI 5, using 121.94 for other answers and
    ''' 126.126 for center-panel answers, and charging 184. Example: a visible width of 123 with
    ''' "Center Panel Operating Right" fails tier three, since 123 is not above 126.126. The same
    ''' width with any other visible answer passes tier one if the custom condition holds.
    ''' </summary>
    <JitInPKCachingAttribute()>  _
    Private Sub GeneratePriceMods_PB9_R80101(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fCustomCondition As Single
        Dim fTotal As Single
        Dim bCondition As Boolean
        ' The lower of the two thresholds, for answers other than the two center-panel values.
        bCondition = (winProps.iPType = ProductTypes.D) AndAlso (winProps.DV9_FrameWidthValue > 121.94!) AndAlso (IsVisible(winProps.D9_FrameWidthFree))   'ENG-47826
        bCondition = bCondition AndAlso (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left") AndAlso (IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView))
        bCondition = bCondition AndAlso (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right") AndAlso (IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView))
        bCondition = bCondition AndAlso (winProps.iGPI = 5)
        If bCondition Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bCondition = winProps.CF_IsTypicalGrillePattern
        End If
        If Not bCondition Then
            ' Center-panel units for these series must exceed 126.126, leaving a gap from 121.94
            ' where only other answers are charged.
            bCondition = (winProps.iPType = ProductTypes.D) AndAlso (winProps.DV9_FrameWidthValue > 126.126!) AndAlso (IsVisible(winProps.D9_FrameWidthFree))   'ENG-47826
            bCondition = bCondition AndAlso (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") AndAlso (IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView))
            bCondition = bCondition AndAlso (winProps.iGPI = 5)
            If bCondition Then
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                bCondition = winProps.CF_IsTypicalGrillePattern
            End If
        End If
        If Not bCondition Then
            ' The right-hand center-panel answer uses the same 126.126 threshold as the left-hand
            ' one.
            bCondition = (winProps.iPType = ProductTypes.D) AndAlso (winProps.DV9_FrameWidthValue > 126.126!) AndAlso (IsVisible(winProps.D9_FrameWidthFree))   'ENG-47826
            bCondition = bCondition AndAlso (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") AndAlso (IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView))
            bCondition = bCondition AndAlso (winProps.iGPI = 5)
            If bCondition Then
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                bCondition = winProps.CF_IsTypicalGrillePattern
            End If
        End If
        ' Applies the single 184 charge when any tier passed.
        If bCondition Then
            fTotal = 0
            fTotal = fTotal + 184
            fCustomCondition = fTotal
            winPMC.SetPriceModValue("Grille Price", fTotal)
            AddPricingHistory("Grille Price", fTotal, iUnit, -1, SubUnitTypes.sbNone, -1, "=", 79411, fCustomCondition, False)   '-22452569
        End If
    End Sub

    ''' <summary>
    ''' The iGPI 1 counterpart for series 6, 2 and 23, with the same 121.94 and 126.126 thresholds
    ''' and a charge of 630. Because the main routine calls it after the type D iGPI 1 rule, a
    ''' qualifying window is first given 394 and then 630. Example: a visible width of 127 with
    ''' "Center Panel Operating Left" and a true custom condition passes tier two.
    ''' </summary>
    <JitInPKCachingAttribute()>  _
    Private Sub GeneratePriceMods_PB9_R80102(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fCustomCondition As Single
        Dim fTotal As Single
        Dim bCondition As Boolean
        bCondition = (winProps.iPType = ProductTypes.D) AndAlso (winProps.DV9_FrameWidthValue > 121.94!) AndAlso (IsVisible(winProps.D9_FrameWidthFree))   'ENG-47826
        bCondition = bCondition AndAlso (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left") AndAlso (IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView))
        bCondition = bCondition AndAlso (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right") AndAlso (IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView))
        ' Only the iGPI value differs from the iGPI 5 helper for these series.
        bCondition = bCondition AndAlso (winProps.iGPI = 1)
        If bCondition Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bCondition = winProps.CF_IsTypicalGrillePattern
        End If
        If Not bCondition Then
            ' As in the other helpers, tiers two and three require an exact answer match, so any
            ' other spelling of the answer is handled only by tier one.
            bCondition = (winProps.iPType = ProductTypes.D) AndAlso (winProps.DV9_FrameWidthValue > 126.126!) AndAlso (IsVisible(winProps.D9_FrameWidthFree))   'ENG-47826
            bCondition = bCondition AndAlso (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") AndAlso (IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView))
            bCondition = bCondition AndAlso (winProps.iGPI = 1)
            If bCondition Then
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                bCondition = winProps.CF_IsTypicalGrillePattern
            End If
        End If
        If Not bCondition Then
            bCondition = (winProps.iPType = ProductTypes.D) AndAlso (winProps.DV9_FrameWidthValue > 126.126!) AndAlso (IsVisible(winProps.D9_FrameWidthFree))   'ENG-47826
            bCondition = bCondition AndAlso (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") AndAlso (IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView))
            bCondition = bCondition AndAlso (winProps.iGPI = 1)
            If bCondition Then
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                bCondition = winProps.CF_IsTypicalGrillePattern
            End If
        End If
        ' Applies the single 630 charge when any tier passed.
        If bCondition Then
            fTotal = 0
            fTotal = fTotal + 630
            fCustomCondition = fTotal
            winPMC.SetPriceModValue("Grille Price", fTotal)
            AddPricingHistory("Grille Price", fTotal, iUnit, -1, SubUnitTypes.sbNone, -1, "=", 79412, fCustomCondition, False)   '-22452568
        End If
    End Sub

    ''' <summary>
    ''' The iGPI 1 counterpart for series 5, 4, 21 and 22, using the 123.69 and 125.126 thresholds
    ''' and charging 630 after the 394 rule. Example: a visible width of 124 passes tier one for an
    ''' ordinary answer but fails for either center-panel answer, since 124 is not above 125.126.
    ''' </summary>
    <JitInPKCachingAttribute()>  _
    Private Sub GeneratePriceMods_PB9_R80103(ByVal wsProps As WindowSetInfo_PB9, ByVal winProps As WindowInfo_PB9, ByVal gaProps As GrilleAppInfo_PB9, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim fCustomCondition As Single
        Dim fTotal As Single
        Dim bCondition As Boolean
        bCondition = (winProps.iPType = ProductTypes.D) AndAlso (winProps.DV9_FrameWidthValue > 123.69!) AndAlso (IsVisible(winProps.D9_FrameWidthFree))   'ENG-47826
        bCondition = bCondition AndAlso (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Left") AndAlso (IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView))
        bCondition = bCondition AndAlso (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer <> "Center Panel Operating Right") AndAlso (IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView))
        bCondition = bCondition AndAlso (winProps.iGPI = 1)
        If bCondition Then
            If winProps.CFNotSet_IsTypicalGrillePattern Then
                winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                winProps.CFNotSet_IsTypicalGrillePattern = False
            End If
            bCondition = winProps.CF_IsTypicalGrillePattern
        End If
        If Not bCondition Then
            ' Center-panel units for these series must exceed 125.126, the same limit as in their
            ' iGPI 5 helper.
            bCondition = (winProps.iPType = ProductTypes.D) AndAlso (winProps.DV9_FrameWidthValue > 125.126!) AndAlso (IsVisible(winProps.D9_FrameWidthFree))   'ENG-47826
            bCondition = bCondition AndAlso (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Left") AndAlso (IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView))
            bCondition = bCondition AndAlso (winProps.iGPI = 1)
            If bCondition Then
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                bCondition = winProps.CF_IsTypicalGrillePattern
            End If
        End If
        If Not bCondition Then
            bCondition = (winProps.iPType = ProductTypes.D) AndAlso (winProps.DV9_FrameWidthValue > 125.126!) AndAlso (IsVisible(winProps.D9_FrameWidthFree))   'ENG-47826
            bCondition = bCondition AndAlso (winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer = "Center Panel Operating Right") AndAlso (IsVisible(winProps.Q6_UnitType_OperatingPanelExteriorView))
            bCondition = bCondition AndAlso (winProps.iGPI = 1)
            If bCondition Then
                If winProps.CFNotSet_IsTypicalGrillePattern Then
                    winProps.CF_IsTypicalGrillePattern = CustomCondition("IsTypicalGrillePattern", New CustomPricingConditionParam(winPMC, m_iPriceBookID))
                    winProps.CFNotSet_IsTypicalGrillePattern = False
                End If
                bCondition = winProps.CF_IsTypicalGrillePattern
            End If
        End If
        ' Applies the single 630 charge and logs it with this routine's own history number.
        If bCondition Then
            fTotal = 0
            fTotal = fTotal + 630
            fCustomCondition = fTotal
            winPMC.SetPriceModValue("Grille Price", fTotal)
            AddPricingHistory("Grille Price", fTotal, iUnit, -1, SubUnitTypes.sbNone, -1, "=", 79413, fCustomCondition, False)   '-22452567
        End If
    End Sub

End Class
