Option Strict Off
Option Explicit On

Imports WeltaRia.VSAPKLibrary
Imports WeltaRia.Data

Partial Public Class GeneratedScript_Pricing
    Inherits NonCS_Pricing
    'generated method for Pricing Rule R88765
	<JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R88765(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Applies the glass option surcharges for one unit. Each block tests its branches as an
        ' OR. A match in any branch falls out of the Ifs into the pricing steps, and only when
        ' every branch fails does the GoTo skip to the next label. The blocks are independent, so
        ' one unit can collect several mods. For example, series 23 with Grey glass and triple
        ' glazing gets both Grey Glass and Triple Thermo.
        Dim dPriceModValue As Single
        Dim dStartingValue As Single
        ' VB And does not short-circuit, so IsVisible is called even when the series or answer
        ' test has already failed.
        If winProps.iSeriesID = 21 And winProps.QV36_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon" And IsVisible(winProps.Q36_Glass_GlassType) Then
            'A UNION OP
        Else
            If winProps.iSeriesID = 22 And winProps.QV36_Glass_GlassTypeAnswer = "V-Groove, Low-E/Argon" And IsVisible(winProps.Q36_Glass_GlassType) Then
                'A UNION OP
            Else
                GoTo EvaluateNext1
            End If
        End If
        ' dPriceModValue first holds the glass width, taken unrounded and then rounded up to 0.01.
        ' The next line replaces it with the price looked up by that width.
        dPriceModValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Width, RoundingDirections.None, 0.01, RoundingDirections.Up, 0.01, "GlassWidthCalculated")
        ' The lookup is made in the current price book, so the same width can price differently
        ' between books.
        dPriceModValue = DataAccess.LookupPricingDim("2023 PVC Glass Option LowE", "0", dPriceModValue, 0, , m_iPriceBookID)
        ' Nothing adjusts the looked-up value, so history records the same figure as both starting
        ' and final value.
        dStartingValue = dPriceModValue
        winPMC.SetPriceModValue("V-Groove Glass", dPriceModValue)
        AddPricingHistory("V-Groove Glass", dPriceModValue, iUnit, -1, -1, -1, "=", 88785, dStartingValue) 'our paradigm items did not return a value with the code, the item number was supplied from the table for script look up.

EvaluateNext1:
        ' The plain and Low-E/Argon answers of one tint are priced from the same table and under
        ' the same mod name.
        If winProps.iSeriesID = 21 And (winProps.QV36_Glass_GlassTypeAnswer = "Bronze, Low-E/Argon") And IsVisible(winProps.Q36_Glass_GlassType) Then
            'A UNION OP
        Else
            If winProps.iSeriesID = 21 And winProps.QV36_Glass_GlassTypeAnswer = "Bronze" And IsVisible(winProps.Q36_Glass_GlassType) Then
                'A UNION OP
            Else
                If winProps.iSeriesID = 22 And winProps.QV36_Glass_GlassTypeAnswer = "Bronze" And IsVisible(winProps.Q36_Glass_GlassType) Then
                    'A UNION OP
                Else
                    If winProps.iSeriesID = 22 And winProps.QV36_Glass_GlassTypeAnswer = "Bronze, Low-E/Argon" And IsVisible(winProps.Q36_Glass_GlassType) Then
                        'A UNION OP
                    Else
                        GoTo EvaluateNext2
                    End If
                End If
            End If
        End If
        dPriceModValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Width, RoundingDirections.None, 0.01, RoundingDirections.Up, 0.01, "GlassWidthCalculated")
        ' For series 21 and 22, Bronze and Grey share the GreyBronze table. Series 23 and 24 use
        ' the WS table in the next blocks.
        dPriceModValue = DataAccess.LookupPricingDim("2023 PVC Glass Option GreyBronze", "0", dPriceModValue, 0, , m_iPriceBookID)
        dStartingValue = dPriceModValue
        winPMC.SetPriceModValue("Bronze Glass", dPriceModValue)
        AddPricingHistory("Bronze Glass", dPriceModValue, iUnit, -1, -1, -1, "=", 88776, dStartingValue) 'our paradigm items did not return a value with the code, the item number was supplied from the table for script look up.

