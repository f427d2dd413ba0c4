' Computes the value for window instruction case 670 by running two lookup-table rules in turn on
' one BOMRule built from the window, its parent wrapping and its application. Each rule first
' checks the swing orientation and hardware type answers. When both match, it reads the
' operation/venting answer, looks it up as an attribute in its own table, and logs the result to
' history. The second rule runs on the same rule object after the first, so if its condition also
' holds, its lookup replaces the first result.
Partial Public Class GeneratedScript_BillOfMaterials

    Private Function GetWindowInstructionValue_Case670(ByVal SourceWindow As AWindow, _
ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Stays empty unless one of the two rule conditions below matches, so the caller gets an
        ' empty string when no rule applies.
        Dim rc As String = String.Empty

        Dim oWin As AWindow = SourceWindow
        Dim oWrap As MIREVELWrapping = Nothing
        Dim app As AGrilleApp = Nothing

        oWrap = oWin.ParentWrapping
        app = oWin.Grilleapp

        ' One rule object serves both rules; SetMainProperties is called again before each
        ' condition, so each set of checks and lookups runs with that rule's main properties.
        Dim oRule As BOMRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = app

        'Call New Custom Data Rule for assembly '57310,57311'
        'Populate the rule class using data from each of the components and then run the rule.
        'Native code based on the framework for this language

        Dim tmpAttributeValue As String = String.Empty
        Dim QV5_Answer As String = ""      'Operation / Venting attribute

        ' Every answer compared or looked up below is read from this window snapshot and wrapped
        ' in a RuleVariable.
        Dim winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV670 = New WindowInfo_WNAIV670(oWin)

        oRule.SetMainProperties(57310, 0, 670, 0, 0, 0)

        ' AndAlso stops after a failed swing check, so the hardware answer is only evaluated for
        ' inswing units.
        If (CSRuleVariableValue(oRule, _
New RuleVariable("QV2_UnitType_SwingOrientationAnswer", _
			  RuleVariableTypes.Answer, _
			  winProps.QV2_UnitType_SwingOrientationAnswer, _
			  RuleSections.Primary, _
			  "Unit Type", _
			  "Swing Orientation")) = "Inswing" _
		AndAlso _
CSRuleVariableValue(oRule, _
New RuleVariable("QV4_Hardware_HardwareTypeAnswer", _
			  RuleVariableTypes.Answer, _
			  winProps.QV4_Hardware_HardwareTypeAnswer, _
			  RuleSections.Primary, _
			  "Hardware", _
			  "Hardware Type")) = "Bored Active and Semi-Active") _
		Then
            oRule.SetLookupProperties(370, 431, _
 "Second Panel Bored Inswing")

            QV5_Answer = CSRuleVariableValue(oRule, _
 New RuleVariable("QV5_UnitType_OperationVentingAnswer", _
				  RuleVariableTypes.Answer, _
				  winProps.QV5_UnitType_OperationVentingAnswer, _
				  RuleSections.Secondary, _
				  "Unit Type", _
				  "Operation / Venting"))
            ' The operation/venting answer is the lookup key; only the table argument differs
            ' between the two rules, 431 here and 432 below.
            tmpAttributeValue = DataAccess.LookupAttribute(QV5_Answer, _
							  String.Empty, _
							  String.Empty, "431")

            rc = tmpAttributeValue

            ' Logged only when the rule matched, with the lookup value just assigned to rc.
            AddHistoryLogEntryLookupTableRule(57310, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Get, BomHistoryTargets.Value, _
"Second Panel Bored Inswing")
        End If

        oRule.SetMainProperties(57311, 0, 670, 0, 0, 0)

        If (CSRuleVariableValue(oRule, _
New RuleVariable("QV2_UnitType_SwingOrientationAnswer", _
			  RuleVariableTypes.Answer, _
			  winProps.QV2_UnitType_SwingOrientationAnswer, _
			  RuleSections.Primary, _
			  "Unit Type", _
			  "Swing Orientation")) = "Outswing" _
		AndAlso _
CSRuleVariableValue(oRule, _
New RuleVariable("QV4_Hardware_HardwareTypeAnswer", _
			  RuleVariableTypes.Answer, _
			  winProps.QV4_Hardware_HardwareTypeAnswer, _
			  RuleSections.Primary, _
			  "Hardware", _
			  "Hardware Type")) = "Bored Active and Semi-Active") _
		Then
            oRule.SetLookupProperties(371, 432, _
 "Second Panel Boring Outswing")

            QV5_Answer = CSRuleVariableValue(oRule, _
 New RuleVariable("QV5_UnitType_OperationVentingAnswer", _
				  RuleVariableTypes.Answer, _
				  winProps.QV5_UnitType_OperationVentingAnswer, _
				  RuleSections.Secondary, _
				  "Unit Type", _
				  "Operation / Venting"))
            tmpAttributeValue = DataAccess.LookupAttribute(QV5_Answer, _
							  String.Empty, _
							  String.Empty, "432")

            rc = tmpAttributeValue

            AddHistoryLogEntryLookupTableRule(57311, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Get, BomHistoryTargets.Value, _
"Second Panel Boring Outswing")
        End If

        GetWindowInstructionValue_Case670 = rc
    End Function

End Class
