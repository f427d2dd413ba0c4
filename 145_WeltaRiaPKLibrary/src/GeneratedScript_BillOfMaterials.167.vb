' Computes bill-of-materials instruction text for window assemblies. Each Case function is the
' entry point for one instruction value: it builds a BOMRule context and a property snapshot from
' the source window, then either computes the value itself or passes a running result string (rc)
' through nested _R rule functions. Each rule function either replaces rc, appends a suffix to it,
' or does arithmetic on it, and returns the new string to its caller. Each change is written to
' the history log with its rule ID and action, so the log follows the order in which rules fired.
' Custom conditions are cached on the winProps object through paired CFNotSet and CF fields.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials


#Region "Generated WindowInstruction Value rules"
    'As you create more virtual functions in the BOM, make sure you do 'static' error checking.  Do NOT put this error checking
    'in the worksheet you use to generate this code.  Put it in the actual generated code.
    'The worksheet rules answer is a single string that includes the rule value (if any) the history information.
    'The history information is a list of Lookup IDs, history overrides, rule values, assembly IDs and instruction IDs. 

    Private Function GetWindowInstructionValue_Case801_R70605(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV801, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Subtracts the current assembly's Glass Width and then its Glass Height from the incoming
        ' rc. For example, rc "30" with width "10" and height "5" gives "20" after the first step
        ' and "15" after the second. Each step follows the same three-way parse rule, and each
        ' step is logged with the rc value it produced.
        Dim sElementValue As String = String.Empty
        'Instruction Value WNAIV801 = Get Other Assembly Instruction Value
        'Assembly Name = Current Assembly
        'Instruction Name =
        'Other Assembly ID =
        'Referenced Instruction ID =
        Dim dElement1 As Single = 0
        Dim dElement2 As Single = 0
        Dim bIsValid As Boolean = True
        If bIsValid Then
            ' Get the value of the referenced instruction
            sElementValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Width")
            ' The referenced value is parsed only when rc itself parses as a Single. If rc is
            ' non-numeric and non-empty, it passes through unchanged. If rc is empty, it becomes
            ' the formatted m_sError text.
            If Me.FormatAsSingle(rc, dElement1) Then
                If Me.FormatAsSingle(sElementValue, dElement2) Then
                    dElement1 -= dElement2
                    rc = Me.SingleToString(dElement1)
                Else
                    ' When the referenced instruction value is not numeric, it replaces rc
                    ' outright instead of being subtracted.
                    rc = sElementValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "70602", "subtract from")
            End If
            ' The history entry is written on every path, including the error and pass-through
            ' paths, and records rc as it stands after the step.
            AddHistoryLogEntryVirtualFunctionRule(70602, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaSubtractFrom, BomHistoryTargets.bhtInstructionText, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Width")
            ' Get the value of the referenced instruction
            sElementValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Height")
            ' The second subtraction works on the output of the first. If the first step left
            ' non-numeric text in rc, this parse fails, and since rc is not empty, that text is
            ' returned unchanged.
            If Me.FormatAsSingle(rc, dElement1) Then
                If Me.FormatAsSingle(sElementValue, dElement2) Then
                    dElement1 -= dElement2
                    rc = Me.SingleToString(dElement1)
                Else
                    rc = sElementValue
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "70603", "subtract from")
            End If
            AddHistoryLogEntryVirtualFunctionRule(70603, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaSubtractFrom, BomHistoryTargets.bhtInstructionText, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Height")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Entry point for instruction value 957. It returns an empty string unless the unit type
    ''' answer is exactly "Glass Only". Only in that case does the chain R73139 → R73140 run.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case957(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sInstructionValue As String = String.Empty
        Dim window As WeltaRia.AWindow = SourceWindow
        Dim wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim grilleApp As WeltaRia.AGrilleApp = Nothing
        wrapping = window.ParentWrapping
        grilleApp = window.Grilleapp
        Dim oRule As New BOMRule()
        oRule.Window = window
        oRule.Wrapping = wrapping
        oRule.GrilleApp = grilleApp
        ' The WindowInfo_WNAIV957 snapshot is shared by every rule function in this chain. This
        ' lets a custom condition that one function evaluates be reused by another.
        Dim winProps As WindowInfo_WNAIV957 = New WindowInfo_WNAIV957(window)
        'Instruction Value WNAIV957 = Set to 'Glass Only' Base Color Value
        'Assembly Name = *
        'Instruction Name =
        'Other Assembly ID =
        'Referenced Instruction ID =
        Dim oAttributes As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' Tags oRule with rule 73139 before the question lookup below reads its answer through
        ' this rule object.
        oRule.SetMainProperties(73139, 0, 0, 0, 0, 0)
        ' Uses plain string equality, so only an answer equal to "Glass Only" qualifies; a
        ' substring match is not enough.
        Dim bIsValid As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", RuleVariableTypes.rvtQuestion, winProps.QV2_UnitType_UnitTypeAnswer, RuleSections.rsItem, "Unit Type", "Unit Type")) = "Glass Only"
        If (bIsValid) Then ' take first subroutine
            sInstructionValue = GetWindowInstructionValue_Case957_R73139(AssemblyID, InstructionID, sInstructionValue, oRule, winProps, oAttributes)
        End If
        Return sInstructionValue
    End Function
    Private Function GetWindowInstructionValue_Case957_R73139(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV957, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Restricts the glazing code to series 1 and series 18. Any other series returns rc
        ' unchanged, which here is the empty string passed in by Case957.
        Dim bIsValid = winProps.iSeriesID = 1 OrElse winProps.iSeriesID = 18
        If (bIsValid) Then ' take first subroutine
            rc = GetWindowInstructionValue_Case957_R73140(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Replaces rc with the base code "-GLZ", then appends a colour suffix chosen by series. For
    ''' example, series 18 with a Black vinyl colour gives "-GLZBK".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case957_R73140(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV957, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sElementValue As String = String.Empty
        'Instruction Value Rule - Set to static value card group
        'Assembly Name = *
        'Instruction Name =
        'Other Assembly ID =
        'Referenced Instruction ID =
        Dim bIsValid As Boolean = True
        If bIsValid Then
            sElementValue = "-GLZ"
            rc = sElementValue
            ' Logged as a replacement, because whatever rc held before is discarded at this point.
            AddHistoryLogEntryStandardValueRule(73138, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaReplace, BomHistoryTargets.bhtInstructionText, "-GLZ")
        End If
        ' The series 1 and series 18 tests exclude each other, so at most one of the two suffix
        ' routines runs for a given window.
        bIsValid = winProps.iSeriesID = 1
        If (bIsValid) Then ' take first subroutine
            rc = GetWindowInstructionValue_Case957_R84830(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        bIsValid = winProps.iSeriesID = 18
        If (bIsValid) Then ' take first subroutine
            rc = GetWindowInstructionValue_Case957_R84833(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Series 1 suffix logic. It appends "WH" for a White aluminium colour and "BK" for a Brown
    ''' one. Each colour is checked on the exterior side first and the interior side second. The two
    ''' colour blocks run independently, so both suffixes can be appended, for example "-GLZWHBK".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case957_R84830(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV957, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sElementValue As String = String.Empty
        'Instruction Value Rule - Set to static value card group
        'Assembly Name = *
        'Instruction Name =
        'Other Assembly ID =
        'Referenced Instruction ID =
        oRule.SetMainProperties(73141, 0, 957, 0, 0, 0)
        ' IndexOf with InvariantCultureIgnoreCase matches "White" anywhere in the answer and in
        ' any case, so an answer such as "Bright WHITE" also qualifies. The IsNullOrEmpty test
        ' runs first so IndexOf is never called on a null answer.
        Dim bIsValid As Boolean = Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.rvtQuestion, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.rsItem, "Base Color", "Exterior Aluminum Base Color"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.rvtQuestion, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.rsItem, "Base Color", "Exterior Aluminum Base Color")).IndexOf("White", StringComparison.InvariantCultureIgnoreCase) >= 0
        If (bIsValid) Then
            ' Evaluates the custom condition only while its NotSet flag is still set. After that,
            ' the stored result on winProps is reused, including by the Brown check below.
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            ' A White exterior answer qualifies only if the custom condition also holds; otherwise
            ' the interior side is tried next.
            bIsValid = winProps.CF_DoesAssemblyNameContainExteriorRow
        End If
        ' The interior side is consulted only when the exterior test failed for either reason: the
        ' colour did not match, or the condition was false.
        If (Not bIsValid) Then
            bIsValid = Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.rvtQuestion, winProps.QV5_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.rsItem, "Base Color", "Interior Aluminum Base Color"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.rvtQuestion, winProps.QV5_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.rsItem, "Base Color", "Interior Aluminum Base Color")).IndexOf("White", StringComparison.InvariantCultureIgnoreCase) >= 0
            If (bIsValid) Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bIsValid = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        If (bIsValid) Then
            sElementValue = "WH"
            rc += sElementValue
            ' bhaBothAdd marks that the suffix was appended to rc, not that rc was replaced.
            AddHistoryLogEntryStandardValueRule(73141, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaBothAdd, BomHistoryTargets.bhtInstructionText, "WH")
        End If
        ' Re-tags oRule with rule 73143 so the Brown lookups below are attributed to that rule and
        ' not to 73141.
        oRule.SetMainProperties(73143, 0, 957, 0, 0, 0)
        bIsValid = Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.rvtQuestion, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.rsItem, "Base Color", "Exterior Aluminum Base Color"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.rvtQuestion, winProps.QV4_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.rsItem, "Base Color", "Exterior Aluminum Base Color")).IndexOf("Brown", StringComparison.InvariantCultureIgnoreCase) >= 0
        If (bIsValid) Then
            ' If the White check already evaluated this condition, the cached value is used and
            ' CustomCondition is not called again.
            If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
                winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
            End If
            bIsValid = winProps.CF_DoesAssemblyNameContainExteriorRow
        End If
        If (Not bIsValid) Then
            ' Same interior fallback as for White, but testing for the "Brown" substring instead.
            bIsValid = Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.rvtQuestion, winProps.QV5_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.rsItem, "Base Color", "Interior Aluminum Base Color"))) AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.rvtQuestion, winProps.QV5_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.rsItem, "Base Color", "Interior Aluminum Base Color")).IndexOf("Brown", StringComparison.InvariantCultureIgnoreCase) >= 0
            If (bIsValid) Then
                If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
                    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
                End If
                bIsValid = winProps.CF_DoesAssemblyNameContainInteriorRow
            End If
        End If
        If (bIsValid) Then
            sElementValue = "BK"
            ' A Brown match appends "BK" after any "WH" already added above. Order matters: the
            ' White block runs first, so a window matching both ends with "WHBK".
            rc += sElementValue
            AddHistoryLogEntryStandardValueRule(73143, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaBothAdd, BomHistoryTargets.bhtInstructionText, "BK")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Series 18 suffix logic, based on the glazing vinyl colour answer. Both tests compare the
    ''' same answer for exact equality, so at most one of "WH" or "BK" is appended.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case957_R84833(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV957, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim sElementValue As String = String.Empty
        'Instruction Value Rule - Set to static value card group
        'Assembly Name = *
        'Instruction Name =
        'Other Assembly ID =
        'Referenced Instruction ID =
        oRule.SetMainProperties(84832, 0, 957, 0, 0, 0)
        ' Exact equality is used here, unlike the series 1 routine's case-insensitive substring
        ' search. An answer such as "White Textured" therefore adds nothing.
        Dim bIsValid As Boolean = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_GlazingVinylColorAnswer", RuleVariableTypes.rvtQuestion, winProps.QV7_ColorFinish_GlazingVinylColorAnswer, RuleSections.rsItem, "Color / Finish", "Glazing Vinyl Color")) = ("White")
        If (bIsValid) Then
            sElementValue = "WH"
            rc += sElementValue
            AddHistoryLogEntryStandardValueRule(84832, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaBothAdd, BomHistoryTargets.bhtInstructionText, "WH")
        End If
        ' Re-tags oRule with rule 84831 before the Black lookup.
        oRule.SetMainProperties(84831, 0, 957, 0, 0, 0)
        bIsValid = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_GlazingVinylColorAnswer", RuleVariableTypes.rvtQuestion, winProps.QV7_ColorFinish_GlazingVinylColorAnswer, RuleSections.rsItem, "Color / Finish", "Glazing Vinyl Color")) = ("Black")
        If (bIsValid) Then
            sElementValue = "BK"
            rc += sElementValue
            AddHistoryLogEntryStandardValueRule(84831, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaBothAdd, BomHistoryTargets.bhtInstructionText, "BK")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Entry point for instruction value 577: takes the current assembly's Glass Height and adds 1.
    ''' For example, "36.5" becomes "37.5". An empty height produces the m_sError text with rule
    ''' 47089. A non-numeric, non-empty height passes through as raw text.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case577(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sInstructionValue As String = String.Empty
        Dim window As WeltaRia.AWindow = SourceWindow
        Dim wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim grilleApp As WeltaRia.AGrilleApp = Nothing
        wrapping = window.ParentWrapping
        grilleApp = window.Grilleapp
        Dim oRule As New BOMRule()
        oRule.Window = window
        oRule.Wrapping = wrapping
        oRule.GrilleApp = grilleApp
        Dim sElementValue As String = String.Empty
        Dim dElement1 As Single = 0
        Dim dElement2 As Single = 0
        Dim oAttributes As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        'Instruction Value WNAIV1 = Get Other Assembly Instruction Value
        'Assembly Name = Current Assembly
        'Instruction Name =
        'Other Assembly ID =
        'Referenced Instruction ID =
        Dim bIsValid As Boolean = True
        If bIsValid Then
            ' Get the value of the referenced instruction
            sElementValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Height")
            sInstructionValue = sElementValue
            ' The fetched height is logged as a replacement before the addition, so the history
            ' shows both the raw value and the adjusted one.
            AddHistoryLogEntryVirtualFunctionRule(47081, sInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaReplace, BomHistoryTargets.bhtInstructionText, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Height")
            sElementValue = "1"
            ' Same parse rules as the subtraction steps: numeric input is adjusted, empty input
            ' becomes an error message, and other text is left as is.
            If Me.FormatAsSingle(sInstructionValue, dElement1) Then
                If Me.FormatAsSingle(sElementValue, dElement2) Then
                    dElement1 += dElement2
                    sInstructionValue = Me.SingleToString(dElement1)
                Else
                    sInstructionValue = sElementValue
                End If
            ElseIf sInstructionValue.Length = 0 Then
                sInstructionValue = String.Format(m_sError, "47089", "add to")
            End If
            ' Logged on every path under rule 47089 as an add, with the final value.
            AddHistoryLogEntryStandardValueRule(47089, sInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaAdd, BomHistoryTargets.bhtInstructionText, "1")
        End If
        Return sInstructionValue
    End Function
    ''' <summary>
    ''' Entry point for instruction value 576, the width counterpart of Case577. It returns the
    ''' current assembly's Glass Width plus 1, and rule 47093 is used in the error text and the
    ''' history entry.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case576(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sInstructionValue As String = String.Empty
        Dim window As WeltaRia.AWindow = SourceWindow
        Dim wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim grilleApp As WeltaRia.AGrilleApp = Nothing
        wrapping = window.ParentWrapping
        grilleApp = window.Grilleapp
        Dim oRule As New BOMRule()
        oRule.Window = window
        oRule.Wrapping = wrapping
        oRule.GrilleApp = grilleApp
        Dim sElementValue As String = String.Empty
        Dim dElement1 As Single = 0
        Dim dElement2 As Single = 0
        Dim oAttributes As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        'Instruction Value WNAIV1 = Get Other Assembly Instruction Value
        'Assembly Name = Current Assembly
        'Instruction Name =
        'Other Assembly ID =
        'Referenced Instruction ID =
        Dim bIsValid As Boolean = True
        If bIsValid Then
            ' Get the value of the referenced instruction
            sElementValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Width")
            sInstructionValue = sElementValue
            AddHistoryLogEntryVirtualFunctionRule(47088, sInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaReplace, BomHistoryTargets.bhtInstructionText, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Width")
            sElementValue = "1"
            If Me.FormatAsSingle(sInstructionValue, dElement1) Then
                If Me.FormatAsSingle(sElementValue, dElement2) Then
                    dElement1 += dElement2
                    sInstructionValue = Me.SingleToString(dElement1)
                Else
                    sInstructionValue = sElementValue
                End If
            ElseIf sInstructionValue.Length = 0 Then
                sInstructionValue = String.Format(m_sError, "47093", "add to")
            End If
            AddHistoryLogEntryStandardValueRule(47093, sInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaAdd, BomHistoryTargets.bhtInstructionText, "1")
        End If
        Return sInstructionValue
    End Function
    ''' <summary>
    ''' Entry point for instruction value 250. It returns the displayed answer of an energetic glass
    ''' question, taken from the Door Panel assembly, or from the Sidelite Panel assembly when the
    ''' window carries the transom glass short description.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case250(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sInstructionValue As String = String.Empty
        Dim window As WeltaRia.AWindow = SourceWindow
        Dim wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim grilleApp As WeltaRia.AGrilleApp = Nothing
        wrapping = window.ParentWrapping
        grilleApp = window.Grilleapp
        Dim oRule As New BOMRule()
        oRule.Window = window
        oRule.Wrapping = wrapping
        oRule.GrilleApp = grilleApp
        Dim sElementValue As String = String.Empty
        'Instruction Value WNAIV2 = Get Question Current Answer Display Name (Window)
        'Assembly Name = Door Panel
        'Instruction Name =
        'Other Assembly ID =
        'Referenced Instruction ID =
        Dim oAttributes As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' The two tests on ShortDescriptionIDList are complements, so exactly one lookup runs and
        ' its result replaces the empty starting value.
        Dim bIsValid As Boolean = Not ShortDescriptionIDList.Contains(WindowShortDescriptionIDs.sidTransomGlass)
        If (bIsValid) Then
            sElementValue = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Door Panel", "Energetic Glass")
            sInstructionValue = sElementValue
            AddHistoryLogEntryVirtualFunctionRule(28152, sInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaReplace, BomHistoryTargets.bhtInstructionText, "Get Question Current Answer Display Name (Window)", "Door Panel", "Energetic Glass")
        End If
        ' Transom glass windows read the sidelite question instead of the door panel question.
        bIsValid = ShortDescriptionIDList.Contains(WindowShortDescriptionIDs.sidTransomGlass)
        If (bIsValid) Then
            'Instruction Value WNAIV4 = Get Question Current Answer Display Name (Window)
            'Assembly Name = Sidelite Panel
            'Instruction Name =
            'Other Assembly ID =
            'Referenced Instruction ID =
            sElementValue = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Sidelite Panel", "Sidelite Energetic Glass")
            sInstructionValue = sElementValue
            AddHistoryLogEntryVirtualFunctionRule(47452, sInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.bhaReplace, BomHistoryTargets.bhtInstructionText, "Get Question Current Answer Display Name (Window)", "Sidelite Panel", "Sidelite Energetic Glass")
        End If
        Return sInstructionValue
    End Function
    ''' <summary>
    ''' Entry point for instruction value 774. It sends sliding products to R70263 and all other
    ''' products to R70265. When the assembly ID is 73, it then also passes that result through
    ''' R74742.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case774(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sInstructionValue As String = String.Empty
        Dim window As WeltaRia.AWindow = SourceWindow
        Dim wrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim grilleApp As WeltaRia.AGrilleApp = Nothing
        wrapping = window.ParentWrapping
        grilleApp = window.Grilleapp
        Dim oRule As New BOMRule()
        oRule.Window = window
        oRule.Wrapping = wrapping
        oRule.GrilleApp = grilleApp
        Dim winProps As WindowInfo_WNAIV774 = New WindowInfo_WNAIV774(window)
        Dim oAttributes As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        Dim bIsValid As Boolean = True
        'Instruction Value WNAIV774 = Set to Static 'Sliding Tempered', 'Sliding Heat Soaked' or 'Sliding Tempered Texture' text value
        'Assembly Name = *
        'Instruction Name =
        'Other Assembly ID =
        'Referenced Instruction ID =
        If bIsValid Then bIsValid = Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0
        If (bIsValid) Then ' take first subroutine
            sInstructionValue = GetWindowInstructionValue_Case774_R70263(AssemblyID, InstructionID, sInstructionValue, oRule, winProps, oAttributes)
        End If
        ' This is the exact negation of the test above, so exactly one of R70263 or R70265 runs,
        ' including when sPType is empty.
        bIsValid = String.IsNullOrEmpty(winProps.sPType) OrElse winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) < 0
        If (bIsValid) Then ' take first subroutine
            sInstructionValue = GetWindowInstructionValue_Case774_R70265(AssemblyID, InstructionID, sInstructionValue, oRule, winProps, oAttributes)
        End If
        ' Runs after the product-type branch and receives its result as rc, so for assembly 73
        ' R74742 has the last word on the returned value.
        bIsValid = AssemblyID = 73
        If (bIsValid) Then ' take first subroutine
            sInstructionValue = GetWindowInstructionValue_Case774_R74742(AssemblyID, InstructionID, sInstructionValue, oRule, winProps, oAttributes)
        End If
        Return sInstructionValue
    End Function
#End Region
End Class
