' Decides, one assembly instruction at a time, whether that instruction passes a filter rule,
' based on answers read from the given window. Each Case function wraps the window in its own
' WindowInfo_WNAIE type and reads one or two of its properties. It starts from compliance True and
' turns it False when its condition matches. Each failure is recorded through
' AddHistoryLogEntryFilterRule with a rule number, the assembly and instruction IDs and -1 in two
' further slots, and then the Boolean is returned to the caller. Apart from
' ShortDescriptionIDList, which Case655 reads, nothing outside the arguments and the window
' affects the result.
Imports WeltaRia.PKLibrary.NonCS_BillOfMaterials

Imports WeltaRia
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

	''' <summary>
	''' Passes only when the exterior kick panel color answer is one of three accepted values. Any
	''' other answer, including an empty one, fails. For example, "Color match" returns True and
	''' writes no log, while any unlisted answer returns False and logs rule 82827.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case1079(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		Dim RuleCompliance As Boolean = True
		Dim CurrentWindow As AWindow
		CurrentWindow = SourceWindow
		' Every property read inside the With block goes through this one WindowInfo_WNAIE1079
		' instance, which is built from the window passed in.
		With New WindowInfo_WNAIE1079(CurrentWindow)
			' The three negated tests are joined by AndAlso, so the branch runs only when the
			' answer differs from every accepted value. Matching any one of them short-circuits
			' the rest and keeps compliance True.
			If (.QV2_ColorFinish_ExteriorKickPanelColorAnswer <> "Color match" AndAlso Not .QV2_ColorFinish_ExteriorKickPanelColorAnswer = "Other Gentek Color") AndAlso _
				Not .QV2_ColorFinish_ExteriorKickPanelColorAnswer = "Reproduction of Color Match" Then
			    ' Compliance is set before logging so that CStr(RuleCompliance) writes "False"
			    ' into the history entry.
			    RuleCompliance = False
			    AddHistoryLogEntryFilterRule(82827, CStr(RuleCompliance), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.AssemblyInstruction)
			End If
		End With
		Return RuleCompliance
	End Function

	''' <summary>
	''' Follows the same accept-three-values rule as Case1079, applied to the exterior post color
	''' answer. A failure logs rule 82826.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case1077(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		Dim RuleCompliance As Boolean = True
		Dim CurrentWindow As AWindow
		CurrentWindow = SourceWindow
		With New WindowInfo_WNAIE1077(CurrentWindow)
			If (.QV2_ColorFinish_ExteriorPostColorAnswer <> "Color match" AndAlso Not .QV2_ColorFinish_ExteriorPostColorAnswer = "Other Gentek Color") AndAlso _
				Not .QV2_ColorFinish_ExteriorPostColorAnswer = "Reproduction of Color Match" Then
			    RuleCompliance = False
			    AddHistoryLogEntryFilterRule(82826, CStr(RuleCompliance), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.AssemblyInstruction)
			End If
		End With
		Return RuleCompliance
	End Function

	''' <summary>
	''' Follows the same accept-three-values rule, applied to the exterior slab standard color
	''' answer. A failure logs rule 82825.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case1069(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		Dim RuleCompliance As Boolean = True
		Dim CurrentWindow As AWindow
		CurrentWindow = SourceWindow
		With New WindowInfo_WNAIE1069(CurrentWindow)
			If (.QV2_ColorFinish_ExteriorSlabStandardColorAnswer <> "Color match" AndAlso Not .QV2_ColorFinish_ExteriorSlabStandardColorAnswer = "Other Gentek Color") AndAlso _
				Not .QV2_ColorFinish_ExteriorSlabStandardColorAnswer = "Reproduction of Color Match" Then
			    RuleCompliance = False
			    AddHistoryLogEntryFilterRule(82825, CStr(RuleCompliance), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.AssemblyInstruction)
			End If
		End With
		Return RuleCompliance
	End Function

	''' <summary>
	''' Follows the same accept-three-values rule, applied to the exterior frame stopper color
	''' answer. A failure logs rule 82832.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case1081(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		Dim RuleCompliance As Boolean = True
		Dim CurrentWindow As AWindow
		CurrentWindow = SourceWindow
		With New WindowInfo_WNAIE1081(CurrentWindow)
			If (.QV2_ColorFinish_ExteriorFrameStopperColorAnswer <> "Color match" AndAlso Not .QV2_ColorFinish_ExteriorFrameStopperColorAnswer = "Other Gentek Color") AndAlso _
				Not .QV2_ColorFinish_ExteriorFrameStopperColorAnswer = "Reproduction of Color Match" Then
			    RuleCompliance = False
			    AddHistoryLogEntryFilterRule(82832, CStr(RuleCompliance), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.AssemblyInstruction)
			End If
		End With
		Return RuleCompliance
	End Function

	''' <summary>
	''' Follows the same accept-three-values rule, applied to the interior color answer. A failure
	''' logs rule 82802.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case1066(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		Dim RuleCompliance As Boolean = True
		Dim CurrentWindow As AWindow
		CurrentWindow = SourceWindow
		With New WindowInfo_WNAIE1066(CurrentWindow)
			If (.QV2_ColorFinish_InteriorColorAnswer <> "Color match" AndAlso Not .QV2_ColorFinish_InteriorColorAnswer = "Other Gentek Color") AndAlso _
				Not .QV2_ColorFinish_InteriorColorAnswer = "Reproduction of Color Match" Then
			    RuleCompliance = False
			    AddHistoryLogEntryFilterRule(82802, CStr(RuleCompliance), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.AssemblyInstruction)
			End If
		End With
		Return RuleCompliance
	End Function

	''' <summary>
	''' Follows the same accept-three-values rule, applied to the interior frame paint colors
	''' answer. A failure logs rule 82803.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case1075(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		Dim RuleCompliance As Boolean = True
		Dim CurrentWindow As AWindow
		CurrentWindow = SourceWindow
		With New WindowInfo_WNAIE1075(CurrentWindow)
			If (.QV2_ColorFinish_InteriorFramePaintColorsAnswer <> "Color match" AndAlso Not .QV2_ColorFinish_InteriorFramePaintColorsAnswer = "Other Gentek Color") AndAlso _
				Not .QV2_ColorFinish_InteriorFramePaintColorsAnswer = "Reproduction of Color Match" Then
			    RuleCompliance = False
			    AddHistoryLogEntryFilterRule(82803, CStr(RuleCompliance), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.AssemblyInstruction)
			End If
		End With
		Return RuleCompliance
	End Function

	''' <summary>
	''' Follows the same accept-three-values rule, applied to the interior glass moulding paint
	''' colors answer. A failure logs rule 82824.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case1073(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		Dim RuleCompliance As Boolean = True
		Dim CurrentWindow As AWindow
		CurrentWindow = SourceWindow
		With New WindowInfo_WNAIE1073(CurrentWindow)
			If (.QV2_ColorFinish_InteriorGlassMouldingPaintColorsAnswer <> "Color match" AndAlso Not .QV2_ColorFinish_InteriorGlassMouldingPaintColorsAnswer = "Other Gentek Color") AndAlso _
				Not .QV2_ColorFinish_InteriorGlassMouldingPaintColorsAnswer = "Reproduction of Color Match" Then
			    RuleCompliance = False
			    AddHistoryLogEntryFilterRule(82824, CStr(RuleCompliance), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.AssemblyInstruction)
			End If
		End With
		Return RuleCompliance
	End Function

	''' <summary>
	''' Follows the same accept-three-values rule, applied to the interior kick panel color answer.
	''' A failure logs rule 82823.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case1080(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		Dim RuleCompliance As Boolean = True
		Dim CurrentWindow As AWindow
		CurrentWindow = SourceWindow
		With New WindowInfo_WNAIE1080(CurrentWindow)
			If (.QV2_ColorFinish_InteriorKickPanelColorAnswer <> "Color match" AndAlso Not .QV2_ColorFinish_InteriorKickPanelColorAnswer = "Other Gentek Color") AndAlso _
				Not .QV2_ColorFinish_InteriorKickPanelColorAnswer = "Reproduction of Color Match" Then
			    RuleCompliance = False
			    AddHistoryLogEntryFilterRule(82823, CStr(RuleCompliance), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.AssemblyInstruction)
			End If
		End With
		Return RuleCompliance
	End Function

	''' <summary>
	''' Follows the same accept-three-values rule, applied to the interior post color answer. A
	''' failure logs rule 82822.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case1078(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		Dim RuleCompliance As Boolean = True
		Dim CurrentWindow As AWindow
		CurrentWindow = SourceWindow
		With New WindowInfo_WNAIE1078(CurrentWindow)
			If (.QV2_ColorFinish_InteriorPostColorAnswer <> "Color match" AndAlso Not .QV2_ColorFinish_InteriorPostColorAnswer = "Other Gentek Color") AndAlso _
				Not .QV2_ColorFinish_InteriorPostColorAnswer = "Reproduction of Color Match" Then
			    RuleCompliance = False
			    AddHistoryLogEntryFilterRule(82822, CStr(RuleCompliance), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.AssemblyInstruction)
			End If
		End With
		Return RuleCompliance
	End Function

	''' <summary>
	''' Follows the same accept-three-values rule, applied to the interior slab color answer. A
	''' failure logs rule 82821.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case1076(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		Dim RuleCompliance As Boolean = True
		Dim CurrentWindow As AWindow
		CurrentWindow = SourceWindow
		With New WindowInfo_WNAIE1076(CurrentWindow)
			If (.QV2_ColorFinish_InteriorSlabColorAnswer <> "Color match" AndAlso Not .QV2_ColorFinish_InteriorSlabColorAnswer = "Other Gentek Color") AndAlso _
				Not .QV2_ColorFinish_InteriorSlabColorAnswer = "Reproduction of Color Match" Then
			    RuleCompliance = False
			    AddHistoryLogEntryFilterRule(82821, CStr(RuleCompliance), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.AssemblyInstruction)
			End If
		End With
		Return RuleCompliance
	End Function

	''' <summary>
	''' Accepts the same three values as the other color rules, but tests them in a different order.
	''' Because the answer must differ from all three to fail, the order does not change the result.
	''' A failure logs rule 82800.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case1070(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		Dim RuleCompliance As Boolean = True
		Dim CurrentWindow As AWindow
		CurrentWindow = SourceWindow
		With New WindowInfo_WNAIE1070(CurrentWindow)
			If (.QV2_ColorFinish_ScreenColorAnswer <> "Other Gentek Color" AndAlso Not .QV2_ColorFinish_ScreenColorAnswer = "Color match") AndAlso _
				Not .QV2_ColorFinish_ScreenColorAnswer = "Reproduction of Color Match" Then
			    RuleCompliance = False
			    AddHistoryLogEntryFilterRule(82800, CStr(RuleCompliance), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.AssemblyInstruction)
			End If
		End With
		Return RuleCompliance
	End Function

	''' <summary>
	''' Follows the same accept-three-values rule, applied to the security bar color answer. A
	''' failure logs rule 82820.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case1071(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		Dim RuleCompliance As Boolean = True
		Dim CurrentWindow As AWindow
		CurrentWindow = SourceWindow
		With New WindowInfo_WNAIE1071(CurrentWindow)
			If (.QV2_ColorFinish_SecurityBarColorAnswer <> "Color match" AndAlso Not .QV2_ColorFinish_SecurityBarColorAnswer = "Other Gentek Color") AndAlso _
				Not .QV2_ColorFinish_SecurityBarColorAnswer = "Reproduction of Color Match" Then
			    RuleCompliance = False
			    AddHistoryLogEntryFilterRule(82820, CStr(RuleCompliance), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.AssemblyInstruction)
			End If
		End With
		Return RuleCompliance
	End Function

	''' <summary>
	''' Fails whenever the call height is zero or greater, so only a negative value lets the
	''' instruction through. For example, 0 or 36 returns False and logs rule 66291, while -1
	''' returns True with no log.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case734(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		Dim RuleCompliance As Boolean = True
		Dim CurrentWindow As AWindow
		CurrentWindow = SourceWindow
		With New WindowInfo_WNAIE734(CurrentWindow)
			If .DV1_CallHeightValue >= 0 Then
			    RuleCompliance = False
			    AddHistoryLogEntryFilterRule(66291, CStr(RuleCompliance), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.AssemblyInstruction)
			End If
		End With
		Return RuleCompliance
	End Function

	''' <summary>
	''' Chooses which width to test by product type. Threshold assemblies are judged on the sidelite
	''' call width, and every other type on the call width. Either width at zero or above fails the
	''' rule with rule 66292.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case733(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		Dim RuleCompliance As Boolean = True
		Dim CurrentWindow As AWindow
		CurrentWindow = SourceWindow
		With New WindowInfo_WNAIE733(CurrentWindow)
			' Worked case: a threshold assembly with call width 30 and sidelite call width -1
			' passes, because only the sidelite width is checked for that type. A non-threshold
			' product with the same values fails, because its call width of 30 is at least 0.
			If (Not .iPType = ProductTypes.ThresholdAssembly AndAlso .DV1_CallWidthValue >= 0) OrElse (.iPType = ProductTypes.ThresholdAssembly AndAlso .DV2_SideliteCallWidthValue >= 0) Then
			    RuleCompliance = False
			    AddHistoryLogEntryFilterRule(66292, CStr(RuleCompliance), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.AssemblyInstruction)
			End If
		End With
		Return RuleCompliance
	End Function

	''' <summary>
	''' Runs two independent checks without returning early. Both can fail on one call, and each
	''' then writes its own history entry. The result is False if either check matched.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case655(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		Dim RuleCompliance As Boolean = True
		Dim CurrentWindow As AWindow
		CurrentWindow = SourceWindow
		With New WindowInfo_WNAIE655(CurrentWindow)
			' Whether ShortDescriptionIDList contains 21 decides which glass family answer is
			' tested: the sidelite answer when present, the door answer when absent. The chosen
			' answer fails the rule when it is "No Glass" or "Unanswered", and rule 55720 is
			' logged. With 21 present, the door answer has no effect at all, and the reverse holds
			' without it.
			If (Not ShortDescriptionIDList.Contains(21) AndAlso .QV2_DoorPanel_DoorGlassFamilyAnswer = "No Glass") OrElse (ShortDescriptionIDList.Contains(21) AndAlso .QV4_SidelitePanel_SideliteGlassFamilyAnswer = "No Glass") OrElse (Not ShortDescriptionIDList.Contains(21) AndAlso .QV2_DoorPanel_DoorGlassFamilyAnswer = "Unanswered") OrElse (ShortDescriptionIDList.Contains(21) AndAlso .QV4_SidelitePanel_SideliteGlassFamilyAnswer = "Unanswered") Then
			    RuleCompliance = False
			    AddHistoryLogEntryFilterRule(55720, CStr(RuleCompliance), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.AssemblyInstruction)
			End If
			' Applies only to assembly 52. A direct set sidelite option of "Full Lite" fails the
			' rule with rule 57596, whatever the glass check above decided. So an instruction that
			' already failed can receive a second log entry here.
			If AssemblyID = 52 AndAlso .QV6_UnitType_DirectSetSideliteOptionsAnswer = "Full Lite" Then
			    RuleCompliance = False
			    AddHistoryLogEntryFilterRule(57596, CStr(RuleCompliance), AssemblyID, InstructionID, -1, -1, BomHistoryActions.FilterRule, BomHistoryTargets.AssemblyInstruction)
			End If
		End With
		' True only when neither of the two checks above matched.
		Return RuleCompliance
	End Function
End Class
