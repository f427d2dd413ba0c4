' Builds part ID strings for two window part-number cases by testing frame jamb answers against an
' ordered list of rules and then adding a prefix. Each rule method points one shared BOMRule at a
' rule number and reads jamb-width answers through CSRuleVariableValue. On a match it overwrites
' the running code and writes a history entry under the same rule number. The width bands are
' half-open and do not overlap, so at most one numeric code remains before a prefix is always
' prepended and logged. The 578 entry point fills the BOMRule with the window, its wrapping and
' its grille app, loads the 578 property set, and picks one of two rule methods by series ID.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient

Imports WeltaRia
Imports ZALDETIA.DataServices.DataAccess.DatabaseObjects
Imports WeltaRia.database_objects

Imports ZALDETIA.BusinessLayer.Calculations
Imports ZALDETIA.Debugging.ClassTimingDebug
Imports WeltaRia.CommonToolsCollection

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Window Methods"
#Region "Awn WNPC = 579 (Jamb Extension) Methods"

#Region "WNPC 579 Eng. Match collection for BOM Value - RH__WVIC"
    ''' <summary>
    ''' Runs the four width rules for case 579 in order, then prepends the prefix. rc is passed
    ''' ByVal, so each assignment changes only the local copy that is returned. If no rule matches,
    ''' the result is the prefix followed by whatever rc came in with. Example: a Custom answer with
    ''' an overall width of 12.0 fails the &lt; 11.625 test, passes 11.625 &lt;= 12.0 &lt; 12.625,
    ''' sets rc to "10" and returns "RH__WVIC10".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case579_R89360(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
                                    ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC579) As String

        ' Initialize variable used to determine if a match was found
        Dim bMatchFound As Boolean = False
        ' Scratch holder for each rule's output; rc, not this variable, carries the result from
        ' one rule to the next and back to the caller.
        Dim sActualValue As String = String.Empty

        ' Comment: 2 1/8 inch Jamb Extension (sum of jambs 4 1/4")
        oRule.SetMainProperties(82531, 0, 0, 579, 0, 0)
        ' Code 9 has two routes. The first is a Custom extension answer with an overall width
        ' under 11.625. The second is any extension answer other than Custom or Unanswered, in
        ' which case the width is never read. Both routes need the Jamb Extension Included
        ' jamb-width answer. Because AndAlso short-circuits, CDbl converts the width only after
        ' the Custom text test has passed.
        bMatchFound = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", _
            RuleVariableTypes.GlassTransomColumnBomData, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", _
            RuleVariableTypes.GlassTransomColumnBomData, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "Custom" _
            AndAlso CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", _
            RuleVariableTypes.GlassTransomColumnBomData, CStr(winProps.QV4_Frame_CustomJambOverallWidthFloatValue), RuleSections.Frame, "Frame", "Custom Jamb Overall Width"))) < 11.625) _
            OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", _
            RuleVariableTypes.GlassTransomColumnBomData, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", _
            RuleVariableTypes.GlassTransomColumnBomData, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) <> "Custom" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", _
            RuleVariableTypes.GlassTransomColumnBomData, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) <> "Unanswered")

        ' A match overwrites rc rather than appending to it, so a later matching rule would
        ' replace an earlier code. The bands below do not overlap, which keeps the result to a
        ' single code.
        If bMatchFound = True Then
            sActualValue = "9"
            rc = sActualValue
            ' The history entry reuses the rule number just given to SetMainProperties and logs
            ' the assigned code as text.
            Me.AddHistoryLogEntryStandardValueRule(82531, rc, AssemblyID, -1, PartID, -1, _
                BomHistoryActions.Assigned, BomHistoryTargets.Part, "9")
        Else
        End If
        ' End Comment: 2 1/8 inch Jamb Extension (sum of jambs 4 1/4")

        ' Comment: 2 1/4 inch Jamb Extension (sum of jambs 4 1/2")
        oRule.SetMainProperties(82532, 0, 0, 579, 0, 0)
        ' Band for code 10 is Custom with 11.625 <= width < 12.625. The inclusive lower bound
        ' meets the exclusive upper bound of the code 9 rule, so a width of exactly 11.625 lands
        ' here and not in the 9 band. The width is read and converted once for each bound.
        bMatchFound = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", _
            RuleVariableTypes.GlassTransomColumnBomData, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", _
            RuleVariableTypes.GlassTransomColumnBomData, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "Custom" _
            AndAlso CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", _
            RuleVariableTypes.GlassTransomColumnBomData, CStr(winProps.QV4_Frame_CustomJambOverallWidthFloatValue), RuleSections.Frame, "Frame", "Custom Jamb Overall Width"))) >= 11.625 _
            AndAlso CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", _
            RuleVariableTypes.GlassTransomColumnBomData, CStr(winProps.QV4_Frame_CustomJambOverallWidthFloatValue), RuleSections.Frame, "Frame", "Custom Jamb Overall Width"))) < 12.625

        If bMatchFound = True Then
            sActualValue = "10"
            rc = sActualValue
            Me.AddHistoryLogEntryStandardValueRule(82532, rc, AssemblyID, -1, PartID, -1, _
                BomHistoryActions.Assigned, BomHistoryTargets.Part, "10")
        Else
        End If
        ' End Comment: 2 1/4 inch Jamb Extension (sum of jambs 4 1/2")

        ' Comment: 2 1/2 inch Jamb Extension (sum of jambs 5")
        oRule.SetMainProperties(82533, 0, 0, 579, 0, 0)
        ' Band for code 11 is 12.625 <= width < 14.625; for example, 13.0 gives "11". A width of
        ' exactly 14.625 falls through to the next rule.
        bMatchFound = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", _
            RuleVariableTypes.GlassTransomColumnBomData, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", _
            RuleVariableTypes.GlassTransomColumnBomData, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "Custom" _
            AndAlso CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", _
            RuleVariableTypes.GlassTransomColumnBomData, CStr(winProps.QV4_Frame_CustomJambOverallWidthFloatValue), RuleSections.Frame, "Frame", "Custom Jamb Overall Width"))) >= 12.625 _
            AndAlso CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", _
            RuleVariableTypes.GlassTransomColumnBomData, CStr(winProps.QV4_Frame_CustomJambOverallWidthFloatValue), RuleSections.Frame, "Frame", "Custom Jamb Overall Width"))) < 14.625

        If bMatchFound = True Then
            sActualValue = "11"
            rc = sActualValue
            Me.AddHistoryLogEntryStandardValueRule(82533, rc, AssemblyID, -1, PartID, -1, _
                BomHistoryActions.Assigned, BomHistoryTargets.Part, "11")
        Else
        End If
        ' End Comment: 2 1/2 inch Jamb Extension (sum of jambs 5")

        ' Comment: 2 7/8 inch Jamb Extension (sum of jambs 5 3/4")
        oRule.SetMainProperties(82534, 0, 0, 579, 0, 0)
        ' Open-ended top band: any Custom width of 14.625 or more gives code 13. None of these
        ' rules produces code 12.
        bMatchFound = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", _
            RuleVariableTypes.GlassTransomColumnBomData, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", _
            RuleVariableTypes.GlassTransomColumnBomData, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "Custom" _
            AndAlso CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", _
            RuleVariableTypes.GlassTransomColumnBomData, CStr(winProps.QV4_Frame_CustomJambOverallWidthFloatValue), RuleSections.Frame, "Frame", "Custom Jamb Overall Width"))) >= 14.625

        If bMatchFound = True Then
            sActualValue = "13"
            rc = sActualValue
            Me.AddHistoryLogEntryStandardValueRule(82534, rc, AssemblyID, -1, PartID, -1, _
                BomHistoryActions.Assigned, BomHistoryTargets.Part, "13")
        Else
        End If
        ' End Comment: 2 7/8 inch Jamb Extension (sum of jambs 5 3/4")

        ' Comment: Assign Prefix
        bMatchFound = True
        ' The flag is forced True, so the prefix is added on every call. This includes calls where
        ' no width rule matched and rc still holds its incoming value.
        If bMatchFound = True Then
            sActualValue = "RH__WVIC"
            ' Concatenation puts the prefix in front of the numeric code, for example "RH__WVIC" +
            ' "11" = "RH__WVIC11". The history entry then logs the combined string as the value
            ' and the prefix alone as the last argument, under its own rule number 82535.
            rc = sActualValue + rc
            Me.AddHistoryLogEntryStandardValueRule(82535, rc, AssemblyID, -1, PartID, -1, _
                BomHistoryActions.PrefixAssigned, BomHistoryTargets.Part, "RH__WVIC")
        Else
        End If
        ' End Comment: Assign Prefix
        ' End Library Value 

        Return rc
    End Function
