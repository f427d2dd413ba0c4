' Builds a window part-ID string by passing the text rc through a chain of rule functions, each of
' which returns rc unchanged, with a fragment appended, or replaced by a new prefix. Every change
' is recorded with an AddHistoryLogEntry call that carries a rule number and the fragment used.
' Three functions, R67613, R66841 and R68398, start a segment and then call smaller rule functions
' chosen by iPType, iBasePType, iSeriesID or AssemblyID. The functions share winProps, where
' custom-condition results are cached behind CFNotSet_ flags, and oRule, whose properties are set
' just before each CSRuleVariableValue call that receives it.
Option Strict Off
Option Explicit On

Imports System
Imports WeltaRia.VSAPKLibrary
Imports WeltaRia.Interface
Imports WeltaRia.Core.Core_Types

Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials
	
	#Region "GenMethods"

	''' <summary>
	''' Appends "--C" only when iBasePType is 27 and iSeriesID is 4 or 22; any other combination
	''' returns rc as it came in.
	''' </summary>
	Private Function GetWindowPartIDValue_Case287_R72465(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC287, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim tempAddString As String
		tempAddString = String.Empty
		
		If (winProps.iBasePType = 27 AndAlso winProps.iSeriesID = 4) OrElse (winProps.iBasePType = 27 AndAlso winProps.iSeriesID = 22) Then
			
			tempAddString = "--C"
			rc = rc & tempAddString
			' The history entry receives rc after the append, so it holds the accumulated part ID
			' as well as the fragment on its own.
			AddHistoryLogEntryStandardValueRule(72464, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "--C")
			
		End If
		' rc is passed ByVal and strings are immutable, so callers see the change only by
		' assigning this return value back to their own rc.
		Return rc
		
	End Function
	
	
	''' <summary>
	''' Appends one side suffix chosen by AssemblyID: 130 gives "--L", 132 gives "--C" and 131 gives
	''' "--R". The three tests are separate Ifs, but one AssemblyID can match only one of them. For
	''' example, rc "AB" with AssemblyID 132 returns "AB--C", and AssemblyID 140 returns "AB".
	''' </summary>
	Private Function GetWindowPartIDValue_Case287_R67623(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC287, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim tempAddString As String
		tempAddString = String.Empty
		
		If AssemblyID = 130 Then
			
			tempAddString = "--L"
			rc = rc & tempAddString
			AddHistoryLogEntryStandardValueRule(67605, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "--L")
			
		End If
		If AssemblyID = 132 Then
			
			tempAddString = "--C"
			rc = rc & tempAddString
			AddHistoryLogEntryStandardValueRule(64543, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "--C")
			
		End If
		If AssemblyID = 131 Then
			
			tempAddString = "--R"
			rc = rc & tempAddString
			AddHistoryLogEntryStandardValueRule(67606, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "--R")
			
		End If
		Return rc
		
	End Function
	
	
	''' <summary>
	''' Works like R67623, except that AssemblyID 130 gives "--R", 131 gives "--L", and 132 takes
	''' its suffix from the operating-panel answer: "Center Panel Operating Left" gives "--L" and
	''' "Center Panel Operating Right" gives "--R".
	''' </summary>
	Private Function GetWindowPartIDValue_Case287_R67625(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC287, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim tempAddString As String
		tempAddString = String.Empty
		
		If AssemblyID = 130 Then
			
			tempAddString = "--R"
			rc = rc & tempAddString
			AddHistoryLogEntryStandardValueRule(67624, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "--R")
			
		End If
		' oRule is set to the rule about to read the answer. The second SetMainProperties call
		' further down overwrites it before the second read.
		oRule.SetMainProperties(67626, , , 287)
		' AndAlso short-circuits, so the answer is read only when AssemblyID is 132. Because the
		' answer cannot equal both texts, at most one of the two 132 branches appends.
		If (AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.rvtVariable, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, , "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left") Then
			
			tempAddString = "--L"
			rc = rc & tempAddString
			AddHistoryLogEntryStandardValueRule(67626, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "--L")
			
		End If
		oRule.SetMainProperties(73549, , , 287)
		If (AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.rvtVariable, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, , "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right") Then
			
			tempAddString = "--R"
			rc = rc & tempAddString
			AddHistoryLogEntryStandardValueRule(73549, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "--R")
			
		End If
		If AssemblyID = 131 Then
			
			tempAddString = "--L"
			rc = rc & tempAddString
			AddHistoryLogEntryStandardValueRule(67627, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "--L")
			
		End If
		Return rc
		
	End Function
	
	
	''' <summary>
	''' AssemblyIDs 130 and 172 give "--R", and 173 and 131 give "--L". The two sets do not overlap,
	''' so at most one suffix is added, and any other ID leaves rc unchanged.
	''' </summary>
	Private Function GetWindowPartIDValue_Case287_R67633(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC287, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim tempAddString As String
		tempAddString = String.Empty
		
		If AssemblyID = 130 OrElse AssemblyID = 172 Then
			
			tempAddString = "--R"
			rc = rc & tempAddString
			AddHistoryLogEntryStandardValueRule(67610, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "--R")
			
		End If
		If AssemblyID = 173 OrElse AssemblyID = 131 Then
			
			tempAddString = "--L"
			rc = rc & tempAddString
			AddHistoryLogEntryStandardValueRule(67611, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "--L")
			
		End If
		Return rc
		
	End Function
	
	
	''' <summary>
	''' Starts a segment by appending "GS" to the incoming rc, then "MO" or "FX" from the cached
	''' AcI631Cmo condition, and then calls the side-suffix rules chosen by iBasePType and iPType.
	''' For example, rc "AB" with the condition true, iPType 26 and AssemblyID 131 returns
	''' "ABGSMOL".
	''' </summary>
	Private Function GetWindowPartIDValue_Case287_R67613(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC287, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim tempAddString As String
		tempAddString = String.Empty
		
		' The condition is the literal True, so "GS" is always appended.
		If True Then
			
			tempAddString = "GS"
			rc = rc & tempAddString
			AddHistoryLogEntryStandardValueRule(67602, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "GS")
			
		End If
		' The condition is computed lazily. CustomCondition runs only while the NotSet flag is
		' true, and clearing the flag makes later checks on this winProps reuse the stored result.
		If winProps.CFNotSet_AcI631Cmo Then
			
			winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_AcI631Cmo = False
			
		End If
		If winProps.CF_AcI631Cmo Then
			
			tempAddString = "MO"
			rc = rc & tempAddString
			AddHistoryLogEntryStandardValueRule(67614, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "MO")
			
		End If
		' The first block has already cleared the flag, so this test is false and the cached value
		' is reused. Since "MO" needs the condition and "FX" needs its negation, exactly one of
		' the two is appended.
		If winProps.CFNotSet_AcI631Cmo Then
			
			winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_AcI631Cmo = False
			
		End If
		If Not winProps.CF_AcI631Cmo Then
			
			tempAddString = "FX"
			rc = rc & tempAddString
			AddHistoryLogEntryStandardValueRule(67616, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "FX")
			
		End If
		' These are independent Ifs, not ElseIf. An iBasePType of 27 can therefore add "--C"
		' through R72463 and then also get a suffix from one of the iPType branches below.
		If winProps.iBasePType = 27 Then
			
			rc = GetWindowPartIDValue_Case287_R72463(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
			
		End If
		If winProps.iPType = 24 Then
			
			rc = GetWindowPartIDValue_Case287_R68654(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
			
		End If
		oRule.SetMainProperties(67628, , , )
		' The first two terms are grouped, and the whole expression joins them to the third with
		' AndAlso. The second answer comparison is therefore evaluated only when iPType is 25 and
		' the answer is not "Center Panel Operating Left".
		If (winProps.iPType = 25 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.rvtVariable, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, , "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Left") AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.rvtVariable, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, , "Unit Type", "Operating Panel (Exterior View)")) <> "Center Panel Operating Right" Then
			
			rc = GetWindowPartIDValue_Case287_R67628(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
			
		End If
		oRule.SetMainProperties(67630, , , )
		' For iPType 25 this condition is the exact complement of the one above. A center-panel
		' answer goes to R67630, every other answer goes to R67628, and so exactly one of the two
		' runs.
		If (winProps.iPType = 25 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.rvtVariable, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, , "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left") OrElse (winProps.iPType = 25 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.rvtVariable, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, , "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right") Then
			
			rc = GetWindowPartIDValue_Case287_R67630(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
			
		End If
		If winProps.iPType = 26 Then
			
			rc = GetWindowPartIDValue_Case287_R67634(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
			
		End If
		Return rc
		
	End Function
	
	
	''' <summary>
	''' Appends "--C" when iBasePType is 27 and iSeriesID is 4. The caller only reaches it when
	''' iBasePType is 27, so in practice the series test decides.
	''' </summary>
	Private Function GetWindowPartIDValue_Case287_R72463(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC287, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim tempAddString As String
		tempAddString = String.Empty
		
		If winProps.iBasePType = 27 AndAlso winProps.iSeriesID = 4 Then
			
			tempAddString = "--C"
			rc = rc & tempAddString
			AddHistoryLogEntryStandardValueRule(72462, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "--C")
			
		End If
		Return rc
		
	End Function
	
	
	''' <summary>
	''' Appends "L" or "R" by exact string comparison with the operating-panel answer. An answer
	''' that matches neither text, including an empty one, leaves rc unchanged.
	''' </summary>
	Private Function GetWindowPartIDValue_Case287_R68654(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC287, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim tempAddString As String
		tempAddString = String.Empty
		
		oRule.SetMainProperties(68653, , , 287)
		If (CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.rvtVariable, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, , "Unit Type", "Operating Panel (Exterior View)")) = "Left Operating Panel (Exterior View)") Then
			
			tempAddString = "L"
			rc = rc & tempAddString
			AddHistoryLogEntryStandardValueRule(68653, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "L")
			
		End If
		oRule.SetMainProperties(68655, , , 287)
		If (CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.rvtVariable, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, , "Unit Type", "Operating Panel (Exterior View)")) = "Right Operating Panel (Exterior View)") Then
			
			tempAddString = "R"
			rc = rc & tempAddString
			AddHistoryLogEntryStandardValueRule(68655, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "R")
			
		End If
		Return rc
		
	End Function
	
	
	''' <summary>
	''' Appends a single letter by AssemblyID: 130 gives "L", 132 gives "C" and 131 gives "R". For
	''' example, "ABGSFX" with AssemblyID 130 becomes "ABGSFXL".
	''' </summary>
	Private Function GetWindowPartIDValue_Case287_R67628(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC287, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim tempAddString As String
		tempAddString = String.Empty
		
		If AssemblyID = 130 Then
			
			tempAddString = "L"
			rc = rc & tempAddString
			AddHistoryLogEntryStandardValueRule(67617, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "L")
			
		End If
		If AssemblyID = 132 Then
			
			tempAddString = "C"
			rc = rc & tempAddString
			AddHistoryLogEntryStandardValueRule(67619, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "C")
			
		End If
		If AssemblyID = 131 Then
			
			tempAddString = "R"
			rc = rc & tempAddString
			AddHistoryLogEntryStandardValueRule(67620, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "R")
			
		End If
		Return rc
		
	End Function
	
	
	''' <summary>
	''' Uses the same decision layout as R67625 but appends single letters. AssemblyID 130 gives
	''' "R", 131 gives "L", and 132 gives "L" or "R" depending on whether the answer is the
	''' center-left or center-right text.
	''' </summary>
	Private Function GetWindowPartIDValue_Case287_R67630(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC287, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim tempAddString As String
		tempAddString = String.Empty
		
		If AssemblyID = 130 Then
			
			tempAddString = "R"
			rc = rc & tempAddString
			AddHistoryLogEntryStandardValueRule(67629, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "R")
			
		End If
		oRule.SetMainProperties(67631, , , 287)
		If (AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.rvtVariable, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, , "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Left") Then
			
			tempAddString = "L"
			rc = rc & tempAddString
			AddHistoryLogEntryStandardValueRule(67631, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "L")
			
		End If
		oRule.SetMainProperties(73550, , , 287)
		If (AssemblyID = 132 AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_UnitType_OperatingPanelExteriorViewAnswer", RuleVariableTypes.rvtVariable, winProps.QV6_UnitType_OperatingPanelExteriorViewAnswer, , "Unit Type", "Operating Panel (Exterior View)")) = "Center Panel Operating Right") Then
			
			tempAddString = "R"
			rc = rc & tempAddString
			AddHistoryLogEntryStandardValueRule(73550, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "R")
			
		End If
		If AssemblyID = 131 Then
			
			tempAddString = "L"
			rc = rc & tempAddString
			AddHistoryLogEntryStandardValueRule(67632, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "L")
			
		End If
		Return rc
		
	End Function
	
	
	''' <summary>
	''' AssemblyIDs 130 and 172 append "R", and 173 and 131 append "L". The sets do not overlap, so
	''' at most one letter is added.
	''' </summary>
	Private Function GetWindowPartIDValue_Case287_R67634(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC287, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim tempAddString As String
		tempAddString = String.Empty
		
		If AssemblyID = 130 OrElse AssemblyID = 172 Then
			
			tempAddString = "R"
			rc = rc & tempAddString
			AddHistoryLogEntryStandardValueRule(67621, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "R")
			
		End If
		If AssemblyID = 173 OrElse AssemblyID = 131 Then
			
			tempAddString = "L"
			rc = rc & tempAddString
			AddHistoryLogEntryStandardValueRule(67622, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "L")
			
		End If
		Return rc
		
	End Function
	
	
	''' <summary>
	''' Starts a segment with a series prefix and adds lookup color codes for exterior or interior
	''' rows. It then always adds "#BS" and a custom value, and finally adds "-CN" for series 1
	''' through R84679. For example, with series 1, AssemblyID 132 and only the exterior-row
	''' condition true, the result is "TH__" + exterior code + "#BS" + custom value + "-CN".
	''' </summary>
	Private Function GetWindowPartIDValue_Case287_R66841(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC287, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim tempAddString As String
		tempAddString = String.Empty
		Dim exteriorColor As String
		exteriorColor = ""
		
		' Here rc is replaced rather than appended to, which is why the history action is
		' bomhisSetValue. When iSeriesID is neither 1 nor 18, the incoming rc is kept and the rest
		' of this function appends to it.
		If (winProps.iSeriesID = 1) Then
			
			tempAddString = "TH__"
			rc = tempAddString
			AddHistoryLogEntryStandardValueRule(66840, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisSetValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "TH__")
			
		End If
		If (winProps.iSeriesID = 18) Then
			
			tempAddString = "LH__"
			rc = tempAddString
			AddHistoryLogEntryStandardValueRule(68241, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisSetValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "LH__")
			
		End If
		oRule.SetMainProperties(66857, , , 287)
		' Uses the same NotSet-flag cache as AcI631Cmo, so the row condition is evaluated at most
		' once while this flag stays cleared.
		If winProps.CFNotSet_DoesAssemblyNameContainExteriorRow Then
			
			winProps.CF_DoesAssemblyNameContainExteriorRow = CustomCondition("DoesAssemblyNameContainExteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_DoesAssemblyNameContainExteriorRow = False
			
		End If
		If winProps.CF_DoesAssemblyNameContainExteriorRow Then
			
			' The lookup properties are set on oRule before the answer is read. The lookup call
			' below passes "487" as text, which matches the second numeric argument here.
			oRule.SetLookupProperties(404, 487, "Slider Aluminum Exterior Color Code Simplified")
			exteriorColor = CSRuleVariableValue(oRule, New RuleVariable("QV7_BaseColor_ExteriorAluminumBaseColorAnswer", RuleVariableTypes.rvtVariable, winProps.QV7_BaseColor_ExteriorAluminumBaseColorAnswer, RuleSections.rsColors, "Base Color", "Exterior Aluminum Base Color"))
			' LookupAttribute maps the answer text to the code that is appended. This relies on
			' the instance being a VSAPKLibrary in order to reach DataAccess.
			tempAddString = CType(Me, VSAPKLibrary).DataAccess.LookupAttribute(exteriorColor, "", "", "487")
			rc = rc & tempAddString
			AddHistoryLogEntryLookupTableRule(66857, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "Slider Aluminum Exterior Color Code Simplified")
			
		End If
		oRule.SetMainProperties(67029, , , 287)
		If winProps.CFNotSet_DoesAssemblyNameContainInteriorRow Then
			
			winProps.CF_DoesAssemblyNameContainInteriorRow = CustomCondition("DoesAssemblyNameContainInteriorRow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
			winProps.CFNotSet_DoesAssemblyNameContainInteriorRow = False
			
		End If
		If winProps.CF_DoesAssemblyNameContainInteriorRow Then
			
			' Mirrors the exterior branch with the interior answer and table "453". The
			' exteriorColor local is reused to hold the interior answer. When both row conditions
			' hold, both codes are appended, exterior first.
			oRule.SetLookupProperties(389, 453, "Slider Aluminum Interior Color Code Simplified")
			exteriorColor = CSRuleVariableValue(oRule, New RuleVariable("QV8_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.rvtVariable, winProps.QV8_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.rsColors, "Base Color", "Interior Aluminum Base Color"))
			tempAddString = CType(Me, VSAPKLibrary).DataAccess.LookupAttribute(exteriorColor, "", "", "453")
			rc = rc & tempAddString
			AddHistoryLogEntryLookupTableRule(67029, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "Slider Aluminum Interior Color Code Simplified")
			
		End If
		' Always runs. The "#BS" marker and the custom value are added on every path, after any
		' color codes.
		If True Then
			
			tempAddString = "#BS"
			rc = rc & tempAddString
			AddHistoryLogEntryStandardValueRule(82528, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "#BS")
			
			' The text returned by CustomBOMValue is appended exactly as returned, with no check,
			' so an empty result adds nothing.
			tempAddString = CustomBOMValue("GETCURRENTAINST750", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
			rc = rc & tempAddString
			AddHistoryLogEntryCustomFunctionRule(66858, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "GETCURRENTAINST750")
			
		End If
		' The same series test as the "TH__" prefix. Only series 1 part IDs can receive the "-CN"
		' suffix.
		If winProps.iSeriesID = 1 Then
			
			rc = GetWindowPartIDValue_Case287_R84679(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
			
		End If
		Return rc
		
	End Function
	
	
	''' <summary>
	''' Appends "-CN" when AssemblyID is 132 or 171; any other AssemblyID leaves rc unchanged.
	''' </summary>
	Private Function GetWindowPartIDValue_Case287_R84679(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC287, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim tempAddString As String
		tempAddString = String.Empty
		
		If AssemblyID = 132 OrElse AssemblyID = 171 Then
			
			tempAddString = "-CN"
			rc = rc & tempAddString
			AddHistoryLogEntryStandardValueRule(84680, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "-CN")
			
		End If
		Return rc
		
	End Function
	
	
	''' <summary>
	''' Starts a segment with "BH__" and the base color code, then adds a series marker and an
	''' iBasePType-specific part. The result is reset to a bare "BH__" when the lock type is "Lift
	''' &amp; Slide Handle" and the AcI631Cmo condition holds.
	''' </summary>
	Private Function GetWindowPartIDValue_Case287_R68398(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC287, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim tempAddString As String
		tempAddString = String.Empty
		Dim exteriorColor As String
		exteriorColor = ""
		Dim lockCondition As Boolean
		
		If True Then
			
			tempAddString = "BH__"
			' Any incoming rc is discarded, because this path always starts over from "BH__".
			rc = tempAddString
			AddHistoryLogEntryStandardValueRule(68397, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisSetValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "BH__")
			
			oRule.SetMainProperties(62332, , , 287)
			oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
			exteriorColor = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.rvtVariable, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.rsColors, "Base Color", "Base Color"))
			tempAddString = CType(Me, VSAPKLibrary).DataAccess.LookupAttribute(exteriorColor, "", "", "450")
			rc = rc & tempAddString
			AddHistoryLogEntryLookupTableRule(62332, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "Slider PVC Base Color Code")
			
		End If
		' The series sets {2, 23, 6} and {19, 24} do not overlap, so at most one of "#WHS" and
		' "#WHH" is appended.
		If winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 6 Then
			
			tempAddString = "#WHS"
			rc = rc & tempAddString
			AddHistoryLogEntryStandardValueRule(68403, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "#WHS")
			
		End If
		If winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 24 Then
			
			tempAddString = "#WHH"
			rc = rc & tempAddString
			AddHistoryLogEntryStandardValueRule(68409, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "#WHH")
			
		End If
		' Each of the four tests checks a different iBasePType value, so at most one sub-rule runs
		' and any other value adds nothing.
		If winProps.iBasePType = 27 Then
			
			rc = GetWindowPartIDValue_Case287_R72469(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
			
		End If
		If winProps.iBasePType = 24 Then
			
			rc = GetWindowPartIDValue_Case287_R68412(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
			
		End If
		If winProps.iBasePType = 25 Then
			
			rc = GetWindowPartIDValue_Case287_R68415(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
			
		End If
		If winProps.iBasePType = 26 Then
			
			rc = GetWindowPartIDValue_Case287_R68418(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
			
		End If
		oRule.SetMainProperties(80449, , , 287)
		' Combining the conditions in two steps means CustomCondition is consulted only when the
		' lock answer matches. If the flag was already cleared, the cached value is used instead.
		lockCondition = CSRuleVariableValue(oRule, New RuleVariable("QV10_Hardware_LockTypeAnswer", RuleVariableTypes.rvtVariable, winProps.QV10_Hardware_LockTypeAnswer, , "Hardware", "Lock Type")) = "Lift & Slide Handle"
		If lockCondition Then
			
			If winProps.CFNotSet_AcI631Cmo Then
				
				winProps.CF_AcI631Cmo = CustomCondition("AcI631Cmo", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
				winProps.CFNotSet_AcI631Cmo = False
				
			End If
			lockCondition = winProps.CF_AcI631Cmo
			
		End If
		' When both conditions hold, rc becomes just "BH__". The color code, series marker and
		' sub-rule output appended above are all dropped from the returned value, although their
		' history entries remain.
		If lockCondition Then
			
			tempAddString = "BH__"
			rc = tempAddString
			AddHistoryLogEntryStandardValueRule(80449, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisSetValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "BH__")
			
		End If
		Return rc
		
	End Function
	
	
	''' <summary>
	''' Unconditionally appends "F" and then the text returned for "GETCURRENTAINST804", logging
	''' each append under its own rule number.
	''' </summary>
	Private Function GetWindowPartIDValue_Case287_R72469(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC287, ByVal oAttributes As BOMLookupRoutineAttributes) As String
		Dim tempAddString As String
		tempAddString = String.Empty
		
		If True Then
			
			tempAddString = "F"
			rc = rc & tempAddString
			AddHistoryLogEntryStandardValueRule(72468, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "F")
			
			tempAddString = CustomBOMValue("GETCURRENTAINST804", New NonCS_BillOfMaterials.CustomBOMValueParam(oAttributes))
			rc = rc & tempAddString
			AddHistoryLogEntryCustomFunctionRule(72470, rc, AssemblyID, , PartID, , NonCS_BillOfMaterials.BomHistoryActions.bomhisHardValue, NonCS_BillOfMaterials.BomHistoryTargets.BomHisPartIDValue, "GETCURRENTAINST804")
			
		End If
		Return rc
		
	End Function
	
	#End Region
	
End Class
