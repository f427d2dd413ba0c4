' Computes bill-of-materials instruction values for single windows, with one private function per
' case number; each takes a window, an assembly ID and an instruction ID and returns the value as
' a string. Every function first builds a BOMRule from the window, its parent wrapping and its
' grille app, and then reads question answers through CSRuleVariableValue, table cells through
' DataAccess.LookupAttribute, or a sibling instruction through GetOtherAssemblyInstructionValue.
' Instructions run in order and share one running value, so a later instruction may overwrite what
' an earlier one set or add to it. Each step that changes the value logs a history entry with the
' instruction number, the value, and whether it was written or added. An add step parses both
' operands as Single; an operand that does not parse falls back to text, and an empty running
' value becomes a message formatted from m_sError.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits WeltaRia.PKLibrary.NonCS_BillOfMaterials

#Region "Window Instruction Rules"

    ''' <summary>
    ''' Builds the value for case 233 from door-panel or sidelite-panel questions, and whether ID 21
    ''' is in ShortDescriptionIDList picks the set. Without ID 21, the door glass quantity answer is
    ''' read, forced to "0" when the glass family is "No Glass" or "Unanswered", and then has the
    ''' Noble Panel QTY - Door cell added when the slab style is "Executive Panel". With ID 21, the
    ''' same three steps run against the sidelite questions and the sidelite table.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case233(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sInstructionValue As String = String.Empty
        Dim SourceWrapping As WeltaRia.MIREVELWrapping
        Dim SourceGrilleApp As WeltaRia.AGrilleApp
        Dim bomLookupAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
        Dim bomRule As NonCS_BillOfMaterials.BOMRule
        SourceWrapping = Nothing : SourceGrilleApp = Nothing
        ' SourceWindow is dereferenced here, so a Nothing window fails before any instruction
        ' runs; the Nothing assignments just above are overwritten at once.
        SourceWrapping = SourceWindow.ParentWrapping : SourceGrilleApp = SourceWindow.Grilleapp
        ' A single BOMRule carries the window, wrapping and grille app into every
        ' CSRuleVariableValue call below; it is re-tagged for each instruction with
        ' SetMainProperties rather than rebuilt.
        bomRule = New NonCS_BillOfMaterials.BOMRule : bomRule.Window = SourceWindow : bomRule.Wrapping = SourceWrapping : bomRule.GrilleApp = SourceGrilleApp
        Dim sResultset As String = String.Empty
        Dim sLookupValue As String
        Dim sLookupSplitAttribute As String = String.Empty
        ' Scratch values for the add steps: the running value is parsed into the first, the table
        ' cell into the second, and their sum replaces the running value.
        Dim fLookupSplitValue1, fLookupSplitValue2 As Single : fLookupSplitValue1 = 0 : fLookupSplitValue2 = 0

#Region "Set up Instruction code and Window info"
        ' The WindowInfo object created next supplies the QV answer fields handed to every
        ' RuleVariable in this function, for the door rules and the sidelite rules alike.
        sLookupValue = ""
        ' Create a WindowInfo object to locate questions that are asked once per window
        Dim iWindowInfo As New WindowInfo_WNAIV233(SourceWindow)
        ' Within this function, only GetWindowQuestionCurrentAnswerBackendName uses these
        ' attributes; they are built from the same window and assembly ID as the rule object.
        bomLookupAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
#End Region

#Region "Window Instruction Set 1"


        ' Instruction 7985
        ' Src_Tbl: None
        ' AppliesWhere:
        ' Set to Door Panel Glass Quantity answer
        If Not ShortDescriptionIDList.Contains(21) Then
            ' On the path without ID 21, this is the first write to the running value; the backend
            ' name is taken as is, so it may be a number, text or empty, and the later add step
            ' decides what to do with it.
            sResultset = GetWindowQuestionCurrentAnswerBackendName(bomLookupAttributes, "Door Panel", "Glass Quantity")
            sInstructionValue = sResultset
            ' Logged as a Write after the assignment, so the history holds the answer exactly as
            ' it was read.
            AddHistoryLogEntryVirtualFunctionRule(7985, sInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Write, BomHistoryTargets.Instructions, "Get Question Current Answer Backend Name (Window)", "Door Panel", "Glass Quantity")
        End If
        ' Tags the shared bomRule with instruction 8039 and case 233 before its answer is read;
        ' because the object is reused, leaving out this call would hand CSRuleVariableValue the
        ' previous instruction's tagging.
        bomRule.SetMainProperties(8039, 0, 233, 0, 0, 0)
        ' Both branches implement instruction 8039. The outer test passes when ID 21 is present or
        ' when the door glass family is anything but "No Glass", so the Else branch handles
        ' exactly the case of no ID 21 together with "No Glass". With ID 21 present, the inner
        ' test fails because of its Not, and the instruction does nothing on the sidelite path.
        ' Example: no ID 21 and family "Unanswered" pass the outer test, pass the inner test, and
        ' give "0".
        If ShortDescriptionIDList.Contains(21) OrElse CSRuleVariableValue(bomRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", _
            RuleVariableTypes.AnswerValue, iWindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer, _
                RuleSections.AllSections, "Door Panel", "Door Glass Family")) <> "No Glass" Then
            ' Instruction 8039
            ' Src_Tbl: None
            ' AppliesWhere:
            ' Set to "0" If Door Panel Glass Family answer = No Glass or Unanswered
            If Not ShortDescriptionIDList.Contains(21) AndAlso CSRuleVariableValue(bomRule, New RuleVariable("QV2_DoorPanel_DoorGlassFamilyAnswer", _
                    RuleVariableTypes.AnswerValue, iWindowInfo.QV2_DoorPanel_DoorGlassFamilyAnswer, _
                    RuleSections.AllSections, "Door Panel", "Door Glass Family")) = "Unanswered" Then
                ' Overwrites the quantity read by 7985; the Executive Panel step below can still
                ' add to this "0".
                sInstructionValue = "0"
                AddHistoryLogEntryStandardValueRule(8039, sInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Write, BomHistoryTargets.Instructions, "0")
            End If
        Else
            ' Instruction 8039
            ' Src_Tbl: None
            ' AppliesWhere:
            ' Set to "0" If Door Panel Glass Family answer = No Glass or Unanswered
            sInstructionValue = "0"
            ' Same result as the "Unanswered" case above, reached here when the family answer is
            ' "No Glass" and ID 21 is absent.
            AddHistoryLogEntryStandardValueRule(8039, sInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Write, BomHistoryTargets.Instructions, "0")

        End If
        ' Instruction 7484
        ' Src_Tbl: Noble Panel QTY - Door
        ' AppliesWhere:
        ' use Executive Panel answer and add Noble Panel QTY to Instruction Value
        bomRule.SetMainProperties(7484, 0, 233, 0, 0, 0)
        ' Runs only without ID 21 and only when the steel slab style answer equals "Executive
        ' Panel"; it builds on whatever 7985 and 8039 left, adding to it rather than writing over
        ' it.
        If Not ShortDescriptionIDList.Contains(21) AndAlso CSRuleVariableValue(bomRule, New RuleVariable("QV3_DoorPanel_SteelSlabStyleAnswer", _
            RuleVariableTypes.AnswerValue, iWindowInfo.QV3_DoorPanel_SteelSlabStyleAnswer, _
                RuleSections.AllSections, "Door Panel", "Steel Slab Style")) = "Executive Panel" Then
            ' The second argument, 105, matches the column string passed to LookupAttribute below,
            ' so the two must change together.
            bomRule.SetLookupProperties(85, 105, "Noble Panel QTY - Door")
            ' Question Q4:DoorPanel.ExecutivePanel
            ' ColumnRangeAllowed: All question ranges
            sLookupSplitAttribute = CSRuleVariableValue(bomRule, New RuleVariable("QV4_DoorPanel_ExecutivePanelAnswer", _
                RuleVariableTypes.AnswerValue, iWindowInfo.QV4_DoorPanel_ExecutivePanelAnswer, _
                    RuleSections.LowerEndOfRange, "Door Panel", "Executive Panel"))
            ' The Executive Panel answer, taken at the lower end of its range, is the key into
            ' column "105"; the cell found is the amount to add.
            sLookupValue = Me.DataAccess.LookupAttribute(sLookupSplitAttribute, String.Empty, String.Empty, "105")
            ' Add step: the running value is parsed into fLookupSplitValue1 and the cell into
            ' fLookupSplitValue2. Example: a running value of "2" and a cell of "3" give 2 + 3 =
            ' 5, and SingleToString turns 5 back into the running value.
            If FormatAsSingle(sInstructionValue, fLookupSplitValue1) Then
                If FormatAsSingle(sLookupValue, fLookupSplitValue2) Then
                    fLookupSplitValue1 = fLookupSplitValue1 + fLookupSplitValue2
                    ' The sum is stored as text because the function returns a string.
                    sInstructionValue = SingleToString(fLookupSplitValue1)
                Else
                    ' if source table value is not found then keep instruction value with out the addition
                    sInstructionValue = sLookupValue
                End If
            Else
                ' if instruction value is empty then raise an error
                If sInstructionValue.Length = 0 Then
                    ' Reached only when the running value does not parse: an empty value becomes
                    ' the m_sError message formatted with 7484 and "add to", while a non-empty
                    ' value that does not parse is left as it is.
                    sInstructionValue = String.Format(m_sError, 7484, "add to")
                End If
            End If
            ' Logged with the Add action and the table name once the value for this step is
            ' settled, whichever branch above set it.
            AddHistoryLogEntryLookupTableRule(7484, sInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Instructions, "Noble Panel QTY - Door")
        End If
        ' Instruction 45490
        ' Src_Tbl: None
        ' AppliesWhere:
        ' Set to Sidelite Panel Glass Quantity answer
        If ShortDescriptionIDList.Contains(21) Then
            ' Sidelite counterpart of 7985, used only with ID 21. On this path the door steps
            ' above were all skipped, so the running value is still empty when this assigns it.
            sResultset = GetWindowQuestionCurrentAnswerBackendName(bomLookupAttributes, "Sidelite Panel", "Sidelite Glass Quantity")
            sInstructionValue = sResultset
            AddHistoryLogEntryVirtualFunctionRule(45490, sInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Write, BomHistoryTargets.Instructions, "Get Question Current Answer Backend Name (Window)", "Sidelite Panel", "Sidelite Glass Quantity")
        End If
        ' Instruction 8165
        ' Src_Tbl: None
        ' AppliesWhere:
        ' Set to "0" If Sidelite Panel Glass Family answer = No Glass or Unanswered
        bomRule.SetMainProperties(8165, 0, 233, 0, 0, 0)
        ' AndAlso binds tighter than OrElse, so this reads as (ID 21 and family "Unanswered") or
        ' (ID 21 and family "No Glass"). The family answer is evaluated a second time when the
        ' first comparison fails. Without ID 21, both halves are false and the value is unchanged.
        If ShortDescriptionIDList.Contains(21) AndAlso CSRuleVariableValue(bomRule, New RuleVariable("QV6_SidelitePanel_SideliteGlassFamilyAnswer", _
            RuleVariableTypes.AnswerValue, iWindowInfo.QV6_SidelitePanel_SideliteGlassFamilyAnswer, _
                RuleSections.AllSections, "Sidelite Panel", "Sidelite Glass Family")) = "Unanswered" _
            OrElse ShortDescriptionIDList.Contains(21) AndAlso CSRuleVariableValue(bomRule, New RuleVariable("QV6_SidelitePanel_SideliteGlassFamilyAnswer", _
                RuleVariableTypes.AnswerValue, iWindowInfo.QV6_SidelitePanel_SideliteGlassFamilyAnswer, _
                RuleSections.AllSections, "Sidelite Panel", "Sidelite Glass Family")) = "No Glass" Then
            ' Replaces the sidelite glass quantity set by 45490; 8146 may still add to this "0".
            sInstructionValue = "0"
            AddHistoryLogEntryStandardValueRule(8165, sInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Write, BomHistoryTargets.Instructions, "0")
        End If
        ' Instruction 8146
        ' Src_Tbl: Noble Panel QTY - Sidelite
        ' AppliesWhere:
        ' Use Executive Panel answer and add Noble Panel QTY to Instruction Value
        bomRule.SetMainProperties(8146, 0, 233, 0, 0, 0)
        ' Sidelite twin of 7484: it needs ID 21 and a steel sidelite style answer of "Executive
        ' Panel".
        If ShortDescriptionIDList.Contains(21) AndAlso CSRuleVariableValue(bomRule, New RuleVariable("QV7_SidelitePanel_SteelSideliteStyleAnswer", _
            RuleVariableTypes.AnswerValue, iWindowInfo.QV7_SidelitePanel_SteelSideliteStyleAnswer, _
                RuleSections.AllSections, "Sidelite Panel", "Steel Sidelite Style")) = "Executive Panel" Then
            ' The 106 here must match the column string given to LookupAttribute a few lines
            ' below.
            bomRule.SetLookupProperties(86, 106, "Noble Panel QTY - Sidelite")
            ' Question Q8:SidelitePanel.SideliteExecutivePanel
            ' ColumnRangeAllowed: All question ranges
            sLookupSplitAttribute = CSRuleVariableValue(bomRule, New RuleVariable("QV8_SidelitePanel_SideliteExecutivePanelAnswer", _
                RuleVariableTypes.AnswerValue, iWindowInfo.QV8_SidelitePanel_SideliteExecutivePanelAnswer, _
                    RuleSections.LowerEndOfRange, "Sidelite Panel", "Sidelite Executive Panel"))
            ' The key is the Sidelite Executive Panel answer at the lower end of its range; the
            ' cell in column "106" is the amount to add.
            sLookupValue = Me.DataAccess.LookupAttribute(sLookupSplitAttribute, String.Empty, String.Empty, "106")
            ' Same add logic as 7484. Example: a running value of "0" left by 8165 and a cell of
            ' "4" give 0 + 4 = 4.
            If FormatAsSingle(sInstructionValue, fLookupSplitValue1) Then
                If FormatAsSingle(sLookupValue, fLookupSplitValue2) Then
                    fLookupSplitValue1 = fLookupSplitValue1 + fLookupSplitValue2
                    sInstructionValue = SingleToString(fLookupSplitValue1)
                Else
                    ' if source table value is not found then keep instruction value with out the addition
                    sInstructionValue = sLookupValue
                End If
            Else
                ' if instruction value is empty then raise an error
                If sInstructionValue.Length = 0 Then
                    ' The error text carries 8146 and is produced only for an empty running value;
                    ' text that does not parse passes through unchanged.
                    sInstructionValue = String.Format(m_sError, 8146, "add to")
                End If
            End If
            ' Logged even when the add did not take place, so the history shows the fallback value
            ' or the error text.
            AddHistoryLogEntryLookupTableRule(8146, sInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Instructions, "Noble Panel QTY - Sidelite")
        End If