#End Region

#End Region 'Awn WNPC = 579 (Jamb Extension) Methods

#Region "Awn WNPC = 578 (Jamb Kickout) Methods"

#Region "WNPC 578 Part ID collection for BOM Value - RV__WVIC"
    ''' <summary>
    ''' Entry point for case 578. It prepares the rule context from the source window, hands an
    ''' empty rc to exactly one rule method chosen by series ID, and returns that method's result
    ''' unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case578(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        ' Initialize return value
        Dim rc As String = String.Empty

        ' Initialize variable for the Parent Window class
        Dim awn As WeltaRia.AWindow = SourceWindow

        ' Initialize variable for the Parent Wrapping Class
        Dim wr As WeltaRia.MIREVELWrapping = Nothing

        ' Initialize variable for the Parent GAP Class
        Dim gap As WeltaRia.AGrilleApp = Nothing

        ' Load window specific properties for this 
        ' based on criteria similar to VBA Form Property
        wr = awn.ParentWrapping
        gap = awn.Grilleapp

        ' Instantiate and load BOM Entry Rule class
        Dim oRule As NonCS_BillOfMaterials.BOMRule = New NonCS_BillOfMaterials.BOMRule()
        ' The window, wrapping and grille app are set once here. The rule methods only call
        ' SetMainProperties on this same oRule and never reassign these three, so they stay in
        ' place for every rule evaluated in the chosen method.
        oRule.Window = awn
        oRule.Wrapping = wr
        oRule.GrilleApp = gap

        ' Instantiate Window Variance defined Class
        Dim winProps As New WindowInfo_WNPC578(awn)

        ' External Code

        ' End External Code


        Select Case True
            ' Select Case True runs the first Case whose expression is True. The two conditions
            ' are exact complements over series IDs 21 to 24, so exactly one branch runs. For
            ' example, series 20 takes this branch and series 22 takes the next.
            Case winProps.iSeriesID <> 21 AndAlso winProps.iSeriesID <> 22 AndAlso winProps.iSeriesID <> 23 AndAlso winProps.iSeriesID <> 24
                rc = GetWindowPartIDValue_Case578_R89372(AssemblyID, PartID, rc, oRule, winProps)

            ' Series 21, 22, 23 and 24 use a separate rule set; rc is still the empty string when
            ' it is passed in.
            Case winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24
                rc = GetWindowPartIDValue_Case578_R89374(AssemblyID, PartID, rc, oRule, winProps)

        End Select

        ' In the case of WNPC 578, there is no bottom/default case

        Return rc
    End Function
#End Region

#End Region 'Awn WNPC = 578 (Jamb Kickout) Methods

#Region "WNPC 578 Eng. Match collection for BOM Value - RV__WVIC"
    ''' <summary>
    ''' Same structure and thresholds as the case 579 rule method, but with rule numbers 82536 to
    ''' 82540 and the RV__WVIC prefix. When called from the case 578 entry point, rc arrives empty,
    ''' so a call with no match returns just "RV__WVIC".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case578_R89372(ByVal AssemblyID As Integer, ByVal PartID As Integer, _
                                    ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC578) As String

        ' Initialize variable used to determine if a match was found
        Dim bMatchFound As Boolean = False
        ' Holds only the latest rule's literal output before it is copied into rc.
        Dim sActualValue As String = String.Empty

        ' Comment: 2 inch Jamb Kickout (sum of jambs 4 3/8")
        oRule.SetMainProperties(82536, 0, 0, 578, 0, 0)
        ' Code 9 again covers Custom widths below 11.625 plus every non-Custom extension answer
        ' except Unanswered. An Unanswered extension width, or any jamb-width answer other than
        ' Jamb Extension Included, leaves rc unchanged for this rule.
        bMatchFound = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", _
            RuleVariableTypes.GlassTransomColumnBomData, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", _
            RuleVariableTypes.GlassTransomColumnBomData, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "Custom" _
            AndAlso CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", _
            RuleVariableTypes.GlassTransomColumnBomData, CStr(winProps.QV4_Frame_CustomJambOverallWidthFloatValue), RuleSections.Frame, "Frame", "Custom Jamb Overall Width"))) < 11.625) _
            OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", _
            RuleVariableTypes.GlassTransomColumnBomData, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", _
            RuleVariableTypes.GlassTransomColumnBomData, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) <> "Custom" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", _
            RuleVariableTypes.GlassTransomColumnBomData, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) <> "Unanswered")

        If bMatchFound = True Then
            sActualValue = "9"
            rc = sActualValue
            Me.AddHistoryLogEntryStandardValueRule(82536, rc, AssemblyID, -1, PartID, -1, _
                BomHistoryActions.Assigned, BomHistoryTargets.Part, "9")
        Else
        End If
        ' End Comment: 2 inch Jamb Kickout (sum of jambs 4 3/8")

        ' Comment: 2 1/8 inch Jamb Kickout (sum of jambs 4 1/2")
        oRule.SetMainProperties(82537, 0, 0, 578, 0, 0)
        ' Code 10 applies to Custom widths from 11.625 up to but not including 12.625. For
        ' example, 12.5 matches, while 12.625 moves on to the next band.
        bMatchFound = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", _
            RuleVariableTypes.GlassTransomColumnBomData, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", _
            RuleVariableTypes.GlassTransomColumnBomData, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "Custom" _
            AndAlso CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", _
            RuleVariableTypes.GlassTransomColumnBomData, CStr(winProps.QV4_Frame_CustomJambOverallWidthFloatValue), RuleSections.Frame, "Frame", "Custom Jamb Overall Width"))) >= 11.625 _
            AndAlso CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", _
            RuleVariableTypes.GlassTransomColumnBomData, CStr(winProps.QV4_Frame_CustomJambOverallWidthFloatValue), RuleSections.Frame, "Frame", "Custom Jamb Overall Width"))) < 12.625

        If bMatchFound = True Then
            sActualValue = "10"
            rc = sActualValue
            Me.AddHistoryLogEntryStandardValueRule(82537, rc, AssemblyID, -1, PartID, -1, _
                BomHistoryActions.Assigned, BomHistoryTargets.Part, "10")
        Else
        End If
        ' End Comment: 2 1/8 inch Jamb Kickout (sum of jambs 4 1/2")

        ' Comment: 2 1/4 inch Jamb Kickout (sum of jambs 4 5/8")
        oRule.SetMainProperties(82538, 0, 0, 578, 0, 0)
        ' Code 11 applies to Custom widths from 12.625 up to but not including 14.625. The labels
        ' name kickout sizes, but the thresholds and output codes match the case 579 extension
        ' rules exactly.
        bMatchFound = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", _
            RuleVariableTypes.GlassTransomColumnBomData, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", _
            RuleVariableTypes.GlassTransomColumnBomData, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "Custom" _
            AndAlso CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", _
            RuleVariableTypes.GlassTransomColumnBomData, CStr(winProps.QV4_Frame_CustomJambOverallWidthFloatValue), RuleSections.Frame, "Frame", "Custom Jamb Overall Width"))) >= 12.625 _
            AndAlso CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", _
            RuleVariableTypes.GlassTransomColumnBomData, CStr(winProps.QV4_Frame_CustomJambOverallWidthFloatValue), RuleSections.Frame, "Frame", "Custom Jamb Overall Width"))) < 14.625

        If bMatchFound = True Then
            sActualValue = "11"
            rc = sActualValue
            Me.AddHistoryLogEntryStandardValueRule(82538, rc, AssemblyID, -1, PartID, -1, _
                BomHistoryActions.Assigned, BomHistoryTargets.Part, "11")
        Else
        End If
        ' End Comment: 2 1/4 inch Jamb Kickout (sum of jambs 4 5/8")

        ' Comment: 2 3/8 inch Jamb Kickout (sum of jambs 4 3/4")
        oRule.SetMainProperties(82539, 0, 0, 578, 0, 0)
        ' Any Custom width of 14.625 or more yields 13. Together with the three bands above, this
        ' splits every Custom width into exactly one of four codes.
        bMatchFound = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", _
            RuleVariableTypes.GlassTransomColumnBomData, winProps.QV2_Frame_JambWidthAnswer, RuleSections.Frame, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", _
            RuleVariableTypes.GlassTransomColumnBomData, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, RuleSections.Frame, "Frame", "Other Jamb Extension Width")) = "Custom" _
            AndAlso CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", _
            RuleVariableTypes.GlassTransomColumnBomData, CStr(winProps.QV4_Frame_CustomJambOverallWidthFloatValue), RuleSections.Frame, "Frame", "Custom Jamb Overall Width"))) >= 14.625

        If bMatchFound = True Then
            sActualValue = "13"
            rc = sActualValue
            Me.AddHistoryLogEntryStandardValueRule(82539, rc, AssemblyID, -1, PartID, -1, _
                BomHistoryActions.Assigned, BomHistoryTargets.Part, "13")
        Else
        End If
        ' End Comment: 2 3/8 inch Jamb Kickout (sum of jambs 4 3/4")

        ' Comment: Assign Prefix
        bMatchFound = True
        ' Forced match: the prefix is always prepended and logged under rule 82540, whether or not
        ' a width rule fired.
        If bMatchFound = True Then
            sActualValue = "RV__WVIC"
            ' Example: a Custom width of 13.0 leaves rc as "11", giving "RV__WVIC11". If no rule
            ' matched and the incoming rc was empty, the result is "RV__WVIC" alone.
            rc = sActualValue + rc
            Me.AddHistoryLogEntryStandardValueRule(82540, rc, AssemblyID, -1, PartID, -1, _
                BomHistoryActions.PrefixAssigned, BomHistoryTargets.Part, "RV__WVIC")
        Else
        End If
        ' End Comment: Assign Prefix
        ' End Library Value 

        Return rc
    End Function
#End Region

#End Region

End Class
