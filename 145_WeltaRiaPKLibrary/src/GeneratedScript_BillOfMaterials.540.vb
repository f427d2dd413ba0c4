' Computes a numeric window-part value for product case 390 by passing a running text total, rc,
' through groups of standard-value rules. Each function takes rc from its caller and tests its
' rules against the window's dropdown answers in winProps, or against custom frame-height
' conditions. For each rule that matches, it adds a fixed amount to rc and records the outcome
' with AddHistoryLogEntryStandardValueRule. The frame-height functions cache condition results on
' winProps in paired CF_ and CFNotSet_ fields, so a condition evaluated by one function is reused
' by the others for the same winProps object. Each function returns rc, changed or not.
Imports WeltaRia.Interface
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.ClassLibrary

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials
	''' <summary>
	''' Adds 30 or 60 to rc depending on the jamb width answer, as rules 73914 and 75814.
	''' </summary>
	Private Function GetWindowPartValue_Case390_R75813(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sValue As String = String.Empty
		Dim nValue, nRC As Single
		nValue = 0
		nRC = 0
		' Points oRule at rule 73914 before the CSRuleVariableValue calls below receive it, so
		' those lookups are made under this rule rather than one set earlier.
		oRule.SetMainProperties(73914, 0, 0, 390, 0, 0) '#p20130848_0_590_59138_390_20130848 
		' AndAlso binds tighter than OrElse, so this reads as jamb 5 3/8, 6 5/8 or 7 1/4
		' (standard), or else jamb Other together with the 9 1/4 interior extension. The extension
		' answer is only consulted when the jamb is Other.
		If (CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.DropDown, winProps.QV13_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "5 3/8""") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.DropDown, winProps.QV13_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "6 5/8""") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.DropDown, winProps.QV13_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "7 1/4"" (Standard Jamb Width - No Extension)") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.DropDown, winProps.QV13_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV14_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.DropDown, winProps.QV14_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "9 1/4"" (Extended to Interior)") Then 'p0
			sValue = "30"
			' Both rc and the rule amount must convert to Single for the sum to be taken. For
			' example, rc "15" plus "30" gives 45, which SingleToString writes back into rc.
			If (Me.FormatAsSingle(rc, nValue)) AndAlso (Me.FormatAsSingle(sValue, nRC)) Then 'p0
				nValue += nRC
				rc = Me.SingleToString(nValue)
			Else
				' The conversion failed and rc is empty, so rc becomes the m_sError template
				' filled with the rule number and "add to" instead of a number.
				If (Not (rc.Length <> 0)) Then 'p0
					rc = String.Format(Me.m_sError, "73914", "add to") '#p4_365
				Else
					' The conversion failed but rc held text, so that text is discarded and
					' replaced by the rule amount alone, with no addition.
					rc = sValue
				End If
			End If
			' Logs the rule number, the resulting rc (sum, replacement or error text) and the
			' amount added, against this assembly and part.
			AddHistoryLogEntryStandardValueRule(73914, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.MyPart, "30") '#p1437_404117_0_3_2_0_1764_20140929_39_21139_13 
		End If
		' Switches oRule to rule 75814 for the second test, which must not run under 73914's
		' settings.
		oRule.SetMainProperties(75814, 0, 0, 390, 0, 0) '#p20130848_0_591_59138_390_20130848 
		' With AndAlso binding first, this is: jamb is none of the four values tested above, or
		' jamb is Other without the 9 1/4 extension. As long as the answers read the same on each
		' call, this is the exact complement of the 73914 test, so only one of the two amounts is
		' added.
		If (CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.DropDown, winProps.QV13_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) <> "5 3/8""") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.DropDown, winProps.QV13_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) <> "6 5/8""") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.DropDown, winProps.QV13_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) <> "7 1/4"" (Standard Jamb Width - No Extension)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.DropDown, winProps.QV13_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) <> "Other (Jamb Extension Included)") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV13_Frame_JambWidthAnswer", RuleVariableTypes.DropDown, winProps.QV13_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV14_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.DropDown, winProps.QV14_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) <> "9 1/4"" (Extended to Interior)") Then 'p0
			sValue = "60"
			If (Me.FormatAsSingle(rc, nValue)) AndAlso (Me.FormatAsSingle(sValue, nRC)) Then 'p0
				nValue += nRC
				rc = Me.SingleToString(nValue)
			Else
				If (Not (rc.Length <> 0)) Then 'p0
					rc = String.Format(Me.m_sError, "75814", "add to") '#p4_364
				Else
					rc = sValue
				End If
			End If
			AddHistoryLogEntryStandardValueRule(75814, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.MyPart, "60") '#p1437_249469_0_3_2_0_1764_20140929_40_21140_13 
		End If
		' Returns rc after at most one of the two jamb rules has adjusted it.
		Return rc
	End Function

	''' <summary>
	''' Adds 45 when the frame height matches 6, 6.8 or 6.10 (rule 73915), and 60 when it matches 8
	''' (rule 75816).
	''' </summary>
	Private Function GetWindowPartValue_Case390_R75815(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sValue As String = String.Empty
		Dim nValue, nRC As Single
		nValue = 0
		nRC = 0
		' CFNotSet_isCallFrameHeight6 stays True until the condition has been evaluated once.
		' After that, the cached CF_ value on winProps serves this and the other frame-height
		' functions without another CustomCondition call.
		If (winProps.CFNotSet_isCallFrameHeight6) Then 'p0
			winProps.CF_isCallFrameHeight6 = Me.CustomCondition("isCallFrameHeight(6)", New CustomBOMValueConditionParam(oAttributes)) '#p5_413492_21431 
			winProps.CFNotSet_isCallFrameHeight6 = False
		End If
		' Height 6.8 is evaluated only when height 6 was false. When 6 is true, the 6.8 result is
		' neither computed nor cached here, and the OR test below is already decided by 6.
		If (Not winProps.CF_isCallFrameHeight6) AndAlso (winProps.CFNotSet_isCallFrameHeight68) Then
			winProps.CF_isCallFrameHeight68 = Me.CustomCondition("isCallFrameHeight(6.8)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameHeight68 = False
		End If
		' Height 6.10 is evaluated only when both 6 and 6.8 were false, which keeps
		' CustomCondition calls to the first match in the order 6, 6.8, 6.10.
		If (Not winProps.CF_isCallFrameHeight6) AndAlso (Not winProps.CF_isCallFrameHeight68) AndAlso (winProps.CFNotSet_isCallFrameHeight610) Then
			winProps.CF_isCallFrameHeight610 = Me.CustomCondition("isCallFrameHeight(6.10)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameHeight610 = False
		End If
		' If any of the three cached heights is true, the 45 amount is added once, not once per
		' matching height.
		If (winProps.CF_isCallFrameHeight6) OrElse (winProps.CF_isCallFrameHeight68) OrElse (winProps.CF_isCallFrameHeight610) Then 'p0
			sValue = "45"
			If (Me.FormatAsSingle(rc, nValue)) AndAlso (Me.FormatAsSingle(sValue, nRC)) Then 'p0
				nValue += nRC
				rc = Me.SingleToString(nValue)
			Else
				If (Not (rc.Length <> 0)) Then 'p0
					rc = String.Format(Me.m_sError, "73915", "add to") '#p4_380
				Else
					rc = sValue
				End If
			End If
			AddHistoryLogEntryStandardValueRule(73915, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.MyPart, "45") '#p1437_413469_0_3_2_0_1764_20140929_8_20874_13 
		End If
		' The height 8 check is cached and tested independently of the 6-family group above, so it
		' runs whatever that group decided.
		If (winProps.CFNotSet_isCallFrameHeight8) Then 'p0
			winProps.CF_isCallFrameHeight8 = Me.CustomCondition("isCallFrameHeight(8)", New CustomBOMValueConditionParam(oAttributes)) '#p5_413493_21432 
			winProps.CFNotSet_isCallFrameHeight8 = False
		End If
		' Both blocks can add to the same rc. For example, rc "10" with both groups true becomes
		' 55 and then 115.
		If (winProps.CF_isCallFrameHeight8) Then 'p0
			sValue = "60"
			If (Me.FormatAsSingle(rc, nValue)) AndAlso (Me.FormatAsSingle(sValue, nRC)) Then 'p0
				nValue += nRC
				rc = Me.SingleToString(nValue)
			Else
				If (Not (rc.Length <> 0)) Then 'p0
					rc = String.Format(Me.m_sError, "75816", "add to") '#p4_384
				Else
					rc = sValue
				End If
			End If
			AddHistoryLogEntryStandardValueRule(75816, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.MyPart, "60") '#p1437_413469_0_3_2_0_1764_20140929_11_21235_13 
		End If
		' Returns rc with zero, one or both height amounts applied.
		Return rc
	End Function

	''' <summary>
	''' Uses the same cached frame-height tests as the function above, with larger amounts: 90 for
	''' heights 6, 6.8 or 6.10 (rule 75817) and 120 for height 8 (rule 75819).
	''' </summary>
	Private Function GetWindowPartValue_Case390_R75818(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sValue As String = String.Empty
		Dim nValue, nRC As Single
		nValue = 0
		nRC = 0
		' Any height already evaluated for this winProps by another function is reused here, so
		' call order among these functions only affects which one pays for the CustomCondition
		' call.
		If (winProps.CFNotSet_isCallFrameHeight6) Then 'p0
			winProps.CF_isCallFrameHeight6 = Me.CustomCondition("isCallFrameHeight(6)", New CustomBOMValueConditionParam(oAttributes)) '#p5_413492_21431 
			winProps.CFNotSet_isCallFrameHeight6 = False
		End If
		If (Not winProps.CF_isCallFrameHeight6) AndAlso (winProps.CFNotSet_isCallFrameHeight68) Then
			winProps.CF_isCallFrameHeight68 = Me.CustomCondition("isCallFrameHeight(6.8)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameHeight68 = False
		End If
		If (Not winProps.CF_isCallFrameHeight6) AndAlso (Not winProps.CF_isCallFrameHeight68) AndAlso (winProps.CFNotSet_isCallFrameHeight610) Then
			winProps.CF_isCallFrameHeight610 = Me.CustomCondition("isCallFrameHeight(6.10)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameHeight610 = False
		End If
		' If any of the three heights is cached as true, 90 is added once to rc.
		If (winProps.CF_isCallFrameHeight6) OrElse (winProps.CF_isCallFrameHeight68) OrElse (winProps.CF_isCallFrameHeight610) Then 'p0
			sValue = "90"
			If (Me.FormatAsSingle(rc, nValue)) AndAlso (Me.FormatAsSingle(sValue, nRC)) Then 'p0
				nValue += nRC
				rc = Me.SingleToString(nValue)
			Else
				If (Not (rc.Length <> 0)) Then 'p0
					rc = String.Format(Me.m_sError, "75817", "add to") '#p4_383
				Else
					rc = sValue
				End If
			End If
			AddHistoryLogEntryStandardValueRule(75817, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.MyPart, "90") '#p1437_413469_0_3_2_0_1764_20140929_10_21234_13 
		End If
		' The height 8 result is shared with the other frame-height functions through the same
		' CF_/CFNotSet_ pair.
		If (winProps.CFNotSet_isCallFrameHeight8) Then 'p0
			winProps.CF_isCallFrameHeight8 = Me.CustomCondition("isCallFrameHeight(8)", New CustomBOMValueConditionParam(oAttributes)) '#p5_413493_21432 
			winProps.CFNotSet_isCallFrameHeight8 = False
		End If
		' Adds 120. When rc failed to convert in the 6-family block and was replaced by "90", this
		' block then adds to that replacement, so rc becomes 210.
		If (winProps.CF_isCallFrameHeight8) Then 'p0
			sValue = "120"
			If (Me.FormatAsSingle(rc, nValue)) AndAlso (Me.FormatAsSingle(sValue, nRC)) Then 'p0
				nValue += nRC
				rc = Me.SingleToString(nValue)
			Else
				If (Not (rc.Length <> 0)) Then 'p0
					rc = String.Format(Me.m_sError, "75819", "add to") '#p4_3
				Else
					rc = sValue
				End If
			End If
			AddHistoryLogEntryStandardValueRule(75819, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.MyPart, "120") '#p1437_413469_0_3_2_0_1764_20140929_13_21237_13 
		End If
		' Returns rc after these two height rules.
		Return rc
	End Function

	''' <summary>
	''' Same cached frame-height pattern, adding 75 for heights 6, 6.8 or 6.10 (rule 75822) and 90
	''' for height 8 (rule 75824).
	''' </summary>
	Private Function GetWindowPartValue_Case390_R75823(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sValue As String = String.Empty
		Dim nValue, nRC As Single
		nValue = 0
		nRC = 0
		' Evaluates and caches height 6 only if no earlier function has done so for this winProps.
		If (winProps.CFNotSet_isCallFrameHeight6) Then 'p0
			winProps.CF_isCallFrameHeight6 = Me.CustomCondition("isCallFrameHeight(6)", New CustomBOMValueConditionParam(oAttributes)) '#p5_413492_21431 
			winProps.CFNotSet_isCallFrameHeight6 = False
		End If
		If (Not winProps.CF_isCallFrameHeight6) AndAlso (winProps.CFNotSet_isCallFrameHeight68) Then
			winProps.CF_isCallFrameHeight68 = Me.CustomCondition("isCallFrameHeight(6.8)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameHeight68 = False
		End If
		If (Not winProps.CF_isCallFrameHeight6) AndAlso (Not winProps.CF_isCallFrameHeight68) AndAlso (winProps.CFNotSet_isCallFrameHeight610) Then
			winProps.CF_isCallFrameHeight610 = Me.CustomCondition("isCallFrameHeight(6.10)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameHeight610 = False
		End If
		' If any of the three heights is cached as true, 75 is added once to rc.
		If (winProps.CF_isCallFrameHeight6) OrElse (winProps.CF_isCallFrameHeight68) OrElse (winProps.CF_isCallFrameHeight610) Then 'p0
			sValue = "75"
			If (Me.FormatAsSingle(rc, nValue)) AndAlso (Me.FormatAsSingle(sValue, nRC)) Then 'p0
				nValue += nRC
				rc = Me.SingleToString(nValue)
			Else
				If (Not (rc.Length <> 0)) Then 'p0
					rc = String.Format(Me.m_sError, "75822", "add to") '#p4_379
				Else
					rc = sValue
				End If
			End If
			AddHistoryLogEntryStandardValueRule(75822, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.MyPart, "75") '#p1437_413469_0_3_2_0_1764_20140929_5_20881_13 
		End If
		' Height 8 is checked on its own, regardless of the 6-family result.
		If (winProps.CFNotSet_isCallFrameHeight8) Then 'p0
			winProps.CF_isCallFrameHeight8 = Me.CustomCondition("isCallFrameHeight(8)", New CustomBOMValueConditionParam(oAttributes)) '#p5_413493_21432 
			winProps.CFNotSet_isCallFrameHeight8 = False
		End If
		' Adds 90 on top of whatever the previous block left. For example, rc "0" with only height
		' 8 true becomes 90.
		If (winProps.CF_isCallFrameHeight8) Then 'p0
			sValue = "90"
			If (Me.FormatAsSingle(rc, nValue)) AndAlso (Me.FormatAsSingle(sValue, nRC)) Then 'p0
				nValue += nRC
				rc = Me.SingleToString(nValue)
			Else
				If (Not (rc.Length <> 0)) Then 'p0
					rc = String.Format(Me.m_sError, "75824", "add to") '#p4_385
				Else
					rc = sValue
				End If
			End If
			AddHistoryLogEntryStandardValueRule(75824, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.MyPart, "90") '#p1437_413469_0_3_2_0_1764_20140929_14_21238_13 
		End If
		' Returns rc after these two height rules.
		Return rc
	End Function

	''' <summary>
	''' Same cached frame-height pattern with the largest amounts in this file: 120 for heights 6,
	''' 6.8 or 6.10 (rule 75825) and 150 for height 8 (rule 75827).
	''' </summary>
	Private Function GetWindowPartValue_Case390_R75826(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sValue As String = String.Empty
		Dim nValue, nRC As Single
		nValue = 0
		nRC = 0
		' Uses the shared cache on winProps, so a height condition already computed by another
		' function is not evaluated again.
		If (winProps.CFNotSet_isCallFrameHeight6) Then 'p0
			winProps.CF_isCallFrameHeight6 = Me.CustomCondition("isCallFrameHeight(6)", New CustomBOMValueConditionParam(oAttributes)) '#p5_413492_21431 
			winProps.CFNotSet_isCallFrameHeight6 = False
		End If
		If (Not winProps.CF_isCallFrameHeight6) AndAlso (winProps.CFNotSet_isCallFrameHeight68) Then
			winProps.CF_isCallFrameHeight68 = Me.CustomCondition("isCallFrameHeight(6.8)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameHeight68 = False
		End If
		If (Not winProps.CF_isCallFrameHeight6) AndAlso (Not winProps.CF_isCallFrameHeight68) AndAlso (winProps.CFNotSet_isCallFrameHeight610) Then
			winProps.CF_isCallFrameHeight610 = Me.CustomCondition("isCallFrameHeight(6.10)", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_isCallFrameHeight610 = False
		End If
		' If any of the three heights is cached as true, 120 is added once to rc.
		If (winProps.CF_isCallFrameHeight6) OrElse (winProps.CF_isCallFrameHeight68) OrElse (winProps.CF_isCallFrameHeight610) Then 'p0
			sValue = "120"
			If (Me.FormatAsSingle(rc, nValue)) AndAlso (Me.FormatAsSingle(sValue, nRC)) Then 'p0
				nValue += nRC
				rc = Me.SingleToString(nValue)
			Else
				If (Not (rc.Length <> 0)) Then 'p0
					rc = String.Format(Me.m_sError, "75825", "add to") '#p4_4
				Else
					rc = sValue
				End If
			End If
			AddHistoryLogEntryStandardValueRule(75825, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.MyPart, "120") '#p1437_413469_0_3_2_0_1764_20140929_16_21240_13 
		End If
		' Height 8 is evaluated and cached independently of the group above.
		If (winProps.CFNotSet_isCallFrameHeight8) Then 'p0
			winProps.CF_isCallFrameHeight8 = Me.CustomCondition("isCallFrameHeight(8)", New CustomBOMValueConditionParam(oAttributes)) '#p5_413493_21432 
			winProps.CFNotSet_isCallFrameHeight8 = False
		End If
		' Adds 150. For example, rc "30" with both height groups true becomes 150 and then 300.
		If (winProps.CF_isCallFrameHeight8) Then 'p0
			sValue = "150"
			If (Me.FormatAsSingle(rc, nValue)) AndAlso (Me.FormatAsSingle(sValue, nRC)) Then 'p0
				nValue += nRC
				rc = Me.SingleToString(nValue)
			Else
				If (Not (rc.Length <> 0)) Then 'p0
					rc = String.Format(Me.m_sError, "75827", "add to") '#p4_2
				Else
					rc = sValue
				End If
			End If
			AddHistoryLogEntryStandardValueRule(75827, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.MyPart, "150") '#p1437_413469_0_3_2_0_1764_20140929_15_21239_13 
		End If
		' Returns rc after these two height rules.
		Return rc
	End Function

	''' <summary>
	''' Adds 60 (rule 73911) when the operating panel side matches the assembly, or when the product
	''' type is ComboOperable.
	''' </summary>
	Private Function GetWindowPartValue_Case390_R75820(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sValue As String = String.Empty
		Dim nValue, nRC As Single
		nValue = 0
		nRC = 0
		' Sets rule 73911 on oRule before the panel answer is looked up through it.
		oRule.SetMainProperties(73911, 0, 0, 390, 0, 0) '#p20130848_0_593_59138_390_20130848 
		' Each AndAlso pair binds before the OrElse chain. Assembly 127 matches only the
		' right-side or center-right answers, and assembly 128 only the left-side or center-left
		' answers. For example, assembly 127 with "Left Operating Panel (Exterior View)" fails
		' unless iPType is ComboOperable. The panel answer is not read at all when AssemblyID is
		' neither 127 nor 128.
		If (AssemblyID = 127) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV20_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.DropDown, winProps.QV20_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)") OrElse (AssemblyID = 128) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV20_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.DropDown, winProps.QV20_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)") OrElse (AssemblyID = 127) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV20_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.DropDown, winProps.QV20_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View 3LITE)") OrElse (AssemblyID = 128) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV20_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.DropDown, winProps.QV20_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View 3LITE)") OrElse (AssemblyID = 127) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV20_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.DropDown, winProps.QV20_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right") OrElse (AssemblyID = 128) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV20_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.DropDown, winProps.QV20_UnitType_OperatingPanelExteriorViewAnswer, RuleSections.UnitType, "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left") OrElse (winProps.iPType = ProductTypes.ComboOperable) Then 'p0
			sValue = "60"
			' For example, rc "20" with a matching panel becomes 80.
			If (Me.FormatAsSingle(rc, nValue)) AndAlso (Me.FormatAsSingle(sValue, nRC)) Then 'p0
				nValue += nRC
				rc = Me.SingleToString(nValue)
			Else
				' If rc is empty and the conversion fails, rc is set to the error text for rule
				' 73911.
				If (Not (rc.Length <> 0)) Then 'p0
					rc = String.Format(Me.m_sError, "73911", "add to") '#p4_382
				Else
					rc = sValue
				End If
			End If
			' Logs rule 73911 with the resulting rc and the 60 amount.
			AddHistoryLogEntryStandardValueRule(73911, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.MyPart, "60") '#p1437_413469_0_3_2_0_1764_20140929_7_20880_13 
		End If
		' Returns rc, unchanged if no assembly/panel pairing or product type matched.
		Return rc
	End Function

	''' <summary>
	''' Adds an amount to rc based on the lock type answer: 30, 60 or 80 under rules 75829, 75828
	''' and 73913.
	''' </summary>
	Private Function GetWindowPartValue_Case390_R75821(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPV390, ByVal winProps As WindowInfo_WNPV390, ByVal wsProps As WindowSetInfo_WNPV390, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim sValue As String = String.Empty
		Dim nValue, nRC As Single
		nValue = 0
		nRC = 0
		' Each lock rule sets its own number on oRule before its lookups, so the three tests below
		' each run under their own rule.
		oRule.SetMainProperties(75829, 0, 0, 390, 0, 0) '#p20130848_0_594_59138_390_20130848 
		' Matches the two Standard lock answers. The doubled quotes in the second value are VB's
		' escape for a literal quote character in the answer text.
		If (CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockTypeAnswer", RuleVariableTypes.DropDown, winProps.QV22_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Standard w/ Regular Backplate") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockTypeAnswer", RuleVariableTypes.DropDown, winProps.QV22_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Standard w/ ""D"" Backplate") Then 'p0
			sValue = "30"
			If (Me.FormatAsSingle(rc, nValue)) AndAlso (Me.FormatAsSingle(sValue, nRC)) Then 'p0
				nValue += nRC
				rc = Me.SingleToString(nValue)
			Else
				If (Not (rc.Length <> 0)) Then 'p0
					rc = String.Format(Me.m_sError, "75829", "add to") '#p4_3
				Else
					rc = sValue
				End If
			End If
			AddHistoryLogEntryStandardValueRule(75829, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.MyPart, "30") '#p1437_340166_0_3_2_0_1764_20140929_18_21242_13 
		End If
		oRule.SetMainProperties(75828, 0, 0, 390, 0, 0) '#p20130848_0_595_59138_390_20130848 
		' Matches the Level 40 handle answers and Mortise One Point, none of which equals a value
		' tested by the other lock rules.
		If (CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockTypeAnswer", RuleVariableTypes.DropDown, winProps.QV22_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Level 40 Handle w/ Regular Backplate") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockTypeAnswer", RuleVariableTypes.DropDown, winProps.QV22_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Level 40 Handle w/ ""D"" Backplate") OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockTypeAnswer", RuleVariableTypes.DropDown, winProps.QV22_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise One Point") Then 'p0
			sValue = "60"
			' For example, rc "15" with Mortise One Point becomes 75.
			If (Me.FormatAsSingle(rc, nValue)) AndAlso (Me.FormatAsSingle(sValue, nRC)) Then 'p0
				nValue += nRC
				rc = Me.SingleToString(nValue)
			Else
				If (Not (rc.Length <> 0)) Then 'p0
					rc = String.Format(Me.m_sError, "75828", "add to") '#p4_366
				Else
					rc = sValue
				End If
			End If
			AddHistoryLogEntryStandardValueRule(75828, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.MyPart, "60") '#p1437_340167_0_3_2_0_1764_20140929_19_21243_13 
		End If
		' Rule 73913 is set last and only matches Mortise Two Point.
		oRule.SetMainProperties(73913, 0, 0, 390, 0, 0) '#p20130848_0_596_59138_390_20130848 
		' Since each lock rule compares the same single answer against different values, at most
		' one of the three amounts is added for a consistent answer.
		If (CSRuleVariableValue(oRule, New RuleVariable("QV22_Hardware_LockTypeAnswer", RuleVariableTypes.DropDown, winProps.QV22_Hardware_LockTypeAnswer, RuleSections.Hardware, "Hardware", "Lock Type")) = "Mortise Two Point") Then 'p0
			sValue = "80"
			' For example, rc "0" with Mortise Two Point becomes 80.
			If (Me.FormatAsSingle(rc, nValue)) AndAlso (Me.FormatAsSingle(sValue, nRC)) Then 'p0
				nValue += nRC
				rc = Me.SingleToString(nValue)
			Else
				' If rc is empty and the conversion fails, rc is set to the error text for rule
				' 73913.
				If (Not (rc.Length <> 0)) Then 'p0
					rc = String.Format(Me.m_sError, "73913", "add to") '#p4_381
				Else
					rc = sValue
				End If
			End If
			' Logs rule 73913 with the resulting rc and the 80 amount.
			AddHistoryLogEntryStandardValueRule(73913, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.MyPart, "80") '#p1437_333959_0_3_2_0_1764_20140929_17_21241_13 
		End If
		' Returns rc, unchanged when the lock type matches none of the listed answers.
		Return rc
	End Function

End Class
