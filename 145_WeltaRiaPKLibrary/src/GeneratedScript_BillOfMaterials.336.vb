' Builds instruction text for a window's bill of materials by testing the assembly ID, series ID,
' a height value and unit-type answers, then appending or prefixing short string fragments. Each
' rule method takes the running value as rc, returns the changed copy, and leaves it to its caller
' to assign that result back. Every change is paired with a history entry that carries a rule
' number, the whole new value and the fragment. The case 863 entry point starts the value as
' "PRODUCE" and dispatches on the unit type, and the rules beneath it may prefix "DO NOT ". One
' BOMRule object is passed down the whole chain, and SetMainProperties is called on it again
' before each question test.
Imports WeltaRia
Imports WeltaRia.BusinessRuleV2

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Appends one direction code, "L", "R" or "X", chosen by the assembly ID and the
    ''' operating-panel answer. Across the three tests the (ID, answer) pairs do not overlap, so at
    ''' most one code is added. For example, ID 132 with "Center Panel Operating Left" gives "L", ID
    ''' 130 with that answer gives "X", and ID 131 with "Center Panel Operating Right" also gives
    ''' "X". oAttributes is accepted but not read here.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case829_R72287(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String,
                                                             ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV829,
                                                             ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Holds the fragment of the test that matched, so the same literal goes into both rc and
        ' the history entry.
        Dim strTempValue As String = String.Empty

        'IF [QV19_Unit_Type_/_Operating_Panel_(Exterior_View)] equals Center Panel Operating Left AND <Record> equals Looper 
        oRule.SetMainProperties(72281,
                                0, 829,
                                0, 0, 0)
        ' Each OrElse arm tests the ID first, and AndAlso stops the answer lookup when the ID does
        ' not match. The arms are evaluated left to right, so at most one lookup for this rule
        ' runs through to a True result.
        If (AssemblyID = 132 AndAlso
            CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer",
                                                        RuleVariableTypes.Question, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer,
                                                        RuleSections.Undefined, "Unit Type",
                                                        "Operating Panel (Exterior View)")) = "Center Panel Operating Left") _
        OrElse (AssemblyID = 171 AndAlso
            CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer",
                                                        RuleVariableTypes.Question, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer,
                                                        RuleSections.Undefined, "Unit Type",
                                                        "Operating Panel (Exterior View)")) = "Center Panel Operating Left") _
        OrElse (AssemblyID = 131 AndAlso
            CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer",
                                                        RuleVariableTypes.Question, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer,
                                                        RuleSections.Undefined, "Unit Type",
                                                        "Operating Panel (Exterior View)")) = "Center Panel Operating Left") _
        OrElse (AssemblyID = 170 AndAlso
            CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer",
                                                        RuleVariableTypes.Question, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer,
                                                        RuleSections.Undefined, "Unit Type",
                                                        "Operating Panel (Exterior View)")) = "Center Panel Operating Left") Then
            'SET Nav_Value to "L" (string)
            strTempValue = "L"
            ' The code is appended after whatever the caller already put in rc, not written over
            ' it.
            rc &= strTempValue
            ' The first argument repeats the rule number just set on oRule. The history entry
            ' records the value after the append, with Add as the action.
            AddHistoryLogEntryStandardValueRule(72281, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Comp_Dim_Field, "L")
        End If

        'IF [QV19_Unit_Type_/_Operating_Panel_(Exterior_View)] equals Center Panel Operating Right AND <Record> equals Looper 
        oRule.SetMainProperties(72282,
                                0, 829,
                                0, 0, 0)
        ' The ID set here includes 130 and 169, which the first test leaves out, and the answer
        ' required is Right, not Left.
        If (AssemblyID = 132 AndAlso
            CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer",
                                                        RuleVariableTypes.Question, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer,
                                                        RuleSections.Undefined, "Unit Type",
                                                        "Operating Panel (Exterior View)")) = "Center Panel Operating Right") _
        OrElse (AssemblyID = 171 AndAlso
            CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer",
                                                        RuleVariableTypes.Question, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer,
                                                        RuleSections.Undefined, "Unit Type",
                                                        "Operating Panel (Exterior View)")) = "Center Panel Operating Right") _
        OrElse (AssemblyID = 130 AndAlso
            CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer",
                                                        RuleVariableTypes.Question, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer,
                                                        RuleSections.Undefined, "Unit Type",
                                                        "Operating Panel (Exterior View)")) = "Center Panel Operating Right") _
        OrElse (AssemblyID = 169 AndAlso
            CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer",
                                                        RuleVariableTypes.Question, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer,
                                                        RuleSections.Undefined, "Unit Type",
                                                        "Operating Panel (Exterior View)")) = "Center Panel Operating Right") Then
            'SET Nav_Value to "R" (string)
            strTempValue = "R"
            ' For example, an incoming "" with ID 169 and a Right answer becomes "R".
            rc &= strTempValue
            AddHistoryLogEntryStandardValueRule(72282, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Comp_Dim_Field, "R")
        End If

        'IF [QV19_Unit_Type_/_Operating_Panel_(Exterior_View)] equals Center Panel Operating Left AND <Record> equals Looper 
        oRule.SetMainProperties(72286,
                                0, 829,
                                0, 0, 0)
        ' The required answer depends on the ID: 130 and 169 need Left, while 131 and 170 need
        ' Right. This is why each case is checked against the first two tests.
        If (AssemblyID = 130 AndAlso
            CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer",
                                                        RuleVariableTypes.Question, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer,
                                                        RuleSections.Undefined, "Unit Type",
                                                        "Operating Panel (Exterior View)")) = "Center Panel Operating Left") _
        OrElse (AssemblyID = 169 AndAlso
            CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer",
                                                        RuleVariableTypes.Question, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer,
                                                        RuleSections.Undefined, "Unit Type",
                                                        "Operating Panel (Exterior View)")) = "Center Panel Operating Left") _
        OrElse (AssemblyID = 131 AndAlso
            CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer",
                                                        RuleVariableTypes.Question, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer,
                                                        RuleSections.Undefined, "Unit Type",
                                                        "Operating Panel (Exterior View)")) = "Center Panel Operating Right") _
        OrElse (AssemblyID = 170 AndAlso
            CSRuleVariableValue(oRule, New RuleVariable("QV19_UnitType_OperatingPanelExteriorViewAnswer",
                                                        RuleVariableTypes.Question, winProps.QV19_UnitType_OperatingPanelExteriorViewAnswer,
                                                        RuleSections.Undefined, "Unit Type",
                                                        "Operating Panel (Exterior View)")) = "Center Panel Operating Right") Then
            'SET Nav_Value to "X" (string)
            strTempValue = "X"
            ' A matching pair adds "X" to rc.
            rc &= strTempValue
            AddHistoryLogEntryStandardValueRule(72286, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Comp_Dim_Field, "X")
        End If

        ' rc holds at most one added code. If no test matched, the caller's value comes back
        ' unchanged.
        Return rc
    End Function

    ''' <summary>
    ''' Appends a left or right code chosen by assembly ID. When the series ID is 1 or 18, it first
    ''' runs the case 829 rule 75963, which adds a code followed by a slash. For example, series 1
    ''' with ID 172 gives "R/" and then "R", so "R/R". Series 1 with ID 131 gives "R/L", and series
    ''' 5 with ID 131 gives just "L".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case829_R72277(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String,
                                                             ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV829,
                                                             ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Not read until one of the ID tests below matches.
        Dim strTempValue As String = String.Empty

        'IF [SERIES ID] is EXACTLY 1 OR [SERIES ID] is EXACTLY 18 
        If winProps.iSeriesID = 1 _
        OrElse winProps.iSeriesID = 18 Then
            'DO RULE "Change Shape Call North/South (Case=1)"
            rc = GetWindowInstructionValue_Case829_R75963(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If

        'IF <WINDOW STD. DIM. RECORD.Unit_Height.OrientationKey> is EXACTLY North OR <WINDOW STD. DIM. RECORD.Unit_Height.OrientationKey> is EXACTLY NE OR <WINDOW STD. DIM. RECORD.Unit_Height.OrientationKey> is EXACTLY SW 
        If AssemblyID = 130 _
        OrElse AssemblyID = 169 _
        OrElse AssemblyID = 172 _
        OrElse AssemblyID = 174 Then
            'SET <Record Set>.<Field0> to "R" (string)
            strTempValue = "R"
            ' The ID sets {130,169,172,174} and {131,170,173,175} do not overlap, so this method
            ' adds at most one unslashed code.
            rc &= strTempValue
            ' The rule number logged here, 70938, is not the number in this method's name. It is
            ' passed as a literal because oRule is not re-set in this method.
            AddHistoryLogEntryStandardValueRule(70938, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Comp_Dim_Field, "R")
        End If

        'IF <WINDOW STD. DIM. RECORD.Unit_Height.OrientationKey> is EXACTLY South OR <WINDOW STD. DIM. RECORD.Unit_Height.OrientationKey> is EXACTLY West OR <WINDOW STD. DIM. RECORD.Unit_Height.OrientationKey> is EXACTLY NW OR <WINDOW STD. DIM. RECORD.Unit_Height.OrientationKey> is EXACTLY SE 
        If AssemblyID = 131 _
        OrElse AssemblyID = 170 _
        OrElse AssemblyID = 173 _
        OrElse AssemblyID = 175 Then
            'SET <Record Set>.<Field0> to "L" (string)
            strTempValue = "L"
            ' "L" lands after any "R/" or "L/" that the series branch added above, so the slash
            ' code always comes first.
            rc &= strTempValue
            ' Logged under rule 75962 as an Add, with the combined value at this point.
            AddHistoryLogEntryStandardValueRule(75962, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Comp_Dim_Field, "L")
        End If

        ' Returns rc with up to two fragments added: the slashed code from the series branch and
        ' one plain code.
        Return rc
    End Function

    ''' <summary>
    ''' Appends "R/" or "L/" by assembly ID. It is reached from rule 72277 only when the series ID
    ''' is 1 or 18. The sets {131,170,172,174} and {130,169,173,175} are disjoint, so at most one
    ''' fragment is added. Any other ID returns rc unchanged.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case829_R75963(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String,
                                                             ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV829,
                                                             ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Takes the fragment of whichever branch matches.
        Dim strTempValue As String = String.Empty

        'IF <WINDOW STD. DIM. RECORD.Unit_Height.OrientationKey> is EXACTLY South OR <WINDOW STD. DIM. RECORD.Unit_Height.OrientationKey> is EXACTLY West OR <WINDOW STD. DIM. RECORD.Unit_Height.OrientationKey> is EXACTLY NW OR <WINDOW STD. DIM. RECORD.Unit_Height.OrientationKey> is EXACTLY SE 
        If AssemblyID = 131 _
        OrElse AssemblyID = 170 _
        OrElse AssemblyID = 172 _
        OrElse AssemblyID = 174 Then
            'SET <Record Set>.<Field0> to "R/" (string)
            strTempValue = "R/"
            ' The slash stays as part of the fragment, so a code the caller appends later reads
            ' as, for example, "R/L".
            rc &= strTempValue
            ' Logged under rule 75961 with the value after the append.
            AddHistoryLogEntryStandardValueRule(75961, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Comp_Dim_Field, "R/")
        End If

        'IF <WINDOW STD. DIM. RECORD.Unit_Height.OrientationKey> is EXACTLY North OR <WINDOW STD. DIM. RECORD.Unit_Height.OrientationKey> is EXACTLY NE OR <WINDOW STD. DIM. RECORD.Unit_Height.OrientationKey> is EXACTLY SW 
        If AssemblyID = 130 _
        OrElse AssemblyID = 169 _
        OrElse AssemblyID = 173 _
        OrElse AssemblyID = 175 Then
            'SET <Record Set>.<Field0> to "L/" (string)
            strTempValue = "L/"
            ' Appends "L/" for the second ID set.
            rc &= strTempValue
            ' Logged under rule 72278.
            AddHistoryLogEntryStandardValueRule(72278, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Comp_Dim_Field, "L/")
        End If

        ' The caller must assign this result, because rc is passed ByVal.
        Return rc
    End Function

    ''' <summary>
    ''' Appends a "minus" value keyed on the call height. A height of exactly 81.5 appends "-81.5",
    ''' and exactly 81 appends "-23". The two tests cannot both hold for one value, and any other
    ''' height, such as 80, leaves rc unchanged. Assembly ID, oRule and oAttributes are not used in
    ''' the tests.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case829_R89722(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String,
                                                             ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV829,
                                                             ByVal oAttributes As BOMLookupRoutineAttributes) As String
        ' Holds the literal that is appended and logged.
        Dim strTempValue As String = String.Empty

        'IF [DV6_Call_Height.Value] equals 81.5 
        If winProps.DV6_CallHeightValue = 81.5 Then
            'SET <Record Set>.<Field9> as "minus" to "-81.5" (string)
            strTempValue = "-81.5"
            ' Appended, not prefixed, so the text lands after anything rc already holds.
            rc &= strTempValue
            ' Rule 89712 is logged with the whole new value and the "-81.5" fragment.
            AddHistoryLogEntryStandardValueRule(89712, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Comp_Dim_Field, "-81.5")
        End If

        'IF [DV6_Call_Height.Value] equals 81 
        If winProps.DV6_CallHeightValue = 81 Then
            'SET <Record Set>.<Field9> as "minus" to "-23" (string)
            strTempValue = "-23"
            ' The appended text "-23" differs from the height it is keyed on.
            rc &= strTempValue
            ' Logged under rule 89723.
            AddHistoryLogEntryStandardValueRule(89723, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Comp_Dim_Field, "-23")
        End If

        ' Returns rc with at most one minus fragment added.
        Return rc
    End Function

    ''' <summary>
    ''' Entry point for instruction 863. It builds a BOMRule from the source window, its parent
    ''' wrapping and its grille app, and wraps the window in a WindowInfo_WNAIV863. It sets the
    ''' value to "PRODUCE" and logs that. The unit-type answer then decides whether the rule chain
    ''' under 70176 runs; that chain may turn the result into "DO NOT PRODUCE".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case863(ByVal SourceWindow As AWindow,
                                                       ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' Becomes the returned instruction value.
        Dim strValue As String = String.Empty

        'Establish variables for Window, Wrapping and GrilleApp
        Dim oTargetParentWindow As AWindow = SourceWindow
        ' Filled from the window below. SourceWindow must not be Nothing, because its members are
        ' read without a check.
        Dim oTargetParentWrapping As MIREVELWrapping = Nothing
        Dim oTargetParentGrilleApp As AGrilleApp = Nothing

        'Establish variables for Window, Wrapping and GrilleApp
        oTargetParentWrapping = oTargetParentWindow.ParentWrapping
        ' The wrapping and grille app are taken from the same window, so all three context objects
        ' on oRule describe one unit.
        oTargetParentGrilleApp = oTargetParentWindow.Grilleapp


        ' This one rule object is handed down to every sub-rule, and each one re-sets its main
        ' properties before it asks a question.
        Dim oRule As BOMRule
        oRule = New BOMRule
        oRule.Window = oTargetParentWindow
        oRule.Wrapping = oTargetParentWrapping
        oRule.GrilleApp = oTargetParentGrilleApp

        'Variablized Lookup - "ProduceWindow" - table:WINDOW STD. DIM. RECORD
        Dim strQualifier As String = String.Empty
        ' Lookup answers such as the unit type are read from this wrapper, not directly from the
        ' window.
        Dim winProps As WindowInfo_WNAIV863 = New WindowInfo_WNAIV863(oTargetParentWindow)
        ' Set here but not read in this method.
        Dim bRulePass As Boolean = True

        'Always lookup field "Produce"
        strQualifier = "PRODUCE"
        ' Every path starts from "PRODUCE"; sub-rules only prefix to it and never replace it.
        strValue = strQualifier     'Support*cs If used for Custom Scripts
        ' Logged as ScriptSetsValue, not Add, because this step sets the value instead of
        ' appending.
        AddHistoryLogEntryStandardValueRule(70174, strValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.ScriptSetsValue, BomHistoryTargets.Comp_Dim_Field, "PRODUCE")

' Rule 70176 is the number of the method called in the Case Else branch below.
oRule.SetMainProperties(70176, _
              0, 0, _
              0, 0, 0)
' The unit-type answer is read once for this Select.
Select Case CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", _
        RuleVariableTypes.Question, winProps.QV2_UnitType_UnitTypeAnswer, _
        RuleSections.Undefined, "Unit Type", "Unit Type"))
' "Complete Unit" has an empty branch, so the value stays "PRODUCE".
Case "Complete Unit"
' Any other answer, including an empty one, goes on to the detailed unit-type checks.
Case Else
    ' The result replaces strValue, which may now carry a "DO NOT " prefix.
    strValue = GetWindowInstructionValue_Case863_R70176(AssemblyID, InstructionID, strValue, oRule, winProps)
End Select
        ' Returns "PRODUCE" or "DO NOT PRODUCE".
        Return strValue
    End Function

    ''' <summary>
    ''' Runs six unit-type checks in a fixed order: frame extensions, the three jamb answers,
    ''' brickmould, screen, panel and glass. Each check re-sets oRule to its own rule number before
    ''' it reads the answer. If the answer reads the same each time, only one branch matches and so
    ''' only one sub-rule can add a prefix.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case863_R70176(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String,
                                                             ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV863) As String

