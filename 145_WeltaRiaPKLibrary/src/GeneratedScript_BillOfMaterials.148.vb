' Computes working values for three bill-of-materials instructions of a window, each returned as a
' string built by a chain of rules that run in a fixed order, where a later matching rule
' overwrites what an earlier one set. Each case function wraps the window, its parent wrapping and
' its grille app in a BOMRule. It reads question answers through a case-specific WindowInfo object
' or through base-class lookups, and records every assignment or addition in the history log under
' that rule's number. Case 667 hands its last step to a helper that takes the running value as a
' parameter and returns it, changed or unchanged.
Imports ZALDETIA.DataLayer
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials
#Region "Private Subs"
    ''' <summary>
    ''' Returns the Dynastie moulding installation answer. It reads the door panel question for
    ''' every product type except Ares, and the sidelite panel question for Ares. The two
    ''' product-type tests are complements, so exactly one lookup runs, and its string is returned
    ''' as it is, empty or not.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case669(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oWindow As WeltaRia.AWindow
        Dim sReturnValue As String = String.Empty
        oWindow = SourceWindow
        oWrapping = oWindow.ParentWrapping()
        Dim oGrilleapp As WeltaRia.AGrilleApp = Nothing
        oGrilleapp = oWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleapp
        '---------------------------------------------------------------
        'Dynastie Moulding Installation
        '---------------------------------------------------------------
        Dim sWindowAnswerStr As String = String.Empty
        ' The WindowInfo object supplies iPType, the product type that decides which panel's
        ' question is read below.
        Dim winProps As WindowInfo_WNAIV669 = New WindowInfo_WNAIV669(oWindow)
        ' The lookup attributes bind each question lookup to this source window and assembly.
        Dim oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        '2014.06.24
        'Major changes to this rule
        'Reference BOM 1.0 row 669
        If winProps.iPType <> WeltaRia.ProductTypes.Ares Then
            sWindowAnswerStr = GetWindowQuestionCurrentStringValue(oAttributes, "Door Panel", "Dynastie Moulding Installation")
            sReturnValue = sWindowAnswerStr
            ' The entry records the assignment as a virtual-function rule, passing the section and
            ' question names as its arguments, so the history shows where the value came from.
            AddHistoryLogEntryVirtualFunctionRule(57370, sReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assign, NonCS_BillOfMaterials.BomHistoryTargets.WorkingValue, "Get Question String Value (Window)", New String() {"Door Panel", "Dynastie Moulding Installation"})

        End If
        If winProps.iPType = WeltaRia.ProductTypes.Ares Then
            sWindowAnswerStr = GetWindowQuestionCurrentStringValue(oAttributes, "Sidelite Panel", "Sidelite Dynastie Moulding Installation Option")
            sReturnValue = sWindowAnswerStr
            AddHistoryLogEntryVirtualFunctionRule(57371, sReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assign, NonCS_BillOfMaterials.BomHistoryTargets.WorkingValue, "Get Question String Value (Window)", New String() {"Sidelite Panel", "Sidelite Dynastie Moulding Installation Option"})

        End If
        Return sReturnValue
    End Function
    ''' <summary>
    ''' Builds the value in ordered steps. It takes one of four Noble panel widths of the current
    ''' assembly, chosen by AssemblyID, and adds 2. It resets the value to 0 for custom Dynastie
    ''' patterns. Last, the helper may replace it with 23 or 9 when a prestige moulding style is
    ''' set. Because each step overwrites the previous result, reordering the blocks changes which
    ''' rule wins.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case667(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oWindow As WeltaRia.AWindow
        Dim sReturnValue As String = String.Empty
        oWindow = SourceWindow
        oWrapping = oWindow.ParentWrapping()
        Dim oGrilleapp As WeltaRia.AGrilleApp = Nothing
        oGrilleapp = oWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleapp
        Dim sOtherAssemblyString As String = String.Empty
        Dim sOtherAssemblyString2 As String = String.Empty
        ' These two are Singles despite their prefix; FormatAsSingle fills them from strings
        ' before they are added.
        Dim sPreviousValue As Single = 0
        Dim sOtherAssemblyValue As Single = 0
        ' The WindowInfo object provides the product type and each question answer passed into a
        ' RuleVariable. Each RuleVariable also carries the section and question text of its
        ' answer.
        Dim winProps As WindowInfo_WNAIV667 = New WindowInfo_WNAIV667(oWindow)
        Dim oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        '2014.06.24
        'Major changes in this method (resembles Excel more closely)
        'Reference BOM 1.0 rows 667, 73335, 73336, and 73337
        If AssemblyID = 139 OrElse AssemblyID = 143 OrElse AssemblyID = 147 OrElse AssemblyID = 151 _
            OrElse AssemblyID = 155 Then
            ' IDs 139 to 158 form four interleaved sets spaced four apart: 139, 143 and so on read
            ' panel #1, 140, 144 and so on read panel #2, and likewise for #3 and #4. For example,
            ' 148 is 140 plus 8 and reads Noble Panel #2 Width. Any other AssemblyID leaves
            ' sReturnValue empty here.
            sOtherAssemblyString = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #1 Width")
            sReturnValue = sOtherAssemblyString
            AddHistoryLogEntryVirtualFunctionRule(57286, sReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assign, NonCS_BillOfMaterials.BomHistoryTargets.WorkingValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Noble Panel #1 Width"})
        End If
        ' The four ID sets do not overlap, so at most one of these four width lookups runs.
        If AssemblyID = 140 OrElse AssemblyID = 144 OrElse AssemblyID = 148 OrElse AssemblyID = 152 _
            OrElse AssemblyID = 156 Then
            sOtherAssemblyString = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #2 Width")
            sReturnValue = sOtherAssemblyString
            AddHistoryLogEntryVirtualFunctionRule(57287, sReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assign, NonCS_BillOfMaterials.BomHistoryTargets.WorkingValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Noble Panel #2 Width"})
        End If
        If AssemblyID = 141 OrElse AssemblyID = 145 OrElse AssemblyID = 149 OrElse AssemblyID = 153 _
            OrElse AssemblyID = 157 Then
            sOtherAssemblyString = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #3 Width")
            sReturnValue = sOtherAssemblyString
            AddHistoryLogEntryVirtualFunctionRule(57288, sReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assign, NonCS_BillOfMaterials.BomHistoryTargets.WorkingValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Noble Panel #3 Width"})
        End If
        If AssemblyID = 142 OrElse AssemblyID = 146 OrElse AssemblyID = 150 OrElse AssemblyID = 154 _
            OrElse AssemblyID = 158 Then
            sOtherAssemblyString = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Noble Panel #4 Width")
            sReturnValue = sOtherAssemblyString
            AddHistoryLogEntryVirtualFunctionRule(57289, sReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assign, NonCS_BillOfMaterials.BomHistoryTargets.WorkingValue, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Noble Panel #4 Width"})
        End If
        ' This add step runs for every AssemblyID. If the width parses as a Single, it becomes
        ' width plus 2. For example, a width string of 30.5 becomes SingleToString of 32.5.
        If True Then
            sOtherAssemblyString2 = "2"
            '2014.10.15
            'Use better methods for adding up working values
            If FormatAsSingle(sReturnValue, sPreviousValue) Then
                ' If the width parses but the constant does not, the constant itself is returned.
                ' If the width is non-empty but does not parse, it is left unchanged.
                If FormatAsSingle(sOtherAssemblyString2, sOtherAssemblyValue) Then
                    sPreviousValue += sOtherAssemblyValue
                    sReturnValue = SingleToString(sPreviousValue)
                Else
                    sReturnValue = sOtherAssemblyString2
                End If
            ElseIf sReturnValue.Length = 0 Then
                ' An empty width, as for an AssemblyID outside 139 to 158, becomes the m_sError
                ' text filled with this rule's number and the verb. The caller then receives that
                ' message instead of an empty string.
                sReturnValue = String.Format(m_sError, "57282", "add to")
            End If
            ' The step is logged with action Add under its rule number on every path through the
            ' branches above, including when the value became the message text.
            AddHistoryLogEntryStandardValueRule(57282, sReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Add, NonCS_BillOfMaterials.BomHistoryTargets.WorkingValue, "2")
        End If
        ' From here on, each rule stamps its own number on oRule before its conditions are
        ' evaluated, so the CSRuleVariableValue calls in that block run under that rule's main
        ' properties.
        oRule.SetMainProperties(62226, 0, 667, 0, 0, 0)
        ' The value is reset to 0 when either the door panel or the sidelite panel has Dynastie
        ' Moulding Pattern together with a Custom Pattern executive panel. This discards the width
        ' plus 2. Unlike the other rules here, this test does not check the product type.
        If (CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_SteelSlabStyleAnswer", RuleVariableTypes.Question, winProps.QV2_DoorPanel_SteelSlabStyleAnswer, RuleSections.None, "Door Panel", "Steel Slab Style")) = "Dynastie Moulding Pattern" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV3_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.Question, winProps.QV3_DoorPanel_ExecutivePanelAnswer, RuleSections.None, "Door Panel", "Executive Panel")) = "Custom Pattern") _
            OrElse (CSRuleVariableValue(oRule, New RuleVariable("QV5_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.Question, winProps.QV5_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.None, "Sidelite Panel", "Steel Sidelite Style")) = "Dynastie Moulding Pattern" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV6_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.Question, winProps.QV6_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Executive Panel")) = "Custom Pattern") Then
            sOtherAssemblyString2 = "0"
            sReturnValue = sOtherAssemblyString2
            AddHistoryLogEntryStandardValueRule(62226, sReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assign, NonCS_BillOfMaterials.BomHistoryTargets.WorkingValue, "0")
        End If
        oRule.SetMainProperties(73336, 0, 0, 0, 0, 0)
        ' The helper runs only when the prestige moulding style of the panel that matches the
        ' product type is answered with something other than None or Unanswered. The door panel is
        ' used for non-Ares products and the sidelite panel for Ares. Because the helper runs
        ' last, it can overwrite the 0 set above.
        If (winProps.iPType <> WeltaRia.ProductTypes.Ares _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_PrestigeMouldingStyleAnswer", RuleVariableTypes.Question, winProps.QV7_DoorPanel_PrestigeMouldingStyleAnswer, RuleSections.None, "Door Panel", "Prestige Moulding Style")) <> "None" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_DoorPanel_PrestigeMouldingStyleAnswer", RuleVariableTypes.Question, winProps.QV7_DoorPanel_PrestigeMouldingStyleAnswer, RuleSections.None, "Door Panel", "Prestige Moulding Style")) <> "Unanswered") _
            OrElse (winProps.iPType = WeltaRia.ProductTypes.Ares _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.Question, winProps.QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Prestige Moulding Style")) <> "None" _
            AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.Question, winProps.QV8_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Prestige Moulding Style")) <> "Unanswered") Then
            ' The running value goes in as rc and comes back either replaced by a constant or
            ' unchanged.
            sReturnValue = GetWindowInstructionValue_Case667_R73336(AssemblyID, InstructionID, sReturnValue, oRule, winProps, oAttributes)
        End If
        Return sReturnValue
    End Function
    ''' <summary>
    ''' Applies two overrides to the incoming value rc. Rule 73335 sets 23 for the 3-panel and
    ''' 2-panel XE slab styles of the panel that matches the product type. Rule 73337 sets 9 for the
    ''' 1-panel XE sidelite styles and is checked only for Ares. If neither matches, rc is returned
    ''' exactly as passed in.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case667_R73336(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNAIV667, ByVal oAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes) As String
        Dim m_sValue As String = String.Empty
        oRule.SetMainProperties(73335, 0, 667, 0, 0, 0)
        ' Non-Ares products are decided by the door panel slab style and Ares products by the
        ' sidelite style. The same three style strings are accepted for either panel.
        If (winProps.iPType <> WeltaRia.ProductTypes.Ares AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_SteelSlabStyleAnswer", RuleVariableTypes.Question, winProps.QV2_DoorPanel_SteelSlabStyleAnswer, RuleSections.None, "Door Panel", "Steel Slab Style")) = "3-Panel XE Slab") _
            OrElse (winProps.iPType <> WeltaRia.ProductTypes.Ares AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_SteelSlabStyleAnswer", RuleVariableTypes.Question, winProps.QV2_DoorPanel_SteelSlabStyleAnswer, RuleSections.None, "Door Panel", "Steel Slab Style")) = "2-Panel 36 XE Slab") _
            OrElse (winProps.iPType <> WeltaRia.ProductTypes.Ares AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_SteelSlabStyleAnswer", RuleVariableTypes.Question, winProps.QV2_DoorPanel_SteelSlabStyleAnswer, RuleSections.None, "Door Panel", "Steel Slab Style")) = "2-Panel 48 XE Slab") _
            OrElse (winProps.iPType = WeltaRia.ProductTypes.Ares AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.Question, winProps.QV5_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.None, "Sidelite Panel", "Steel Sidelite Style")) = "3-Panel XE Slab") _
            OrElse (winProps.iPType = WeltaRia.ProductTypes.Ares AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.Question, winProps.QV5_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.None, "Sidelite Panel", "Steel Sidelite Style")) = "2-Panel 36 XE Slab") _
            OrElse (winProps.iPType = WeltaRia.ProductTypes.Ares AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.Question, winProps.QV5_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.None, "Sidelite Panel", "Steel Sidelite Style")) = "2-Panel 48 XE Slab") Then
            m_sValue = "23"
            rc = m_sValue
            AddHistoryLogEntryStandardValueRule(73335, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assign, NonCS_BillOfMaterials.BomHistoryTargets.WorkingValue, "23")

        End If
        oRule.SetMainProperties(73337, 0, 667, 0, 0, 0)
        ' This rule runs after 73335, but for Ares both rules test the same sidelite answer
        ' against different strings. They can never both match, so the order between them does not
        ' decide the result.
        If (winProps.iPType = WeltaRia.ProductTypes.Ares AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.Question, winProps.QV5_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.None, "Sidelite Panel", "Steel Sidelite Style")) = "1-Panel 36 XE") _
            OrElse (winProps.iPType = WeltaRia.ProductTypes.Ares AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.Question, winProps.QV5_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.None, "Sidelite Panel", "Steel Sidelite Style")) = "1-Panel 48 XE") Then
            m_sValue = "9"
            rc = m_sValue
            AddHistoryLogEntryStandardValueRule(73337, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assign, NonCS_BillOfMaterials.BomHistoryTargets.WorkingValue, "9")
        End If
        Return rc
    End Function
    ''' <summary>
    ''' Maps the frame sill extension answer to a number: 1 1/4 inch gives 6, 2 inch gives 5, 2 1/2
    ''' inch gives 4 and 4 inch gives 3. All four tests compare one answer against distinct strings,
    ''' so at most one assignment happens. Any other answer returns an empty string.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1083(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim oWrapping As WeltaRia.MIREVELWrapping = Nothing
        Dim oWindow As WeltaRia.AWindow
        Dim sReturnValue As String = String.Empty
        oWindow = SourceWindow
        oWrapping = oWindow.ParentWrapping()
        Dim oGrilleapp As WeltaRia.AGrilleApp = Nothing
        oGrilleapp = oWindow.Grilleapp
        Dim oRule As BOMRule = New BOMRule()
        oRule.Window = oWindow
        oRule.Wrapping = oWrapping
        oRule.GrilleApp = oGrilleapp
        Dim m_sValue As String = String.Empty
        Dim winProps As WindowInfo_WNAIV1083 = New WindowInfo_WNAIV1083(oWindow)
        ' Each block sets the same rule number on oRule that it later writes to its history entry.
        oRule.SetMainProperties(84077, 0, 1083, 0, 0, 0)
        ' The doubled quote is Visual Basic's escape inside a string literal, so the compared
        ' answer is 1 1/4 followed by a single inch mark.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillExtensionAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_SillExtensionAnswer, RuleSections.None, "Frame", "Sill Extension")) = "1 1/4""" Then
            m_sValue = "6"
            sReturnValue = m_sValue
            AddHistoryLogEntryStandardValueRule(84077, sReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assign, NonCS_BillOfMaterials.BomHistoryTargets.WorkingValue, "6")
        End If
        oRule.SetMainProperties(84078, 0, 1083, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillExtensionAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_SillExtensionAnswer, RuleSections.None, "Frame", "Sill Extension")) = "2""" Then
            m_sValue = "5"
            sReturnValue = m_sValue
            AddHistoryLogEntryStandardValueRule(84078, sReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assign, NonCS_BillOfMaterials.BomHistoryTargets.WorkingValue, "5")
        End If
        oRule.SetMainProperties(84079, 0, 1083, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillExtensionAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_SillExtensionAnswer, RuleSections.None, "Frame", "Sill Extension")) = "2 1/2""" Then
            m_sValue = "4"
            sReturnValue = m_sValue
            AddHistoryLogEntryStandardValueRule(84079, sReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assign, NonCS_BillOfMaterials.BomHistoryTargets.WorkingValue, "4")
        End If
        oRule.SetMainProperties(84080, 0, 1083, 0, 0, 0)
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_SillExtensionAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_SillExtensionAnswer, RuleSections.None, "Frame", "Sill Extension")) = "4""" Then
            m_sValue = "3"
            sReturnValue = m_sValue
            AddHistoryLogEntryStandardValueRule(84080, sReturnValue, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assign, NonCS_BillOfMaterials.BomHistoryTargets.WorkingValue, "3")
        End If
        Return sReturnValue
    End Function
#End Region
End Class
