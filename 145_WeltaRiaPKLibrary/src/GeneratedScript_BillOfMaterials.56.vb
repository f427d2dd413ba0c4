' Adds to the GeneratedScript_BillOfMaterials class a set of private filters, one per numbered
' case, that decide whether an assembly and instruction pair stays in the bill of materials for a
' given window. Each filter wraps SourceWindow in a case-specific WindowInfo_WNAIE object. It then
' evaluates one or two named custom conditions through CustomCondition, guarded by a CFNotSet flag
' paired with a CF value on that wrapper. A condition that comes back False makes the filter
' return False and writes an Exclusions history entry for the Assembly target, tagged with a rule
' number unique to that check. Option Strict Off permits implicit conversions, so the
' CustomCondition result is stored in the CF fields without an explicit cast.
Option Strict Off
Option Explicit On

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "BOM Window Exclusion Conditions"
	''' <summary>
	''' Returns True when condition ICAP383 holds for SourceWindow. Returns False, after logging
	''' rule 58793, when it does not. AssemblyID and InstructionID never affect the decision; they
	''' only travel into the history entry.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case397(ByVal SourceWindow As AWindow, _
											ByVal AssemblyID As Integer, _
											 ByVal InstructionID As Integer) As Boolean
		' The result defaults to True, so a pair is kept unless a check below explicitly fails.
		Dim RetValue As Boolean = True
		' A fresh wrapper is built on every call and dropped at End With. The dotted members
		' inside the block all refer to this one instance.
		With New WindowInfo_WNAIE397(SourceWindow)
			' The flag must be tested before CF_ICAP383 is read. Otherwise the check would use
			' whatever the wrapper held before CustomCondition had run for it.
			If .CFNotSet_ICAP383 Then
				.CF_ICAP383 = CustomCondition("ICAP383", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				' Clearing the flag after storing the value marks CF_ICAP383 as computed. Any
				' later test of the flag on this wrapper then skips a second CustomCondition call.
				.CFNotSet_ICAP383 = False
			End If

			' A True condition leaves RetValue at True and writes no history entry.
			If Not (.CF_ICAP383) Then
				RetValue = False
				' RetValue is set to False before this call, so the entry always records the
				' failed outcome.
				AddHistoryLogEntryFilterRule(58793, RetValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Exclusions, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
			End If
		End With
		Return RetValue
	End Function

	''' <summary>
	''' Same ICAP383 test as Case397 but through its own WindowInfo_WNAIE399 wrapper. Rule numbers
	''' follow the order the cases are declared, not their numbers: 397 gets 58793, 399 gets 58794
	''' and 398 gets 58795.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case399(ByVal SourceWindow As AWindow, _
											ByVal AssemblyID As Integer, _
											 ByVal InstructionID As Integer) As Boolean
		Dim RetValue As Boolean = True
		With New WindowInfo_WNAIE399(SourceWindow)
			' Condition is computed lazily: CustomCondition runs only while the flag is still set
			' on this wrapper.
			If .CFNotSet_ICAP383 Then
				.CF_ICAP383 = CustomCondition("ICAP383", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				.CFNotSet_ICAP383 = False
			End If

			If Not (.CF_ICAP383) Then
				RetValue = False
				' Logs rule 58794 when ICAP383 fails for this window.
				AddHistoryLogEntryFilterRule(58794, RetValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Exclusions, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
			End If
		End With
		Return RetValue
	End Function

	''' <summary>
	''' Case398 repeats the ICAP383 check with its own wrapper type. Its rule number, 58795, is one
	''' higher than Case399's because it is declared after it.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case398(ByVal SourceWindow As AWindow, _
											ByVal AssemblyID As Integer, _
											 ByVal InstructionID As Integer) As Boolean
		Dim RetValue As Boolean = True
		With New WindowInfo_WNAIE398(SourceWindow)
			' As elsewhere, the flag-then-store-then-clear order guarantees CustomCondition is
			' called at most once per wrapper for this key.
			If .CFNotSet_ICAP383 Then
				.CF_ICAP383 = CustomCondition("ICAP383", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				.CFNotSet_ICAP383 = False
			End If

			If Not (.CF_ICAP383) Then
				RetValue = False
				' Example: if ICAP383 is False here, the log receives 58795 with False, the given
				' ids, and Exclusions for Assembly, and the call returns False.
				AddHistoryLogEntryFilterRule(58795, RetValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Exclusions, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
			End If
		End With
		Return RetValue
	End Function

	''' <summary>
	''' From Case400 through Case407 the declaration order and the case numbers line up. Each case's
	''' rule number is 58396 plus its case number: 400 gives 58796 and 407 gives 58803.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case400(ByVal SourceWindow As AWindow, _
											ByVal AssemblyID As Integer, _
											 ByVal InstructionID As Integer) As Boolean
		Dim RetValue As Boolean = True
		' Each case uses a wrapper type of its own even though the condition key, ICAP383, is
		' shared by every case from 384 to 407.
		With New WindowInfo_WNAIE400(SourceWindow)
			If .CFNotSet_ICAP383 Then
				.CF_ICAP383 = CustomCondition("ICAP383", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				.CFNotSet_ICAP383 = False
			End If

			If Not (.CF_ICAP383) Then
				RetValue = False
				' Rule 58796 identifies a failure reported by Case400.
				AddHistoryLogEntryFilterRule(58796, RetValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Exclusions, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
			End If
		End With
		Return RetValue
	End Function

	''' <summary>
	''' Case401 keeps the same single-condition shape; only the wrapper type and rule 58797 differ.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case401(ByVal SourceWindow As AWindow, _
											ByVal AssemblyID As Integer, _
											 ByVal InstructionID As Integer) As Boolean
		Dim RetValue As Boolean = True
		With New WindowInfo_WNAIE401(SourceWindow)
			If .CFNotSet_ICAP383 Then
				.CF_ICAP383 = CustomCondition("ICAP383", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				.CFNotSet_ICAP383 = False
			End If

			If Not (.CF_ICAP383) Then
				RetValue = False
				' Rule 58797 for a failed ICAP383 in Case401.
				AddHistoryLogEntryFilterRule(58797, RetValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Exclusions, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
			End If
		End With
		Return RetValue
	End Function

	''' <summary>
	''' Case402 checks ICAP383 and reports rule 58798 on failure.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case402(ByVal SourceWindow As AWindow, _
											ByVal AssemblyID As Integer, _
											 ByVal InstructionID As Integer) As Boolean
		Dim RetValue As Boolean = True
		With New WindowInfo_WNAIE402(SourceWindow)
			If .CFNotSet_ICAP383 Then
				.CF_ICAP383 = CustomCondition("ICAP383", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				.CFNotSet_ICAP383 = False
			End If

			If Not (.CF_ICAP383) Then
				RetValue = False
				' Rule 58798; the two -1 arguments are passed unchanged in every call in this
				' class.
				AddHistoryLogEntryFilterRule(58798, RetValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Exclusions, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
			End If
		End With
		Return RetValue
	End Function

	''' <summary>
	''' Case403 follows the same pattern and reports rule 58799.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case403(ByVal SourceWindow As AWindow, _
											ByVal AssemblyID As Integer, _
											 ByVal InstructionID As Integer) As Boolean
		Dim RetValue As Boolean = True
		With New WindowInfo_WNAIE403(SourceWindow)
			If .CFNotSet_ICAP383 Then
				.CF_ICAP383 = CustomCondition("ICAP383", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				.CFNotSet_ICAP383 = False
			End If

			If Not (.CF_ICAP383) Then
				RetValue = False
				' Rule 58799 for Case403.
				AddHistoryLogEntryFilterRule(58799, RetValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Exclusions, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
			End If
		End With
		Return RetValue
	End Function

	''' <summary>
	''' Case404 reports rule 58800 when ICAP383 is False.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case404(ByVal SourceWindow As AWindow, _
											ByVal AssemblyID As Integer, _
											 ByVal InstructionID As Integer) As Boolean
		Dim RetValue As Boolean = True
		With New WindowInfo_WNAIE404(SourceWindow)
			If .CFNotSet_ICAP383 Then
				.CF_ICAP383 = CustomCondition("ICAP383", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				.CFNotSet_ICAP383 = False
			End If

			If Not (.CF_ICAP383) Then
				RetValue = False
				' Rule 58800 for Case404.
				AddHistoryLogEntryFilterRule(58800, RetValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Exclusions, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
			End If
		End With
		Return RetValue
	End Function

	''' <summary>
	''' Case405 reports rule 58801 when ICAP383 is False.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case405(ByVal SourceWindow As AWindow, _
											ByVal AssemblyID As Integer, _
											 ByVal InstructionID As Integer) As Boolean
		Dim RetValue As Boolean = True
		With New WindowInfo_WNAIE405(SourceWindow)
			If .CFNotSet_ICAP383 Then
				.CF_ICAP383 = CustomCondition("ICAP383", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				.CFNotSet_ICAP383 = False
			End If

			If Not (.CF_ICAP383) Then
				RetValue = False
				' Rule 58801 for Case405.
				AddHistoryLogEntryFilterRule(58801, RetValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Exclusions, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
			End If
		End With
		Return RetValue
	End Function

	''' <summary>
	''' Case406 reports rule 58802 when ICAP383 is False.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case406(ByVal SourceWindow As AWindow, _
											ByVal AssemblyID As Integer, _
											 ByVal InstructionID As Integer) As Boolean
		Dim RetValue As Boolean = True
		With New WindowInfo_WNAIE406(SourceWindow)
			If .CFNotSet_ICAP383 Then
				.CF_ICAP383 = CustomCondition("ICAP383", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				.CFNotSet_ICAP383 = False
			End If

			If Not (.CF_ICAP383) Then
				RetValue = False
				' Rule 58802 for Case406.
				AddHistoryLogEntryFilterRule(58802, RetValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Exclusions, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
			End If
		End With
		Return RetValue
	End Function

	''' <summary>
	''' Case407 is the last of the 397–407 group and reports rule 58803.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case407(ByVal SourceWindow As AWindow, _
											ByVal AssemblyID As Integer, _
											 ByVal InstructionID As Integer) As Boolean
		Dim RetValue As Boolean = True
		With New WindowInfo_WNAIE407(SourceWindow)
			If .CFNotSet_ICAP383 Then
				.CF_ICAP383 = CustomCondition("ICAP383", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				.CFNotSet_ICAP383 = False
			End If

			If Not (.CF_ICAP383) Then
				RetValue = False
				' Rule 58803 for Case407.
				AddHistoryLogEntryFilterRule(58803, RetValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Exclusions, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
			End If
		End With
		Return RetValue
	End Function

	''' <summary>
	''' Case384 starts a second run, 384 to 389, that also tests ICAP383. Its rule numbers continue
	''' straight on from Case407: 384 gets 58804.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case384(ByVal SourceWindow As AWindow, _
											ByVal AssemblyID As Integer, _
											 ByVal InstructionID As Integer) As Boolean
		Dim RetValue As Boolean = True
		' The wrapper type still matches the case number, WNAIE384, while the condition key stays
		' ICAP383.
		With New WindowInfo_WNAIE384(SourceWindow)
			If .CFNotSet_ICAP383 Then
				.CF_ICAP383 = CustomCondition("ICAP383", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				.CFNotSet_ICAP383 = False
			End If

			If Not (.CF_ICAP383) Then
				RetValue = False
				' Rule 58804 for Case384. Here the rule number is 58420 plus the case number.
				AddHistoryLogEntryFilterRule(58804, RetValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Exclusions, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
			End If
		End With
		Return RetValue
	End Function

	''' <summary>
	''' Case385 reports rule 58805 on failure.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case385(ByVal SourceWindow As AWindow, _
											ByVal AssemblyID As Integer, _
											 ByVal InstructionID As Integer) As Boolean
		Dim RetValue As Boolean = True
		With New WindowInfo_WNAIE385(SourceWindow)
			If .CFNotSet_ICAP383 Then
				.CF_ICAP383 = CustomCondition("ICAP383", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				.CFNotSet_ICAP383 = False
			End If

			If Not (.CF_ICAP383) Then
				RetValue = False
				' Rule 58805 for Case385.
				AddHistoryLogEntryFilterRule(58805, RetValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Exclusions, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
			End If
		End With
		Return RetValue
	End Function

	''' <summary>
	''' Case386 reports rule 58806 on failure.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case386(ByVal SourceWindow As AWindow, _
											ByVal AssemblyID As Integer, _
											 ByVal InstructionID As Integer) As Boolean
		Dim RetValue As Boolean = True
		With New WindowInfo_WNAIE386(SourceWindow)
			If .CFNotSet_ICAP383 Then
				.CF_ICAP383 = CustomCondition("ICAP383", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				.CFNotSet_ICAP383 = False
			End If

			If Not (.CF_ICAP383) Then
				RetValue = False
				' Rule 58806 for Case386.
				AddHistoryLogEntryFilterRule(58806, RetValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Exclusions, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
			End If
		End With
		Return RetValue
	End Function

	''' <summary>
	''' Case387 reports rule 58807 on failure.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case387(ByVal SourceWindow As AWindow, _
											ByVal AssemblyID As Integer, _
											 ByVal InstructionID As Integer) As Boolean
		Dim RetValue As Boolean = True
		With New WindowInfo_WNAIE387(SourceWindow)
			If .CFNotSet_ICAP383 Then
				.CF_ICAP383 = CustomCondition("ICAP383", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				.CFNotSet_ICAP383 = False
			End If

			If Not (.CF_ICAP383) Then
				RetValue = False
				' Rule 58807 for Case387.
				AddHistoryLogEntryFilterRule(58807, RetValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Exclusions, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
			End If
		End With
		Return RetValue
	End Function

	''' <summary>
	''' Case388 reports rule 58808 on failure.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case388(ByVal SourceWindow As AWindow, _
											ByVal AssemblyID As Integer, _
											 ByVal InstructionID As Integer) As Boolean
		Dim RetValue As Boolean = True
		With New WindowInfo_WNAIE388(SourceWindow)
			If .CFNotSet_ICAP383 Then
				.CF_ICAP383 = CustomCondition("ICAP383", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				.CFNotSet_ICAP383 = False
			End If

			If Not (.CF_ICAP383) Then
				RetValue = False
				' Rule 58808 for Case388.
				AddHistoryLogEntryFilterRule(58808, RetValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Exclusions, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
			End If
		End With
		Return RetValue
	End Function

	''' <summary>
	''' Case389 closes the ICAP383 run and reports rule 58809.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case389(ByVal SourceWindow As AWindow, _
											ByVal AssemblyID As Integer, _
											 ByVal InstructionID As Integer) As Boolean
		Dim RetValue As Boolean = True
		With New WindowInfo_WNAIE389(SourceWindow)
			If .CFNotSet_ICAP383 Then
				.CF_ICAP383 = CustomCondition("ICAP383", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				.CFNotSet_ICAP383 = False
			End If

			If Not (.CF_ICAP383) Then
				RetValue = False
				' Rule 58809 for Case389.
				AddHistoryLogEntryFilterRule(58809, RetValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Exclusions, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
			End If
		End With
		Return RetValue
	End Function

	''' <summary>
	''' Case62 is the only filter here with two conditions, ICAP215 and then ICAP48. The pair is
	''' kept only when both hold; each failing condition writes its own history entry.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case62(ByVal SourceWindow As AWindow, _
											ByVal AssemblyID As Integer, _
											 ByVal InstructionID As Integer) As Boolean
		Dim RetValue As Boolean = True
		With New WindowInfo_WNAIE62(SourceWindow)
			' ICAP215 is evaluated first. Its cached value lives in its own CF and CFNotSet pair,
			' separate from ICAP48's.
			If .CFNotSet_ICAP215 Then
				.CF_ICAP215 = CustomCondition("ICAP215", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				.CFNotSet_ICAP215 = False
			End If

			If Not (.CF_ICAP215) Then
				RetValue = False
				' Rule 9745 tags a failed ICAP215. It lies well below the 58793–58810 range used
				' by the other checks in this group.
				AddHistoryLogEntryFilterRule(9745, RetValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Exclusions, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
			End If

			' No early return follows the first failure, so ICAP48 is always evaluated too, even
			' when ICAP215 has already set RetValue to False.
			If .CFNotSet_ICAP48 Then
				.CF_ICAP48 = CustomCondition("ICAP48", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				.CFNotSet_ICAP48 = False
			End If

			' RetValue is only ever set to False here, never back to True, so an earlier failure
			' cannot be undone by a passing second check.
			If Not (.CF_ICAP48) Then
				RetValue = False
				' Example: ICAP215 True and ICAP48 False gives a single entry, 58810, and a return
				' of False. Both False gives two entries, 9745 then 58810.
				AddHistoryLogEntryFilterRule(58810, RetValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Exclusions, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
			End If
		End With
		' Returns True only when neither condition failed.
		Return RetValue
	End Function

	''' <summary>
	''' Case69 begins a run from 69 to 79 that tests condition ICAP62 instead of ICAP383. Its rule
	''' numbers start at 59115.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case69(ByVal SourceWindow As AWindow, _
											ByVal AssemblyID As Integer, _
											 ByVal InstructionID As Integer) As Boolean
		Dim RetValue As Boolean = True
		With New WindowInfo_WNAIE69(SourceWindow)
			' Same lazy pattern, keyed on ICAP62 and stored in CF_ICAP62 on the WNAIE69 wrapper.
			If .CFNotSet_ICAP62 Then
				.CF_ICAP62 = CustomCondition("ICAP62", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				.CFNotSet_ICAP62 = False
			End If

			If Not (.CF_ICAP62) Then
				RetValue = False
				' Rule 59115 for Case69. From Case69 to Case75 the rule number is 59046 plus the
				' case number.
				AddHistoryLogEntryFilterRule(59115, RetValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Exclusions, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
			End If
		End With
		Return RetValue
	End Function

	''' <summary>
	''' Case70 tests ICAP62 and reports rule 59116 on failure.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case70(ByVal SourceWindow As AWindow, _
											ByVal AssemblyID As Integer, _
											 ByVal InstructionID As Integer) As Boolean
		Dim RetValue As Boolean = True
		With New WindowInfo_WNAIE70(SourceWindow)
			If .CFNotSet_ICAP62 Then
				.CF_ICAP62 = CustomCondition("ICAP62", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				.CFNotSet_ICAP62 = False
			End If

			If Not (.CF_ICAP62) Then
				RetValue = False
				' Rule 59116 for Case70.
				AddHistoryLogEntryFilterRule(59116, RetValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Exclusions, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
			End If
		End With
		Return RetValue
	End Function

	''' <summary>
	''' Case71 tests ICAP62 and reports rule 59117 on failure.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case71(ByVal SourceWindow As AWindow, _
											ByVal AssemblyID As Integer, _
											 ByVal InstructionID As Integer) As Boolean
		Dim RetValue As Boolean = True
		With New WindowInfo_WNAIE71(SourceWindow)
			If .CFNotSet_ICAP62 Then
				.CF_ICAP62 = CustomCondition("ICAP62", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				.CFNotSet_ICAP62 = False
			End If

			If Not (.CF_ICAP62) Then
				RetValue = False
				' Rule 59117 for Case71.
				AddHistoryLogEntryFilterRule(59117, RetValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Exclusions, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
			End If
		End With
		Return RetValue
	End Function

	''' <summary>
	''' Case72 tests ICAP62 and reports rule 59118 on failure.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case72(ByVal SourceWindow As AWindow, _
											ByVal AssemblyID As Integer, _
											 ByVal InstructionID As Integer) As Boolean
		Dim RetValue As Boolean = True
		With New WindowInfo_WNAIE72(SourceWindow)
			If .CFNotSet_ICAP62 Then
				.CF_ICAP62 = CustomCondition("ICAP62", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				.CFNotSet_ICAP62 = False
			End If

			If Not (.CF_ICAP62) Then
				RetValue = False
				' Rule 59118 for Case72.
				AddHistoryLogEntryFilterRule(59118, RetValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Exclusions, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
			End If
		End With
		Return RetValue
	End Function

	''' <summary>
	''' Case73 tests ICAP62 and reports rule 59119 on failure.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case73(ByVal SourceWindow As AWindow, _
											ByVal AssemblyID As Integer, _
											 ByVal InstructionID As Integer) As Boolean
		Dim RetValue As Boolean = True
		With New WindowInfo_WNAIE73(SourceWindow)
			If .CFNotSet_ICAP62 Then
				.CF_ICAP62 = CustomCondition("ICAP62", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				.CFNotSet_ICAP62 = False
			End If

			If Not (.CF_ICAP62) Then
				RetValue = False
				' Rule 59119 for Case73.
				AddHistoryLogEntryFilterRule(59119, RetValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Exclusions, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
			End If
		End With
		Return RetValue
	End Function

	''' <summary>
	''' Case74 tests ICAP62 and reports rule 59120 on failure.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case74(ByVal SourceWindow As AWindow, _
											ByVal AssemblyID As Integer, _
											 ByVal InstructionID As Integer) As Boolean
		Dim RetValue As Boolean = True
		With New WindowInfo_WNAIE74(SourceWindow)
			If .CFNotSet_ICAP62 Then
				.CF_ICAP62 = CustomCondition("ICAP62", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				.CFNotSet_ICAP62 = False
			End If

			If Not (.CF_ICAP62) Then
				RetValue = False
				' Rule 59120 for Case74.
				AddHistoryLogEntryFilterRule(59120, RetValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Exclusions, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
			End If
		End With
		Return RetValue
	End Function

	''' <summary>
	''' Case75 tests ICAP62 and reports rule 59121 on failure.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case75(ByVal SourceWindow As AWindow, _
											ByVal AssemblyID As Integer, _
											 ByVal InstructionID As Integer) As Boolean
		Dim RetValue As Boolean = True
		With New WindowInfo_WNAIE75(SourceWindow)
			If .CFNotSet_ICAP62 Then
				.CF_ICAP62 = CustomCondition("ICAP62", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				.CFNotSet_ICAP62 = False
			End If

			If Not (.CF_ICAP62) Then
				RetValue = False
				' Rule 59121 for Case75.
				AddHistoryLogEntryFilterRule(59121, RetValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Exclusions, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
			End If
		End With
		Return RetValue
	End Function

	''' <summary>
	''' Case77's rule number, 59122, directly follows Case75's 59121. From here on the rule number
	''' is 59045 plus the case number.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case77(ByVal SourceWindow As AWindow, _
											ByVal AssemblyID As Integer, _
											 ByVal InstructionID As Integer) As Boolean
		Dim RetValue As Boolean = True
		With New WindowInfo_WNAIE77(SourceWindow)
			If .CFNotSet_ICAP62 Then
				.CF_ICAP62 = CustomCondition("ICAP62", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				.CFNotSet_ICAP62 = False
			End If

			If Not (.CF_ICAP62) Then
				RetValue = False
				' Rule 59122 for Case77.
				AddHistoryLogEntryFilterRule(59122, RetValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Exclusions, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
			End If
		End With
		Return RetValue
	End Function

	''' <summary>
	''' Case78 tests ICAP62 and reports rule 59123 on failure.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case78(ByVal SourceWindow As AWindow, _
											ByVal AssemblyID As Integer, _
											 ByVal InstructionID As Integer) As Boolean
		Dim RetValue As Boolean = True
		With New WindowInfo_WNAIE78(SourceWindow)
			If .CFNotSet_ICAP62 Then
				.CF_ICAP62 = CustomCondition("ICAP62", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				.CFNotSet_ICAP62 = False
			End If

			If Not (.CF_ICAP62) Then
				RetValue = False
				' Rule 59123 for Case78.
				AddHistoryLogEntryFilterRule(59123, RetValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Exclusions, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
			End If
		End With
		Return RetValue
	End Function

	''' <summary>
	''' Case79 is the last filter in the region; it tests ICAP62 and reports rule 59124.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case79(ByVal SourceWindow As AWindow, _
											ByVal AssemblyID As Integer, _
											 ByVal InstructionID As Integer) As Boolean
		Dim RetValue As Boolean = True
		With New WindowInfo_WNAIE79(SourceWindow)
			If .CFNotSet_ICAP62 Then
				.CF_ICAP62 = CustomCondition("ICAP62", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				.CFNotSet_ICAP62 = False
			End If

			If Not (.CF_ICAP62) Then
				RetValue = False
				' Rule 59124 for Case79, the highest rule number used in this class.
				AddHistoryLogEntryFilterRule(59124, RetValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Exclusions, NonCS_BillOfMaterials.BomHistoryTargets.Assembly)
			End If
		End With
		' As in every filter here, the history call runs only on the failing path, so a True
		' return never leaves a log entry.
		Return RetValue
	End Function

#End Region

End Class