' Rule number 73057 is set before the "Frame Extensions" test.
oRule.SetMainProperties(73057, _
              0, 0, _
              0, 0, 0)
Select Case CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", _
        RuleVariableTypes.Question, winProps.QV2_UnitType_UnitTypeAnswer, _
        RuleSections.Undefined, "Unit Type", "Unit Type"))
' Only this exact answer text matches; Select Case compares the strings with =.
Case "Frame Extensions"
    rc = GetWindowInstructionValue_Case863_R73057(AssemblyID, InstructionID, rc, oRule, winProps)
End Select

' Rule 70189 covers all three jamb answers together. The rule it calls then tells them apart.
oRule.SetMainProperties(70189, _
              0, 0, _
              0, 0, 0)
' The answer is looked up again for each OrElse arm, and the lookups stop at the first match.
If CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", _
        RuleVariableTypes.Question, winProps.QV2_UnitType_UnitTypeAnswer, _
        RuleSections.Undefined, "Unit Type", "Unit Type")) = "Jambs" _
OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", _
        RuleVariableTypes.Question, winProps.QV2_UnitType_UnitTypeAnswer, _
        RuleSections.Undefined, "Unit Type", "Unit Type")) = "Left Jamb" _
OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", _
        RuleVariableTypes.Question, winProps.QV2_UnitType_UnitTypeAnswer, _
        RuleSections.Undefined, "Unit Type", "Unit Type")) = "Right Jamb" Then
    ' Hands off to the jamb dispatcher, which runs the rule for the specific jamb.
    rc = GetWindowInstructionValue_Case863_R70189(AssemblyID, InstructionID, rc, oRule, winProps)