EvaluateNext2:
        If winProps.iSeriesID = 23 And winProps.QV36_Glass_GlassTypeAnswer = "Bronze, Low-E/Argon" And IsVisible(winProps.Q36_Glass_GlassType) Then
            'A UNION OP
        Else
            If winProps.iSeriesID = 23 And winProps.QV36_Glass_GlassTypeAnswer = "Bronze" And IsVisible(winProps.Q36_Glass_GlassType) Then
                'A UNION OP
            Else
                If winProps.iSeriesID = 24 And winProps.QV36_Glass_GlassTypeAnswer = "Bronze" And IsVisible(winProps.Q36_Glass_GlassType) Then
                    'A UNION OP
                Else
                    If winProps.iSeriesID = 24 And winProps.QV36_Glass_GlassTypeAnswer = "Bronze, Low-E/Argon" And IsVisible(winProps.Q36_Glass_GlassType) Then
                        'A UNION OP
                    Else
                        GoTo EvaluateNext3
                    End If
                End If
            End If
        End If
        dPriceModValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Width, RoundingDirections.None, 0.01, RoundingDirections.Up, 0.01, "GlassWidthCalculated")
        dPriceModValue = DataAccess.LookupPricingDim("2023 PVC WS Glass Option GreyBronze", "0", dPriceModValue, 0, , m_iPriceBookID)
        dStartingValue = dPriceModValue
        ' This also sets "Bronze Glass". The series here (23, 24) and in the block above (21, 22)
        ' never overlap, so a unit gets at most one of the two.
        winPMC.SetPriceModValue("Bronze Glass", dPriceModValue)
        AddPricingHistory("Bronze Glass", dPriceModValue, iUnit, -1, -1, -1, "=", 89063, dStartingValue) 'our paradigm items did not return a value with the code, the item number was supplied from the table for script look up.

EvaluateNext3:
        If winProps.iSeriesID = 21 And winProps.QV36_Glass_GlassTypeAnswer = "Grey, Low-E/Argon" And IsVisible(winProps.Q36_Glass_GlassType) Then
            'A UNION OP
        Else
            If winProps.iSeriesID = 21 And winProps.QV36_Glass_GlassTypeAnswer = "Grey" And IsVisible(winProps.Q36_Glass_GlassType) Then
                'A UNION OP
            Else
                If winProps.iSeriesID = 22 And winProps.QV36_Glass_GlassTypeAnswer = "Grey" And IsVisible(winProps.Q36_Glass_GlassType) Then
                    'A UNION OP
                Else
                    If winProps.iSeriesID = 22 And winProps.QV36_Glass_GlassTypeAnswer = "Grey, Low-E/Argon" And IsVisible(winProps.Q36_Glass_GlassType) Then
                        'A UNION OP
                    Else
                        GoTo EvaluateNext4
                    End If
                End If
            End If
        End If
        dPriceModValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Width, RoundingDirections.None, 0.01, RoundingDirections.Up, 0.01, "GlassWidthCalculated")
        dPriceModValue = DataAccess.LookupPricingDim("2023 PVC Glass Option GreyBronze", "0", dPriceModValue, 0, , m_iPriceBookID)
        dStartingValue = dPriceModValue
        winPMC.SetPriceModValue("Grey Glass", dPriceModValue)
        AddPricingHistory("Grey Glass", dPriceModValue, iUnit, -1, -1, -1, "=", 88777, dStartingValue) 'our paradigm items did not return a value with the code, the item number was supplied from the table for script look up.

