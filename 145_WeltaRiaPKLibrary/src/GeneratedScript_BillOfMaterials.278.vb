' Works out bill-of-materials instruction values for a window by checking its question answers
' against fixed rule conditions, producing either a code string or a value taken from a lookup
' routine. Each condition is read through CSRuleVariableValue on a BOMRule whose identity is first
' set with SetMainProperties. The matching rule id is then written to the history log along with
' the result. The Case1128 helpers take a partly built string, append bracketed codes and hand it
' back. Each numbered Case function builds its own BOMRule from the window, its parent wrapping
' and grille app. In those functions a later matching Set rule overwrites an earlier one, so rule
' order decides the outcome.
Partial Public Class GeneratedScript_BillOfMaterials
Inherits NonCS_BillOfMaterials

#Region "Generated WindowInstructionValue SubFunctions Case1128"
    ''' <summary>
    ''' Appends a screen-kit code to the incoming rc based on the screen handle height. The result
    ''' is "[SK2H1]" for "H1", "[SK2H3]" for "H3", and nothing when the screen option is "No
    ''' Screen". A given height equals at most one of the two values, so one code is appended at
    ''' most. For example, rc "X" with a screen chosen and height "H3" returns "X[SK2H3]".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1128_R89130(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, winProps As WindowInfo_WNAIV1128, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rValue As String = String.Empty
        'This is a generated Scripting Rule.  It must make the call of SetMainProperties
        oRule.SetMainProperties(89131, 0, 1128, 0, 0, 0) ' POLICY MATERIAL 
        ' AndAlso short-circuits: when the screen option is "No Screen", the handle height answer
        ' is never looked up.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV15_Screen_ScreenOptionAnswer", RuleVariableTypes.Question, winProps.QV15_Screen_ScreenOptionAnswer, RuleSections.Window, "Screen", "Screen Option")) <> "No Screen") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV16_Screen_ScreenHandleHeightAnswer", RuleVariableTypes.Question, winProps.QV16_Screen_ScreenHandleHeightAnswer, RuleSections.Window, "Screen", "Screen Handle Height")) = "H1") Then
            rValue = "[SK2H1]"
            rc += rValue
            ' The logged value is rc after the append, so the history shows the whole accumulated
            ' string, not just the token. The action is Add because the value was extended rather
            ' than replaced.
            AddHistoryLogEntryStandardValueRule(89131, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Window, "[SK2H1]")
        End If
        'This is a generated Scripting Rule.  It must make the call of SetMainProperties
        oRule.SetMainProperties(89132, 0, 1128, 0, 0, 0) ' Policy Material
        If (CSRuleVariableValue(oRule, New RuleVariable("QV15_Screen_ScreenOptionAnswer", RuleVariableTypes.Question, winProps.QV15_Screen_ScreenOptionAnswer, RuleSections.Window, "Screen", "Screen Option")) <> "No Screen") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV16_Screen_ScreenHandleHeightAnswer", RuleVariableTypes.Question, winProps.QV16_Screen_ScreenHandleHeightAnswer, RuleSections.Window, "Screen", "Screen Handle Height")) = "H3") Then
            rValue = "[SK2H3]"
            rc += rValue
            AddHistoryLogEntryStandardValueRule(89132, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Window, "[SK2H3]")
        End If
        ' rc is passed ByVal, so the caller sees the appended codes only through this return
        ' value. When no rule matches, the input comes back unchanged.
        Return rc
    End Function
    ''' <summary>
    ''' Turns the lock type answer into one hardware code appended to rc. Mortise one-point answers
    ''' give "[P1H1]", standard backplates give "[PK-O]", Level 40 handles give "[PKL4]", mortise
    ''' two-point answers give "[P2H1]" and lift and slide gives "[P9H1]". Every compared answer
    ''' string is different, so one answer satisfies at most one block. For example, "Lift &amp;
    ''' Slide Handle" turns rc "A" into "A[P9H1]", and an unlisted lock type leaves rc as it was.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1128_R89151(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, winProps As WindowInfo_WNAIV1128, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rValue As String = String.Empty
        'This is a generated Scripting Rule.  It must make the call of SetMainProperties
        oRule.SetMainProperties(89108, 0, 1128, 0, 0, 0) ' Policy Material
        ' OrElse does the second lookup only when the first comparison fails. The block accepts
        ' either of two answers that share one code.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV17_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV17_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Mortise One Point") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV17_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV17_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Prep for Mortise Handle") Then
            rValue = "[P1H1]"
            rc += rValue
            AddHistoryLogEntryStandardValueRule(89108, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Window, "[P1H1]")
        End If
        'This is a generated Scripting Rule.  It must make the call of SetMainProperties
        oRule.SetMainProperties(89148, 0, 1128, 0, 0, 0) ' Policy Material
        ' The doubled quotes are VB escapes, so the second answer compared is the literal text
        ' Standard w/ "D" Backplate.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV17_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV17_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Standard w/ Regular Backplate") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV17_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV17_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Standard w/ ""D"" Backplate") Then
            rValue = "[PK-O]"
            rc += rValue
            AddHistoryLogEntryStandardValueRule(89148, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Window, "[PK-O]")
        End If
        'This is a generated Scripting Rule.  It must make the call of SetMainProperties
        oRule.SetMainProperties(89150, 0, 1128, 0, 0, 0) ' Policy Material
        ' Same pattern as the standard backplate block: the regular and "D" backplate variants of
        ' the Level 40 handle both give "[PKL4]".
        If (CSRuleVariableValue(oRule, New RuleVariable("QV17_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV17_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Level 40 Handle w/ Regular Backplate") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV17_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV17_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Level 40 Handle w/ ""D"" Backplate") Then
            rValue = "[PKL4]"
            rc += rValue
            AddHistoryLogEntryStandardValueRule(89150, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Window, "[PKL4]")
        End If
        'This is a generated Scripting Rule.  It must make the call of SetMainProperties
        oRule.SetMainProperties(89109, 0, 1128, 0, 0, 0) ' Policy Material
        If (CSRuleVariableValue(oRule, New RuleVariable("QV17_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV17_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Mortise Two Point") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV17_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV17_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Prep for Mortise Handle 2 Pt") Then
            rValue = "[P2H1]"
            rc += rValue
            AddHistoryLogEntryStandardValueRule(89109, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Window, "[P2H1]")
        End If
        'This is a generated Scripting Rule.  It must make the call of SetMainProperties
        oRule.SetMainProperties(89110, 0, 1128, 0, 0, 0) ' Policy Material
        ' This block has a single answer, so no OrElse is needed. It appends only for the exact
        ' text "Lift & Slide Handle".
        If (CSRuleVariableValue(oRule, New RuleVariable("QV17_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV17_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Lift & Slide Handle") Then
            rValue = "[P9H1]"
            rc += rValue
            AddHistoryLogEntryStandardValueRule(89110, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Window, "[P9H1]")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Uses the same lock type mapping as the 89151 helper, but under its own rule ids 89153 to
    ''' 89157. The mortise answers give "[P1H2]" and "[P2H2]" here instead of the H1 codes. The
    ''' standard, Level 40 and lift and slide answers give the same codes as before.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1128_R89152(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, winProps As WindowInfo_WNAIV1128, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rValue As String = String.Empty
        'This is a generated Scripting Rule.  It must make the call of SetMainProperties
        oRule.SetMainProperties(89153, 0, 1128, 0, 0, 0) ' Policy Material
        If (CSRuleVariableValue(oRule, New RuleVariable("QV17_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV17_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Mortise One Point") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV17_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV17_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Prep for Mortise Handle") Then
            rValue = "[P1H2]"
            rc += rValue
            AddHistoryLogEntryStandardValueRule(89153, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Window, "[P1H2]")
        End If
        'This is a generated Scripting Rule.  It must make the call of SetMainProperties
        oRule.SetMainProperties(89154, 0, 1128, 0, 0, 0) ' Policy Material
        If (CSRuleVariableValue(oRule, New RuleVariable("QV17_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV17_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Standard w/ Regular Backplate") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV17_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV17_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Standard w/ ""D"" Backplate") Then
            rValue = "[PK-O]"
            rc += rValue
            AddHistoryLogEntryStandardValueRule(89154, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Window, "[PK-O]")
        End If
        'This is a generated Scripting Rule.  It must make the call of SetMainProperties
        oRule.SetMainProperties(89155, 0, 1128, 0, 0, 0) ' Policy Material
        If (CSRuleVariableValue(oRule, New RuleVariable("QV17_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV17_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Level 40 Handle w/ Regular Backplate") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV17_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV17_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Level 40 Handle w/ ""D"" Backplate") Then
            rValue = "[PKL4]"
            rc += rValue
            AddHistoryLogEntryStandardValueRule(89155, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Window, "[PKL4]")
        End If
        'This is a generated Scripting Rule.  It must make the call of SetMainProperties
        oRule.SetMainProperties(89156, 0, 1128, 0, 0, 0) ' Policy Material
        If (CSRuleVariableValue(oRule, New RuleVariable("QV17_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV17_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Mortise Two Point") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV17_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV17_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Prep for Mortise Handle 2 Pt") Then
            rValue = "[P2H2]"
            rc += rValue
            AddHistoryLogEntryStandardValueRule(89156, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Window, "[P2H2]")
        End If
        'This is a generated Scripting Rule.  It must make the call of SetMainProperties
        oRule.SetMainProperties(89157, 0, 1128, 0, 0, 0) ' Policy Material
        ' The lift and slide code is still "[P9H1]" in this variant, unlike the mortise codes,
        ' which switch to H2.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV17_Hardware_LockTypeAnswer", RuleVariableTypes.Question, winProps.QV17_Hardware_LockTypeAnswer, RuleSections.Window, "Hardware", "Lock Type")) = "Lift & Slide Handle") Then
            rValue = "[P9H1]"
            rc += rValue
            AddHistoryLogEntryStandardValueRule(89157, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Window, "[P9H1]")
        End If
        Return rc
    End Function
#End Region
#Region "Generated WindowInstructionValue Case420"
    ''' <summary>
    ''' Always returns "True": the result flag is set to True with no condition, so the block below
    ''' runs on every call. Rule 21325 is logged as a Set each time.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case420(SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim curWindow As AWindow = SourceWindow
        Dim curWrapping As MIREVELWrapping = Nothing
        Dim curGrilleapp As AGrilleApp = Nothing
        Dim oRule As BOMRule
        Dim rv As String = String.Empty
        curWrapping = curWindow.ParentWrapping
        curGrilleapp = curWindow.Grilleapp
        oRule = New BOMRule()
        oRule.Window = curWindow
        oRule.Wrapping = curWrapping
        oRule.GrilleApp = curGrilleapp
        Dim rc As String = String.Empty
        'Boolean Property Action
        Dim bPropResults As Boolean
        'Boolean Result
        bPropResults = True
        ' bPropResults cannot be False at this point, so rv is never returned empty from this
        ' function.
        If bPropResults Then
            rc = "True"
            rv = rc
            AddHistoryLogEntryStandardValueRule(21325, rv, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Window, "True")
        End If
        Return rv
    End Function
#End Region
#Region "Generated WindowInstructionValue Case589"
    ''' <summary>
    ''' Returns the sidelite location from the custom routine only when the window's product type is
    ''' Sidelite. Any other product type returns an empty string and writes no history entry.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case589(SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim curWindow As AWindow = SourceWindow
        Dim curWrapping As MIREVELWrapping = Nothing
        Dim curGrilleapp As AGrilleApp = Nothing
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim rv As String = String.Empty
        curWrapping = curWindow.ParentWrapping
        curGrilleapp = curWindow.Grilleapp
        ' A new BOMRule is made on each call, so rule ids set on it in one call do not carry over
        ' to another window or call.
        oRule = New BOMRule()
        oRule.Window = curWindow
        oRule.Wrapping = curWrapping
        oRule.GrilleApp = curGrilleapp
        Dim rc As String = String.Empty
        '---Check For ProductTypes
        Dim blnProductTypesResults As Boolean
        Dim windowVal As New WindowInfo_WNAIV589(curWindow)
        ' oAttributes bundles the source window and assembly id for the custom value routine.
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        blnProductTypesResults = windowVal.iPType = ProductTypes.Sidelite
        If blnProductTypesResults Then
            ' The custom routine is chosen by the name "GetSideliteLocation". Its string result
            ' becomes the whole return value, and the history logs it as a Set.
            rc = CustomBOMValue("GetSideliteLocation", New CustomBOMValueParam(oAttributes))

            rv = rc
            AddHistoryLogEntryCustomFunctionRule(47699, rv, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Window, "GetSideliteLocation")
        End If
        Return rv
    End Function
#End Region
#Region "Generated WindowInstructionValue Case588"
    ''' <summary>
    ''' Builds a sidelite code from the operation/venting answer, then appends the sidelite location
    ''' unless the unit is direct set. "Direct Set Sidelite" gives "SL-FD", or "SL-FX" when the
    ''' options answer is "PVC Direct Set", and nothing is appended. "Fixed Sidelite" gives "SL-FX-"
    ''' plus the location, and "Semi Operational Sidelite" gives "SL-SA-" plus the location. Any
    ''' other answer returns the location alone, because rv starts empty.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case588(SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim curWindow As AWindow = SourceWindow
        Dim curWrapping As MIREVELWrapping = Nothing
        Dim curGrilleapp As AGrilleApp = Nothing
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim rv As String = String.Empty
        curWrapping = curWindow.ParentWrapping
        curGrilleapp = curWindow.Grilleapp
        oRule = New BOMRule()
        oRule.Window = curWindow
        oRule.Wrapping = curWrapping
        oRule.GrilleApp = curGrilleapp
        Dim rc As String = String.Empty
        'Replace Text
        Dim blnReplaceTextResults As Boolean
        ' windowVal supplies the answers that every condition below compares. It is built once and
        ' read by each rule.
        Dim windowVal As New WindowInfo_WNAIV588(curWindow)
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        'Only update the value if the Find value is found
        oRule.SetMainProperties(47696, 0, 588, 0, 0, 0) ' POLICY MATERIAL 
        blnReplaceTextResults = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperationVentingAnswer", RuleVariableTypes.Question, windowVal.QV2_UnitType_OperationVentingAnswer, RuleSections.Window, "Unit Type", "Operation / Venting")) = "Direct Set Sidelite")
        If blnReplaceTextResults Then
            rc = "SL-FD"

            rv = rc
            AddHistoryLogEntryStandardValueRule(47696, rv, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Window, "SL-FD")
        End If
        'Only update the value if the Find value is found
        oRule.SetMainProperties(57491, 0, 588, 0, 0, 0) ' Policy Material
        ' This rule runs after 47696 and uses Set, so for a PVC direct set unit it replaces
        ' "SL-FD" with "SL-FX". The trailing AndAlso term has no parentheses but still works,
        ' because = binds tighter than AndAlso. The options answer is checked first, and when it
        ' fails the operation answer is not looked up.
        blnReplaceTextResults = (CSRuleVariableValue(oRule, New RuleVariable("QV3_UnitType_DirectSetSideliteOptionsAnswer", RuleVariableTypes.Question, windowVal.QV3_UnitType_DirectSetSideliteOptionsAnswer, RuleSections.Window, "Unit Type", "Direct Set Sidelite Options")) = "PVC Direct Set") AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperationVentingAnswer", RuleVariableTypes.Question, windowVal.QV2_UnitType_OperationVentingAnswer, RuleSections.Window, "Unit Type", "Operation / Venting")) = "Direct Set Sidelite"
        If blnReplaceTextResults Then
            rc = "SL-FX"

            rv = rc
            AddHistoryLogEntryStandardValueRule(57491, rv, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Window, "SL-FX")
        End If
        oRule.SetMainProperties(47697, 0, 588, 0, 0, 0) ' Policy Material
        ' A fixed sidelite cannot also be "Direct Set Sidelite", so this rule never collides with
        ' the two above. It leaves a trailing hyphen that the location suffix follows directly.
        blnReplaceTextResults = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperationVentingAnswer", RuleVariableTypes.Question, windowVal.QV2_UnitType_OperationVentingAnswer, RuleSections.Window, "Unit Type", "Operation / Venting")) = "Fixed Sidelite")
        If blnReplaceTextResults Then
            rc = "SL-FX-"

            rv = rc
            AddHistoryLogEntryStandardValueRule(47697, rv, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Window, "SL-FX-")
        End If
        oRule.SetMainProperties(47698, 0, 588, 0, 0, 0) ' Policy Material
        ' This is also exclusive with the other operation answers, so it sets rv only when none of
        ' the earlier prefixes fit.
        blnReplaceTextResults = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperationVentingAnswer", RuleVariableTypes.Question, windowVal.QV2_UnitType_OperationVentingAnswer, RuleSections.Window, "Unit Type", "Operation / Venting")) = "Semi Operational Sidelite")
        If blnReplaceTextResults Then
            rc = "SL-SA-"

            rv = rc
            AddHistoryLogEntryStandardValueRule(47698, rv, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Window, "SL-SA-")
        End If
        '---Custom BOM Value---
        oRule.SetMainProperties(47701, 0, 588, 0, 0, 0) ' Policy Material
        ' Direct set codes stand alone. For every other operation answer, the location is appended
        ' to whatever prefix was set, including an empty one.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_OperationVentingAnswer", RuleVariableTypes.Question, windowVal.QV2_UnitType_OperationVentingAnswer, RuleSections.Window, "Unit Type", "Operation / Venting")) <> "Direct Set Sidelite" Then
            rc = CustomBOMValue("GetSideliteLocation", New CustomBOMValueParam(oAttributes))
            ' += appends to the prefix instead of replacing it, which is why the history action
            ' here is Add, not Set.
            rv += rc
            AddHistoryLogEntryCustomFunctionRule(47701, rv, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Window, "GetSideliteLocation")
        End If
        Return rv
    End Function
#End Region
#Region "Generated WindowInstructionValue Case531"
    ''' <summary>
    ''' Finds the sill depth for the window as a string. Non-"Handicapped" sills read the "Sill
    ''' Depth" question and "Handicapped" sills read "Handicapped Sill Depth". The two conditions
    ''' are complements, so one of them fires for a given answer. If the mulling method is "Box to
    ''' Box - Modular", the result is then replaced with the current assembly's "Base Sill Depth"
    ''' instruction value.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case531(SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim curWindow As AWindow = SourceWindow
        Dim curWrapping As MIREVELWrapping = Nothing
        Dim curGrilleapp As AGrilleApp = Nothing
        Dim oAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim rv As String = String.Empty
        curWrapping = curWindow.ParentWrapping
        curGrilleapp = curWindow.Grilleapp
        oRule = New BOMRule()
        oRule.Window = curWindow
        oRule.Wrapping = curWrapping
        oRule.GrilleApp = curGrilleapp
        Dim rc As String = String.Empty
        'Get WINDOW Question Current FLOAT Value
        Dim blnWindowCurrentFloatResults As Boolean
        Dim windowVal As New WindowInfo_WNAIV531(curWindow)
        ' The same attributes object feeds both the question float lookup and the other-assembly
        ' lookup below.
        oAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        oRule.SetMainProperties(43780, 0, 531, 0, 0, 0) ' Policy Material
        ' The <> here and the = in the next rule split sill type into two cases that together
        ' cover every answer.
        blnWindowCurrentFloatResults = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Question, windowVal.QV2_Frame_SillTypeAnswer, RuleSections.Window, "Frame", "Sill Type")) <> "Handicapped"
        If blnWindowCurrentFloatResults Then
            ' The float value comes back as a string and is stored in rv directly. The history
            ' names the question group and question it was read from.
            rc = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Sill Depth")

            rv = rc
            AddHistoryLogEntryVirtualFunctionRule(43780, rv, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Window, "Get Question Float Value (Window)", "Frame", "Sill Depth")
        End If
        'Get WINDOW Question Current FLOAT Value
        oRule.SetMainProperties(43781, 0, 531, 0, 0, 0) ' Policy Material
        ' Evaluated even after the first rule matched. Because the condition is the complement, it
        ' is false in that case and does not overwrite the result.
        blnWindowCurrentFloatResults = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillTypeAnswer", RuleVariableTypes.Question, windowVal.QV2_Frame_SillTypeAnswer, RuleSections.Window, "Frame", "Sill Type")) = "Handicapped"
        If blnWindowCurrentFloatResults Then
            rc = GetWindowQuestionCurrentFloatValue(oAttributes, "Frame", "Handicapped Sill Depth")

            rv = rc
            AddHistoryLogEntryVirtualFunctionRule(43781, rv, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Window, "Get Question Float Value (Window)", "Frame", "Handicapped Sill Depth")
        End If
        'Other Assembly Instruction Value
        oRule.SetMainProperties(57812, 0, 531, 0, 0, 0) ' POLICY MATERIAL 
        ' Runs last, so for modular box-to-box mulling the other assembly's value wins over either
        ' sill depth found above.
        If CSRuleVariableValue(oRule, New RuleVariable("QV4_UnitType_MullingConstructionMethodAnswer", RuleVariableTypes.Question, windowVal.QV4_UnitType_MullingConstructionMethodAnswer, RuleSections.Window, "Unit Type", "Mulling Construction Method")) = "Box to Box - Modular" Then
            rc = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Base Sill Depth")

            rv = rc
            AddHistoryLogEntryVirtualFunctionRule(57812, rv, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Window, "Get Other Assembly Instruction Value", "Current Assembly", "Base Sill Depth")
        End If
        ' Without modular mulling, rv still holds the sill depth chosen above.
        Return rv
    End Function
#End Region
End Class