End If

' Rule 70186 is set before the "Brickmould" test.
oRule.SetMainProperties(70186, _
              0, 0, _
              0, 0, 0)
Select Case CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", _
        RuleVariableTypes.Question, winProps.QV2_UnitType_UnitTypeAnswer, _
        RuleSections.Undefined, "Unit Type", "Unit Type"))
' For example, a "Brickmould" unit with assembly ID 100 becomes "DO NOT PRODUCE", while ID 213
' stays "PRODUCE".
Case "Brickmould"
    rc = GetWindowInstructionValue_Case863_R70186(AssemblyID, InstructionID, rc, oRule, winProps)
End Select

' Rule 70181 is set before the "Screen Only" test.
oRule.SetMainProperties(70181, _
              0, 0, _
              0, 0, 0)
Select Case CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", _
        RuleVariableTypes.Question, winProps.QV2_UnitType_UnitTypeAnswer, _
        RuleSections.Undefined, "Unit Type", "Unit Type"))
Case "Screen Only"
    ' A screen-only unit is produced only for assembly ID 24 or 39.
    rc = GetWindowInstructionValue_Case863_R70181(AssemblyID, InstructionID, rc, oRule, winProps)
End Select

' Rule 70180 is set before the "Panel Only" test.
oRule.SetMainProperties(70180, _
              0, 0, _
              0, 0, 0)
