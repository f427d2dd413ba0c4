Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    Private Function GetWindowPartIDValue_Case415(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim oSourceWindow As WeltaRia.AWindow = Nothing
        Dim oParentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        'determine whether this component is in a window, a grilleapp or a wrapping.
        oSourceWindow = SourceWindow
        oParentWrapping = Nothing
        oGrilleApp = Nothing
        ' SourceWindow is dereferenced here before any rule runs, so callers must pass a window,
        ' not Nothing.
        oParentWrapping = oSourceWindow.ParentWrapping
        oGrilleApp = oSourceWindow.Grilleapp

        Dim oRule As New BOMRule()
        oRule.Window = oSourceWindow 'If Nothing, the window properties are not considered.
        oRule.Wrapping = oParentWrapping
        oRule.GrilleApp = oGrilleApp

        Dim sTmpValue As String = String.Empty
        Dim bOK As Boolean = True
        If bOK Then
            sTmpValue = "HOTMELT-2" '"NPRODCODE"
            rc = sTmpValue 'Do not concatenate!
            ' This case has no conditions. It always returns "HOTMELT-2" and logs rule 84334
            ' whatever the window's properties.
            AddHistoryLogEntryStandardValueRule(84334, rc, AssemblyID, , PartID, , 1, 5, "HOTMELT-2")
        End If
        Return rc
    End Function

    Private Function GetWindowPartIDValue_Case416(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim oSourceWindow As WeltaRia.AWindow = Nothing
        Dim oParentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        'determine whether this component is in a window, a grilleapp or a wrapping.
        oSourceWindow = SourceWindow
        oParentWrapping = Nothing
        oGrilleApp = Nothing
        oParentWrapping = oSourceWindow.ParentWrapping
        oGrilleApp = oSourceWindow.Grilleapp

        Dim oRule As New BOMRule()
        oRule.Window = oSourceWindow 'If Nothing, the window properties are not considered.
        oRule.Wrapping = oParentWrapping
        oRule.GrilleApp = oGrilleApp

        Dim sTmpValue As String = String.Empty
        Dim bOK As Boolean = True
        ' winProps is built fresh for each call, so its cached custom conditions never carry over
        ' between windows.
        Dim winProps As New WindowInfo_WNPC416(oSourceWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        'Checked:
        If bOK Then
            ' "PTO_THERMO" is the default for every window. It stands unless the series 1 or 18
            ' rule below overwrites it with "PTO_GLASS".
            sTmpValue = "PTO_THERMO"
            rc = sTmpValue 'Do not concatenate!
            AddHistoryLogEntryStandardValueRule(67416, rc, AssemblyID, , PartID, , 1, 5, "PTO_THERMO")
        End If
        '************** Begin Rule Record: PART_ID = 414 *****************
        '1 - PVC Thermo Wests
        bOK = (winProps.iSeriesID = 1)
        If Not bOK Then bOK = (winProps.iSeriesID = 18)
        ' The sub-rule receives the default in rc and returns it unchanged when no glazing branch
        ' matches.
        If bOK Then rc = GetWindowPartIDValue_Case416_R68069(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        Return rc
    End Function
    Private Function GetWindowPartIDValue_Case416_R68069(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC416, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sTmpCalcValue As String = String.Empty
        '***************************************************************
        '*********** Begin Rule Record: PART_ID = 414 ********************
        oRule.SetMainProperties(68068, , , 416, , ) 'INSERT PART NUMBER.='PTO_GLASS')
        '1 - Exterior Set Only, Single
        Dim bOK As Boolean = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", 1, winProps.QV2_Glass_GlazingMethodAnswer, 0, "Glass", "Glazing Method")) = "Exterior Set Only, Single")
        ' Glazing methods 1, 2 and 4 also require CF_DoesAssemblyNameContainInteriorRow. Method 3
        ' qualifies on the glazing answer alone.
        If bOK Then 'THEN
            ' The CFNotSet flag makes CustomCondition run at most once, however many glazing
            ' branches reach this check.
            If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
            End If
            bOK = winProps.CF_DoesAssemblyNameContainInteriorRow
        End If
        '2 - Thermo Exterior Single Interior
        If Not bOK Then
            bOK = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", 1, winProps.QV2_Glass_GlazingMethodAnswer, 0, "Glass", "Glazing Method")) = "Thermo Exterior Single Interior")
            If bOK Then 'THEN
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bOK = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        '3 - Single Exterior & Interior
        If Not bOK Then
            ' This branch deliberately skips the interior-row check, so "Single Exterior &
            ' Interior" gives PTO_GLASS for any assembly.
            bOK = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", 1, winProps.QV2_Glass_GlazingMethodAnswer, 0, "Glass", "Glazing Method")) = "Single Exterior & Interior")
        End If
        '4 - Interior Set Only, Single
        If Not bOK Then
            bOK = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Glass_GlazingMethodAnswer", 1, winProps.QV2_Glass_GlazingMethodAnswer, 0, "Glass", "Glazing Method")) = "Interior Set Only, Single")
            If bOK Then 'THEN
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bOK = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        ' bOK is true only if one branch matched. When it is false, rc keeps the value passed in,
        ' which is "PTO_THERMO" from the caller.
        If bOK Then 'THEN
            sTmpCalcValue = "PTO_GLASS" 'INSERT PART NUMBER.='PTO_GLASS'
            '==> Calc into standard value
            rc = sTmpCalcValue 'DO NOT APPEND!
            AddHistoryLogEntryStandardValueRule(68068, rc, AssemblyID, , PartID, , 1, 5, "PTO_GLASS")
        End If
        '********** End Rule Record: PART_ID = 414 *****************
        Return rc
    End Function

    Private Function GetWindowPartIDValue_Case417(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim oSourceWindow As WeltaRia.AWindow = Nothing
        Dim oParentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        'determine whether this component is in a window, a grilleapp or a wrapping.
        oSourceWindow = SourceWindow
        oParentWrapping = Nothing
        oGrilleApp = Nothing
        oParentWrapping = oSourceWindow.ParentWrapping
        oGrilleApp = oSourceWindow.Grilleapp

        Dim oRule As New BOMRule()
        oRule.Window = oSourceWindow 'If Nothing, the window properties are not considered.
        oRule.Wrapping = oParentWrapping
        oRule.GrilleApp = oGrilleApp

        Dim gaProps As New GrilleAppInfo_WNPC417(oGrilleApp)
        Dim winProps As New WindowInfo_WNPC417(oSourceWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' The grille rules run only when iGAI is non-zero. Otherwise the result is an empty string
        ' and nothing is logged.
        Dim bOK As Boolean = (gaProps.iGAI <> 0)
        If bOK Then rc = GetWindowPartIDValue_Case417_R67460(AssemblyID, PartID, rc, oRule, gaProps, winProps, oAttributes)
        Return rc
    End Function
    Private Function GetWindowPartIDValue_Case417_R67460(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPC417, ByVal winProps As WindowInfo_WNPC417, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sTmpCalcValue As String = String.Empty
        Dim bOK As Boolean

        '************** Begin Rule Record: PART_ID = 415 *****************
        If winProps.CFNotSet_AcI776CMTO Then
            winProps.CF_AcI776CMTO = CustomCondition("AcI776CMTO", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI776CMTO = False
        End If
        ' This condition is negated, so the custom value applies when CF_AcI776CMTO is false.
        bOK = Not winProps.CF_AcI776CMTO 'NOT IsRoutineParentCompInMovableWrapping([ACTIVE_AC],777)
        If bOK Then 'THEN
            ' The whole CustomBOMValue result becomes rc. It is logged as a custom function rule,
            ' not a standard value.
            sTmpCalcValue = CustomBOMValue("GETCURRENTAINST777", New CustomBOMValueParam(oAttributes)) '584 IS in CMTO
            '==> Calc into rule result
            rc = sTmpCalcValue 'DO NOT APPEND!
            AddHistoryLogEntryCustomFunctionRule(67459, rc, AssemblyID, , PartID, , 1, 5, "GETCURRENTAINST777")
        End If
        '********** End Rule Record: PART_ID = 415 *****************

        '************** Begin Rule Record: PART_ID = 449 *****************
        If winProps.CFNotSet_AcI776Cpto Then
            winProps.CF_AcI776Cpto = CustomCondition("AcI776Cpto", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_AcI776Cpto = False
        End If
        ' When neither record fires, rc is returned as passed in, which is an empty string from
        ' the caller.
        bOK = winProps.CF_AcI776Cpto 'InCustomWrapping(779)
        If bOK Then 'THEN
            sTmpCalcValue = "PTO_GRILLS" 'INSERT PART NUMBER.='PTO_GRILLS'
            '==> Calc into rule result
            rc = sTmpCalcValue 'DO NOT APPEND!
            AddHistoryLogEntryStandardValueRule(68108, rc, AssemblyID, , PartID, , 1, 5, "PTO_GRILLS")
        End If
        '********** End Rule Record: PART_ID = 449 *****************
        Return rc
    End Function

    Private Function GetWindowPartIDValue_Case400(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim oSourceWindow As WeltaRia.AWindow = Nothing
        Dim oParentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        'determine whether this component is in a window, a grilleapp or a wrapping.
        oSourceWindow = SourceWindow
        oParentWrapping = Nothing
        oGrilleApp = Nothing
        oParentWrapping = oSourceWindow.ParentWrapping
        oGrilleApp = oSourceWindow.Grilleapp

        Dim oRule As New BOMRule()
        oRule.Window = oSourceWindow 'If Nothing, the window properties are not considered.
        oRule.Wrapping = oParentWrapping
        oRule.GrilleApp = oGrilleApp

        Dim bOK As Boolean
        Dim winProps As New WindowInfo_WNPC400(oSourceWindow)
        '2 - Aluminum Slider Wests
        bOK = (winProps.iSeriesID = 2)
        If Not bOK Then bOK = (winProps.iSeriesID = 19)
        If Not bOK Then bOK = (winProps.iSeriesID = 5)
        If Not bOK Then bOK = (winProps.iSeriesID = 6)
        If Not bOK Then bOK = (winProps.iSeriesID = 4)
        If Not bOK Then bOK = (winProps.iSeriesID = 21)
        If Not bOK Then bOK = (winProps.iSeriesID = 22)
        If Not bOK Then bOK = (winProps.iSeriesID = 23)
        If Not bOK Then bOK = (winProps.iSeriesID = 24)
        ' The three series groups do not overlap, so each series reaches at most one sub-rule. A
        ' series outside all three leaves rc as an empty string.
        If bOK Then rc = GetWindowPartIDValue_Case400_R66620(AssemblyID, PartID, rc, oRule, winProps)
        '1 - PVC Series 50
        bOK = (winProps.iSeriesID = 1)
        ' Series 1 always yields "T---WFBSB" with no colour test, unlike series 18, which derives
        ' the W or G letter from the base colour answer.
        If bOK Then rc = GetWindowPartIDValue_Case400_R67671(AssemblyID, PartID, rc, oRule, winProps)
        '18 - PVC Slider Rian
        bOK = (winProps.iSeriesID = 18)
        If bOK Then rc = GetWindowPartIDValue_Case400_R68248(AssemblyID, PartID, rc, oRule, winProps)

        Return rc
    End Function
    Private Function GetWindowPartIDValue_Case400_R66620(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC400) As String
        Dim sTmpCalcValue As String = String.Empty
        '***************************************************************
        '************ Begin Rule Record: PART_ID = 405 *****************
        Dim bOK As Boolean = True
        If bOK Then 'THEN
            sTmpCalcValue = "R---WFBIS" 'INSERT PART NUMBER.='R-'
            '==> Calc into rule result
            rc = sTmpCalcValue 'DO NOT APPEND!
            AddHistoryLogEntryStandardValueRule(66619, rc, AssemblyID, , PartID, , 1, 5, "R---WFBIS")
        End If
        '********** End Rule Record: PART_ID = 405 *****************

        Return rc
    End Function
    Private Function GetWindowPartIDValue_Case400_R67671(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC400) As String
        Dim sTmpCalcValue As String = String.Empty
        '***************************************************************
        '************ Begin Rule Record: PART_ID = 405 *****************
        Dim bOK As Boolean
        '1 - PVC Series 50
        bOK = (winProps.iSeriesID = 1)
        ' This repeats the caller's series test, so a call for any other series returns rc
        ' unchanged.
        If bOK Then 'THEN
            sTmpCalcValue = "T---WFBSB" 'INSERT PART NUMBER.='T-'
            '==> Calc into rule result
            rc = sTmpCalcValue 'DO NOT APPEND!
            AddHistoryLogEntryStandardValueRule(67670, rc, AssemblyID, , PartID, , 1, 5, "T---WFBSB")
        End If
        '********** End Rule Record: PART_ID = 405 *****************
        Return rc
    End Function
    Private Function GetWindowPartIDValue_Case400_R68248(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC400) As String
        Dim sTmpCalcValue As String = String.Empty
        Dim bOK As Boolean
        '************** Begin Rule Record: PART_ID = 405 *****************
        bOK = True
        If bOK Then 'THEN
            ' rc is reset here, so any value from an earlier rule is discarded. Series 18 then
            ' builds "T---WFBSB" for the White (K-1285) interior colour, or "T---GFBSB" for any
            ' other answer.
            sTmpCalcValue = "T---" 'INSERT PART NUMBER.='T-'
            '==> Calc into rule result
            rc = sTmpCalcValue 'DO NOT APPEND!
            AddHistoryLogEntryStandardValueRule(83664, rc, AssemblyID, , PartID, , 1, 5, "T---")
        End If
        '********** End Rule Record: PART_ID = 405 *****************
        '************** Begin Rule Record: PART_ID = 406 *****************
        oRule.SetMainProperties(68247, , , 400, , ) 'IF Base Color.='White (K-1285)' THEN INSERT PART NUMBER.='W' ELSE INSERT Nothing
        '1 - White (K-1285)
        bOK = (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_InteriorAluminumBaseColorAnswer", 1, winProps.QV2_BaseColor_InteriorAluminumBaseColorAnswer, 0, "Base Color", "Interior Aluminum Base Color")) = "White (K-1285)")
        If bOK Then 'THEN
            sTmpCalcValue = "W" 'INSERT PART NUMBER.='W'
            '==> Add rule result to existing PartNumber value
            rc += sTmpCalcValue 'ADD TO EXISTING
            ' Append entries use mode 6 and log the string built so far, for example "T---W" at
            ' this point.
            AddHistoryLogEntryStandardValueRule(68247, rc, AssemblyID, , PartID, , 6, 5, "W")
        End If
        '********** End Rule Record: PART_ID = 406 *****************
        '************** Begin Rule Record: PART_ID = 407 *****************
        oRule.SetMainProperties(83665, , , 400, , ) 'IF Base Color.<>'White (K-1285)' THEN INSERT PART NUMBER.='G' ELSE INSERT Nothing
        '2 - White (K-1285)
        bOK = (CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_InteriorAluminumBaseColorAnswer", 1, winProps.QV2_BaseColor_InteriorAluminumBaseColorAnswer, 0, "Base Color", "Interior Aluminum Base Color")) <> "White (K-1285)")
        ' This test is the exact negation of the one at the previous record, so exactly one of "W"
        ' or "G" is appended. Changing either comparison alone could add both letters or neither.
        If bOK Then 'THEN
            sTmpCalcValue = "G" 'INSERT PART NUMBER.='G'
            '==> Add rule result to existing PartNumber value
            rc += sTmpCalcValue 'ADD TO EXISTING
            AddHistoryLogEntryStandardValueRule(83665, rc, AssemblyID, , PartID, , 6, 5, "G")
        End If
        '********** End Rule Record: PART_ID = 407 *****************

        '************** Begin Rule Record: PART_ID = 409 *****************
        bOK = True
        ' This suffix is appended with no condition, so it always ends the series 18 part number
        ' after the colour letter.
        If bOK Then 'THEN
            sTmpCalcValue = "FBSB" 'INSERT PART NUMBER.='FBSB'
            '==> Add rule result to existing PartNumber value
            rc += sTmpCalcValue 'ADD TO EXISTING
            AddHistoryLogEntryStandardValueRule(83666, rc, AssemblyID, , PartID, , 6, 5, "FBSB")
        End If
        '********** End Rule Record: PART_ID = 409 *****************
        Return rc
    End Function


    Private Function GetWindowPartIDValue_Case401(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim oSourceWindow As WeltaRia.AWindow = Nothing
        Dim oParentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        'determine whether this component is in a window, a grilleapp or a wrapping.
        oSourceWindow = SourceWindow
        oParentWrapping = Nothing
        oGrilleApp = Nothing
        oParentWrapping = oSourceWindow.ParentWrapping
        oGrilleApp = oSourceWindow.Grilleapp

        Dim oRule As New BOMRule()
        oRule.Window = oSourceWindow 'If Nothing, the window properties are not considered.
        oRule.Wrapping = oParentWrapping
        oRule.GrilleApp = oGrilleApp

        Dim bOK As Boolean
        Dim winProps As New WindowInfo_WNPC401(oSourceWindow)
        '2 - Aluminum Slider Wests
        bOK = (winProps.iSeriesID = 2)
        If Not bOK Then bOK = (winProps.iSeriesID = 19)
        If Not bOK Then bOK = (winProps.iSeriesID = 5)
        If Not bOK Then bOK = (winProps.iSeriesID = 6)
        If Not bOK Then bOK = (winProps.iSeriesID = 4)

        ' Only these five series get a value. Every other series returns an empty string.
        If bOK Then rc = GetWindowPartIDValue_Case401_R66623(AssemblyID, PartID, rc, oRule, winProps)

        Return rc
    End Function
    Private Function GetWindowPartIDValue_Case401_R66623(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC401) As String
        Dim sTmpCalcValue As String = String.Empty
        '***************************************************************
        '************ Begin Rule Record: PART_ID = 410 *****************
        Dim bOK As Boolean = True
        If bOK Then 'THEN
            sTmpCalcValue = "S1/8SETBLK" 'INSERT PART NUMBER.='S1/8SETBLK'
            '==> Calc into rule result
            rc = sTmpCalcValue 'DO NOT APPEND!
            ' This case always returns "S1/8SETBLK" whenever the caller's series test passes.
            AddHistoryLogEntryStandardValueRule(66622, rc, AssemblyID, , PartID, , 1, 5, "S1/8SETBLK")
        End If
        '********** End Rule Record: PART_ID = 410 *****************
        Return rc
    End Function

    Private Function GetWindowPartIDValue_Case402(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim oSourceWindow As WeltaRia.AWindow = Nothing
        Dim oParentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        'determine whether this component is in a window, a grilleapp or a wrapping.
        oSourceWindow = SourceWindow
        oParentWrapping = Nothing
        oGrilleApp = Nothing
        oParentWrapping = oSourceWindow.ParentWrapping
        oGrilleApp = oSourceWindow.Grilleapp

        Dim oRule As New BOMRule()
        oRule.Window = oSourceWindow 'If Nothing, the window properties are not considered.
        oRule.Wrapping = oParentWrapping
        oRule.GrilleApp = oGrilleApp

        Dim bOK As Boolean
        Dim winProps As New WindowInfo_WNPC402(oSourceWindow)
        '2 - Aluminum Slider Wests
        bOK = (winProps.iSeriesID = 2)
        If Not bOK Then bOK = (winProps.iSeriesID = 19)
        If Not bOK Then bOK = (winProps.iSeriesID = 5)
        If Not bOK Then bOK = (winProps.iSeriesID = 6)
        If Not bOK Then bOK = (winProps.iSeriesID = 4)
        If Not bOK Then bOK = (winProps.iSeriesID = 23)
        If Not bOK Then bOK = (winProps.iSeriesID = 24)
        If Not bOK Then bOK = (winProps.iSeriesID = 21)
        If Not bOK Then bOK = (winProps.iSeriesID = 22)
        ' As in Case400, the groups are disjoint. Series 1 gives TSCREWTPA, series 18 gives
        ' ASCREWTPA, the listed aluminum series give RSCREWRPA, and any other series gives an
        ' empty string.
        If bOK Then rc = GetWindowPartIDValue_Case402_R66885(AssemblyID, PartID, rc, oRule, winProps)
        '1 - PVC Series 50
        bOK = (winProps.iSeriesID = 1)
        If bOK Then rc = GetWindowPartIDValue_Case402_R69827(AssemblyID, PartID, rc, oRule, winProps)
        '18 - PVC Slider Rian
        bOK = (winProps.iSeriesID = 18)
        If bOK Then rc = GetWindowPartIDValue_Case402_R70076(AssemblyID, PartID, rc, oRule, winProps)

        Return rc
    End Function
    Private Function GetWindowPartIDValue_Case402_R66885(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC402) As String
        Dim sTmpCalcValue As String = String.Empty
        '***************************************************************
        '************ Begin Rule Record: PART_ID = 411 *****************
        Dim bOK As Boolean = True
        If bOK Then 'THEN
            sTmpCalcValue = "RSCREWRPA" 'INSERT PART NUMBER.='RSCREWRPA'
            '==> Calc into rule result
            rc = sTmpCalcValue 'DO NOT APPEND!
            AddHistoryLogEntryStandardValueRule(66884, rc, AssemblyID, , PartID, , 1, 5, "RSCREWRPA")
        End If
        '********** End Rule Record: PART_ID = 411 *****************
        Return rc
    End Function
    Private Function GetWindowPartIDValue_Case402_R69827(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC402) As String
        Dim sTmpCalcValue As String = String.Empty
        '***************************************************************
        '************ Begin Rule Record: PART_ID = 411 *****************
        Dim bOK As Boolean = True
        If bOK Then 'THEN
            sTmpCalcValue = "TSCREWTPA" 'INSERT PART NUMBER.='TSCREWTPA'
            '==> Calc into rule result
            rc = sTmpCalcValue 'DO NOT APPEND!
            AddHistoryLogEntryStandardValueRule(69826, rc, AssemblyID, , PartID, , 1, 5, "TSCREWTPA")
        End If
        '********** End Rule Record: PART_ID = 411 *****************
        Return rc
    End Function
    Private Function GetWindowPartIDValue_Case402_R70076(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC402) As String
        Dim sTmpCalcValue As String = String.Empty
        '***************************************************************
        '************ Begin Rule Record: PART_ID = 411 *****************
        Dim bOK As Boolean = True
        If bOK Then 'THEN
            sTmpCalcValue = "ASCREWTPA" 'INSERT PART NUMBER.='ASCREWTPA'
            '==> Calc into rule result
            rc = sTmpCalcValue 'DO NOT APPEND!
            AddHistoryLogEntryStandardValueRule(70075, rc, AssemblyID, , PartID, , 1, 5, "ASCREWTPA")
        End If
        '********** End Rule Record: PART_ID = 411 *****************
        Return rc
    End Function

    Private Function GetWindowPartIDValue_Case403(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As String = String.Empty
        Dim oSourceWindow As WeltaRia.AWindow = Nothing
        Dim oParentWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oGrilleApp As WeltaRia.AGrilleApp = Nothing

        'determine whether this component is in a window, a grilleapp or a wrapping.
        oSourceWindow = SourceWindow
        oParentWrapping = Nothing
        oGrilleApp = Nothing
        oParentWrapping = oSourceWindow.ParentWrapping
        oGrilleApp = oSourceWindow.Grilleapp

        Dim oRule As New BOMRule()
        oRule.Window = oSourceWindow 'If Nothing, the window properties are not considered.
        oRule.Wrapping = oParentWrapping
        oRule.GrilleApp = oGrilleApp

        Dim bOK As Boolean
        Dim winProps As New WindowInfo_WNPC403(oSourceWindow)
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        'Is routine parent component in movable wrapping(380)
        bOK = (winProps.iSeriesID = 4)
        ' Series 4 and 22 always take the RH__ rule. Series 5 and 21 take it only when
        ' CF_AcI1038CRen is true; otherwise they fall through to the next group.
        If Not bOK Then
            bOK = (winProps.iSeriesID = 5)
            If bOK Then
                ' CF_AcI1038CRen is read up to four times for one window, but this CFNotSet flag
                ' means CustomCondition runs at most once per winProps. The cache lives only as
                ' long as this call's winProps instance.
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bOK = winProps.CF_AcI1038CRen
            End If
        End If
        If Not bOK Then bOK = (winProps.iSeriesID = 22)
        If Not bOK Then
            bOK = (winProps.iSeriesID = 21)
            If bOK Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bOK = winProps.CF_AcI1038CRen
            End If
        End If
        If bOK Then rc = GetWindowPartIDValue_Case403_R67284(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        ' This group is the mirror of the one above. Series 5 and 21 take the SH__ rule only when
        ' CF_AcI1038CRen is false, so for those series at most one of R67284 and R67279 ever runs.
        bOK = (winProps.iSeriesID = 5)
        If bOK Then
            If winProps.CFNotSet_AcI1038CRen Then
                winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI1038CRen = False
            End If
            bOK = Not winProps.CF_AcI1038CRen
        End If
        If Not bOK Then
            bOK = (winProps.iSeriesID = 21)
            If bOK Then
                If winProps.CFNotSet_AcI1038CRen Then
                    winProps.CF_AcI1038CRen = CustomCondition("AcI1038CRen", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI1038CRen = False
                End If
                bOK = Not winProps.CF_AcI1038CRen
            End If
        End If
        If bOK Then rc = GetWindowPartIDValue_Case403_R67279(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        ' These series are outside both earlier groups, so R68850 is the only rule that runs for
        ' them. Any series not listed in this function returns an empty string.
        bOK = (winProps.iSeriesID = 19)
        If Not bOK Then bOK = (winProps.iSeriesID = 2)
        If Not bOK Then bOK = (winProps.iSeriesID = 6)
        If Not bOK Then bOK = (winProps.iSeriesID = 23)
        If Not bOK Then bOK = (winProps.iSeriesID = 24)
        If bOK Then rc = GetWindowPartIDValue_Case403_R68850(AssemblyID, PartID, rc, oRule, winProps, oAttributes)

        Return rc
    End Function
    Private Function GetWindowPartIDValue_Case403_R67284(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC403, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sTmpBaseColorValue As String
        Dim sTmpCalcValue As String = String.Empty
        sTmpBaseColorValue = ""
        '************** Begin Rule Record: PART_ID = 408 *****************
        Dim bOK As Boolean = True
        If bOK Then 'THEN
            ' This assignment replaces whatever rc held on entry, so the part number always starts
            ' with "RH__". It is logged with mode 1, the mode used with every overwrite in this
            ' file.
            sTmpCalcValue = "RH__" 'INSERT PART NUMBER.='RH--'
            '==> Add rule result 
            rc = sTmpCalcValue
            AddHistoryLogEntryStandardValueRule(67283, rc, AssemblyID, , PartID, , 1, 5, "RH__")
            '************** Begin Rule Record: PART_ID = 408 *****************
            oRule.SetMainProperties(67285, , , 403, , ) 'INSERT PART NUMBER.=LOOKUP Slider PVC Base Color Code FROM 386 WHERE 450=[CONTRACT]
            ' The lookup properties are set on oRule before CSRuleVariableValue reads the base
            ' colour, so the rule evaluation sees this table and column.
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            sTmpBaseColorValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", 1, winProps.QV2_BaseColor_BaseColorAnswer, 1, "Base Color", "Base Color"))
            'A little work around to qualify on 450 column first char only
            sTmpCalcValue = DataAccess.LookupAttribute(sTmpBaseColorValue, String.Empty, String.Empty, "450")
            ' The lookup result is appended between the prefix and the suffix. If the lookup
            ' yields X the final value is "RH__" & X & "VTSD". If it yields an empty string the
            ' value is "RH__VTSD".
            rc += sTmpCalcValue 'add 
            ' Append steps log with mode 6 and pass the cumulative rc, not just the appended
            ' piece. Keep the mode in step with whether rc is replaced or extended.
            AddHistoryLogEntryLookupTableRule(67285, rc, AssemblyID, , PartID, , 6, 5, "Slider PVC Base Color Code")
            '************** Begin Rule Record: PART_ID = 437 *****************
            sTmpCalcValue = "VTSD" 'INSERT PART NUMBER.='VTSD'
            '==> Add rule result to existing PartNumber value
            rc += sTmpCalcValue 'ADD TO EXISTING
            AddHistoryLogEntryStandardValueRule(67286, rc, AssemblyID, , PartID, , 6, 5, "VTSD")
        End If
        '********** End Rule Record: PART_ID = 437 *****************
        Return rc
    End Function
    Private Function GetWindowPartIDValue_Case403_R67279(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC403, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sTmpBaseColorValue As String
        Dim sTmpCalcValue As String = String.Empty
        sTmpBaseColorValue = ""
        '************** Begin Rule Record: PART_ID = 408 *****************
        Dim bOK As Boolean = True
        If bOK Then 'THEN
            ' Same shape as R67284 with a different prefix and suffix, giving "SH__" & X &
            ' "VTSS-2" for a lookup result X.
            sTmpCalcValue = "SH__" 'INSERT PART NUMBER.='SH'
            '==> Add rule result 
            rc = sTmpCalcValue
            AddHistoryLogEntryStandardValueRule(66889, rc, AssemblyID, , PartID, , 1, 5, "SH__")
            '************** Begin Rule Record: PART_ID = 408 *****************
            oRule.SetMainProperties(67280, , , 403, , ) 'INSERT PART NUMBER.=LOOKUP Slider PVC Base Color Code FROM 386 WHERE 450=[CONTRACT]
            ' The lookup properties must be set before the base colour is read, for the same
            ' reason as in R67284.
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            sTmpBaseColorValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", 1, winProps.QV2_BaseColor_BaseColorAnswer, 1, "Base Color", "Base Color"))
            'A little work around to qualify on 450 column first char only
            sTmpCalcValue = DataAccess.LookupAttribute(sTmpBaseColorValue, String.Empty, String.Empty, "450")
            '==> Add rule result to existing PartNumber value
            rc += sTmpCalcValue 'ADD TO EXISTING
            AddHistoryLogEntryLookupTableRule(67280, rc, AssemblyID, , PartID, , 6, 5, "Slider PVC Base Color Code")
            '************** Begin Rule Record: PART_ID = 439 *****************
            sTmpCalcValue = "VTSS-2" 'INSERT PART NUMBER.='VTSS-2'
            '==> Add rule result to existing PartNumber value
            rc += sTmpCalcValue 'ADD TO EXISTING
            AddHistoryLogEntryStandardValueRule(67282, rc, AssemblyID, , PartID, , 6, 5, "VTSS-2")
        End If
        '********** End Rule Record: PART_ID = 439 *****************
        Return rc
    End Function

End Class