#End Region

        ' Returns whatever the last applicable step left: a quantity, "0", a sum, a fallback value
        ' or the formatted error message.
        Return sInstructionValue
    End Function

    ''' <summary>
    ''' Takes the current assembly's Noble Panel #1 Height instruction and adds 1 to it; the If True
    ''' block always runs. Example: a height of "12" parses to 12 and comes back as the string form
    ''' of 13.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case611(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sInstructionValue As String = String.Empty
        Dim SourceWrapping As WeltaRia.MIREVELWrapping
        Dim SourceGrilleApp As WeltaRia.AGrilleApp
        Dim bomLookupAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
        Dim bomRule As NonCS_BillOfMaterials.BOMRule
        SourceWrapping = Nothing : SourceGrilleApp = Nothing
        ' SourceWindow must not be Nothing, since its members are read here before any instruction
        ' runs.
        SourceWrapping = SourceWindow.ParentWrapping : SourceGrilleApp = SourceWindow.Grilleapp
        bomRule = New NonCS_BillOfMaterials.BOMRule : bomRule.Window = SourceWindow : bomRule.Wrapping = SourceWrapping : bomRule.GrilleApp = SourceGrilleApp
        Dim sResultset As String = String.Empty
        Dim sLookupValue As String = String.Empty
        Dim fLookupSplitValue1, fLookupSplitValue2 As Single : fLookupSplitValue1 = 0 : fLookupSplitValue2 = 0

#Region "Set up Instruction code and Window info"
        ' Built from the window and assembly ID, then passed to GetOtherAssemblyInstructionValue
        ' together with "Current Assembly".
        bomLookupAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
#End Region

#Region "Window Instruction Set 5"


        ' Instruction 48508
        ' Src_Tbl: None
        ' AppliesWhere:
        ' Noble Panel #1 Height value is set to 1
        If True Then
            ' Reads the sibling instruction's value, which becomes the running value before the
            ' addition.
            sLookupValue = Me.GetOtherAssemblyInstructionValue(bomLookupAttributes, "Current Assembly", "Noble Panel #1 Height")
            sInstructionValue = sLookupValue
            ' This first history entry records the value as it was read, before the constant is
            ' added.
            AddHistoryLogEntryVirtualFunctionRule(48508, sInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Write, BomHistoryTargets.Instructions, "Get Other Assembly Instruction Value", "Current Assembly", "Noble Panel #1 Height")
            ' The constant is held as text so it goes through the same FormatAsSingle parsing that
            ' a table cell would.
            sResultset = "1"
            ' If the read value parses, the sum replaces it. If it does not parse and is empty,
            ' the error message replaces it. A non-empty value that does not parse is returned
            ' unchanged.
            If FormatAsSingle(sInstructionValue, fLookupSplitValue1) Then
                If FormatAsSingle(sResultset, fLookupSplitValue2) Then
                    fLookupSplitValue1 = fLookupSplitValue1 + fLookupSplitValue2
                    ' Example: a read value of "12.5" plus 1 stores the string form of 13.5.
                    sInstructionValue = SingleToString(fLookupSplitValue1)
                Else
                    ' if source table value is not found then keep instruction value with out the addition
                    sInstructionValue = sResultset
                End If
            Else
                ' if instruction value is empty then raise an error
                If sInstructionValue.Length = 0 Then
                    sInstructionValue = String.Format(m_sError, 48512, "add to")
                End If
            End If
            ' A second history entry records the add step with the constant "1".
            AddHistoryLogEntryStandardValueRule(48512, sInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Instructions, "1")
        End If


#End Region

        ' Returns the sum as text, the unchanged value, or the error message.
        Return sInstructionValue
    End Function

    ''' <summary>
    ''' Same pattern as case 611, but applied to the current assembly's Noble Panel #1 Width: the
    ''' width plus 1. Example: "30" comes back as the string form of 31.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case597(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sInstructionValue As String = String.Empty
        Dim SourceWrapping As WeltaRia.MIREVELWrapping
        Dim SourceGrilleApp As WeltaRia.AGrilleApp
        Dim bomLookupAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
        Dim bomRule As NonCS_BillOfMaterials.BOMRule
        SourceWrapping = Nothing : SourceGrilleApp = Nothing
        ' Reads members of SourceWindow directly, so a Nothing window fails here.
        SourceWrapping = SourceWindow.ParentWrapping : SourceGrilleApp = SourceWindow.Grilleapp
        bomRule = New NonCS_BillOfMaterials.BOMRule : bomRule.Window = SourceWindow : bomRule.Wrapping = SourceWrapping : bomRule.GrilleApp = SourceGrilleApp
        Dim sResultset As String = String.Empty
        Dim sLookupValue As String = String.Empty
        Dim fLookupSplitValue1, fLookupSplitValue2 As Single : fLookupSplitValue1 = 0 : fLookupSplitValue2 = 0

#Region "Set up Instruction code and Window info"
        ' The only setup this function needs, because it evaluates no questions; the bomRule built
        ' above is not consulted again.
        bomLookupAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
#End Region

#Region "Window Instruction Set 5"


        ' Instruction 48513
        ' Src_Tbl: None
        ' AppliesWhere:
        ' Noble Panel #1 Width value is set to 1
        If True Then
            ' The width value from the current assembly starts as the running value.
            sLookupValue = Me.GetOtherAssemblyInstructionValue(bomLookupAttributes, "Current Assembly", "Noble Panel #1 Width")
            sInstructionValue = sLookupValue
            AddHistoryLogEntryVirtualFunctionRule(48513, sInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Write, BomHistoryTargets.Instructions, "Get Other Assembly Instruction Value", "Current Assembly", "Noble Panel #1 Width")
            ' The constant to add, kept as text for the shared parsing path.
            sResultset = "1"
            ' If both operands parse, they are summed; if the width is empty, the error message is
            ' used; otherwise the text stays as read.
            If FormatAsSingle(sInstructionValue, fLookupSplitValue1) Then
                If FormatAsSingle(sResultset, fLookupSplitValue2) Then
                    fLookupSplitValue1 = fLookupSplitValue1 + fLookupSplitValue2
                    sInstructionValue = SingleToString(fLookupSplitValue1)
                Else
                    ' if source table value is not found then keep instruction value with out the addition
                    sInstructionValue = sResultset
                End If
            Else
                ' if instruction value is empty then raise an error
                If sInstructionValue.Length = 0 Then
                    sInstructionValue = String.Format(m_sError, 48514, "add to")
                End If
            End If
            ' Records the add step with the constant "1" after the first entry recorded the raw
            ' width.
            AddHistoryLogEntryStandardValueRule(48514, sInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Instructions, "1")
        End If


#End Region

        ' Returns the width plus 1, or the fallback text.
        Return sInstructionValue
    End Function

    ''' <summary>
    ''' Picks one of two lookup tables by iWindowInfo.iPType: any value other than 39 uses the door
    ''' table keyed by the Executive Panel answer, and 39 uses the sidelite table keyed by the
    ''' Sidelite Executive Panel answer. The two tests are complementary, so exactly one lookup
    ''' writes the result and nothing is added.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case603(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sInstructionValue As String = String.Empty
        Dim SourceWrapping As WeltaRia.MIREVELWrapping
        Dim SourceGrilleApp As WeltaRia.AGrilleApp
        Dim bomRule As NonCS_BillOfMaterials.BOMRule
        SourceWrapping = Nothing : SourceGrilleApp = Nothing
        ' SourceWindow is dereferenced here, so it must be set before this function is called.
        SourceWrapping = SourceWindow.ParentWrapping : SourceGrilleApp = SourceWindow.Grilleapp
        bomRule = New NonCS_BillOfMaterials.BOMRule : bomRule.Window = SourceWindow : bomRule.Wrapping = SourceWrapping : bomRule.GrilleApp = SourceGrilleApp
        Dim sLookupValue As String
        Dim sLookupSplitAttribute As String = String.Empty

#Region "Set up Instruction code and Window info"
        ' The WindowInfo object created next supplies iPType and both Executive Panel answers for
        ' the tests and keys below.
        sLookupValue = ""
        ' Create a WindowInfo object to locate questions that are asked once per window
        Dim iWindowInfo As New WindowInfo_WNAIV603(SourceWindow)
#End Region

#Region "Window Instruction Set 4"


        ' Instruction 48520
        ' Src_Tbl: Noble Panel 1 Height - Door
        ' AppliesWhere:
        ' Lookup uses Executive Panel answer with key values in column 'Noble Panel #1 Height'
        bomRule.SetMainProperties(48520, 0, 603, 0, 0, 0)
        ' The tagging for 48520 happens just before this test, so the answer read inside sees this
        ' instruction's properties on bomRule.
        If iWindowInfo.iPType <> 39 Then
            ' 363 must match the column string "363" used in the LookupAttribute call.
            bomRule.SetLookupProperties(316, 363, "Noble Panel 1 Height - Door")
            ' Question Q2:DoorPanel.ExecutivePanel
            ' ColumnRangeAllowed: All question ranges
            sLookupSplitAttribute = CSRuleVariableValue(bomRule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", _
                RuleVariableTypes.AnswerValue, iWindowInfo.QV2_DoorPanel_ExecutivePanelAnswer, _
                    RuleSections.LowerEndOfRange, "Door Panel", "Executive Panel"))
            ' The cell is taken as is without parsing, so an empty or non-numeric cell becomes the
            ' returned value.
            sLookupValue = Me.DataAccess.LookupAttribute(sLookupSplitAttribute, String.Empty, String.Empty, "363")
            sInstructionValue = sLookupValue
            ' Logged as a Write, since this instruction replaces the value instead of adding to
            ' it.
            AddHistoryLogEntryLookupTableRule(48520, sInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Write, BomHistoryTargets.Instructions, "Noble Panel 1 Height - Door")
        End If
        ' Instruction 48521
        ' Src_Tbl: Noble Panel 1 Height - Sidelite
        ' AppliesWhere:
        ' Lookup uses Executive Panel answer with key values in column 'Noble Panel #1 Height '
        bomRule.SetMainProperties(48521, 0, 603, 0, 0, 0)
        ' Complement of the test above, so for any iPType only one of the two blocks runs.
        If iWindowInfo.iPType = 39 Then
            ' 370 must match the column string "370" below.
            bomRule.SetLookupProperties(323, 370, "Noble Panel 1 Height - Sidelite")
            ' Question Q4:SidelitePanel.SideliteExecutivePanel
            ' ColumnRangeAllowed: All question ranges
            sLookupSplitAttribute = CSRuleVariableValue(bomRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", _
                RuleVariableTypes.AnswerValue, iWindowInfo.QV4_SidelitePanel_SideliteExecutivePanelAnswer, _
                    RuleSections.LowerEndOfRange, "Sidelite Panel", "Sidelite Executive Panel"))
            ' The key is the Sidelite Executive Panel answer at the lower end of its range.
            sLookupValue = Me.DataAccess.LookupAttribute(sLookupSplitAttribute, String.Empty, String.Empty, "370")
            sInstructionValue = sLookupValue
            ' Write entry naming the sidelite table.
            AddHistoryLogEntryLookupTableRule(48521, sInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Write, BomHistoryTargets.Instructions, "Noble Panel 1 Height - Sidelite")
        End If