Select Case CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", _
        RuleVariableTypes.Question, winProps.QV2_UnitType_UnitTypeAnswer, _
        RuleSections.Undefined, "Unit Type", "Unit Type"))
Case "Panel Only"
    ' Unlike the other sub-rules, the panel rule prefixes "DO NOT " when the ID is in its list,
    ' not when it is outside it.
    rc = GetWindowInstructionValue_Case863_R70180(AssemblyID, InstructionID, rc, oRule, winProps)
End Select

' Rule 70177 is set before the "Glass Only" test.
oRule.SetMainProperties(70177, _
              0, 0, _
              0, 0, 0)
Select Case CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", _
        RuleVariableTypes.Question, winProps.QV2_UnitType_UnitTypeAnswer, _
        RuleSections.Undefined, "Unit Type", "Unit Type"))
Case "Glass Only"
    ' The glass-only result is assigned back to rc like every other branch.
    rc = GetWindowInstructionValue_Case863_R70177(AssemblyID, InstructionID, rc, oRule, winProps)
End Select
        ' Returns rc with its prefix if any check added one.
        Return rc
    End Function

    ''' <summary>
    ''' Prefixes "DO NOT " for frame extensions unless the assembly ID is 214, 215, 216 or 217. For
    ''' example, ID 216 keeps "PRODUCE", and ID 1 gives "DO NOT PRODUCE".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case863_R73057(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String,
                                                             ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV863) As String
        Dim strTempValue As String = String.Empty

        'IF Installation_Method does NOT equal 'Site Trim Exterior' AND Installation_Method does NOT equal 'Site Trim Interior' AND Installation_Method does NOT equal 'Site Trim Both Sides' 
        If AssemblyID <> 216 _
        AndAlso AssemblyID <> 214 _
        AndAlso AssemblyID <> 215 _
        AndAlso AssemblyID <> 217 Then
            'SET DoNotProduce to "DO NOT " (string)
            strTempValue = "DO NOT "
            ' Prefixed, not appended, so the result reads "DO NOT PRODUCE".
            rc = strTempValue + rc
            ' The action is Prefix, which tells these entries apart from the Add entries in the
            ' 829 rules.
            AddHistoryLogEntryStandardValueRule(73056, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Prefix, BomHistoryTargets.Comp_Dim_Field, "DO NOT ")
        End If

        Return rc
    End Function
    ''' <summary>
    ''' Splits the combined jamb case into its three answers, with each test preceded by its own
    ''' rule number. With one fixed answer, one of the three rules runs.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case863_R70189(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String,
                                                             ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV863) As String

