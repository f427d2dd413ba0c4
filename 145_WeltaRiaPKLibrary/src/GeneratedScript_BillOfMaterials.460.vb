' Builds bill-of-materials part codes as strings for window cases 295, 296, 306 and 307 by running
' chains of rule checks on configuration answers. The case 295 helpers take the code built so far
' as rc, replace or extend it, and return it, so the caller must use the value they return. R67015
' calls R82526 or R82524 as sub-rules and passes them its own oRule. The case 296, 306 and 307
' entry points build their own BOMRule and WindowInfo from the window and return their result
' through the function name. Each segment that is chosen is written to the history log with its
' rule number and the code as it stands after that step.
Option Strict Off
Imports System.Math
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
    ''' <summary>
    ''' Drops the incoming rc and starts a new code: "RH__", then the base-color lookup from table
    ''' 450, then "PIC". It then appends at most one jamb segment. The PBFB and PBFA conditions
    ''' below are disjoint, so only one of R82526 or R82524 can run, and neither runs when the jamb
    ''' width is "Unanswered".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case295_R67015(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC295) As String
        Dim wrcDBLookup As String = String.Empty
        Dim wrcCodeFetch As String = ""
        Dim bIncludePart As Boolean

        'VILT
        bIncludePart = True
        ' The flag is forced True just above, so this block runs on every call.
        If bIncludePart Then
            wrcDBLookup = "RH__"
            ' This is an assignment, not an append, so whatever the caller passed in as rc is
            ' dropped here.
            rc = wrcDBLookup
            ' Logs the running code, which at this point is only the prefix.
            AddHistoryLogEntryStandardValueRule(60709, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.WindowBOM, "RH__")

            'Color Code
            oRule.SetMainProperties(60710, 0, 0, 295, 0, 0)
            ' The lookup is configured on oRule before the color answer is fetched and looked up
            ' for this segment.
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")

            ' The answer text fetched here becomes the key for the table 450 lookup on the next
            ' line.
            wrcCodeFetch = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Question, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Window, "Base Color", "Base Color"))
            ' Only the first key is filled; the other two are empty strings, and "450" matches the
            ' lookup table set just above.
            wrcDBLookup = DataAccess.LookupAttribute(wrcCodeFetch, String.Empty, String.Empty, "450")
            ' Whatever the lookup returns, even an empty string, sits between "RH__" and "PIC".
            rc = rc & wrcDBLookup
            AddHistoryLogEntryLookupTableRule(60710, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.LookupTable, BomHistoryTargets.WindowBOM, "Slider PVC Base Color Code")

            'Color Generic Code
            wrcDBLookup = "PIC"
            rc = rc & wrcDBLookup
            ' Example: if the table returns "XY", rc is now "RH__XYPIC".
            AddHistoryLogEntryStandardValueRule(60713, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.LookupTable, BomHistoryTargets.WindowBOM, "PIC")
        End If

        ' Holds a 0 or 1 result; assigning it to bIncludePart turns 0 into False and 1 into True
        ' because Option Strict is off.
        Dim llSize As Integer

        'PBFB
        oRule.SetMainProperties(82526, 0, 0, 0, 0, 0)
        ' First PBFB branch: the jamb width must have been answered at all.
        bIncludePart = Not (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "Unanswered")

        ' llSize becomes 1 only when the jamb is answered and is not "Other (Jamb Extension
        ' Included)". A standard width answer gives 1, while "Other" or "Unanswered" gives 0 and
        ' falls through to the extension checks below.
        If Not bIncludePart OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") Then
            llSize = 0
        Else
            llSize = 1
        End If

        ' Carries the first branch's result. Each later block runs only if every earlier one
        ' failed, so the chain acts as an OR.
        bIncludePart = llSize

        If Not bIncludePart Then
            bIncludePart = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)")

            ' With jamb "Other", a 10" extension qualifies; llSize becomes 1 only on an exact text
            ' match.
            If Not bIncludePart OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Condition, "Frame", "Other Jamb Extension Width")) <> "10"" (Extended to Interior)") Then
                llSize = 0
            Else
                llSize = 1
            End If

            bIncludePart = llSize
        End If


        If Not bIncludePart Then
            bIncludePart = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)")

            ' Same test for the 10 1/4" extension text.
            If Not bIncludePart OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Condition, "Frame", "Other Jamb Extension Width")) <> "10 1/4"" (Extended to Interior)") Then
                llSize = 0
            Else
                llSize = 1
            End If

            bIncludePart = llSize
        End If

        If Not bIncludePart Then
            bIncludePart = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)")

            ' The 10 1/2" option text has no parentheses, unlike the two above, and must match
            ' exactly as written.
            If Not bIncludePart OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Condition, "Frame", "Other Jamb Extension Width")) <> "10 1/2"" Extended to Interior") Then
                llSize = 0
            Else
                llSize = 1
            End If

            bIncludePart = llSize
        End If

        If Not bIncludePart Then
            bIncludePart = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)")

            ' Custom extension path: first confirm "Custom", then require the custom overall width
            ' to exceed 9.75.
            If Not bIncludePart OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Condition, "Frame", "Other Jamb Extension Width")) <> "Custom") Then
                llSize = 0
            Else
                llSize = 1
            End If

            bIncludePart = llSize

            ' OrElse stops before CDbl unless the Custom test passed, so the width answer is
            ' converted only on the Custom path, where it must be numeric text. Example: 10.0
            ' gives llSize 1, while 9.75 gives 0 and is picked up by PBFA instead.
            If Not bIncludePart OrElse Not (cdbl(CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Question, winProps.QV6_Frame_CustomJambOverallWidthFloatValue, RuleSections.Condition, "Frame", "Custom Jamb Overall Width"))) > 9.75) Then
                llSize = 0
            Else
                llSize = 1
            End If

            bIncludePart = llSize
        End If

        ' True for a standard answered jamb, or for "Other" with a 10", 10 1/4" or 10 1/2"
        ' extension, or for Custom over 9.75.
        If bIncludePart Then
            ' R82526 receives the code built so far and returns it with any jamb depth segment
            ' appended.
            rc = GetWindowPartIDValue_Case295_R82526(AssemblyID, PartID, rc, oRule, winProps)
        End If

        'PBFA
        oRule.SetMainProperties(82524, 0, 0, 0, 0, 0)
        ' PBFA requires jamb "Other"; a standard or unanswered jamb leaves the flag False all the
        ' way through.
        bIncludePart = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)")

        ' This step and the three after it each drop the flag to 0 if the extension matches one
        ' listed option. llSize stays 1 only for an "Other" jamb whose extension is none of 10",
        ' 10 1/4", 10 1/2" or Custom.
        If Not bIncludePart OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Condition, "Frame", "Other Jamb Extension Width")) = "10"" (Extended to Interior)") Then
            llSize = 0
        Else
            llSize = 1
        End If

        ' Once the flag is 0, Not bIncludePart keeps every following step at 0.
        bIncludePart = llSize

        If Not bIncludePart OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Condition, "Frame", "Other Jamb Extension Width")) = "10 1/4"" (Extended to Interior)") Then
            llSize = 0
        Else
            llSize = 1
        End If

        bIncludePart = llSize

        If Not bIncludePart OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Condition, "Frame", "Other Jamb Extension Width")) = "10 1/2"" Extended to Interior") Then
            llSize = 0
        Else
            llSize = 1
        End If

        bIncludePart = llSize

        If Not bIncludePart OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Condition, "Frame", "Other Jamb Extension Width")) = "Custom") Then
            llSize = 0
        Else
            llSize = 1
        End If

        bIncludePart = llSize

        ' Recovers the Custom case excluded above, but only for widths at or below 9.75, which is
        ' the exact complement of PBFB's Custom branch.
        If Not bIncludePart Then
            bIncludePart = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)")

            If Not bIncludePart OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Condition, "Frame", "Other Jamb Extension Width")) <> "Custom") Then
                llSize = 0
            Else
                llSize = 1
            End If

            bIncludePart = llSize

            ' As in PBFB, CDbl is reached only after the Custom test passes. Example: a width of
            ' 9.75 gives llSize 1 here, so the boundary value belongs to PBFA.
            If Not bIncludePart OrElse Not (cdbl(CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Question, winProps.QV6_Frame_CustomJambOverallWidthFloatValue, RuleSections.Condition, "Frame", "Custom Jamb Overall Width"))) <= 9.75) Then
                llSize = 0
            Else
                llSize = 1
            End If

            bIncludePart = llSize
        End If

        If bIncludePart Then
            ' R82524 may append a table 523 depth code and a width suffix to rc.
            rc = GetWindowPartIDValue_Case295_R82524(AssemblyID, PartID, rc, oRule, winProps)
        End If

        ' Example: jamb "Other" with a 10" extension returns "RH__" + color code + "PIC" + the
        ' table 454 depth code.
        Return rc
    End Function


    ''' <summary>
    ''' Appends the table 454 depth code unless the jamb is "Other" and the extension is "Custom".
    ''' Reached from PBFB, this covers every PBFB case except Custom over 9.75, which returns rc
    ''' unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case295_R82526(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC295) As String
        Dim wrcDBLookup As String = String.Empty
        Dim wrcCodeFetch As String = ""
        Dim bIncludePart As Boolean

        'AHCD
        oRule.SetMainProperties(82525, 0, 0, 295, 0, 0)
        ' Together with the fallback below, this forms an OR: only jamb "Other" combined with
        ' extension "Custom" excludes the lookup.
        bIncludePart = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) <> "Other (Jamb Extension Included)")

        If Not bIncludePart Then
            bIncludePart = (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Condition, "Frame", "Other Jamb Extension Width")) <> "Custom")
        End If

        If bIncludePart Then
            'Base Jamb Depth
            oRule.SetLookupProperties(390, 454, "Frame Jamb Depth Code (Slider)")

            ' The base jamb depth answer is the only key for table 454.
            wrcCodeFetch = CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_BaseJambDepthAnswer", RuleVariableTypes.Question, winProps.QV7_Frame_BaseJambDepthAnswer, RuleSections.Window, "Frame", "Base Jamb Depth"))
            wrcDBLookup = DataAccess.LookupAttribute(wrcCodeFetch, String.Empty, String.Empty, "454")
            rc = rc & wrcDBLookup
            ' Logged under 82525, the rule set on oRule at the top of this method.
            AddHistoryLogEntryLookupTableRule(82525, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.LookupTable, BomHistoryTargets.WindowBOM, "Frame Jamb Depth Code (Slider)")
        End If

        Return rc
    End Function


    ''' <summary>
    ''' Extends rc with up to three segments under rules 70782, 70783 and 70784. Each is tested on
    ''' its own, so more than one may be appended. The width suffixes "11" and "13" use ranges that
    ''' don't overlap, so at most one of them applies.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case295_R82524(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC295) As String
        Dim wrcDBLookup As String = String.Empty
        Dim wrcCodeFetch As String = ""
        Dim wrcCodeFetch1 As String = ""
        Dim bIncludePart As Boolean

        'PK8A
        oRule.SetMainProperties(70782, 0, 0, 295, 0, 0)
        ' Same OR as in R82526: the lookup is excluded only for jamb "Other" with extension
        ' "Custom". When reached from PBFA the jamb is always "Other", so this reduces to the
        ' extension not being "Custom".
        bIncludePart = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) <> "Other (Jamb Extension Included)")

        If Not bIncludePart Then
            bIncludePart = (CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Condition, "Frame", "Other Jamb Extension Width")) <> "Custom")
        End If

        If bIncludePart Then
            'Base Jamb Depth
            oRule.SetLookupProperties(431, 523, "Frame Jamb Depth Code (Slider and Extensions)")

            wrcCodeFetch = CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_BaseJambDepthAnswer", RuleVariableTypes.Question, winProps.QV7_Frame_BaseJambDepthAnswer, RuleSections.Window, "Frame", "Base Jamb Depth"))
            ' The second lookup key is the extension width answer, read under the Window section
            ' here rather than Condition.
            wrcCodeFetch1 = CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Window, "Frame", "Other Jamb Extension Width"))
            ' Table 523 is keyed on both depth and extension width, unlike the single-key table
            ' 454 used by R82526.
            wrcDBLookup = DataAccess.LookupAttribute(wrcCodeFetch, wrcCodeFetch1, String.Empty, "523")
            rc = rc & wrcDBLookup
            AddHistoryLogEntryLookupTableRule(70782, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.LookupTable, BomHistoryTargets.WindowBOM, "Frame Jamb Depth Code (Slider and Extensions)")
        End If

        'AJCD
        oRule.SetMainProperties(70783, 0, 0, 295, 0, 0)
        ' CDbl runs here without a Custom check in front of it, so the custom width answer must
        ' convert to a number whenever this method is called.
        bIncludePart = (cdbl(CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Question, winProps.QV6_Frame_CustomJambOverallWidthFloatValue, RuleSections.Condition, "Frame", "Custom Jamb Overall Width"))) > 10.25)

        If bIncludePart Then
            ' Range is 10.25 < width <= 11.25; for example 11.25 appends "11", while 10.25 appends
            ' nothing.
            bIncludePart = (cdbl(CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Question, winProps.QV6_Frame_CustomJambOverallWidthFloatValue, RuleSections.Condition, "Frame", "Custom Jamb Overall Width"))) <= 11.25)
        End If

        ' On PBFA's Custom path the width is at most 9.75, so neither this suffix nor "13" applies
        ' on that path.
        If bIncludePart Then
            wrcDBLookup = "11"
            rc = rc & wrcDBLookup
            AddHistoryLogEntryStandardValueRule(70783, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.LookupTable, BomHistoryTargets.WindowBOM, "11")
        End If


        oRule.SetMainProperties(70784, 0, 0, 295, 0, 0)
        ' Strictly above 11.25, for example 11.5, appends "13"; 11.25 itself was already taken by
        ' the "11" rule.
        bIncludePart = (cdbl(CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Question, winProps.QV6_Frame_CustomJambOverallWidthFloatValue, RuleSections.Condition, "Frame", "Custom Jamb Overall Width"))) > 11.25)

        If bIncludePart Then
            wrcDBLookup = "13"
            rc = rc & wrcDBLookup
            AddHistoryLogEntryStandardValueRule(70784, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.LookupTable, BomHistoryTargets.WindowBOM, "13")
        End If

        Return rc
    End Function


    ''' <summary>
    ''' Same shape as the VILT block in R67015 but for interior aluminum color: the incoming rc is
    ''' replaced by "TH__", then the table 453 lookup, then "PITV".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case295_R67016(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC295) As String
        Dim wrcDBLookup As String = String.Empty
        Dim wrcCodeFetch As String = ""
        Dim bIncludePart As Boolean

        'TVNP
        bIncludePart = True
        If bIncludePart Then
            wrcDBLookup = "TH__"
            ' Replacement, not append, so the caller's rc is discarded.
            rc = wrcDBLookup
            ' Logged under 67014 before oRule is set up for rule 60887 below.
            AddHistoryLogEntryStandardValueRule(67014, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.WindowBOM, "TH__")

            'Color Code
            oRule.SetMainProperties(60887, 0, 0, 295, 0, 0)
            oRule.SetLookupProperties(389, 453, "Slider Aluminum Interior Color Code Simplified")

            ' The interior aluminum base color answer is the key for table 453.
            wrcCodeFetch = CSRuleVariableValue(oRule, New RuleVariable("QV8_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Question, winProps.QV8_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Window, "Base Color", "Interior Aluminum Base Color"))
            wrcDBLookup = DataAccess.LookupAttribute(wrcCodeFetch, String.Empty, String.Empty, "453")
            rc = rc & wrcDBLookup
            AddHistoryLogEntryLookupTableRule(60887, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.LookupTable, BomHistoryTargets.WindowBOM, "Slider Aluminum Interior Color Code Simplified")

            'Color Generic Code
            wrcDBLookup = "PITV"
            ' Example: a lookup result of "AB" gives "TH__ABPITV".
            rc = rc & wrcDBLookup
            AddHistoryLogEntryStandardValueRule(60888, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.LookupTable, BomHistoryTargets.WindowBOM, "PITV")
        End If

        Return rc
    End Function

    ''' <summary>
    ''' Returns the fixed code "USE__RAW" regardless of the incoming rc, and logs it once.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case295_R88429(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC295) As String
        Dim wrcDBLookup As String = String.Empty
        Dim bIncludePart As Boolean

        'SIDN
        bIncludePart = True
        If bIncludePart Then
            wrcDBLookup = "USE__RAW"
            rc = wrcDBLookup
            AddHistoryLogEntryStandardValueRule(88428, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.WindowBOM, "USE__RAW")
        End If

        Return rc
    End Function


    ''' <summary>
    ''' Chooses between two fixed codes by series id. DBPP and DBNN test the same six ids, with DBPP
    ''' negated, so exactly one of them assigns the result.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case296(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim oWin As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        Dim oRule As BOMRule

        ' The result starts empty and is set through the function name rather than a Return
        ' statement.
        GetWindowPartIDValue_Case296 = String.Empty
        oWrapping = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp

        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim wrcDBLookup As String = String.Empty
        Dim bIncludePart As Boolean
        ' Both rules below read only iSeriesID from this snapshot built from oWin.
        Dim owindowinfo_WNPC_296 As New WindowInfo_WNPC296(oWin)

        'DBPP
        bIncludePart = (owindowinfo_WNPC_296.iSeriesID <> 21)

        ' These chained inequalities act as an AND: the flag stays True only if the series is none
        ' of 21, 22, 23, 24, 1 or 18.
        If bIncludePart Then
            bIncludePart = (owindowinfo_WNPC_296.iSeriesID <> 22)
        End If

        If bIncludePart Then
            bIncludePart = (owindowinfo_WNPC_296.iSeriesID <> 23)
        End If

        If bIncludePart Then
            bIncludePart = (owindowinfo_WNPC_296.iSeriesID <> 24)
        End If

        If bIncludePart Then
            bIncludePart = (owindowinfo_WNPC_296.iSeriesID <> 1)
        End If

        If bIncludePart Then
            bIncludePart = (owindowinfo_WNPC_296.iSeriesID <> 18)
        End If
        If bIncludePart Then
            ' Example: series 5 gives "AA-68WDIXB9.75".
            wrcDBLookup = "AA-68WDIXB9.75"
            GetWindowPartIDValue_Case296 = wrcDBLookup
            AddHistoryLogEntryStandardValueRule(90213, GetWindowPartIDValue_Case296, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.WindowBOM, "AA-68WDIXB9.75")
        End If
        'DBNN
        bIncludePart = (owindowinfo_WNPC_296.iSeriesID = 21)

        ' These chained equalities act as an OR over the same six series ids, the exact complement
        ' of DBPP.
        If Not bIncludePart Then
            bIncludePart = (owindowinfo_WNPC_296.iSeriesID = 22)
        End If

        If Not bIncludePart Then
            bIncludePart = (owindowinfo_WNPC_296.iSeriesID = 23)
        End If

        If Not bIncludePart Then
            bIncludePart = (owindowinfo_WNPC_296.iSeriesID = 24)
        End If

        If Not bIncludePart Then
            bIncludePart = (owindowinfo_WNPC_296.iSeriesID = 1)
        End If

        If Not bIncludePart Then
            bIncludePart = (owindowinfo_WNPC_296.iSeriesID = 18)
        End If

        If bIncludePart Then
            ' Example: series 22 gives "A-68WDIXB9.75"; DBPP did not assign for that series, so
            ' nothing is overwritten.
            wrcDBLookup = "A-68WDIXB9.75"
            GetWindowPartIDValue_Case296 = wrcDBLookup
            AddHistoryLogEntryStandardValueRule(90214, GetWindowPartIDValue_Case296, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.WindowBOM, "A-68WDIXB9.75")
        End If

    End Function


    'Case 306
    Private Function GetWindowPartIDValue_Case306(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Builds a code from the fixed prefix "A---GFFGS-" plus at most one jamb digit. It adds
        ' "5" for 5 3/8" or 6 5/8" jambs and "7" for the 7 1/4" standard jamb or "Other". The two
        ' jamb sets share no value, so both digits never appear together.
        Dim oWin As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        Dim oRule As BOMRule

        GetWindowPartIDValue_Case306 = String.Empty
        oWrapping = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp

        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim wrcDBLookup As String = String.Empty
        Dim bIncludePart As Boolean
        Dim owindowinfo_WNPC_306 As New WindowInfo_WNPC306(oWin)

        'KHVU
        bIncludePart = True
        ' The prefix is unconditional and sets the result outright, so the later rules can only
        ' append to it.
        If bIncludePart Then
            wrcDBLookup = "A---GFFGS-"
            GetWindowPartIDValue_Case306 = wrcDBLookup
            AddHistoryLogEntryStandardValueRule(88475, GetWindowPartIDValue_Case306, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.WindowBOM, "A---GFFGS-")
        End If

        'KHVV
        oRule.SetMainProperties(88476, 0, 0, 306, 0, 0)
        ' Exact text match including the inch mark, which is doubled inside the VB literal.
        bIncludePart = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, owindowinfo_WNPC_306.QV2_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "5 3/8""")

        If Not bIncludePart Then
            bIncludePart = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, owindowinfo_WNPC_306.QV2_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "6 5/8""")
        End If

        If bIncludePart Then
            wrcDBLookup = "5"
            ' Example: a 6 5/8" jamb returns "A---GFFGS-5".
            GetWindowPartIDValue_Case306 = GetWindowPartIDValue_Case306 & wrcDBLookup
            AddHistoryLogEntryStandardValueRule(88476, GetWindowPartIDValue_Case306, AssemblyID, -1, PartID, -1, BomHistoryActions.LookupTable, BomHistoryTargets.WindowBOM, "5")
        End If

        'KHVW
        oRule.SetMainProperties(88477, 0, 0, 306, 0, 0)
        ' Any jamb answer outside these four texts leaves only the prefix.
        bIncludePart = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, owindowinfo_WNPC_306.QV2_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "7 1/4"" (Standard Jamb Width - No Extension)")

        If Not bIncludePart Then
            bIncludePart = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, owindowinfo_WNPC_306.QV2_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)")
        End If

        If bIncludePart Then
            wrcDBLookup = "7"
            ' Example: "Other (Jamb Extension Included)" returns "A---GFFGS-7".
            GetWindowPartIDValue_Case306 = GetWindowPartIDValue_Case306 & wrcDBLookup
            AddHistoryLogEntryStandardValueRule(88477, GetWindowPartIDValue_Case306, AssemblyID, -1, PartID, -1, BomHistoryActions.LookupTable, BomHistoryTargets.WindowBOM, "7")
        End If
    End Function


    'Case 307  
    Private Function GetWindowPartIDValue_Case307(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        ' Mirrors Case 306 step for step, differing only in rule numbers 88478, 88479 and 88480
        ' and the WindowInfo_WNPC307 snapshot.
        Dim oWin As AWindow = SourceWindow
        Dim oWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        Dim oRule As BOMRule

        GetWindowPartIDValue_Case307 = String.Empty
        oWrapping = oWin.ParentWrapping
        oGrilleApp = oWin.Grilleapp

        oRule = New BOMRule
        oRule.Window = oWin
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleApp

        Dim wrcDBLookup As String = String.Empty
        Dim bIncludePart As Boolean
        Dim owindowinfo_WNPC_307 As New WindowInfo_WNPC307(oWin)

        'DTFV
        bIncludePart = True
        ' The fixed prefix is assigned first; later rules append to it.
        If bIncludePart Then
            wrcDBLookup = "A---GFFGS-"
            GetWindowPartIDValue_Case307 = wrcDBLookup
            AddHistoryLogEntryStandardValueRule(88478, GetWindowPartIDValue_Case307, AssemblyID, -1, PartID, -1, BomHistoryActions.Add, BomHistoryTargets.WindowBOM, "A---GFFGS-")
        End If

        'DTFW

        oRule.SetMainProperties(88479, 0, 0, 307, 0, 0)
        ' Adds "5" for 5 3/8" or 6 5/8" jamb widths.
        bIncludePart = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, owindowinfo_WNPC_307.QV2_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "5 3/8""")

        If Not bIncludePart Then
            bIncludePart = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, owindowinfo_WNPC_307.QV2_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "6 5/8""")
        End If

        If bIncludePart Then
            wrcDBLookup = "5"
            GetWindowPartIDValue_Case307 = GetWindowPartIDValue_Case307 & wrcDBLookup
            AddHistoryLogEntryStandardValueRule(88479, GetWindowPartIDValue_Case307, AssemblyID, -1, PartID, -1, BomHistoryActions.LookupTable, BomHistoryTargets.WindowBOM, "5")
        End If

        'DVED
        oRule.SetMainProperties(88480, 0, 0, 307, 0, 0)
        ' Adds "7" for the standard 7 1/4" jamb or "Other"; this set is disjoint from the one
        ' above.
        bIncludePart = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, owindowinfo_WNPC_307.QV2_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "7 1/4"" (Standard Jamb Width - No Extension)")

        If Not bIncludePart Then
            bIncludePart = (CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, owindowinfo_WNPC_307.QV2_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)")
        End If

        If bIncludePart Then
            wrcDBLookup = "7"
            ' Example: a 7 1/4" standard jamb returns "A---GFFGS-7".
            GetWindowPartIDValue_Case307 = GetWindowPartIDValue_Case307 & wrcDBLookup
            AddHistoryLogEntryStandardValueRule(88480, GetWindowPartIDValue_Case307, AssemblyID, -1, PartID, -1, BomHistoryActions.LookupTable, BomHistoryTargets.WindowBOM, "7")
        End If
    End Function


End Class
