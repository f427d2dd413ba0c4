Imports System
Imports System.Data
Imports System.Diagnostics
Imports System.Drawing
Imports System.Math
Imports System.Windows.Forms

Imports ZALDETIA.Data
Imports ZALDETIA.DataAccessComponent.ZALDETIADataAdapter
Imports ZALDETIA.DataAccessInterface
Imports ZALDETIA.Data.CacheManager

Imports ZALDETIA.DataInterface
Imports WeltaRia
Imports WeltaRia.PKLibrary.DataInterface
Imports WeltaRia.PKLibrary.ObjectInterface


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Script generated worksheet lookup functions"
#Region "                  Window Worksheet Lookup Functions                 "
#Region "       Window Script Rule Instruction Value Action Functions        "


    ''' <summary>
    ''' Returns the "Slider Handle Height" float answer as text. For a KDI product it returns a
    ''' single space instead. Each applied step is written to the bill-of-materials history.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case816(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'PKOlderQuestionLine instruction line.
        Const PKOlderQuestionLineMetadataID As Integer = 69038

        ' -- Add local variables --
        Dim rc As String = String.Empty         ' -- Our function return value.
        Dim SourceGrille As AWindow = SourceWindow     ' -- A reference to the AWindow class that will be used for all SourceObject references.
        Dim SourceWrapping As MIREVELWrapping = Nothing     ' -- A reference to the MIREVELWrapping class that will be use for all ExistList lookup operations.
        Dim SourceGrilleapp As AGrilleApp = Nothing     ' -- A reference to the AGrilleApp class that will be used for all TargetApplication lookup operations.
        ' This is the first dereference of SourceWindow, so a Nothing window raises
        ' NullReferenceException here before any rule runs.
        SourceWrapping = SourceGrille.ParentWrapping     ' -- Use the parent wrapping as essential functionality below.
        SourceGrilleapp = SourceGrille.Grilleapp     ' -- Use the related application as essential functionality below.

        ' The rule object is filled with the window, its parent wrapping and its application so
        ' later rule calls share one context.
        Dim oRule As New BOMRule     ' -- Our rule object for all calls below that require a BOMRule.
        oRule.Window = SourceGrille     ' -- Instaniate the rule object with values.
        oRule.Wrapping = SourceWrapping     '    .
        oRule.GrilleApp = SourceGrilleapp     '    .

        Dim tmpString As String = String.Empty     ' -- A general purpose return string for temporary usage.

        Dim bProcessInstruction As Boolean     ' -- A boolean variable that temporarily holds the True/False result of a procedure call.
        Dim winProps As New WindowInfo_WNAIV816(SourceGrille)

        ' The attribute object carries the window and assembly that the inherited question lookups
        ' below read from.
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)     ' -- Do the necessary initialization functionality.

        bProcessInstruction = True     ' -- Prepare for our IF instruction conditional statement.
        If bProcessInstruction = True Then
            ' -- Process instruction 1. "GetWindowQuestionCurrentFloatValue..."
            tmpString = GetWindowQuestionCurrentFloatValue(oAttributes, "Hardware", "Slider Handle Height")     ' -- Make a direct call to the inherited function for target instruction 1.

            ' -- Verify external function return conditions, if any.

            rc = tmpString     ' -- Set up the return value for the current instruction lookup in case the next instruction is not processed.

            ' -- Insert function call into the bill of material history table.
            AddHistoryLogEntryVirtualFunctionRule(PKOlderQuestionLineMetadataID, rc, AssemblyID, InstructionID, _
                                                  -1, -1, _
                                                  BomHistoryActions.Assign, BomHistoryTargets.Attribute, _
                                                  "Get Question Float Value (Window)", New String() {"Hardware", "Slider Handle Height"})
        End If     ' -- Instruction 1 processed.

        ' The result of instruction 1 is already in rc, so when this test is False the
        ' handle-height value is returned unchanged.
        bProcessInstruction = (winProps.iBasePType = ProductTypes.KDI)     ' -- Prepare for our IF instruction conditional statement.
        If bProcessInstruction = True Then
            ' -- Process instruction 2. "RuleString..."
            tmpString = " "     ' -- Insert static value into the temporary return variable.
            ' This replaces the handle height read by instruction 1 rather than appending to it,
            ' so a KDI product returns a single space, never the height. The order of the two
            ' instructions is what lets this override win.
            rc = tmpString     ' -- Set up the return value for the current instruction lookup in case the next instruction is not processed.

            ' -- Verify external function return conditions, if any.

            ' -- Insert function call into the bill of material history table.
            AddHistoryLogEntryStandardValueRule(72509, _
                                                rc, AssemblyID, InstructionID, _
                                                -1, -1, _
                                                BomHistoryActions.Assign, BomHistoryTargets.Attribute, _
                                                " ")
        End If     ' -- Instruction 2 processed.

        ' Either the handle-height text or a single space.
        Return rc

    End Function     ' -- GetWindowInstructionValue_Case816.


    ''' <summary>
    ''' Returns the backend name of the same "Slider Handle Height" answer. It is a single
    ''' unconditional instruction, logged under 69037.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case825(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'PKOlderQuestionLine instruction line.
        'This metadata ID is appended to all histroy log entries created by this routine.
        Const PKOlderQuestionLineMetadataID As Integer = 69037

        ' -- Add local variables --
        Dim rc As String = String.Empty         ' -- Our function return value.
        Dim SourceGrille As AWindow = SourceWindow     ' -- A reference to the AWindow class that will be used for all SourceObject references.
        Dim SourceWrapping As MIREVELWrapping = Nothing     ' -- A reference to the MIREVELWrapping class that will be use for all ExistList lookup operations.
        Dim SourceGrilleapp As AGrilleApp = Nothing     ' -- A reference to the AGrilleApp class that will be used for all TargetApplication lookup operations.
        SourceWrapping = SourceGrille.ParentWrapping     ' -- Use the parent wrapping as essential functionality below.
        SourceGrilleapp = SourceGrille.Grilleapp     ' -- Use the related application as essential functionality below.

        Dim oRule As New BOMRule     ' -- Our rule object for all calls below that require a BOMRule.
        oRule.Window = SourceGrille     ' -- Instaniate the rule object with values.
        oRule.Wrapping = SourceWrapping     '    .
        oRule.GrilleApp = SourceGrilleapp     '    .

        Dim tmpString As String = String.Empty     ' -- A general purpose return string for temporary usage.

        Dim bProcessInstruction As Boolean     ' -- A boolean variable that temporarily holds the True/False result of a procedure call.

        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)     ' -- Do the necessary initialization functionality.

        bProcessInstruction = True     ' -- Prepare for our IF instruction conditional statement.
        ' Always True, so the lookup always runs. If the question has no answer, rc is whatever
        ' the lookup returns.
        If bProcessInstruction = True Then
            ' -- Process instruction 1. "GetWindowQuestionCurrentAnswerBackendName..."
            tmpString = GetWindowQuestionCurrentAnswerBackendName(oAttributes, _
                                                                  "Hardware", "Slider Handle Height")     ' -- Make a direct call to the inherited function for target instruction 1.

            ' -- Verify external function return conditions, if any.

            rc = tmpString     ' -- Set up the return value for the current instruction lookup in case the next instruction is not processed.

            ' -- Insert function call into the bill of material history table.
            AddHistoryLogEntryVirtualFunctionRule(PKOlderQuestionLineMetadataID, rc, AssemblyID, InstructionID, _
                                                  -1, -1, _
                                                  BomHistoryActions.Assign, BomHistoryTargets.Attribute, _
                                                  "Get Question Current Answer Backend Name (Window)", New String() {"Hardware", "Slider Handle Height"})
        End If     ' -- Instruction 1 processed.

        ' Whatever backend name the lookup returned, unchanged.
        Return rc

    End Function     ' -- GetWindowInstructionValue_Case825.


    ''' <summary>
    ''' Maps the "Lock Type" backend answer to a short code and may append a keylock suffix. If no
    ''' lock type matches, the result is empty or only the suffix.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case853(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'WinQues instruction line.
        Const WinQuesMetadataID As Integer = 70039

        ' -- Add local variables --
        Dim rc As String = String.Empty         ' -- Our function return value.
        Dim SourceGrille As AWindow = SourceWindow     ' -- A reference to the AWindow class that will be used for all SourceObject references.
        Dim SourceWrapping As MIREVELWrapping = Nothing     ' -- A reference to the MIREVELWrapping class that will be use for all ExistList lookup operations.
        Dim SourceGrilleapp As AGrilleApp = Nothing     ' -- A reference to the AGrilleApp class that will be used for all TargetApplication lookup operations.
        SourceWrapping = SourceGrille.ParentWrapping     ' -- Use the parent wrapping as essential functionality below.
        SourceGrilleapp = SourceGrille.Grilleapp     ' -- Use the related application as essential functionality below.

        Dim oRule As New BOMRule     ' -- Our rule object for all calls below that require a BOMRule.
        oRule.Window = SourceGrille     ' -- Instaniate the rule object with values.
        oRule.Wrapping = SourceWrapping     '    .
        oRule.GrilleApp = SourceGrilleapp     '    .

        Dim tmpString As String = String.Empty     ' -- A general purpose return string for temporary usage.

        Dim bProcessInstruction As Boolean     ' -- A boolean variable that temporarily holds the True/False result of a procedure call.
        Dim winProps As New WindowInfo_WNAIV853(SourceGrille)

        ' -- Per instruction 2.
        oRule.SetMainProperties(70039, 0, 853, 0, 0, 0)

        ' The lock-type tests below are separate If blocks, not ElseIf, so each is evaluated and
        ' any match replaces rc outright. Each tests one literal against the same answer, so for a
        ' given answer at most one block assigns. If none matches, rc stays String.Empty.
        bProcessInstruction = (CSRuleVariableValue(oRule, _
                                                   New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.BackendValue, _
                                                                    winProps.QV2_Hardware_LockTypeAnswer, RuleSections.QuestionSection, "Hardware", "Lock Type")) = "Standard w/ Regular Backplate")     ' -- Prepare for our IF INSTR conditional statement.
        If bProcessInstruction = True Then
            ' -- Process instruction 3. "RuleString..."
            tmpString = "STD"     ' -- Insert static value into the temporary return variable.
            ' The history entry records rc after assignment, so the log shows the value this step
            ' produced.
            rc = tmpString     ' -- Set up the return value for the current instruction lookup in case the next instruction is not processed.
            ' -- Verify external function return conditions, if any.
            ' -- Insert function call into the bill of material history table.
            AddHistoryLogEntryStandardValueRule(WinQuesMetadataID, rc, AssemblyID, InstructionID, _
                                                 -1, -1, _
                                                 BomHistoryActions.Assign, BomHistoryTargets.Attribute, _
                                                 "STD")
        End If     ' -- Instruction 3 processed.

        ' -- Per instruction 4.
        oRule.SetMainProperties(70040, 0, 853, 0, 0, 0)

        ' A doubled quote inside a Visual Basic literal is one quote character, so this matches
        ' the text Standard w/ "D" Backplate. The same applies to the value assigned below.
        bProcessInstruction = CSRuleVariableValue(oRule, _
                                                   New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.BackendValue, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.QuestionSection, "Hardware", "Lock Type")) = "Standard w/ ""D"" Backplate"
        If bProcessInstruction = True Then
            ' -- Process instruction 5. "RuleString..."
            tmpString = "STD ""D"""     ' -- Insert static value into the temporary return variable.
            rc = tmpString     ' -- Set up the return value for the current instruction lookup in case the next instruction is not processed.
            ' -- Verify external function return conditions, if any.
            ' -- Insert function call into the bill of material history table.
            AddHistoryLogEntryStandardValueRule(70040, rc, AssemblyID, InstructionID, _
                                                 -1, -1, _
                                                 BomHistoryActions.Assign, BomHistoryTargets.Attribute, _
                                                 "STD ""D""")
        End If     ' -- Instruction 5 processed.

        ' -- Per instruction 6.
        oRule.SetMainProperties(70041, 0, 853, 0, 0, 0)

        bProcessInstruction = CSRuleVariableValue(oRule, _
                                                   New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.BackendValue, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.QuestionSection, "Hardware", "Lock Type")) = "Mortise One Point"
        If bProcessInstruction = True Then
            ' -- Process instruction 7. "RuleString..."
            tmpString = "Mortise 1PT"     ' -- Insert static value into the temporary return variable.
            rc = tmpString     ' -- Set up the return value for the current instruction lookup in case the next instruction is not processed.
            ' -- Verify external function return conditions, if any.
            ' -- Insert function call into the bill of material history table.
            AddHistoryLogEntryStandardValueRule(70041, rc, AssemblyID, InstructionID, _
                                                 -1, -1, _
                                                 BomHistoryActions.Assign, BomHistoryTargets.Attribute, _
                                                 "Mortise 1PT")
        End If     ' -- Instruction 7 processed.

        ' -- Per instruction 8.
        oRule.SetMainProperties(70042, 0, 853, 0, 0, 0)

        bProcessInstruction = CSRuleVariableValue(oRule, _
                                                   New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.BackendValue, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.QuestionSection, "Hardware", "Lock Type")) = "Mortise Two Point"
        If bProcessInstruction = True Then
            ' -- Process instruction 9. "RuleString..."
            tmpString = "Mortise 2PT"     ' -- Insert static value into the temporary return variable.
            rc = tmpString     ' -- Set up the return value for the current instruction lookup in case the next instruction is not processed.
            ' -- Verify external function return conditions, if any.
            ' -- Insert function call into the bill of material history table.
            AddHistoryLogEntryStandardValueRule(70042, rc, AssemblyID, InstructionID, _
                                                 -1, -1, _
                                                 BomHistoryActions.Assign, BomHistoryTargets.Attribute, _
                                                 "Mortise 2PT")
        End If     ' -- Instruction 9 processed.

        ' -- Per instruction 10.
        oRule.SetMainProperties(70036, 0, 853, 0, 0, 0)

        bProcessInstruction = CSRuleVariableValue(oRule, _
                                                   New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.BackendValue, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.QuestionSection, "Hardware", "Lock Type")) = "Level 40 Handle w/ Regular Backplate"
        If bProcessInstruction = True Then
            ' -- Process instruction 11. "RuleString..."
            tmpString = "L40"     ' -- Insert static value into the temporary return variable.
            rc = tmpString     ' -- Set up the return value for the current instruction lookup in case the next instruction is not processed.
            ' -- Verify external function return conditions, if any.
            ' -- Insert function call into the bill of material history table.
            AddHistoryLogEntryStandardValueRule(70036, rc, AssemblyID, InstructionID, _
                                                 -1, -1, _
                                                 BomHistoryActions.Assign, BomHistoryTargets.Attribute, _
                                                 "L40")
        End If     ' -- Instruction 11 processed.

        ' -- Per instruction 12.
        oRule.SetMainProperties(70037, 0, 853, 0, 0, 0)

        bProcessInstruction = CSRuleVariableValue(oRule, _
                                                   New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.BackendValue, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.QuestionSection, "Hardware", "Lock Type")) = "Level 40 Handle w/ ""D"" Backplate"
        If bProcessInstruction = True Then
            ' -- Process instruction 13. "RuleString..."
            tmpString = "L40 ""D"""     ' -- Insert static value into the temporary return variable.
            rc = tmpString     ' -- Set up the return value for the current instruction lookup in case the next instruction is not processed.
            ' -- Verify external function return conditions, if any.
            ' -- Insert function call into the bill of material history table.
            AddHistoryLogEntryStandardValueRule(70037, rc, AssemblyID, InstructionID, _
                                                 -1, -1, _
                                                 BomHistoryActions.Assign, BomHistoryTargets.Attribute, _
                                                 "L40 ""D""")
        End If     ' -- Instruction 13 processed.

        ' -- Per instruction 14.
        oRule.SetMainProperties(80474, 0, 853, 0, 0, 0)

        bProcessInstruction = CSRuleVariableValue(oRule, _
                                                   New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.BackendValue, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.QuestionSection, "Hardware", "Lock Type")) = "Lift & Slide Handle"
        If bProcessInstruction = True Then
            ' -- Process instruction 15. "RuleString..."
            tmpString = "Lift & Slide"     ' -- Insert static value into the temporary return variable.
            rc = tmpString     ' -- Set up the return value for the current instruction lookup in case the next instruction is not processed.
            ' -- Verify external function return conditions, if any.
            ' -- Insert function call into the bill of material history table.
            AddHistoryLogEntryStandardValueRule(80474, rc, AssemblyID, InstructionID, _
                                                 -1, -1, _
                                                 BomHistoryActions.Assign, BomHistoryTargets.Attribute, _
                                                 "Lift & Slide")
        End If     ' -- Instruction 15 processed.

        ' -- Per instruction 16.
        oRule.SetMainProperties(70038, 0, 853, 0, 0, 0)

        ' The keylock test does not depend on the lock type, so it runs even when no lock-type
        ' block matched.
        bProcessInstruction = CSRuleVariableValue(oRule, _
                                                  New RuleVariable("QV3_Hardware_KeyedOptionAnswer", RuleVariableTypes.BackendValue, winProps.QV3_Hardware_KeyedOptionAnswer, RuleSections.QuestionSection, "Hardware", "Keyed Option")) = "With Keylock"
        If bProcessInstruction = True Then
            ' -- Process instruction 17. "Merge..."
            tmpString = " + CLÉ"     ' -- Insert static value into the temporary return variable.
            ' The suffix is appended, not assigned, so it must stay after every lock-type block;
            ' moved earlier, a later assignment would drop it. For example, "Standard w/ ""D""
            ' Backplate" with "With Keylock" gives STD "D" + CLÉ, and with no matching lock type
            ' rc is still empty, giving just " + CLÉ".
            rc = rc & tmpString     ' -- Append the template value to the current rc variance.
            ' -- Verify external function return conditions, if any.
            ' -- Insert function call into the bill of material history table.
            AddHistoryLogEntryStandardValueRule(70038, rc, AssemblyID, InstructionID, _
                                                -1, -1, _
                                                BomHistoryActions.Merge, BomHistoryTargets.Attribute, _
                                                " + CLÉ")
        End If     ' -- Instruction 17 processed.

        ' The returned value reflects the last matching lock-type block plus the suffix, if any.
        Return rc

    End Function     ' -- GetWindowInstructionValue_Case853.


    ''' <summary>
    ''' Selects a data-driven sub-routine by lock type. Each sub-routine gets the current rc and
    ''' returns the new value. A lock type outside the four tested returns String.Empty.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case847(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'WinQues instruction line.

        ' -- Add local variables --
        Dim rc As String = String.Empty         ' -- Our function return value.
        Dim SourceGrille As AWindow = SourceWindow     ' -- A reference to the AWindow class that will be used for all SourceObject references.
        Dim SourceWrapping As MIREVELWrapping = Nothing     ' -- A reference to the MIREVELWrapping class that will be use for all ExistList lookup operations.
        Dim SourceGrilleapp As AGrilleApp = Nothing     ' -- A reference to the AGrilleApp class that will be used for all TargetApplication lookup operations.
        SourceWrapping = SourceGrille.ParentWrapping     ' -- Use the parent wrapping as essential functionality below.
        SourceGrilleapp = SourceGrille.Grilleapp     ' -- Use the related application as essential functionality below.

        Dim oRule As New BOMRule     ' -- Our rule object for all calls below that require a BOMRule.
        oRule.Window = SourceGrille     ' -- Instaniate the rule object with values.
        oRule.Wrapping = SourceWrapping     '    .
        oRule.GrilleApp = SourceGrilleapp     '    .

        Dim bProcessInstruction As Boolean     ' -- A boolean variable that temporarily holds the True/False result of a procedure call.
        Dim winProps As New WindowInfo_WNAIV847(SourceGrille)

        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)     ' -- Do the necessary initialization functionality.

        ' -- Per instruction 2.
        oRule.SetMainProperties(69969, 0, 0, 0, 0, 0)

        ' OrElse short-circuits, so the second lookup runs only when the answer is not "Standard
        ' w/ Regular Backplate". Both standard backplates share one sub-routine that handles them
        ' again separately.
        bProcessInstruction = (CSRuleVariableValue(oRule, _
                                                   New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.BackendValue, _
                                                                    winProps.QV2_Hardware_LockTypeAnswer, RuleSections.QuestionSection, "Hardware", "Lock Type")) = "Standard w/ Regular Backplate") _
                    OrElse (CSRuleVariableValue(oRule, _
                                             New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.BackendValue, _
                                                              winProps.QV2_Hardware_LockTypeAnswer, RuleSections.QuestionSection, "Hardware", "Lock Type")) = "Standard w/ ""D"" Backplate")     ' -- Prepare for our IF INSTR conditional statement.
        If bProcessInstruction = True Then
            ' -- Process instruction 3. "SFCase (data driven)..."
            rc = GetWindowInstructionValue_Case847_R69969(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If     ' -- Instruction 3 processed.

        ' -- Per instruction 4.
        oRule.SetMainProperties(69971, 0, 0, 0, 0, 0)

        bProcessInstruction = CSRuleVariableValue(oRule, _
                                                   New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.BackendValue, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.QuestionSection, "Hardware", "Lock Type")) = "Level 40 Handle w/ Regular Backplate"     ' -- Prepare for our IF INSTR conditional statement.
        ' Each test sets oRule's main properties first. Keep the ID passed to SetMainProperties
        ' paired with its own block when reordering.
        If bProcessInstruction = True Then
            ' -- Process instruction 5. "SFCase (data driven)..."
            rc = GetWindowInstructionValue_Case847_R69971(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If     ' -- Instruction 5 processed.

        ' -- Per instruction 6.
        oRule.SetMainProperties(69977, 0, 0, 0, 0, 0)

        bProcessInstruction = CSRuleVariableValue(oRule, _
                                                   New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.BackendValue, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.QuestionSection, "Hardware", "Lock Type")) = "Level 40 Handle w/ ""D"" Backplate"     ' -- Prepare for our IF INSTR conditional statement.
        If bProcessInstruction = True Then
            ' -- Process instruction 7. "SFCase (data driven)..."
            rc = GetWindowInstructionValue_Case847_R69977(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If     ' -- Instruction 7 processed.

        ' -- Per instruction 8.
        oRule.SetMainProperties(80469, 0, 0, 0, 0, 0)

        bProcessInstruction = CSRuleVariableValue(oRule, _
                                                   New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.BackendValue, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.QuestionSection, "Hardware", "Lock Type")) = "Lift & Slide Handle"     ' -- Prepare for our IF INSTR conditional statement.
        ' This block comes last, so if more than one test matched, its sub-routine's result would
        ' be the one returned.
        If bProcessInstruction = True Then
            ' -- Process instruction 9. "SFCase (data driven)..."
            rc = GetWindowInstructionValue_Case847_R80469(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If     ' -- Instruction 9 processed.

        ' Empty when none of the lock-type tests matched.
        Return rc

    End Function     ' -- GetWindowInstructionValue_Case847.


    ''' <summary>
    ''' Chooses the sheet-facings or the extruded-facings sub-routine by series ID 18, passing rc
    ''' through unchanged otherwise.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case847_R69969(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
                                                              ByVal oRule As BOMRule, _
                                                              ByVal winProps As WindowInfo_WNAIV847, _
                                                              ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' -- Inserted value for instruction 3. -->No = Sheet Facings-->
        If Not (winProps.iSeriesID = 18) Then     ' -- Prepare for our IF INSTR conditional statement.
            ' rc is passed ByVal and strings are immutable, so the sub-routine's result takes
            ' effect only because it is assigned back here. The same holds for every call that
            ' passes rc.
            rc = GetWindowInstructionValue_Case847_R82426(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If     ' -- Instruction 4 processed.

        ' -- Inserted value for instruction 5. -->Yes = Extruded Facings-->
        If winProps.iSeriesID = 18 Then     ' -- Prepare for our IF INSTR conditional statement.
            ' This test is the exact complement of the one above, so exactly one of the two series
            ' branches runs for any iSeriesID.
            rc = GetWindowInstructionValue_Case847_R82429(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If     ' -- Instruction 6 processed.


        Return rc
    End Function     ' -- GetWindowInstructionValue_Case847_R69969.


    ''' <summary>
    ''' Applies the standard-backplate sub-rules, then the keylock suffix. The suffix step reads
    ''' QV10_Hardware_KeyedOptionAnswer, not the QV3 answer used elsewhere.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case847_R82426(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
                                                              ByVal oRule As BOMRule, _
                                                              ByVal winProps As WindowInfo_WNAIV847, _
                                                              ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' -- Wingding Script Case (IDB) routine for Instruction 4. -->COMMON PART - VS ASSEMBLY Other Lock Type-->
        Dim tmpString As String = String.Empty     ' -- A temporary string variable used for various internal functionality.
        Dim bProcessInstruction As Boolean     ' -- A boolean variable that temporarily holds the True/False result of a procedure call.

        ' -- Per instruction 5.
        oRule.SetMainProperties(87381, 0, 0, 0, 0, 0)

        ' The two literals tested here are the ones the caller's OrElse test accepts. With the
        ' same answer, one of this block and the next applies.
        bProcessInstruction = CSRuleVariableValue(oRule, _
                                                   New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.BackendValue, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.QuestionSection, "Hardware", "Lock Type")) = "Standard w/ Regular Backplate"     ' -- Prepare for our IF INSTR conditional statement.
        If bProcessInstruction = True Then
            ' -- Process instruction 6. "SFCase (data driven)..."
            rc = GetWindowInstructionValue_Case847_R87381(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If     ' -- Instruction 6 processed.

        ' -- Per instruction 7.
        oRule.SetMainProperties(87386, 0, 0, 0, 0, 0)

        bProcessInstruction = CSRuleVariableValue(oRule, _
                                                   New RuleVariable("QV2_Hardware_LockTypeAnswer", RuleVariableTypes.BackendValue, winProps.QV2_Hardware_LockTypeAnswer, RuleSections.QuestionSection, "Hardware", "Lock Type")) = "Standard w/ ""D"" Backplate"     ' -- Prepare for our IF INSTR conditional statement.
        If bProcessInstruction = True Then
            ' -- Process instruction 8. "SFCase (data driven)..."
            rc = GetWindowInstructionValue_Case847_R87386(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If     ' -- Instruction 8 processed.

        ' -- Per instruction 9.
        oRule.SetMainProperties(82437, 0, 847, 0, 0, 0)

        ' The condition compares the lookup result directly without parentheses. Function
        ' invocation binds tighter than the equality test, so this is the same form as the
        ' parenthesized tests above.
        bProcessInstruction = CSRuleVariableValue(oRule, _
                                                   New RuleVariable("QV10_Hardware_KeyedOptionAnswer", RuleVariableTypes.BackendValue, winProps.QV10_Hardware_KeyedOptionAnswer, RuleSections.QuestionSection, "Hardware", "Keyed Option")) = "With Keylock"
        If bProcessInstruction = True Then
            ' -- Process instruction 10. "Merge..."
            tmpString = "KY"     ' -- Insert static value into the temporary return variable.
            ' "KY" is joined with no separator, for example "ABC" becomes "ABCKY". It comes after
            ' both lock-type sub-rules so that either one's result carries the suffix.
            rc = rc & tmpString     ' -- Append the template value to the current rc variance.

            ' -- Insert function call into the bill of material history table.
            AddHistoryLogEntryStandardValueRule(82437, rc, AssemblyID, InstructionID, _
                                                -1, -1, _
                                                BomHistoryActions.Merge, BomHistoryTargets.Attribute, _
                                                "KY")
        End If     ' -- Instruction 11 processed.

        ' Returns rc unchanged when neither lock type nor keylock matched.
        Return rc

    End Function     ' -- GetWindowInstructionValue_Case847_R82426.


#End Region     ' -- Window Script Rule Instruction Value Action Functions.
#End Region     ' -- Window Worksheet Lookup Functions.
#End Region     ' -- Script generated worksheet lookup functions.

End Class     ' -- GeneratedScript_BillOfMaterials.