' Rule 70192 is set before the "Jambs" test.
oRule.SetMainProperties(70192, _
              0, 0, _
              0, 0, 0)
Select Case CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", _
        RuleVariableTypes.Question, winProps.QV2_UnitType_UnitTypeAnswer, _
        RuleSections.Undefined, "Unit Type", "Unit Type"))
Case "Jambs"
    rc = GetWindowInstructionValue_Case863_R70192(AssemblyID, InstructionID, rc, oRule, winProps)
End Select

' Rule 70193 is set before the "Left Jamb" test.
oRule.SetMainProperties(70193, _
              0, 0, _
              0, 0, 0)
Select Case CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", _
        RuleVariableTypes.Question, winProps.QV2_UnitType_UnitTypeAnswer, _
        RuleSections.Undefined, "Unit Type", "Unit Type"))
Case "Left Jamb"
    rc = GetWindowInstructionValue_Case863_R70193(AssemblyID, InstructionID, rc, oRule, winProps)
End Select

' Rule 70194 is set before the "Right Jamb" test.
oRule.SetMainProperties(70194, _
              0, 0, _
              0, 0, 0)
Select Case CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_UnitTypeAnswer", _
        RuleVariableTypes.Question, winProps.QV2_UnitType_UnitTypeAnswer, _
        RuleSections.Undefined, "Unit Type", "Unit Type"))
