' Computes text values for bill-of-materials instructions on a window, with one function per
' instruction case. Each case function reads the window's parent wrapping and grille app into a
' BOMRule and then runs its rules in order. An unconditional default comes first, and later
' matching rules overwrite or extend it, so the last rule that applies decides the result. Every
' change is written to the history log with its rule number, action and value, so the log replays
' how the value was reached. Case 937 hands three groups of assembly IDs to helper functions that
' set a letter and append a digit, and case 622 sums three instruction values from the current
' assembly.
Option Strict Off
Option Explicit On

Imports ZALDETIA.ContainerLibrary
Imports WeltaRia
Imports WeltaRia.PKLibraryHelper
Imports Microsoft.VisualBasic


Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

	'Load: Is Panel Type GTGTG | Get Instruction Value
	Private Function GetWindowInstructionValue_Case809(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

		' Starts at "-1" and switches to a panel-count label only for the three product types
		' tested below; iPType holds one value per read, so at most one override applies.
		Dim rc As String

		rc = String.Empty
		Dim SelectedProduct As AWindow = SourceWindow
		Dim SelectedWrapping As MIREVELWrapping = Nothing
		Dim SelectedGrilleApp As AGrilleApp = Nothing
		' SourceWindow must not be Nothing, because its members are read here without a check.
		SelectedWrapping = SelectedProduct.ParentWrapping
		SelectedGrilleApp = SelectedProduct.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = SelectedProduct
		oRule.Wrapping = SelectedWrapping
		oRule.GrilleApp = SelectedGrilleApp

		Dim sValue As String
		sValue = String.Empty

		'WNAIV809
		Dim WindowInfo_WNAIV809 As New WindowInfo_WNAIV809(SelectedProduct)

		'R68752
		If (1 = 1) Then
			' The default is logged before any override, so the history shows "-1" followed by the
			' replacing value whenever a later rule matches.
			sValue = "-1"
			rc = sValue
			' The entry records the rule number, the resulting rc, both IDs, the SetValue action,
			' the instruction-value target and the literal that was applied.
			Me.AddHistoryLogEntryStandardValueRule(68752, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "-1")
		End If

		'R76181
		If (WindowInfo_WNAIV809.iPType = ProductTypes.GTGTG) Then
			' Example: a GTGTG product goes "-1" then "2 Panels", which gives two log entries.
			sValue = "2 Panels"
			rc = sValue
			Me.AddHistoryLogEntryStandardValueRule(76181, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "2 Panels")
		End If

		'R76182
		If (WindowInfo_WNAIV809.iPType = ProductTypes.TETGTG) OrElse (WindowInfo_WNAIV809.iPType = ProductTypes.MTMTGTTMTM) Then
			sValue = "3+ Panels"
			rc = sValue
			Me.AddHistoryLogEntryStandardValueRule(76182, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "3+ Panels")
		End If

		Return rc

	End Function

	'Load: @ | Get Instruction Value
	Private Function GetWindowInstructionValue_Case810(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

		' Only one unconditional rule exists here, so every call returns "-1" and logs rule 68753.
		Dim rc As String

		rc = String.Empty
		Dim SelectedProduct As AWindow = SourceWindow
		Dim SelectedWrapping As MIREVELWrapping = Nothing
		Dim SelectedGrilleApp As AGrilleApp = Nothing
		SelectedWrapping = SelectedProduct.ParentWrapping
		SelectedGrilleApp = SelectedProduct.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = SelectedProduct
		oRule.Wrapping = SelectedWrapping
		oRule.GrilleApp = SelectedGrilleApp

		Dim sValue As String
		sValue = String.Empty

		'R68753
		If (1 = 1) Then
			sValue = "-1"
			rc = sValue
			Me.AddHistoryLogEntryStandardValueRule(68753, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "-1")
		End If

		Return rc

	End Function

	'Load: Current Wrapping Main Slider | Set Sort Order
	Private Function GetWindowInstructionValue_Case937(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

		' Returns "Z" unless AssemblyID falls in one of the groups below. The three ten-ID groups
		' and the seven single IDs do not overlap, so at most one branch changes rc.
		Dim rc As String

		rc = String.Empty
		Dim SelectedProduct As AWindow = SourceWindow
		Dim SelectedWrapping As MIREVELWrapping = Nothing
		Dim SelectedGrilleApp As AGrilleApp = Nothing
		SelectedWrapping = SelectedProduct.ParentWrapping
		SelectedGrilleApp = SelectedProduct.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = SelectedProduct
		oRule.Wrapping = SelectedWrapping
		oRule.GrilleApp = SelectedGrilleApp

		Dim sValue As String
		sValue = String.Empty

		'R72474
		If (1 = 1) Then
			sValue = "Z"
			rc = sValue
			Me.AddHistoryLogEntryStandardValueRule(72474, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "Z")
		End If

		'R72476
		If (AssemblyID = 137) OrElse (AssemblyID = 216) OrElse (AssemblyID = 126) OrElse (AssemblyID = 129) OrElse (AssemblyID = 217) OrElse (AssemblyID = 127) OrElse (AssemblyID = 214) OrElse (AssemblyID = 128) OrElse (AssemblyID = 215) OrElse (AssemblyID = 198) Then
			' rc is passed ByVal and the helper builds a new string, so this assignment is what
			' carries the result back. Without it the value would stay "Z".
			rc = GetWindowInstructionValue_Case937_R72476(AssemblyID, InstructionID, rc, oRule)
		End If


		'R72483
		If (AssemblyID = 172) OrElse (AssemblyID = 174) OrElse (AssemblyID = 173) OrElse (AssemblyID = 175) OrElse (AssemblyID = 132) OrElse (AssemblyID = 171) OrElse (AssemblyID = 130) OrElse (AssemblyID = 169) OrElse (AssemblyID = 131) OrElse (AssemblyID = 170) Then
			' Example: AssemblyID 172 yields "Z", then the helper replaces it with "D" and appends
			' "2", giving "D2".
			rc = GetWindowInstructionValue_Case937_R72483(AssemblyID, InstructionID, rc, oRule)
		End If


		'R72485
		If (AssemblyID = 179) OrElse (AssemblyID = 180) OrElse (AssemblyID = 181) OrElse (AssemblyID = 182) OrElse (AssemblyID = 135) OrElse (AssemblyID = 178) OrElse (AssemblyID = 133) OrElse (AssemblyID = 177) OrElse (AssemblyID = 134) OrElse (AssemblyID = 176) Then
			' Example: AssemblyID 181 yields "G4" through the helper below.
			rc = GetWindowInstructionValue_Case937_R72485(AssemblyID, InstructionID, rc, oRule)
		End If


		'R72496
		If (AssemblyID = 193) Then
			' The E codes do not follow ID order: 193→E1, 196→E2, 195→E3, 197→E4, 194→E5.
			sValue = "E1"
			rc = sValue
			Me.AddHistoryLogEntryStandardValueRule(72496, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "E1")
		End If

		'R72497
		If (AssemblyID = 196) Then
			sValue = "E2"
			rc = sValue
			Me.AddHistoryLogEntryStandardValueRule(72497, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "E2")
		End If

		'R72498
		If (AssemblyID = 195) Then
			sValue = "E3"
			rc = sValue
			Me.AddHistoryLogEntryStandardValueRule(72498, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "E3")
		End If

		'R72499
		If (AssemblyID = 197) Then
			sValue = "E4"
			rc = sValue
			Me.AddHistoryLogEntryStandardValueRule(72499, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "E4")
		End If

		'R72500
		If (AssemblyID = 194) Then
			sValue = "E5"
			rc = sValue
			Me.AddHistoryLogEntryStandardValueRule(72500, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "E5")
		End If

		'R72502
		If (AssemblyID = 24) Then
			' IDs 24 and 39 give S1 and S2; any ID not listed anywhere in this function keeps "Z".
			sValue = "S1"
			rc = sValue
			Me.AddHistoryLogEntryStandardValueRule(72502, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "S1")
		End If

		'R72503
		If (AssemblyID = 39) Then
			sValue = "S2"
			rc = sValue
			Me.AddHistoryLogEntryStandardValueRule(72503, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "S2")
		End If

		Return rc

	End Function
	''' <summary>
	''' Replaces the incoming rc with "A" through a SetValue rule, which drops the caller's "Z". It
	''' then appends one digit chosen by ID pair. Nine of the caller's ten IDs have a digit; 137
	''' matches no pair and returns plain "A".
	''' </summary>
	Private Function GetWindowInstructionValue_Case937_R72476(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule) As String

		Dim sValue As String
		sValue = String.Empty
		'R72477
		If (1 = 1) Then
			sValue = "A"
			rc = sValue
			Me.AddHistoryLogEntryStandardValueRule(72477, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "A")
		End If
		'R72475
		If (AssemblyID = 126) OrElse (AssemblyID = 216) Then
			sValue = "1"
			' The ID pairs do not overlap, so exactly one AppendValue can fire here. For example,
			' 216 gives "A1" and 198 gives "A5".
			rc += sValue
			Me.AddHistoryLogEntryStandardValueRule(72475, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.InstructionValue, "1")
		End If
		'R72478
		If (AssemblyID = 127) OrElse (AssemblyID = 214) Then
			sValue = "2"
			rc += sValue
			Me.AddHistoryLogEntryStandardValueRule(72478, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.InstructionValue, "2")
		End If
		'R72479
		If (AssemblyID = 128) OrElse (AssemblyID = 215) Then
			sValue = "3"
			rc += sValue
			Me.AddHistoryLogEntryStandardValueRule(72479, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.InstructionValue, "3")
		End If
		'R72480
		If (AssemblyID = 129) OrElse (AssemblyID = 217) Then
			sValue = "4"
			rc += sValue
			Me.AddHistoryLogEntryStandardValueRule(72480, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.InstructionValue, "4")
		End If
		'R72481
		If (AssemblyID = 198) Then
			sValue = "5"
			rc += sValue
			Me.AddHistoryLogEntryStandardValueRule(72481, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.InstructionValue, "5")
		End If
		Return rc

	End Function
	''' <summary>
	''' Same pattern with prefix "D". All ten IDs the caller sends here map to a digit 1–5, so the
	''' result is always two characters, e.g. 169 gives "D1".
	''' </summary>
	Private Function GetWindowInstructionValue_Case937_R72483(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule) As String

		Dim sValue As String
		sValue = String.Empty
		'R72482
		If (1 = 1) Then
			sValue = "D"
			rc = sValue
			Me.AddHistoryLogEntryStandardValueRule(72482, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "D")
		End If
		'R72486
		If (AssemblyID = 130) OrElse (AssemblyID = 169) Then
			sValue = "1"
			' Appends rather than replaces, so the "D" set just above is kept in front of the
			' digit.
			rc += sValue
			Me.AddHistoryLogEntryStandardValueRule(72486, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.InstructionValue, "1")
		End If
		'R72489
		If (AssemblyID = 172) OrElse (AssemblyID = 174) Then
			sValue = "2"
			rc += sValue
			Me.AddHistoryLogEntryStandardValueRule(72489, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.InstructionValue, "2")
		End If
		'R72488
		If (AssemblyID = 132) OrElse (AssemblyID = 171) Then
			sValue = "3"
			rc += sValue
			Me.AddHistoryLogEntryStandardValueRule(72488, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.InstructionValue, "3")
		End If
		'R72490
		If (AssemblyID = 173) OrElse (AssemblyID = 175) Then
			sValue = "4"
			rc += sValue
			Me.AddHistoryLogEntryStandardValueRule(72490, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.InstructionValue, "4")
		End If
		'R72487
		If (AssemblyID = 131) OrElse (AssemblyID = 170) Then
			sValue = "5"
			rc += sValue
			Me.AddHistoryLogEntryStandardValueRule(72487, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.InstructionValue, "5")
		End If
		Return rc

	End Function
	''' <summary>
	''' Same pattern with prefix "G". All ten caller IDs are paired, e.g. 176 gives "G5" and 133
	''' gives "G1".
	''' </summary>
	Private Function GetWindowInstructionValue_Case937_R72485(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule) As String

		Dim sValue As String
		sValue = String.Empty
		'R72484
		If (1 = 1) Then
			sValue = "G"
			rc = sValue
			Me.AddHistoryLogEntryStandardValueRule(72484, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "G")
		End If
		'R72491
		If (AssemblyID = 133) OrElse (AssemblyID = 177) Then
			sValue = "1"
			' The digit is concatenated onto "G", and the log records the full combined value with
			' the AppendValue action.
			rc += sValue
			Me.AddHistoryLogEntryStandardValueRule(72491, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.InstructionValue, "1")
		End If
		'R72492
		If (AssemblyID = 179) OrElse (AssemblyID = 180) Then
			sValue = "2"
			rc += sValue
			Me.AddHistoryLogEntryStandardValueRule(72492, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.InstructionValue, "2")
		End If
		'R72493
		If (AssemblyID = 135) OrElse (AssemblyID = 178) Then
			sValue = "3"
			rc += sValue
			Me.AddHistoryLogEntryStandardValueRule(72493, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.InstructionValue, "3")
		End If
		'R72494
		If (AssemblyID = 181) OrElse (AssemblyID = 182) Then
			sValue = "4"
			rc += sValue
			Me.AddHistoryLogEntryStandardValueRule(72494, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.InstructionValue, "4")
		End If
		'R72495
		If (AssemblyID = 134) OrElse (AssemblyID = 176) Then
			sValue = "5"
			rc += sValue
			Me.AddHistoryLogEntryStandardValueRule(72495, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AppendValue, BomHistoryTargets.InstructionValue, "5")
		End If
		Return rc

	End Function

	'Load: Is Current Wrapping ILT Fastened | Set Sort Order
	Private Function GetWindowInstructionValue_Case828(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

		' "Regular" unless either dimension read by WindowInfo_WNAIV828 is below zero. Example:
		' width -1 with height 30 gives "Custom", while zero in both keeps "Regular", because the
		' test is strictly less than.
		Dim rc As String

		rc = String.Empty
		Dim SelectedProduct As AWindow = SourceWindow
		Dim SelectedWrapping As MIREVELWrapping = Nothing
		Dim SelectedGrilleApp As AGrilleApp = Nothing
		SelectedWrapping = SelectedProduct.ParentWrapping
		SelectedGrilleApp = SelectedProduct.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = SelectedProduct
		oRule.Wrapping = SelectedWrapping
		oRule.GrilleApp = SelectedGrilleApp

		Dim sValue As String
		sValue = String.Empty

		'Window Info WNAIV828
		Dim WindowInfo_WNAIV828 As New WindowInfo_WNAIV828(SelectedProduct)

		'R69139
		If (1 = 1) Then
			sValue = "Regular"
			rc = sValue
			Me.AddHistoryLogEntryStandardValueRule(69139, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "Regular")
		End If

		'R69140
		If (WindowInfo_WNAIV828.DV1_CallWidthValue < 0.0!) OrElse (WindowInfo_WNAIV828.DV2_CallHeightValue < 0.0!) Then
			sValue = "Custom"
			rc = sValue
			Me.AddHistoryLogEntryStandardValueRule(69140, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "Custom")
		End If

		Return rc

	End Function

	'Load: Single Custom Top Jamb | Get Aluminium Length | Start
	Private Function GetWindowInstructionValue_Case622(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

		' Adds the three "Aluminium Bend" instruction values of the current assembly and subtracts
		' 1.5. Example: "10", "12" and "8" give 30, so the result is the 28.5 produced by
		' SingleToString.
		Dim rc As String

		rc = String.Empty
		Dim SelectedProduct As AWindow = SourceWindow
		Dim SelectedWrapping As MIREVELWrapping = Nothing
		Dim SelectedGrilleApp As AGrilleApp = Nothing
		SelectedWrapping = SelectedProduct.ParentWrapping
		SelectedGrilleApp = SelectedProduct.Grilleapp
		Dim oRule As New BOMRule
		oRule.Window = SelectedProduct
		oRule.Wrapping = SelectedWrapping
		oRule.GrilleApp = SelectedGrilleApp

		Dim sValue As String
		sValue = String.Empty
		' The running total is not kept in aluTL between steps. Each step re-parses rc into aluTL,
		' so the sum passes through a string every time.
		Dim aluTL As Single = 0
		Dim aluTRSingle As Single = 0
		' The lookup attributes tie later GetOtherAssemblyInstructionValue calls to this window
		' and assembly, which "Current Assembly" refers to.
		Dim oRoutineAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

		If (1 = 1) Then
			' The first bend value is taken as-is through SetValue; only the later steps do
			' arithmetic.
			sValue = GetOtherAssemblyInstructionValue(oRoutineAttributes, "Current Assembly", "Aluminium Bend 1")
			rc = sValue
			' The virtual-function form of the log entry also records the lookup name and its two
			' arguments.
			Me.AddHistoryLogEntryVirtualFunctionRule(51195, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", "Current Assembly", "Aluminium Bend 1")

			sValue = GetOtherAssemblyInstructionValue(oRoutineAttributes, "Current Assembly", "Aluminium Bend 2")
			' FormatAsSingle serves as the parse test: both operands must parse before the sum
			' replaces rc.
			If FormatAsSingle(rc, aluTL) Then
				If FormatAsSingle(sValue, aluTRSingle) Then
					aluTL += aluTRSingle
					rc = SingleToString(aluTL)
				Else
					' If the total parses but the new operand does not, the operand's raw text
					' replaces rc, and later steps work from that text.
					rc = sValue
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "51196", "add to")
			End If
			Me.AddHistoryLogEntryVirtualFunctionRule(51196, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", "Current Assembly", "Aluminium Bend 2")

			' The third bend follows the same parse-and-add path, logged under rule 51197.
			sValue = GetOtherAssemblyInstructionValue(oRoutineAttributes, "Current Assembly", "Aluminium Bend 3")
			If FormatAsSingle(rc, aluTL) Then
				If FormatAsSingle(sValue, aluTRSingle) Then
					aluTL += aluTRSingle
					rc = SingleToString(aluTL)
				Else
					rc = sValue
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "51197", "add to")
			End If
			Me.AddHistoryLogEntryVirtualFunctionRule(51197, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", "Current Assembly", "Aluminium Bend 3")

			' The constant goes through the same string parse as the looked-up values, so the
			' subtraction obeys the same failure rules.
			sValue = "1.5"
			If FormatAsSingle(rc, aluTL) Then
				If FormatAsSingle(sValue, aluTRSingle) Then
					aluTL -= aluTRSingle
					rc = SingleToString(aluTL)
				Else
					rc = sValue
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "80112", "subtract from")
			End If
			' Logged as a standard-value rule with the SubtractValue action, since the operand is
			' a literal rather than a lookup.
			Me.AddHistoryLogEntryStandardValueRule(80112, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SubtractValue, BomHistoryTargets.InstructionValue, "1.5")
		End If
		' The result may be a number string, an operand's raw text, or an error message; no path
		' leaves it as an empty string after the first lookup fails empty.
		Return rc

	End Function

End Class
