' Builds text descriptions of window and door parts for a bill of materials, one private function
' per rule. Each function pieces together a string from fixed text and values read from the
' current assembly with GetOtherAssemblyInstructionValue. After each step it writes a history
' entry holding the string built so far. The first piece replaces the incoming rc (Assign) and
' later pieces are added to it (Concatenate). Optional pieces depend on AssemblyID or on question
' answers read through CSRuleVariableValue, and oRule.SetMainProperties is called with the
' matching rule number before those answers are read.
Imports ZALDETIA.ComponentModel


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "WNPIV Routines"


#Region "Case 417 R56161"

    ''' <summary>
    ''' Builds a glass description: dimensions, thickness, shape and name, then caming, strength and
    ''' energy values depending on the assembly, and finally a template suffix. Example with width
    ''' 30, height 40, thickness 1, shape RECT and name CLEAR, on an assembly other than 73 or 61
    ''' and with the template answer not Yes: the result is 30" X 40" X 1" RECT CLEAR followed by
    ''' three spaces.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case417_R56161(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV417, ByVal winProps As WindowInfo_WNPIV417, ByVal wsProps As WindowSetInfo_WNPIV417, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rcItem As String = String.Empty

        ' rbb0 is reused as the condition flag for every block, so each block sets it again before
        ' its If.
        Dim rbb0 As Boolean = True
        If rbb0 Then
            rcItem = "FOR "
            rc = rcItem
            ' Each history entry gets its own rule number, the whole string built so far, Assign
            ' or Concatenate to match the step, and the literal or lookup names used, so the log
            ' shows how the result grew.
            AddHistoryLogEntryStandardValueRule(65576, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Assign, BomHistoryTargets.Value, "FOR ")

            ' This value is assigned rather than appended, so it replaces the FOR text in rc; the
            ' earlier text remains only in the log entry above.
            rcItem = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Toplite Location")
            rc = rcItem
            AddHistoryLogEntryVirtualFunctionRule(65577, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Assign, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", "Toplite Location")

            ' Assigning again starts the string over from the glass width, so the returned text
            ' begins with the width; the toplite location appears only in its history entry.
            rcItem = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Width")
            rc = rcItem
            AddHistoryLogEntryVirtualFunctionRule(49598, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Assign, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Width")

            ' A doubled quote inside a VB literal is one quote character, so this adds an inch
            ' mark, then space, X, space, for example 30 becomes 30" X .
            rcItem = """ X "
            rc += rcItem
            AddHistoryLogEntryStandardValueRule(49600, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, """ X ")

            rcItem = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Height")
            rc += rcItem
            AddHistoryLogEntryVirtualFunctionRule(49603, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Height")

            rcItem = """ X "
            rc += rcItem
            AddHistoryLogEntryStandardValueRule(49612, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, """ X ")

            rcItem = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Thermo Thickness")
            rc += rcItem
            AddHistoryLogEntryVirtualFunctionRule(49614, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Thermo Thickness")

            rcItem = """ "
            rc += rcItem
            AddHistoryLogEntryStandardValueRule(49606, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, """ ")

            rcItem = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Shape")
            rc += rcItem
            AddHistoryLogEntryVirtualFunctionRule(49624, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Shape")

            rcItem = " "
            rc += rcItem
            AddHistoryLogEntryStandardValueRule(49616, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, " ")

            rcItem = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Name")
            rc += rcItem
            AddHistoryLogEntryVirtualFunctionRule(49608, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Name")

            rcItem = " "
            rc += rcItem
            AddHistoryLogEntryStandardValueRule(49626, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, " ")

        End If


        ' Rule 49622 is set on oRule before the caming answers are read through it, and the same
        ' number tags the history entry if caming is added.
        oRule.SetMainProperties(49622, 0, 0, 0, 417, 0)  'R49622 - There will be glass caming options

        ' Caming is added for assembly 73 when the door panel answer is neither Unanswered nor
        ' N/A. Otherwise it is added for assembly 61 when the sidelite answer passes the same two
        ' tests. Any other AssemblyID never adds caming, and AndAlso skips the answer lookups when
        ' the ID does not match.
        rbb0 = (AssemblyID = 73) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV38_DoorPanel_CamingOptionsAnswer", RuleVariableTypes.Answer, winProps.QV38_DoorPanel_CamingOptionsAnswer, RuleSections.None, "Door Panel", "Caming Options")) <> "Unanswered")
        rbb0 = rbb0 AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV38_DoorPanel_CamingOptionsAnswer", RuleVariableTypes.Answer, winProps.QV38_DoorPanel_CamingOptionsAnswer, RuleSections.None, "Door Panel", "Caming Options")) <> "N/A")
        If Not rbb0 Then
            rbb0 = (AssemblyID = 61) AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV39_SidelitePanel_SideliteCamingOptionsAnswer", RuleVariableTypes.Answer, winProps.QV39_SidelitePanel_SideliteCamingOptionsAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Caming Options")) <> "N/A")
            rbb0 = rbb0 AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV39_SidelitePanel_SideliteCamingOptionsAnswer", RuleVariableTypes.Answer, winProps.QV39_SidelitePanel_SideliteCamingOptionsAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Caming Options")) <> "Unanswered")
        End If
        If rbb0 Then

            rcItem = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Caming")
            rc += rcItem
            AddHistoryLogEntryVirtualFunctionRule(49622, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", "Caming")

        End If

        ' This separator is always added, even when caming was skipped, so without caming the text
        ' after the glass name ends in two spaces.
        rbb0 = True
        If rbb0 Then

            rcItem = " "
            rc += rcItem
            AddHistoryLogEntryStandardValueRule(49618, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, " ")

        End If


        ' Glass strength is only added for assemblies 73 and 61, the same two IDs that the caming
        ' rule checks.
        rbb0 = (AssemblyID = 73)
        If (Not rbb0) Then
            rbb0 = (AssemblyID = 61)
        End If

        If rbb0 Then

            rcItem = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Strength")
            rc += rcItem
            AddHistoryLogEntryVirtualFunctionRule(49610, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Strength")

        End If

        ' A second separator that is always added; for assemblies other than 73 and 61 it leaves
        ' trailing spaces with nothing after them.
        rbb0 = True
        If rbb0 Then

            rcItem = " "
            rc += rcItem
            AddHistoryLogEntryStandardValueRule(72184, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, " ")

        End If


        ' Glass energy value, again only for assemblies 73 and 61.
        rbb0 = (AssemblyID = 73)
        If (Not rbb0) Then
            rbb0 = (AssemblyID = 61)
        End If

        If rbb0 Then

            rcItem = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Glass Energetic")
            rc += rcItem
            AddHistoryLogEntryVirtualFunctionRule(72183, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", "Glass Energetic")

        End If


        ' The template suffix depends on rule 74730, so that rule is set on oRule before the
        ' template answer is read.
        oRule.SetMainProperties(74730, 0, 0, 0, 417, 0) 'R74730 - Added because we wanted to make sure the AccordingToTemplate turned conditional in the LU table
        ' The answer must equal Yes exactly; any other answer, including Unanswered, leaves the
        ' string without the suffix.
        rbb0 = (CSRuleVariableValue(oRule, New RuleVariable("QV20_UnitType_TemplateRequiredAnswer", RuleVariableTypes.Answer, winProps.QV20_UnitType_TemplateRequiredAnswer, RuleSections.None, "Unit Type", "Template Required")) = "Yes")
        If rbb0 Then

            rcItem = " ACCORDING TO TEMPLATE"
            rc += rcItem
            AddHistoryLogEntryStandardValueRule(74730, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, " ACCORDING TO TEMPLATE")

        End If


        ' rc is passed ByVal, so the caller receives the new text only through this return value;
        ' the value passed in is always overwritten on the first assignment.
        Return rc
    End Function
#End Region


#Region "Case 417 R56162"

    ''' <summary>
    ''' Builds a slab frame description from slab width and panel height, for example 36 and 80 give
    ''' 36" X 80" followed by the fixed frame name. Nothing here is conditional.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case417_R56162(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV417, ByVal winProps As WindowInfo_WNPIV417, ByVal wsProps As WindowSetInfo_WNPIV417, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rcItem As String = String.Empty

        Dim rbb0 As Boolean = True
        If rbb0 Then

            rcItem = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slab Width")
            ' Assignment, not concatenation, so any incoming rc text is discarded and the result
            ' always begins with the slab width.
            rc = rcItem
            AddHistoryLogEntryVirtualFunctionRule(49750, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Assign, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", "Slab Width")

            rcItem = """ X "
            rc += rcItem
            AddHistoryLogEntryStandardValueRule(49751, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, """ X ")

            rcItem = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Panel Height")
            rc += rcItem
            AddHistoryLogEntryVirtualFunctionRule(49752, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", "Panel Height")

            ' The leading doubled quote closes the height with an inch mark before the frame name.
            rcItem = """ Novatech S-Frame"
            rc += rcItem
            AddHistoryLogEntryStandardValueRule(49753, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, """ Novatech S-Frame")

        End If


        Return rc
    End Function
#End Region


#Region "Case 417 R56169"

    ''' <summary>
    ''' Builds a granite sill description with a fixed 5.8 by 0.75 profile, the sill length and the
    ''' finish, for example length 40 and finish WHITE give Granite Sill 5.8" X 0.75" X 40" WHITE.
    ''' Nothing here is conditional.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case417_R56169(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV417, ByVal winProps As WindowInfo_WNPIV417, ByVal wsProps As WindowSetInfo_WNPIV417, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rcItem As String = String.Empty

        Dim rbb0 As Boolean = True
        If rbb0 Then

            rcItem = "Granite Sill 5.8"" X 0.75"" X "
            ' Starts the result from the fixed profile text; any rc passed in is replaced.
            rc = rcItem
            AddHistoryLogEntryStandardValueRule(50633, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Assign, BomHistoryTargets.Value, "Granite Sill 5.8"" X 0.75"" X ")

            rcItem = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Sill Wood Length")
            rc += rcItem
            AddHistoryLogEntryVirtualFunctionRule(50634, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", "Sill Wood Length")

            ' Closes the length with an inch mark and a space before the finish is appended.
            rcItem = """ "
            rc += rcItem
            AddHistoryLogEntryStandardValueRule(50635, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, """ ")

            rcItem = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Aluminum Sill Finish")
            rc += rcItem
            AddHistoryLogEntryVirtualFunctionRule(50636, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", "Aluminum Sill Finish")

        End If


        Return rc
    End Function
#End Region


#Region "Case 417 R57306"

    ''' <summary>
    ''' Builds a moulding description: a fixed prefix, then either width by height dimensions or a
    ''' description lookup, chosen by the door and sidelite style answers.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case417_R57306(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal gaProps As GrilleAppInfo_WNPIV417, ByVal winProps As WindowInfo_WNPIV417, ByVal wsProps As WindowSetInfo_WNPIV417, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rcItem As String = String.Empty

        Dim rbb0 As Boolean = True
        If rbb0 Then

            rcItem = "DYNASTIE MOULDING "
            ' The prefix ends with a space, so the next piece follows it directly.
            rc = rcItem
            AddHistoryLogEntryStandardValueRule(57301, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Assign, BomHistoryTargets.Value, "DYNASTIE MOULDING ")

        End If


        oRule.SetMainProperties(57302, 0, 0, 0, 417, 0) 'R57302 - There will be Dynastie Moulding

        ' Dimensions are added only when neither the door nor the sidelite executive panel answer
        ' is Custom Pattern. Example with width 20 and height 30: DYNASTIE MOULDING 20" X 30".
        rbb0 = Not (CSRuleVariableValue(oRule, New RuleVariable("QV11_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.Answer, winProps.QV11_DoorPanel_ExecutivePanelAnswer, RuleSections.None, "Door Panel", "Executive Panel")) = "Custom Pattern")
        rbb0 = rbb0 AndAlso Not (CSRuleVariableValue(oRule, New RuleVariable("QV13_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.Answer, winProps.QV13_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Executive Panel")) = "Custom Pattern")
        If rbb0 Then

            rcItem = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Dynastie Moulding Width")
            rc += rcItem
            AddHistoryLogEntryVirtualFunctionRule(57302, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", "Dynastie Moulding Width")

            ' SetMainProperties is called before each piece, so the rule set on oRule matches the
            ' number of the history entry written for that piece.
            oRule.SetMainProperties(57303, 0, 0, 0, 417, 0) 'R57303 - There will be Dynastie Moulding
            rcItem = """ X "
            rc += rcItem
            AddHistoryLogEntryStandardValueRule(57303, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, """ X ")

            oRule.SetMainProperties(57304, 0, 0, 0, 417, 0) 'R57304 - There will be Dynastie Moulding
            rcItem = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Dynastie Moulding Height")
            rc += rcItem
            AddHistoryLogEntryVirtualFunctionRule(57304, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", "Dynastie Moulding Height")

            oRule.SetMainProperties(57305, 0, 0, 0, 417, 0) 'R57305 - There will be Dynastie Moulding
            ' A literal of four quote characters is a single quote character, closing the height
            ' with an inch mark.
            rcItem = """"
            rc += rcItem
            AddHistoryLogEntryStandardValueRule(57305, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, """")

        End If


        ' Rule 62236 is set before the steel style and executive panel answers are read for the
        ' description block.
        oRule.SetMainProperties(62236, 0, 0, 0, 417, 0)
        ' The description is added when the door slab style is Dynastie Moulding Pattern with a
        ' Custom Pattern executive panel; otherwise the sidelite pair is tested the same way.
        ' Given the same answers, this block and the dimensions block never both run, because this
        ' one needs a Custom Pattern answer that the other rules out.
        rbb0 = (CSRuleVariableValue(oRule, New RuleVariable("QV40_DoorPanel_SteelSlabStyleAnswer", RuleVariableTypes.Answer, winProps.QV40_DoorPanel_SteelSlabStyleAnswer, RuleSections.None, "Door Panel", "Steel Slab Style")) = "Dynastie Moulding Pattern")
        rbb0 = rbb0 AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV11_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.Answer, winProps.QV11_DoorPanel_ExecutivePanelAnswer, RuleSections.None, "Door Panel", "Executive Panel")) = "Custom Pattern")
        If Not (rbb0) Then
            rbb0 = (CSRuleVariableValue(oRule, New RuleVariable("QV41_SidelitePanel_SteelSideliteStyleAnswer", RuleVariableTypes.Answer, winProps.QV41_SidelitePanel_SteelSideliteStyleAnswer, RuleSections.None, "Sidelite Panel", "Steel Sidelite Style")) = "Dynastie Moulding Pattern")
            rbb0 = rbb0 AndAlso (CSRuleVariableValue(oRule, New RuleVariable("QV13_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.Answer, winProps.QV13_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.None, "Sidelite Panel", "Sidelite Executive Panel")) = "Custom Pattern")
        End If
        If rbb0 Then

            ' The prefix already ends in a space, so this adds a second one, giving two spaces
            ' between DYNASTIE MOULDING and the description.
            rcItem = " "
            rc += rcItem
            AddHistoryLogEntryStandardValueRule(62236, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, " ")

            ' The rule number switches to 62235 before the description lookup, matching the
            ' history entry that follows.
            oRule.SetMainProperties(62235, 0, 0, 0, 417, 0)
            rcItem = Me.GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Dynastie Moulding Description")
            rc += rcItem
            AddHistoryLogEntryVirtualFunctionRule(62235, rc, AssemblyID, InstructionID, PartID, -1, BomHistoryActions.Concatenate, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", "Current Assembly", "Dynastie Moulding Description")

        End If


        ' When neither block applies, for example a Custom Pattern answer without the moulding
        ' style, only the prefix with its trailing space is returned.
        Return rc
    End Function
#End Region


#End Region

End Class
