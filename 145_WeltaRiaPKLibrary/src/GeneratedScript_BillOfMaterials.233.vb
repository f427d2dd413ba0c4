' Computes the string value of bill-of-materials window instructions 1016, 1020 and 1023 for one
' window, assembly and instruction, logging a history entry for each rule that sets or adds to the
' value. Each case method starts from "0", builds a BOMRule from the window, its parent wrapping
' and grille app, and, for listed series IDs, passes the running value to rule methods that return
' its replacement. Values travel as strings: add-rules parse to Single, sum and format back, while
' set-rules overwrite. For 1023, call-frame width conditions are computed lazily and cached on the
' WindowInfo_WNAIV1023 object, so later rule methods reuse them.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "BOM Window Instruction Rules"

    REM Case 1016
    Private Function GetWindowInstructionValue_Case1016(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' m_szRuleValue is the running result; it is handed to each rule method in turn and
        ' replaced by what that method returns.
        Dim m_szRuleValue As String = String.Empty
        Dim m_oWindow As AWindow = SourceWindow
        Dim m_oVSAWrapping As MIREVELWrapping = Nothing, m_oGrilleApp As AGrilleApp = Nothing
        ' The parent wrapping and grille app are taken from the window so that oRule carries all
        ' three objects into the rule methods and their CSRuleVariableValue lookups.
        m_oVSAWrapping = m_oWindow.ParentWrapping
        m_oGrilleApp = m_oWindow.Grilleapp

        REM Create Rule Object
        Dim oRule As New BOMRule With {.Window = m_oWindow, .Wrapping = m_oVSAWrapping, .GrilleApp = m_oGrilleApp}
        Dim m_szValue As String = String.Empty


        REM Retrieve custom window instruction properties
        Dim winProps As New WindowInfo_WNAIV1016(m_oWindow)

        ' The default of "0" is always applied and logged under rule 76298 before any
        ' series-specific rule, so an add-rule later starts from a numeric total instead of an
        ' empty string.
        If True Then
            m_szValue = "0"
            m_szRuleValue = m_szValue
            AddHistoryLogEntryStandardValueRule(76298, m_szRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "0")

        End If


        ' Only series IDs 2, 4, 5, 6, 19, 21, 22, 23 and 24 reach the door-model rule; any other
        ' series returns the default "0" unchanged.
        If winProps.iSeriesID = 5 OrElse winProps.iSeriesID = 4 OrElse winProps.iSeriesID = 2 OrElse winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 6 OrElse winProps.iSeriesID = 21 OrElse winProps.iSeriesID = 22 OrElse winProps.iSeriesID = 23 OrElse winProps.iSeriesID = 24 Then
            m_szRuleValue = GetWindowInstructionValue_Case1016_R76737(AssemblyID, InstructionID, m_szRuleValue, oRule, winProps)
        End If

        ' The result is a number as text, or the formatted error message when an add-rule could
        ' not start from a value.
        Return m_szRuleValue

    End Function

    ''' <summary>
    ''' Adds 180 to the incoming value when the garden door model answer is "Embossed" or "Flat",
    ''' and otherwise returns rc untouched without logging anything.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1016_R76737(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1016) As String

        Dim m_szValue As String = String.Empty
        ' Despite the prefix, m_szTotal and m_szQuantity are Single accumulators filled by
        ' FormatAsSingle, not strings.
        Dim m_szTotal As Single = 0
        Dim m_szQuantity As Single = 0


        ' oRule is stamped with rule 76605 and instruction 1016 before its condition is evaluated,
        ' since the same oRule object is passed into each CSRuleVariableValue call.
        oRule.SetMainProperties(76605, 0, 1016, 0, 0, 0)
        ' The door-model answer is looked up a second time only when the first comparison fails,
        ' because OrElse short-circuits on "Embossed".
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV2_Garden_DoorModelAnswer, 0, "Garden", "Door Model")) = "Embossed" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Garden_DoorModelAnswer", RuleVariableTypes.Question, winProps.QV2_Garden_DoorModelAnswer, 0, "Garden", "Door Model")) = "Flat" Then
            m_szValue = "180"
            ' Example: rc "0" parses to 0, "180" parses to 180, so the sum 180 is formatted back
            ' into rc; if only the constant failed to parse, rc would take "180" as is.
            If FormatAsSingle(rc, m_szTotal) Then
                If FormatAsSingle(m_szValue, m_szQuantity) Then
                    m_szTotal += m_szQuantity : rc = SingleToString(m_szTotal)
                Else : rc = m_szValue
                End If
            Else
                ' When rc is not numeric, an empty rc becomes the error message built from
                ' m_sError with the rule number and "add to", while a non-empty, non-numeric rc is
                ' left as it was.
                If rc.Length = 0 Then : rc = String.Format(Me.m_sError, "76605", "add to")
                End If
            End If
            ' The history entry is written whenever the condition held, with the resulting rc,
            ' whether the addition succeeded or rc holds an error message.
            AddHistoryLogEntryStandardValueRule(76605, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "180")
        End If


        Return rc

    End Function

    REM Case 1020
    Private Function GetWindowInstructionValue_Case1020(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        ' Instruction 1020 has no conditional rules, so its value is always the logged default.
        Dim m_szRuleValue As String = String.Empty
        Dim m_oWindow As AWindow = SourceWindow
        Dim m_oVSAWrapping As MIREVELWrapping = Nothing, m_oGrilleApp As AGrilleApp = Nothing
        m_oVSAWrapping = m_oWindow.ParentWrapping
        m_oGrilleApp = m_oWindow.Grilleapp

        REM Create Rule Object
        Dim oRule As New BOMRule With {.Window = m_oWindow, .Wrapping = m_oVSAWrapping, .GrilleApp = m_oGrilleApp}
        Dim m_szValue As String = String.Empty


        If True Then
            m_szValue = "0"
            m_szRuleValue = m_szValue
            ' Rule 76299 records the fixed "0" that this case returns.
            AddHistoryLogEntryStandardValueRule(76299, m_szRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "0")

        End If


        ' Always "0" for this instruction.
        Return m_szRuleValue

    End Function

    REM Case 1023
    Private Function GetWindowInstructionValue_Case1023(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim m_szRuleValue As String = String.Empty
        Dim m_oWindow As AWindow = SourceWindow
        Dim m_oVSAWrapping As MIREVELWrapping = Nothing, m_oGrilleApp As AGrilleApp = Nothing
        m_oVSAWrapping = m_oWindow.ParentWrapping
        m_oGrilleApp = m_oWindow.Grilleapp

        REM Create Rule Object
        Dim oRule As New BOMRule With {.Window = m_oWindow, .Wrapping = m_oVSAWrapping, .GrilleApp = m_oGrilleApp}
        Dim m_szValue As String = String.Empty

        REM Retrieve custom window instruction properties
        Dim winProps As New WindowInfo_WNAIV1023(m_oWindow)
        ' oAttributes wraps the window and assembly for the custom call-frame width conditions
        ' evaluated in the rule methods.
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' The "0" default is logged under rule 76300 and is what series other than 19 and 24
        ' return.
        If True Then
            m_szValue = "0"
            m_szRuleValue = m_szValue
            AddHistoryLogEntryStandardValueRule(76300, m_szRuleValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "0")

        End If


        ' Only series 19 and 24 get the call-frame width and jamb rules.
        If winProps.iSeriesID = 19 OrElse winProps.iSeriesID = 24 Then
            m_szRuleValue = GetWindowInstructionValue_Case1023_R76352(AssemblyID, InstructionID, m_szRuleValue, oRule, winProps, oAttributes)
        End If

        Return m_szRuleValue

    End Function

    ''' <summary>
    ''' Sets a base value from the call-frame width conditions, then runs up to four jamb or
    ''' nail-fin rules, each of which receives the current rc and returns the new one.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1023_R76352(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1023, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim m_szValue As String = String.Empty

        ' Each CFNotSet flag marks a condition not yet computed; after the first CustomCondition
        ' call the result is stored in the matching CF field and the flag cleared, so later checks
        ' on the same winProps reuse it.
        If winProps.CFNotSet_isCallFrameWidth4 Then : winProps.CF_isCallFrameWidth4 = CustomCondition("isCallFrameWidth(4)", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_isCallFrameWidth4 = False
        End If
        Dim m_bCondition As Boolean = winProps.CF_isCallFrameWidth4
        ' Width 5 is computed only when width 4 is false, and width 6 only when both are false;
        ' any of the three selects the same value.
        If Not m_bCondition Then
            If winProps.CFNotSet_isCallFrameWidth5 Then : winProps.CF_isCallFrameWidth5 = CustomCondition("isCallFrameWidth(5)", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_isCallFrameWidth5 = False
            End If
            m_bCondition = winProps.CF_isCallFrameWidth5
        End If
        If Not m_bCondition Then
            If winProps.CFNotSet_isCallFrameWidth6 Then : winProps.CF_isCallFrameWidth6 = CustomCondition("isCallFrameWidth(6)", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_isCallFrameWidth6 = False
            End If
            m_bCondition = winProps.CF_isCallFrameWidth6
        End If
        ' This is a set, not an add: rc is overwritten with "270" regardless of the default it
        ' held.
        If m_bCondition Then
            m_szValue = "270"
            rc = m_szValue
            AddHistoryLogEntryStandardValueRule(76351, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "270")
        End If

        ' These width checks are separate Ifs, not an Else chain, so when several are true the
        ' last one wins; for example widths 7 and 9 both true end with rc "600".
        If winProps.CFNotSet_isCallFrameWidth7 Then : winProps.CF_isCallFrameWidth7 = CustomCondition("isCallFrameWidth(7)", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_isCallFrameWidth7 = False
        End If
        If winProps.CF_isCallFrameWidth7 Then
            m_szValue = "311"
            rc = m_szValue
            AddHistoryLogEntryStandardValueRule(76354, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "311")
        End If

        If winProps.CFNotSet_isCallFrameWidth8 Then : winProps.CF_isCallFrameWidth8 = CustomCondition("isCallFrameWidth(8)", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_isCallFrameWidth8 = False
        End If
        If winProps.CF_isCallFrameWidth8 Then
            m_szValue = "338"
            rc = m_szValue
            AddHistoryLogEntryStandardValueRule(76356, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "338")
        End If

        If winProps.CFNotSet_isCallFrameWidth9 Then : winProps.CF_isCallFrameWidth9 = CustomCondition("isCallFrameWidth(9)", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_isCallFrameWidth9 = False
        End If
        If winProps.CF_isCallFrameWidth9 Then
            m_szValue = "600"
            rc = m_szValue
            AddHistoryLogEntryStandardValueRule(76357, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "600")
        End If

        If winProps.CFNotSet_isCallFrameWidth10 Then : winProps.CF_isCallFrameWidth10 = CustomCondition("isCallFrameWidth(10)", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_isCallFrameWidth10 = False
        End If
        If winProps.CF_isCallFrameWidth10 Then
            m_szValue = "660"
            rc = m_szValue
            AddHistoryLogEntryStandardValueRule(76358, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "660")
        End If

        If winProps.CFNotSet_isCallFrameWidth12 Then : winProps.CF_isCallFrameWidth12 = CustomCondition("isCallFrameWidth(12)", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_isCallFrameWidth12 = False
        End If
        ' Width 12 is checked last, so when it holds, "720" overrides any earlier width value.
        If winProps.CF_isCallFrameWidth12 Then
            m_szValue = "720"
            rc = m_szValue
            AddHistoryLogEntryStandardValueRule(76359, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Set, BomHistoryTargets.Value, "720")
        End If


        ' oRule is re-stamped with each rule number before that rule's condition is evaluated and
        ' before it is passed to the rule method.
        oRule.SetMainProperties(76374, 0, 0, 0, 0, 0)
        ' Matches jamb width "5 3/8", "6 5/8" or the standard "7 1/4" answer, or "Other (Jamb
        ' Extension Included)" together with a "9 1/4" (Extended to Interior)" extension.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, 0, "Frame", "Jamb Width")) = "5 3/8""" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, 0, "Frame", "Jamb Width")) = "6 5/8""" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, 0, "Frame", "Jamb Width")) = "7 1/4"" (Standard Jamb Width - No Extension)" OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, 0, "Frame", "Other Jamb Extension Width")) = "9 1/4"" (Extended to Interior)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, 0, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") Then
            rc = GetWindowInstructionValue_Case1023_R76374(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If


        oRule.SetMainProperties(76376, 0, 0, 0, 0, 0)
        ' AndAlso binds tighter than OrElse, so this holds when the jamb width is none of the four
        ' listed answers, or when it is "Other (Jamb Extension Included)" and the extension answer
        ' differs from "9 1/2" Extended to Interior".
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, 0, "Frame", "Jamb Width")) <> "6 5/8""" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, 0, "Frame", "Jamb Width")) <> "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, 0, "Frame", "Jamb Width")) <> "5 3/8""" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, 0, "Frame", "Jamb Width")) <> "7 1/4"" (Standard Jamb Width - No Extension)" OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, 0, "Frame", "Other Jamb Extension Width")) <> "9 1/2"" Extended to Interior" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, 0, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)") Then
            rc = GetWindowInstructionValue_Case1023_R76376(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If


        oRule.SetMainProperties(76389, 0, 0, 0, 0, 0)
        ' Four alternatives, each requiring jamb width "Other (Jamb Extension Included)": an "8
        ' 1/4" or "9 1/4" (Extended to Interior)" extension, or a "Custom" extension whose custom
        ' overall width equals 8.25 or 9.25.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, 0, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, 0, "Frame", "Other Jamb Extension Width")) = "8 1/4"" (Extended to Interior)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, 0, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, 0, "Frame", "Other Jamb Extension Width")) = "9 1/4"" (Extended to Interior)" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, 0, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, 0, "Frame", "Other Jamb Extension Width")) = "Custom" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Question, winProps.QV4_Frame_CustomJambOverallWidthFloatValue, 0, "Frame", "Custom Jamb Overall Width")) = 8.25 OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_JambWidthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_JambWidthAnswer, 0, "Frame", "Jamb Width")) = "Other (Jamb Extension Included)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_OtherJambExtensionWidthAnswer", RuleVariableTypes.Question, winProps.QV3_Frame_OtherJambExtensionWidthAnswer, 0, "Frame", "Other Jamb Extension Width")) = "Custom" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV4_Frame_CustomJambOverallWidthFloatValue", RuleVariableTypes.Question, winProps.QV4_Frame_CustomJambOverallWidthFloatValue, 0, "Frame", "Custom Jamb Overall Width")) = 9.25 Then
            rc = GetWindowInstructionValue_Case1023_R76389(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If


        oRule.SetMainProperties(76424, 0, 0, 0, 0, 0)
        ' The nail-fin rule runs after the jamb rules and receives whatever value they produced.
        If CSRuleVariableValue(oRule, New RuleVariable("QV5_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Question, winProps.QV5_Frame_BrickmouldorNailFinAnswer, 0, "Frame", "Brickmould or Nail Fin")) = "Nail Fin Only" Then
            rc = GetWindowInstructionValue_Case1023_R76424(AssemblyID, InstructionID, rc, oRule, winProps, oAttributes)
        End If


        ' The jamb conditions are not mutually exclusive: jamb "Other" with a "9 1/4" (Extended to
        ' Interior)" extension satisfies 76374, the second branch of 76376 and 76389, so all three
        ' rule methods run in that order on the same rc.
        Return rc

    End Function

    ''' <summary>
    ''' Adds a width-dependent amount to rc: 30 for widths 4 to 6, 40 for 7 or 8, 45 for 9 or 10 and
    ''' 60 for 12, each under its own history rule.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1023_R76374(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV1023, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        Dim m_szValue As String = String.Empty
        Dim m_szTotal As Single = 0
        Dim m_szQuantity As Single = 0


        ' When called from GetWindowInstructionValue_Case1023_R76352 these conditions are normally
        ' cached already, so no new CustomCondition call is made for them here.
        If winProps.CFNotSet_isCallFrameWidth4 Then : winProps.CF_isCallFrameWidth4 = CustomCondition("isCallFrameWidth(4)", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_isCallFrameWidth4 = False
        End If
        Dim m_bCondition As Boolean = winProps.CF_isCallFrameWidth4
        If Not m_bCondition Then
            If winProps.CFNotSet_isCallFrameWidth5 Then : winProps.CF_isCallFrameWidth5 = CustomCondition("isCallFrameWidth(5)", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_isCallFrameWidth5 = False
            End If
            m_bCondition = winProps.CF_isCallFrameWidth5
        End If
        If Not m_bCondition Then
            If winProps.CFNotSet_isCallFrameWidth6 Then : winProps.CF_isCallFrameWidth6 = CustomCondition("isCallFrameWidth(6)", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_isCallFrameWidth6 = False
            End If
            m_bCondition = winProps.CF_isCallFrameWidth6
        End If
        If m_bCondition Then
            m_szValue = "30"
            ' Example: width 7 true gave rc "311" earlier; the width 7/8 group below adds 40,
            ' giving "351".
            If FormatAsSingle(rc, m_szTotal) Then
                If FormatAsSingle(m_szValue, m_szQuantity) Then
                    m_szTotal += m_szQuantity : rc = SingleToString(m_szTotal)
                Else : rc = m_szValue
                End If
            Else
                ' An empty rc gets the m_sError message with rule 76369; a non-numeric rc that
                ' already holds text passes through, and every later add in this method skips it
                ' the same way.
                If rc.Length = 0 Then : rc = String.Format(Me.m_sError, "76369", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(76369, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "30")
        End If

        ' m_bCondition is reused, not redeclared, so it must be reassigned from width 7 before the
        ' width 8 fallback is considered.
        If winProps.CFNotSet_isCallFrameWidth7 Then : winProps.CF_isCallFrameWidth7 = CustomCondition("isCallFrameWidth(7)", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_isCallFrameWidth7 = False
        End If
        m_bCondition = winProps.CF_isCallFrameWidth7
        If Not m_bCondition Then
            If winProps.CFNotSet_isCallFrameWidth8 Then : winProps.CF_isCallFrameWidth8 = CustomCondition("isCallFrameWidth(8)", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_isCallFrameWidth8 = False
            End If
            m_bCondition = winProps.CF_isCallFrameWidth8
        End If
        If m_bCondition Then
            m_szValue = "40"
            If FormatAsSingle(rc, m_szTotal) Then
                If FormatAsSingle(m_szValue, m_szQuantity) Then
                    m_szTotal += m_szQuantity : rc = SingleToString(m_szTotal)
                Else : rc = m_szValue
                End If
            Else
                If rc.Length = 0 Then : rc = String.Format(Me.m_sError, "76371", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(76371, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "40")
        End If

        ' Width 10 is only computed when width 9 is false; either one adds 45.
        If winProps.CFNotSet_isCallFrameWidth9 Then : winProps.CF_isCallFrameWidth9 = CustomCondition("isCallFrameWidth(9)", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_isCallFrameWidth9 = False
        End If
        m_bCondition = winProps.CF_isCallFrameWidth9
        If Not m_bCondition Then
            If winProps.CFNotSet_isCallFrameWidth10 Then : winProps.CF_isCallFrameWidth10 = CustomCondition("isCallFrameWidth(10)", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_isCallFrameWidth10 = False
            End If
            m_bCondition = winProps.CF_isCallFrameWidth10
        End If
        If m_bCondition Then
            m_szValue = "45"
            If FormatAsSingle(rc, m_szTotal) Then
                If FormatAsSingle(m_szValue, m_szQuantity) Then
                    m_szTotal += m_szQuantity : rc = SingleToString(m_szTotal)
                Else : rc = m_szValue
                End If
            Else
                If rc.Length = 0 Then : rc = String.Format(Me.m_sError, "76372", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(76372, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "45")
        End If

        If winProps.CFNotSet_isCallFrameWidth12 Then : winProps.CF_isCallFrameWidth12 = CustomCondition("isCallFrameWidth(12)", New CustomBOMValueConditionParam(oAttributes)) : winProps.CFNotSet_isCallFrameWidth12 = False
        End If
        ' Width 12 is its own group, so it adds 60 on top of any earlier group that also matched.
        If winProps.CF_isCallFrameWidth12 Then
            m_szValue = "60"
            If FormatAsSingle(rc, m_szTotal) Then
                If FormatAsSingle(m_szValue, m_szQuantity) Then
                    m_szTotal += m_szQuantity : rc = SingleToString(m_szTotal)
                Else : rc = m_szValue
                End If
            Else
                If rc.Length = 0 Then : rc = String.Format(Me.m_sError, "76373", "add to")
                End If
            End If
            AddHistoryLogEntryStandardValueRule(76373, rc, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "60")
        End If


        ' The accumulated value, or the unchanged or error text when parsing failed, goes back to
        ' the caller as the new rc.
        Return rc

    End Function

#End Region

End Class
