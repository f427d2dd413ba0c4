' Decides, for each case list, whether an assembly instruction stays on a window's bill of
' materials. Each function starts by keeping the instruction (True) and wraps the source window in
' a case-specific WindowInfo object whose question answers the rules read. It then tests its rules
' in order: a match either drops the instruction (False) and logs a Deleted entry, or restores it
' (True) and logs an Added entry. Later rules overwrite earlier results, so the last matching rule
' decides the outcome, and every match leaves its own history entry under its rule number.
Option Strict Off
Option Explicit On

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

#Region " CSAssemblyInstructionFiltering for Case List: 717"
	Private Function CSAssemblyInstructionFiltering_Case717(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		Dim bReturnCode As Boolean = True
		' No alternative below can match for an AssemblyID other than 79, 124 or 13, so those
		' instructions are always kept.
		With New WindowInfo_WNAIE717(SourceWindow)
			'Handle Rules 

			If Not (AssemblyID <> 79 OrElse .QV2_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside") AndAlso Not CustomCondition("HasOutswingMainWindow", New CustomWindowBOMExclusionConditionParam(SourceWindow)) OrElse Not (AssemblyID <> 124 OrElse .QV2_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside") AndAlso Not CustomCondition("HasOutswingMainWindow", New CustomWindowBOMExclusionConditionParam(SourceWindow)) OrElse Not (AssemblyID <> 13 OrElse .QV2_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside") OrElse Not (AssemblyID <> 79 OrElse .QV3_Frame_ExteriorFrameMaterialAnswer = "PVC") AndAlso CustomCondition("HasOutswingMainWindow", New CustomWindowBOMExclusionConditionParam(SourceWindow)) OrElse Not (AssemblyID <> 124 OrElse .QV3_Frame_ExteriorFrameMaterialAnswer = "PVC") AndAlso CustomCondition("HasOutswingMainWindow", New CustomWindowBOMExclusionConditionParam(SourceWindow)) Then
				' Not binds tighter than AndAlso, which binds tighter than OrElse, so the test has
				' five alternatives. 79 or 124 match with a non "PVC Capped Inside" interior when
				' HasOutswingMainWindow is false. 13 matches with that interior regardless. 79 or
				' 124 match with a non "PVC" exterior when HasOutswingMainWindow is true. For
				' example, 79 with a "PVC Capped Inside" interior, outswing true and any exterior
				' but "PVC" misses the first alternative and hits the fourth.
				bReturnCode = False
				' CStr turns the Boolean into "False", which is stored with the rule number as a
				' Deleted history entry.
				AddHistoryLogEntryFilterRule(62850, CStr(bReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Deleted, BomHistoryTargets.Other)
			End If
		End With
		Return bReturnCode
	End Function
#End Region
#Region " CSAssemblyInstructionFiltering for Case List: 718"
	Private Function CSAssemblyInstructionFiltering_Case718(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		Dim bReturnCode As Boolean = True
		With New WindowInfo_WNAIE718(SourceWindow)
			'Handle Rules 

			If Not (AssemblyID <> 13 OrElse .QV2_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside") OrElse CustomCondition("A11I517C1", New CustomWindowBOMExclusionConditionParam(SourceWindow)) OrElse (CustomCondition("A11I517C2", New CustomWindowBOMExclusionConditionParam(SourceWindow)) AndAlso CustomCondition("A11I481Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))) OrElse (Not CustomCondition("A15I709Cs", New CustomWindowBOMExclusionConditionParam(SourceWindow)) AndAlso Not CustomCondition("A16I709Cs", New CustomWindowBOMExclusionConditionParam(SourceWindow))) Then
				' Matches on assembly 13 without a "PVC Capped Inside" interior, on A11I517C1
				' alone, on A11I517C2 together with A11I481Cas, or when neither A15I709Cs nor
				' A16I709Cs holds. The last alternative ignores AssemblyID, so any assembly is
				' dropped unless one of those two conditions is true.
				bReturnCode = False
				AddHistoryLogEntryFilterRule(62883, CStr(bReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Deleted, BomHistoryTargets.Other)
			End If
		End With
		Return bReturnCode
	End Function
#End Region
#Region " CSAssemblyInstructionFiltering for Case List: 719"
	Private Function CSAssemblyInstructionFiltering_Case719(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		Dim bReturnCode As Boolean = True
		With New WindowInfo_WNAIE719(SourceWindow)
			'Handle Rules 

			If Not (AssemblyID <> 13 OrElse .QV2_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside") OrElse CustomCondition("A11I517C1", New CustomWindowBOMExclusionConditionParam(SourceWindow)) OrElse CustomCondition("A11I517C2", New CustomWindowBOMExclusionConditionParam(SourceWindow)) OrElse (CustomCondition("A11I517C3", New CustomWindowBOMExclusionConditionParam(SourceWindow)) AndAlso CustomCondition("A11I482Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))) OrElse (CustomCondition("A11I517C3", New CustomWindowBOMExclusionConditionParam(SourceWindow)) AndAlso CustomCondition("A11I483Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow))) OrElse (Not CustomCondition("A15I709Cs", New CustomWindowBOMExclusionConditionParam(SourceWindow)) AndAlso Not CustomCondition("A16I709Cs", New CustomWindowBOMExclusionConditionParam(SourceWindow))) Then
				' Unlike case 718, A11I517C2 suffices alone, and A11I517C3 counts only when paired
				' with A11I482Cas or A11I483Cas. OrElse short-circuits, so A11I517C3 can be
				' evaluated twice when the first pairing fails.
				bReturnCode = False
				AddHistoryLogEntryFilterRule(62889, CStr(bReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Deleted, BomHistoryTargets.Other)
			End If
		End With
		Return bReturnCode
	End Function
#End Region
#Region " CSAssemblyInstructionFiltering for Case List: 720"
	Private Function CSAssemblyInstructionFiltering_Case720(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		Dim bReturnCode As Boolean = True
		With New WindowInfo_WNAIE720(SourceWindow)
			'Handle Rules 

			If Not (AssemblyID <> 13 OrElse .QV2_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside") OrElse CustomCondition("A11I517C1", New CustomWindowBOMExclusionConditionParam(SourceWindow)) OrElse CustomCondition("A11I517C2", New CustomWindowBOMExclusionConditionParam(SourceWindow)) OrElse CustomCondition("A11I517C3", New CustomWindowBOMExclusionConditionParam(SourceWindow)) OrElse CustomCondition("A11I482Cas", New CustomWindowBOMExclusionConditionParam(SourceWindow)) OrElse (Not CustomCondition("A16I709Cs", New CustomWindowBOMExclusionConditionParam(SourceWindow)) AndAlso Not CustomCondition("A15I709Cs", New CustomWindowBOMExclusionConditionParam(SourceWindow))) Then
				' Here A11I517C1, A11I517C2, A11I517C3 and A11I482Cas each suffice alone. The
				' final alternative matches the earlier cases' with its two checks swapped, which
				' only changes which one is called first.
				bReturnCode = False
				AddHistoryLogEntryFilterRule(62885, CStr(bReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Deleted, BomHistoryTargets.Other)
			End If
		End With
		Return bReturnCode
	End Function
#End Region
#Region " CSAssemblyInstructionFiltering for Case List: 257"
	Private Function CSAssemblyInstructionFiltering_Case257(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		Dim bReturnCode As Boolean = True
		' The wrapper is held in a variable because the series helper below receives the same
		' instance instead of building its own.
		Dim winProps As New WindowInfo_WNAIE257(SourceWindow)
		With winProps
			'Handle Rules 


			If (String.IsNullOrEmpty(.sBasePType) OrElse .sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso .QV2_Frame_CustomInteriorJambExtensionWidthFloatValue = 0 Then
				' A null or empty sBasePType, or one not containing "sliding" in any letter case,
				' counts as non-sliding. With a zero custom interior jamb extension width, such a
				' window drops the instruction.
				bReturnCode = False
				AddHistoryLogEntryFilterRule(24987, CStr(bReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Deleted, BomHistoryTargets.Other)
			End If


			If Not (String.IsNullOrEmpty(.sBasePType) OrElse .sBasePType.IndexOf("sliding", StringComparison.InvariantCultureIgnoreCase) < 0) AndAlso .QV3_Frame_OtherJambExtensionWidthAnswer = "Custom" AndAlso .QV2_Frame_CustomInteriorJambExtensionWidthFloatValue = 0 OrElse ((.QV4_Frame_JambWidthAnswer <> "Other (Jamb Extension Included)")) Then
				' Read with precedence, this matches either a sliding type whose other jamb
				' extension answer is "Custom" with zero custom width, or any jamb width answer
				' other than "Other (Jamb Extension Included)". The second alternative alone drops
				' the instruction whether the type is sliding or not.
				bReturnCode = False
				AddHistoryLogEntryFilterRule(69187, CStr(bReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Deleted, BomHistoryTargets.Other)
			End If


			If Not (.iPType <> WeltaRia.ProductTypes.Masterline OrElse .QV5_Frame_TransomFrameMaterialAnswer <> "Welded PVC") Then
				' A Masterline product with a "Welded PVC" transom frame restores the instruction
				' even if either rule above removed it.
				bReturnCode = True
				AddHistoryLogEntryFilterRule(89624, CStr(bReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.Other)
			End If
			If (.iSeriesID = 21) OrElse (.iSeriesID = 22) OrElse (.iSeriesID = 23) OrElse (.iSeriesID = 24) Then
                ' Only series 21 to 24 get the extra check. The current result is passed in, so
                ' the helper can keep it or turn it to True but never to False.
                bReturnCode = CSAssemblyInstructionFiltering_Case257_R89627(SourceWindow, AssemblyID, InstructionID, bReturnCode, winProps)
			End If


            If (AssemblyID = 16 AndAlso .QV8_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular" AndAlso .QV9_UnitType_SwingOrientationAnswer = "Inswing" AndAlso CustomCondition("A11I652Cleft", New CustomWindowBOMExclusionConditionParam(SourceWindow))) OrElse (.QV8_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular" AndAlso .QV9_UnitType_SwingOrientationAnswer = "Inswing" AndAlso CustomCondition("A11I652Ccenter", New CustomWindowBOMExclusionConditionParam(SourceWindow))) OrElse (AssemblyID = 15 AndAlso .QV8_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular" AndAlso .QV9_UnitType_SwingOrientationAnswer = "Inswing" AndAlso CustomCondition("A11I652Cright", New CustomWindowBOMExclusionConditionParam(SourceWindow))) OrElse (AssemblyID = 15 AndAlso .QV8_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular" AndAlso .QV9_UnitType_SwingOrientationAnswer = "Outswing" AndAlso CustomCondition("A11I652Cleft", New CustomWindowBOMExclusionConditionParam(SourceWindow))) OrElse (.QV8_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular" AndAlso .QV9_UnitType_SwingOrientationAnswer = "Outswing" AndAlso CustomCondition("A11I652Ccenter", New CustomWindowBOMExclusionConditionParam(SourceWindow))) OrElse (AssemblyID = 16 AndAlso .QV8_UnitType_MullingConstructionMethodAnswer = "Box to Box - Modular" AndAlso .QV9_UnitType_SwingOrientationAnswer = "Outswing" AndAlso CustomCondition("A11I652Cright", New CustomWindowBOMExclusionConditionParam(SourceWindow))) Then
                ' Under "Box to Box - Modular", inswing drops assembly 16 on the left condition,
                ' 15 on the right and any assembly on center. Outswing swaps 15 and 16. Because
                ' this rule runs last, it overrides both add-back rules above.
                bReturnCode = False
                AddHistoryLogEntryFilterRule(61313, CStr(bReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Deleted, BomHistoryTargets.Other)
			End If
		End With
		Return bReturnCode
    End Function
    ''' <summary>
    ''' Returns rc unchanged unless its single rule matches. The helper never sets False.
    ''' </summary>
    Private Function CSAssemblyInstructionFiltering_Case257_R89627(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As Boolean, ByVal winProps As WindowInfo_WNAIE257) As Boolean
        Dim bReturnCode As Boolean = rc
        With winProps
            'Handle Rules 
            If Not (AssemblyID <> 217 OrElse .QV4_Frame_JambWidthAnswer = "5 3/8""") AndAlso .QV6_Frame_SillTypeAnswer = "All PVC Sill" OrElse Not (AssemblyID <> 129 OrElse .QV4_Frame_JambWidthAnswer = "5 3/8""") AndAlso .QV6_Frame_SillTypeAnswer = "All PVC Sill" OrElse Not (AssemblyID <> 217 OrElse .QV4_Frame_JambWidthAnswer = "5 3/8""") AndAlso .QV6_Frame_SillTypeAnswer = "Aluminum Sill" OrElse Not (AssemblyID <> 129 OrElse .QV4_Frame_JambWidthAnswer = "5 3/8""") AndAlso .QV6_Frame_SillTypeAnswer = "Aluminum Sill" Then
                ' The rule reduces to: AssemblyID 217 or 129, a jamb width answer other than 5 3/8
                ' followed by an inch mark (the doubled quote), and a sill answer of "All PVC
                ' Sill" or "Aluminum Sill". For example, 129 with "Aluminum Sill" and a 5 3/8"
                ' jamb misses, so rc passes through.
                bReturnCode = True
                AddHistoryLogEntryFilterRule(89625, CStr(bReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.Other)
            End If
        End With
        Return bReturnCode
    End Function
#End Region
#Region " CSAssemblyInstructionFiltering for Case List: 539"
	Private Function CSAssemblyInstructionFiltering_Case539(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		Dim bReturnCode As Boolean = True
		With New WindowInfo_WNAIE539(SourceWindow)
			'Handle Rules 

			If .QV2_Frame_CustomInteriorJambExtensionWidthFloatValue = 0 Then
				' A zero custom interior jamb extension width drops the instruction. Unlike case
				' 257, the product type is not checked here.
				bReturnCode = False
				AddHistoryLogEntryFilterRule(44545, CStr(bReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Deleted, BomHistoryTargets.Other)
			End If


			If Not (.iPType <> WeltaRia.ProductTypes.Masterline OrElse .QV3_Frame_TransomFrameMaterialAnswer <> "Welded PVC") Then
				' This add-back runs after the zero-width rule and overrides it, so one call can
				' log both a Deleted and an Added entry.
				bReturnCode = True
				AddHistoryLogEntryFilterRule(53832, CStr(bReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.Other)
			End If
		End With
		Return bReturnCode
	End Function
#End Region
#Region " CSAssemblyInstructionFiltering for Case List: 264"
	Private Function CSAssemblyInstructionFiltering_Case264(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As Boolean
		Dim bReturnCode As Boolean = True
		With New WindowInfo_WNAIE264(SourceWindow)
			'Handle Rules 

			If True Then
				' The unconditional rule drops the instruction and logs a Deleted entry on every
				' call.
				bReturnCode = False
				AddHistoryLogEntryFilterRule(20789, CStr(bReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Deleted, BomHistoryTargets.Other)
			End If
			If (.QV2_Frame_InteriorFrameMaterialAnswer = "PVC Capped Inside") Then
				' The net result is True exactly when the interior answer is "PVC Capped Inside".
				' In that case an Added entry follows the Deleted one.
				bReturnCode = True
				AddHistoryLogEntryFilterRule(20792, CStr(bReturnCode), AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.Other)
			End If
		End With
		Return bReturnCode
	End Function
#End Region
End Class
