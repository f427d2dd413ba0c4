' Works out one instruction value for a window part in the bill of materials, choosing what to do
' by PartID. Most branches replace the incoming value with an instruction value looked up on the
' "Frame Head" assembly, the "Current Assembly" or a named part, and log each replacement with its
' own rule number. Two custom conditions are evaluated lazily and cached on the shared winProps
' object, and when either holds, the value is passed to
' GetWindowPartInstructionValue_Case15_R62214; PartID 15 is passed to
' GetWindowPartInstructionValue_Case15_R80723. For parts 372 and 373, a fixed allowance chosen by
' the frame's brickmould answer is then subtracted. The branches are separate If statements run
' from top to bottom, so a later match overwrites an earlier one and the last assignment to rc is
' what gets returned.
Option Strict Off
Option Explicit On

Imports WeltaRia.Interface
Imports WeltaRia.DataAccessInterface
Imports WeltaRia.ClassLibrary

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials
	
	
	''' <summary>
	''' Receives the current value in rc by value, so changes stay local and reach the caller only
	''' through the return. When no branch matches and neither cached condition holds, the incoming
	''' rc comes back unchanged. gaProps is not read here; it is only forwarded to the two helpers.
	''' winProps is both read and written, because its CF and CFNotSet fields persist between calls
	''' that share the same object.
	''' </summary>
	Private Function GetWindowPartInstructionValue_Case15_S1(AssemblyID As Integer, PartID As Integer, InstructionID As Integer, ByVal rc As String, oRule As BOMRule, gaProps As GrilleAppInfo_WNPIV15, winProps As WindowInfo_WNPIV15, oAttributes As BOMLookupRoutineAttributes) As String
		
		' Holds the value a branch is about to apply, kept apart from rc so the subtraction
		' branches can parse both the running value and the allowance.
		Dim ActiveValue As String = String.Empty
		
		' Parse targets for FormatAsSingle in the subtraction branches: tFootage takes the running
		' value and nFootage the allowance. All four subtraction rules share them, and each rule
		' parses again before using them.
		Dim tFootage As Single = 0.0F, nFootage As Single = 0.0F
		
		' Stopper parts 242, 249, 250 and 251 read stopper lengths 1 to 4 from the "Frame Head"
		' assembly rather than the current one, each under its own rule number so the history log
		' tells them apart.
		If (PartID = 242) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Frame Head", "Frame Head Stopper 1 Length")
			
			rc = ActiveValue
			' Every lookup branch follows this pattern: fetch ActiveValue, copy it into rc, then
			' log the rule number, the resulting rc, the assembly, instruction and part ids, a
			' fixed -1, and the function name with the arguments it was given.
			AddHistoryLogEntryVirtualFunctionRule(47314, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Frame Head", "Frame Head Stopper 1 Length"})
		End If
		If (PartID = 249) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Frame Head", "Frame Head Stopper 2 Length")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(49892, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Frame Head", "Frame Head Stopper 2 Length"})
		End If
		
		If (PartID = 250) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Frame Head", "Frame Head Stopper 3 Length")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(49893, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Frame Head", "Frame Head Stopper 3 Length"})
		End If
		
		If (PartID = 251) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Frame Head", "Frame Head Stopper 4 Length")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(49894, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Frame Head", "Frame Head Stopper 4 Length"})
		End If
		
		' Parts 108 and 252 to 254 take the WS1 to WS4 values from "Frame Head". The same four
		' names are read again below for parts 386 to 389 under different rule numbers, so both
		' part sets get the same values but separate history entries.
		If (PartID = 108) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Frame Head", "WS1 Length")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(49881, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Frame Head", "WS1 Length"})
		End If
		
		If (PartID = 252) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Frame Head", "WS2 Length")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(49882, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Frame Head", "WS2 Length"})
		End If
		
		If (PartID = 253) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Frame Head", "WS3 Length")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(49883, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Frame Head", "WS3 Length"})
		End If
		
		If (PartID = 254) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Frame Head", "WS4 Lenght")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(49884, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Frame Head", "WS4 Lenght"})
		End If
		
		If (PartID = 386) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Frame Head", "WS1 Length")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(62442, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Frame Head", "WS1 Length"})
		End If
		
		If (PartID = 387) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Frame Head", "WS2 Length")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(62443, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Frame Head", "WS2 Length"})
		End If
		
		If (PartID = 388) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Frame Head", "WS3 Length")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(62444, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Frame Head", "WS3 Length"})
		End If
		
		If (PartID = 389) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Frame Head", "WS4 Lenght")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(62445, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Frame Head", "WS4 Lenght"})
		End If
		
		' Part 198 gets the current assembly's Frame Width only when both custom conditions,
		' A15I709Cs and A16I709Cs, are false; the second is evaluated only after the first comes
		' out false.
		If (PartID = 198) Then
			' Each condition is computed through CustomCondition at most once per winProps object.
			' Clearing the CFNotSet flag after the first evaluation makes later checks, in this
			' call or in later calls sharing winProps, reuse the cached CF value.
			If winProps.CFNotSet_A15I709Cs Then
				winProps.CF_A15I709Cs = CustomCondition("A15I709Cs", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A15I709Cs = False
			End If
			If Not winProps.CF_A15I709Cs Then
				If winProps.CFNotSet_A16I709Cs Then
					winProps.CF_A16I709Cs = CustomCondition("A16I709Cs", New CustomBOMValueConditionParam(oAttributes))
					winProps.CFNotSet_A16I709Cs = False
				End If
				If Not winProps.CF_A16I709Cs Then
					ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Width")
					
					rc = ActiveValue
					AddHistoryLogEntryVirtualFunctionRule(49796, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Frame Width"})
				End If
			End If
		End If
		
		' This block runs for every PartID, not only 198, so both conditions are resolved or read
		' from the cache on every call, before any of the PartID checks below.
		If winProps.CFNotSet_A15I709Cs Then
			winProps.CF_A15I709Cs = CustomCondition("A15I709Cs", New CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_A15I709Cs = False
		End If
		' A16I709Cs is needed only when A15I709Cs is false, which matches the short-circuit OrElse
		' test that follows; if A15I709Cs is true, the second condition may remain unevaluated.
		If Not winProps.CF_A15I709Cs Then
			If winProps.CFNotSet_A16I709Cs Then
				winProps.CF_A16I709Cs = CustomCondition("A16I709Cs", New CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_A16I709Cs = False
			End If
		End If
		' When either condition holds, the helper R62214 receives the current rc and returns its
		' replacement. For part 198 this is the alternative to the Frame Width lookup above, which
		' only ran with both conditions false. Any later PartID branch that matches still
		' overwrites what the helper returned.
		If winProps.CF_A15I709Cs OrElse winProps.CF_A16I709Cs Then
			rc = GetWindowPartInstructionValue_Case15_R62214(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
		End If
		
		' Parts 7, 14 and 16 all read Frame Width, each under a separate rule number.
		If (PartID = 7) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Width")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(49778, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Frame Width"})
		End If
		
		' Parts 10 and 244 both read Exterior Capping Cut Length, and parts 557, 558 and 559 read
		' Screen Track Length in three separate branches.
		If (PartID = 10) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Capping Cut Length")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(49801, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Exterior Capping Cut Length"})
		End If
		
		If (PartID = 557) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Screen Track Length")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(73465, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Screen Track Length"})
		End If
		
		' Part 14 does two lookups in sequence. Both are logged, but the Sill Wood Length read
		' second replaces rc, so the Frame Width value never reaches the caller for this part.
		If (PartID = 14) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Width")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(49779, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Frame Width"})
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Sill Wood Length")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(49850, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Sill Wood Length"})
		End If
		
		If (PartID = 16) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Width")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(49851, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Frame Width"})
		End If
		
		' Part 15's value comes entirely from the R80723 helper, working from the current rc and
		' the property objects.
		If (PartID = 15) Then
			rc = GetWindowPartInstructionValue_Case15_R80723(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, oAttributes)
		End If
		
		' Parts 273, 274, 275 and 141 share the Sill horn Length lookup; rule numbers 62381 and
		' 62380 do not follow PartID order, so trace history by part rather than by rule sequence.
		If (PartID = 273) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Sill horn Length")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(62379, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Sill horn Length"})
		End If
		
		If (PartID = 274) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Sill horn Length")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(62381, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Sill horn Length"})
		End If
		
		If (PartID = 275) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Sill horn Length")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(62380, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Sill horn Length"})
		End If
		
		If (PartID = 141) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Sill horn Length")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(49853, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Sill horn Length"})
		End If
		
		If (PartID = 559) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Screen Track Length")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(73464, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Screen Track Length"})
		End If
		
		If (PartID = 19) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Frame Height")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(49896, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Frame Height"})
		End If
		
		' Parts 12 and 385 both take WeatherStrip Cut Length, under rules 50159 and 62441.
		If (PartID = 12) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "WeatherStrip Cut Length")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(50159, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "WeatherStrip Cut Length"})
		End If
		
		If (PartID = 385) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "WeatherStrip Cut Length")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(62441, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "WeatherStrip Cut Length"})
		End If
		
		If (PartID = 94) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Interior Capping Cut Length")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(50280, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Interior Capping Cut Length"})
		End If
		
		If (PartID = 243) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Stopper Cut Length")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(50174, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Stopper Cut Length"})
		End If
		
		If (PartID = 244) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Exterior Capping Cut Length")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(50830, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Exterior Capping Cut Length"})
		End If
		
		If (PartID = 558) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Screen Track Length")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(73463, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Screen Track Length"})
		End If
		
		' Grouped parts share one rule number, so the history for parts 133, 129 and 187 records
		' rule 50945 alongside whichever PartID triggered it.
		If (PartID = 133) OrElse (PartID = 129) OrElse (PartID = 187) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Moulding Width")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(50945, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Glass Moulding Width"})
		End If
		
		If (PartID = 182) OrElse (PartID = 184) OrElse (PartID = 272) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Moulding Height")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(50947, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Glass Moulding Height"})
		End If
		
		If (PartID = 29) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Sweep Length")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(50041, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Sweep Length"})
		End If
		
		If (PartID = 79) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Panel Height")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(57521, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Panel Height"})
		End If
		
		' Three pairs of parts read Brickmould Height under rules 50278, 50307 and 61163. For
		' parts 372 and 373 this value is the starting point that the allowance rules below
		' subtract from.
		If (PartID = 109) OrElse (PartID = 110) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Brickmould Height")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(50278, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Brickmould Height"})
		End If
		
		If (PartID = 267) OrElse (PartID = 268) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Brickmould Height")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(50307, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Brickmould Height"})
		End If
		
		If (PartID = 372) OrElse (PartID = 373) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Brickmould Height")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(61163, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Brickmould Height"})
		End If
		
		' SetMainProperties runs unconditionally, even for parts the following test cannot match.
		' This gives oRule rule 61164's settings before its condition calls CSRuleVariableValue,
		' and each later subtraction rule does the same with its own number.
		oRule.SetMainProperties(61164, 0, 0, 110, 15, 0)
		
		' AndAlso binds more tightly than OrElse, so this reads as four part/answer pairs: part
		' 372 or 373 with the PVC Brickmould or PVC Capped Wood Brickmould answer for a 1 1/4 inch
		' exterior sill. A doubled quote inside a literal is an embedded inch mark. Each pair
		' builds a fresh RuleVariable from winProps and calls CSRuleVariableValue again, so a
		' non-matching answer can cost up to four evaluations.
		If (PartID = 372) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_BrickmouldorNailFinAnswer", 1, winProps.QV7_Frame_BrickmouldorNailFinAnswer, 0, "Frame", "Brickmould or Nail Fin")) = "PVC Brickmould, Ext Sill 1 1/4""") OrElse (PartID = 373) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_BrickmouldorNailFinAnswer", 1, winProps.QV7_Frame_BrickmouldorNailFinAnswer, 0, "Frame", "Brickmould or Nail Fin")) = "PVC Brickmould, Ext Sill 1 1/4""") OrElse (PartID = 373) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_BrickmouldorNailFinAnswer", 1, winProps.QV7_Frame_BrickmouldorNailFinAnswer, 0, "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""") OrElse (PartID = 372) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_BrickmouldorNailFinAnswer", 1, winProps.QV7_Frame_BrickmouldorNailFinAnswer, 0, "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, Ext Sill 1 1/4""") Then
			' The allowance is kept as a decimal string so it goes through the same parse path as
			' rc.
			ActiveValue = "1.1875"
			' When rc parses as a Single, the allowance is subtracted from it: for example, a
			' Brickmould Height of "60.5" becomes 60.5 - 1.1875 = 59.3125, written back through
			' SingleToString.
			If FormatAsSingle(rc, tFootage) Then
				If FormatAsSingle(ActiveValue, nFootage) Then
					tFootage = tFootage - nFootage
					rc = SingleToString(tFootage)
				Else
					' Reached only if the constant allowance fails to parse; rc is then replaced
					' by the allowance text itself.
					rc = ActiveValue
				End If
			ElseIf rc.Length = 0 Then
				' An empty rc leaves nothing to subtract from, so rc becomes the m_sError text
				' filled with this rule number and the action. A non-empty rc that does not parse
				' is left as it was.
				rc = String.Format(m_sError, "61164", "subtract from")
			End If
			
			' The history entry is written whenever the part and answer matched, including when rc
			' ended up as the error text, and it records the constant that was subtracted.
			AddHistoryLogEntryStandardValueRule(61164, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SubtractRuleValue, BomHistoryTargets.InstructionValue, "1.1875")
		End If
		
		' Rule 61165 follows the same order: set properties first, then test part and answer.
		oRule.SetMainProperties(61165, 0, 0, 110, 15, 0)
		
		' Wood Brickmould with a 1 1/4 inch sill subtracts 1.0625, so for example 60.5 becomes
		' 59.4375.
		If (PartID = 372) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_BrickmouldorNailFinAnswer", 1, winProps.QV7_Frame_BrickmouldorNailFinAnswer, 0, "Frame", "Brickmould or Nail Fin")) = "Wood Brickmould, Ext Sill 1 1/4""") OrElse (PartID = 373) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_BrickmouldorNailFinAnswer", 1, winProps.QV7_Frame_BrickmouldorNailFinAnswer, 0, "Frame", "Brickmould or Nail Fin")) = "Wood Brickmould, Ext Sill 1 1/4""") Then
			ActiveValue = "1.0625"
			If FormatAsSingle(rc, tFootage) Then
				If FormatAsSingle(ActiveValue, nFootage) Then
					tFootage = tFootage - nFootage
					rc = SingleToString(tFootage)
				Else
					rc = ActiveValue
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "61165", "subtract from")
			End If
			
			AddHistoryLogEntryStandardValueRule(61165, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SubtractRuleValue, BomHistoryTargets.InstructionValue, "1.0625")
		End If
		
		oRule.SetMainProperties(61166, 0, 0, 110, 15, 0)
		
		' 2 inch Wood Brickmould subtracts 1.3125, so for example 60.5 becomes 59.1875.
		If (PartID = 372) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_BrickmouldorNailFinAnswer", 1, winProps.QV7_Frame_BrickmouldorNailFinAnswer, 0, "Frame", "Brickmould or Nail Fin")) = "2"" Wood Brickmould") OrElse (PartID = 373) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_BrickmouldorNailFinAnswer", 1, winProps.QV7_Frame_BrickmouldorNailFinAnswer, 0, "Frame", "Brickmould or Nail Fin")) = "2"" Wood Brickmould") Then
			ActiveValue = "1.3125"
			If FormatAsSingle(rc, tFootage) Then
				If FormatAsSingle(ActiveValue, nFootage) Then
					tFootage = tFootage - nFootage
					rc = SingleToString(tFootage)
				Else
					rc = ActiveValue
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "61166", "subtract from")
			End If
			
			AddHistoryLogEntryStandardValueRule(61166, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SubtractRuleValue, BomHistoryTargets.InstructionValue, "1.3125")
		End If
		
		oRule.SetMainProperties(61167, 0, 0, 110, 15, 0)
		
		' PVC Capped Wood Brickmould with a 2 inch sill subtracts 1.4375, so for example 60.5
		' becomes 59.0625.
		If (PartID = 372) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_BrickmouldorNailFinAnswer", 1, winProps.QV7_Frame_BrickmouldorNailFinAnswer, 0, "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, Ext Sill 2""") OrElse (PartID = 373) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_BrickmouldorNailFinAnswer", 1, winProps.QV7_Frame_BrickmouldorNailFinAnswer, 0, "Frame", "Brickmould or Nail Fin")) = "PVC Capped Wood Brickmould, Ext Sill 2""") Then
			ActiveValue = "1.4375"
			If FormatAsSingle(rc, tFootage) Then
				If FormatAsSingle(ActiveValue, nFootage) Then
					tFootage = tFootage - nFootage
					rc = SingleToString(tFootage)
				Else
					rc = ActiveValue
				End If
			ElseIf rc.Length = 0 Then
				rc = String.Format(m_sError, "61167", "subtract from")
			End If
			
			AddHistoryLogEntryStandardValueRule(61167, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SubtractRuleValue, BomHistoryTargets.InstructionValue, "1.4375")
		End If
		
		' Parts 374 and 375 use GetOtherPartInstructionValue, which takes a part name as well as
		' the assembly and instruction, to read the Cut Length of "Brickmould - Center Left" and
		' "Brickmould - Center Right" in the current assembly.
		If (PartID = 374) Then
			ActiveValue = GetOtherPartInstructionValue(oAttributes, "Current Assembly", "Brickmould - Center Left", "Cut Length")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(61268, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Part Instruction Value", New String() {"Current Assembly", "Brickmould - Center Left", "Cut Length"})
		End If
		
		If (PartID = 375) Then
			ActiveValue = GetOtherPartInstructionValue(oAttributes, "Current Assembly", "Brickmould - Center Right", "Cut Length")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(61269, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Part Instruction Value", New String() {"Current Assembly", "Brickmould - Center Right", "Cut Length"})
		End If
		
		' Parts 95 and 269 read Brickmould Width, each under its own rule number.
		If (PartID = 95) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Brickmould Width")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(50279, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Brickmould Width"})
		End If
		
		If (PartID = 269) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Brickmould Width")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(50305, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Brickmould Width"})
		End If
		
		If (PartID = 54) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "T-Cap Length")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(51483, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "T-Cap Length"})
		End If
		
		' Six parts share the Mullion Height lookup under rule 51485. Part 53 also matches the
		' next branch, so its Mullion Height result is logged here and then replaced.
		If (PartID = 52) OrElse (PartID = 53) OrElse (PartID = 278) OrElse (PartID = 277) OrElse (PartID = 327) OrElse (PartID = 326) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Mullion Height")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(51485, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Mullion Height"})
		End If
		
		' Because it comes later, this branch wins for part 53: the returned value is Astragal
		' Height, while the history keeps both entries, 51485 and 65930.
		If (PartID = 53) Then
			ActiveValue = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Astragal Height")
			
			rc = ActiveValue
			AddHistoryLogEntryVirtualFunctionRule(65930, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.SetToFunctionValue, BomHistoryTargets.InstructionValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Astragal Height"})
		End If
		
		' Returns whatever value rc was last given; a looked-up string is passed back as is,
		' without further checks.
		Return rc
	End Function
	
End Class
