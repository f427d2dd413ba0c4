' Works out one instruction value for a window by running three rules in a fixed order over
' answers read from that window. Non-Integral products are judged on the door executive panel
' answer and Integral products on the sidelite executive panel answer. One shared BOMRule is
' re-pointed with SetMainProperties before each rule, its conditions are tested through
' CSRuleVariableValue, and a rule that fires overwrites the running result. The first two rules
' assign fixed strings and write a history entry. The third passes the running result, the Rule,
' the window data and a BOMLookupRoutineAttributes object to a helper whose return replaces it, so
' the order of the rules decides the answer.
Imports ZALDETIA.Services.Data
Imports WeltaRia.PKLibrary.BOMValuesStructures
Imports WeltaRia.PKLibrary.TestHelper_BillOfMaterials
Imports WeltaRia.PKLibrary.GeneratedScript_TestHelper_BillOfMaterials
Imports WeltaRia.PKLibrary.Override_TestHelper_BillOfMaterials
Imports WeltaRia.PKLibrary.Miscellaneous
Imports WeltaRia.PKLibrary.GeneratedScript_MiscellaneousLibrary

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Returns the instruction value for SourceWindow. AssemblyID feeds the Lookup object, the
    ''' history entries and the helper, and InstructionID feeds only the history entries and the
    ''' helper; neither one chooses a branch here. The result starts as String.Empty and each rule
    ''' below can replace it, so the last rule that fires wins. For example, a non-Integral window
    ''' answering NP1 fails the first two rules, so the result is whatever the helper returns from
    ''' an empty starting value.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case177(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        ' SourceWindow must not be Nothing, because reading ParentWrapping and Grilleapp from it
        ' below would throw a NullReferenceException before any rule runs.
        Dim TheWindow As WeltaRia.AWindow = SourceWindow
        Dim TheWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim TheGrilleApp As WeltaRia.AGrilleApp = Nothing
        TheWrapping = TheWindow.ParentWrapping
        TheGrilleApp = TheWindow.Grilleapp
        ' All three rules share this one BOMRule. Its Window, Wrapping and GrilleApp stay fixed
        ' for the whole call, and SetMainProperties re-points it before each rule. Every
        ' CSRuleVariableValue call and the helper receive this same object, so its settings at the
        ' moment of a call depend on which SetMainProperties ran last.
        Dim Rule As New BOMRule
        Rule.Window = TheWindow
        Rule.Wrapping = TheWrapping
        Rule.GrilleApp = TheGrilleApp
        'Start of main function body
        Dim Retval As String = String.Empty
        ' RetValString holds a rule's literal before it is copied into Retval. Retval is the only
        ' value returned, and it keeps String.Empty until some rule assigns it.
        Dim RetValString As String = String.Empty
        ' Each rule reassigns this flag from scratch rather than combining it with the old value,
        ' so a match in one rule never leaks into the next. Within a rule it builds up an AndAlso
        ' chain, and later tests join it only through If Not.
        Dim DidSomethingThisTime As Boolean
        ' DATA is built once from the window. Each rule reads iPType from it to pick a branch,
        ' then reads either QV2_DoorPanel_ExecutivePanelAnswer or
        ' QV4_SidelitePanel_SideliteExecutivePanelAnswer for the answer comparisons.
        Dim DATA As New WindowInfo_WNAIV177(TheWindow)
        Dim Lookup As BOMLookupRoutineAttributes
        ' Lookup is built before any rule runs, but only the helper for the third rule consumes
        ' it.
        Lookup = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' This must run before the conditions so the shared Rule carries this rule's settings
        ' during the CSRuleVariableValue calls below. The same number is repeated as the first
        ' argument of the history call, and the two should be changed together.
        Rule.SetMainProperties(58583, 0, 177, 0, 0, 0)
        ' First rule, door branch: true only for a non-Integral product whose executive panel
        ' answer is none of the thirteen NP codes on this and the next twelve lines. So NP9 passes
        ' and NP3 fails. Each line repeats the CSRuleVariableValue call with an identical
        ' RuleVariable. AndAlso stops at the first false, so the calls after it are skipped.
        DidSomethingThisTime = ((DATA.iPType <> ProductTypes.Integral) AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", 1, DATA.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Unknown, "Door Panel", "Executive Panel")) <> "NP1"))
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", 1, DATA.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Unknown, "Door Panel", "Executive Panel")) <> "NP1-1")
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", 1, DATA.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Unknown, "Door Panel", "Executive Panel")) <> "NP2")
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", 1, DATA.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Unknown, "Door Panel", "Executive Panel")) <> "NP2-1")
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", 1, DATA.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Unknown, "Door Panel", "Executive Panel")) <> "NP3")
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", 1, DATA.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Unknown, "Door Panel", "Executive Panel")) <> "NP3-1")
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", 1, DATA.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Unknown, "Door Panel", "Executive Panel")) <> "NP4")
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", 1, DATA.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Unknown, "Door Panel", "Executive Panel")) <> "NP4-1")
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", 1, DATA.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Unknown, "Door Panel", "Executive Panel")) <> "NP5-1")
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", 1, DATA.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Unknown, "Door Panel", "Executive Panel")) <> "NP5")
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", 1, DATA.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Unknown, "Door Panel", "Executive Panel")) <> "NP6")
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", 1, DATA.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Unknown, "Door Panel", "Executive Panel")) <> "NP6-1")
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", 1, DATA.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Unknown, "Door Panel", "Executive Panel")) <> "NP7")
        ' The sidelite branch runs only when the door chain failed. It starts with the Integral
        ' test, so a non-Integral window that failed above stays false here. An Integral window
        ' passes only if its sidelite answer avoids NS1 to NS4 and the same thirteen NP codes, so
        ' NS5 passes and NS2 fails.
        If Not DidSomethingThisTime Then
            DidSomethingThisTime = ((DATA.iPType = ProductTypes.Integral) AndAlso ((CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NS1")))
            DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NS2")
            DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NS3")
            DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NS4")
            DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP1")
            DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP1-1")
            DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP2")
            DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP2-1")
            DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP3")
            DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP3-1")
            DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP4")
            DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP4-1")
            DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP5-1")
            DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP5")
            DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP6")
            DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP6-1")
            DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP7")
        End If
        ' Fires for either branch above. The value is a fixed string, not a computed number, and
        ' nothing here parses it.
        If DidSomethingThisTime Then
            RetValString = "5.125"
            Retval = RetValString
            ' Records a Set action on the Instruction target for this assembly and instruction. It
            ' passes both the assigned Retval and the literal text, so keep the last argument in
            ' step with the string assigned above.
            AddHistoryLogEntryStandardValueRule(58583, Retval, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Instruction, "5.125")
        End If
        ' Second rule; it overwrites the first rule's value if it fires. Its matches are NS4 or
        ' NP7 as the Integral sidelite answer, or NP7 as the non-Integral door answer. Each of
        ' those codes is on the first rule's exclude list for that product type. So for a given
        ' answer at most one of the two fixed values is set, as long as CSRuleVariableValue
        ' returns the same answer for the same RuleVariable.
        Rule.SetMainProperties(58584, 0, 177, 0, 0, 0)
        ' The three alternatives are joined by If Not, so each later test runs only when all
        ' earlier ones were false, which gives an OR across both product types. Example: an
        ' Integral window answering NP7 fails the NS4 test, passes the second test, and the door
        ' test is never evaluated.
        DidSomethingThisTime = ((DATA.iPType = ProductTypes.Integral) AndAlso ((CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) = "NS4")))
        If Not DidSomethingThisTime Then DidSomethingThisTime = ((DATA.iPType = ProductTypes.Integral) AndAlso ((CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) = "NP7")))
        If Not DidSomethingThisTime Then DidSomethingThisTime = ((DATA.iPType <> ProductTypes.Integral) AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", 1, DATA.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Unknown, "Door Panel", "Executive Panel")) = "NP7"))
        ' Retval is overwritten, not appended to. The history call mirrors the first rule's, with
        ' this rule's number and literal.
        If DidSomethingThisTime Then
            RetValString = "19.875"
            Retval = RetValString
            AddHistoryLogEntryStandardValueRule(58584, Retval, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Instruction, "19.875")
        End If
        ' Third rule. Unlike the first two, it passes 0 as the third setting and assigns no
        ' literal itself; the value comes from the helper below.
        Rule.SetMainProperties(58590, 0, 0, 0, 0, 0)
        ' Integral branch: the sidelite answer must avoid NS4 to NS9, NS89, NP7 to NP20, NP81,
        ' NP82 and NP12-1. This list differs from the first rule's, so some answers fire both
        ' rules. Example: Integral with NS2 fails the first rule and passes here, so the helper
        ' starts from an empty Retval. Integral with NS5 gets 5.125 from the first rule and fails
        ' here, so 5.125 is kept.
        DidSomethingThisTime = ((DATA.iPType = ProductTypes.Integral) AndAlso ((CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NS4")))
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NS5")
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NS6")
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NS7")
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NS8")
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NS9")
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NS89")
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP7")
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP8")
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP9")
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP10")
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP11")
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP12")
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP13")
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP14")
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP15")
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP16")
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP17")
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP18")
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP19")
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP20")
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP82")
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP81")
        DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", 1, DATA.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.Unknown, "Sidelite Panel", "Sidelite Executive Panel")) <> "NP12-1")
        ' The door branch is reached only when the Integral chain failed, and it starts with the
        ' non-Integral test. The executive panel answer must avoid NP7 to NP20, NP81, NP82 and
        ' NP12-1. Example: NP1 fails the first rule and passes here, so the helper starts from
        ' String.Empty. NP9 takes 5.125 from the first rule and fails here, so 5.125 is returned.
        If Not DidSomethingThisTime Then
            DidSomethingThisTime = ((DATA.iPType <> ProductTypes.Integral) AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", 1, DATA.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Unknown, "Door Panel", "Executive Panel")) <> "NP7"))
            DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", 1, DATA.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Unknown, "Door Panel", "Executive Panel")) <> "NP8")
            DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", 1, DATA.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Unknown, "Door Panel", "Executive Panel")) <> "NP9")
            DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", 1, DATA.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Unknown, "Door Panel", "Executive Panel")) <> "NP10")
            DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", 1, DATA.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Unknown, "Door Panel", "Executive Panel")) <> "NP11")
            DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", 1, DATA.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Unknown, "Door Panel", "Executive Panel")) <> "NP12")
            DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", 1, DATA.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Unknown, "Door Panel", "Executive Panel")) <> "NP13")
            DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", 1, DATA.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Unknown, "Door Panel", "Executive Panel")) <> "NP14")
            DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", 1, DATA.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Unknown, "Door Panel", "Executive Panel")) <> "NP15")
            DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", 1, DATA.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Unknown, "Door Panel", "Executive Panel")) <> "NP16")
            DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", 1, DATA.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Unknown, "Door Panel", "Executive Panel")) <> "NP17")
            DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", 1, DATA.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Unknown, "Door Panel", "Executive Panel")) <> "NP18")
            DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", 1, DATA.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Unknown, "Door Panel", "Executive Panel")) <> "NP19")
            DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", 1, DATA.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Unknown, "Door Panel", "Executive Panel")) <> "NP20")
            DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", 1, DATA.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Unknown, "Door Panel", "Executive Panel")) <> "NP82")
            DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", 1, DATA.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Unknown, "Door Panel", "Executive Panel")) <> "NP81")
            DidSomethingThisTime = DidSomethingThisTime AndAlso (CSRuleVariableValue(Rule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", 1, DATA.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.Unknown, "Door Panel", "Executive Panel")) <> "NP12-1")
        End If
        ' The helper receives the running Retval, and its return replaces Retval outright. For an
        ' answer on neither exclude list, such as NP21 on a non-Integral window, the first rule
        ' sets 5.125 and the helper then starts from that value rather than from an empty string.
        ' It also reads the same Rule, DATA and Lookup built above.
        If DidSomethingThisTime Then
            Retval = GetWindowInstructionValue_Case177_R58590(AssemblyID, InstructionID, Retval, Rule, DATA, Lookup)
        End If
        ' With a consistent answer, every window reaches at least one assignment. An answer
        ' excluded by the first rule is either NS4 or NP7, which the second rule picks up, or it
        ' is outside the third rule's exclude list, which sends it to the helper. So String.Empty
        ' comes back only when the helper itself returns it.
        Return Retval
    End Function

End Class
