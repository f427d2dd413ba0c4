' Works out window instruction values by taking a base measurement and passing it through a chain
' of conditional adjustment steps. Each step parses the running string result as a Single, then
' adds, subtracts or divides by a fixed operand. It writes the result back and records a history
' entry under its rule number. The case-260 entry method reads the frame width and hands it to one
' series-specific helper. It then applies a product-type division, series offsets and an
' answer-driven helper in an order the numbers depend on. All helpers share one BOMRule and one
' window-info object and re-set the rule's main properties before each group of answer checks.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Starts from the GetDoorPanelWidth custom value and subtracts 0.375. It then adds 0.5 when
    ''' any of six custom conditions holds. The incoming rc is discarded because the first step
    ''' overwrites it. Example: a width of 36 gives 35.625, or 36.125 when a condition is met.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case260_R66778(ByVal AssemblyID As Integer, _
ByVal InstructionID As Integer, _
ByVal rc As String, _
ByVal oRule As BOMRule, _
ByVal winProps As WindowInfo_WNAIV260, _
ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Running values are Single. Every fixed operand in these methods is a multiple of 1/16
        ' and so is held exactly, which leaves rounding to the measurements themselves and to the
        ' division by 3.
        Dim TempValue As String = String.Empty
        Dim TempDecimal As Single = 0
        Dim tempDecimal2 As Single = 0
        Dim bAssignSfx As Boolean = False

        ' The condition is constant, so this block always runs.
        If (True) Then
            TempValue = CustomBOMValue("GetDoorPanelWidth", New CustomBOMValueParam(oAttributes))

'--- Setting Result Log for Call Custom Function
rc = TempValue ' ------ set to text string returned in ${TempValue}$
' Logs the raw custom-function value before any adjustment.
AddHistoryLogEntryCustomFunctionRule(9302, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Get, BomHistoryTargets.Value, "GetDoorPanelWidth")'--- End of Setting Result Log for Call Custom Function
            ' [Next] [Populate the rule class using data from each of the components and then run the rule.]
            ' [Native code based on the framework for this language]
            TempValue = "0.375"
            ' Arithmetic runs only when rc parses as a number. When rc does not parse and is
            ' empty, it is replaced by the formatted error text. A non-empty value that does not
            ' parse is kept unchanged here and by every later step, since each one repeats this
            ' same test.
            If (FormatAsSingle(rc, TempDecimal) = True) Then
                If (FormatAsSingle(TempValue, tempDecimal2) = True) Then
                    TempDecimal = TempDecimal - tempDecimal2
                    rc = SingleToString(TempDecimal)
                Else
                    ' Reached only when the fixed operand fails to parse; rc then takes the
                    ' operand text itself.
                    rc = TempValue
                End If
            Else
                If (rc.Length = 0) Then
                    ' m_sError receives the rule number and the verb for the failed operation as
                    ' its format arguments.
                    rc = String.Format(m_sError, "28234", "subtract from")
                End If
            End If

'--- Setting Result Log for Value Rule
AddHistoryLogEntryStandardValueRule(28234, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "0.375")'--- End of Setting Result Log for Value Rule
        End If


        ' Each custom condition is evaluated at most once per winProps object: its CFNotSet flag
        ' is cleared once the result is stored, so later uses of the same winProps reuse the
        ' cached value. The checks run in the order shown and stop at the first one that is true.
        If winProps.CFNotSet_A11I546C1l Then
            winProps.CF_A11I546C1l = CustomCondition("A11I546C1l", New CustomBOMValueConditionParam(oAttributes))
            winProps.CFNotSet_A11I546C1l = False
        End If
        bAssignSfx = winProps.CF_A11I546C1l
        If bAssignSfx = False Then
            If winProps.CFNotSet_A11I546C1r Then
                winProps.CF_A11I546C1r = CustomCondition("A11I546C1r", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I546C1r = False
            End If
            bAssignSfx = winProps.CF_A11I546C1r
        End If
        If bAssignSfx = False Then
            If winProps.CFNotSet_A11I546C2r Then
                winProps.CF_A11I546C2r = CustomCondition("A11I546C2r", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I546C2r = False
            End If
            bAssignSfx = winProps.CF_A11I546C2r
        End If
        If bAssignSfx = False Then
            If winProps.CFNotSet_A11I546C2l Then
                winProps.CF_A11I546C2l = CustomCondition("A11I546C2l", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I546C2l = False
            End If
            bAssignSfx = winProps.CF_A11I546C2l
        End If
        If bAssignSfx = False Then
            If winProps.CFNotSet_A11I546C3l Then
                winProps.CF_A11I546C3l = CustomCondition("A11I546C3l", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I546C3l = False
            End If
            bAssignSfx = winProps.CF_A11I546C3l
        End If
        If bAssignSfx = False Then
            If winProps.CFNotSet_A11I546C3r Then
                winProps.CF_A11I546C3r = CustomCondition("A11I546C3r", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I546C3r = False
            End If
            bAssignSfx = winProps.CF_A11I546C3r
        End If
        ' Adds 0.5 only if one of the conditions was true; with none true, rc keeps the reduced
        ' width and no history entry is written for this rule.
        If bAssignSfx Then
            TempValue = ".5"
            If (FormatAsSingle(rc, TempDecimal) = True) Then
                If (FormatAsSingle(TempValue, tempDecimal2) = True) Then
                    TempDecimal = TempDecimal + tempDecimal2
                    rc = SingleToString(TempDecimal)
                Else
                    rc = TempValue
                End If
            Else
                If (rc.Length = 0) Then
                    rc = String.Format(m_sError, "57362", "add to") '--- Setting Result Log for Value Rule
                End If
            End If
AddHistoryLogEntryStandardValueRule(57362, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, ".5")'--- End of Setting Result Log for Value Rule
        End If


        Return rc
    End Function


    ''' <summary>
    ''' Computes the case-260 value from the frame width. The order matters: the series helper
    ''' subtracts its offset first, the product-type step then divides the reduced width, and the
    ''' series-18 and door offsets are added after the division. Example for a series-18 door with
    ''' width 40: 40 − 10.75 = 29.25, / 4 = 7.3125, + 1.875 = 9.1875, then + 0.25 = 9.4375 when
    ''' iPType is also a door.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case260_R66780(ByVal AssemblyID As Integer, _
ByVal InstructionID As Integer, _
ByVal rc As String, _
ByVal oRule As BOMRule, _
ByVal winProps As WindowInfo_WNAIV260, _
ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim TempValue As String = String.Empty
        Dim TempDecimal As Single = 0
        Dim tempDecimal2 As Single = 0

        ' Always runs; the incoming rc is replaced by the frame width.
        If (True) Then	'Case "DV1_CallWidthValue" Then
            ' The frame width arrives as text from the generic window dimension routine and is
            ' parsed again by each later step.
            TempValue = GetWindowDimensionValue(oAttributes, "Frame Width")	' Get generic dimension for this interface

'--- Setting Result Log for Call Custom Function
            rc = TempValue ' ------ set to text string returned in ${TempValue}$

            AddHistoryLogEntryVirtualFunctionRule(66779, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Get, BomHistoryTargets.Value, "Get Dimension Value (Window)", "Frame Width")'--- End of Setting Result Log for Call Custom Function
            ' [Next] [Populate the rule class using data from each of the components and then run the rule.]
            ' [Native code based on the framework for this language]
        End If	'Case "DV1_CallWidthValue" Then


        ' The three series tests cover disjoint sets (this list, 1, and 18), so at most one series
        ' helper runs. Any other series goes straight to the product-type step with the unadjusted
        ' width.
        If winProps.iSeriesID = 5 OrElse _
winProps.iSeriesID = 4 OrElse _
winProps.iSeriesID = 2 OrElse _
winProps.iSeriesID = 19 OrElse _
winProps.iSeriesID = 6 OrElse _
winProps.iSeriesID = 21 OrElse _
winProps.iSeriesID = 22 OrElse _
winProps.iSeriesID = 23 OrElse _
winProps.iSeriesID = 24 Then  'CASE 5, 4, 2, 19, 6, 21, 22, 23, 24


            ' rc carries the frame width in and comes back with the series offsets applied.
            rc = GetWindowInstructionValue_Case260_R66928( _
	AssemblyID, _
	InstructionID, _
	rc, _
	oRule, _
	winProps, _
	oAttributes)


        End If	'CASE 5, 4, 2, 19, 6, 21, 22, 23, 24


        If winProps.iSeriesID = 1 Then  'CASE 1

            rc = GetWindowInstructionValue_Case260_R66926( _
	AssemblyID, _
	InstructionID, _
	rc, _
	oRule, _
	winProps, _
	oAttributes)


        End If	'CASE 1


        If winProps.iSeriesID = 18 Then  'CASE 18

            rc = GetWindowInstructionValue_Case260_R72122( _
	AssemblyID, _
	InstructionID, _
	rc, _
	oRule, _
	winProps, _
	oAttributes)


        End If	'CASE 18

        ' These three tests compare iBasePType with different product types, so at most one
        ' division applies. Example: a series-1 casement of width 40 becomes 40 − 2.5 = 37.5, then
        ' 37.5 / 3 = 12.5.
        If winProps.iBasePType = ProductTypes.PTAwningWindow Then  'CASE 24
            TempValue = "2"
            If (FormatAsSingle(rc, TempDecimal) = True) Then
                If (FormatAsSingle(TempValue, tempDecimal2) = True) Then
                    TempDecimal = TempDecimal / tempDecimal2
                    rc = SingleToString(TempDecimal)
                Else
                    rc = TempValue
                End If
            Else
                If (rc.Length = 0) Then
                    rc = String.Format(m_sError, "66783", "divide by") '--- Setting Result Log for Value Rule
                End If
            End If
' Each step logs its rule number, rc as it stands after the step, and the operand, even when rc
' could not be parsed. The history then shows the unchanged or error value for that step.
AddHistoryLogEntryStandardValueRule(66783, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Divide_By, BomHistoryTargets.Value, "2")'--- End of Setting Result Log for Value Rule
        End If	'CASE 24

        If winProps.iBasePType = ProductTypes.PTCasementWindow Then  'CASE 25
            TempValue = "3"
            If (FormatAsSingle(rc, TempDecimal) = True) Then
                If (FormatAsSingle(TempValue, tempDecimal2) = True) Then
                    TempDecimal = TempDecimal / tempDecimal2
                    rc = SingleToString(TempDecimal)
                Else
                    rc = TempValue
                End If
            Else
                If (rc.Length = 0) Then
                    rc = String.Format(m_sError, "66784", "divide by") '--- Setting Result Log for Value Rule
                End If
            End If
AddHistoryLogEntryStandardValueRule(66784, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Divide_By, BomHistoryTargets.Value, "3")'--- End of Setting Result Log for Value Rule
        End If	'CASE 25

        If winProps.iBasePType = ProductTypes.PTDoor Then  'Case ProductType.PTDoor
            TempValue = "4"
            If (FormatAsSingle(rc, TempDecimal) = True) Then
                If (FormatAsSingle(TempValue, tempDecimal2) = True) Then
                    TempDecimal = TempDecimal / tempDecimal2
                    rc = SingleToString(TempDecimal)
                Else
                    rc = TempValue
                End If
            Else
                If (rc.Length = 0) Then
                    rc = String.Format(m_sError, "66785", "divide by") '--- Setting Result Log for Value Rule
                End If
            End If
AddHistoryLogEntryStandardValueRule(66785, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Divide_By, BomHistoryTargets.Value, "4")'--- End of Setting Result Log for Value Rule
        End If	'Case ProductType.PTDoor


        ' Added after the division, so the full 1.875 reaches the result.
        If winProps.iSeriesID = 18 Then  'CASE 18
            TempValue = "1.875"
            If (FormatAsSingle(rc, TempDecimal) = True) Then
                If (FormatAsSingle(TempValue, tempDecimal2) = True) Then
                    TempDecimal = TempDecimal + tempDecimal2
                    rc = SingleToString(TempDecimal)
                Else
                    rc = TempValue
                End If
            Else
                If (rc.Length = 0) Then
                    rc = String.Format(m_sError, "72513", "add to") '--- Setting Result Log for Value Rule
                End If
            End If
AddHistoryLogEntryStandardValueRule(72513, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "1.875")'--- End of Setting Result Log for Value Rule
        End If	'CASE 18


        ' Tests iPType, unlike the base-type checks above, which use iBasePType.
        If (winProps.iPType = ProductTypes.PTDoor AndAlso _
winProps.iSeriesID = 18) Then	'Case ProductType.PTDoor AndAlso Series 18
            TempValue = "0.25"
            If (FormatAsSingle(rc, TempDecimal) = True) Then
                If (FormatAsSingle(TempValue, tempDecimal2) = True) Then
                    TempDecimal = TempDecimal + tempDecimal2
                    rc = SingleToString(TempDecimal)
                Else
                    rc = TempValue
                End If
            Else
                If (rc.Length = 0) Then
                    rc = String.Format(m_sError, "80265", "add to") '--- Setting Result Log for Value Rule
                End If
            End If
AddHistoryLogEntryStandardValueRule(80265, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "0.25")'--- End of Setting Result Log for Value Rule
        End If	'Case ProductType.PTDoor AndAlso Series 18



'--- Using Rule ID for this rule
        oRule.SetMainProperties(72417, 0, 0, 0, 0, 0)	 '72417,0,0,0,0,0 	 '[Unit Type]:[Unit Type]:[]	 , VRID 72417

        ' oRule was just set to rule 72417 for these checks. All three answers must match exactly,
        ' and AndAlso stops at the first mismatch, so the later answers are not evaluated once one
        ' fails.
        If (CSRuleVariableValue(oRule, _
New RuleVariable("QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer", _
RuleVariableTypes.Answer, _
winProps.QV4_UnitType_ShowAdditionalOptionsInternalOnlyAnswer, _
RuleSections.Primary, _
"Unit Type", _
"Show Additional Options  (Internal Only)")) = "Yes") AndAlso _
CSRuleVariableValue(oRule, _
New RuleVariable("QV5_UnitType_UnitTypeAnswer", _
RuleVariableTypes.Answer, _
winProps.QV5_UnitType_UnitTypeAnswer, _
RuleSections.Primary, _
"Unit Type", _
"Unit Type")) = "Screen Only" AndAlso _
CSRuleVariableValue(oRule, _
New RuleVariable("QV7_Screen_DMAScreenVintageAnswer", _
RuleVariableTypes.Answer, _
winProps.QV7_Screen_DMAScreenVintageAnswer, _
RuleSections.Primary, _
"Screen", _
"DMA Screen Vintage")) = "Pre 2005" Then

            ' Runs after every series and product-type step, so it sees the fully adjusted value.
            rc = GetWindowInstructionValue_Case260_R72417( _
	AssemblyID, _
	InstructionID, _
	rc, _
	oRule, _
	winProps, _
	oAttributes)

        End If

        Return rc
    End Function


    ''' <summary>
    ''' Series adjustment for series 2, 4, 5, 6, 19 and 21 to 24. It adds 0.125 for series 21 to 24,
    ''' subtracts a base-type offset, then applies up to two center-panel casement reductions.
    ''' Series 4 and 5 get only the base-type subtraction. Example: a series-23 casement with
    ''' positive call width, center panel operating left, width 60: 60 + 0.125 = 60.125, − 3.125 =
    ''' 57, − 1.4375 = 55.5625. R79863 then subtracts 2.875 to give 52.6875, which the caller
    ''' divides by 3 to 17.5625.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case260_R66928(ByVal AssemblyID As Integer, _
ByVal InstructionID As Integer, _
ByVal rc As String, _
ByVal oRule As BOMRule, _
ByVal winProps As WindowInfo_WNAIV260, _
ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim TempValue As String = String.Empty
        Dim TempDecimal As Single = 0
        Dim tempDecimal2 As Single = 0

        If winProps.iSeriesID = 21 OrElse _
winProps.iSeriesID = 22 OrElse _
winProps.iSeriesID = 23 OrElse _
winProps.iSeriesID = 24 Then  'CASE 21, 22, 23, 24
            TempValue = "0.125"
            If (FormatAsSingle(rc, TempDecimal) = True) Then
                If (FormatAsSingle(TempValue, tempDecimal2) = True) Then
                    TempDecimal = TempDecimal + tempDecimal2
                    rc = SingleToString(TempDecimal)
                Else
                    rc = TempValue
                End If
            Else
                If (rc.Length = 0) Then
                    rc = String.Format(m_sError, "88572", "add to") '--- Setting Result Log for Value Rule
                End If
            End If
AddHistoryLogEntryStandardValueRule(88572, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "0.125")'--- End of Setting Result Log for Value Rule
        End If	'CASE 21, 22, 23, 24


        ' The three base-type offsets are mutually exclusive, like the divisions in the caller.
        If winProps.iBasePType = ProductTypes.PTAwningWindow Then  'CASE 24
            TempValue = "2.875"
            If (FormatAsSingle(rc, TempDecimal) = True) Then
                If (FormatAsSingle(TempValue, tempDecimal2) = True) Then
                    TempDecimal = TempDecimal - tempDecimal2
                    rc = SingleToString(TempDecimal)
                Else
                    rc = TempValue
                End If
            Else
                If (rc.Length = 0) Then
                    rc = String.Format(m_sError, "66927", "subtract from") '--- Setting Result Log for Value Rule
                End If
            End If
AddHistoryLogEntryStandardValueRule(66927, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "2.875")'--- End of Setting Result Log for Value Rule
        End If	'CASE 24


        If winProps.iBasePType = ProductTypes.PTCasementWindow Then  'CASE 25
            TempValue = "3.125"
            If (FormatAsSingle(rc, TempDecimal) = True) Then
                If (FormatAsSingle(TempValue, tempDecimal2) = True) Then
                    TempDecimal = TempDecimal - tempDecimal2
                    rc = SingleToString(TempDecimal)
                Else
                    rc = TempValue
                End If
            Else
                If (rc.Length = 0) Then
                    rc = String.Format(m_sError, "73450", "subtract from") '--- Setting Result Log for Value Rule
                End If
            End If
AddHistoryLogEntryStandardValueRule(73450, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "3.125")'--- End of Setting Result Log for Value Rule
        End If	'CASE 25


        If winProps.iBasePType = ProductTypes.PTDoor Then  'CASE 26
            TempValue = "3.1875"
            If (FormatAsSingle(rc, TempDecimal) = True) Then
                If (FormatAsSingle(TempValue, tempDecimal2) = True) Then
                    TempDecimal = TempDecimal - tempDecimal2
                    rc = SingleToString(TempDecimal)
                Else
                    rc = TempValue
                End If
            Else
                If (rc.Length = 0) Then
                    rc = String.Format(m_sError, "76098", "subtract from") '--- Setting Result Log for Value Rule
                End If
            End If
AddHistoryLogEntryStandardValueRule(76098, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "3.1875")'--- End of Setting Result Log for Value Rule
        End If	'CASE 26

'--- Using Rule ID for this rule
        oRule.SetMainProperties(79861, 0, 260, 0, 0, 0)	 '79861,0,260,0,0,0 	 '[All Part Types]:[Window Instructions]:[]	 , VRID 79861

        ' Both OrElse branches repeat the casement and positive call width tests. The condition
        ' therefore means a casement with DV1_CallWidthValue above zero whose operating panel
        ' answer is center left or center right. The answer is only read once the first two tests
        ' pass, with oRule set to 79861 just before, the same number logged below.
        If (winProps.iBasePType = ProductTypes.PTCasementWindow AndAlso _
winProps.DV1_CallWidthValue > 0 AndAlso _
CSRuleVariableValue(oRule, _
New RuleVariable("QV3_UnitType_OperatingPanelExteriorViewAnswer", _
RuleVariableTypes.Answer, _
winProps.QV3_UnitType_OperatingPanelExteriorViewAnswer, _
RuleSections.Primary, _
"Unit Type", _
"Operating Panel (Exterior View)")) = "Center Panel Operating Left") OrElse _
(winProps.iBasePType = ProductTypes.PTCasementWindow AndAlso _
winProps.DV1_CallWidthValue > 0 AndAlso _
CSRuleVariableValue(oRule, _
New RuleVariable("QV3_UnitType_OperatingPanelExteriorViewAnswer", _
RuleVariableTypes.Answer, _
winProps.QV3_UnitType_OperatingPanelExteriorViewAnswer, _
RuleSections.Primary, _
"Unit Type", _
"Operating Panel (Exterior View)")) = "Center Panel Operating Right") Then

            ' Subtracted before the caller's division by 3, so only a third of it reaches the
            ' result.
            TempValue = "1.4375"
            If (FormatAsSingle(rc, TempDecimal) = True) Then
                If (FormatAsSingle(TempValue, tempDecimal2) = True) Then
                    TempDecimal = TempDecimal - tempDecimal2
                    rc = SingleToString(TempDecimal)
                Else
                    rc = TempValue
                End If
            Else
                If (rc.Length = 0) Then
                    rc = String.Format(m_sError, "79861", "subtract from") '--- Setting Result Log for Value Rule
                End If
            End If
AddHistoryLogEntryStandardValueRule(79861, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "1.4375")'--- End of Setting Result Log for Value Rule
        End If


        ' Only series 2, 6, 19, 23 and 24 get the second center-panel reduction; series 21 and 22
        ' stop after the 1.4375 step.
        If winProps.iSeriesID = 6 OrElse _
    winProps.iSeriesID = 19 OrElse _
  winProps.iSeriesID = 2 OrElse _
winProps.iSeriesID = 23 OrElse _
winProps.iSeriesID = 24 Then  'Case 6,19,2,23,24
            rc = GetWindowInstructionValue_Case260_R79863( _
	AssemblyID, _
	InstructionID, _
	rc, _
	oRule, _
	winProps, _
	oAttributes)


        End If	'Case 6,19,2,23,24

        Return rc
    End Function

    ''' <summary>
    ''' Second center-panel reduction under rule 79862. It uses the same casement, positive call
    ''' width and center-panel answer test as rule 79861 in the caller and subtracts 2.875. Because
    ''' it re-sets oRule's main properties, the shared rule object keeps 79862 until R66780 sets
    ''' 72417 before its own checks.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case260_R79863(ByVal AssemblyID As Integer, _
        ByVal InstructionID As Integer, _
        ByVal rc As String, _
        ByVal oRule As BOMRule, _
        ByVal winProps As WindowInfo_WNAIV260, _
        ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim TempValue As String = String.Empty
        Dim TempDecimal As Single = 0
        Dim tempDecimal2 As Single = 0


'--- Using Rule ID for this rule
        oRule.SetMainProperties(79862, 0, 260, 0, 0, 0)	 '79862,0,260,0,0,0 	 '[All Part Types]:[Window Instructions]:[]	, VRID 79862

        If ( _
        (winProps.iBasePType = ProductTypes.PTCasementWindow _
            AndAlso _
        winProps.DV1_CallWidthValue > 0 _
            AndAlso _
        CSRuleVariableValue(oRule, _
            New RuleVariable("QV3_UnitType_OperatingPanelExteriorViewAnswer", _
                             RuleVariableTypes.Answer, _
                             winProps.QV3_UnitType_OperatingPanelExteriorViewAnswer, _
                             RuleSections.Primary, _
                             "Unit Type", _
                             "Operating Panel (Exterior View)" _
            ) _
        ) = "Center Panel Operating Left" _
        ) _
        OrElse _
        ( _
        winProps.iBasePType = ProductTypes.PTCasementWindow _
            AndAlso _
        winProps.DV1_CallWidthValue > 0 _
            AndAlso _
        CSRuleVariableValue(oRule, _
            New RuleVariable("QV3_UnitType_OperatingPanelExteriorViewAnswer", _
                             RuleVariableTypes.Answer, _
                             winProps.QV3_UnitType_OperatingPanelExteriorViewAnswer, _
                             RuleSections.Primary, _
                             "Unit Type", _
                             "Operating Panel (Exterior View)" _
            ) _
        ) = "Center Panel Operating Right" _
        )) Then  	 
            TempValue = "2.875"
            If (FormatAsSingle(rc, TempDecimal) = True) Then
                If (FormatAsSingle(TempValue, tempDecimal2) = True) Then
                    TempDecimal = TempDecimal - tempDecimal2
                    rc = SingleToString(TempDecimal)
                Else
                    rc = TempValue
                End If
            Else
                If (rc.Length = 0) Then
                    rc = String.Format(m_sError, "79862", "subtract from") '--- Setting Result Log for Value Rule
                End If
            End If
            ' Logged only when the condition held; otherwise rc returns unchanged with no entry.
            AddHistoryLogEntryStandardValueRule(79862, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "2.875")'--- End of Setting Result Log for Value Rule
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Series-1 adjustment: subtracts 3.625 for awnings, 2.5 for casements or 4.9375 for doors,
    ''' chosen by iBasePType. Any other base type returns rc unchanged. Example: a door of width 40
    ''' gives 35.0625, which the caller divides by 4 to 8.765625.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case260_R66926(ByVal AssemblyID As Integer, _
ByVal InstructionID As Integer, _
ByVal rc As String, _
ByVal oRule As BOMRule, _
ByVal winProps As WindowInfo_WNAIV260, _
ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim TempValue As String = String.Empty
        Dim TempDecimal As Single = 0
        Dim tempDecimal2 As Single = 0


        If winProps.iBasePType = ProductTypes.PTAwningWindow Then  'CASE 24
            TempValue = "3.625"
            If (FormatAsSingle(rc, TempDecimal) = True) Then
                If (FormatAsSingle(TempValue, tempDecimal2) = True) Then
                    TempDecimal = TempDecimal - tempDecimal2
                    rc = SingleToString(TempDecimal)
                Else
                    rc = TempValue
                End If
            Else
                If (rc.Length = 0) Then
                    rc = String.Format(m_sError, "66782", "subtract from") '--- Setting Result Log for Value Rule
                End If
            End If
AddHistoryLogEntryStandardValueRule(66782, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "3.625")'--- End of Setting Result Log for Value Rule
        End If	'CASE 24


        If winProps.iBasePType = ProductTypes.PTCasementWindow Then  'CASE 25
            TempValue = "2.5"
            If (FormatAsSingle(rc, TempDecimal) = True) Then
                If (FormatAsSingle(TempValue, tempDecimal2) = True) Then
                    TempDecimal = TempDecimal - tempDecimal2
                    rc = SingleToString(TempDecimal)
                Else
                    rc = TempValue
                End If
            Else
                If (rc.Length = 0) Then
                    rc = String.Format(m_sError, "66786", "subtract from") '--- Setting Result Log for Value Rule
                End If
            End If
AddHistoryLogEntryStandardValueRule(66786, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "2.5")'--- End of Setting Result Log for Value Rule
        End If	'CASE 25


        If winProps.iBasePType = ProductTypes.PTDoor Then  'CASE 26
            TempValue = "4.9375"
            If (FormatAsSingle(rc, TempDecimal) = True) Then
                If (FormatAsSingle(TempValue, tempDecimal2) = True) Then
                    TempDecimal = TempDecimal - tempDecimal2
                    rc = SingleToString(TempDecimal)
                Else
                    rc = TempValue
                End If
            Else
                If (rc.Length = 0) Then
                    rc = String.Format(m_sError, "66787", "subtract from") '--- Setting Result Log for Value Rule
                End If
            End If
AddHistoryLogEntryStandardValueRule(66787, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "4.9375")'--- End of Setting Result Log for Value Rule
        End If	'CASE 26

        Return rc
    End Function


    ''' <summary>
    ''' Series-18 adjustment with the same shape as R66926 and larger offsets: 6.25, 6.9375 or
    ''' 10.75. Example: an awning of width 40 gives 33.75. The caller halves it to 16.875, and the
    ''' series-18 addition brings it to 18.75.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case260_R72122(ByVal AssemblyID As Integer, _
ByVal InstructionID As Integer, _
ByVal rc As String, _
ByVal oRule As BOMRule, _
ByVal winProps As WindowInfo_WNAIV260, _
ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim TempValue As String = String.Empty
        Dim TempDecimal As Single = 0
        Dim tempDecimal2 As Single = 0


        If winProps.iBasePType = ProductTypes.PTAwningWindow Then  'CASE 24
            TempValue = "6.25"
            If (FormatAsSingle(rc, TempDecimal) = True) Then
                If (FormatAsSingle(TempValue, tempDecimal2) = True) Then
                    TempDecimal = TempDecimal - tempDecimal2
                    rc = SingleToString(TempDecimal)
                Else
                    rc = TempValue
                End If
            Else
                If (rc.Length = 0) Then
                    rc = String.Format(m_sError, "72121", "subtract from") '--- Setting Result Log for Value Rule
                End If
            End If
AddHistoryLogEntryStandardValueRule(72121, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "6.25")'--- End of Setting Result Log for Value Rule
        End If	'CASE 24


        If winProps.iBasePType = ProductTypes.PTCasementWindow Then  'CASE 25
            TempValue = "6.9375"
            If (FormatAsSingle(rc, TempDecimal) = True) Then
                If (FormatAsSingle(TempValue, tempDecimal2) = True) Then
                    TempDecimal = TempDecimal - tempDecimal2
                    rc = SingleToString(TempDecimal)
                Else
                    rc = TempValue
                End If
            Else
                If (rc.Length = 0) Then
                    rc = String.Format(m_sError, "72123", "subtract from") '--- Setting Result Log for Value Rule
                End If
            End If
AddHistoryLogEntryStandardValueRule(72123, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "6.9375")'--- End of Setting Result Log for Value Rule
        End If	'CASE 25


        If winProps.iBasePType = ProductTypes.PTDoor Then  'CASE 26
            TempValue = "10.75"
            If (FormatAsSingle(rc, TempDecimal) = True) Then
                If (FormatAsSingle(TempValue, tempDecimal2) = True) Then
                    TempDecimal = TempDecimal - tempDecimal2
                    rc = SingleToString(TempDecimal)
                Else
                    rc = TempValue
                End If
            Else
                If (rc.Length = 0) Then
                    rc = String.Format(m_sError, "72124", "subtract from") '--- Setting Result Log for Value Rule
                End If
            End If
AddHistoryLogEntryStandardValueRule(72124, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtract, BomHistoryTargets.Value, "10.75")'--- End of Setting Result Log for Value Rule
        End If	'CASE 26

        Return rc
    End Function


    ''' <summary>
    ''' Reached only when rule 72417's three answers matched, and acts only for series 4 and 5.
    ''' Adding 0 leaves the number unchanged, but rc is still rewritten through SingleToString, an
    ''' empty rc still becomes the error text, and a history entry is written.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case260_R72417(ByVal AssemblyID As Integer, _
ByVal InstructionID As Integer, _
ByVal rc As String, _
ByVal oRule As BOMRule, _
ByVal winProps As WindowInfo_WNAIV260, _
ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim TempValue As String = String.Empty
        Dim TempDecimal As Single = 0
        Dim tempDecimal2 As Single = 0

        If winProps.iSeriesID = 5 OrElse _
winProps.iSeriesID = 4 Then  'CASE 5, 4
            TempValue = "0"
            If (FormatAsSingle(rc, TempDecimal) = True) Then
                If (FormatAsSingle(TempValue, tempDecimal2) = True) Then
                    TempDecimal = TempDecimal + tempDecimal2
                    rc = SingleToString(TempDecimal)
                Else
                    rc = TempValue
                End If
            Else
                If (rc.Length = 0) Then
                    rc = String.Format(m_sError, "72416", "add to") '--- Setting Result Log for Value Rule
                End If
            End If
AddHistoryLogEntryStandardValueRule(72416, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "0")'--- End of Setting Result Log for Value Rule
        End If	'CASE 5, 4

        Return rc
    End Function

End Class	'GeneratedScript_BillOfMaterials
