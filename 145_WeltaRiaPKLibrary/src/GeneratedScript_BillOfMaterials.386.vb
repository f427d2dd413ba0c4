' Builds a window part ID string for case 549 by joining a fixed prefix, a base-color code read
' through LookupAttribute, the fixed code "VI", and a suffix chosen from the frame's jamb answers.
' GetWindowPartIDValue_Case549_R88688 and GetWindowPartIDValue_Case549_R88690 each start rc over
' with their own prefix and then add the color code and "VI". R88688 picks its suffix itself from
' the Other Jamb Extension Width answer and the Custom width. R88690 hands the suffix to
' GetWindowPartIDValue_Case549_R89447 or GetWindowPartIDValue_Case549_R89450, depending on the
' Jamb Width answer as well. Every answer is read by passing the shared BOMRule to
' CSRuleVariableValue, so each rule block first sets that rule's number on it with
' SetMainProperties. After each piece is appended, the running rc is written to the BOM history
' under the same rule number.
Imports Microsoft.VisualBasic
Imports System
Imports ZALDETIA.ProgrammingInterface.CadEnvironment
Imports ZALDETIA.ProgrammingInterface.CadAccess
Imports System.Windows.Forms
Imports System.Text
Imports ZALDETIA.DataModel.VSADataModel
Imports ZALDETIA.ProgrammingInterface
Imports ZALDETIA.ProgrammingInterface.CadEnvironment.ACadEnvironment
Imports ZALDETIA.CoreServices

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
	''' <summary>
	''' Produces the part ID that starts with "AH__", replacing whatever rc the caller passed in.
	''' The suffix blocks below test disjoint cases, so at most one suffix is appended. Each case is
	''' one named extension answer or a Custom width in one of these ranges: up to 8.25, (8.25,
	''' 9.25], (9.25, 9.75], (9.75, 11.25], (11.25, 12.25] or (12.25, 13.25]. A Custom width above
	''' 13.25, or any other extension answer, leaves the ID with no suffix.
	''' </summary>
	Private Function GetWindowPartIDValue_Case549_R88688(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC549) As String

	     ' Holds the piece about to be appended; it is reused by every block rather than
	     ' accumulating anything itself.
	     Dim oVal As String = String.Empty
         ' Receives the Base Color answer, which becomes the lookup key for the color code.
         Dim spos As String = ""
        
        '2017-11-29  ALPHA-7077  Populate AH Slider Color Code from Paradigm   
		If (System.Convert.ToBoolean(True)) Then
			oVal = "AH__"
			' Assignment, not concatenation: the incoming rc is dropped here, so the result never
			' depends on the caller's value.
			rc = oVal
			' The prefix is logged under rule 86799 with the Calculate action, while the later
			' entries use StandardValue; each entry carries the whole running rc plus the piece
			' just added.
			Me.AddHistoryLogEntryStandardValueRule(86799, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Calculate, BomHistoryTargets.PartID, "AH__")
			
			' oRule is handed to CSRuleVariableValue two lines down, so its rule number is
			' switched to 72136 first; the history entry after the lookup uses the same number.
			oRule.SetMainProperties(72136, 0, 0, 549, 0, 0)
			' The 450 given here matches the "450" passed to LookupAttribute below, so the two
			' must change together.
			oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")

			' The Base Color answer comes from section O, while every frame answer further down is
			' read from section Q.
			spos = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.QV, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.O, "Base Color", "Base Color"))
			oVal = Me.DataAccess.LookupAttribute(spos,string.Empty,string.Empty, "450")
   			' The looked-up code is appended as returned, with no check on its content.
   			rc = rc & oVal

			' Logged as a lookup-table rule under 72136, recording the lookup's description rather
			' than the code itself.
			Me.AddHistoryLogEntryLookupTableRule(72136, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartID, "Slider PVC Base Color Code")
 
			oVal = "VI"
			' "VI" always follows the color code, so every result of this method begins prefix +
			' color + "VI" before any suffix.
			rc = rc & oVal
			Me.AddHistoryLogEntryStandardValueRule(72137, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartID, "VI")

		End If
        
		oRule.SetMainProperties(86801, 0, 0, 549, 0, 0)
		' B6 covers the 8 1/4" extension, or Custom with a width of 8.25 or less. AndAlso checks
		' Custom before calling CDbl, so the width is converted only for Custom answers. A Custom
		' width of 0 or below also lands here, because the range has no lower bound.
		If (System.Convert.ToBoolean((CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QV, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Q, "Frame", "Other Jamb Extension Width")) = "8 1/4"" (Extended to Interior)")) OrElse (System.Convert.ToBoolean((CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QV, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Q, "Frame", "Other Jamb Extension Width")) = "Custom") AndAlso (CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.QV, winProps.QV5_Frame_CustomJambOverallWidthFloatValue, RuleSections.Q, "Frame", "Custom Jamb Overall Width"))) <= 8.25)))) Then
			oVal = "B6"
			rc = rc & oVal
			Me.AddHistoryLogEntryStandardValueRule(86801, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartID, "B6")
		End If
        
		oRule.SetMainProperties(86803, 0, 0, 549, 0, 0)
		' B9 covers the 9 1/4" extension, or Custom above 8.25 up to 9.25. Example: Custom 9.0
		' fails the B6 test because 9.0 > 8.25 and passes here, giving "AH__" + color + "VIB9".
		If (System.Convert.ToBoolean((CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QV, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Q, "Frame", "Other Jamb Extension Width")) = "9 1/4"" (Extended to Interior)")) OrElse ( _
		 (System.Convert.ToBoolean((CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QV, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Q, "Frame", "Other Jamb Extension Width")) = "Custom") AndAlso (CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.QV, winProps.QV5_Frame_CustomJambOverallWidthFloatValue, RuleSections.Q, "Frame", "Custom Jamb Overall Width"))) > 8.25)) AndAlso ( _
		  CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.QV, winProps.QV5_Frame_CustomJambOverallWidthFloatValue, RuleSections.Q, "Frame", "Custom Jamb Overall Width"))) <= 9.25)))) Then
			oVal = "B9"
			rc = rc & oVal
			Me.AddHistoryLogEntryStandardValueRule(86803, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartID, "B9")
		End If
        
		oRule.SetMainProperties(86804, 0, 0, 549, 0, 0)
		' B9.75 covers the 9 3/4" extension, or Custom in (9.25, 9.75]. The lower bound is
		' exclusive, so exactly 9.25 stays with B9.
		If (System.Convert.ToBoolean((CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QV, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Q, "Frame", "Other Jamb Extension Width")) = "9 3/4"" (Extended to Interior)")) OrElse ( _
		(System.Convert.ToBoolean((CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QV, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Q, "Frame", "Other Jamb Extension Width")) = "Custom") AndAlso (CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.QV, winProps.QV5_Frame_CustomJambOverallWidthFloatValue, RuleSections.Q, "Frame", "Custom Jamb Overall Width"))) > 9.25)) AndAlso ( _
		 CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.QV, winProps.QV5_Frame_CustomJambOverallWidthFloatValue, RuleSections.Q, "Frame", "Custom Jamb Overall Width"))) <= 9.75)))) Then
			oVal = "B9.75"
			rc = rc & oVal
			Me.AddHistoryLogEntryStandardValueRule(86804, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartID, "B9.75")
		End If
        
		oRule.SetMainProperties(86805, 0, 0, 549, 0, 0)
		' C9 covers the 10" extension, or Custom in (9.75, 11.25]. Example: Custom 10.5 is above
		' 9.75 and at most 11.25, so "C9" is appended, and the later Custom tests, which need more
		' than 11.25, fail.
		If (System.Convert.ToBoolean((CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QV, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Q, "Frame", "Other Jamb Extension Width")) = "10"" (Extended to Interior)")) OrElse ( _
		(System.Convert.ToBoolean((CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QV, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Q, "Frame", "Other Jamb Extension Width")) = "Custom") AndAlso (CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.QV, winProps.QV5_Frame_CustomJambOverallWidthFloatValue, RuleSections.Q, "Frame", "Custom Jamb Overall Width"))) > 9.75)) AndAlso ( _
		 CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.QV, winProps.QV5_Frame_CustomJambOverallWidthFloatValue, RuleSections.Q, "Frame", "Custom Jamb Overall Width"))) <= 11.25)))) Then
			oVal = "C9"
			rc = rc & oVal
			Me.AddHistoryLogEntryStandardValueRule(86805, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartID, "C9")
		End If
        
		oRule.SetMainProperties(72141, 0, 0, 549, 0, 0)
		' C10 and C11 have no named extension answer; only the Custom ranges (11.25, 12.25] and
		' (12.25, 13.25] reach them.
		If ((System.Convert.ToBoolean((CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QV, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Q, "Frame", "Other Jamb Extension Width")) = "Custom") AndAlso (CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.QV, winProps.QV5_Frame_CustomJambOverallWidthFloatValue, RuleSections.Q, "Frame", "Custom Jamb Overall Width"))) > 11.25)) AndAlso ( _
		CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.QV, winProps.QV5_Frame_CustomJambOverallWidthFloatValue, RuleSections.Q, "Frame", "Custom Jamb Overall Width"))) <= 12.25))) Then
			oVal = "C10"
			rc = rc & oVal
			Me.AddHistoryLogEntryStandardValueRule(72141, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartID, "C10")
		End If
        
		oRule.SetMainProperties(72142, 0, 0, 549, 0, 0)
		If ((System.Convert.ToBoolean((CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QV, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Q, "Frame", "Other Jamb Extension Width")) = "Custom") AndAlso (CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.QV, winProps.QV5_Frame_CustomJambOverallWidthFloatValue, RuleSections.Q, "Frame", "Custom Jamb Overall Width"))) > 12.25)) AndAlso ( _
		 CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.QV, winProps.QV5_Frame_CustomJambOverallWidthFloatValue, RuleSections.Q, "Frame", "Custom Jamb Overall Width"))) <= 13.25))) Then
			oVal = "C11"
			rc = rc & oVal
			Me.AddHistoryLogEntryStandardValueRule(72142, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartID, "C11")
		End If

    ' With no suffix matched, the returned ID ends in "VI".
    Return rc

	End Function
	''' <summary>
	''' Built the same way as the R88688 method, but with prefix "A___", rule numbers 88689 to
	''' 88692, and a suffix chosen by a second level of rules. The two gates below are complementary
	''' for the same answers. The first takes any Jamb Width other than "Other (Jamb Extension
	''' Included)", or Other with a non-Custom extension, or Other with Custom at 9.75 or less. The
	''' second takes Other with Custom above 9.75. So one helper runs and appends its suffix to rc.
	''' </summary>
	Private Function GetWindowPartIDValue_Case549_R88690(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC549) As String

	     Dim oVal As String = String.Empty
         Dim spos As String = ""
        
        '2017-11-29  ALPHA-7077  Populate A Slider Color Code from Paradigm   
		If (System.Convert.ToBoolean(True)) Then
			oVal = "A___"
			' As in the AH__ method, the prefix replaces the incoming rc instead of extending it.
			rc = oVal
			Me.AddHistoryLogEntryStandardValueRule(88689, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Calculate, BomHistoryTargets.PartID, "A___")
			
			oRule.SetMainProperties(88691, 0, 0, 549, 0, 0)
			' This is the same lookup, 450, that the AH__ method uses, so both ID families get
			' their color code from one source.
			oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")

			spos = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.QV, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.O, "Base Color", "Base Color"))
			oVal = Me.DataAccess.LookupAttribute(spos,string.Empty,string.Empty, "450")
   			rc = rc & oVal

			' Logged under 88691, the rule number set on oRule just above.
			Me.AddHistoryLogEntryLookupTableRule(88691, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartID, "Slider PVC Base Color Code")
 
			oVal = "VI"
			rc = rc & oVal
			' The fixed part of the ID ends here; the helper chosen below appends after "VI".
			Me.AddHistoryLogEntryStandardValueRule(88692, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartID, "VI")

		End If
        
		' Rule 89447 only chooses a helper, so no history entry is written for it here; the helper
		' logs the values it appends.
		oRule.SetMainProperties(89447, 0, 0, 0, 0, 0)
		' Example: a Jamb Width of 6 5/8" fails the equality with Other, so Not makes the first
		' clause true and R89447 runs without the extension answers being read. The Custom width
		' is converted only in the third clause, after both Other and Custom are confirmed.
		If (Not System.Convert.ToBoolean((CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_JambWidthAnswer", RuleVariableTypes.QV, winProps.QV6_Frame_JambWidthAnswer, RuleSections.Q, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)"))) OrElse ( _
		(System.Convert.ToBoolean((CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_JambWidthAnswer", RuleVariableTypes.QV, winProps.QV6_Frame_JambWidthAnswer, RuleSections.Q, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)")) AndAlso (Not System.Convert.ToBoolean((CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QV, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Q, "Frame", "Other Jamb Extension Width")) = "Custom")))) OrElse ( _
		(System.Convert.ToBoolean((CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_JambWidthAnswer", RuleVariableTypes.QV, winProps.QV6_Frame_JambWidthAnswer, RuleSections.Q, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)")) AndAlso ( _
        (System.Convert.ToBoolean((CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QV, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Q, "Frame", "Other Jamb Extension Width")) = "Custom")) AndAlso (CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.QV, winProps.QV5_Frame_CustomJambOverallWidthFloatValue, RuleSections.Q, "Frame", "Custom Jamb Overall Width"))) <= 9.75)))))) Then
			' The helper receives the current rc and appends to it, so its suffix follows "VI".
			rc = GetWindowPartIDValue_Case549_R89447(AssemblyID, PartID, rc, oRule, winProps)
		End If

		oRule.SetMainProperties(89450, 0, 0, 0, 0, 0)
		' Example: Other jamb, Custom, width 10.5 fails the "9.75 or less" clause above and passes
		' here, so R89450 builds the suffix.
		If ((System.Convert.ToBoolean((CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_JambWidthAnswer", RuleVariableTypes.QV, winProps.QV6_Frame_JambWidthAnswer, RuleSections.Q, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)")) AndAlso (System.Convert.ToBoolean((CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QV, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Q, "Frame", "Other Jamb Extension Width")) = "Custom")))) AndAlso ( _
		CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.QV, winProps.QV5_Frame_CustomJambOverallWidthFloatValue, RuleSections.Q, "Frame", "Custom Jamb Overall Width"))) > 9.75)) Then
			rc = GetWindowPartIDValue_Case549_R89450(AssemblyID, PartID, rc, oRule, winProps)
		End If

    Return rc

	End Function
	''' <summary>
	''' Appends one of B8.25, B9.25 or B9.75 to the rc it receives, keeping the caller's prefix. It
	''' is reached for non-Custom extensions and for Custom widths up to 9.75, but not every such
	''' input matches a block. These inputs leave rc unchanged: a Jamb Width other than Other or 6
	''' 5/8"; an Other jamb with an extension answer other than the three named ones (such as 10");
	''' or a Custom width of 7.25 or less.
	''' </summary>
	Private Function GetWindowPartIDValue_Case549_R89447(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC549) As String

	     ' Holds the suffix being appended.
	     Dim oVal As String = String.Empty
        
		oRule.SetMainProperties(88694, 0, 0, 549, 0, 0)
		' B8.25 covers three cases: Other with the 8 1/4" extension; a 6 5/8" jamb whatever the
		' extension answer; or Other with Custom in (7.25, 8.25]. Example: a 6 5/8" jamb gives
		' "A___" + color + "VIB8.25".
		If ((System.Convert.ToBoolean((CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_JambWidthAnswer", RuleVariableTypes.QV, winProps.QV6_Frame_JambWidthAnswer, RuleSections.Q, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)")) AndAlso (CStr(CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QV, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Q, "Frame", "Other Jamb Extension Width"))) = "8 1/4"" (Extended to Interior)")) OrElse ( _
		(System.Convert.ToBoolean((CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_JambWidthAnswer", RuleVariableTypes.QV, winProps.QV6_Frame_JambWidthAnswer, RuleSections.Q, "Frame", "Jamb Width")) = "6 5/8"""))) OrElse ( _
		(System.Convert.ToBoolean((CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_JambWidthAnswer", RuleVariableTypes.QV, winProps.QV6_Frame_JambWidthAnswer, RuleSections.Q, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)")) AndAlso ( _
		(System.Convert.ToBoolean((CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QV, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Q, "Frame", "Other Jamb Extension Width")) = "Custom"))) AndAlso (CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.QV, winProps.QV5_Frame_CustomJambOverallWidthFloatValue, RuleSections.Q, "Frame", "Custom Jamb Overall Width"))) > 7.25)) AndAlso ((CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.QV, winProps.QV5_Frame_CustomJambOverallWidthFloatValue, RuleSections.Q, "Frame", "Custom Jamb Overall Width"))) <= 8.25)))))) Then
			oVal = "B8.25"
			rc = rc & oVal
			Me.AddHistoryLogEntryStandardValueRule(88694, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartID, "B8.25")
		End If
        
		oRule.SetMainProperties(88695, 0, 0, 549, 0, 0)
		' B9.25 covers Other with the 9 1/4" extension, or Other and Custom in (8.25, 9.25]. Every
		' clause needs the Other jamb, so a 6 5/8" jamb can only get B8.25.
		If ((System.Convert.ToBoolean((CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_JambWidthAnswer", RuleVariableTypes.QV, winProps.QV6_Frame_JambWidthAnswer, RuleSections.Q, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)")) AndAlso (CStr(CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QV, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Q, "Frame", "Other Jamb Extension Width"))) = "9 1/4"" (Extended to Interior)")) OrElse ( _
		((System.Convert.ToBoolean((CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_JambWidthAnswer", RuleVariableTypes.QV, winProps.QV6_Frame_JambWidthAnswer, RuleSections.Q, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)")) AndAlso (System.Convert.ToBoolean((CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QV, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Q, "Frame", "Other Jamb Extension Width")) = "Custom")))) AndAlso (CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.QV, winProps.QV5_Frame_CustomJambOverallWidthFloatValue, RuleSections.Q, "Frame", "Custom Jamb Overall Width"))) > 8.25)) AndAlso ((CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.QV, winProps.QV5_Frame_CustomJambOverallWidthFloatValue, RuleSections.Q, "Frame", "Custom Jamb Overall Width"))) <= 9.25)))) Then
			oVal = "B9.25"
			rc = rc & oVal
			Me.AddHistoryLogEntryStandardValueRule(88695, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartID, "B9.25")
		End If
        
		oRule.SetMainProperties(88696, 0, 0, 549, 0, 0)
		' B9.75 covers Other with the 9 3/4" extension, or Other and Custom in (9.25, 9.75]. The
		' upper bound is 9.75 because the caller sends larger Custom widths to
		' GetWindowPartIDValue_Case549_R89450 instead.
		If ((System.Convert.ToBoolean((CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_JambWidthAnswer", RuleVariableTypes.QV, winProps.QV6_Frame_JambWidthAnswer, RuleSections.Q, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)")) AndAlso (CStr(CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QV, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Q, "Frame", "Other Jamb Extension Width"))) = "9 3/4"" (Extended to Interior)")) OrElse ( _
		((System.Convert.ToBoolean((CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_JambWidthAnswer", RuleVariableTypes.QV, winProps.QV6_Frame_JambWidthAnswer, RuleSections.Q, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)")) AndAlso (System.Convert.ToBoolean((CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.QV, winProps.QV4_Frame_OtherJambExtensionWidthAnswer, RuleSections.Q, "Frame", "Other Jamb Extension Width")) = "Custom")))) AndAlso (CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.QV, winProps.QV5_Frame_CustomJambOverallWidthFloatValue, RuleSections.Q, "Frame", "Custom Jamb Overall Width"))) > 9.25)) AndAlso ((CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.QV, winProps.QV5_Frame_CustomJambOverallWidthFloatValue, RuleSections.Q, "Frame", "Custom Jamb Overall Width"))) <= 9.75)))) Then
			oVal = "B9.75"
			rc = rc & oVal
			Me.AddHistoryLogEntryStandardValueRule(88696, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.StandardValue, BomHistoryTargets.PartID, "B9.75")
		End If

    ' The three blocks test disjoint cases, so rc comes back with at most one suffix added.
    Return rc

	End Function
End Class
