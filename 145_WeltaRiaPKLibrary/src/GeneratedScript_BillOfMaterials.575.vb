' Evaluates a chain of bill-of-materials rules that produce a string value for one window part
' instruction. Each rule function takes the current result rc and returns it unchanged, replaced
' or extended. Conditional rules first give oRule their rule number through SetMainProperties,
' then test question answers via CSRuleVariableValue, series or part IDs, or custom conditions,
' and only on a match hand rc to the next rule function. Two chains start here: R86851 can set the
' value to "No" for certain painted grille colours, and R68206 assembles exterior and interior
' colour text from other instruction values of the current assembly. Custom condition results are
' stored on winProps, and CustomCondition is only called while the matching CFNotSet flag is still
' True.
Imports System
Imports WeltaRia.PKLibrary.NonCS_BillOfMaterials
Imports WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryActions
Imports WeltaRia.PKLibrary.NonCS_BillOfMaterials.BomHistoryTargets
Imports PKControls

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

	''' <summary>
	''' Root of the grille-paint chain: rc goes on to R86852 only when the paint grilles answer is
	''' exactly "Yes". Any other answer returns rc as received, so the caller's value is kept.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R86851( _
	 ByVal AssemblyID As Integer, ByVal PartID As Integer, _
	 ByVal InstructionID As Integer, ByVal rc As String, _
	 ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, _
	 ByVal winProps As WindowInfo_WNPIV267, _
	 ByVal oAttributes As BOMLookupRoutineAttributes) As String

	  ' SetMainProperties() includes resetting of the OtherRuleID (main) property.
	  oRule.SetMainProperties(86852, Nothing, Nothing, _
	    Nothing, Nothing, Nothing)
	  ' If ( QV32_ga_PaintGrillesAnswer = "Yes" ) Then
	  If CSRuleVariableValue(oRule, New RuleVariable( _
	    "QV32_ga_PaintGrillesAnswer", _
	          RuleVariableTypes.QuestionVariable, gaProps.QV32_ga_PaintGrillesAnswer, , , _
	          "Paint Grilles")) = "Yes" Then
	   rc = GetWindowPartInstructionValue_Case267_R86852( _
	    AssemblyID, PartID, InstructionID, rc, oRule, _
	    gaProps, winProps, oAttributes)
	  End If


	 Return rc
	End Function


	''' <summary>
	''' Second grille step: continues to R86853 only for the exterior-only or interior-only
	''' configuration. The same RuleVariable is built twice; with OrElse the second evaluation runs
	''' only when the answer is not the exterior-only text. Any other answer returns rc untouched.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R86852( _
	 ByVal AssemblyID As Integer, ByVal PartID As Integer, _
	 ByVal InstructionID As Integer, ByVal rc As String, _
	 ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, _
	 ByVal winProps As WindowInfo_WNPIV267, _
	 ByVal oAttributes As BOMLookupRoutineAttributes) As String

	  ' SetMainProperties() includes resetting of the OtherRuleID (main) property.
	  oRule.SetMainProperties(86853, Nothing, Nothing, _
	    Nothing, Nothing, Nothing)
	  ' If ( (QV33_ga_PaintedgrillconfigurationAnswer = "Painted Exterior Side Only") Or (QV33_ga_PaintedgrillconfigurationAnswer = "Painted Interior Side Only") ) Then
	  If CSRuleVariableValue(oRule, New RuleVariable( _
	    "QV33_ga_PaintedgrillconfigurationAnswer", _
	          RuleVariableTypes.QuestionVariable, gaProps.QV33_ga_PaintedgrillconfigurationAnswer, , , _
	          "Painted grill configuration")) = "Painted Exterior Side Only" OrElse CSRuleVariableValue(oRule, New RuleVariable( _
	    "QV33_ga_PaintedgrillconfigurationAnswer", _
	          RuleVariableTypes.QuestionVariable, gaProps.QV33_ga_PaintedgrillconfigurationAnswer, , , _
	          "Painted grill configuration")) = "Painted Interior Side Only" Then
	   rc = GetWindowPartInstructionValue_Case267_R86853( _
	    AssemblyID, PartID, InstructionID, rc, oRule, _
	    gaProps, winProps, oAttributes)
	  End If


	 Return rc
	End Function


	''' <summary>
	''' Final grille step: for any of the three listed paint colours it replaces rc with the literal
	''' "No". The rule number 86849 given to SetMainProperties is the same one used in the history
	''' entry, so both refer to one rule. Other colours return rc unchanged.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R86853( _
	 ByVal AssemblyID As Integer, ByVal PartID As Integer, _
	 ByVal InstructionID As Integer, ByVal rc As String, _
	 ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, _
	 ByVal winProps As WindowInfo_WNPIV267, _
	 ByVal oAttributes As BOMLookupRoutineAttributes) As String
	 Dim rtv As String = String.Empty
	  ' SetMainProperties() includes resetting of the OtherRuleID (main) property.
	  oRule.SetMainProperties(86849, Nothing, Nothing, _
	    138, 267, Nothing)
	  ' If ( (QV34_ga_PaintedColorAnswer = "A-23 gentek black") Or (QV34_ga_PaintedColorAnswer = "S-17 Standard Matt Black") Or (QV34_ga_PaintedColorAnswer = "A-19 gentek commercial brown") ) Then
	  If CSRuleVariableValue(oRule, New RuleVariable( _
	    "QV34_ga_PaintedColorAnswer", _
	          RuleVariableTypes.QuestionVariable, gaProps.QV34_ga_PaintedColorAnswer, , , _
	          "Painted Color")) = "A-23 gentek black" OrElse CSRuleVariableValue(oRule, New RuleVariable( _
	    "QV34_ga_PaintedColorAnswer", _
	          RuleVariableTypes.QuestionVariable, gaProps.QV34_ga_PaintedColorAnswer, , , _
	          "Painted Color")) = "S-17 Standard Matt Black" OrElse CSRuleVariableValue(oRule, New RuleVariable( _
	    "QV34_ga_PaintedColorAnswer", _
	          RuleVariableTypes.QuestionVariable, gaProps.QV34_ga_PaintedColorAnswer, , , _
	          "Painted Color")) = "A-19 gentek commercial brown" Then
	   rtv = "No"
	   rc = rtv
	   ' Logged after rc is assigned, so the entry records the final "No"; StandardValueRule marks
	   ' a replacement, as opposed to the ConcatenationRule used for appends elsewhere in this
	   ' class.
	   AddHistoryLogEntryStandardValueRule(86849, rc, _
	     AssemblyID, InstructionID, PartID, -1, _
	     BomHistoryActions.StandardValueRule, _
	     BomHistoryTargets.StringTarget, "No")
	  End If


	 Return rc
	End Function


	''' <summary>
	''' Root of the colour-text chain. Continues to R70915 when the paint answer is anything but
	''' "No", or when the series is 2, 19, 23 or 24 and the Bellevue mobile sash exterior answer is
	''' neither "Unanswered" nor "No". Example: series 19, paint "No", Bellevue "Yes" passes through
	''' the series-19 group; series 5 with the same answers matches nothing and rc comes back
	''' unchanged.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R68206( _
	 ByVal AssemblyID As Integer, ByVal PartID As Integer, _
	 ByVal InstructionID As Integer, ByVal rc As String, _
	 ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, _
	 ByVal winProps As WindowInfo_WNPIV267, _
	 ByVal oAttributes As BOMLookupRoutineAttributes) As String

	  ' SetMainProperties() includes resetting of the OtherRuleID (main) property.
	  oRule.SetMainProperties(70915, Nothing, Nothing, _
	    Nothing, Nothing, Nothing)
	  ' Evaluation stops at the first group that holds: when the paint answer is not "No" the
	  ' series groups are never tested, and the Bellevue answer is only read for the four listed
	  ' series.
	  If CSRuleVariableValue(oRule, New RuleVariable( _
	    "QV14_ColorFinish_PaintAnswer", _
	          RuleVariableTypes.QuestionVariable, winProps.QV14_ColorFinish_PaintAnswer, , "Color / Finish", _
	          "Paint")) <> "No" OrElse (winProps.iSeriesID = 2 AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
	    "QV40_ColorFinish_PaintBellevueMobileSashExteriorAnswer", _
	          RuleVariableTypes.QuestionVariable, winProps.QV40_ColorFinish_PaintBellevueMobileSashExteriorAnswer, , "Color / Finish", _
	          "Paint Bellevue Mobile Sash Exterior")) <> "Unanswered" AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
	    "QV40_ColorFinish_PaintBellevueMobileSashExteriorAnswer", _
	          RuleVariableTypes.QuestionVariable, winProps.QV40_ColorFinish_PaintBellevueMobileSashExteriorAnswer, , "Color / Finish", _
	          "Paint Bellevue Mobile Sash Exterior")) <> "No") OrElse (winProps.iSeriesID = 19 AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
	    "QV40_ColorFinish_PaintBellevueMobileSashExteriorAnswer", _
	          RuleVariableTypes.QuestionVariable, winProps.QV40_ColorFinish_PaintBellevueMobileSashExteriorAnswer, , "Color / Finish", _
	          "Paint Bellevue Mobile Sash Exterior")) <> "Unanswered" AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
	    "QV40_ColorFinish_PaintBellevueMobileSashExteriorAnswer", _
	          RuleVariableTypes.QuestionVariable, winProps.QV40_ColorFinish_PaintBellevueMobileSashExteriorAnswer, , "Color / Finish", _
	          "Paint Bellevue Mobile Sash Exterior")) <> "No") OrElse (winProps.iSeriesID = 23 AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
	    "QV40_ColorFinish_PaintBellevueMobileSashExteriorAnswer", _
	          RuleVariableTypes.QuestionVariable, winProps.QV40_ColorFinish_PaintBellevueMobileSashExteriorAnswer, , "Color / Finish", _
	          "Paint Bellevue Mobile Sash Exterior")) <> "Unanswered" AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
	    "QV40_ColorFinish_PaintBellevueMobileSashExteriorAnswer", _
	          RuleVariableTypes.QuestionVariable, winProps.QV40_ColorFinish_PaintBellevueMobileSashExteriorAnswer, , "Color / Finish", _
	          "Paint Bellevue Mobile Sash Exterior")) <> "No") OrElse (winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
	    "QV40_ColorFinish_PaintBellevueMobileSashExteriorAnswer", _
	          RuleVariableTypes.QuestionVariable, winProps.QV40_ColorFinish_PaintBellevueMobileSashExteriorAnswer, , "Color / Finish", _
	          "Paint Bellevue Mobile Sash Exterior")) <> "Unanswered" AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
	    "QV40_ColorFinish_PaintBellevueMobileSashExteriorAnswer", _
	          RuleVariableTypes.QuestionVariable, winProps.QV40_ColorFinish_PaintBellevueMobileSashExteriorAnswer, , "Color / Finish", _
	          "Paint Bellevue Mobile Sash Exterior")) <> "No") Then
	   rc = GetWindowPartInstructionValue_Case267_R70915( _
	    AssemblyID, PartID, InstructionID, rc, oRule, _
	    gaProps, winProps, oAttributes)
	  End If


	 Return rc
	End Function


	''' <summary>
	''' Dispatches by series. Series 1 and 18 take the exterior or interior sash colour rule
	''' according to the custom conditions, while every other series goes to R70918. The three tests
	''' run in sequence on the same rc, so when both the exterior-row and interior-row conditions
	''' hold, R70917 runs second and its interior colour replaces the exterior one. For series 1 or
	''' 18 with neither condition true, rc returns unchanged.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R70915( _
	 ByVal AssemblyID As Integer, ByVal PartID As Integer, _
	 ByVal InstructionID As Integer, ByVal rc As String, _
	 ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, _
	 ByVal winProps As WindowInfo_WNPIV267, _
	 ByVal oAttributes As BOMLookupRoutineAttributes) As String
	 ' bMatch is built one OR-group at a time; each group is only tried when the previous one
	 ' failed.
	 Dim bMatch As Boolean

	  ' If ( (iSeriesID = 1 And DoesAssemblyNameContainExteriorRow()) Or (iSeriesID = 18 And DoesAssemblyNameContainExteriorRow()) ) Then
	  bMatch = winProps.iSeriesID = 1
	  If bMatch Then
	   ' The result is computed only on first use, stored on winProps and the flag cleared, so
	   ' later checks of this condition read the stored value instead of calling CustomCondition
	   ' again.
	   If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
	    winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", _
	              New CustomBOMValueConditionParam(oAttributes))
	    winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
	   End If
	   ' bMatch takes the condition's value, so series 1 alone is not enough to select the
	   ' exterior rule.
	   bMatch = winProps.CF_DoesAssemblyNameContainExteriorRow
	  End If
	  If Not bMatch Then
	   bMatch = winProps.iSeriesID = 18
	   If bMatch Then
	    If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
	     winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", _
	               New CustomBOMValueConditionParam(oAttributes))
	     winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
	    End If
	    bMatch = winProps.CF_DoesAssemblyNameContainExteriorRow
	   End If
	  End If
	  If bMatch Then
	   rc = GetWindowPartInstructionValue_Case267_R70916( _
	    AssemblyID, PartID, InstructionID, rc, oRule, _
	    gaProps, winProps, oAttributes)
	  End If

	  ' If ( (iSeriesID = 1 And DoesAssemblyNameContainInteriorRow()) Or (iSeriesID = 18 And DoesAssemblyNameContainInteriorRow()) ) Then
	  bMatch = winProps.iSeriesID = 1
	  ' Same pattern with the interior-row condition and its own cache flag; it is tested
	  ' independently of the exterior-row result, so both rules can run for one window.
	  If bMatch Then
	   If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
	    winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", _
	              New CustomBOMValueConditionParam(oAttributes))
	    winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
	   End If
	   bMatch = winProps.CF_DoesAssemblyNameContainInteriorRow
	  End If
	  If Not bMatch Then
	   bMatch = winProps.iSeriesID = 18
	   If bMatch Then
	    If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
	     winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", _
	               New CustomBOMValueConditionParam(oAttributes))
	     winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
	    End If
	    bMatch = winProps.CF_DoesAssemblyNameContainInteriorRow
	   End If
	  End If
	  If bMatch Then
	   rc = GetWindowPartInstructionValue_Case267_R70917( _
	    AssemblyID, PartID, InstructionID, rc, oRule, _
	    gaProps, winProps, oAttributes)
	  End If

	  ' If ( (iSeriesID <> 1) And (iSeriesID <> 18) ) Then
	  If winProps.iSeriesID <> 1 AndAlso winProps.iSeriesID <> 18 Then
	   ' Series other than 1 and 18 never touch the custom conditions above and continue here
	   ' instead.
	   rc = GetWindowPartInstructionValue_Case267_R70918( _
	    AssemblyID, PartID, InstructionID, rc, oRule, _
	    gaProps, winProps, oAttributes)
	  End If


	 ' rc is what the last matching branch produced, or the incoming value when none matched.
	 Return rc
	End Function


	''' <summary>
	''' Rule without a condition: replaces rc with the current assembly's Slider Sash Exterior Color
	''' instruction value. The log entry passes the function name and both lookup arguments, so the
	''' history shows where the value came from.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R70916( _
	 ByVal AssemblyID As Integer, ByVal PartID As Integer, _
	 ByVal InstructionID As Integer, ByVal rc As String, _
	 ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, _
	 ByVal winProps As WindowInfo_WNPIV267, _
	 ByVal oAttributes As BOMLookupRoutineAttributes) As String
	 Dim rtv As String = String.Empty
	  If ( True) Then
	   rtv = GetOtherAssemblyInstructionValue( _
	     oAttributes, "Current Assembly", _
	     "Slider Sash Exterior Color")
	   rc = rtv
	   AddHistoryLogEntryVirtualFunctionRule(68211, rc, _
	     AssemblyID, InstructionID, PartID, -1, _
	     BomHistoryActions.StandardValueRule, _
	     BomHistoryTargets.StringTarget, _
	     "Get Other Assembly Instruction Value", _
	     New String() {"Current Assembly", _
	     "Slider Sash Exterior Color"})
	  End If


	 Return rc
	End Function


	''' <summary>
	''' Counterpart of R70916 for the Slider Sash Interior Color instruction; being a replacement,
	''' it discards whatever rc held, including a value just set by R70916.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R70917( _
	 ByVal AssemblyID As Integer, ByVal PartID As Integer, _
	 ByVal InstructionID As Integer, ByVal rc As String, _
	 ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, _
	 ByVal winProps As WindowInfo_WNPIV267, _
	 ByVal oAttributes As BOMLookupRoutineAttributes) As String
	 Dim rtv As String = String.Empty
	  If ( True) Then
	   rtv = GetOtherAssemblyInstructionValue( _
	     oAttributes, "Current Assembly", _
	     "Slider Sash Interior Color")
	   rc = rtv
	   AddHistoryLogEntryVirtualFunctionRule(68213, rc, _
	     AssemblyID, InstructionID, PartID, -1, _
	     BomHistoryActions.StandardValueRule, _
	     BomHistoryTargets.StringTarget, _
	     "Get Other Assembly Instruction Value", _
	     New String() {"Current Assembly", _
	     "Slider Sash Interior Color"})
	  End If


	 Return rc
	End Function


	''' <summary>
	''' Runs two independent tests in order on the same rc. If the paint answer is not "No", R70919
	''' builds the EXT/INT text; then, if the Bellevue exterior answer is "Yes", R70920 may run.
	''' Because R70920's chain ends in R72559, which starts a fresh "EXT:" string, a match there
	''' replaces R70919's text rather than adding to it. Each test first gives oRule its own rule
	''' number before oRule is passed to CSRuleVariableValue.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R70918( _
	 ByVal AssemblyID As Integer, ByVal PartID As Integer, _
	 ByVal InstructionID As Integer, ByVal rc As String, _
	 ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, _
	 ByVal winProps As WindowInfo_WNPIV267, _
	 ByVal oAttributes As BOMLookupRoutineAttributes) As String

	  ' SetMainProperties() includes resetting of the OtherRuleID (main) property.
	  oRule.SetMainProperties(70919, Nothing, Nothing, _
	    Nothing, Nothing, Nothing)
	  ' If ( (QV14_ColorFinish_PaintAnswer <> "No") ) Then
	  If CSRuleVariableValue(oRule, New RuleVariable( _
	    "QV14_ColorFinish_PaintAnswer", _
	          RuleVariableTypes.QuestionVariable, winProps.QV14_ColorFinish_PaintAnswer, , "Color / Finish", _
	          "Paint")) <> "No" Then
	   rc = GetWindowPartInstructionValue_Case267_R70919( _
	    AssemblyID, PartID, InstructionID, rc, oRule, _
	    gaProps, winProps, oAttributes)
	  End If

	  ' SetMainProperties() includes resetting of the OtherRuleID (main) property.
	  oRule.SetMainProperties(70920, Nothing, Nothing, _
	    Nothing, Nothing, Nothing)
	  ' If ( (QV40_ColorFinish_PaintBellevueMobileSashExteriorAnswer = "Yes") ) Then
	  If CSRuleVariableValue(oRule, New RuleVariable( _
	    "QV40_ColorFinish_PaintBellevueMobileSashExteriorAnswer", _
	          RuleVariableTypes.QuestionVariable, winProps.QV40_ColorFinish_PaintBellevueMobileSashExteriorAnswer, , "Color / Finish", _
	          "Paint Bellevue Mobile Sash Exterior")) = "Yes" Then
	   rc = GetWindowPartInstructionValue_Case267_R70920( _
	    AssemblyID, PartID, InstructionID, rc, oRule, _
	    gaProps, winProps, oAttributes)
	  End If


	 Return rc
	End Function


	''' <summary>
	''' Builds text of the form "EXT:&lt;exterior sash colour&gt; / INT:&lt;interior sash
	''' colour&gt;" in four steps, logging after each one so the history shows the string growing.
	''' Example: an exterior value X and interior value Y give "EXT:X / INT:Y". The first step
	''' assigns rather than appends, so the incoming rc is discarded.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R70919( _
	 ByVal AssemblyID As Integer, ByVal PartID As Integer, _
	 ByVal InstructionID As Integer, ByVal rc As String, _
	 ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, _
	 ByVal winProps As WindowInfo_WNPIV267, _
	 ByVal oAttributes As BOMLookupRoutineAttributes) As String
	 Dim rtv As String = String.Empty
	  If ( True) Then
	   ' Assignment starts a new string; its log uses StandardValueRule, and the three appends
	   ' below use ConcatenationRule.
	   rtv = "EXT:"
	   rc = rtv
	   AddHistoryLogEntryStandardValueRule(68209, rc, _
	     AssemblyID, InstructionID, PartID, -1, _
	     BomHistoryActions.StandardValueRule, _
	     BomHistoryTargets.StringTarget, "EXT:")
	   rtv = GetOtherAssemblyInstructionValue( _
	     oAttributes, "Current Assembly", _
	     "Slider Sash Exterior Color")
	   ' &= appends the fetched value directly after the label; if the lookup returns an empty
	   ' string, the text stays at just "EXT:".
	   rc &= rtv
	   AddHistoryLogEntryVirtualFunctionRule(68205, rc, _
	     AssemblyID, InstructionID, PartID, -1, _
	     BomHistoryActions.ConcatenationRule, _
	     BomHistoryTargets.StringTarget, _
	     "Get Other Assembly Instruction Value", _
	     New String() {"Current Assembly", _
	     "Slider Sash Exterior Color"})
	   ' The " / INT:" label is appended before the part test below, so it remains in rc even when
	   ' that test fails.
	   rtv = " / INT:"
	   rc &= rtv
	   AddHistoryLogEntryStandardValueRule(68210, rc, _
	     AssemblyID, InstructionID, PartID, -1, _
	     BomHistoryActions.ConcatenationRule, _
	     BomHistoryTargets.StringTarget, " / INT:")
	  End If

	  ' SetMainProperties() includes resetting of the OtherRuleID (main) property.
	  oRule.SetMainProperties(87359, Nothing, Nothing, _
	    Nothing, 267, Nothing)
	  ' If ( (PartID <> 451) Or (PartID = 451 And QV40_ColorFinish_PaintBellevueMobileSashExteriorAnswer = "No") ) Then
	  If PartID <> 451 OrElse PartID = 451 AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
	    "QV40_ColorFinish_PaintBellevueMobileSashExteriorAnswer", _
	          RuleVariableTypes.QuestionVariable, winProps.QV40_ColorFinish_PaintBellevueMobileSashExteriorAnswer, , "Color / Finish", _
	          "Paint Bellevue Mobile Sash Exterior")) = "No" Then
	   ' Reached for any part other than 451, or for part 451 only when the Bellevue exterior
	   ' answer is "No". Part 451 with any other answer skips this append, leaving rc ending in "
	   ' / INT:" with no interior value. This block is set to rule 87359 and logs under the same
	   ' number.
	   rtv = GetOtherAssemblyInstructionValue( _
	     oAttributes, "Current Assembly", _
	     "Slider Sash Interior Color")
	   rc &= rtv
	   AddHistoryLogEntryVirtualFunctionRule(87359, rc, _
	     AssemblyID, InstructionID, PartID, -1, _
	     BomHistoryActions.ConcatenationRule, _
	     BomHistoryTargets.StringTarget, _
	     "Get Other Assembly Instruction Value", _
	     New String() {"Current Assembly", _
	     "Slider Sash Interior Color"})
	  End If


	 Return rc
	End Function


	''' <summary>
	''' Decides whether the painted Bellevue sash colour rule applies. bMatch is an OR of six
	''' groups, each tried only while the earlier ones failed. Parts 286 and 466 need AcI631Cmo
	''' False and AcI819Cms True; parts 285 and 467 need AcI631Cmo False and AcI820Cms True.
	''' Assembly 130 with part 285 or 467, iPType 25 and operating panel "Center Panel Operating
	''' Left" also matches. Example: part 466, AcI631Cmo False, AcI819Cms True fails the 286 group,
	''' matches the second and reaches R70925.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R70920( _
	 ByVal AssemblyID As Integer, ByVal PartID As Integer, _
	 ByVal InstructionID As Integer, ByVal rc As String, _
	 ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, _
	 ByVal winProps As WindowInfo_WNPIV267, _
	 ByVal oAttributes As BOMLookupRoutineAttributes) As String
	 Dim bMatch As Boolean

	  ' SetMainProperties() includes resetting of the OtherRuleID (main) property.
	  oRule.SetMainProperties(70925, Nothing, Nothing, _
	    Nothing, Nothing, Nothing)
	  bMatch = PartID = 286
	  If bMatch Then
	   If winProps.CFNotSet_AcI631Cmo Then
	    winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", _
	              New CustomBOMValueConditionParam(oAttributes))
	    winProps.CFNotSet_AcI631Cmo = False
	   End If
	   ' The condition is negated: a True AcI631Cmo result rules the part out.
	   bMatch = Not winProps.CF_AcI631Cmo
	  End If
	  ' Only evaluated when the part and AcI631Cmo tests passed, so AcI819Cms is computed and
	  ' cached only for those windows.
	  If bMatch Then
	   If winProps.CFNotSet_AcI819Cms Then
	    winProps.CF_AcI819Cms = CustomCondition("AcI819Cms", _
	              New CustomBOMValueConditionParam(oAttributes))
	    winProps.CFNotSet_AcI819Cms = False
	   End If
	   bMatch = winProps.CF_AcI819Cms
	  End If
	  If Not bMatch Then
	   bMatch = PartID = 466
	   If bMatch Then
	    If winProps.CFNotSet_AcI631Cmo Then
	     winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", _
	               New CustomBOMValueConditionParam(oAttributes))
	     winProps.CFNotSet_AcI631Cmo = False
	    End If
	    bMatch = Not winProps.CF_AcI631Cmo
	   End If
	   If bMatch Then
	    If winProps.CFNotSet_AcI819Cms Then
	     winProps.CF_AcI819Cms = CustomCondition("AcI819Cms", _
	               New CustomBOMValueConditionParam(oAttributes))
	     winProps.CFNotSet_AcI819Cms = False
	    End If
	    bMatch = winProps.CF_AcI819Cms
	   End If
	  End If
	  If Not bMatch Then
	   bMatch = PartID = 285
	   If bMatch Then
	    If winProps.CFNotSet_AcI631Cmo Then
	     winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", _
	               New CustomBOMValueConditionParam(oAttributes))
	     winProps.CFNotSet_AcI631Cmo = False
	    End If
	    bMatch = Not winProps.CF_AcI631Cmo
	   End If
	   If bMatch Then
	    If winProps.CFNotSet_AcI820Cms Then
	     winProps.CF_AcI820Cms = CustomCondition("AcI820Cms", _
	               New CustomBOMValueConditionParam(oAttributes))
	     winProps.CFNotSet_AcI820Cms = False
	    End If
	    bMatch = winProps.CF_AcI820Cms
	   End If
	  End If
	  If Not bMatch Then
	   bMatch = PartID = 467
	   If bMatch Then
	    If winProps.CFNotSet_AcI631Cmo Then
	     winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", _
	               New CustomBOMValueConditionParam(oAttributes))
	     winProps.CFNotSet_AcI631Cmo = False
	    End If
	    bMatch = Not winProps.CF_AcI631Cmo
	   End If
	   If bMatch Then
	    If winProps.CFNotSet_AcI820Cms Then
	     winProps.CF_AcI820Cms = CustomCondition("AcI820Cms", _
	               New CustomBOMValueConditionParam(oAttributes))
	     winProps.CFNotSet_AcI820Cms = False
	    End If
	    bMatch = winProps.CF_AcI820Cms
	   End If
	  End If
	  If Not bMatch Then
	   ' This group uses no custom conditions, so a part 285 that failed above on AcI631Cmo or
	   ' AcI820Cms can still match here.
	   bMatch = AssemblyID = 130 AndAlso PartID = 285 AndAlso winProps.iPType = 25 AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
	    "QV41_UnitType_OperatingPanelExteriorViewAnswer", _
	          RuleVariableTypes.QuestionVariable, winProps.QV41_UnitType_OperatingPanelExteriorViewAnswer, , "Unit Type", _
	          "Operating Panel (Exterior View)")) = "Center Panel Operating Left"
	  End If
	  If Not bMatch Then
	   bMatch = AssemblyID = 130 AndAlso PartID = 467 AndAlso winProps.iPType = 25 AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
	    "QV41_UnitType_OperatingPanelExteriorViewAnswer", _
	          RuleVariableTypes.QuestionVariable, winProps.QV41_UnitType_OperatingPanelExteriorViewAnswer, , "Unit Type", _
	          "Operating Panel (Exterior View)")) = "Center Panel Operating Left"
	  End If
	  If bMatch Then
	   rc = GetWindowPartInstructionValue_Case267_R70925( _
	    AssemblyID, PartID, InstructionID, rc, oRule, _
	    gaProps, winProps, oAttributes)
	  End If


	 Return rc
	End Function


	''' <summary>
	''' Continues to R72559 only for series 19 or 24 whose exterior aluminium base colour is not
	''' "White #141"; other series, or that white base, return rc unchanged.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R70925( _
	 ByVal AssemblyID As Integer, ByVal PartID As Integer, _
	 ByVal InstructionID As Integer, ByVal rc As String, _
	 ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, _
	 ByVal winProps As WindowInfo_WNPIV267, _
	 ByVal oAttributes As BOMLookupRoutineAttributes) As String

	  ' SetMainProperties() includes resetting of the OtherRuleID (main) property.
	  oRule.SetMainProperties(72559, Nothing, Nothing, _
	    Nothing, Nothing, Nothing)
	  ' If ( (iSeriesID = 19 And QV17_BaseColor_ExteriorAluminumBaseColorAnswer <> "White #141") Or (iSeriesID = 24 And QV17_BaseColor_ExteriorAluminumBaseColorAnswer <> "White #141") ) Then
	  If winProps.iSeriesID = 19 AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
	    "QV17_BaseColor_ExteriorAluminumBaseColorAnswer", _
	          RuleVariableTypes.QuestionVariable, winProps.QV17_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", _
	          "Exterior Aluminum Base Color")) <> "White #141" OrElse winProps.iSeriesID = 24 AndAlso CSRuleVariableValue(oRule, New RuleVariable( _
	    "QV17_BaseColor_ExteriorAluminumBaseColorAnswer", _
	          RuleVariableTypes.QuestionVariable, winProps.QV17_BaseColor_ExteriorAluminumBaseColorAnswer, , "Base Color", _
	          "Exterior Aluminum Base Color")) <> "White #141" Then
	   rc = GetWindowPartInstructionValue_Case267_R72559( _
	    AssemblyID, PartID, InstructionID, rc, oRule, _
	    gaProps, winProps, oAttributes)
	  End If


	 Return rc
	End Function


	''' <summary>
	''' Rule without a condition that replaces rc with "EXT:&lt;Exterior Frame Color&gt; /
	''' INT:&lt;Slider Sash Interior Color&gt;", both read from the current assembly. Unlike R70919,
	''' the exterior part comes from the frame colour instruction and the interior part is always
	''' appended.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case267_R72559( _
	 ByVal AssemblyID As Integer, ByVal PartID As Integer, _
	 ByVal InstructionID As Integer, ByVal rc As String, _
	 ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV267, _
	 ByVal winProps As WindowInfo_WNPIV267, _
	 ByVal oAttributes As BOMLookupRoutineAttributes) As String
	 Dim rtv As String = String.Empty
	  If ( True) Then
	   ' The assignment restarts the string, so any text R70919 built earlier in the same pass
	   ' through R70918 is lost.
	   rtv = "EXT:"
	   rc = rtv
	   AddHistoryLogEntryStandardValueRule(70909, rc, _
	     AssemblyID, InstructionID, PartID, -1, _
	     BomHistoryActions.StandardValueRule, _
	     BomHistoryTargets.StringTarget, "EXT:")
	   rtv = GetOtherAssemblyInstructionValue( _
	     oAttributes, "Current Assembly", _
	     "Exterior Frame Color")
	   rc &= rtv
	   AddHistoryLogEntryVirtualFunctionRule(70911, rc, _
	     AssemblyID, InstructionID, PartID, -1, _
	     BomHistoryActions.ConcatenationRule, _
	     BomHistoryTargets.StringTarget, _
	     "Get Other Assembly Instruction Value", _
	     New String() {"Current Assembly", _
	     "Exterior Frame Color"})
	   rtv = " / INT:"
	   rc &= rtv
	   AddHistoryLogEntryStandardValueRule(70912, rc, _
	     AssemblyID, InstructionID, PartID, -1, _
	     BomHistoryActions.ConcatenationRule, _
	     BomHistoryTargets.StringTarget, " / INT:")
	   rtv = GetOtherAssemblyInstructionValue( _
	     oAttributes, "Current Assembly", _
	     "Slider Sash Interior Color")
	   rc &= rtv
	   AddHistoryLogEntryVirtualFunctionRule(70913, rc, _
	     AssemblyID, InstructionID, PartID, -1, _
	     BomHistoryActions.ConcatenationRule, _
	     BomHistoryTargets.StringTarget, _
	     "Get Other Assembly Instruction Value", _
	     New String() {"Current Assembly", _
	     "Slider Sash Interior Color"})
	  End If


	 Return rc
	End Function


End Class
