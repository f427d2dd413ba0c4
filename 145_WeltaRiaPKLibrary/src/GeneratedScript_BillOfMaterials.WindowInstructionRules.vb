' Computes window bill-of-materials instruction values from frame-width and frame-option
' conditions, returning each result as a string. GetWindowInstructionValue_Case1004 sets a
' starting value of "0". For a listed set of series IDs it then hands rc to its R76286 rule
' method, which overwrites it with a width-based amount and may pass it on to further rule methods
' chosen by frame answers. The three Case1023 rule methods instead add fixed amounts onto the rc
' they receive. All of them share one caching pattern: each isCallFrameWidth(n) condition is
' computed only while its CFNotSet flag on winProps is set, and the flag is then cleared, so later
' checks on the same winProps read the stored CF_ value; every change to rc is logged through
' AddHistoryLogEntryStandardValueRule under its own rule number.
Imports WeltaRia


Partial Public Class GeneratedScript_BillOfMaterials
Inherits NonCS_BillOfMaterials

#Region "MAIN Process Item Window Instruction Rules"


#Region "MACROS Process Item Window Instruction Rules"
#Region "Wrapping Rules"
#Region "Wrapping Rules"

#End Region
#End Region

''' <summary>
''' Adds 120 to rc when the frame-width condition holds for 4 through 8, and separately adds 180
''' when it holds for 9, 10 or 12; no isCallFrameWidth(11) check is made here. The two additions are
''' independent blocks, so if conditions from both groups were true, both amounts would be added in
''' that order.
''' </summary>
Private Function GetWindowInstructionValue_Case1023_R76376(ByVal AssemblyID As Integer, ByVal InstructionID As Integer _
		, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1023 _
		, ByVal oAttributes As BOMLookupRoutineAttributes) As String
	' NewSum holds the current block's amount as text; the same string is also passed to the
	' history log as the value applied.
	Dim sCase1023_R76376_NewSum As String = String.Empty
	' TotVal and IncrVal are Single, so each sum carries single-precision rounding before
	' SingleToString turns it back into text.
	Dim iCase1023_R76376_TotVal, iCase1023_R76376_IncrVal As Single
	Dim bCondStatWrapAdd1023_R76376 As Boolean
	iCase1023_R76376_TotVal = 0
	iCase1023_R76376_IncrVal = 0


	' CustomCondition runs only while the CFNotSet flag is still set. Clearing the flag afterwards
	' makes every later check of this width on the same winProps, in this or any other rule
	' method, read the cached CF_ value instead of evaluating the condition again.
	If winProps.CFNotSet_isCallFrameWidth4 Then
		winProps.CF_isCallFrameWidth4 = CustomCondition("isCallFrameWidth(4)", New CustomBOMValueConditionParam(oAttributes))
		winProps.CFNotSet_isCallFrameWidth4 = False
	End If
	bCondStatWrapAdd1023_R76376 = winProps.CF_isCallFrameWidth4
	' Each further width is checked only while no earlier one has matched, giving an OR that stops
	' at the first true condition. Widths after the match are neither evaluated nor cached by this
	' chain.
	If bCondStatWrapAdd1023_R76376 = False Then
		If winProps.CFNotSet_isCallFrameWidth5 Then
			winProps.CF_isCallFrameWidth5 = CustomCondition("isCallFrameWidth(5)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth5 = False
		End If
		bCondStatWrapAdd1023_R76376 = winProps.CF_isCallFrameWidth5
	End If
	If bCondStatWrapAdd1023_R76376 = False Then
		If winProps.CFNotSet_isCallFrameWidth6 Then
			winProps.CF_isCallFrameWidth6 = CustomCondition("isCallFrameWidth(6)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth6 = False
		End If
		bCondStatWrapAdd1023_R76376 = winProps.CF_isCallFrameWidth6
	End If
	If bCondStatWrapAdd1023_R76376 = False Then
		If winProps.CFNotSet_isCallFrameWidth7 Then
			winProps.CF_isCallFrameWidth7 = CustomCondition("isCallFrameWidth(7)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth7 = False
		End If
		bCondStatWrapAdd1023_R76376 = winProps.CF_isCallFrameWidth7
	End If
	If bCondStatWrapAdd1023_R76376 = False Then
		If winProps.CFNotSet_isCallFrameWidth8 Then
			winProps.CF_isCallFrameWidth8 = CustomCondition("isCallFrameWidth(8)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth8 = False
		End If
		bCondStatWrapAdd1023_R76376 = winProps.CF_isCallFrameWidth8
	End If
	' Example: rc "270" with a width-5 match gives TotVal 270 and IncrVal 120, so rc becomes
	' SingleToString(390).
	If bCondStatWrapAdd1023_R76376 Then
		sCase1023_R76376_NewSum = "120"


		' FormatAsSingle is used as a try-conversion. Its Boolean result picks the branch, and the
		' converted rc lands in TotVal for the addition; when rc does not convert, rc is only
		' changed if it is empty.
		If FormatAsSingle(rc, iCase1023_R76376_TotVal) Then
			If FormatAsSingle(sCase1023_R76376_NewSum, iCase1023_R76376_IncrVal) Then
				iCase1023_R76376_TotVal += iCase1023_R76376_IncrVal
				rc = SingleToString(iCase1023_R76376_TotVal)
			Else
				' Reached only if the constant amount fails to convert. In that case rc takes the
				' amount text itself, dropping its previous value.
				rc = sCase1023_R76376_NewSum
			End If
		Else
			' An empty rc becomes the m_sError message, filled with the logging rule number and
			' "add to". A non-empty rc that does not convert is kept as it is, and no amount is
			' added.
			If rc.Length = 0 Then
				rc = String.Format(m_sError, "76375", "add to")
			End If
		End If

		' Logged as rule 76375 with the resulting rc and the amount, so an entry is written even
		' when rc ended up as the error text or unchanged.
		AddHistoryLogEntryStandardValueRule(76375, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToCalcValue, BomHistoryTargets.Instruction_Value, sCase1023_R76376_NewSum)
	End If

	' The width-9 check runs whether or not the first block matched, because the second group is
	' tested on its own. bCondStat is reassigned here rather than carried over from the first
	' group.
	If winProps.CFNotSet_isCallFrameWidth9 Then
		winProps.CF_isCallFrameWidth9 = CustomCondition("isCallFrameWidth(9)", New CustomBOMValueConditionParam(oAttributes))
		winProps.CFNotSet_isCallFrameWidth9 = False
	End If
	bCondStatWrapAdd1023_R76376 = winProps.CF_isCallFrameWidth9
	If bCondStatWrapAdd1023_R76376 = False Then
		If winProps.CFNotSet_isCallFrameWidth10 Then
			winProps.CF_isCallFrameWidth10 = CustomCondition("isCallFrameWidth(10)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth10 = False
		End If
		bCondStatWrapAdd1023_R76376 = winProps.CF_isCallFrameWidth10
	End If
	If bCondStatWrapAdd1023_R76376 = False Then
		If winProps.CFNotSet_isCallFrameWidth12 Then
			winProps.CF_isCallFrameWidth12 = CustomCondition("isCallFrameWidth(12)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth12 = False
		End If
		bCondStatWrapAdd1023_R76376 = winProps.CF_isCallFrameWidth12
	End If
	If bCondStatWrapAdd1023_R76376 Then
		' Example: rc "600" with a width-10 match gives 600 + 180 = 780, logged as rule 76377.
		sCase1023_R76376_NewSum = "180"


		If FormatAsSingle(rc, iCase1023_R76376_TotVal) Then
			If FormatAsSingle(sCase1023_R76376_NewSum, iCase1023_R76376_IncrVal) Then
				iCase1023_R76376_TotVal += iCase1023_R76376_IncrVal
				rc = SingleToString(iCase1023_R76376_TotVal)
			Else
				rc = sCase1023_R76376_NewSum
			End If
		Else
			If rc.Length = 0 Then
				' The error text names 76377, matching the rule number used for this block's log
				' entry rather than the method's own number.
				rc = String.Format(m_sError, "76377", "add to")
			End If
		End If

		AddHistoryLogEntryStandardValueRule(76377, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToCalcValue, BomHistoryTargets.Instruction_Value, sCase1023_R76376_NewSum)
	End If

	' rc is a ByVal parameter, so only this return value carries the sums back to the caller.
	Return rc
End Function
''' <summary>
''' Uses the same additive scheme as R76376 but with four width groups: 4 to 6 adds 45, 7 or 8 adds
''' 60, 9 or 10 adds 90, and 12 adds 120. These are logged as rules 76388, 76390, 76391 and 76392.
''' Each group is tested independently, and width conditions already cached on this winProps by an
''' earlier method are reused without calling CustomCondition.
''' </summary>
Private Function GetWindowInstructionValue_Case1023_R76389(ByVal AssemblyID As Integer, ByVal InstructionID As Integer _
		, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1023 _
		, ByVal oAttributes As BOMLookupRoutineAttributes) As String
	Dim sCase1023_R76389_NewSum As String = String.Empty
	Dim iCase1023_R76389_TotVal, iCase1023_R76389_IncrVal As Single
	Dim bCondStatWrapAdd1023_R76389 As Boolean
	iCase1023_R76389_TotVal = 0
	iCase1023_R76389_IncrVal = 0


	If winProps.CFNotSet_isCallFrameWidth4 Then
		winProps.CF_isCallFrameWidth4 = CustomCondition("isCallFrameWidth(4)", New CustomBOMValueConditionParam(oAttributes))
		winProps.CFNotSet_isCallFrameWidth4 = False
	End If
	bCondStatWrapAdd1023_R76389 = winProps.CF_isCallFrameWidth4
	If bCondStatWrapAdd1023_R76389 = False Then
		If winProps.CFNotSet_isCallFrameWidth5 Then
			winProps.CF_isCallFrameWidth5 = CustomCondition("isCallFrameWidth(5)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth5 = False
		End If
		bCondStatWrapAdd1023_R76389 = winProps.CF_isCallFrameWidth5
	End If
	If bCondStatWrapAdd1023_R76389 = False Then
		If winProps.CFNotSet_isCallFrameWidth6 Then
			winProps.CF_isCallFrameWidth6 = CustomCondition("isCallFrameWidth(6)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth6 = False
		End If
		bCondStatWrapAdd1023_R76389 = winProps.CF_isCallFrameWidth6
	End If
	' Example: a width-6 match with rc "270" gives 270 + 45 = 315.
	If bCondStatWrapAdd1023_R76389 Then
		sCase1023_R76389_NewSum = "45"


		If FormatAsSingle(rc, iCase1023_R76389_TotVal) Then
			If FormatAsSingle(sCase1023_R76389_NewSum, iCase1023_R76389_IncrVal) Then
				iCase1023_R76389_TotVal += iCase1023_R76389_IncrVal
				rc = SingleToString(iCase1023_R76389_TotVal)
			Else
				rc = sCase1023_R76389_NewSum
			End If
		Else
			If rc.Length = 0 Then
				rc = String.Format(m_sError, "76388", "add to")
			End If
		End If

		AddHistoryLogEntryStandardValueRule(76388, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToCalcValue, BomHistoryTargets.Instruction_Value, sCase1023_R76389_NewSum)
	End If

	' Width 7 starts a new group, so the outcome of the 4-to-6 group does not decide whether this
	' check runs.
	If winProps.CFNotSet_isCallFrameWidth7 Then
		winProps.CF_isCallFrameWidth7 = CustomCondition("isCallFrameWidth(7)", New CustomBOMValueConditionParam(oAttributes))
		winProps.CFNotSet_isCallFrameWidth7 = False
	End If
	bCondStatWrapAdd1023_R76389 = winProps.CF_isCallFrameWidth7
	If bCondStatWrapAdd1023_R76389 = False Then
		If winProps.CFNotSet_isCallFrameWidth8 Then
			winProps.CF_isCallFrameWidth8 = CustomCondition("isCallFrameWidth(8)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth8 = False
		End If
		bCondStatWrapAdd1023_R76389 = winProps.CF_isCallFrameWidth8
	End If
	If bCondStatWrapAdd1023_R76389 Then
		sCase1023_R76389_NewSum = "60"


		If FormatAsSingle(rc, iCase1023_R76389_TotVal) Then
			If FormatAsSingle(sCase1023_R76389_NewSum, iCase1023_R76389_IncrVal) Then
				iCase1023_R76389_TotVal += iCase1023_R76389_IncrVal
				rc = SingleToString(iCase1023_R76389_TotVal)
			Else
				rc = sCase1023_R76389_NewSum
			End If
		Else
			If rc.Length = 0 Then
				rc = String.Format(m_sError, "76390", "add to")
			End If
		End If

		AddHistoryLogEntryStandardValueRule(76390, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToCalcValue, BomHistoryTargets.Instruction_Value, sCase1023_R76389_NewSum)
	End If

	' Widths 9 and 10 share the 90 amount; width 9 is evaluated first, and width 10 only if 9 is
	' false.
	If winProps.CFNotSet_isCallFrameWidth9 Then
		winProps.CF_isCallFrameWidth9 = CustomCondition("isCallFrameWidth(9)", New CustomBOMValueConditionParam(oAttributes))
		winProps.CFNotSet_isCallFrameWidth9 = False
	End If
	bCondStatWrapAdd1023_R76389 = winProps.CF_isCallFrameWidth9
	If bCondStatWrapAdd1023_R76389 = False Then
		If winProps.CFNotSet_isCallFrameWidth10 Then
			winProps.CF_isCallFrameWidth10 = CustomCondition("isCallFrameWidth(10)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth10 = False
		End If
		bCondStatWrapAdd1023_R76389 = winProps.CF_isCallFrameWidth10
	End If
	If bCondStatWrapAdd1023_R76389 Then
		sCase1023_R76389_NewSum = "90"


		If FormatAsSingle(rc, iCase1023_R76389_TotVal) Then
			If FormatAsSingle(sCase1023_R76389_NewSum, iCase1023_R76389_IncrVal) Then
				iCase1023_R76389_TotVal += iCase1023_R76389_IncrVal
				rc = SingleToString(iCase1023_R76389_TotVal)
			Else
				rc = sCase1023_R76389_NewSum
			End If
		Else
			If rc.Length = 0 Then
				rc = String.Format(m_sError, "76391", "add to")
			End If
		End If

		AddHistoryLogEntryStandardValueRule(76391, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToCalcValue, BomHistoryTargets.Instruction_Value, sCase1023_R76389_NewSum)
	End If

	' Width 12 forms a group on its own, so a single cached condition decides this block.
	If winProps.CFNotSet_isCallFrameWidth12 Then
		winProps.CF_isCallFrameWidth12 = CustomCondition("isCallFrameWidth(12)", New CustomBOMValueConditionParam(oAttributes))
		winProps.CFNotSet_isCallFrameWidth12 = False
	End If
	bCondStatWrapAdd1023_R76389 = winProps.CF_isCallFrameWidth12
	' Example: a width-12 match with rc "720" gives 720 + 120 = 840, logged as rule 76392.
	If bCondStatWrapAdd1023_R76389 Then
		sCase1023_R76389_NewSum = "120"


		If FormatAsSingle(rc, iCase1023_R76389_TotVal) Then
			If FormatAsSingle(sCase1023_R76389_NewSum, iCase1023_R76389_IncrVal) Then
				iCase1023_R76389_TotVal += iCase1023_R76389_IncrVal
				rc = SingleToString(iCase1023_R76389_TotVal)
			Else
				rc = sCase1023_R76389_NewSum
			End If
		Else
			If rc.Length = 0 Then
				rc = String.Format(m_sError, "76392", "add to")
			End If
		End If

		AddHistoryLogEntryStandardValueRule(76392, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToCalcValue, BomHistoryTargets.Instruction_Value, sCase1023_R76389_NewSum)
	End If

	Return rc
End Function
''' <summary>
''' Uses the same width groups and amounts as R76389 (45, 60, 90, 120) but logs them under rules
''' 76423, 76425, 76426 and 76427. A history entry therefore shows which of the two methods produced
''' the addition.
''' </summary>
Private Function GetWindowInstructionValue_Case1023_R76424(ByVal AssemblyID As Integer, ByVal InstructionID As Integer _
		, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1023 _
		, ByVal oAttributes As BOMLookupRoutineAttributes) As String
	Dim sCase1023_R76424_NewSum As String = String.Empty
	Dim iCase1023_R76424_TotVal, iCase1023_R76424_IncrVal As Single
	Dim bCondStatWrapAdd1023_R76424 As Boolean
	iCase1023_R76424_TotVal = 0
	iCase1023_R76424_IncrVal = 0


	If winProps.CFNotSet_isCallFrameWidth4 Then
		winProps.CF_isCallFrameWidth4 = CustomCondition("isCallFrameWidth(4)", New CustomBOMValueConditionParam(oAttributes))
		winProps.CFNotSet_isCallFrameWidth4 = False
	End If
	bCondStatWrapAdd1023_R76424 = winProps.CF_isCallFrameWidth4
	If bCondStatWrapAdd1023_R76424 = False Then
		If winProps.CFNotSet_isCallFrameWidth5 Then
			winProps.CF_isCallFrameWidth5 = CustomCondition("isCallFrameWidth(5)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth5 = False
		End If
		bCondStatWrapAdd1023_R76424 = winProps.CF_isCallFrameWidth5
	End If
	If bCondStatWrapAdd1023_R76424 = False Then
		If winProps.CFNotSet_isCallFrameWidth6 Then
			winProps.CF_isCallFrameWidth6 = CustomCondition("isCallFrameWidth(6)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth6 = False
		End If
		bCondStatWrapAdd1023_R76424 = winProps.CF_isCallFrameWidth6
	End If
	If bCondStatWrapAdd1023_R76424 Then
		sCase1023_R76424_NewSum = "45"


		If FormatAsSingle(rc, iCase1023_R76424_TotVal) Then
			If FormatAsSingle(sCase1023_R76424_NewSum, iCase1023_R76424_IncrVal) Then
				iCase1023_R76424_TotVal += iCase1023_R76424_IncrVal
				rc = SingleToString(iCase1023_R76424_TotVal)
			Else
				rc = sCase1023_R76424_NewSum
			End If
		Else
			If rc.Length = 0 Then
				' The error text names 76423, the same number used for this block's log entry.
				rc = String.Format(m_sError, "76423", "add to")
			End If
		End If

		AddHistoryLogEntryStandardValueRule(76423, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToCalcValue, BomHistoryTargets.Instruction_Value, sCase1023_R76424_NewSum)
	End If

	If winProps.CFNotSet_isCallFrameWidth7 Then
		winProps.CF_isCallFrameWidth7 = CustomCondition("isCallFrameWidth(7)", New CustomBOMValueConditionParam(oAttributes))
		winProps.CFNotSet_isCallFrameWidth7 = False
	End If
	bCondStatWrapAdd1023_R76424 = winProps.CF_isCallFrameWidth7
	If bCondStatWrapAdd1023_R76424 = False Then
		If winProps.CFNotSet_isCallFrameWidth8 Then
			winProps.CF_isCallFrameWidth8 = CustomCondition("isCallFrameWidth(8)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth8 = False
		End If
		bCondStatWrapAdd1023_R76424 = winProps.CF_isCallFrameWidth8
	End If
	If bCondStatWrapAdd1023_R76424 Then
		sCase1023_R76424_NewSum = "60"


		If FormatAsSingle(rc, iCase1023_R76424_TotVal) Then
			If FormatAsSingle(sCase1023_R76424_NewSum, iCase1023_R76424_IncrVal) Then
				iCase1023_R76424_TotVal += iCase1023_R76424_IncrVal
				rc = SingleToString(iCase1023_R76424_TotVal)
			Else
				rc = sCase1023_R76424_NewSum
			End If
		Else
			If rc.Length = 0 Then
				rc = String.Format(m_sError, "76425", "add to")
			End If
		End If

		AddHistoryLogEntryStandardValueRule(76425, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToCalcValue, BomHistoryTargets.Instruction_Value, sCase1023_R76424_NewSum)
	End If

	' Like the other groups, this one re-reads the cached width flags, so its result does not
	' depend on whether the 45 or 60 block fired.
	If winProps.CFNotSet_isCallFrameWidth9 Then
		winProps.CF_isCallFrameWidth9 = CustomCondition("isCallFrameWidth(9)", New CustomBOMValueConditionParam(oAttributes))
		winProps.CFNotSet_isCallFrameWidth9 = False
	End If
	bCondStatWrapAdd1023_R76424 = winProps.CF_isCallFrameWidth9
	If bCondStatWrapAdd1023_R76424 = False Then
		If winProps.CFNotSet_isCallFrameWidth10 Then
			winProps.CF_isCallFrameWidth10 = CustomCondition("isCallFrameWidth(10)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth10 = False
		End If
		bCondStatWrapAdd1023_R76424 = winProps.CF_isCallFrameWidth10
	End If
	If bCondStatWrapAdd1023_R76424 Then
		sCase1023_R76424_NewSum = "90"


		If FormatAsSingle(rc, iCase1023_R76424_TotVal) Then
			If FormatAsSingle(sCase1023_R76424_NewSum, iCase1023_R76424_IncrVal) Then
				iCase1023_R76424_TotVal += iCase1023_R76424_IncrVal
				rc = SingleToString(iCase1023_R76424_TotVal)
			Else
				rc = sCase1023_R76424_NewSum
			End If
		Else
			If rc.Length = 0 Then
				rc = String.Format(m_sError, "76426", "add to")
			End If
		End If

		AddHistoryLogEntryStandardValueRule(76426, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToCalcValue, BomHistoryTargets.Instruction_Value, sCase1023_R76424_NewSum)
	End If

	If winProps.CFNotSet_isCallFrameWidth12 Then
		winProps.CF_isCallFrameWidth12 = CustomCondition("isCallFrameWidth(12)", New CustomBOMValueConditionParam(oAttributes))
		winProps.CFNotSet_isCallFrameWidth12 = False
	End If
	bCondStatWrapAdd1023_R76424 = winProps.CF_isCallFrameWidth12
	' Example: a width-12 match with rc "0" gives 0 + 120 = 120, logged as rule 76427.
	If bCondStatWrapAdd1023_R76424 Then
		sCase1023_R76424_NewSum = "120"


		If FormatAsSingle(rc, iCase1023_R76424_TotVal) Then
			If FormatAsSingle(sCase1023_R76424_NewSum, iCase1023_R76424_IncrVal) Then
				iCase1023_R76424_TotVal += iCase1023_R76424_IncrVal
				rc = SingleToString(iCase1023_R76424_TotVal)
			Else
				rc = sCase1023_R76424_NewSum
			End If
		Else
			If rc.Length = 0 Then
				rc = String.Format(m_sError, "76427", "add to")
			End If
		End If

		AddHistoryLogEntryStandardValueRule(76427, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.AddToCalcValue, BomHistoryTargets.Instruction_Value, sCase1023_R76424_NewSum)
	End If

	Return rc
End Function
#End Region
#Region "MACROS Process Item Window Instruction Rules"
#Region "Wrapping Rules"
#Region "Wrapping Rules"

#End Region
#End Region
#Region "Main Section Rules"
''' <summary>
''' Entry point for instruction case 1004. It builds the rule context and the per-window condition
''' cache, sets the starting value, and delegates to R76286 only for the listed series.
''' </summary>
Private Function GetWindowInstructionValue_Case1004(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
	Dim oLookupAttributes As BOMLookupRoutineAttributes
	Dim oBOMRule As BOMRule
	Dim sSourceWindow As WeltaRia.AWindow
	Dim sLoopWrapping As WeltaRia.MIREVELWrapping
	Dim sLoopGrilleApp As WeltaRia.AGrilleApp
	Dim rc As String = String.Empty


	' ParentWrapping and Grilleapp are read from the window and stored on oBOMRule along with the
	' window, so downstream rule methods receive all three through oRule.
	sSourceWindow = SourceWindow
	sLoopWrapping = Nothing
	sLoopGrilleApp = Nothing
	sLoopWrapping = sSourceWindow.ParentWrapping
	sLoopGrilleApp = sSourceWindow.Grilleapp
	oBOMRule = New BOMRule
	With oBOMRule
		.Window = sSourceWindow
		.Wrapping = sLoopWrapping
		.GrilleApp = sLoopGrilleApp
	End With

	Dim DefaultValue As String = String.Empty

	' winProps is created once here and passed down, so width conditions it caches are shared by
	' R76286 and every method it passes the same object to.
	Dim winProps As New WindowInfo_WNAIV1004(sSourceWindow)
	Dim rulePass As Boolean

	oLookupAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


	' rulePass is forced True, so "0" is always set and logged as rule 76292. That value is what
	' gets returned for any series outside the list below.
	rulePass = True
	If rulePass Then
		DefaultValue = "0"
		rc = DefaultValue
		AddHistoryLogEntryStandardValueRule(76292, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetCalcValue, BomHistoryTargets.Instruction_Value, DefaultValue)
	End If

	' Series 5, 4, 2, 6, 21, 22 and 23 pass; the chain stops testing at the first match.
	rulePass = (winProps.iSeriesID = 5)
	If rulePass = False Then
		rulePass = (winProps.iSeriesID = 4)
	End If
	If rulePass = False Then
		rulePass = (winProps.iSeriesID = 2)
	End If
	If rulePass = False Then
		rulePass = (winProps.iSeriesID = 6)
	End If
	If rulePass = False Then
		rulePass = (winProps.iSeriesID = 21)
	End If
	If rulePass = False Then
		rulePass = (winProps.iSeriesID = 22)
	End If
	If rulePass = False Then
		rulePass = (winProps.iSeriesID = 23)
	End If
	If rulePass Then
		' R76286 receives "0" and its returned value replaces rc.
		rc = GetWindowInstructionValue_Case1004_R76286(AssemblyID, InstructionID, rc, oBOMRule, winProps, oLookupAttributes)
	End If

	Return rc
End Function

''' <summary>
''' Sets rc to a base amount chosen by frame width, then passes it to up to three follow-on rule
''' methods selected by frame answers. Each of these receives and returns rc in turn, so each sees
''' the previous one's result.
''' </summary>
Private Function GetWindowInstructionValue_Case1004_R76286(ByVal AssemblyID As Integer, ByVal InstructionID As Integer _
		, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1004 _
		, ByVal oAttributes As BOMLookupRoutineAttributes) As String
	'NOTE: CODE TO FACTOR ANY DEFAULT VALUE SHOULD BE PASTED BEFORE THIS LINE
	Dim rulePASS As Boolean
	Dim DefaultValue As String = String.Empty

	' Uses the same lazy cache as the Case1023 methods, so each width condition is evaluated
	' through CustomCondition only once per winProps.
	If winProps.CFNotSet_isCallFrameWidth4 Then
		winProps.CF_isCallFrameWidth4 = CustomCondition("isCallFrameWidth(4)", New CustomBOMValueConditionParam(oAttributes))
		winProps.CFNotSet_isCallFrameWidth4 = False
	End If
	rulePASS = winProps.CF_isCallFrameWidth4
	If rulePASS = False Then
		If winProps.CFNotSet_isCallFrameWidth5 Then
			winProps.CF_isCallFrameWidth5 = CustomCondition("isCallFrameWidth(5)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth5 = False
		End If
		rulePASS = winProps.CF_isCallFrameWidth5
	End If
	If rulePASS = False Then
		If winProps.CFNotSet_isCallFrameWidth6 Then
			winProps.CF_isCallFrameWidth6 = CustomCondition("isCallFrameWidth(6)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameWidth6 = False
		End If
		rulePASS = winProps.CF_isCallFrameWidth6
	End If

	' Each width block assigns rc rather than adding to it, so if several width conditions were
	' true the last block reached would win. Example: width 6 sets "270", logged as rule 76285.
	If rulePASS Then
		DefaultValue = "270"
		rc = DefaultValue
		AddHistoryLogEntryStandardValueRule(76285, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetCalcValue, BomHistoryTargets.Instruction_Value, DefaultValue)
	End If

	If winProps.CFNotSet_isCallFrameWidth7 Then
		winProps.CF_isCallFrameWidth7 = CustomCondition("isCallFrameWidth(7)", New CustomBOMValueConditionParam(oAttributes))
		winProps.CFNotSet_isCallFrameWidth7 = False
	End If
	rulePASS = winProps.CF_isCallFrameWidth7
	' Width 7 sets "311" under rule 76287. Widths 8, 9, 10 and 12 below follow the same pattern
	' with 338, 600, 660 and 720 under rules 76288 to 76291.
	If rulePASS Then
		DefaultValue = "311"
		rc = DefaultValue
		AddHistoryLogEntryStandardValueRule(76287, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetCalcValue, BomHistoryTargets.Instruction_Value, DefaultValue)
	End If

	If winProps.CFNotSet_isCallFrameWidth8 Then
		winProps.CF_isCallFrameWidth8 = CustomCondition("isCallFrameWidth(8)", New CustomBOMValueConditionParam(oAttributes))
		winProps.CFNotSet_isCallFrameWidth8 = False
	End If
	rulePASS = winProps.CF_isCallFrameWidth8
	If rulePASS Then
		DefaultValue = "338"
		rc = DefaultValue
		AddHistoryLogEntryStandardValueRule(76288, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetCalcValue, BomHistoryTargets.Instruction_Value, DefaultValue)
	End If

	If winProps.CFNotSet_isCallFrameWidth9 Then
		winProps.CF_isCallFrameWidth9 = CustomCondition("isCallFrameWidth(9)", New CustomBOMValueConditionParam(oAttributes))
		winProps.CFNotSet_isCallFrameWidth9 = False
	End If
	rulePASS = winProps.CF_isCallFrameWidth9
	If rulePASS Then
		DefaultValue = "600"
		rc = DefaultValue
		AddHistoryLogEntryStandardValueRule(76289, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetCalcValue, BomHistoryTargets.Instruction_Value, DefaultValue)
	End If

	If winProps.CFNotSet_isCallFrameWidth10 Then
		winProps.CF_isCallFrameWidth10 = CustomCondition("isCallFrameWidth(10)", New CustomBOMValueConditionParam(oAttributes))
		winProps.CFNotSet_isCallFrameWidth10 = False
	End If
	rulePASS = winProps.CF_isCallFrameWidth10
	If rulePASS Then
		DefaultValue = "660"
		rc = DefaultValue
		AddHistoryLogEntryStandardValueRule(76290, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetCalcValue, BomHistoryTargets.Instruction_Value, DefaultValue)
	End If

	If winProps.CFNotSet_isCallFrameWidth12 Then
		winProps.CF_isCallFrameWidth12 = CustomCondition("isCallFrameWidth(12)", New CustomBOMValueConditionParam(oAttributes))
		winProps.CFNotSet_isCallFrameWidth12 = False
	End If
	' If no width block matched, rc keeps the value it was given, which is "0" when called from
	' Case1004.
	rulePASS = winProps.CF_isCallFrameWidth12
	If rulePASS Then
		DefaultValue = "720"
		rc = DefaultValue
		AddHistoryLogEntryStandardValueRule(76291, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.SetCalcValue, BomHistoryTargets.Instruction_Value, DefaultValue)
	End If
	' SetMainProperties sets rule 76361 on oRule before the answers are read through
	' CSRuleVariableValue and before oRule is handed to R76361, so both see the same rule number.
	' Later calls re-key this same object for 76379 and 76419.
	oRule.SetMainProperties(76361, 0, 0, 0, 0, 0)

	' Passes for either of two interior frame material answers. Both are exact string comparisons
	' on the value CSRuleVariableValue returns.
	rulePASS = (CSRuleVariableValue(oRule, (New RuleVariable("QV2_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_InteriorFrameMaterialAnswer, RuleSections.Frame, "Frame", "Interior Frame Material"))) = "PVC Capped Inside")
	If rulePASS = False Then
		rulePASS = (CSRuleVariableValue(oRule, (New RuleVariable("QV2_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_InteriorFrameMaterialAnswer, RuleSections.Frame, "Frame", "Interior Frame Material"))) = "Aluminum Interior")
	End If

	If rulePASS Then
		' R76361 receives the width-based rc, and its return replaces it.
		rc = GetWindowInstructionValue_Case1004_R76361(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
	End If
	oRule.SetMainProperties(76379, 0, 0, 0, 0, 0)

	' Four alternatives are OR-ed for rule 76379. The jamb width must be "Other (Jamb Extension
	' Included)" together with either an extension width of 8 1/4 or 9 1/4 extended to interior,
	' or "Custom" with a custom overall width of exactly 8.25 or 9.25.
	rulePASS = (CSRuleVariableValue(oRule, (New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width"))) = "Other (Jamb Extension Included)")
	' OrElse short-circuits, so the extension width is read only when the jamb width answer
	' matched. The If/Else then turns the pair into an AND.
	If rulePASS = False OrElse CSRuleVariableValue(oRule, (New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width"))) <> "8 1/4"" (Extended to Interior)" Then
		rulePASS = False
	Else
		rulePASS = True
	End If
	If rulePASS = False Then
		rulePASS = (CSRuleVariableValue(oRule, (New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width"))) = "Other (Jamb Extension Included)")
		If rulePASS = False OrElse CSRuleVariableValue(oRule, (New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width"))) <> "9 1/4"" (Extended to Interior)" Then
			rulePASS = False
		Else
			rulePASS = True
		End If
	End If

	If rulePASS = False Then
		rulePASS = (CSRuleVariableValue(oRule, (New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width"))) = "Other (Jamb Extension Included)")
		If rulePASS = False OrElse CSRuleVariableValue(oRule, (New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width"))) <> "Custom" Then
			rulePASS = False
		Else
			rulePASS = True
		End If

		' Thanks to OrElse, CDbl is reached only when the extension answer is "Custom". The custom
		' width goes through CStr into the RuleVariable and is converted back, so the returned
		' value must convert to Double, or CDbl throws InvalidCastException.
		If rulePASS = False OrElse CDbl(CSRuleVariableValue(oRule, (New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Answer, CStr(winProps.QV5_Frame_CustomJambOverallWidthFloatValue), RuleSections.Frame, "Frame", "Custom Jamb Overall Width")))) <> 8.25 Then
			rulePASS = False
		Else
			rulePASS = True
		End If
	End If
	If rulePASS = False Then
		rulePASS = (CSRuleVariableValue(oRule, (New RuleVariable("QV3_Frame_JambWidthAnswer", RuleVariableTypes.Answer, winProps.QV3_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width"))) = "Other (Jamb Extension Included)")
		If rulePASS = False OrElse CSRuleVariableValue(oRule, (New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Answer, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width"))) <> "Custom" Then
			rulePASS = False
		Else
			rulePASS = True
		End If

		' This is an exact Double equality, so the custom width matches only when its converted
		' value is exactly 9.25.
		If rulePASS = False OrElse CDbl(CSRuleVariableValue(oRule, (New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Answer, CStr(winProps.QV5_Frame_CustomJambOverallWidthFloatValue), RuleSections.Frame, "Frame", "Custom Jamb Overall Width")))) <> 9.25 Then
			rulePASS = False
		Else
			rulePASS = True
		End If
	End If

	If rulePASS Then
		rc = GetWindowInstructionValue_Case1004_R76379(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
	End If
	' Rule 76419 depends only on the brickmould or nail fin answer being exactly "Nail Fin Only".
	oRule.SetMainProperties(76419, 0, 0, 0, 0, 0)
	rulePASS = (CSRuleVariableValue(oRule, (New RuleVariable("QV6_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Answer, winProps.QV6_Frame_BrickmouldorNailFinAnswer, RuleSections.Frame, "Frame", "Brickmould or Nail Fin"))) = "Nail Fin Only")

	If rulePASS Then
		rc = GetWindowInstructionValue_Case1004_R76419(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
	End If
	' rc holds the width-based value as passed through whichever of R76361, R76379 and R76419 ran,
	' in that order.
	Return rc
End Function
#End Region
#End Region

#End Region
End Class
