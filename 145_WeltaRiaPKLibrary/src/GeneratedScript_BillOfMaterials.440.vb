' Builds bill-of-materials part ID strings for window parts. Each function starts from a fixed
' prefix and appends fixed codes, lookup-table codes or custom-function values whenever a rule's
' condition holds for the configured window answers. Every change to the string is logged through
' an AddHistoryLogEntry method, which receives the string as it stands after that step, so the log
' follows how the part ID was assembled. The 381 functions take a prepared BOMRule and
' WindowInfo_WNPC381 from their caller and pass both to two jamb-depth helpers, which extend the
' string they receive and return it. The 382 and 364 functions build their own rule object and
' window-info wrapper from the source window. SetMainProperties, and for lookup rules
' SetLookupProperties, is called on the rule object before that rule's answers are read through
' CSRuleVariableValue.
Imports WeltaRia

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "GetWindowPartIDValue Assembly 381 Method"

    ''' <summary>
    ''' Builds the 381 part ID from scratch. The incoming rc is overwritten with "RV__", then the
    ''' base-color lookup code and "PIC" are added, then at most one jamb-depth helper's output,
    ''' then a sill code and a hand suffix. For example, suppose the lookups return A and B, the
    ''' jamb width is answered but is not the extension option, the sill is not "All PVC Sill" and
    ''' the assembly is 127. The result is then "RV__" &amp; A &amp; "PIC" &amp; B &amp; "-L".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case381_R67011(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC381) As String

        Dim strRuleValue As String
        Dim strRuleResult As String = String.Empty
        Dim blnSimpleCondition As Boolean

        strRuleValue = ""
        blnSimpleCondition = True
        ' The condition is always True, so this opening block runs on every call. It is the only
        ' step here that replaces rc instead of appending to it, which is why its history entry is
        ' logged as Replaced.
        If blnSimpleCondition = True Then
            strRuleResult = "RV__"
            rc = strRuleResult
            Me.AddHistoryLogEntryStandardValueRule(61453, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Replaced, BomHistoryTargets.Value, "RV__")
            ' The rule's main and lookup properties are set before the base-color answer is read
            ' through oRule. That answer is the only key passed to LookupAttribute on table "450",
            ' and the returned text is appended as it comes back; an empty result adds nothing.
            oRule.SetMainProperties(61520, 0, 0, 381, 0, 0)
            oRule.SetLookupProperties(386, 450, "Slider PVC Base Color Code")
            strRuleValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_BaseColor_BaseColorAnswer", RuleVariableTypes.Simple, winProps.QV2_BaseColor_BaseColorAnswer, RuleSections.Value, "Base Color", "Base Color"))
            strRuleResult = Me.DataAccess.LookupAttribute(strRuleValue, String.Empty, String.Empty, "450")
            rc = rc & strRuleResult
            ' The history entry receives rc after the append, so each log line shows the whole
            ' part ID built so far, not only the piece just added.
            Me.AddHistoryLogEntryLookupTableRule(61520, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Value, "Slider PVC Base Color Code")
            strRuleResult = "PIC"
            rc = rc & strRuleResult
            Me.AddHistoryLogEntryStandardValueRule(61521, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Value, "PIC")
        End If
        ' --- RV10 
        oRule.SetMainProperties(82521, 0, 0, 0, 0, 0)
        ' RV10 chooses R82521 in three cases. The first is a jamb width that is answered and is
        ' not the extension option. The second is the extension option with a 10", 10 1/4" or 10
        ' 1/2" extension. The third is a Custom extension whose overall width is above 9.75.
        ' Because of AndAlso, CDbl only runs once the extension answer is already "Custom"; a
        ' Custom width of 10 takes this branch.
        blnSimpleCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Simple, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) <> "Unanswered" AndAlso
                                  CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Simple, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) <> "Other (Jamb Extension Included)") OrElse
                            (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Simple, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso
                                  CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Simple, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Condition, "Frame", "Other Jamb Extension Width")) = "10"" (Extended to Interior)") OrElse
                            (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Simple, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso
                                  CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Simple, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Condition, "Frame", "Other Jamb Extension Width")) = "10 1/4"" (Extended to Interior)") OrElse
                            (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Simple, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso
                                  CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Simple, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Condition, "Frame", "Other Jamb Extension Width")) = "10 1/2"" Extended to Interior") OrElse
                            (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Simple, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso
                                  CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Simple, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Condition, "Frame", "Other Jamb Extension Width")) = "Custom" AndAlso
                                  CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Simple, CStr(winProps.QV6_Frame_CustomJambOverallWidthFloatValue), RuleSections.Condition, "Frame", "Custom Jamb Overall Width"))) > 9.75)
        If blnSimpleCondition = True Then
            rc = Me.GetWindowPartIDValue_Case381_R82521(AssemblyID, PartID, rc, oRule, winProps)
        End If
        ' --- RV11 
        oRule.SetMainProperties(82523, 0, 0, 0, 0, 0)
        ' RV11 takes every remaining case of "Other (Jamb Extension Included)": any other
        ' extension answer, or Custom at 9.75 or less. As written, RV10 and RV11 cannot both hold,
        ' so rc gains at most one jamb-depth segment. A jamb width of "Unanswered" matches neither
        ' rule and adds none. A Custom width of 9.75 fails "> 9.75" above and passes "<= 9.75"
        ' here.
        blnSimpleCondition = (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Simple, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso
                              CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Simple, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Condition, "Frame", "Other Jamb Extension Width")) <> "10"" (Extended to Interior)" AndAlso
                              CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Simple, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Condition, "Frame", "Other Jamb Extension Width")) <> "10 1/4"" (Extended to Interior)" AndAlso
                              CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Simple, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Condition, "Frame", "Other Jamb Extension Width")) <> "10 1/2"" Extended to Interior" AndAlso
                              CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Simple, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Condition, "Frame", "Other Jamb Extension Width")) <> "Custom") OrElse
                             (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Simple, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso
                              CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Simple, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Condition, "Frame", "Other Jamb Extension Width")) = "Custom" AndAlso
                              CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Simple, CStr(winProps.QV6_Frame_CustomJambOverallWidthFloatValue), RuleSections.Condition, "Frame", "Custom Jamb Overall Width"))) <= 9.75)
        If blnSimpleCondition = True Then
            rc = Me.GetWindowPartIDValue_Case381_R82523(AssemblyID, PartID, rc, oRule, winProps)
        End If
        ' --- RV13 
        oRule.SetMainProperties(61455, 0, 0, 381, 0, 0)
        ' RV13 and RV34 test the same sill answer with <> and =, so for a given answer only one of
        ' "-" and "U" is appended.
        blnSimpleCondition = CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_SillTypeAnswer", RuleVariableTypes.Simple, winProps.QV8_Frame_SillTypeAnswer, RuleSections.Condition, "Frame", "Sill Type")) <> "All PVC Sill"
        If blnSimpleCondition = True Then
            strRuleResult = "-"
            rc = rc & strRuleResult
            Me.AddHistoryLogEntryStandardValueRule(61455, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Value, "-")
        End If
        ' --- RV34 
        oRule.SetMainProperties(82615, 0, 0, 381, 0, 0)
        blnSimpleCondition = CSRuleVariableValue(oRule, New RuleVariable("QV8_Frame_SillTypeAnswer", RuleVariableTypes.Simple, winProps.QV8_Frame_SillTypeAnswer, RuleSections.Condition, "Frame", "Sill Type")) = "All PVC Sill"
        If blnSimpleCondition = True Then
            strRuleResult = "U"
            rc = rc & strRuleResult
            Me.AddHistoryLogEntryStandardValueRule(82615, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Value, "U")
        End If
        ' --- RV45 
        blnSimpleCondition = AssemblyID = 127
        ' The hand suffix depends only on AssemblyID: 127 appends "L", 128 appends "R", and any
        ' other assembly gets no suffix. These two rules do not call SetMainProperties, so oRule
        ' keeps the properties set for 82615. Their rule IDs appear only in the history calls.
        If blnSimpleCondition = True Then
            strRuleResult = "L"
            rc = rc & strRuleResult
            Me.AddHistoryLogEntryStandardValueRule(61456, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Value, "L")
        End If
        ' --- RV46 
        blnSimpleCondition = AssemblyID = 128
        If blnSimpleCondition = True Then
            strRuleResult = "R"
            rc = rc & strRuleResult
            Me.AddHistoryLogEntryStandardValueRule(61457, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Value, "R")
        End If

        ' rc is passed ByVal, so the caller sees the built part ID only through this return value.
        Return rc

    End Function
    ''' <summary>
    ''' Appends the slider jamb-depth code on the RV10 branch. The lookup runs when the jamb width
    ''' is not the extension option, or when the extension answer is not Custom. For a Custom
    ''' extension wider than 9.75, nothing is appended and rc comes back unchanged.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case381_R82521(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC381) As String

        Dim strValue1 As String
        Dim strRuleResult As String = String.Empty
        Dim blnSimpleCondition As Boolean

        strValue1 = ""
        ' --- RV3 
        oRule.SetMainProperties(82522, 0, 0, 381, 0, 0)
        blnSimpleCondition = CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Simple, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) <> "Other (Jamb Extension Included)" OrElse
                (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Simple, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso
                CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Simple, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Condition, "Frame", "Other Jamb Extension Width")) <> "Custom")
        If blnSimpleCondition = True Then
            ' Table "454" is keyed on the base jamb depth answer alone; the extension width plays
            ' no part in this lookup, unlike the two-key lookup in R82523.
            oRule.SetLookupProperties(390, 454, "Frame Jamb Depth Code (Slider)")
            strValue1 = CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_BaseJambDepthAnswer", RuleVariableTypes.Simple, winProps.QV7_Frame_BaseJambDepthAnswer, RuleSections.Value, "Frame", "Base Jamb Depth"))
            strRuleResult = Me.DataAccess.LookupAttribute(strValue1, String.Empty, String.Empty, "454")
            rc = rc & strRuleResult
            Me.AddHistoryLogEntryLookupTableRule(82522, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Value, "Frame Jamb Depth Code (Slider)")
        End If

        Return rc

    End Function
    ''' <summary>
    ''' Appends the jamb-depth code on the RV11 branch, then an optional width suffix taken from the
    ''' custom overall jamb width. It receives rc already holding the prefix, the color code and
    ''' "PIC", and returns it extended.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case381_R82523(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC381) As String

        Dim strValue1 As String
        Dim strValue2 As String
        Dim strRuleResult As String = String.Empty
        Dim blnSimpleCondition As Boolean

        strValue1 = ""
        strValue2 = ""
        ' --- RFS_RV34 
        oRule.SetMainProperties(61454, 0, 0, 381, 0, 0)
        ' When this is reached through RV11, the jamb width is always the extension option, so
        ' this lookup then runs exactly when the extension answer is not Custom.
        blnSimpleCondition = CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Simple, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) <> "Other (Jamb Extension Included)" OrElse
                (CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_JambWidthAnswer", RuleVariableTypes.Simple, winProps.QV4_Frame_JambWidthAnswer, RuleSections.Condition, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso
                CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Simple, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Condition, "Frame", "Other Jamb Extension Width")) <> "Custom")
        If blnSimpleCondition = True Then
            ' Table "523" is looked up with two keys: the base jamb depth first and the extension
            ' width answer in the second slot. The third key stays empty.
            oRule.SetLookupProperties(431, 523, "Frame Jamb Depth Code (Slider and Extensions)")
            strValue1 = CSRuleVariableValue(oRule, New RuleVariable("QV7_Frame_BaseJambDepthAnswer", RuleVariableTypes.Simple, winProps.QV7_Frame_BaseJambDepthAnswer, RuleSections.Value, "Frame", "Base Jamb Depth"))
            strValue2 = CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Simple, winProps.QV5_Frame_OtherJambExtensionWidthAnswer, RuleSections.Value, "Frame", "Other Jamb Extension Width"))
            strRuleResult = Me.DataAccess.LookupAttribute(strValue1, strValue2, String.Empty, "523")
            rc = rc & strRuleResult
            Me.AddHistoryLogEntryLookupTableRule(61454, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Value, "Frame Jamb Depth Code (Slider and Extensions)")
        End If
        ' --- RFS_RV36 
        oRule.SetMainProperties(70774, 0, 0, 381, 0, 0)
        ' RV36 and RV37 split on the custom overall width. Above 10.25 and below 11.25 appends
        ' "11", 11.25 or more appends "13", and 10.25 or less appends nothing. For example, 10.5
        ' gives "11" and 11.25 gives "13". These rules run whatever the extension answer is. On
        ' the Custom path into this function the width is at most 9.75, so there they add nothing.
        blnSimpleCondition = CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Simple, CStr(winProps.QV6_Frame_CustomJambOverallWidthFloatValue), RuleSections.Condition, "Frame", "Custom Jamb Overall Width"))) > 10.25 AndAlso
                 CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Simple, CStr(winProps.QV6_Frame_CustomJambOverallWidthFloatValue), RuleSections.Condition, "Frame", "Custom Jamb Overall Width"))) < 11.25
        If blnSimpleCondition = True Then
            strRuleResult = "11"
            rc = rc & strRuleResult
            Me.AddHistoryLogEntryStandardValueRule(70774, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Value, "11")
        End If
        ' --- RFS_RV37 
        oRule.SetMainProperties(70775, 0, 0, 381, 0, 0)
        blnSimpleCondition = CDbl(CSRuleVariableValue(oRule, New RuleVariable("QV6_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Simple, CStr(winProps.QV6_Frame_CustomJambOverallWidthFloatValue), RuleSections.Condition, "Frame", "Custom Jamb Overall Width"))) >= 11.25
        If blnSimpleCondition = True Then
            strRuleResult = "13"
            rc = rc & strRuleResult
            Me.AddHistoryLogEntryStandardValueRule(70775, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Value, "13")
        End If

        Return rc

    End Function
#End Region 'Window Part ID Get (Configured) 

#Region "GetWindowPartIDValue Assembly 381 Method"

    ''' <summary>
    ''' Builds a second 381 part ID the same way as R67011, discarding the incoming rc. The string
    ''' is "TV__", then the interior aluminum color looked up in table "453", then "PITV", then "-L"
    ''' or "-R" for assemblies 127 and 128. For example, assembly 128 with lookup result C gives
    ''' "TV__" &amp; C &amp; "PITV-R". No jamb or sill rules apply here.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case381_R67013(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC381) As String

        Dim strRuleValue As String
        Dim strRuleResult As String = String.Empty
        Dim blnSimpleCondition As Boolean

        strRuleValue = ""
        blnSimpleCondition = True
        If blnSimpleCondition = True Then
            strRuleResult = "TV__"
            rc = strRuleResult
            Me.AddHistoryLogEntryStandardValueRule(67010, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Replaced, BomHistoryTargets.Value, "TV__")
            oRule.SetMainProperties(67017, 0, 0, 381, 0, 0)
            oRule.SetLookupProperties(389, 453, "Slider Aluminum Interior Color Code Simplified")
            strRuleValue = CSRuleVariableValue(oRule, New RuleVariable("QV9_BaseColor_InteriorAluminumBaseColorAnswer", RuleVariableTypes.Simple, winProps.QV9_BaseColor_InteriorAluminumBaseColorAnswer, RuleSections.Value, "Base Color", "Interior Aluminum Base Color"))
            strRuleResult = Me.DataAccess.LookupAttribute(strRuleValue, String.Empty, String.Empty, "453")
            rc = rc & strRuleResult
            Me.AddHistoryLogEntryLookupTableRule(67017, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Value, "Slider Aluminum Interior Color Code Simplified")
            strRuleResult = "PITV"
            rc = rc & strRuleResult
            Me.AddHistoryLogEntryStandardValueRule(67012, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Value, "PITV")
        End If
        ' --- RV49 
        blnSimpleCondition = AssemblyID = 127
        ' As in R67011, the suffix depends only on AssemblyID, but here it carries a leading dash.
        ' No new rule properties are set, so oRule still holds those set for 67017.
        If blnSimpleCondition = True Then
            strRuleResult = "-L"
            rc = rc & strRuleResult
            Me.AddHistoryLogEntryStandardValueRule(67696, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Value, "-L")
        End If
        ' --- RV50 
        blnSimpleCondition = AssemblyID = 128
        If blnSimpleCondition = True Then
            strRuleResult = "-R"
            rc = rc & strRuleResult
            Me.AddHistoryLogEntryStandardValueRule(67697, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Value, "-R")
        End If

        Return rc

    End Function
#End Region

#Region "GetWindowPartIDValue Assembly 381 Method"

    ''' <summary>
    ''' Replaces rc with the fixed "USE__RAW" on every call, whatever the part, window or incoming
    ''' string. The history entry is marked Replaced to match.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case381_R88460(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC381) As String

        Dim strRuleResult As String = String.Empty
        Dim blnSimpleCondition As Boolean

        ' --- RV47 
        blnSimpleCondition = True
        If blnSimpleCondition = True Then
            strRuleResult = "USE__RAW"
            rc = strRuleResult
            Me.AddHistoryLogEntryStandardValueRule(88459, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Replaced, BomHistoryTargets.Value, "USE__RAW")
        End If

        Return rc

    End Function
#End Region 'Window Part ID Get (Configured) 

#Region "GetWindowPartIDValue Assembly 382 Method"

    ''' <summary>
    ''' Builds the 382 part ID independently of the 381 functions. A new BOMRule is linked to the
    ''' source window, its parent wrapping and its grille app. The result is "HA___", then either a
    ''' frame color lookup code or "W", then "VIC" and the value of the GETCURRENTAINST718 custom
    ''' function. For example, when the AcI718Cs condition is true and the custom function returns
    ''' N, the result is "HA___WVIC" &amp; N.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case382(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim Rc As String = String.Empty
        Dim v_SourceWindow As AWindow = SourceWindow
        Dim oParentWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oParentWrapping = v_SourceWindow.ParentWrapping
        oGrilleApp = v_SourceWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = v_SourceWindow
        oRule.Wrapping = oParentWrapping
        oRule.GrilleApp = oGrilleApp

        Dim strRuleValue As String
        Dim strRuleResult As String = String.Empty
        strRuleValue = ""
        Dim blnSimpleCondition As Boolean

        Dim winProps As New WindowInfo_WNPC382(v_SourceWindow)

        ' The custom condition and the custom value call below both use oBOMLookup, so both are
        ' evaluated against the same window and assembly.
        Dim oBOMLookup As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        '	--- PC2_BC1 
        blnSimpleCondition = True
        If blnSimpleCondition = True Then
            strRuleResult = "HA___"
            Rc = strRuleResult
            Me.AddHistoryLogEntryStandardValueRule(61636, Rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Replaced, BomHistoryTargets.Value, "HA___")
        End If
        ' --- PC2_RV55
        oRule.SetMainProperties(61639, 0, 0, 382, 0, 0)
        ' The AcI718Cs custom condition is evaluated at most once per winProps. The CFNotSet flag
        ' is cleared after the first evaluation, and PC2_RV57 reuses the cached CF value. Both
        ' rules repeat the guard, so each still gets a value if the other is moved or removed.
        If winProps.CFNotSet_AcI718Cs = True Then
            winProps.CF_AcI718Cs = CustomCondition("AcI718Cs", New CustomBOMValueConditionParam(oBOMLookup))
            winProps.CFNotSet_AcI718Cs = False
        End If
        ' Testing for False here and for True in PC2_RV57 makes the two rules exclusive. A false
        ' condition appends the frame PVC color from table "382"; a true one appends "W".
        blnSimpleCondition = winProps.CF_AcI718Cs = False
        If blnSimpleCondition = True Then
            oRule.SetLookupProperties(335, 382, "Frame PVC Color Code (EntranceDoor)")
            strRuleValue = CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Simple, winProps.QV2_ColorFinish_FrameOptionsColorAnswer, RuleSections.Value, "Color / Finish", "Frame Options Color"))
            strRuleResult = Me.DataAccess.LookupAttribute(strRuleValue, String.Empty, String.Empty, "382")
            Rc = Rc & strRuleResult
            Me.AddHistoryLogEntryLookupTableRule(61639, Rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Value, "Frame PVC Color Code (EntranceDoor)")
        End If
        ' --- PC2_RV57
        If winProps.CFNotSet_AcI718Cs = True Then
            winProps.CF_AcI718Cs = CustomCondition("AcI718Cs", New CustomBOMValueConditionParam(oBOMLookup))
            winProps.CFNotSet_AcI718Cs = False
        End If
        blnSimpleCondition = winProps.CF_AcI718Cs = True
        If blnSimpleCondition = True Then
            strRuleResult = "W"
            Rc = Rc & strRuleResult
            Me.AddHistoryLogEntryStandardValueRule(64318, Rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Value, "W")
        End If

        '- Added to fetch the value of GetCurrentAInst718
        ' --- PC2_RV56 
        blnSimpleCondition = True
        ' This block is unconditional, so every 382 part ID ends with "VIC" followed by the custom
        ' value. Its history entry is logged as a custom-function rule rather than a lookup.
        If blnSimpleCondition = True Then
            strRuleResult = "VIC"
            Rc = Rc & strRuleResult
            Me.AddHistoryLogEntryStandardValueRule(62904, Rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Value, "VIC")
            strRuleResult = CustomBOMValue("GETCURRENTAINST718", New CustomBOMValueParam(oBOMLookup))
            Rc = Rc & strRuleResult
            Me.AddHistoryLogEntryCustomFunctionRule(62894, Rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Value, "GETCURRENTAINST718")
        End If

        Return Rc

    End Function
#End Region

#Region "GetWindowPartIDValue Assembly 364 Method"

    ''' <summary>
    ''' Builds the 364 part ID: "AH__" on every call, then "WDIX2" for a 9 1/4" or 9 1/2" extension
    ''' and "WDIX1" for an 8 1/4" or 8 1/2" extension. Both rules compare the same extension answer
    ''' against different values, so at most one code is added. Any other answer leaves just "AH__".
    ''' </summary>
    Private Function GetWindowPartIDValue_Case364(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String

        Dim Rc As String = String.Empty
        Dim v_SourceWindow As AWindow = SourceWindow
        Dim oParentWrapping As MIREVELWrapping = Nothing
        Dim oGrilleApp As AGrilleApp = Nothing
        oParentWrapping = v_SourceWindow.ParentWrapping
        oGrilleApp = v_SourceWindow.Grilleapp

        Dim oRule As New BOMRule
        oRule.Window = v_SourceWindow
        oRule.Wrapping = oParentWrapping
        oRule.GrilleApp = oGrilleApp

        Dim strRuleResult As String = String.Empty
        Dim blnSimpleCondition As Boolean

        Dim winProps As New WindowInfo_WNPC364(v_SourceWindow)

        ' --- RV17
        blnSimpleCondition = True
        If blnSimpleCondition = True Then
            strRuleResult = "AH__"
            Rc = strRuleResult
            Me.AddHistoryLogEntryStandardValueRule(60831, Rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Replaced, BomHistoryTargets.Value, "AH__")
        End If
        ' --- RV24 
        oRule.SetMainProperties(60832, 0, 0, 364, 0, 0)
        blnSimpleCondition = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Simple, winProps.QV2_Frame_OtherJambExtensionWidthAnswer, RuleSections.Condition, "Frame", "Other Jamb Extension Width")) = "9 1/4"" (Extended to Interior)" OrElse
                 CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Simple, winProps.QV2_Frame_OtherJambExtensionWidthAnswer, RuleSections.Condition, "Frame", "Other Jamb Extension Width")) = "9 1/2"" Extended to Interior"
        If blnSimpleCondition = True Then
            strRuleResult = "WDIX2"
            Rc = Rc & strRuleResult
            Me.AddHistoryLogEntryStandardValueRule(60832, Rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Value, "WDIX2")
        End If
        ' --- RV25 
        oRule.SetMainProperties(60833, 0, 0, 364, 0, 0)
        blnSimpleCondition = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Simple, winProps.QV2_Frame_OtherJambExtensionWidthAnswer, RuleSections.Condition, "Frame", "Other Jamb Extension Width")) = "8 1/4"" (Extended to Interior)" OrElse
                CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Simple, winProps.QV2_Frame_OtherJambExtensionWidthAnswer, RuleSections.Condition, "Frame", "Other Jamb Extension Width")) = "8 1/2"" Extended to Interior"
        If blnSimpleCondition = True Then
            strRuleResult = "WDIX1"
            Rc = Rc & strRuleResult
            Me.AddHistoryLogEntryStandardValueRule(60833, Rc, AssemblyID, -1, PartID, -1, BomHistoryActions.Added, BomHistoryTargets.Value, "WDIX1")
        End If
        Return Rc

    End Function
#End Region

End Class
