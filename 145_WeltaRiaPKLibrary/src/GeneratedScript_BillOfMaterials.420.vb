' Builds bill-of-materials part code strings for window part cases 484, 486 and 487. Each code is
' made by joining fixed text and values looked up from attribute tables, chosen by the window's
' configuration answers and its series. The case entry functions wrap the window, its parent
' wrapping and its grille app in a BOMRule, build a case-specific WindowInfo, and then dispatch on
' iSeriesID. Every step function takes the current code by value as rc, may replace it, prefix it
' or append to it, and returns the new string, which the caller must assign back. Each change is
' logged with its rule number and the code as it stands after that change.
Option Strict Off
Option Explicit On

Imports ZALDETIA.DataLayer
Imports ZALDETIA.Foundation.Utilities

Imports WeltaRia


Partial Public Class GeneratedScript_BillOfMaterials
	Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Starts a new code and ignores the incoming rc: "A___", then the base color code from table
    ''' 450, then "VIC", then at most one jamb width suffix. The width tests compare the answer text
    ''' exactly, so the suffix branches never overlap. For example, Jamb Width 6 5/8" gives "A___" +
    ''' color code + "VIC" + "6.625". If no branch matches, as with a Custom extension of 9.75 or
    ''' less, no suffix is added.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case486_R88467(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC486) As String
        Dim sResult As String
        Dim sTable As [String] = [String].Empty
        Dim sValue As [String] = ""
        Dim boolSegPassed As Boolean
        ' Because boolSegPassed starts True, the opening block always runs. The same variable is
        ' reused below as the guard for each separate suffix branch.
        boolSegPassed = True

        If boolSegPassed Then
            sValue = "A___"
            rc = sValue
            ' This is logged as StandardValue rather than an append because this step replaces rc
            ' instead of extending it.
            AddHistoryLogEntryStandardValueRule(88466, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValue, NonCS_BillOfMaterials.BomHistoryTargets.MaterialListPart, "A___")

            ' The fourth argument is the part case number 486. The rule number set here is the
            ' same one passed to the history entry for this lookup step.
            oRule.SetMainProperties(88468, 0, 0, 486, 0, 0)
            ' The table number 450 given here must match the "450" key passed to LookupAttribute
            ' two lines down. Change the two together.
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            ' The Base Color answer text is the lookup key. Whatever LookupAttribute returns,
            ' including an empty string, is appended unchanged.
            sResult = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.SubSection, "Base Color", "Base Color"))
            sTable = DataAccess.LookupAttribute(sResult, String.Empty, String.Empty, "450")

            ' After this step, rc is "A___" followed by the color code.
            rc = rc + sTable
            AddHistoryLogEntryLookupTableRule(88468, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendStandardValue, NonCS_BillOfMaterials.BomHistoryTargets.MaterialListPart, "Slider PVC Base Color Code")


            sValue = "VIC"
            rc = rc + sValue
            AddHistoryLogEntryStandardValueRule(88469, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendStandardValue, NonCS_BillOfMaterials.BomHistoryTargets.MaterialListPart, "VIC")


        End If

        ' Each suffix rule sets its own number on oRule before its answers are read. That number
        ' matches the one its history entry logs.
        oRule.SetMainProperties(88470, 0, 0, 486, 0, 0)

        ' In VB, the doubled quote inside the literal stands for a single inch mark, so the answer
        ' must read exactly 5 3/8" to match.
        boolSegPassed = CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Section, "Frame", "Jamb Width")) = "5 3/8"""

        If boolSegPassed Then
            sValue = "5.5"
            rc = rc + sValue
            AddHistoryLogEntryStandardValueRule(88470, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendStandardValue, NonCS_BillOfMaterials.BomHistoryTargets.MaterialListPart, "5.5")


        End If

        oRule.SetMainProperties(88471, 0, 0, 486, 0, 0)

        boolSegPassed = CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Section, "Frame", "Jamb Width")) = "6 5/8"""

        If boolSegPassed Then
            sValue = "6.625"
            rc = rc + sValue
            AddHistoryLogEntryStandardValueRule(88471, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendStandardValue, NonCS_BillOfMaterials.BomHistoryTargets.MaterialListPart, "6.625")


        End If

        oRule.SetMainProperties(88472, 0, 0, 486, 0, 0)

        ' This is the first form of rule 88472: the standard 7 1/4" jamb answer with its full
        ' wording.
        boolSegPassed = CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Section, "Frame", "Jamb Width")) = "7 1/4"" (Standard Jamb Width - No Extension)"

        ' The second form is tried only when the first fails: an Other jamb with a Custom
        ' extension whose overall width is over 9.75. AndAlso short-circuits, so CDbl runs only
        ' after both text tests pass. A value CDbl cannot convert raises an exception. A custom
        ' width of 10 appends "7.25"; a width of 9.75 appends nothing here.
        If Not (boolSegPassed) Then
            boolSegPassed = CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Section, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Section, "Frame", "Other Jamb Extension Width")) = "Custom" AndAlso CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.SubSectionAnswerText, CStr(winProps.QV6_Frame_CustomJambOverallWidthFloatValue), RuleSections.Section, "Frame", "Custom Jamb Overall Width"))) > 9.75

        End If

        If boolSegPassed Then
            sValue = "7.25"
            rc = rc + sValue
            AddHistoryLogEntryStandardValueRule(88472, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendStandardValue, NonCS_BillOfMaterials.BomHistoryTargets.MaterialListPart, "7.25")


        End If

        oRule.SetMainProperties(88806, 0, 0, 486, 0, 0)

        ' Rules 88806 to 88808 each need the Other jamb answer plus one exact extension answer. So
        ' at most one of them matches, and none matches a Custom extension.
        boolSegPassed = CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Section, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Section, "Frame", "Other Jamb Extension Width")) = "8 1/4"" (Extended to Interior)"

        If boolSegPassed Then
            sValue = "8.25"
            rc = rc + sValue
            AddHistoryLogEntryStandardValueRule(88806, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendStandardValue, NonCS_BillOfMaterials.BomHistoryTargets.MaterialListPart, "8.25")


        End If

        oRule.SetMainProperties(88807, 0, 0, 486, 0, 0)

        boolSegPassed = CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Section, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Section, "Frame", "Other Jamb Extension Width")) = "9 1/4"" (Extended to Interior)"

        If boolSegPassed Then
            sValue = "9.25"
            rc = rc + sValue
            AddHistoryLogEntryStandardValueRule(88807, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendStandardValue, NonCS_BillOfMaterials.BomHistoryTargets.MaterialListPart, "9.25")


        End If

        oRule.SetMainProperties(88808, 0, 0, 486, 0, 0)

        boolSegPassed = CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Section, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Section, "Frame", "Other Jamb Extension Width")) = "9 3/4"" (Extended to Interior)"

        If boolSegPassed Then
            sValue = "9.75"
            rc = rc + sValue
            AddHistoryLogEntryStandardValueRule(88808, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendStandardValue, NonCS_BillOfMaterials.BomHistoryTargets.MaterialListPart, "9.75")


        End If

        ' rc now holds the complete case 486 code, with at most one width suffix.
        Return rc
    End Function


    ''' <summary>
    ''' Entry point for case 487. It fills oRule with the window, its parent wrapping and its grille
    ''' app, and reads the answers through WindowInfo_WNPC487. It builds "AA__" + base color code
    ''' (table 450) + "VIC" + jamb depth code (table 454). For series 1, that result is then handed
    ''' to GetWindowPartIDValue_Case487_R69925.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case487(ByVal SourceWindow As ParadigmPlus.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As [String] = [String].Empty
        Dim oWin As ParadigmPlus.AWindow = SourceWindow
        Dim oWrap As ParadigmPlus.MIREVELWrapping = Nothing
        Dim oGrille As ParadigmPlus.AGrilleApp = Nothing

        oWrap = oWin.ParentWrapping

        oGrille = oWin.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrille


        Dim sResult As [String]
        Dim sTable As [String] = [String].Empty
        Dim sValue As [String] = ""
        Dim boolSegPassed As Boolean
        ' winProps is built once from the window, and every answer read below comes from it.
        Dim winProps As New WindowInfo_WNPC487(oWin)
        boolSegPassed = True

        If boolSegPassed Then
            sValue = "AA__"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(69244, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValue, NonCS_BillOfMaterials.BomHistoryTargets.MaterialListPart, "AA__")

            oRule.SetMainProperties(69245, 0, 0, 487, 0, 0)
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            sResult = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.SubSection, "Base Color", "Base Color"))
            sTable = DataAccess.LookupAttribute(sResult, String.Empty, String.Empty, "450")

            rc = rc + sTable
            AddHistoryLogEntryLookupTableRule(69245, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendStandardValue, NonCS_BillOfMaterials.BomHistoryTargets.MaterialListPart, "Slider PVC Base Color Code")


            sValue = "VIC"
            rc = rc + sValue
            AddHistoryLogEntryStandardValueRule(69246, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendStandardValue, NonCS_BillOfMaterials.BomHistoryTargets.MaterialListPart, "VIC")


            ' The rule number is switched to 69247 before the depth answer is read, matching the
            ' history entry that follows. The table number 454 must match the "454" key passed to
            ' LookupAttribute.
            oRule.SetMainProperties(69247, 0, 0, 487, 0, 0)
            oRule.SetLookupProperties(390, 454, "Frame Jamb Depth Code (Slider)")
            sResult = CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_BaseJambDepthAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV4_Frame_BaseJambDepthAnswer, RuleSections.SubSection, "Frame", "Base Jamb Depth"))
            sTable = DataAccess.LookupAttribute(sResult, String.Empty, String.Empty, "454")

            rc = rc + sTable
            AddHistoryLogEntryLookupTableRule(69247, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendStandardValue, NonCS_BillOfMaterials.BomHistoryTargets.MaterialListPart, "Frame Jamb Depth Code (Slider)")


        End If
        ' Series 1 is the only series sent on to GetWindowPartIDValue_Case487_R69925. That
        ' function replaces the code built above, so for series 1 the returned value is
        ' "TH__WVIBC".
        boolSegPassed = (winProps.iSeriesID = 1)

        If boolSegPassed Then
            rc = GetWindowPartIDValue_Case487_R69925(AssemblyID, PartID, rc, oRule, winProps)
        End If
        Return rc
    End Function


    ''' <summary>
    ''' Ignores the incoming rc: it sets "TH__", then appends "WVIBC", logging each step. It does
    ''' not read oRule or winProps.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case487_R69925(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC487) As String

        Dim sValue As [String] = [String].Empty
        Dim boolSegPassed As Boolean
        boolSegPassed = True

        If boolSegPassed Then
            sValue = "TH__"
            rc = sValue
            AddHistoryLogEntryStandardValueRule(69923, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValue, NonCS_BillOfMaterials.BomHistoryTargets.MaterialListPart, "TH__")


            sValue = "WVIBC"
            rc = rc + sValue
            AddHistoryLogEntryStandardValueRule(69926, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendStandardValue, NonCS_BillOfMaterials.BomHistoryTargets.MaterialListPart, "WVIBC")


        End If
        Return rc
    End Function


    ''' <summary>
    ''' Entry point for case 484. The setup matches case 487, but there is no fixed opening segment:
    ''' rc starts empty, and the whole code comes from one of two series branches.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case484(ByVal SourceWindow As ParadigmPlus.AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim rc As [String] = [String].Empty
        Dim oWin As ParadigmPlus.AWindow = SourceWindow
        Dim oWrap As ParadigmPlus.MIREVELWrapping = Nothing
        Dim oGrille As ParadigmPlus.AGrilleApp = Nothing

        oWrap = oWin.ParentWrapping

        oGrille = oWin.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oGrille


        Dim boolSegPassed As Boolean
        Dim winProps As New WindowInfo_WNPC484(oWin)
        ' The two tests are exact opposites, so exactly one branch runs. Series 1 goes to
        ' GetWindowPartIDValue_Case484_R85857, and every other series goes to
        ' GetWindowPartIDValue_Case484_R85853.
        boolSegPassed = (winProps.iSeriesID <> 1)

        If boolSegPassed Then
            rc = GetWindowPartIDValue_Case484_R85853(AssemblyID, PartID, rc, oRule, winProps)
        End If
        boolSegPassed = (winProps.iSeriesID = 1)

        If boolSegPassed Then
            rc = GetWindowPartIDValue_Case484_R85857(AssemblyID, PartID, rc, oRule, winProps)
        End If
        Return rc
    End Function


    ''' <summary>
    ''' Splits the windows that are not series 1 once more. Series 21 to 24 go to
    ''' GetWindowPartIDValue_Case484_R88753, and all other series go to
    ''' GetWindowPartIDValue_Case484_R88751.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case484_R85853(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC484) As String


        Dim boolSegPassed As Boolean
        ' Each line ANDs in one more inequality, so the result is True only when iSeriesID is none
        ' of 21, 22, 23 or 24. For example, 22 turns False at the second line and stays False.
        boolSegPassed = (winProps.iSeriesID <> 21)
        boolSegPassed = (boolSegPassed AndAlso winProps.iSeriesID <> 22)
        boolSegPassed = (boolSegPassed AndAlso winProps.iSeriesID <> 23)
        boolSegPassed = (boolSegPassed AndAlso winProps.iSeriesID <> 24)

        If boolSegPassed Then
            rc = GetWindowPartIDValue_Case484_R88751(AssemblyID, PartID, rc, oRule, winProps)
        End If
        ' The same four series are joined with OrElse here, which is the exact opposite of the
        ' test above. So only one of the two calls runs.
        boolSegPassed = (winProps.iSeriesID = 21)
        boolSegPassed = (boolSegPassed OrElse winProps.iSeriesID = 22)
        boolSegPassed = (boolSegPassed OrElse winProps.iSeriesID = 23)
        boolSegPassed = (boolSegPassed OrElse winProps.iSeriesID = 24)

        If boolSegPassed Then
            rc = GetWindowPartIDValue_Case484_R88753(AssemblyID, PartID, rc, oRule, winProps)
        End If
        Return rc
    End Function


    ''' <summary>
    ''' Builds the main case 484 code: the base color code from table 450, an "RH__" prefix and a P
    ''' or V width letter, then "IC". After that it may add a jamb depth code through
    ''' GetWindowPartIDValue_Case484_R85848, or a further segment through
    ''' GetWindowPartIDValue_Case484_R85852.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case484_R88751(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC484) As String

        Dim sResult As [String]
        Dim sTable As [String] = [String].Empty
        Dim sValue As [String] = ""

        oRule.SetMainProperties(86880, 0, 0, 484, 0, 0)
        Dim boolSegPassed As Boolean
        boolSegPassed = True

        If boolSegPassed Then
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            sResult = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.SubSection, "Base Color", "Base Color"))
            sTable = DataAccess.LookupAttribute(sResult, String.Empty, String.Empty, "450")

            ' The lookup result replaces rc rather than being appended, which is why the log entry
            ' uses StandardValue. When called from the case 484 entry point, rc is still empty at
            ' this point.
            rc = sTable
            AddHistoryLogEntryLookupTableRule(86880, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.StandardValue, NonCS_BillOfMaterials.BomHistoryTargets.MaterialListPart, "Slider PVC Base Color Code")


        End If

        ' Widths of 94.25 or less take the P branch, and wider frames take the V branch. Both
        ' branches put "RH__" in front of the color code already in rc.
        boolSegPassed = winProps.DV3_FrameWidthValue <= 94.25

        If boolSegPassed Then
            rc = GetWindowPartIDValue_Case484_R86882(AssemblyID, PartID, rc, oRule, winProps)
        End If

        boolSegPassed = winProps.DV3_FrameWidthValue > 94.25

        If boolSegPassed Then
            rc = GetWindowPartIDValue_Case484_R86884(AssemblyID, PartID, rc, oRule, winProps)
        End If


        ' This block always runs. After it, rc reads "RH__" + color code + "P" or "V" + "IC".
        boolSegPassed = True

        If boolSegPassed Then
            sValue = "IC"
            rc = rc + sValue
            AddHistoryLogEntryStandardValueRule(86698, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendStandardValue, NonCS_BillOfMaterials.BomHistoryTargets.MaterialListPart, "IC")


        End If

        ' Unlike the other rule settings in this file, the fourth argument here is 0 rather than
        ' the case number 484.
        oRule.SetMainProperties(85848, 0, 0, 0, 0, 0)

        ' Rule 85848 passes in three situations: Jamb Width is answered and is not Other; or it is
        ' Other with a 10", 10 1/4" or 10 1/2" extension; or it is Other with a Custom extension
        ' over 9.75. In each OrElse line, AndAlso binds tighter, so each added clause is a
        ' complete pair of tests. The 10 1/2" text has no parentheses and must match exactly as
        ' written.
        boolSegPassed = CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_JambWidthAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV5_Frame_JambWidthAnswer, RuleSections.Section, "Frame", "Jamb Width")) <> "Unanswered"
        boolSegPassed = (boolSegPassed AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_JambWidthAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV5_Frame_JambWidthAnswer, RuleSections.Section, "Frame", "Jamb Width")) <> "Other (Jamb Extension Included)")
        boolSegPassed = (boolSegPassed OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_JambWidthAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV5_Frame_JambWidthAnswer, RuleSections.Section, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV6_Frame_OtherJambExtensionWidthAnswer, RuleSections.Section, "Frame", "Other Jamb Extension Width")) = "10"" (Extended to Interior)")
        boolSegPassed = (boolSegPassed OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_JambWidthAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV5_Frame_JambWidthAnswer, RuleSections.Section, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV6_Frame_OtherJambExtensionWidthAnswer, RuleSections.Section, "Frame", "Other Jamb Extension Width")) = "10 1/4"" (Extended to Interior)")
        boolSegPassed = (boolSegPassed OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_JambWidthAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV5_Frame_JambWidthAnswer, RuleSections.Section, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV6_Frame_OtherJambExtensionWidthAnswer, RuleSections.Section, "Frame", "Other Jamb Extension Width")) = "10 1/2"" Extended to Interior")
        ' CDbl is reached only for the Other-plus-Custom case, because AndAlso stops evaluating at
        ' the first failed text test.
        boolSegPassed = (boolSegPassed OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_JambWidthAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV5_Frame_JambWidthAnswer, RuleSections.Section, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV6_Frame_OtherJambExtensionWidthAnswer, RuleSections.Section, "Frame", "Other Jamb Extension Width")) = "Custom") AndAlso CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.SubSectionAnswerText, CStr(winProps.QV7_Frame_CustomJambOverallWidthFloatValue), RuleSections.Section, "Frame", "Custom Jamb Overall Width"))) > 9.75)

        If boolSegPassed Then
            rc = GetWindowPartIDValue_Case484_R85848(AssemblyID, PartID, rc, oRule, winProps)
        End If

        ' Rule 85852 covers the remaining Other answers: any extension other than the three fixed
        ' 10-inch answers and Custom, or Custom with an overall width of 9.75 or less. Checked
        ' case by case, this condition and rule 85848's never both pass. An unanswered Jamb Width
        ' passes neither.
        oRule.SetMainProperties(85852, 0, 0, 0, 0, 0)

        boolSegPassed = CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_JambWidthAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV5_Frame_JambWidthAnswer, RuleSections.Section, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV6_Frame_OtherJambExtensionWidthAnswer, RuleSections.Section, "Frame", "Other Jamb Extension Width")) <> "10"" (Extended to Interior)"
        boolSegPassed = (boolSegPassed AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV6_Frame_OtherJambExtensionWidthAnswer, RuleSections.Section, "Frame", "Other Jamb Extension Width")) <> "10 1/4"" (Extended to Interior)")
        boolSegPassed = (boolSegPassed AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV6_Frame_OtherJambExtensionWidthAnswer, RuleSections.Section, "Frame", "Other Jamb Extension Width")) <> "10 1/2"" Extended to Interior")
        boolSegPassed = (boolSegPassed AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV6_Frame_OtherJambExtensionWidthAnswer, RuleSections.Section, "Frame", "Other Jamb Extension Width")) <> "Custom")
        boolSegPassed = (boolSegPassed OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_JambWidthAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV5_Frame_JambWidthAnswer, RuleSections.Section, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV6_Frame_OtherJambExtensionWidthAnswer, RuleSections.Section, "Frame", "Other Jamb Extension Width")) = "Custom" AndAlso CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.SubSectionAnswerText, CStr(winProps.QV7_Frame_CustomJambOverallWidthFloatValue), RuleSections.Section, "Frame", "Custom Jamb Overall Width"))) <= 9.75)

        If boolSegPassed Then
            rc = GetWindowPartIDValue_Case484_R85852(AssemblyID, PartID, rc, oRule, winProps)
        End If
        Return rc
    End Function


    ''' <summary>
    ''' For frames of 94.25 or less. It puts "RH__" in front of the code and appends "P", so a color
    ''' code C becomes "RH__CP". The two steps are logged as PrefixStandardValue and then
    ''' AppendStandardValue.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case484_R86882(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC484) As String

        Dim sValue As [String] = [String].Empty
        Dim boolSegPassed As Boolean
        boolSegPassed = True

        If boolSegPassed Then
            sValue = "RH__"
            rc = sValue + rc
            AddHistoryLogEntryStandardValueRule(86881, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.PrefixStandardValue, NonCS_BillOfMaterials.BomHistoryTargets.MaterialListPart, "RH__")


            sValue = "P"
            rc = rc + sValue
            AddHistoryLogEntryStandardValueRule(86883, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendStandardValue, NonCS_BillOfMaterials.BomHistoryTargets.MaterialListPart, "P")


        End If
        Return rc
    End Function


    ''' <summary>
    ''' Same as GetWindowPartIDValue_Case484_R86882, but for frames wider than 94.25, so the code
    ''' ends in "V". The prefix step is logged under rule 88094.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case484_R86884(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC484) As String

        Dim sValue As [String] = [String].Empty
        Dim boolSegPassed As Boolean
        boolSegPassed = True

        If boolSegPassed Then
            sValue = "RH__"
            rc = sValue + rc
            AddHistoryLogEntryStandardValueRule(88094, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.PrefixStandardValue, NonCS_BillOfMaterials.BomHistoryTargets.MaterialListPart, "RH__")


            sValue = "V"
            rc = rc + sValue
            AddHistoryLogEntryStandardValueRule(86886, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendStandardValue, NonCS_BillOfMaterials.BomHistoryTargets.MaterialListPart, "V")


        End If
        Return rc
    End Function


    ''' <summary>
    ''' Appends the jamb depth code from table 454, keyed on the Base Jamb Depth answer. Its guard
    ''' fails only for an Other jamb with a Custom extension. So a Custom width over 9.75, which the
    ''' caller lets through, reaches this function but adds nothing. In every other case the caller
    ''' sends here, the depth code is appended.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case484_R85848(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNPC484) As String

        Dim sResult As [String]
        Dim sTable As [String] = [String].Empty
        Dim sValue As [String] = ""

        ' Sets rule 85847 in place of the 85848 set by the caller. 85847 is the number logged for
        ' this lookup.
        oRule.SetMainProperties(85847, 0, 0, 484, 0, 0)
        Dim boolSegPassed As Boolean
        boolSegPassed = CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_JambWidthAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV5_Frame_JambWidthAnswer, RuleSections.Section, "Frame", "Jamb Width")) <> "Other (Jamb Extension Included)"
        boolSegPassed = (boolSegPassed OrElse CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV6_Frame_OtherJambExtensionWidthAnswer, RuleSections.Section, "Frame", "Other Jamb Extension Width")) <> "Custom")

        If boolSegPassed Then
            ' The table number 454 must match the "454" key passed to LookupAttribute below.
            oRule.SetLookupProperties(390, 454, "Frame Jamb Depth Code (Slider)")
            sResult = CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_BaseJambDepthAnswer", RuleVariableTypes.SubSectionAnswerText, winProps.QV8_Frame_BaseJambDepthAnswer, RuleSections.SubSection, "Frame", "Base Jamb Depth"))
            sTable = DataAccess.LookupAttribute(sResult, String.Empty, String.Empty, "454")

            rc = rc + sTable
            AddHistoryLogEntryLookupTableRule(85847, rc, AssemblyID, -1, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.AppendStandardValue, NonCS_BillOfMaterials.BomHistoryTargets.MaterialListPart, "Frame Jamb Depth Code (Slider)")


        End If
        ' Returns rc unchanged when the guard fails.
        Return rc
    End Function


End Class
