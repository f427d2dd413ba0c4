' Builds instruction text for window case 772 by joining values read from other assembly
' instructions, with one rule in each private function. Each function takes the text built so far
' in rc, appends a looked-up value and usually a single space, logs each step through the history
' helpers, and returns the longer string. rc is passed ByVal, so the caller must carry the
' returned value into the next rule. Most functions read a "Slider Attachment" instruction of the
' current assembly with no condition. Two depend on the unit type answer in winProps, evaluated
' through oRule: R67325 forwards to R75994, and R73766 reads a handle height code from the unit.
Imports System
Imports ZALDETIA.DataLayer
Imports ZALDETIA.BusinessLayer

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
#Region "WINDOW RULES"

    'Case 772
    Private Function GetWindowInstructionValue_Case772_R67313(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV772, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        ' results only holds the piece being appended at each step. The function returns rc, not
        ' results.
        Dim results As String = String.Empty
        ' bFlag starts True and nothing changes it, so the block below runs on every call. oRule
        ' and winProps are not read in this function.
        Dim bFlag As Boolean = True
        'I/R (188) Slider Attachment - Footlock (FOOTLOCK1) 'NONCS-8045'
        If bFlag Then
            ' Reads the value of the "Slider Attachment - Footlock" instruction on the current
            ' assembly through the base class helper, using the lookup attributes the caller
            ' supplied in oAttributes.
            results = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Attachment - Footlock")
            ' The value is appended before the history call, so the log entry below receives rc
            ' with this value already included. For example, an incoming rc of "A " and a lookup
            ' result of "FL" give "A FL".
            rc &= results
            ' Records the lookup step with its source ("Current Assembly") and instruction name,
            ' together with the current rc, AssemblyID and InstructionID. This lets the log show
            ' which instruction produced which part of the text.
            Me.AddHistoryLogEntryVirtualFunctionRule(67928, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Attachment - Footlock")
            ' A fixed single space follows every looked-up value, which keeps it apart from
            ' whatever the next rule appends.
            results = " "
            ' Continuing the example, "A FL" becomes "A FL ". If the lookup returned an empty
            ' string, rc would still gain the space.
            rc &= results
            ' Logs the fixed-space step as a standard value rule, again passing rc after the
            ' append. Its first argument differs from the lookup entry's, so the two steps are
            ' logged separately.
            Me.AddHistoryLogEntryStandardValueRule(67321, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, " ")
        End If
        ' Starting from an empty rc with a lookup result of "FL", the caller gets back "FL ".
        Return rc
    End Function

    'Case 772
    Private Function GetWindowInstructionValue_Case772_R67316(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV772, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim results As String = String.Empty
        Dim bFlag As Boolean = True
        'I/R (262) Slider Attachment - Security Bar (SECURITY BAR1) 'NONCS-8045'
        If bFlag Then
            ' Same lookup-then-space pattern as the Footlock rule, here reading the "Security Bar"
            ' attachment instruction of the current assembly.
            results = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Attachment - Security Bar")
            rc &= results
            Me.AddHistoryLogEntryVirtualFunctionRule(67930, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Attachment - Security Bar")
            results = " "
            rc &= results
            ' The space step is logged after the lookup step, so the two entries appear in the
            ' order their text was added to rc.
            Me.AddHistoryLogEntryStandardValueRule(67322, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, " ")
        End If
        Return rc
    End Function

    'Case 772
    Private Function GetWindowInstructionValue_Case772_R67318(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV772, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim results As String = String.Empty
        Dim bFlag As Boolean = True
        'I/R (259) Slider Attachment - Key Lock (KEY LOCK 1) 'NONCS-8045'
        If bFlag Then
            ' Reads the "Key Lock" attachment value and appends it unconditionally, since bFlag is
            ' never cleared.
            results = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Attachment - Key Lock")
            rc &= results
            Me.AddHistoryLogEntryVirtualFunctionRule(67934, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Attachment - Key Lock")
            results = " "
            rc &= results
            ' Logged with the same history action and target as the lookup entry, but as a
            ' standard value rule carrying the literal " ".
            Me.AddHistoryLogEntryStandardValueRule(67323, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, " ")
        End If
        Return rc
    End Function

    'Case 772
    Private Function GetWindowInstructionValue_Case772_R74193(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV772, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim results As String = String.Empty
        Dim bFlag As Boolean = True
        'I/R (328) Slider Attachment - Keyed Alike (KEYALIKE1) 'NONCS-8045'
        If bFlag Then
            ' Reads the "Keyed Alike" attachment value. The result is appended as returned, with
            ' no trimming or validation.
            results = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Attachment - Keyed Alike")
            rc &= results
            Me.AddHistoryLogEntryVirtualFunctionRule(74190, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Attachment - Keyed Alike")
            results = " "
            rc &= results
            ' Records the trailing-space step. After this point rc always ends in a space when the
            ' function returns.
            Me.AddHistoryLogEntryStandardValueRule(74191, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, " ")
        End If
        Return rc
    End Function

    'Case 772
    Private Function GetWindowInstructionValue_Case772_R67325(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV772, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        ' Sets oRule's main properties before oRule is passed to CSRuleVariableValue below, so the
        ' condition is evaluated with oRule in this state. Here the first value is 75994 and the
        ' rest are 0, while R73766 passes 772 as the third value.
        oRule.SetMainProperties(75994, 0, 0, 0, 0, 0)
        ' Wraps the unit type answer from winProps in a value-type RuleVariable for the unit
        ' section and compares the evaluated text with "Brickmould". bFlag is True for any other
        ' answer: "Screen Only" gives True and "Brickmould" gives False.
        Dim bFlag As Boolean = Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Value, winProps.QV2_UnitType_UnitTypeAnswer, RuleSections.Unit, "Unit Type", "Unit Type")) = "Brickmould") 'Replace with Template (Unit/Fini) A4
        If bFlag Then
            ' In this file, R75994 is reached only from here. Its result replaces rc, so for a
            ' Brickmould unit rc is returned exactly as received, and neither the D Backplate
            ' value nor its space is added.
            rc = GetWindowInstructionValue_Case772_R75994(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        ' When the condition fails, no history entry is written, because only R75994 logs
        ' anything.
        Return rc
    End Function

    'Case 772
    Private Function GetWindowInstructionValue_Case772_R75994(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV772, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        ' Performs no unit-type check of its own and relies on R67325 having already ruled out
        ' "Brickmould" before calling it.
        Dim results As String = String.Empty
        Dim bFlag As Boolean = True
        'I/R (702) Slider Attachment - D Backplate (D FIN1) 'NONCS-8045'
        If bFlag Then
            ' Reads the "D Backplate" attachment value. For example, an incoming rc of "X " and a
            ' lookup of "DB" end as "X DB ".
            results = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Attachment - D Backplate")
            rc &= results
            Me.AddHistoryLogEntryVirtualFunctionRule(67939, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Attachment - D Backplate")
            results = " "
            rc &= results
            Me.AddHistoryLogEntryStandardValueRule(67328, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, " ")
        End If
        Return rc
    End Function

    'Case 772
    Private Function GetWindowInstructionValue_Case772_R67331(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV772, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim results As String = String.Empty
        Dim bFlag As Boolean = True
        'I/R (1124) Slider Attachment - Mortise Handle (-MM1) 'NONCS-8045'
        If bFlag Then
            ' Reads the "Mortise Handle" attachment value from the current assembly and appends it
            ' to rc.
            results = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Attachment - Mortise Handle")
            rc &= results
            Me.AddHistoryLogEntryVirtualFunctionRule(67950, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Attachment - Mortise Handle")
            results = " "
            rc &= results
            ' Logs the fixed space after the mortise handle value, which keeps rc space-terminated
            ' for the next rule.
            Me.AddHistoryLogEntryStandardValueRule(67341, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, " ")
        End If
        Return rc
    End Function

    'Case 772
    Private Function GetWindowInstructionValue_Case772_R73437(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV772, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim results As String = String.Empty
        Dim bFlag As Boolean = True
        'I/R (746) Slider Attachment - Screen Handle (SH-1) 'NONCS-8045'
        If bFlag Then
            ' Reads the "Screen Handle" attachment value. Like most rules here, the result does
            ' not depend on the unit type.
            results = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Attachment - Screen Handle")
            rc &= results
            Me.AddHistoryLogEntryVirtualFunctionRule(73436, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Attachment - Screen Handle")
            results = " "
            rc &= results
            ' The space is appended and logged even when the screen handle lookup contributed
            ' nothing.
            Me.AddHistoryLogEntryStandardValueRule(73438, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, " ")
        End If
        Return rc
    End Function

    'Case 772
    Private Function GetWindowInstructionValue_Case772_R67343(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV772, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim results As String = String.Empty
        Dim bFlag As Boolean = True
        'I/R (1604) Slider Attachment - Frame Extension (FX1) 'NONCS-8045'
        If bFlag Then
            ' Reads the "Frame Extension" attachment value for the current assembly.
            results = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Attachment - Frame Extension")
            rc &= results
            Me.AddHistoryLogEntryVirtualFunctionRule(67961, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Attachment - Frame Extension")
            results = " "
            rc &= results
            ' Standard-value log for the separating space that follows the frame extension value.
            Me.AddHistoryLogEntryStandardValueRule(67344, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, " ")
        End If
        Return rc
    End Function

    'Case 772
    Private Function GetWindowInstructionValue_Case772_R67352(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV772, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim results As String = String.Empty
        Dim bFlag As Boolean = True
        'I/R (2274) Slider Attachment - Brickmould (SBRMOLD) 'NONCS-8045'
        If bFlag Then
            ' Reads the "Brickmould" attachment instruction. Unlike R67325 and R73766, this rule
            ' does not test whether the unit type itself is "Brickmould".
            results = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Attachment - Brickmould")
            rc &= results
            Me.AddHistoryLogEntryVirtualFunctionRule(67972, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Attachment - Brickmould")
            results = " "
            rc &= results
            ' Logs the trailing space. rc grows by the lookup length plus one.
            Me.AddHistoryLogEntryStandardValueRule(67353, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, " ")
        End If
        Return rc
    End Function

    'Case 772
    Private Function GetWindowInstructionValue_Case772_R72637(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV772, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim results As String = String.Empty
        Dim bFlag As Boolean = True
        'I/R (2585) Slider Attachment - Sill Protector (SLLPRT1) 'NONCS-8045'
        If bFlag Then
            ' Reads the "Sill Protector" attachment value and appends it to rc.
            results = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Attachment - Sill Protector")
            rc &= results
            Me.AddHistoryLogEntryVirtualFunctionRule(72636, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Attachment - Sill Protector")
            results = " "
            rc &= results
            ' Records the space step for the sill protector rule.
            Me.AddHistoryLogEntryStandardValueRule(72638, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, " ")
        End If
        Return rc
    End Function

    'Case 772
    Private Function GetWindowInstructionValue_Case772_R67364(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV772, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim results As String = String.Empty
        Dim bFlag As Boolean = True
        'I/R (3207) Slider Attachment - Interior J-Trim (IJT1) 'NONCS-8045'
        If bFlag Then
            ' Reads the "Interior J-Trim" attachment value from the current assembly.
            results = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Attachment - Interior J-Trim")
            rc &= results
            Me.AddHistoryLogEntryVirtualFunctionRule(67977, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Attachment - Interior J-Trim")
            results = " "
            rc &= results
            ' The space step is logged with rc already updated, matching the order used in the
            ' other rules.
            Me.AddHistoryLogEntryStandardValueRule(67365, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, " ")
        End If
        Return rc
    End Function

    'Case 772
    Private Function GetWindowInstructionValue_Case772_R72748(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV772, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim results As String = String.Empty
        Dim bFlag As Boolean = True
        'I/R (4479) Slider Attachment - SDL (SDL-PLAT) 'NONCS-8045'
        If bFlag Then
            ' Reads the "SDL" attachment value and appends it to the text.
            results = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Attachment - SDL")
            rc &= results
            Me.AddHistoryLogEntryVirtualFunctionRule(72747, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Attachment - SDL")
            results = " "
            rc &= results
            ' Logs the separating space after the SDL value.
            Me.AddHistoryLogEntryStandardValueRule(72749, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, " ")
        End If
        Return rc
    End Function

    'Case 772
    Private Function GetWindowInstructionValue_Case772_R72241(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV772, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim results As String = String.Empty
        Dim bFlag As Boolean = True
        'I/R (4677) Slider Attachment - Painted Grills (GRILLS1) 'NONCS-8045'
        If bFlag Then
            ' Reads the "Painted Grills" attachment value. The lookup goes through oAttributes, so
            ' the value depends on the assembly context the caller set up.
            results = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Attachment - Painted Grills")
            rc &= results
            Me.AddHistoryLogEntryVirtualFunctionRule(72239, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Attachment - Painted Grills")
            results = " "
            rc &= results
            ' Records the trailing space for the painted grills rule.
            Me.AddHistoryLogEntryStandardValueRule(72240, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, " ")
        End If
        Return rc
    End Function

    'Case 772
    Private Function GetWindowInstructionValue_Case772_R72244(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV772, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim results As String = String.Empty
        Dim bFlag As Boolean = True
        'I/R (4679) Slider Attachment - Painting (PAINT) 'NONCS-8045'
        If bFlag Then
            ' Reads the "Painting" attachment value from the current assembly.
            results = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Attachment - Painting")
            rc &= results
            Me.AddHistoryLogEntryVirtualFunctionRule(72242, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Attachment - Painting")
            results = " "
            rc &= results
            ' Standard-value log for the space that follows the painting value.
            Me.AddHistoryLogEntryStandardValueRule(72243, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, " ")
        End If
        Return rc
    End Function

    'Case 772
    Private Function GetWindowInstructionValue_Case772_R74067(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV772, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim results As String = String.Empty
        Dim bFlag As Boolean = True
        'I/R (5358) Slider Attachment - Hardware Required (HW) 'NONCS-8045'
        If bFlag Then
            ' Reads the "Hardware Required" attachment value and appends it unconditionally.
            results = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Attachment - Hardware Required")
            rc &= results
            Me.AddHistoryLogEntryVirtualFunctionRule(74065, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Attachment - Hardware Required")
            results = " "
            rc &= results
            ' Logs the space step. With an incoming rc of "" and a lookup of "HW", the return is
            ' "HW ".
            Me.AddHistoryLogEntryStandardValueRule(74066, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, " ")
        End If
        Return rc
    End Function

    'Case 772
    Private Function GetWindowInstructionValue_Case772_R73766(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV772, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim results As String = String.Empty
        ' Prepares oRule for the first of two independent conditions in this rule. The first value
        ' matches the history entry written inside the first block.
        oRule.SetMainProperties(73764, 0, 772, 0, 0, 0)
        ' First test: the unit type must not be "Brickmould".
        Dim bFlag As Boolean = Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Value, winProps.QV2_UnitType_UnitTypeAnswer, RuleSections.Unit, "Unit Type", "Unit Type")) = "Brickmould") 'Replace with Template (Unit/Fini) A6
        ' AndAlso short-circuits, so for a Brickmould answer the second evaluation is not made.
        ' Together the two tests let the handle height code through only when the unit type is
        ' neither "Brickmould" nor "Screen Only".
        bFlag = bFlag AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Value, winProps.QV2_UnitType_UnitTypeAnswer, RuleSections.Unit, "Unit Type", "Unit Type")) = "Screen Only")
        If bFlag Then
            ' This is the only rule here that reads from "Unit" rather than "Current Assembly". It
            ' fetches the "Slider Handle Height Code" value.
            results = GetOtherAssemblyInstructionValue(oAttributes, "Unit", "Slider Handle Height Code")
            rc &= results
            ' No space is added inside this block, so the code is followed directly by the space
            ' from the second block when that block runs.
            Me.AddHistoryLogEntryVirtualFunctionRule(73764, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Unit", "Slider Handle Height Code")
        End If
        ' Sets oRule again before the second condition is evaluated. The first value changes to
        ' match the second block's own history entry.
        oRule.SetMainProperties(73765, 0, 772, 0, 0, 0)
        ' bFlag is reassigned rather than combined with the earlier result, so the space depends
        ' only on the Brickmould test. With "Screen Only", rc gains just " ". With "Brickmould",
        ' rc is unchanged. With any other answer, rc gains the code followed by " ".
        bFlag = Not (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.Value, winProps.QV2_UnitType_UnitTypeAnswer, RuleSections.Unit, "Unit Type", "Unit Type")) = "Brickmould") 'Replace with Template (Unit/Fini) A9
        If bFlag Then
            results = " "
            rc &= results
            ' Logged only when the space is actually appended, so a Brickmould unit leaves no
            ' history entry from this rule.
            Me.AddHistoryLogEntryStandardValueRule(73765, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, " ")
        End If
        ' The returned rc reflects both conditions, as in the cases traced above.
        Return rc
    End Function

    'Case 772
    Private Function GetWindowInstructionValue_Case772_R75038(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV772, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim results As String = String.Empty
        Dim bFlag As Boolean = True
        'I/R (5484) Slider Attachment - Handle Installation (ASBL-20) 'NONCS-8045'
        If bFlag Then
            ' Reads the "Handle Installation" attachment value from the current assembly.
            results = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Attachment - Handle Installation")
            rc &= results
            Me.AddHistoryLogEntryVirtualFunctionRule(75039, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Attachment - Handle Installation")
            results = " "
            rc &= results
            ' Logs the separating space after the handle installation value.
            Me.AddHistoryLogEntryStandardValueRule(75037, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, " ")
        End If
        Return rc
    End Function

    'Case 772
    Private Function GetWindowInstructionValue_Case772_R75035(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV772, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim results As String = String.Empty
        Dim bFlag As Boolean = True
        'I/R (5486) Slider Attachment - Glazing Vinyl (GLZVINYL) 'NONCS-8045'
        If bFlag Then
            ' Reads the "Glazing Vinyl" attachment value. Unlike the neighbouring rules, only this
            ' value is appended, with no trailing space.
            results = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Attachment - Glazing Vinyl")
            rc &= results
            ' This is the only history entry for this rule. rc is returned ending with the
            ' looked-up value itself, so "A " and "GV" give "A GV".
            Me.AddHistoryLogEntryVirtualFunctionRule(75034, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Attachment - Glazing Vinyl")
        End If
        Return rc
    End Function

    'Case 772
    Private Function GetWindowInstructionValue_Case772_R73442(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV772, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim results As String = String.Empty
        Dim bFlag As Boolean = True
        'I/R (5060) Slider Attachment - Toplite (TL) 'NONCS-8045'
        If bFlag Then
            ' Reads the "Toplite" attachment value and appends it to rc.
            results = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slider Attachment - Toplite")
            rc &= results
            Me.AddHistoryLogEntryVirtualFunctionRule(72255, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, "Get Other Assembly Instruction Value", "Current Assembly", "Slider Attachment - Toplite")
            results = " "
            rc &= results
            ' Logs the trailing space after the toplite value. Its first argument is unrelated to
            ' that of the lookup entry above, and the two calls are made separately.
            Me.AddHistoryLogEntryStandardValueRule(73443, rc, AssemblyID, InstructionID, -1, -1, BOMHistoryActions.GetOtherAssemblyInstructValue, BOMHistoryTargets.Instruction, " ")
        End If
        Return rc
    End Function

#End Region

End Class
