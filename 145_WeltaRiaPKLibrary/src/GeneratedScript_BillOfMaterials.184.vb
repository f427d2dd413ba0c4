' Holds lookup routines that compute bill-of-materials instruction results for a window. The
' assembly 907 rule functions each take the running result rc, test window answers through
' CSRuleVariableValue, and either overwrite rc with a literal ("INCLUDED", "PTO" or "NONE") and
' log it, or hand rc back unchanged so an earlier rule's value survives. The instruction routines
' for 908 and 572 build a BOMRule and BOMLookupRoutineAttributes from the source window. They then
' derive numbers from other instruction values of the current assembly, parsing with
' FormatAsSingle and formatting with SingleToString. Every value they set is written to the
' history log with its rule id and action.
Partial Public Class GeneratedScript_BillOfMaterials
        Inherits NonCS_BillOfMaterials

#Region "LookupRoutines"
#Region "Assemblies"
#Region "Assembly_907"

	''' <summary>
	''' Sets "INCLUDED" when the sidelite glass family answer equals one of four values, or the door
	''' glass family answer equals one of five, or the sidelite answer equals the specialty value.
	''' Otherwise it returns the caller's rc untouched. For example, an empty sidelite answer with a
	''' door answer equal to the fifth door value fails every sidelite test, matches at the last
	''' door test, and yields "INCLUDED".
	''' </summary>
	Private Function GetWindowInstructionValue_Case907_R72180(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV907, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Dim sReturn As String = String.Empty
		Dim sValue As String
		Dim bProcessValue As Boolean

		' Loads the rule identifiers into oRule before any variable is read; each later
		' CSRuleVariableValue call receives this oRule, and the same rule id 71689 is used for the
		' history entry.
		oRule.SetMainProperties(CSRuleI.RuleI_71689, CSRuleS.RuleS_0, CSRuleA.RuleA_907, CSRuleN.RuleN_0, CSRuleA2.RuleA2_0, CSRuleAlias.RuleAlias_0)

		sValue = CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", CType(1, RuleVariableTypes), winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer, CType(0, RuleSections), "Sidelite Panel", "Sidelite Glass Family"))
		' This is a whole-value equality test, not a substring search, so an answer that only
		' contains the family name does not match.
		bProcessValue = (sValue = "Novatech Complete Line Glass")

		' Each following block runs only while no earlier test has matched, making an OR chain
		' that stops reading answers at the first match.
		If Not bProcessValue Then
			sValue = CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", CType(1, RuleVariableTypes), winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer, CType(0, RuleSections), "Sidelite Panel", "Sidelite Glass Family"))
			bProcessValue = (sValue = "Verre Complete Line Select")
		End If

		If Not bProcessValue Then
			sValue = CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", CType(1, RuleVariableTypes), winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer, CType(0, RuleSections), "Sidelite Panel", "Sidelite Glass Family"))
			bProcessValue = (sValue = "Vitre-Art Complete Line Glass")
		End If

		If Not bProcessValue Then
			sValue = CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", CType(1, RuleVariableTypes), winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer, CType(0, RuleSections), "Sidelite Panel", "Sidelite Glass Family"))
			bProcessValue = (sValue = "ODL Complete Line Glass")
		End If

		If Not bProcessValue Then
			' From here the chain tests the door panel's glass family answer instead of the
			' sidelite's.
			sValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", CType(1, RuleVariableTypes), winProps.QV2_DoorPanel_DoorGlassFamilyAnswer, CType(0, RuleSections), "Door Panel", "Door Glass Family"))
			bProcessValue = (sValue = "Novatech Complete Line Glass")
		End If

		If Not bProcessValue Then
			sValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", CType(1, RuleVariableTypes), winProps.QV2_DoorPanel_DoorGlassFamilyAnswer, CType(0, RuleSections), "Door Panel", "Door Glass Family"))
			bProcessValue = (sValue = "Verre Complete Line Select")
		End If

		If Not bProcessValue Then
			sValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", CType(1, RuleVariableTypes), winProps.QV2_DoorPanel_DoorGlassFamilyAnswer, CType(0, RuleSections), "Door Panel", "Door Glass Family"))
			bProcessValue = (sValue = "Vitre-Art Complete Line Glass")
		End If

		If Not bProcessValue Then
			sValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", CType(1, RuleVariableTypes), winProps.QV2_DoorPanel_DoorGlassFamilyAnswer, CType(0, RuleSections), "Door Panel", "Door Glass Family"))
			bProcessValue = (sValue = "ODL Complete Line Glass")
		End If

		If Not bProcessValue Then
			sValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", CType(1, RuleVariableTypes), winProps.QV2_DoorPanel_DoorGlassFamilyAnswer, CType(0, RuleSections), "Door Panel", "Door Glass Family"))
			bProcessValue = (sValue = "Specialty Complete Line Glass")
		End If

		If Not bProcessValue Then
			' The sidelite answer gets one more chance here, for the specialty value, and only
			' after all the door tests have failed.
			sValue = CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", CType(1, RuleVariableTypes), winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer, CType(0, RuleSections), "Sidelite Panel", "Sidelite Glass Family"))
			bProcessValue = (sValue = "Specialty Complete Line Glass")
		End If

		' History is logged only on a match, so a window that matches nothing leaves no entry for
		' this rule.
		If bProcessValue Then

			' set return value
			sReturn = "INCLUDED"
			rc = sReturn
			AddHistoryLogEntryStandardValueRule(CSRuleI.RuleI_71689, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionResult, "INCLUDED")

		End If

		' When nothing matched, rc still holds the value the caller passed in.
		Return rc
	End Function

	''' <summary>
	''' Works in two stages: it always sets "INCLUDED" first, then replaces it with "PTO" when the
	''' glass family answer for the relevant panel is one of two standard values. The incoming rc is
	''' therefore never returned as is. For example, a non-PatioEntry window with door answer
	''' "Standard Complete Line" fails the first three tests and matches the fourth, so the result
	''' is "PTO".
	''' </summary>
	Private Function GetWindowInstructionValue_Case907_R81344(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV907, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Dim sReturn As String = String.Empty
		Dim bProcessValue As Boolean

		' standard value
		bProcessValue = True
		' bProcessValue was just forced to True, so this default is applied and logged on every
		' call.
		If bProcessValue Then

			' set return value
			sReturn = "INCLUDED"
			rc = sReturn
			AddHistoryLogEntryStandardValueRule(CSRuleI.RuleI_81345, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionResult, "INCLUDED")

		End If

		' The rule properties are set only after the default has been logged, so the default entry
		' is recorded under its own rule id, 81345, before the conditional rule's identity is
		' loaded.
		oRule.SetMainProperties(CSRuleI.RuleI_71695, CSRuleS.RuleS_0, CSRuleA.RuleA_907, CSRuleN.RuleN_0, CSRuleA2.RuleA2_0, CSRuleAlias.RuleAlias_0)

		' The product type decides which answer counts: non-PatioEntry windows are judged by the
		' door glass family, PatioEntry windows by the sidelite glass family. AndAlso skips the
		' lookup entirely when the type test fails.
		bProcessValue = ((winProps.iPType <> ProductTypes.PatioEntry) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", CType(1, RuleVariableTypes), winProps.QV2_DoorPanel_DoorGlassFamilyAnswer, CType(0, RuleSections), "Door Panel", "Door Glass Family")) = "Standard Quick Ship"))

		If Not bProcessValue Then
			' Each type test is the exact opposite of the one before it, so for any window only
			' two of the four tests actually read an answer.
			bProcessValue = ((winProps.iPType = ProductTypes.PatioEntry) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", CType(1, RuleVariableTypes), winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer, CType(0, RuleSections), "Sidelite Panel", "Sidelite Glass Family")) = "Standard Quick Ship"))
		End If

		If Not bProcessValue Then
			bProcessValue = ((winProps.iPType = ProductTypes.PatioEntry) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteGlassFamilyAnswer", CType(1, RuleVariableTypes), winProps.QV4_SidelitePanel_SideliteGlassFamilyAnswer, CType(0, RuleSections), "Sidelite Panel", "Sidelite Glass Family")) = "Standard Complete Line"))
		End If

		If Not bProcessValue Then
			bProcessValue = ((winProps.iPType <> ProductTypes.PatioEntry) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", CType(1, RuleVariableTypes), winProps.QV2_DoorPanel_DoorGlassFamilyAnswer, CType(0, RuleSections), "Door Panel", "Door Glass Family")) = "Standard Complete Line"))
		End If

		' A match here overwrites the "INCLUDED" default, and the history shows both the SetValue
		' to "INCLUDED" and the later one to "PTO".
		If bProcessValue Then

			' set return value
			sReturn = "PTO"
			rc = sReturn
			AddHistoryLogEntryStandardValueRule(CSRuleI.RuleI_71695, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionResult, "PTO")

		End If

		Return rc
	End Function

	''' <summary>
	''' Returns "PTO" when the door glass size answer contains any of six shape words, and otherwise
	''' when the sidelite glass size answer contains one of them. The search ignores case and
	''' matches anywhere in the text, so an answer such as "Half Round 22x36" matches at the first
	''' test, on "Round". With no match, the caller's rc is returned.
	''' </summary>
	Private Function GetWindowInstructionValue_Case907_R71747(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV907, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Dim sReturn As String = String.Empty
		Dim bProcessValue As Boolean

		oRule.SetMainProperties(CSRuleI.RuleI_71746, CSRuleS.RuleS_0, CSRuleA.RuleA_907, CSRuleN.RuleN_0, CSRuleA2.RuleA2_0, CSRuleAlias.RuleAlias_0)

		' The null-or-empty check comes first, and AndAlso skips IndexOf when it fails, so a
		' missing answer counts as no match. IndexOf returning 0 or more means the word was found
		' at any position.
		bProcessValue = (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", CType(1, RuleVariableTypes), winProps.QV7_DoorPanel_GlassSizeAnswer, CType(0, RuleSections), "Door Panel", "Glass Size"))) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", CType(1, RuleVariableTypes), winProps.QV7_DoorPanel_GlassSizeAnswer, CType(0, RuleSections), "Door Panel", "Glass Size")).IndexOf("Round", StringComparison.InvariantCultureIgnoreCase) >= 0))

		If Not bProcessValue Then
			bProcessValue = (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", CType(1, RuleVariableTypes), winProps.QV7_DoorPanel_GlassSizeAnswer, CType(0, RuleSections), "Door Panel", "Glass Size"))) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", CType(1, RuleVariableTypes), winProps.QV7_DoorPanel_GlassSizeAnswer, CType(0, RuleSections), "Door Panel", "Glass Size")).IndexOf("Half", StringComparison.InvariantCultureIgnoreCase) >= 0))
		End If

		If Not bProcessValue Then
			bProcessValue = (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", CType(1, RuleVariableTypes), winProps.QV7_DoorPanel_GlassSizeAnswer, CType(0, RuleSections), "Door Panel", "Glass Size"))) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", CType(1, RuleVariableTypes), winProps.QV7_DoorPanel_GlassSizeAnswer, CType(0, RuleSections), "Door Panel", "Glass Size")).IndexOf("Arch", StringComparison.InvariantCultureIgnoreCase) >= 0))
		End If

		If Not bProcessValue Then
			bProcessValue = (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", CType(1, RuleVariableTypes), winProps.QV7_DoorPanel_GlassSizeAnswer, CType(0, RuleSections), "Door Panel", "Glass Size"))) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", CType(1, RuleVariableTypes), winProps.QV7_DoorPanel_GlassSizeAnswer, CType(0, RuleSections), "Door Panel", "Glass Size")).IndexOf("Oval", StringComparison.InvariantCultureIgnoreCase) >= 0))
		End If

		If Not bProcessValue Then
			bProcessValue = (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", CType(1, RuleVariableTypes), winProps.QV7_DoorPanel_GlassSizeAnswer, CType(0, RuleSections), "Door Panel", "Glass Size"))) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", CType(1, RuleVariableTypes), winProps.QV7_DoorPanel_GlassSizeAnswer, CType(0, RuleSections), "Door Panel", "Glass Size")).IndexOf("Scroll", StringComparison.InvariantCultureIgnoreCase) >= 0))
		End If

		If Not bProcessValue Then
			bProcessValue = (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", CType(1, RuleVariableTypes), winProps.QV7_DoorPanel_GlassSizeAnswer, CType(0, RuleSections), "Door Panel", "Glass Size"))) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_GlassSizeAnswer", CType(1, RuleVariableTypes), winProps.QV7_DoorPanel_GlassSizeAnswer, CType(0, RuleSections), "Door Panel", "Glass Size")).IndexOf("Camber", StringComparison.InvariantCultureIgnoreCase) >= 0))
		End If

		If Not bProcessValue Then
			' The chain now tests the same six words in the sidelite panel's glass size answer.
			bProcessValue = (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", CType(1, RuleVariableTypes), winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, CType(0, RuleSections), "Sidelite Panel", "Sidelite Glass Size"))) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", CType(1, RuleVariableTypes), winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, CType(0, RuleSections), "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Round", StringComparison.InvariantCultureIgnoreCase) >= 0))
		End If

		If Not bProcessValue Then
			bProcessValue = (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", CType(1, RuleVariableTypes), winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, CType(0, RuleSections), "Sidelite Panel", "Sidelite Glass Size"))) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", CType(1, RuleVariableTypes), winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, CType(0, RuleSections), "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Half", StringComparison.InvariantCultureIgnoreCase) >= 0))
		End If

		If Not bProcessValue Then
			bProcessValue = (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", CType(1, RuleVariableTypes), winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, CType(0, RuleSections), "Sidelite Panel", "Sidelite Glass Size"))) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", CType(1, RuleVariableTypes), winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, CType(0, RuleSections), "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Arch", StringComparison.InvariantCultureIgnoreCase) >= 0))
		End If

		If Not bProcessValue Then
			bProcessValue = (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", CType(1, RuleVariableTypes), winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, CType(0, RuleSections), "Sidelite Panel", "Sidelite Glass Size"))) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", CType(1, RuleVariableTypes), winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, CType(0, RuleSections), "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Oval", StringComparison.InvariantCultureIgnoreCase) >= 0))
		End If

		If Not bProcessValue Then
			bProcessValue = (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", CType(1, RuleVariableTypes), winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, CType(0, RuleSections), "Sidelite Panel", "Sidelite Glass Size"))) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", CType(1, RuleVariableTypes), winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, CType(0, RuleSections), "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Scroll", StringComparison.InvariantCultureIgnoreCase) >= 0))
		End If

		If Not bProcessValue Then
			bProcessValue = (Not String.IsNullOrEmpty(CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", CType(1, RuleVariableTypes), winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, CType(0, RuleSections), "Sidelite Panel", "Sidelite Glass Size"))) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SideliteGlassSizeAnswer", CType(1, RuleVariableTypes), winProps.QV8_SidelitePanel_SideliteGlassSizeAnswer, CType(0, RuleSections), "Sidelite Panel", "Sidelite Glass Size")).IndexOf("Camber", StringComparison.InvariantCultureIgnoreCase) >= 0))
		End If

		' Only a match replaces rc and logs history; otherwise nothing is recorded for this rule.
		If bProcessValue Then

			' set return value
			sReturn = "PTO"
			rc = sReturn
			AddHistoryLogEntryStandardValueRule(CSRuleI.RuleI_71746, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionResult, "PTO")

		End If

		Return rc
	End Function

	''' <summary>
	''' Has no conditions: it always replaces rc with "NONE" and logs that under its rule id,
	''' discarding whatever value the caller passed in.
	''' </summary>
	Private Function GetWindowInstructionValue_Case907_R71694(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV907, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Dim sReturn As String = String.Empty
		Dim bProcessValue As Boolean

		' standard value
		bProcessValue = True
		If bProcessValue Then

			' set return value
			sReturn = "NONE"
			rc = sReturn
			AddHistoryLogEntryStandardValueRule(CSRuleI.RuleI_71692, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionResult, "NONE")

		End If

		Return rc
	End Function

#End Region ' END Assembly_907
#End Region ' END Assemblies
#Region "Instructions"
#Region "Instruction_908"

	''' <summary>
	''' Computes (height + width) × 2 from two other instruction values of the current assembly,
	''' logging each step. For example, a height of "30" and a width of "20" give 50 after the add
	''' and 100 after the multiply. A non-numeric intermediate value is carried through as text
	''' instead of being computed.
	''' </summary>
	Private Function GetWindowInstructionValue_Case908(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim rc As String = String.Empty
		Dim bIsResult As Boolean
		Dim aWindow As AWindow
		Dim VSAWrapping As MIREVELWrapping
		Dim aGrilleApp As AGrilleApp = Nothing
		Dim attributes As BOMLookupRoutineAttributes
		Dim oRule As BOMRule
		Dim regularVar As String = String.Empty
		Dim quantity As Single = 0
		Dim sMultiplier As Single = 0

		' get values to determine lookup
		aWindow = SourceWindow
		VSAWrapping = Nothing
		aGrilleApp = Nothing
		' The wrapping and grille app are read from the window and attached to oRule together with
		' the window itself.
		VSAWrapping = aWindow.ParentWrapping
		aGrilleApp = aWindow.Grilleapp
		oRule = New BOMRule
		oRule.Window = aWindow
		oRule.Wrapping = VSAWrapping
		oRule.GrilleApp = aGrilleApp
		' The attributes carry the window and assembly id that GetOtherAssemblyInstructionValue
		' uses to resolve "Current Assembly".
		attributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
		bIsResult = False

		' standard value
        bIsResult = True
        ' bIsResult was set to True just above, so this block runs on every call.
        If bIsResult Then

            ' other assembly instruction then standard values to follow
            regularVar = GetOtherAssemblyInstructionValue(attributes, "Current Assembly", "Glass Moulding Height")
            ' rc starts as the height value exactly as returned, still as text.
            rc = regularVar
            AddHistoryLogEntryVirtualFunctionRule(CSRuleI.RuleI_71649, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionResult, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Moulding Height")
            regularVar = GetOtherAssemblyInstructionValue(attributes, "Current Assembly", "Glass Moulding Width")
            ' If FormatAsSingle accepts both rc and the width, they are summed and reformatted. If
            ' the width is not numeric, the width text replaces rc. If rc is non-empty but not
            ' numeric, rc is kept as it is. If rc is empty, it becomes the error template filled
            ' with the rule id and the operation.
            If FormatAsSingle(rc, quantity) Then
                If FormatAsSingle(regularVar, sMultiplier) Then
                    quantity += sMultiplier
                    rc = SingleToString(quantity)
                Else
                    rc = regularVar
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "71650", "add to")
            End If
            ' This entry is written after the arithmetic, so it records the sum (or the text that
            ' replaced it) under the AddToValue action.
            AddHistoryLogEntryVirtualFunctionRule(CSRuleI.RuleI_71650, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToValue, BomHistoryTargets.InstructionResult, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Moulding Width")
            ' The constant factor goes through the same parse path as a looked-up value, so the
            ' multiply step follows the same pass-through and error rules as the add step.
            regularVar = "2"
            If FormatAsSingle(rc, quantity) Then
                If FormatAsSingle(regularVar, sMultiplier) Then
                    quantity *= sMultiplier
                    rc = SingleToString(quantity)
                Else
                    rc = regularVar
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "71651", "multiply by")
            End If
            AddHistoryLogEntryStandardValueRule(CSRuleI.RuleI_71651, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Multiply, BomHistoryTargets.InstructionResult, "2")

        End If

        ' With the example inputs above, this returns the text SingleToString produces for 100.
        Return rc
	End Function

#End Region ' END Instruction_908
#Region "Instruction_572"

	''' <summary>
	''' Sends the instruction to one of two rule functions depending on the assembly id. The two
	''' conditions are exact complements: ids 55 through 59 go to R72631, and every other id goes to
	''' R72630. Exactly one of them runs, and each receives the empty starting rc.
	''' </summary>
	Private Function GetWindowInstructionValue_Case572(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
		Dim rc As String = String.Empty
		Dim bIsResult As Boolean
		Dim aWindow As AWindow
		Dim VSAWrapping As MIREVELWrapping
		Dim aGrilleApp As AGrilleApp = Nothing
		Dim attributes As BOMLookupRoutineAttributes
		Dim oRule As BOMRule

		' get values to determine lookup
		aWindow = SourceWindow
		VSAWrapping = Nothing
		aGrilleApp = Nothing
		VSAWrapping = aWindow.ParentWrapping
		aGrilleApp = aWindow.Grilleapp
		oRule = New BOMRule
		oRule.Window = aWindow
		oRule.Wrapping = VSAWrapping
		oRule.GrilleApp = aGrilleApp
		attributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

		' Override Results called by Other Assemblies for multiple assemblies
		bIsResult = (AssemblyID <> 56)
		bIsResult = bIsResult AndAlso (AssemblyID <> 55)
		bIsResult = bIsResult AndAlso (AssemblyID <> 57)
		bIsResult = bIsResult AndAlso (AssemblyID <> 58)
		bIsResult = bIsResult AndAlso (AssemblyID <> 59)
		If bIsResult Then
			rc = GetWindowInstructionValue_Case572_R72630(AssemblyID, InstructionID, rc, oRule, attributes)
		End If
		' The OR chain is the complement of the test above, true only for ids 55 through 59.
		bIsResult = (AssemblyID = 55)
		bIsResult = bIsResult OrElse (AssemblyID = 56)
		bIsResult = bIsResult OrElse (AssemblyID = 57)
		bIsResult = bIsResult OrElse (AssemblyID = 58)
		bIsResult = bIsResult OrElse (AssemblyID = 59)
		If bIsResult Then
			rc = GetWindowInstructionValue_Case572_R72631(AssemblyID, InstructionID, rc, oRule, attributes)
		End If

		Return rc
	End Function

	''' <summary>
	''' Sets the result to the current assembly's glass width plus 2. For example, "24.5" becomes
	''' 26.5. A non-numeric width is passed through unchanged, and an empty width produces the
	''' formatted error text for rule 49354.
	''' </summary>
	Private Function GetWindowInstructionValue_Case572_R72630(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Dim regularVar As String = String.Empty
		Dim quantity As Single = 0
		Dim sMultiplier As Single = 0
		Dim bIsResult As Boolean = False

		' standard value
        bIsResult = True
        If bIsResult Then

            ' other assembly instruction then standard values to follow
            regularVar = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Width")
            ' The looked-up width is logged as a SetValue before the addition, so the history
            ' shows both the raw value and the sum.
            rc = regularVar
            AddHistoryLogEntryVirtualFunctionRule(CSRuleI.RuleI_49349, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionResult, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Width")
            regularVar = "2"
            If FormatAsSingle(rc, quantity) Then
                If FormatAsSingle(regularVar, sMultiplier) Then
                    quantity += sMultiplier
                    rc = SingleToString(quantity)
                Else
                    rc = regularVar
                End If
            ElseIf rc.Length = 0 Then
                rc = String.Format(m_sError, "49354", "add to")
            End If
            ' Logged as AddToValue with the constant "2" as its argument.
            AddHistoryLogEntryStandardValueRule(CSRuleI.RuleI_49354, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToValue, BomHistoryTargets.InstructionResult, "2")

        End If

        Return rc
	End Function

	''' <summary>
	''' Replaces rc with the moulding width instruction of one numbered panel, chosen by assembly
	''' id: 55 selects panel 1, 71 panel 2, 111 panel 3 and 116 panel 4. The ids are distinct, so at
	''' most one branch applies. Any other id returns rc as it was passed in, which from Case572 is
	''' an empty string.
	''' </summary>
	Private Function GetWindowInstructionValue_Case572_R72631(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
		Dim regularVar As String = String.Empty
		Dim bIsResult As Boolean = False

		bIsResult = (AssemblyID = 55)
		If bIsResult Then

			' other assembly instruction then standard value to follow
			regularVar = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #1 Moulding Width")
			' The value is stored exactly as returned, with no numeric parsing, so it may be empty
			' or non-numeric text.
			rc = regularVar
			AddHistoryLogEntryVirtualFunctionRule(CSRuleI.RuleI_49379, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionResult, "Get Other Assembly Instruction Value", "Current Assembly", "Noble Panel #1 Moulding Width")

		End If

		bIsResult = (AssemblyID = 71)
		If bIsResult Then

			' other assembly instruction then standard value to follow
			regularVar = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #2 Moulding Width")
			rc = regularVar
			AddHistoryLogEntryVirtualFunctionRule(CSRuleI.RuleI_49384, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionResult, "Get Other Assembly Instruction Value", "Current Assembly", "Noble Panel #2 Moulding Width")

		End If

		bIsResult = (AssemblyID = 111)
		If bIsResult Then

			' other assembly instruction then standard value to follow
			regularVar = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #3 Moulding Width")
			rc = regularVar
			AddHistoryLogEntryVirtualFunctionRule(CSRuleI.RuleI_49389, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionResult, "Get Other Assembly Instruction Value", "Current Assembly", "Noble Panel #3 Moulding Width")

		End If

		bIsResult = (AssemblyID = 116)
		If bIsResult Then

			' other assembly instruction then standard value to follow
			regularVar = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #4 Moulding Width")
			rc = regularVar
			AddHistoryLogEntryVirtualFunctionRule(CSRuleI.RuleI_49394, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionResult, "Get Other Assembly Instruction Value", "Current Assembly", "Noble Panel #4 Moulding Width")

		End If

		' The result is the last branch's lookup when one matched, otherwise the incoming rc.
		Return rc
	End Function

#End Region ' END Instruction_572
#End Region ' END Instructions
#End Region ' END LookupRoutines
End Class
