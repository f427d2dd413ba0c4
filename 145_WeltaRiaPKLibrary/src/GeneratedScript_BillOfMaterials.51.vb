' Decides whether a generated bill-of-materials component stays on a window for a given assembly
' instruction. Each Case method starts at True, builds a WindowInfo_WNAIE object from
' SourceWindow, and tests answers, series, product configuration or type, and named custom
' conditions against AssemblyID. Each failing rule sets the result to False and logs its rule
' number through AddHistoryLogEntryFilterRule. Later rules still run, so one call can log several
' exclusions. Custom conditions are computed through CustomCondition only while their CFNotSet_
' flag is set, and the cached CF_ value is reused after that. Because the same winProps object
' goes to the _R helpers, they share that cache.
Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

#Region "Instruction WNAIE953 - Case 953"

	''' <summary>
	''' Keeps the component only when the exterior frame material answer is exactly "Aluminum Capped
	''' Outside". Any other text, including "Unanswered", excludes it under rule 72730.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case953(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		Dim bReturnCode As Boolean = True
		Dim winProps As New WindowInfo_WNAIE953(SourceWindow)
		If winProps.QV2_Frame_ExteriorFrameMaterialAnswer <> "Aluminum Capped Outside" Then
			bReturnCode = False
			' The second argument is CStr(False), the text "False", which records the result at
			' the moment the rule fired.
			AddHistoryLogEntryFilterRule(72730, CStr(bReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.WindowFilterRuleExcludedGeneratedBom, BomHistoryTargets.GeneratedBomComponent)
		End If
		Return bReturnCode
	End Function

#End Region

#Region "Instruction WNAIE952 - Case 952"

	''' <summary>
	''' This is the inverse of the test in the other short cases. Only the two answers "Unanswered"
	''' and "None" exclude, under rule 72728, and any other brickmould or nail-fin answer keeps the
	''' component.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case952(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		Dim bReturnCode As Boolean = True
		Dim winProps As New WindowInfo_WNAIE952(SourceWindow)
		If winProps.QV2_Frame_BrickmouldorNailFinAnswer = "Unanswered" OrElse winProps.QV2_Frame_BrickmouldorNailFinAnswer = "None" Then
			bReturnCode = False
			AddHistoryLogEntryFilterRule(72728, CStr(bReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.WindowFilterRuleExcludedGeneratedBom, BomHistoryTargets.GeneratedBomComponent)
		End If
		Return bReturnCode
	End Function

#End Region

#Region "Instruction WNAIE954 - Case 954"

	Private Function CSAssemblyInstructionFiltering_Case954(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		Dim bReturnCode As Boolean = True
		Dim winProps As New WindowInfo_WNAIE954(SourceWindow)
		' Only the exact answer "Other (Jamb Extension Included)" keeps the component. Every other
		' jamb width answer is excluded under rule 72729.
		If winProps.QV2_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)" Then
			bReturnCode = False
			AddHistoryLogEntryFilterRule(72729, CStr(bReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.WindowFilterRuleExcludedGeneratedBom, BomHistoryTargets.GeneratedBomComponent)
		End If
		Return bReturnCode
	End Function

#End Region

#Region "Instruction WNAIE537 - Case 537"

	''' <summary>
	''' Runs four independent exclusion steps in order: the Level 40 answer, two assembly-specific
	''' chains of custom conditions, and, for six assembly IDs, the R66013 helper. None of them
	''' returns early. The result is False if any step excluded, and each excluding step writes its
	''' own history entry.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case537(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		Dim bReturnCode As Boolean = True
		Dim winProps As New WindowInfo_WNAIE537(SourceWindow)
		' Step one excludes under rule 44155 unless the answer is exactly "Level 40 Security
		' Package".
		If winProps.QV2_Hardware_Level40SecurityPackageAnswer <> "Level 40 Security Package" Then
			bReturnCode = False
			AddHistoryLogEntryFilterRule(44155, CStr(bReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.WindowFilterRuleExcludedGeneratedBom, BomHistoryTargets.GeneratedBomComponent)
		End If

		' Step two is an OR of five alternatives built by reusing bCondition. Each later If Not
		' bCondition block is tried only while no earlier one matched. Assembly 15 matches when
		' A11I519Clt is False. Assembly 16 matches when some A11I517Cn is True and its paired Crt
		' condition is False, pairing C1 to C4 with 519, 520, 521 and 522. Any other AssemblyID
		' matches nothing.
		Dim bCondition As Boolean = (AssemblyID = 15)
		If bCondition Then
			' Lazy cache: CustomCondition runs only while the CFNotSet_ flag is set. Clearing the
			' flag makes every later reference to this condition reuse CF_A11I519Clt.
			If winProps.CFNotSet_A11I519Clt Then
				winProps.CF_A11I519Clt = CustomCondition("A11I519Clt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				winProps.CFNotSet_A11I519Clt = False
			End If
			bCondition = Not winProps.CF_A11I519Clt
		End If
		' Worked case: for AssemblyID 15 every block below starts with AssemblyID = 16, which is
		' False, so no assembly 16 condition is ever evaluated. For AssemblyID 16 with A11I517C1
		' True and A11I519Crt False, bCondition ends True here and the C2 to C4 blocks are
		' skipped.
		If Not bCondition Then
			bCondition = (AssemblyID = 16)
			If bCondition Then
				If winProps.CFNotSet_A11I517C1 Then
					winProps.CF_A11I517C1 = CustomCondition("A11I517C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_A11I517C1 = False
				End If
				bCondition = winProps.CF_A11I517C1
			End If
			' Entered only when A11I517C1 was True. Otherwise bCondition is already False and
			' A11I519Crt is never evaluated.
			If bCondition Then
				If winProps.CFNotSet_A11I519Crt Then
					winProps.CF_A11I519Crt = CustomCondition("A11I519Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_A11I519Crt = False
				End If
				bCondition = Not winProps.CF_A11I519Crt
			End If
		End If
		If Not bCondition Then
			bCondition = (AssemblyID = 16)
			If bCondition Then
				If winProps.CFNotSet_A11I517C2 Then
					winProps.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_A11I517C2 = False
				End If
				bCondition = winProps.CF_A11I517C2
			End If
			If bCondition Then
				If winProps.CFNotSet_A11I520Crt Then
					winProps.CF_A11I520Crt = CustomCondition("A11I520Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_A11I520Crt = False
				End If
				bCondition = Not winProps.CF_A11I520Crt
			End If
		End If
		If Not bCondition Then
			bCondition = (AssemblyID = 16)
			If bCondition Then
				If winProps.CFNotSet_A11I517C3 Then
					winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_A11I517C3 = False
				End If
				bCondition = winProps.CF_A11I517C3
			End If
			If bCondition Then
				If winProps.CFNotSet_A11I521Crt Then
					winProps.CF_A11I521Crt = CustomCondition("A11I521Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_A11I521Crt = False
				End If
				bCondition = Not winProps.CF_A11I521Crt
			End If
		End If
		If Not bCondition Then
			bCondition = (AssemblyID = 16)
			If bCondition Then
				If winProps.CFNotSet_A11I517C4 Then
					winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_A11I517C4 = False
				End If
				bCondition = winProps.CF_A11I517C4
			End If
			If bCondition Then
				If winProps.CFNotSet_A11I522Crt Then
					winProps.CF_A11I522Crt = CustomCondition("A11I522Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_A11I522Crt = False
				End If
				bCondition = Not winProps.CF_A11I522Crt
			End If
		End If
		' Rule 44164 fires when any of the five alternatives matched. If step one already
		' excluded, this adds a second history entry.
		If bCondition Then
			bReturnCode = False
			AddHistoryLogEntryFilterRule(44164, CStr(bReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.WindowFilterRuleExcludedGeneratedBom, BomHistoryTargets.GeneratedBomComponent)
		End If

		' Step three tries six alternatives until one matches. A swing answer other than "Inswing"
		' or "Outswing" matches none. For assembly 15 the check needs A11I519Csl True and pairs
		' Inswing with IsHingedOnLeftSL and Outswing with IsHingedOnRightSL. For assembly 16 the
		' pairing is reversed, and the check needs A11I519Csl False with TBarnDoor and does not
		' read A11I519Csl with PBarnDoor.
		bCondition = (AssemblyID = 15 AndAlso winProps.QV4_UnitType_SwingOrientationAnswer = "Inswing")
		If bCondition Then
			If winProps.CFNotSet_A11I519Csl Then
				winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				winProps.CFNotSet_A11I519Csl = False
			End If
			bCondition = winProps.CF_A11I519Csl
		End If
		' Entered only when the first test matched. Otherwise IsHingedOnLeftSL is left unevaluated
		' here.
		If bCondition Then
			If winProps.CFNotSet_IsHingedOnLeftSL Then
				winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				winProps.CFNotSet_IsHingedOnLeftSL = False
			End If
			bCondition = Not winProps.CF_IsHingedOnLeftSL
		End If
		' When the swing answer was "Inswing", A11I519Csl is already cached. The flag still guards
		' the case where it is first computed in this block.
		If Not bCondition Then
			bCondition = (AssemblyID = 15 AndAlso winProps.QV4_UnitType_SwingOrientationAnswer = "Outswing")
			If bCondition Then
				If winProps.CFNotSet_A11I519Csl Then
					winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_A11I519Csl = False
				End If
				bCondition = winProps.CF_A11I519Csl
			End If
			If bCondition Then
				If winProps.CFNotSet_IsHingedOnRightSL Then
					winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_IsHingedOnRightSL = False
				End If
				bCondition = Not winProps.CF_IsHingedOnRightSL
			End If
		End If
		If Not bCondition Then
			' Unlike the assembly 15 branches, this one negates A11I519Csl.
			bCondition = (AssemblyID = 16 AndAlso winProps.iPConf = ProductConfigurations.TBarnDoor AndAlso winProps.QV4_UnitType_SwingOrientationAnswer = "Outswing")
			If bCondition Then
				If winProps.CFNotSet_A11I519Csl Then
					winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_A11I519Csl = False
				End If
				bCondition = Not winProps.CF_A11I519Csl
			End If
			If bCondition Then
				If winProps.CFNotSet_IsHingedOnLeftSL Then
					winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_IsHingedOnLeftSL = False
				End If
				bCondition = Not winProps.CF_IsHingedOnLeftSL
			End If
		End If
		If Not bCondition Then
			bCondition = (AssemblyID = 16 AndAlso winProps.iPConf = ProductConfigurations.TBarnDoor AndAlso winProps.QV4_UnitType_SwingOrientationAnswer = "Inswing")
			If bCondition Then
				If winProps.CFNotSet_A11I519Csl Then
					winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_A11I519Csl = False
				End If
				bCondition = Not winProps.CF_A11I519Csl
			End If
			If bCondition Then
				If winProps.CFNotSet_IsHingedOnRightSL Then
					winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_IsHingedOnRightSL = False
				End If
				bCondition = Not winProps.CF_IsHingedOnRightSL
			End If
		End If
		If Not bCondition Then
			' The PBarnDoor branches exclude on the hinge side alone.
			bCondition = (AssemblyID = 16 AndAlso winProps.iPConf = ProductConfigurations.PBarnDoor AndAlso winProps.QV4_UnitType_SwingOrientationAnswer = "Outswing")
			If bCondition Then
				If winProps.CFNotSet_IsHingedOnLeftSL Then
					winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_IsHingedOnLeftSL = False
				End If
				bCondition = Not winProps.CF_IsHingedOnLeftSL
			End If
		End If
		If Not bCondition Then
			bCondition = (AssemblyID = 16 AndAlso winProps.iPConf = ProductConfigurations.PBarnDoor AndAlso winProps.QV4_UnitType_SwingOrientationAnswer = "Inswing")
			If bCondition Then
				If winProps.CFNotSet_IsHingedOnRightSL Then
					winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_IsHingedOnRightSL = False
				End If
				bCondition = Not winProps.CF_IsHingedOnRightSL
			End If
		End If
		' Rule 56416 is logged independently of rules 44155 and 44164, and it does not depend on
		' their outcome.
		If bCondition Then
			bReturnCode = False
			AddHistoryLogEntryFilterRule(56416, CStr(bReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.WindowFilterRuleExcludedGeneratedBom, BomHistoryTargets.GeneratedBomComponent)
		End If
		' Only these six assembly IDs get the R66013 check. It receives the running result and the
		' same winProps.
		If AssemblyID = 29 OrElse AssemblyID = 48 OrElse AssemblyID = 49 OrElse AssemblyID = 164 OrElse AssemblyID = 165 OrElse AssemblyID = 166 Then
			bReturnCode = CSAssemblyInstructionFiltering_Case537_R66013(SourceWindow, AssemblyID, InstructionID, bReturnCode, winProps)
		End If
		Return bReturnCode
	End Function

	''' <summary>
	''' Excludes under rule 57573 when both AcI532Chngw and AcI532Cwhng are False. Otherwise rc
	''' comes back unchanged, so this helper can turn True into False but never the reverse.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case537_R66013(
		ByVal SourceWindow As WeltaRia.AWindow,
		ByVal AssemblyID As Integer, ByVal InstructionID As Integer,
		ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAIE537) As Boolean
		If winProps.CFNotSet_AcI532Chngw Then
			winProps.CF_AcI532Chngw = CustomCondition("AcI532Chngw", New CustomWindowBOMExclusionConditionParam(SourceWindow))
			winProps.CFNotSet_AcI532Chngw = False
		End If
		' If AcI532Chngw is True, bCondition is already False and AcI532Cwhng is never requested
		' from CustomCondition.
		Dim bCondition As Boolean = Not winProps.CF_AcI532Chngw
		If bCondition Then
			If winProps.CFNotSet_AcI532Cwhng Then
				winProps.CF_AcI532Cwhng = CustomCondition("AcI532Cwhng", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				winProps.CFNotSet_AcI532Cwhng = False
			End If
			bCondition = Not winProps.CF_AcI532Cwhng
		End If
		If bCondition Then
			rc = False
			AddHistoryLogEntryFilterRule(57573, CStr(rc), AssemblyID, InstructionID, -1, -1, BomHistoryActions.WindowFilterRuleExcludedGeneratedBom, BomHistoryTargets.GeneratedBomComponent)
		End If
		Return rc
	End Function

#End Region

#Region "Instruction WNAIE1002 - Case 1002"

	''' <summary>
	''' Keeps the component only for series 20, 13 or 14 combined with one of three commodity
	''' answers.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case1002(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		Dim bReturnCode As Boolean = True
		Dim winProps As New WindowInfo_WNAIE1002(SourceWindow)
		' AndAlso binds tighter than OrElse. The test therefore reads as (series not 20, 13 or 14)
		' OrElse (answer is none of the three values). Series 13 with "Economy" is kept. Series 13
		' with any other answer, or series 7 with "Economy", is excluded under rule 76236.
		If winProps.iSeriesID <> 20 AndAlso winProps.iSeriesID <> 13 AndAlso winProps.iSeriesID <> 14 OrElse
				winProps.QV2_UnitType_CommodityDoorAnswer <> "Commodity Stock Program ON" AndAlso
				winProps.QV2_UnitType_CommodityDoorAnswer <> "Commodity Stock Program QC" AndAlso
				winProps.QV2_UnitType_CommodityDoorAnswer <> "Economy" Then
			bReturnCode = False
			AddHistoryLogEntryFilterRule(76236, CStr(bReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.WindowFilterRuleExcludedGeneratedBom, BomHistoryTargets.GeneratedBomComponent)
		End If
		Return bReturnCode
	End Function

#End Region

#Region "Instruction WNAIE648 - Case 648"

	''' <summary>
	''' Repeats the two condition chains of Case 537 without the Level 40 check, reads the swing
	''' answer from the QV2 property instead of QV4, and logs rules 55256 and 56415. Two more
	''' independent checks follow the R66014 helper.
	''' </summary>
	Private Function CSAssemblyInstructionFiltering_Case648(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		Dim bReturnCode As Boolean = True
		Dim winProps As New WindowInfo_WNAIE648(SourceWindow)

		' This five-way alternative matches the rule 44164 chain in Case 537 and is logged here as
		' rule 55256.
		Dim bCondition As Boolean = (AssemblyID = 15)
		If bCondition Then
			If winProps.CFNotSet_A11I519Clt Then
				winProps.CF_A11I519Clt = CustomCondition("A11I519Clt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				winProps.CFNotSet_A11I519Clt = False
			End If
			bCondition = Not winProps.CF_A11I519Clt
		End If
		If Not bCondition Then
			bCondition = (AssemblyID = 16)
			If bCondition Then
				If winProps.CFNotSet_A11I517C1 Then
					winProps.CF_A11I517C1 = CustomCondition("A11I517C1", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_A11I517C1 = False
				End If
				bCondition = winProps.CF_A11I517C1
			End If
			If bCondition Then
				If winProps.CFNotSet_A11I519Crt Then
					winProps.CF_A11I519Crt = CustomCondition("A11I519Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_A11I519Crt = False
				End If
				bCondition = Not winProps.CF_A11I519Crt
			End If
		End If
		If Not bCondition Then
			bCondition = (AssemblyID = 16)
			If bCondition Then
				If winProps.CFNotSet_A11I517C2 Then
					winProps.CF_A11I517C2 = CustomCondition("A11I517C2", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_A11I517C2 = False
				End If
				bCondition = winProps.CF_A11I517C2
			End If
			If bCondition Then
				If winProps.CFNotSet_A11I520Crt Then
					winProps.CF_A11I520Crt = CustomCondition("A11I520Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_A11I520Crt = False
				End If
				bCondition = Not winProps.CF_A11I520Crt
			End If
		End If
		If Not bCondition Then
			bCondition = (AssemblyID = 16)
			If bCondition Then
				If winProps.CFNotSet_A11I517C3 Then
					winProps.CF_A11I517C3 = CustomCondition("A11I517C3", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_A11I517C3 = False
				End If
				bCondition = winProps.CF_A11I517C3
			End If
			If bCondition Then
				If winProps.CFNotSet_A11I521Crt Then
					winProps.CF_A11I521Crt = CustomCondition("A11I521Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_A11I521Crt = False
				End If
				bCondition = Not winProps.CF_A11I521Crt
			End If
		End If
		If Not bCondition Then
			bCondition = (AssemblyID = 16)
			If bCondition Then
				If winProps.CFNotSet_A11I517C4 Then
					winProps.CF_A11I517C4 = CustomCondition("A11I517C4", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_A11I517C4 = False
				End If
				bCondition = winProps.CF_A11I517C4
			End If
			If bCondition Then
				If winProps.CFNotSet_A11I522Crt Then
					winProps.CF_A11I522Crt = CustomCondition("A11I522Crt", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_A11I522Crt = False
				End If
				bCondition = Not winProps.CF_A11I522Crt
			End If
		End If
		If bCondition Then
			bReturnCode = False
			AddHistoryLogEntryFilterRule(55256, CStr(bReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.WindowFilterRuleExcludedGeneratedBom, BomHistoryTargets.GeneratedBomComponent)
		End If

		' Same six alternatives as rule 56416 in Case 537, with the same hinge-side pairing per
		' assembly and the same no-match result for other swing answers.
		bCondition = (AssemblyID = 15 AndAlso winProps.QV2_UnitType_SwingOrientationAnswer = "Inswing")
		If bCondition Then
			If winProps.CFNotSet_A11I519Csl Then
				winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				winProps.CFNotSet_A11I519Csl = False
			End If
			bCondition = winProps.CF_A11I519Csl
		End If
		If bCondition Then
			If winProps.CFNotSet_IsHingedOnLeftSL Then
				winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomWindowBOMExclusionConditionParam(SourceWindow))
				winProps.CFNotSet_IsHingedOnLeftSL = False
			End If
			bCondition = Not winProps.CF_IsHingedOnLeftSL
		End If
		If Not bCondition Then
			bCondition = (AssemblyID = 15 AndAlso winProps.QV2_UnitType_SwingOrientationAnswer = "Outswing")
			If bCondition Then
				If winProps.CFNotSet_A11I519Csl Then
					winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_A11I519Csl = False
				End If
				bCondition = winProps.CF_A11I519Csl
			End If
			If bCondition Then
				If winProps.CFNotSet_IsHingedOnRightSL Then
					winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_IsHingedOnRightSL = False
				End If
				bCondition = Not winProps.CF_IsHingedOnRightSL
			End If
		End If
		If Not bCondition Then
			bCondition = (AssemblyID = 16 AndAlso winProps.iPConf = ProductConfigurations.TBarnDoor AndAlso winProps.QV2_UnitType_SwingOrientationAnswer = "Outswing")
			If bCondition Then
				If winProps.CFNotSet_A11I519Csl Then
					winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_A11I519Csl = False
				End If
				bCondition = Not winProps.CF_A11I519Csl
			End If
			If bCondition Then
				If winProps.CFNotSet_IsHingedOnLeftSL Then
					winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_IsHingedOnLeftSL = False
				End If
				bCondition = Not winProps.CF_IsHingedOnLeftSL
			End If
		End If
		If Not bCondition Then
			bCondition = (AssemblyID = 16 AndAlso winProps.iPConf = ProductConfigurations.TBarnDoor AndAlso winProps.QV2_UnitType_SwingOrientationAnswer = "Inswing")
			If bCondition Then
				If winProps.CFNotSet_A11I519Csl Then
					winProps.CF_A11I519Csl = CustomCondition("A11I519Csl", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_A11I519Csl = False
				End If
				bCondition = Not winProps.CF_A11I519Csl
			End If
			If bCondition Then
				If winProps.CFNotSet_IsHingedOnRightSL Then
					winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_IsHingedOnRightSL = False
				End If
				bCondition = Not winProps.CF_IsHingedOnRightSL
			End If
		End If
		If Not bCondition Then
			bCondition = (AssemblyID = 16 AndAlso winProps.iPConf = ProductConfigurations.PBarnDoor AndAlso winProps.QV2_UnitType_SwingOrientationAnswer = "Outswing")
			If bCondition Then
				If winProps.CFNotSet_IsHingedOnLeftSL Then
					winProps.CF_IsHingedOnLeftSL = CustomCondition("IsHingedOnLeftSL", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_IsHingedOnLeftSL = False
				End If
				bCondition = Not winProps.CF_IsHingedOnLeftSL
			End If
		End If
		If Not bCondition Then
			bCondition = (AssemblyID = 16 AndAlso winProps.iPConf = ProductConfigurations.PBarnDoor AndAlso winProps.QV2_UnitType_SwingOrientationAnswer = "Inswing")
			If bCondition Then
				If winProps.CFNotSet_IsHingedOnRightSL Then
					winProps.CF_IsHingedOnRightSL = CustomCondition("IsHingedOnRightSL", New CustomWindowBOMExclusionConditionParam(SourceWindow))
					winProps.CFNotSet_IsHingedOnRightSL = False
				End If
				bCondition = Not winProps.CF_IsHingedOnRightSL
			End If
		End If
		If bCondition Then
			bReturnCode = False
			AddHistoryLogEntryFilterRule(56415, CStr(bReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.WindowFilterRuleExcludedGeneratedBom, BomHistoryTargets.GeneratedBomComponent)
		End If
		' R66014 receives the running result and the shared winProps, and its return value
		' replaces bReturnCode.
		If AssemblyID = 29 OrElse AssemblyID = 48 OrElse AssemblyID = 49 OrElse AssemblyID = 164 OrElse AssemblyID = 165 OrElse AssemblyID = 166 Then
			bReturnCode = CSAssemblyInstructionFiltering_Case648_R66014(SourceWindow, AssemblyID, InstructionID, bReturnCode, winProps)
		End If
		' This runs after the helper. Assembly 52 with a "Full Lite" direct-set sidelite answer is
		' excluded under rule 57603 whatever the helper returned.
		If AssemblyID = 52 AndAlso winProps.QV3_UnitType_DirectSetSideliteOptionsAnswer = "Full Lite" Then
			bReturnCode = False
			AddHistoryLogEntryFilterRule(57603, CStr(bReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.WindowFilterRuleExcludedGeneratedBom, BomHistoryTargets.GeneratedBomComponent)
		End If
		' Applies to every AssemblyID. Product type HGTGuillm without the exact "Hinges on
		' Sidelite" answer is excluded under rule 57804, and other product types are not affected
		' by this check.
		If winProps.iPType = ProductTypes.HGTGuillm AndAlso
				winProps.QV5_Hardware_HingesonSideliteAnswer <> "Hinges on Sidelite" Then
			bReturnCode = False
			AddHistoryLogEntryFilterRule(57804, CStr(bReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.WindowFilterRuleExcludedGeneratedBom, BomHistoryTargets.GeneratedBomComponent)
		End If
		' False if the helper returned False or either later check fired. Otherwise the helper's
		' value is returned, or the earlier result when the helper was skipped.
		Return bReturnCode
	End Function

#End Region

End Class
