' Holds one partial-class slice of a bill-of-materials script, with routines that each compute one
' instruction's value for a window and an assembly. Every routine starts from an empty result and
' builds a BOMRule from the window, its parent wrapping and its app. It then runs a fixed series
' of rule blocks. A block whose condition holds overwrites the result, or adds to it, and writes
' its own history entry with the block's rule id and the value it produced. Some blocks fetch
' values from another assembly instruction, a question answer, a named custom function or a lookup
' table. When several blocks fire in one call, the last one decides the returned string.
Imports ZALDETIA.DatabaseInterface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

    ''' <summary>
    ''' Returns the "Current Assembly" width of Noble panel 1 to 4, choosing the panel by which
    ''' group of ten assembly ids AssemblyID belongs to. For example, 96 falls in the second group
    ''' and reads "Noble Panel #2 Width". The groups share no id, so at most one of the four
    ''' independent If blocks runs. An id outside every group returns String.Empty and logs nothing.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case649(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim oApp As AGrilleApp
        Dim lookupAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWind As AWindow
        Dim oWrap As MIREVELWrapping

        ' Assigning the function name sets the return value, so every path that matches no block
        ' returns an empty string.
        GetWindowInstructionValue_Case649 = String.Empty
        oWind = SourceWindow
        oWrap = Nothing
        oApp = Nothing
        ' Both reads go through oWind, so SourceWindow must not be Nothing.
        oWrap = oWind.ParentWrapping
        oApp = oWind.Grilleapp

        oRule = New BOMRule
        oRule.Window = oWind
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oApp

        Dim sValue As String
        sValue = String.Empty
        ' One lookup context, built from the window and the assembly, serves every block below.
        lookupAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If AssemblyID = 84 OrElse AssemblyID = 85 OrElse AssemblyID = 86 OrElse AssemblyID = 87 OrElse AssemblyID = 91 OrElse AssemblyID = 55 OrElse AssemblyID = 56 OrElse AssemblyID = 57 OrElse AssemblyID = 58 OrElse AssemblyID = 59 Then

            sValue = GetOtherAssemblyInstructionValue(lookupAttributes, "Current Assembly", "Noble Panel #1 Width")

            GetWindowInstructionValue_Case649 = sValue

            ' Logs the retrieval under this block's rule id, with the value just returned and the
            ' same two arguments passed to the lookup.
            Me.AddHistoryLogEntryVirtualFunctionRule(54785, GetWindowInstructionValue_Case649, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Retrieve, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Noble Panel #1 Width"})
        End If
        ' Second group covers 96 to 100 and 68 to 71, and it reads panel 2.
        If AssemblyID = 96 OrElse AssemblyID = 97 OrElse AssemblyID = 98 OrElse AssemblyID = 99 OrElse AssemblyID = 100 OrElse AssemblyID = 71 OrElse AssemblyID = 70 OrElse AssemblyID = 69 OrElse AssemblyID = 68 OrElse AssemblyID = 60 Then

            sValue = GetOtherAssemblyInstructionValue(lookupAttributes, "Current Assembly", "Noble Panel #2 Width")

            GetWindowInstructionValue_Case649 = sValue

            Me.AddHistoryLogEntryVirtualFunctionRule(54795, GetWindowInstructionValue_Case649, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Retrieve, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Noble Panel #2 Width"})
        End If
        ' Third group covers 101 to 105 and 111 to 115, and it reads panel 3.
        If AssemblyID = 101 OrElse AssemblyID = 102 OrElse AssemblyID = 103 OrElse AssemblyID = 104 OrElse AssemblyID = 105 OrElse AssemblyID = 111 OrElse AssemblyID = 112 OrElse AssemblyID = 113 OrElse AssemblyID = 114 OrElse AssemblyID = 115 Then

            sValue = GetOtherAssemblyInstructionValue(lookupAttributes, "Current Assembly", "Noble Panel #3 Width")

            GetWindowInstructionValue_Case649 = sValue

            Me.AddHistoryLogEntryVirtualFunctionRule(54805, GetWindowInstructionValue_Case649, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Retrieve, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Noble Panel #3 Width"})
        End If
        ' Fourth group covers 106 to 110 and 116 to 120, and it reads panel 4.
        If AssemblyID = 106 OrElse AssemblyID = 107 OrElse AssemblyID = 108 OrElse AssemblyID = 109 OrElse AssemblyID = 110 OrElse AssemblyID = 116 OrElse AssemblyID = 117 OrElse AssemblyID = 118 OrElse AssemblyID = 119 OrElse AssemblyID = 120 Then

            sValue = GetOtherAssemblyInstructionValue(lookupAttributes, "Current Assembly", "Noble Panel #4 Width")

            GetWindowInstructionValue_Case649 = sValue

            Me.AddHistoryLogEntryVirtualFunctionRule(54815, GetWindowInstructionValue_Case649, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Retrieve, BomHistoryTargets.Value, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Noble Panel #4 Width"})
        End If

    End Function
    ''' <summary>
    ''' Returns whatever the named custom BOM function "SliderNRCANbinNumber" produces for this
    ''' window and assembly, and logs it as a custom-function rule.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case926(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim oApp As AGrilleApp
        Dim lookupAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWind As AWindow
        Dim oWrap As MIREVELWrapping

        GetWindowInstructionValue_Case926 = String.Empty
        oWind = SourceWindow
        oWrap = Nothing
        oApp = Nothing
        oWrap = oWind.ParentWrapping
        oApp = oWind.Grilleapp

        oRule = New BOMRule
        oRule.Window = oWind
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oApp

        Dim sValue As String
        sValue = String.Empty
        lookupAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' The condition is the constant True, so the custom value is fetched and logged on every
        ' call.
        If True Then

            sValue = CustomBOMValue("SliderNRCANbinNumber", New CustomBOMValueParam(lookupAttributes))

            GetWindowInstructionValue_Case926 = sValue

            Me.AddHistoryLogEntryCustomFunctionRule(72125, GetWindowInstructionValue_Case926, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Retrieve, BomHistoryTargets.Value, "SliderNRCANbinNumber")
        End If

    End Function
    ''' <summary>
    ''' Returns the NRCAN model answer, reading the door-panel question for any product type except
    ''' a sidelite panel and the sidelite question for a sidelite panel.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case661(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim oApp As AGrilleApp
        Dim lookupAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWind As AWindow
        Dim oWrap As MIREVELWrapping

        GetWindowInstructionValue_Case661 = String.Empty
        oWind = SourceWindow
        oWrap = Nothing
        oApp = Nothing
        oWrap = oWind.ParentWrapping
        oApp = oWind.Grilleapp

        oRule = New BOMRule
        oRule.Window = oWind
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oApp

        Dim sValue As String
        sValue = String.Empty

        ' The window-info object supplies the product type that chooses between the two question
        ' reads.
        Dim oInfo As New WindowInfo_WNAIV661(oWind)

        lookupAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        ' This test and the one below are exact opposites on iPType, so exactly one question read
        ' and one history entry happen per call.
        If oInfo.iPType <> ProductTypes.pgSidelitePanel Then

            sValue = GetWindowQuestionCurrentStringValue(lookupAttributes, "Door Panel", "Model NRCAN")

            GetWindowInstructionValue_Case661 = sValue

            Me.AddHistoryLogEntryVirtualFunctionRule(55843, GetWindowInstructionValue_Case661, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Retrieve, BomHistoryTargets.Value, "Get Question String Value (Window)", New String() {"Door Panel", "Model NRCAN"})
        End If
        If oInfo.iPType = ProductTypes.pgSidelitePanel Then

            sValue = GetWindowQuestionCurrentStringValue(lookupAttributes, "Sidelite Panel", "Sidelite Model NRCAN")

            GetWindowInstructionValue_Case661 = sValue

            Me.AddHistoryLogEntryVirtualFunctionRule(55845, GetWindowInstructionValue_Case661, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Retrieve, BomHistoryTargets.Value, "Get Question String Value (Window)", New String() {"Sidelite Panel", "Sidelite Model NRCAN"})
        End If

    End Function
    ''' <summary>
    ''' Returns the named custom function "GetNbSidelites" for this window and assembly, and always
    ''' logs it under rule 61597.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case707(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim oApp As AGrilleApp
        Dim lookupAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWind As AWindow
        Dim oWrap As MIREVELWrapping

        GetWindowInstructionValue_Case707 = String.Empty
        oWind = SourceWindow
        oWrap = Nothing
        oApp = Nothing
        oWrap = oWind.ParentWrapping
        oApp = oWind.Grilleapp

        oRule = New BOMRule
        oRule.Window = oWind
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oApp

        Dim sValue As String
        sValue = String.Empty
        lookupAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If True Then

            sValue = CustomBOMValue("GetNbSidelites", New CustomBOMValueParam(lookupAttributes))

            GetWindowInstructionValue_Case707 = sValue

            Me.AddHistoryLogEntryCustomFunctionRule(61597, GetWindowInstructionValue_Case707, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Retrieve, BomHistoryTargets.Value, "GetNbSidelites")
        End If

    End Function
    ''' <summary>
    ''' Returns the named custom function "GetNbSlabs" for this window and assembly, and always logs
    ''' it under rule 61596.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case706(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim oApp As AGrilleApp
        Dim lookupAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWind As AWindow
        Dim oWrap As MIREVELWrapping

        GetWindowInstructionValue_Case706 = String.Empty
        oWind = SourceWindow
        oWrap = Nothing
        oApp = Nothing
        oWrap = oWind.ParentWrapping
        oApp = oWind.Grilleapp

        oRule = New BOMRule
        oRule.Window = oWind
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oApp

        Dim sValue As String
        sValue = String.Empty
        lookupAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If True Then

            sValue = CustomBOMValue("GetNbSlabs", New CustomBOMValueParam(lookupAttributes))

            GetWindowInstructionValue_Case706 = sValue

            Me.AddHistoryLogEntryCustomFunctionRule(61596, GetWindowInstructionValue_Case706, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Retrieve, BomHistoryTargets.Value, "GetNbSlabs")
        End If

    End Function
    ''' <summary>
    ''' Returns the named custom function "GetNbSlabsAndSidelites" for this window and assembly, and
    ''' always logs it under rule 61598.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case708(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim oApp As AGrilleApp
        Dim lookupAttributes As BOMLookupRoutineAttributes
        Dim oRule As BOMRule
        Dim oWind As AWindow
        Dim oWrap As MIREVELWrapping

        GetWindowInstructionValue_Case708 = String.Empty
        oWind = SourceWindow
        oWrap = Nothing
        oApp = Nothing
        oWrap = oWind.ParentWrapping
        oApp = oWind.Grilleapp

        oRule = New BOMRule
        oRule.Window = oWind
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oApp

        Dim sValue As String
        sValue = String.Empty
        lookupAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        If True Then

            sValue = CustomBOMValue("GetNbSlabsAndSidelites", New CustomBOMValueParam(lookupAttributes))

            GetWindowInstructionValue_Case708 = sValue

            Me.AddHistoryLogEntryCustomFunctionRule(61598, GetWindowInstructionValue_Case708, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Retrieve, BomHistoryTargets.Value, "GetNbSlabsAndSidelites")
        End If

    End Function
    ''' <summary>
    ''' Computes a Noble panel quantity in three stages. The result starts at "0". A lookup-table
    ''' count is then added, taken from the door or the sidelite Executive Panel answer depending on
    ''' product type. Finally four prestige moulding rules may overwrite the total with "1" or "2".
    ''' Door rules need an assembly id outside 155 to 158, and sidelite rules need 155 or 156. Each
    ''' pair splits on whether installation is "Both Sides", so at most one moulding rule fires.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case596(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        Dim oApp As AGrilleApp
        Dim oRule As BOMRule
        Dim oWind As AWindow
        Dim oWrap As MIREVELWrapping

        GetWindowInstructionValue_Case596 = String.Empty
        oWind = SourceWindow
        oWrap = Nothing
        oApp = Nothing
        oWrap = oWind.ParentWrapping
        oApp = oWind.Grilleapp

        oRule = New BOMRule
        oRule.Window = oWind
        oRule.Wrapping = oWrap
        oRule.GrilleApp = oApp
        Dim asValue As Boolean
        Dim sValue As String
        Dim dValue As Single
        Dim dCurrentValue As Single
        Dim sVariable As String

        sValue = String.Empty
        dValue = 0
        dCurrentValue = 0
        sVariable = ""
        Dim oInfo As New WindowInfo_WNAIV596(oWind)

        If True Then
            ' Seeds the result with "0" so that the lookup stages below have a numeric value to
            ' add to.
            sValue = "0"

            GetWindowInstructionValue_Case596 = sValue

            Me.AddHistoryLogEntryStandardValueRule(76258, GetWindowInstructionValue_Case596, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Retrieve, BomHistoryTargets.Value, "0")
        End If
        ' Points oRule at rule 48452 before its variable read, because CSRuleVariableValue
        ' receives oRule for every read in this block.
        oRule.SetMainProperties(48452, 0, 596, 0, 0, 0)
        ' The door lookup runs for every product type except a sidelite panel, and block 48453
        ' covers exactly the remaining case.
        If oInfo.iPType <> ProductTypes.pgSidelitePanel Then
            oRule.SetLookupProperties(85, 105, "Noble Panel QTY - Door")

            sVariable = CSRuleVariableValue(oRule, New RuleVariable("QV2_DoorPanel_ExecutivePanelAnswer", RuleVariableTypes.rvtQuestion, oInfo.QV2_DoorPanel_ExecutivePanelAnswer, RuleSections.rsWindUnit, "Door Panel", "Executive Panel"))

            ' Looks up the Executive Panel answer in the table keyed "105", the same number given
            ' to SetLookupProperties above.
            sValue = CType(Me, VSAPKLibrary).DataAccess.LookupAttribute(sVariable, String.Empty, String.Empty, "105")
            ' Addition happens only when the current result parses as a Single. For example, a
            ' current "0" and a lookup "2" become 0 + 2, which is stored back as "2".
            If FormatAsSingle(GetWindowInstructionValue_Case596, dCurrentValue) Then
                If FormatAsSingle(sValue, dValue) Then
                    dCurrentValue += dValue

                    GetWindowInstructionValue_Case596 = SingleToString(dCurrentValue)
                Else
                    ' A lookup value that does not parse replaces the result as raw text instead
                    ' of being added.
                    GetWindowInstructionValue_Case596 = sValue
                End If
            ElseIf GetWindowInstructionValue_Case596.Length = 0 Then
                ' An empty current result becomes the m_sError message filled with this rule id
                ' and "add to". A non-empty, non-numeric result is left unchanged.
                GetWindowInstructionValue_Case596 = String.Format(m_sError, "48452", "add to")
            End If

            ' Logged as an Add action, unlike the Retrieve entries, because this block accumulates
            ' onto the prior value.
            Me.AddHistoryLogEntryLookupTableRule(48452, GetWindowInstructionValue_Case596, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "Noble Panel QTY - Door")
        End If
        oRule.SetMainProperties(48453, 0, 596, 0, 0, 0)
        ' This is the sidelite counterpart of block 48452, using table "106" and the Sidelite
        ' Executive Panel answer with the same add-or-replace handling.
        If oInfo.iPType = ProductTypes.pgSidelitePanel Then
            oRule.SetLookupProperties(86, 106, "Noble Panel QTY - Sidelite")

            sVariable = CSRuleVariableValue(oRule, New RuleVariable("QV4_SidelitePanel_SideliteExecutivePanelAnswer", RuleVariableTypes.rvtQuestion, oInfo.QV4_SidelitePanel_SideliteExecutivePanelAnswer, RuleSections.rsWindUnit, "Sidelite Panel", "Sidelite Executive Panel"))

            sValue = CType(Me, VSAPKLibrary).DataAccess.LookupAttribute(sVariable, String.Empty, String.Empty, "106")
            If FormatAsSingle(GetWindowInstructionValue_Case596, dCurrentValue) Then
                If FormatAsSingle(sValue, dValue) Then
                    dCurrentValue += dValue

                    GetWindowInstructionValue_Case596 = SingleToString(dCurrentValue)
                Else
                    GetWindowInstructionValue_Case596 = sValue
                End If
            ElseIf GetWindowInstructionValue_Case596.Length = 0 Then
                GetWindowInstructionValue_Case596 = String.Format(m_sError, "48453", "add to")
            End If

            Me.AddHistoryLogEntryLookupTableRule(48453, GetWindowInstructionValue_Case596, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Add, BomHistoryTargets.Value, "Noble Panel QTY - Sidelite")
        End If
        ' Rule 73326 sets "1" for a door moulding on one side only. Each asValue step runs only if
        ' the previous ones passed, so together they form one AND. Rule 73326 requires an assembly
        ' id other than 155 to 158, a product type other than sidelite panel, and a style that is
        ' answered and not "None". It also requires an installation other than "Both Sides".
        oRule.SetMainProperties(73326, 0, 596, 0, 0, 0)
        If AssemblyID = 155 Then
            asValue = False
        Else
            asValue = True
        End If
        If asValue Then
            If AssemblyID = 156 Then
                asValue = False
            Else
                asValue = True
            End If
        End If
        If asValue Then
            If AssemblyID = 157 Then
                asValue = False
            Else
                asValue = True
            End If
        End If
        If asValue Then
            ' OrElse short-circuits, so the moulding-style question is read only when the id is
            ' not 158 and the product is not a sidelite panel.
            If AssemblyID = 158 OrElse oInfo.iPType = ProductTypes.pgSidelitePanel OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_PrestigeMouldingStyleAnswer", RuleVariableTypes.rvtQuestion, oInfo.QV5_DoorPanel_PrestigeMouldingStyleAnswer, RuleSections.rsWindow, "Door Panel", "Prestige Moulding Style")) = "Unanswered" Then
                asValue = False
            Else
                asValue = True
            End If
        End If
        If asValue Then
            If CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_PrestigeMouldingStyleAnswer", RuleVariableTypes.rvtQuestion, oInfo.QV5_DoorPanel_PrestigeMouldingStyleAnswer, RuleSections.rsWindow, "Door Panel", "Prestige Moulding Style")) = "None" Then
                asValue = False
            Else
                asValue = True
            End If
        End If
        If asValue Then
            If CSRuleVariableValue(oRule, New RuleVariable("QV6_DoorPanel_PrestigeMouldingInstallationAnswer", RuleVariableTypes.rvtQuestion, oInfo.QV6_DoorPanel_PrestigeMouldingInstallationAnswer, RuleSections.rsWindow, "Door Panel", "Prestige Moulding Installation")) = "Both Sides" Then
                asValue = False
            Else
                asValue = True
            End If
        End If
        ' A passing rule overwrites the lookup total from the earlier stages rather than adding to
        ' it.
        If asValue Then
            sValue = "1"

            GetWindowInstructionValue_Case596 = sValue

            Me.AddHistoryLogEntryStandardValueRule(73326, GetWindowInstructionValue_Case596, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Retrieve, BomHistoryTargets.Value, "1")
        End If
        ' Rule 73328 sets "1" for a sidelite moulding that is not on both sides. The first chain
        ' accepts assembly 155 with a style that is answered and not "None". Its installation must
        ' be something other than "Both Sides".
        oRule.SetMainProperties(73328, 0, 596, 0, 0, 0)
        ' OrElse skips the style read whenever AssemblyID is not 155.
        If AssemblyID <> 155 OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.rvtQuestion, oInfo.QV7_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.rsWindow, "Sidelite Panel", "Sidelite Prestige Moulding Style")) = "Unanswered" Then
            asValue = False
        Else
            asValue = True
        End If
        If asValue Then
            If CSRuleVariableValue(oRule, New RuleVariable("QV7_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.rvtQuestion, oInfo.QV7_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.rsWindow, "Sidelite Panel", "Sidelite Prestige Moulding Style")) = "None" Then
                asValue = False
            Else
                asValue = True
            End If
        End If
        If asValue Then
            If CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SidelitePrestigeMouldingInstallationAnswer", RuleVariableTypes.rvtQuestion, oInfo.QV8_SidelitePanel_SidelitePrestigeMouldingInstallationAnswer, RuleSections.rsWindow, "Sidelite Panel", "Sidelite Prestige Moulding Installation")) = "Both Sides" Then
                asValue = False
            Else
                asValue = True
            End If
        End If
        ' When the 155 chain fails, the same three tests are retried for assembly 156, so the rule
        ' passes for either id. "None" and "Unanswered" are checked in the reverse order here,
        ' which gives the same outcome.
        If Not asValue Then
            If AssemblyID <> 156 OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.rvtQuestion, oInfo.QV7_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.rsWindow, "Sidelite Panel", "Sidelite Prestige Moulding Style")) = "None" Then
                asValue = False
            Else
                asValue = True
            End If
            If asValue Then
                If CSRuleVariableValue(oRule, New RuleVariable("QV7_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.rvtQuestion, oInfo.QV7_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.rsWindow, "Sidelite Panel", "Sidelite Prestige Moulding Style")) = "Unanswered" Then
                    asValue = False
                Else
                    asValue = True
                End If
            End If
            If asValue Then
                If CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SidelitePrestigeMouldingInstallationAnswer", RuleVariableTypes.rvtQuestion, oInfo.QV8_SidelitePanel_SidelitePrestigeMouldingInstallationAnswer, RuleSections.rsWindow, "Sidelite Panel", "Sidelite Prestige Moulding Installation")) = "Both Sides" Then
                    asValue = False
                Else
                    asValue = True
                End If
            End If
        End If
        ' Only one of rules 73328 and 73329 can pass, since one requires installation other than
        ' "Both Sides" and the other requires "Both Sides".
        If asValue Then
            sValue = "1"

            GetWindowInstructionValue_Case596 = sValue

            Me.AddHistoryLogEntryStandardValueRule(73328, GetWindowInstructionValue_Case596, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Retrieve, BomHistoryTargets.Value, "1")
        End If
        ' Rule 73329 mirrors 73328 but requires installation "Both Sides" and sets "2". For
        ' example, assembly 155 with an answered style and "Both Sides" fails 73328 at its
        ' installation test, then passes here and returns "2".
        oRule.SetMainProperties(73329, 0, 596, 0, 0, 0)
        ' asValue is reassigned on every path here, so nothing left over from rule 73328 affects
        ' this rule.
        If AssemblyID <> 155 OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.rvtQuestion, oInfo.QV7_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.rsWindow, "Sidelite Panel", "Sidelite Prestige Moulding Style")) = "Unanswered" Then
            asValue = False
        Else
            asValue = True
        End If
        If asValue Then
            If CSRuleVariableValue(oRule, New RuleVariable("QV7_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.rvtQuestion, oInfo.QV7_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.rsWindow, "Sidelite Panel", "Sidelite Prestige Moulding Style")) = "None" Then
                asValue = False
            Else
                asValue = True
            End If
        End If
        If asValue Then
            ' The inverted test means the chain continues only when the sidelite installation is
            ' exactly "Both Sides".
            If CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SidelitePrestigeMouldingInstallationAnswer", RuleVariableTypes.rvtQuestion, oInfo.QV8_SidelitePanel_SidelitePrestigeMouldingInstallationAnswer, RuleSections.rsWindow, "Sidelite Panel", "Sidelite Prestige Moulding Installation")) <> "Both Sides" Then
                asValue = False
            Else
                asValue = True
            End If
        End If
        ' If the 155 chain fails, the rule falls back to assembly 156 with the same style and
        ' "Both Sides" conditions.
        If Not asValue Then
            If AssemblyID <> 156 OrElse CSRuleVariableValue(oRule, New RuleVariable("QV7_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.rvtQuestion, oInfo.QV7_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.rsWindow, "Sidelite Panel", "Sidelite Prestige Moulding Style")) = "None" Then
                asValue = False
            Else
                asValue = True
            End If
            If asValue Then
                If CSRuleVariableValue(oRule, New RuleVariable("QV7_SidelitePanel_SidelitePrestigeMouldingStyleAnswer", RuleVariableTypes.rvtQuestion, oInfo.QV7_SidelitePanel_SidelitePrestigeMouldingStyleAnswer, RuleSections.rsWindow, "Sidelite Panel", "Sidelite Prestige Moulding Style")) = "Unanswered" Then
                    asValue = False
                Else
                    asValue = True
                End If
            End If
            If asValue Then
                If CSRuleVariableValue(oRule, New RuleVariable("QV8_SidelitePanel_SidelitePrestigeMouldingInstallationAnswer", RuleVariableTypes.rvtQuestion, oInfo.QV8_SidelitePanel_SidelitePrestigeMouldingInstallationAnswer, RuleSections.rsWindow, "Sidelite Panel", "Sidelite Prestige Moulding Installation")) <> "Both Sides" Then
                    asValue = False
                Else
                    asValue = True
                End If
            End If
        End If
        ' The value "2" replaces the earlier result, which matches a moulding installed on both
        ' sides.
        If asValue Then
            sValue = "2"

            GetWindowInstructionValue_Case596 = sValue

            Me.AddHistoryLogEntryStandardValueRule(73329, GetWindowInstructionValue_Case596, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Retrieve, BomHistoryTargets.Value, "2")
        End If
        ' Rule 73327 repeats the door chain of 73326 step for step, except that its last test
        ' requires installation "Both Sides" and its result is "2". The two door rules therefore
        ' never both pass.
        oRule.SetMainProperties(73327, 0, 596, 0, 0, 0)
        If AssemblyID = 155 Then
            asValue = False
        Else
            asValue = True
        End If
        If asValue Then
            If AssemblyID = 156 Then
                asValue = False
            Else
                asValue = True
            End If
        End If
        If asValue Then
            If AssemblyID = 157 Then
                asValue = False
            Else
                asValue = True
            End If
        End If
        If asValue Then
            If AssemblyID = 158 OrElse oInfo.iPType = ProductTypes.pgSidelitePanel OrElse CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_PrestigeMouldingStyleAnswer", RuleVariableTypes.rvtQuestion, oInfo.QV5_DoorPanel_PrestigeMouldingStyleAnswer, RuleSections.rsWindow, "Door Panel", "Prestige Moulding Style")) = "Unanswered" Then
                asValue = False
            Else
                asValue = True
            End If
        End If
        If asValue Then
            If CSRuleVariableValue(oRule, New RuleVariable("QV5_DoorPanel_PrestigeMouldingStyleAnswer", RuleVariableTypes.rvtQuestion, oInfo.QV5_DoorPanel_PrestigeMouldingStyleAnswer, RuleSections.rsWindow, "Door Panel", "Prestige Moulding Style")) = "None" Then
                asValue = False
            Else
                asValue = True
            End If
        End If
        If asValue Then
            ' Only the exact answer "Both Sides" keeps the chain alive, which is the opposite of
            ' rule 73326.
            If CSRuleVariableValue(oRule, New RuleVariable("QV6_DoorPanel_PrestigeMouldingInstallationAnswer", RuleVariableTypes.rvtQuestion, oInfo.QV6_DoorPanel_PrestigeMouldingInstallationAnswer, RuleSections.rsWindow, "Door Panel", "Prestige Moulding Installation")) <> "Both Sides" Then
                asValue = False
            Else
                asValue = True
            End If
        End If
        ' Being the last block, a pass here decides the final value, but no earlier moulding rule
        ' can also have passed for the same inputs.
        If asValue Then
            sValue = "2"

            GetWindowInstructionValue_Case596 = sValue

            Me.AddHistoryLogEntryStandardValueRule(73327, GetWindowInstructionValue_Case596, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Retrieve, BomHistoryTargets.Value, "2")
        End If

    End Function

End Class