Case "Right Jamb"
    rc = GetWindowInstructionValue_Case863_R70194(AssemblyID, InstructionID, rc, oRule, winProps)
End Select
        ' Returns rc as changed by the jamb rule that matched, or unchanged if none matched.
        Return rc
    End Function

    ''' <summary>
    ''' For "Jambs", the value is kept as "PRODUCE" only for assembly IDs 127, 128, 214 and 215, the
    ''' union of the IDs allowed for the left and right jamb.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case863_R70192(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String,
                                                             ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV863) As String
        Dim strTempValue As String = String.Empty

        'IF Installation_Method does NOT equal 'Site Trim Pocket' AND Installation_Method does NOT equal 'Site Trim Exterior' AND Installation_Method does NOT equal 'Site Trim Interior' 
        If AssemblyID <> 128 _
        AndAlso AssemblyID <> 127 _
        AndAlso AssemblyID <> 214 _
        AndAlso AssemblyID <> 215 Then
            'SET DoNotProduce to "DO NOT " (string)
            strTempValue = "DO NOT "
            ' For example, ID 216 makes this "DO NOT PRODUCE".
            rc = strTempValue + rc
            ' Logged under rule 70191 as a Prefix.
            AddHistoryLogEntryStandardValueRule(70191, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Prefix, BomHistoryTargets.Comp_Dim_Field, "DO NOT ")
        End If

        Return rc
    End Function
    ''' <summary>
    ''' For a left jamb, production is kept only for ID 127 or 214; any other ID gets the prefix.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case863_R70193(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String,
                                                             ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV863) As String
        Dim strTempValue As String = String.Empty

        'IF Installation_Method does NOT equal 'Site Trim Interior' AND Installation_Method does NOT equal 'Site Trim Both Sides' 
        If AssemblyID <> 127 _
        AndAlso AssemblyID <> 214 Then
            'SET DoNotProduce to "DO NOT " (string)
            strTempValue = "DO NOT "
            ' "DO NOT " goes in front of the incoming "PRODUCE".
            rc = strTempValue + rc
            ' Logged under rule 70187.
            AddHistoryLogEntryStandardValueRule(70187, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Prefix, BomHistoryTargets.Comp_Dim_Field, "DO NOT ")
        End If

        Return rc
    End Function
    ''' <summary>
    ''' For a right jamb, production is kept only for ID 128 or 215, the counterparts of the
    ''' left-jamb pair.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case863_R70194(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String,
                                                             ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV863) As String
        Dim strTempValue As String = String.Empty

        'IF Installation_Method does NOT equal 'Site Trim Interior' AND Installation_Method does NOT equal 'Site Trim Both Sides' 
        If AssemblyID <> 128 _
        AndAlso AssemblyID <> 215 Then
            'SET DoNotProduce to "DO NOT " (string)
            strTempValue = "DO NOT "
            ' For example, ID 127, which the left jamb accepts, gets "DO NOT " here.
            rc = strTempValue + rc
            ' Logged under rule 70188.
            AddHistoryLogEntryStandardValueRule(70188, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Prefix, BomHistoryTargets.Comp_Dim_Field, "DO NOT ")
        End If

        Return rc
    End Function
    ''' <summary>
    ''' For brickmould, production is kept only for assembly ID 213.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case863_R70186(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String,
                                                             ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV863) As String
        Dim strTempValue As String = String.Empty

        'IF Installation_Method does NOT equal 'Site Trim Pocket' 
        If AssemblyID <> 213 Then
            'SET DoNotProduce to "DO NOT " (string)
            strTempValue = "DO NOT "
            ' Any ID other than 213, including 0, gets the prefix.
            rc = strTempValue + rc
            ' Logged under rule 70185.
            AddHistoryLogEntryStandardValueRule(70185, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Prefix, BomHistoryTargets.Comp_Dim_Field, "DO NOT ")
        End If

        Return rc
    End Function
    ''' <summary>
    ''' For screen only, production is kept only for ID 24 or 39.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case863_R70181(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String,
                                                             ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV863) As String
        Dim strTempValue As String = String.Empty

        'IF Installation_Method does NOT equal 'Retrofit' AND Installation_Method does NOT equal 'Site Trim Both Sides' 
        If AssemblyID <> 24 _
        AndAlso AssemblyID <> 39 Then
            'SET DoNotProduce to "DO NOT " (string)
            strTempValue = "DO NOT "
            ' For example, ID 21 becomes "DO NOT PRODUCE".
            rc = strTempValue + rc
            ' Logged under rule 70179.
            AddHistoryLogEntryStandardValueRule(70179, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Prefix, BomHistoryTargets.Comp_Dim_Field, "DO NOT ")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' For panel only, the test is reversed: the listed IDs 21, 126, 127, 128 and 129 get "DO NOT
    ''' ", and every other ID stays "PRODUCE".
    ''' </summary>
    Private Function GetWindowInstructionValue_Case863_R70180(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String,
                                                             ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV863) As String
        Dim strTempValue As String = String.Empty

        ' For example, ID 127 gets the prefix here, while in the left-jamb rule it keeps
        ' production.
        If AssemblyID = 21 _
        OrElse AssemblyID = 126 _
        OrElse AssemblyID = 129 _
        OrElse AssemblyID = 127 _
        OrElse AssemblyID = 128 Then
            'SET DoNotProduce to "DO NOT " (string)
            strTempValue = "DO NOT "
            ' The prefix goes in front of the current value, as in the other "DO NOT " rules.
            rc = strTempValue + rc
            ' Logged under rule 70178.
            AddHistoryLogEntryStandardValueRule(70178, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Prefix, BomHistoryTargets.Comp_Dim_Field, "DO NOT ")
        End If

        ' Returns rc, prefixed or unchanged.
        Return rc
    End Function


End Class
