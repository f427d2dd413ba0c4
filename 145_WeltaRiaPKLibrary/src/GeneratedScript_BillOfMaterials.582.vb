' Works out the value of one window-part instruction by running a fixed chain of rule checks
' against the window's configuration answers. Each method receives the current value as rc, tests
' its rule conditions in order, replaces rc when a condition holds, logs each replacement to the
' BOM history, and returns rc. Because the checks run one after another, a later matching rule
' overrides an earlier one. R72603 hands rc on to R87396 and to R82931, which nests into R82932
' and then R82933; R72604 hands rc on to R82935. All of them share one BomRule instance, and each
' rule block calls SetMainProperties on it before its conditions are tested.
Imports ZALDETIA.DataLayer
Imports WeltaRia.PKLibrary.XMLBomConstants

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Works out the value from the paint answer, lock colour, mortise-handle paint, lock type and
    ''' series, in that order, so the last matching rule decides the result. Example: paint
    ''' "Exterior", a lock colour not in the list below, mortise-handle paint "Yes", lock type
    ''' Standard w/ "D" Backplate, exterior colour "A-23 gentek black", series 21 and keyed option
    ''' "With Keylock". Rule 72595 sets the exterior frame colour. Neither 72616 nor the 87396
    ''' branch fires, and the R82931 chain leaves rc unchanged, so the exterior frame colour is
    ''' returned.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R72603(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BomRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' rcReturn only carries a matching rule's new value into rc; rc itself holds the running
        ' result.
        Dim rcReturn As String = String.Empty

        ' Each rule block first calls SetMainProperties on the shared oRule with its own rule
        ' number, and the checks that follow pass that same oRule to CSRuleVariableValue.
        oRule.SetMainProperties(72595, 0, 0, 138, 267, 0)

        Dim bCondition As Boolean
        ' Each alternative is tried only while bCondition is still False, so the chained If Not
        ' lines act as a short-circuit OR: once one comparison matches, the later ones are not
        ' evaluated. Here the paint answer must equal one of three texts exactly as written.
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.WindowInfo, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish", "Paint")) = "Exterior")
        If Not bCondition Then bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.WindowInfo, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)")

        If Not bCondition Then bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.WindowInfo, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)")

        ' A match replaces whatever rc held on entry; with no match, rc passes through unchanged
        ' to the next rule.
        If bCondition Then
            ' Call other assembly rc= Exterior Frame Color
            rcReturn = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Frame Color")
            rc = rcReturn

            ' The history entry is written after rc changes, so it records the looked-up value
            ' together with the function name and the two arguments used to get it.
            AddHistoryLogEntryVirtualFunctionRule(72595, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetStandardValue, _
                    BomHistoryTargets.Part, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Exterior Frame Color"})
        End If

        ' Rule 72616 runs after 72595 and can replace the frame colour just set with "No". It
        ' fires on the paint answer "Interior", on any of the lock colours listed, or on a
        ' mortise-handle paint answer other than "Yes".
        oRule.SetMainProperties(72616, 0, 0, 138, 267, 0)

        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.WindowInfo, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish", "Paint")) = "Interior")
        ' Each lock-colour comparison is sufficient on its own, whatever the paint answer is.
        If Not bCondition Then bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.WindowInfo, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Window, "Hardware", "Lock Color")) = "Brass")

        If Not bCondition Then bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.WindowInfo, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Window, "Hardware", "Lock Color")) = "Brushed Chrome")

        If Not bCondition Then bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.WindowInfo, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Window, "Hardware", "Lock Color")) = "Brass PVD Finish")

        If Not bCondition Then bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.WindowInfo, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Window, "Hardware", "Lock Color")) = "Oil Rubbed Bronze")

        If Not bCondition Then bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.WindowInfo, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Window, "Hardware", "Lock Color")) = "Satin Nickel")

        If Not bCondition Then bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.WindowInfo, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Window, "Hardware", "Lock Color")) = "Black Ext White Int")

        If Not bCondition Then bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.WindowInfo, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Window, "Hardware", "Lock Color")) = "Brown Ext White Int")

        If Not bCondition Then bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.WindowInfo, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Window, "Hardware", "Lock Color")) = "Contemporary Black Ext White Int")

        If Not bCondition Then bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.WindowInfo, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Window, "Hardware", "Lock Color")) = "Contemporary Brown Ext White Int")

        If Not bCondition Then bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.WindowInfo, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Window, "Hardware", "Lock Color")) = "Contemporary Oil Rubbed Bronze")

        If Not bCondition Then bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.WindowInfo, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Window, "Hardware", "Lock Color")) = "Contemporary Satin Nickle")

        If Not bCondition Then bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.WindowInfo, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Window, "Hardware", "Lock Color")) = "Euro Black Ext White Int")

        If Not bCondition Then bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.WindowInfo, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Window, "Hardware", "Lock Color")) = "Euro Brown Ext White Int")

        If Not bCondition Then bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.WindowInfo, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Window, "Hardware", "Lock Color")) = "Euro Brass Plated")

        If Not bCondition Then bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.WindowInfo, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Window, "Hardware", "Lock Color")) = "Euro Brushed Chrome")

        If Not bCondition Then bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.WindowInfo, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Window, "Hardware", "Lock Color")) = "Euro Oil Rubbed Bronze")

        If Not bCondition Then bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV47_Hardware_LockColorAnswer", RuleVariableTypes.WindowInfo, winProps.QV47_Hardware_LockColorAnswer, RuleSections.Window, "Hardware", "Lock Color")) = "Euro Satin Nickle")

        ' This alternative is negated, so it holds for every mortise-handle paint answer except
        ' exactly "Yes".
        If Not bCondition Then bCondition = Not (CSRuleVariableValue(oRule, New RuleVariable("QV49_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.WindowInfo, winProps.QV49_ColorFinish_PaintMortiseHandleAnswer, RuleSections.Window, "Color / Finish", "Paint Mortise Handle")) = "Yes")

        If bCondition Then
            ' Instruction Answer is "No"
            rcReturn = "No"
            rc = rcReturn
            ' The standard-value history entry records the literal "No" as the value that was set.
            AddHistoryLogEntryStandardValueRule(72616, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetStandardValue, _
                           BomHistoryTargets.Part, "No")
        End If


        ' This block only gates a nested rule. oRule is set to 87396, and when the lock type
        ' equals "Standard w/ Regular Backplate", R87396 decides whether rc becomes "No".
        oRule.SetMainProperties(87396, 0, 0, 0, 0, 0)
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.WindowInfo, winProps.QV48_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Standard w/ Regular Backplate")

        If bCondition Then
            ' rc is passed ByVal, so the nested method's change reaches this method only through
            ' its return value, which is assigned back to rc.
            rc = GetWindowPartInstructionValue_Case267_R87396(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If


        ' Series 5, 6 or 21 enter the R82931 chain; any other series leaves rc as the rules above
        ' set it. The test reads winProps.iSeriesID directly, with no SetMainProperties call
        ' before it.
        bCondition = (winProps.iSeriesID = 5)
        If Not bCondition Then bCondition = (winProps.iSeriesID = 6)
        If Not bCondition Then bCondition = (winProps.iSeriesID = 21)

        If bCondition Then
            rc = GetWindowPartInstructionValue_Case267_R82931(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If


        ' Assigning to the function name sets the return value, which is the rc left by the last
        ' rule that matched.
        GetWindowPartInstructionValue_Case267_R72603 = rc

    End Function

    ''' <summary>
    ''' Sets rc to "No" when the painted colour is "A-19 gentek commercial brown" or "A-23 gentek
    ''' black". The colour is read from the answer that fits each paint choice: the exterior colour
    ''' for "Exterior" and for "Yes (Exterior and Interior Different)", and the paint colour for
    ''' "Yes (Exterior and Interior Same)". Any other combination returns rc unchanged.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R87396(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BomRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim rcReturn As String = String.Empty

        oRule.SetMainProperties(87395, 0, 0, 138, 267, 0)

        Dim bCondition As Boolean
        ' Each alternative pairs a paint answer with a colour test through AndAlso, so the colour
        ' answer is read only when the paint answer matches. Example: paint "Yes (Exterior and
        ' Interior Same)" with paint colour "A-23 gentek black" fails the first four alternatives
        ' and matches on the fifth.
        bCondition = ((CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.WindowInfo, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish", "Paint")) = "Exterior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.WindowInfo, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Window, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown"))

        If Not bCondition Then bCondition = ((CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.WindowInfo, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.WindowInfo, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.Window, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown"))

        If Not bCondition Then bCondition = ((CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.WindowInfo, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.WindowInfo, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Window, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown"))

        If Not bCondition Then bCondition = ((CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.WindowInfo, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish", "Paint")) = "Exterior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.WindowInfo, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Window, "Color / Finish", "Exterior Color")) = "A-23 gentek black"))

        If Not bCondition Then bCondition = ((CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.WindowInfo, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.WindowInfo, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.Window, "Color / Finish", "Paint Color")) = "A-23 gentek black"))

        If Not bCondition Then bCondition = ((CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.WindowInfo, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.WindowInfo, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Window, "Color / Finish", "Exterior Color")) = "A-23 gentek black"))

        ' On a match, the "No" replaces whatever rc held when R72603 called this method.
        If bCondition Then
            ' Instruction Answer is "No"
            rcReturn = "No"
            rc = rcReturn
            ' Rule number 87395 is logged here, matching the SetMainProperties call at the top of
            ' this method rather than the 87396 in the method name.
            AddHistoryLogEntryStandardValueRule(87395, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetStandardValue, _
                           BomHistoryTargets.Part, "No")
        End If


        GetWindowPartInstructionValue_Case267_R87396 = rc

    End Function

    ''' <summary>
    ''' Second gate of the series 5, 6 and 21 branch. It passes rc on to R82932 only when the paint
    ''' answer is "Exterior", "Yes (Exterior and Interior Same)" or "Yes (Exterior and Interior
    ''' Different)" and the mortise-handle paint answer is "Yes". Otherwise rc is returned as
    ''' received.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R82931(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BomRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        oRule.SetMainProperties(82932, 0, 0, 0, 0, 0)
        Dim bCondition As Boolean
        ' This first alternative has no outer parentheses, unlike the lines below, but AndAlso
        ' still combines the two comparisons the same way before the result is assigned.
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.WindowInfo, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish", "Paint")) = "Exterior") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV49_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.WindowInfo, winProps.QV49_ColorFinish_PaintMortiseHandleAnswer, RuleSections.Window, "Color / Finish", "Paint Mortise Handle")) = "Yes")

        If Not bCondition Then bCondition = ((CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.WindowInfo, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV49_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.WindowInfo, winProps.QV49_ColorFinish_PaintMortiseHandleAnswer, RuleSections.Window, "Color / Finish", "Paint Mortise Handle")) = "Yes"))

        If Not bCondition Then bCondition = ((CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.WindowInfo, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV49_ColorFinish_PaintMortiseHandleAnswer", RuleVariableTypes.WindowInfo, winProps.QV49_ColorFinish_PaintMortiseHandleAnswer, RuleSections.Window, "Color / Finish", "Paint Mortise Handle")) = "Yes"))

        ' This method never sets rc itself; only the nested call can change it.
        If bCondition Then
            rc = GetWindowPartInstructionValue_Case267_R82932(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If


        GetWindowPartInstructionValue_Case267_R82931 = rc

    End Function

    ''' <summary>
    ''' Third gate. It requires lock type Standard w/ "D" Backplate together with a brown or black
    ''' colour, tested against both the exterior colour and the paint colour, whichever paint choice
    ''' led here. Every alternative repeats the lock-type test, so any other lock type never reaches
    ''' R82933.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R82932(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BomRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        oRule.SetMainProperties(82933, 0, 0, 0, 0, 0)
        Dim bCondition As Boolean
        ' The doubled quotes are the Visual Basic escape for a literal quote, so the answer
        ' compared is Standard w/ "D" Backplate.
        bCondition = ((CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.WindowInfo, winProps.QV48_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Standard w/ ""D"" Backplate") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.WindowInfo, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Window, "Color / Finish", "Exterior Color")) = "A-19 gentek commercial brown"))

        If Not bCondition Then bCondition = ((CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.WindowInfo, winProps.QV48_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Standard w/ ""D"" Backplate") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.WindowInfo, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.Window, "Color / Finish", "Paint Color")) = "A-19 gentek commercial brown"))

        If Not bCondition Then bCondition = ((CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.WindowInfo, winProps.QV48_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Standard w/ ""D"" Backplate") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_ExteriorColorAnswer", RuleVariableTypes.WindowInfo, winProps.QV6_ColorFinish_ExteriorColorAnswer, RuleSections.Window, "Color / Finish", "Exterior Color")) = "A-23 gentek black"))

        If Not bCondition Then bCondition = ((CSRuleVariableValue(oRule, New RuleVariable("QV48_Hardware_LockTypeAnswer", RuleVariableTypes.WindowInfo, winProps.QV48_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Standard w/ ""D"" Backplate") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_PaintColorAnswer", RuleVariableTypes.WindowInfo, winProps.QV5_ColorFinish_PaintColorAnswer, RuleSections.Window, "Color / Finish", "Paint Color")) = "A-23 gentek black"))

        ' On a match, control goes one level deeper, and R82933's return value becomes this
        ' method's result.
        If bCondition Then
            rc = GetWindowPartInstructionValue_Case267_R82933(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If


        GetWindowPartInstructionValue_Case267_R82932 = rc

    End Function

    ''' <summary>
    ''' Last step of the chain: sets rc to "No" unless the keyed-option answer is exactly "With
    ''' Keylock". It is reached only after every gate above has matched. For example, series 6,
    ''' paint "Exterior", mortise-handle paint "Yes", a D-backplate lock, exterior colour "A-19
    ''' gentek commercial brown" and any keyed option other than "With Keylock" ends as "No".
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R82933(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BomRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim rcReturn As String = String.Empty

        oRule.SetMainProperties(87393, 0, 0, 138, 267, 0)

        Dim bCondition As Boolean
        ' The result is negated, so an empty or unexpected keyed-option answer also produces "No".
        bCondition = Not (CSRuleVariableValue(oRule, New RuleVariable("QV50_Hardware_KeyedOptionAnswer", RuleVariableTypes.WindowInfo, winProps.QV50_Hardware_KeyedOptionAnswer, RuleSections.Window, "Hardware", "Keyed Option")) = "With Keylock")

        If bCondition Then
            ' Instruction Answer is "No"
            rcReturn = "No"
            rc = rcReturn
            AddHistoryLogEntryStandardValueRule(87393, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetStandardValue, _
                           BomHistoryTargets.Part, "No")
        End If


        GetWindowPartInstructionValue_Case267_R82933 = rc

    End Function

    ''' <summary>
    ''' Interior counterpart of R72603. It starts from the paint answer, may set rc to the interior
    ''' frame colour and then to "No", and for series 5, 6 or 21 passes the result to R82935, whose
    ''' return value becomes the result.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case267_R72604(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BomRule, ByVal gaProps As GrilleAppInfo_WNPIV267, ByVal winProps As WindowInfo_WNPIV267, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim rcReturn As String = String.Empty

        oRule.SetMainProperties(72597, 0, 0, 138, 267, 0)

        Dim bCondition As Boolean
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.WindowInfo, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish", "Paint")) = "Interior")

        If Not bCondition Then bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.WindowInfo, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)")

        If Not bCondition Then bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.WindowInfo, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)")

        If bCondition Then
            ' Call other assembly rc= Interior Frame Color
            rcReturn = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Interior Frame Color")
            rc = rcReturn

            AddHistoryLogEntryVirtualFunctionRule(72597, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetStandardValue, _
                    BomHistoryTargets.Part, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Interior Frame Color"})
        End If

        oRule.SetMainProperties(89225, 0, 0, 138, 267, 0)

        ' Rule 89225 accepts the same three paint answers as rule 72597, plus "Exterior". So
        ' whenever 72597 set the interior frame colour, this rule replaces it with "No", and both
        ' entries appear in the history. Only a paint answer outside these four keeps rc as
        ' received.
        bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.WindowInfo, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish", "Paint")) = "Interior")
        If Not bCondition Then bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.WindowInfo, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish", "Paint")) = "Exterior")

        If Not bCondition Then bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.WindowInfo, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)")

        If Not bCondition Then bCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV14_ColorFinish_PaintAnswer", RuleVariableTypes.WindowInfo, winProps.QV14_ColorFinish_PaintAnswer, RuleSections.Window, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)")

        If bCondition Then
            ' Instruction Answer is "No"
            rcReturn = "No"
            rc = rcReturn
            AddHistoryLogEntryStandardValueRule(89225, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetStandardValue, _
                           BomHistoryTargets.Part, "No")
        End If


        ' The series set matches R72603's. R82935 receives the rc produced above, which is "No"
        ' for any of the four paint answers.
        bCondition = (winProps.iSeriesID = 5)
        If Not bCondition Then bCondition = (winProps.iSeriesID = 6)
        If Not bCondition Then bCondition = (winProps.iSeriesID = 21)

        If bCondition Then
            rc = GetWindowPartInstructionValue_Case267_R82935(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
        End If


        ' The return value is whatever rc holds after the series branch, so R82935's result
        ' overrides the rules above for series 5, 6 and 21.
        GetWindowPartInstructionValue_Case267_R72604 = rc

    End Function

End Class