EvaluateNext4:
        If winProps.iSeriesID = 23 And winProps.QV36_Glass_GlassTypeAnswer = "Grey, Low-E/Argon" And IsVisible(winProps.Q36_Glass_GlassType) Then
            'A UNION OP
        Else
            If winProps.iSeriesID = 23 And winProps.QV36_Glass_GlassTypeAnswer = "Grey" And IsVisible(winProps.Q36_Glass_GlassType) Then
                'A UNION OP
            Else
                If winProps.iSeriesID = 24 And winProps.QV36_Glass_GlassTypeAnswer = "Grey" And IsVisible(winProps.Q36_Glass_GlassType) Then
                    'A UNION OP
                Else
                    If winProps.iSeriesID = 24 And winProps.QV36_Glass_GlassTypeAnswer = "Grey, Low-E/Argon" And IsVisible(winProps.Q36_Glass_GlassType) Then
                        'A UNION OP
                    Else
                        GoTo EvaluateNext5
                    End If
                End If
            End If
        End If
        dPriceModValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Width, RoundingDirections.None, 0.01, RoundingDirections.Up, 0.01, "GlassWidthCalculated")
        dPriceModValue = DataAccess.LookupPricingDim("2023 PVC WS Glass Option GreyBronze", "0", dPriceModValue, 0, , m_iPriceBookID)
        dStartingValue = dPriceModValue
        ' This also sets "Grey Glass". The series here (23, 24) never overlap those of the block
        ' above (21, 22).
        winPMC.SetPriceModValue("Grey Glass", dPriceModValue)
        AddPricingHistory("Grey Glass", dPriceModValue, iUnit, -1, -1, -1, "=", 89064, dStartingValue) 'our paradigm items did not return a value with the code, the item number was supplied from the table for script look up.

EvaluateNext5:
        If winProps.iSeriesID = 23 And winProps.QV4_Glass_GlazingMethodAnswer = "Triple - Sealed Unit" And IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            'A UNION OP
        Else
            If winProps.iSeriesID = 24 And winProps.QV4_Glass_GlazingMethodAnswer = "Triple - Sealed Unit" And IsVisible(winProps.Q4_Glass_GlazingMethod) Then
                'A UNION OP
            Else
                GoTo EvaluateNext6
            End If
        End If
        dPriceModValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Width, RoundingDirections.None, 0.01, RoundingDirections.Up, 0.01, "GlassWidthCalculated")
        ' Triple Thermo is priced only for series 23 and 24. Triple glazing on other series gets
        ' no mod from this block.
        dPriceModValue = DataAccess.LookupPricingDim("2023 PVC WS Glass Option Triple Thermo", "0", dPriceModValue, 0, , m_iPriceBookID)
        dStartingValue = dPriceModValue
        winPMC.SetPriceModValue("Triple Thermo", dPriceModValue)
        AddPricingHistory("Triple Thermo", dPriceModValue, iUnit, -1, -1, -1, "=", 88784, dStartingValue) 'our paradigm items did not return a value with the code, the item number was supplied from the table for script look up.

EvaluateNext6:
        If winProps.iSeriesID = 23 And winProps.QV4_Glass_GlazingMethodAnswer = "Laminated - Sealed Unit" And IsVisible(winProps.Q4_Glass_GlazingMethod) Then
            'A UNION OP
        Else
            If winProps.iSeriesID = 24 And winProps.QV4_Glass_GlazingMethodAnswer = "Laminated - Sealed Unit" And IsVisible(winProps.Q4_Glass_GlazingMethod) Then
                'A UNION OP
            Else
                GoTo EvaluateNext7
            End If
        End If
        dPriceModValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Width, RoundingDirections.None, 0.01, RoundingDirections.Up, 0.01, "GlassWidthCalculated")
        dPriceModValue = DataAccess.LookupPricingDim("2023 PVC WS Glass Option Laminated", "0", dPriceModValue, 0, , m_iPriceBookID)
        dStartingValue = dPriceModValue
        winPMC.SetPriceModValue("Laminated Glass", dPriceModValue)
        AddPricingHistory("Laminated Glass", dPriceModValue, iUnit, -1, -1, -1, "=", 90099, dStartingValue) 'our paradigm items did not return a value with the code, the item number was supplied from the table for script look up.