#End Region

        ' Holds the single lookup result from whichever table applied.
        Return sInstructionValue
    End Function

    ''' <summary>
    ''' Adds 2 to the current assembly's Noble Panel #1 Height; the block always runs. Example: "12"
    ''' comes back as the string form of 14.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case607(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sInstructionValue As String = String.Empty
        Dim SourceWrapping As WeltaRia.MIREVELWrapping
        Dim SourceGrilleApp As WeltaRia.AGrilleApp
        Dim bomLookupAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
        Dim bomRule As NonCS_BillOfMaterials.BOMRule
        SourceWrapping = Nothing : SourceGrilleApp = Nothing
        ' A Nothing SourceWindow fails here, before the read.
        SourceWrapping = SourceWindow.ParentWrapping : SourceGrilleApp = SourceWindow.Grilleapp
        bomRule = New NonCS_BillOfMaterials.BOMRule : bomRule.Window = SourceWindow : bomRule.Wrapping = SourceWrapping : bomRule.GrilleApp = SourceGrilleApp
        Dim sResultset As String = String.Empty
        Dim sLookupValue As String = String.Empty
        Dim fLookupSplitValue1, fLookupSplitValue2 As Single : fLookupSplitValue1 = 0 : fLookupSplitValue2 = 0

#Region "Set up Instruction code and Window info"
        ' Passed to GetOtherAssemblyInstructionValue to locate the sibling instruction in the
        ' current assembly.
        bomLookupAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
#End Region

#Region "Window Instruction Set 5"


        ' Instruction 48509
        ' Src_Tbl: None
        ' AppliesWhere:
        ' Noble Panel #1 Height value is set to 2
        If True Then
            ' The height as read becomes the running value.
            sLookupValue = Me.GetOtherAssemblyInstructionValue(bomLookupAttributes, "Current Assembly", "Noble Panel #1 Height")
            sInstructionValue = sLookupValue
            AddHistoryLogEntryVirtualFunctionRule(48509, sInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Write, BomHistoryTargets.Instructions, "Get Other Assembly Instruction Value", "Current Assembly", "Noble Panel #1 Height")
            ' The constant here is 2, which is the only difference from case 611.
            sResultset = "2"
            ' When the height parses, the sum replaces it; an empty height becomes the error
            ' message; other text is kept.
            If FormatAsSingle(sInstructionValue, fLookupSplitValue1) Then
                If FormatAsSingle(sResultset, fLookupSplitValue2) Then
                    fLookupSplitValue1 = fLookupSplitValue1 + fLookupSplitValue2
                    sInstructionValue = SingleToString(fLookupSplitValue1)
                Else
                    ' if source table value is not found then keep instruction value with out the addition
                    sInstructionValue = sResultset
                End If
            Else
                ' if instruction value is empty then raise an error
                If sInstructionValue.Length = 0 Then
                    sInstructionValue = String.Format(m_sError, 48516, "add to")
                End If
            End If
            ' Records the add step with the constant "2".
            AddHistoryLogEntryStandardValueRule(48516, sInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Instructions, "2")
        End If


#End Region

        ' Returns the height plus 2, or the fallback text.
        Return sInstructionValue
    End Function

    ''' <summary>
    ''' Adds 2 to the current assembly's Noble Panel #1 Width; the block always runs. Example: "30"
    ''' comes back as the string form of 32.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case228(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sInstructionValue As String = String.Empty
        Dim SourceWrapping As WeltaRia.MIREVELWrapping
        Dim SourceGrilleApp As WeltaRia.AGrilleApp
        Dim bomLookupAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
        Dim bomRule As NonCS_BillOfMaterials.BOMRule
        SourceWrapping = Nothing : SourceGrilleApp = Nothing
        ' SourceWindow must be non-Nothing, since its members are read here.
        SourceWrapping = SourceWindow.ParentWrapping : SourceGrilleApp = SourceWindow.Grilleapp
        bomRule = New NonCS_BillOfMaterials.BOMRule : bomRule.Window = SourceWindow : bomRule.Wrapping = SourceWrapping : bomRule.GrilleApp = SourceGrilleApp
        Dim sResultset As String = String.Empty
        Dim sLookupValue As String = String.Empty
        Dim fLookupSplitValue1, fLookupSplitValue2 As Single : fLookupSplitValue1 = 0 : fLookupSplitValue2 = 0

#Region "Set up Instruction code and Window info"
        ' These attributes tie the sibling-instruction read to this window and assembly ID.
        bomLookupAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
#End Region

#Region "Window Instruction Set 5"


        ' Instruction 48515
        ' Src_Tbl: None
        ' AppliesWhere:
        ' Noble Panel #1 Width value is set to 2
        If True Then
            ' The width as read becomes the running value.
            sLookupValue = Me.GetOtherAssemblyInstructionValue(bomLookupAttributes, "Current Assembly", "Noble Panel #1 Width")
            sInstructionValue = sLookupValue
            AddHistoryLogEntryVirtualFunctionRule(48515, sInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Write, BomHistoryTargets.Instructions, "Get Other Assembly Instruction Value", "Current Assembly", "Noble Panel #1 Width")
            ' The constant to add, as text.
            sResultset = "2"
            ' The same three outcomes as the other add steps: a sum, the error message for an
            ' empty width, or the text unchanged.
            If FormatAsSingle(sInstructionValue, fLookupSplitValue1) Then
                If FormatAsSingle(sResultset, fLookupSplitValue2) Then
                    fLookupSplitValue1 = fLookupSplitValue1 + fLookupSplitValue2
                    sInstructionValue = SingleToString(fLookupSplitValue1)
                Else
                    ' if source table value is not found then keep instruction value with out the addition
                    sInstructionValue = sResultset
                End If
            Else
                ' if instruction value is empty then raise an error
                If sInstructionValue.Length = 0 Then
                    sInstructionValue = String.Format(m_sError, 48517, "add to")
                End If
            End If
            ' Records the add step with the constant "2".
            AddHistoryLogEntryStandardValueRule(48517, sInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Instructions, "2")
        End If


#End Region

        ' Returns the width plus 2, or the fallback text.
        Return sInstructionValue
    End Function

    ''' <summary>
    ''' Width counterpart of case 603: an iPType other than 39 reads column "113" of the door width
    ''' table, and 39 reads column "371" of the sidelite width table. Exactly one of the two writes
    ''' the returned value.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case238(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sInstructionValue As String = String.Empty
        Dim SourceWrapping As WeltaRia.MIREVELWrapping
        Dim SourceGrilleApp As WeltaRia.AGrilleApp
        Dim bomRule As NonCS_BillOfMaterials.BOMRule
        SourceWrapping = Nothing : SourceGrilleApp = Nothing
        ' Reading ParentWrapping and Grilleapp requires a non-Nothing SourceWindow.
        SourceWrapping = SourceWindow.ParentWrapping : SourceGrilleApp = SourceWindow.Grilleapp
        bomRule = New NonCS_BillOfMaterials.BOMRule : bomRule.Window = SourceWindow : bomRule.Wrapping = SourceWrapping : bomRule.GrilleApp = SourceGrilleApp
        Dim sLookupValue As String
        Dim sLookupSplitAttribute As String = String.Empty

#Region "Set up Instruction code and Window info"
        ' The WindowInfo object created next supplies iPType and the two Executive Panel answers.
        sLookupValue = ""
        ' Create a WindowInfo object to locate questions that are asked once per window
        Dim iWindowInfo As New WindowInfo_WNAIV238(SourceWindow)
#End Region

#Region "Window Instruction Set 3"


        ' Instruction 48522
        ' Src_Tbl: Noble Panel 1 Width- Door
        ' AppliesWhere:
        ' Lookup uses Executive Panel answer with key values in column 'Noble Panel #1 Width'
        bomRule.SetMainProperties(48522, 0, 238, 0, 0, 0)
        ' The tagging with 48522 precedes this test so the answer read below uses this
        ' instruction's properties.
        If iWindowInfo.iPType <> 39 Then
            ' 113 must match the "113" column string passed to LookupAttribute.
            bomRule.SetLookupProperties(93, 113, "Noble Panel 1 Width- Door")
            ' Question Q2:DoorPanel.ExecutivePanel
            ' ColumnRangeAllowed: All question ranges
            sLookupSplitAttribute = CSRuleVariableValue(bomRule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", _
                RuleVariableTypes.AnswerValue, iWindowInfo.QV2_DoorPanel_ExecutivePanelAnswer, _
                    RuleSections.LowerEndOfRange, "Door Panel", "Executive Panel"))
            ' The key is the Executive Panel answer at the lower end of its range; the cell is
            ' returned without parsing.
            sLookupValue = Me.DataAccess.LookupAttribute(sLookupSplitAttribute, String.Empty, String.Empty, "113")
            sInstructionValue = sLookupValue
            ' Write entry naming the door width table.
            AddHistoryLogEntryLookupTableRule(48522, sInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Write, BomHistoryTargets.Instructions, "Noble Panel 1 Width- Door")
        End If
        ' Instruction 48523
        ' Src_Tbl: Noble Panel 1 Width- Sidelite
        ' AppliesWhere:
        ' Lookup uses Executive Panel answer with key values in column 'Noble Panel #1 Width'
        bomRule.SetMainProperties(48523, 0, 238, 0, 0, 0)
        ' Runs only when the door block above did not, since the tests are complements.
        If iWindowInfo.iPType = 39 Then
            ' 371 must match the "371" column string below.
            bomRule.SetLookupProperties(324, 371, "Noble Panel 1 Width- Sidelite")
            ' Question Q4:SidelitePanel.SideliteExecutivePanel
            ' ColumnRangeAllowed: All question ranges
            sLookupSplitAttribute = CSRuleVariableValue(bomRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", _
                RuleVariableTypes.AnswerValue, iWindowInfo.QV4_SidelitePanel_SideliteExecutivePanelAnswer, _
                    RuleSections.LowerEndOfRange, "Sidelite Panel", "Sidelite Executive Panel"))
            ' The key is the Sidelite Executive Panel answer at the lower end of its range.
            sLookupValue = Me.DataAccess.LookupAttribute(sLookupSplitAttribute, String.Empty, String.Empty, "371")
            sInstructionValue = sLookupValue
            ' Write entry naming the sidelite width table.
            AddHistoryLogEntryLookupTableRule(48523, sInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Write, BomHistoryTargets.Instructions, "Noble Panel 1 Width- Sidelite")
        End If