EvaluateNext7:
        ' This first branch does not check the series, so any series with double glazing and
        ' internal blinds is priced here. The door model branches apply only to series 23.
        If winProps.QV4_Glass_GlazingMethodAnswer = "Double - Sealed Unit" And IsVisible(winProps.Q4_Glass_GlazingMethod) And winProps.QV36_Glass_GlassTypeAnswer = "Internal Blinds (Raise/Lower, TIlt)" And IsVisible(winProps.Q36_Glass_GlassType) Then
            'A UNION OP
        Else
            ' Answers are compared as literal text and must match the stored answer exactly as
            ' written here.
            If winProps.iSeriesID = 23 And winProps.QV38_Garden_DoorModelAnswer = "Eclispe" And IsVisible(winProps.Q38_Garden_DoorModel) Then
                'A UNION OP
            Else
                If winProps.iSeriesID = 23 And winProps.QV38_Garden_DoorModelAnswer = "Pro" And IsVisible(winProps.Q38_Garden_DoorModel) Then
                    'A UNION OP
                Else
                    If winProps.iSeriesID = 23 And winProps.QV38_Garden_DoorModelAnswer = "Extra" And IsVisible(winProps.Q38_Garden_DoorModel) Then
                        'A UNION OP
                    Else
                        GoTo EvaluateNext8
                    End If
                End If
            End If
        End If
        dPriceModValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Width, RoundingDirections.None, 0.01, RoundingDirections.Up, 0.01, "GlassWidthCalculated")
        dPriceModValue = DataAccess.LookupPricingDim("2023 PVC WS Glass Option Internal Blinds", "0", dPriceModValue, 0, , m_iPriceBookID)
        dStartingValue = dPriceModValue
        winPMC.SetPriceModValue("Internal Blinds", dPriceModValue)
        AddPricingHistory("Internal Blinds", dPriceModValue, iUnit, -1, -1, -1, "=", 88801, dStartingValue) 'our paradigm items did not return a value with the code, the item number was supplied from the table for script look up.

EvaluateNext8:
        ' Every unit reaches this point, whether or not a glass block above matched. These
        ' conditions are tested one after another, not as alternatives. Only the R90431 test
        ' checks that the questions are visible. The other three test the answers alone.
        If winProps.QV4_Glass_GlazingMethodAnswer = "Double - Sealed Unit" And winProps.QV36_Glass_GlassTypeAnswer = "LowE-PLUS" Then
            GeneratePriceMods_PB7_R89038(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV4_Glass_GlazingMethodAnswer = "Triple - Sealed Unit" And IsVisible(winProps.Q4_Glass_GlazingMethod) And winProps.QV36_Glass_GlassTypeAnswer = "Prime LowE" And IsVisible(winProps.Q36_Glass_GlassType) Then
            GeneratePriceMods_PB7_R90431(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV4_Glass_GlazingMethodAnswer = "Double - Sealed Unit" And winProps.QV36_Glass_GlassTypeAnswer = "Prime LowE" Then
            GeneratePriceMods_PB7_R90423(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.QV4_Glass_GlazingMethodAnswer = "Triple - Sealed Unit" And winProps.QV36_Glass_GlassTypeAnswer = "LowE-PLUS" Then
            GeneratePriceMods_PB7_R89045(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        ' iPType holds one value, so at most one of these three door and shutter rules runs. These
        ' calls run whatever glass answers were given.
        If winProps.iPType = ProductTypes.Entry_Door Then
            GeneratePriceMods_PB7_R88769(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.iPType = ProductTypes.Patio_Doors Then
            GeneratePriceMods_PB7_R88770(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
        If winProps.iPType = ProductTypes.Shutters Then
            GeneratePriceMods_PB7_R88771(wsProps, winProps, gaProps, winPMC, iUnit)
        End If
    End Sub
    'generated method for Pricing Rule R89038
	<JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R89038(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' Series 21 or 22 gets the LowE-Plus price from R89055, and series 23 or 24 from R89054.
        ' Any other series gets no mod. After R89055 runs, control still falls into EvaluateNext1,
        ' but its tests fail for 21 and 22, so only one rule runs per unit.
        If winProps.iSeriesID = 21 Then
            ' Jumps past the series 22 test straight to the call, since both series share it.
            GoTo EvaluateNext2
        End If
        If winProps.iSeriesID = 22 Then
            'A UNION OP
        Else
            GoTo EvaluateNext1
        End If

EvaluateNext2:
        'CALL ANOTHER RULE
        GeneratePriceMods_PB7_R89055(wsProps, winProps, gaProps, winPMC, iUnit)

EvaluateNext1:
        ' Series 24 jumps to the call in the same way that series 21 does above.
        If winProps.iSeriesID = 24 Then
            GoTo EvaluateNext4
        End If
        If winProps.iSeriesID = 23 Then
            'A UNION OP
        Else
            GoTo EvaluateNext3
        End If

EvaluateNext4:
        'CALL ANOTHER RULE
        GeneratePriceMods_PB7_R89054(wsProps, winProps, gaProps, winPMC, iUnit)

EvaluateNext3:
    End Sub
    'generated method for Pricing Rule R89055
	<JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R89055(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dPriceModValue As Single
        Dim dStartingValue As Single
        ' This is always true. The caller has already picked the series, so the mod is applied
        ' unconditionally.
        If True Then
            dPriceModValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Width, RoundingDirections.None, 0.01, RoundingDirections.Up, 0.01, "GlassWidthCalculated")
            ' This table serves series 21 and 22. R89054 uses a WS table for series 23 and 24
            ' under the same mod name.
            dPriceModValue = DataAccess.LookupPricingDim("2023 PVC Glass Option Stock LowE PLUS 610", "0", dPriceModValue, 0, , m_iPriceBookID)
            dStartingValue = dPriceModValue
            winPMC.SetPriceModValue("LowE-Plus Glass", dPriceModValue)
            AddPricingHistory("LowE-Plus Glass", dPriceModValue, iUnit, -1, -1, -1, "=", 89037, dStartingValue) 'our paradigm items did not return a value with the code, the item number was supplied from the table for script look up.
        End If
    End Sub
    'generated method for Pricing Rule R89054
	<JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R89054(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dPriceModValue As Single
        Dim dStartingValue As Single
        ' This is always true. The caller has already limited entry to series 23 and 24.
        If True Then
            dPriceModValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Width, RoundingDirections.None, 0.01, RoundingDirections.Up, 0.01, "GlassWidthCalculated")
            dPriceModValue = DataAccess.LookupPricingDim("2023 PVC WS Glass Option Stock LowEPlus 610", "0", dPriceModValue, 0, , m_iPriceBookID)
            dStartingValue = dPriceModValue
            winPMC.SetPriceModValue("LowE-Plus Glass", dPriceModValue)
            AddPricingHistory("LowE-Plus Glass", dPriceModValue, iUnit, -1, -1, -1, "=", 89053, dStartingValue) 'our paradigm items did not return a value with the code, the item number was supplied from the table for script look up.
        End If
    End Sub
    'generated method for Pricing Rule R90431
	<JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R90431(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' This rule is entered only for triple glazing with Prime LowE. Series 23 or 24 get the
        ' mod via R90435. Series 21 and 22 get no Prime LowE mod from this rule.
        If winProps.iSeriesID = 23 Then
            GoTo EvaluateNext2
        End If
        If winProps.iSeriesID = 24 Then
            'A UNION OP
        Else
            GoTo EvaluateNext1
        End If

EvaluateNext2:
        'CALL ANOTHER RULE
        GeneratePriceMods_PB7_R90435(wsProps, winProps, gaProps, winPMC, iUnit)

EvaluateNext1:
    End Sub
    'generated method for Pricing Rule R90435
	<JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R90435(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dPriceModValue As Single
        Dim dStartingValue As Single
        ' This is always true. The caller has already limited entry to series 23 and 24.
        If True Then
            dPriceModValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Width, RoundingDirections.None, 0.01, RoundingDirections.Up, 0.01, "GlassWidthCalculated")
            dPriceModValue = DataAccess.LookupPricingDim("2023 PVC WS Glass Option TT PrimeLowE", "0", dPriceModValue, 0, , m_iPriceBookID)
            dStartingValue = dPriceModValue
            winPMC.SetPriceModValue("Prime LowE Glass", dPriceModValue)
            AddPricingHistory("Prime LowE Glass", dPriceModValue, iUnit, -1, -1, -1, "=", 90436, dStartingValue) 'our paradigm items did not return a value with the code, the item number was supplied from the table for script look up.
        End If
    End Sub
    'generated method for Pricing Rule R90423
	<JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R90423(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        ' This has the same shape as R89038. Series 21 or 22 go to R90425, series 23 or 24 go to
        ' R90428, and other series get nothing. Falling through after R90425 is harmless because
        ' the series 23 and 24 tests then fail.
        If winProps.iSeriesID = 21 Then
            GoTo EvaluateNext2
        End If
        If winProps.iSeriesID = 22 Then
            'A UNION OP
        Else
            GoTo EvaluateNext1
        End If

EvaluateNext2:
        'CALL ANOTHER RULE
        GeneratePriceMods_PB7_R90425(wsProps, winProps, gaProps, winPMC, iUnit)

EvaluateNext1:
        If winProps.iSeriesID = 24 Then
            GoTo EvaluateNext4
        End If
        If winProps.iSeriesID = 23 Then
            'A UNION OP
        Else
            GoTo EvaluateNext3
        End If

EvaluateNext4:
        'CALL ANOTHER RULE
        GeneratePriceMods_PB7_R90428(wsProps, winProps, gaProps, winPMC, iUnit)

EvaluateNext3:
    End Sub
    'generated method for Pricing Rule R90425
	<JitInPKCachingAttribute()> Private Sub GeneratePriceMods_PB7_R90425(ByVal wsProps As WindowSetInfo_PB7, ByVal winProps As WindowInfo_PB7, ByVal gaProps As GrilleAppInfo_PB7, ByVal winPMC As PriceModContainer, ByVal iUnit As Integer)
        Dim dPriceModValue As Single
        Dim dStartingValue As Single
        ' This is always true. The caller has already limited entry to series 21 and 22.
        If True Then
            dPriceModValue = CalculateOtherPricingVariable(winPMC.ContainingUnit, Nothing, DimensionSets.Width, RoundingDirections.None, 0.01, RoundingDirections.Up, 0.01, "GlassWidthCalculated")
            ' Both R90425 and R90435 set "Prime LowE Glass". R90425 is reached only for double
            ' glazing and R90435 only for triple, so both can never apply to one unit.
            dPriceModValue = DataAccess.LookupPricingDim("2023 PVC Glass Option Prime LowE", "0", dPriceModValue, 0, , m_iPriceBookID)
            dStartingValue = dPriceModValue
            winPMC.SetPriceModValue("Prime LowE Glass", dPriceModValue)
            AddPricingHistory("Prime LowE Glass", dPriceModValue, iUnit, -1, -1, -1, "=", 90426, dStartingValue) 'our paradigm items did not return a value with the code, the item number was supplied from the table for script look up.
        End If
    End Sub
End Class