#End Region

        ' Returns the single lookup result.
        Return sInstructionValue
    End Function

    ''' <summary>
    ''' Adds 1 to the current assembly's Noble Panel #2 Height; the block always runs. Example: "10"
    ''' comes back as the string form of 11.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case612(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sInstructionValue As String = String.Empty
        Dim SourceWrapping As WeltaRia.MIREVELWrapping
        Dim SourceGrilleApp As WeltaRia.AGrilleApp
        Dim bomLookupAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
        Dim bomRule As NonCS_BillOfMaterials.BOMRule
        SourceWrapping = Nothing : SourceGrilleApp = Nothing
        ' A Nothing SourceWindow fails here.
        SourceWrapping = SourceWindow.ParentWrapping : SourceGrilleApp = SourceWindow.Grilleapp
        bomRule = New NonCS_BillOfMaterials.BOMRule : bomRule.Window = SourceWindow : bomRule.Wrapping = SourceWrapping : bomRule.GrilleApp = SourceGrilleApp
        Dim sResultset As String = String.Empty
        Dim sLookupValue As String = String.Empty
        Dim fLookupSplitValue1, fLookupSplitValue2 As Single : fLookupSplitValue1 = 0 : fLookupSplitValue2 = 0

#Region "Set up Instruction code and Window info"
        ' Passed to GetOtherAssemblyInstructionValue with "Current Assembly".
        bomLookupAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
#End Region

#Region "Window Instruction Set 5"


        ' Instruction 48510
        ' Src_Tbl: None
        ' AppliesWhere:
        ' Noble panel #2 height value is set to 1
        If True Then
            ' Reads the #2 panel height, unlike cases 611 and 607, which read #1.
            sLookupValue = Me.GetOtherAssemblyInstructionValue(bomLookupAttributes, "Current Assembly", "Noble Panel #2 Height")
            sInstructionValue = sLookupValue
            AddHistoryLogEntryVirtualFunctionRule(48510, sInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Write, BomHistoryTargets.Instructions, "Get Other Assembly Instruction Value", "Current Assembly", "Noble Panel #2 Height")
            ' The constant to add, as text.
            sResultset = "1"
            ' A sum when both operands parse; the error message when the height is empty;
            ' otherwise the text as read.
            If FormatAsSingle(sInstructionValue, fLookupSplitValue1) Then
                If FormatAsSingle(sResultset, fLookupSplitValue2) Then
                    fLookupSplitValue1 = fLookupSplitValue1 + fLookupSplitValue2
                    sInstructionValue = SingleToString(fLookupSplitValue1)
                Else
                    ' if source table value is not found then keep instruction value with out the addition
                    sInstructionValue = sResultset
                End If
            Else
                ' if instruction value is empty then raise an error
                If sInstructionValue.Length = 0 Then
                    sInstructionValue = String.Format(m_sError, 48518, "add to")
                End If
            End If
            ' Records the add step with the constant "1".
            AddHistoryLogEntryStandardValueRule(48518, sInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Instructions, "1")
        End If


#End Region

        ' Returns the height plus 1, or the fallback text.
        Return sInstructionValue
    End Function

    ''' <summary>
    ''' Adds 1 to the current assembly's Noble Panel #2 Width; the block always runs. Example: "24"
    ''' comes back as the string form of 25.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case599(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim sInstructionValue As String = String.Empty
        Dim SourceWrapping As WeltaRia.MIREVELWrapping
        Dim SourceGrilleApp As WeltaRia.AGrilleApp
        Dim bomLookupAttributes As NonCS_BillOfMaterials.BOMLookupRoutineAttributes
        Dim bomRule As NonCS_BillOfMaterials.BOMRule
        SourceWrapping = Nothing : SourceGrilleApp = Nothing
        ' A Nothing SourceWindow fails here.
        SourceWrapping = SourceWindow.ParentWrapping : SourceGrilleApp = SourceWindow.Grilleapp
        bomRule = New NonCS_BillOfMaterials.BOMRule : bomRule.Window = SourceWindow : bomRule.Wrapping = SourceWrapping : bomRule.GrilleApp = SourceGrilleApp
        Dim sResultset As String = String.Empty
        Dim sLookupValue As String = String.Empty
        Dim fLookupSplitValue1, fLookupSplitValue2 As Single : fLookupSplitValue1 = 0 : fLookupSplitValue2 = 0

#Region "Set up Instruction code and Window info"
        ' Passed to GetOtherAssemblyInstructionValue with "Current Assembly".
        bomLookupAttributes = New NonCS_BillOfMaterials.BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
#End Region

#Region "Window Instruction Set 5"


        ' Instruction 48519
        ' Src_Tbl: None
        ' AppliesWhere:
        ' Noble panel #2 width value is set to 1
        If True Then
            ' Reads the #2 panel width; whatever comes back becomes the running value.
            sLookupValue = Me.GetOtherAssemblyInstructionValue(bomLookupAttributes, "Current Assembly", "Noble Panel #2 Width")
            sInstructionValue = sLookupValue
            AddHistoryLogEntryVirtualFunctionRule(48519, sInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Write, BomHistoryTargets.Instructions, "Get Other Assembly Instruction Value", "Current Assembly", "Noble Panel #2 Width")
            ' The constant to add, as text.
            sResultset = "1"
            ' A sum when both operands parse; the error message when the width is empty; otherwise
            ' the text as read.
            If FormatAsSingle(sInstructionValue, fLookupSplitValue1) Then
                If FormatAsSingle(sResultset, fLookupSplitValue2) Then
                    fLookupSplitValue1 = fLookupSplitValue1 + fLookupSplitValue2
                    sInstructionValue = SingleToString(fLookupSplitValue1)
                Else
                    ' if source table value is not found then keep instruction value with out the addition
                    sInstructionValue = sResultset
                End If
            Else
                ' if instruction value is empty then raise an error
                If sInstructionValue.Length = 0 Then
                    sInstructionValue = String.Format(m_sError, 48524, "add to")
                End If
            End If
            ' Records the add step with the constant "1".
            AddHistoryLogEntryStandardValueRule(48524, sInstructionValue, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Instructions, "1")
        End If


#End Region

        ' Returns the width plus 1, or the fallback text.
        Return sInstructionValue
    End Function


#End Region

End Class
