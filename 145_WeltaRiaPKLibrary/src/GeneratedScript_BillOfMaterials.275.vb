' Computes the text value of single bill-of-materials instructions for a window, with one private
' function per case number; each takes the source window, assembly ID and instruction ID and
' returns a string. Every function binds one reusable BOMRule to the window, its parent wrapping
' and grille app. It then builds a per-call window-info object and, where needed, a
' BOMLookupRoutineAttributes for the window and assembly, and runs its rules in a fixed order.
' Each rule tests an answer or the product type and either replaces the running result (Added) or
' concatenates onto it (Appended), so later rules override or extend earlier ones. After each step
' it logs the rule number and the running result. The case-1040 function passes its
' sliding-product rules to a helper that takes the running string and returns it extended.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Virtual Function Generated Rules and Lookups"

    'Attribute lookup on case array for virtual functions
    Private Function GetWindowInstructionValue_Case430(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'NOTE: rulestring is equivalent to value
        Dim wrapping As MIREVELWrapping = Nothing
        Dim window As AWindow = SourceWindow
        Dim grilleapp As AGrilleApp = Nothing
        Dim rule As BOMRule
        Dim rulestring As String = String.Empty
        ' SourceWindow must not be Nothing: its ParentWrapping and Grilleapp are read here before
        ' any rule runs, so a null window raises a NullReferenceException at this point.
        wrapping = window.ParentWrapping
        grilleapp = window.Grilleapp
        ' set up the VBA variables
        rule = New BOMRule
        ' initialize the rule
        rule.Window = window
        ' This one BOMRule object serves every rule below; SetMainProperties re-stamps it with
        ' each rule number before that rule's condition is evaluated.
        rule.Wrapping = wrapping
        rule.GrilleApp = grilleapp

        Dim value As String = String.Empty
        Dim variable As String = String.Empty

        Dim res As Boolean
        ' A new window-info object is built on every call, so anything it caches, such as the
        ' French-client result below, lasts only for this call.
        Dim winProps As WindowInfo_WNAIV430 = New WindowInfo_WNAIV430(window)

        ' Pairs the source window with the assembly ID; the custom condition and custom value
        ' helpers receive it wrapped in their parameter objects.
        Dim generatedRoutine As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' The first rule has no condition, so every call starts from "SEC. PLATE", which later
        ' matching rules replace or extend.
        res = True
        If res Then
            value = "SEC. PLATE"
            rulestring = value
            AddHistoryLogEntryStandardValueRule(24883, rulestring, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.Save, "SEC. PLATE")
        End If

        ' The custom condition is evaluated once and its result stored in CF_IsClientFrench;
        ' clearing the CFNotSet flag makes the later check for rule 44060 reuse the stored value
        ' instead of calling CustomCondition again.
        If winProps.CFNotSet_IsClientFrench Then
            winProps.CF_IsClientFrench = CustomCondition("IsClientFrench", New CustomBOMValueConditionParam(generatedRoutine))
            winProps.CFNotSet_IsClientFrench = False
        End If
        res = winProps.CF_IsClientFrench

        ' For French clients rule 28320 replaces the English default with "PLAQUE SECURITÉ".
        If res Then
            value = "PLAQUE SECURITÉ"
            rulestring = value
            AddHistoryLogEntryStandardValueRule(28320, rulestring, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.Save, "PLAQUE SECURITÉ")
        End If

        ' Rule Number: 44059
        rule.SetMainProperties(44059, 0, 430, 0, 0, 0)
        ' A Level 40 Security Package answer replaces whatever text is current with "L40 SEC.
        ' PLATE", overriding both earlier defaults.
        res = CSRuleVariableValue(rule, New RuleVariable("QV2_Hardware_Level40SecurityPackageAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_Level40SecurityPackageAnswer, RuleSections.Main, "Hardware", "Level 40 Security Package")) = "Level 40 Security Package"
        If res Then
            value = "L40 SEC. PLATE"
            rulestring = value
            AddHistoryLogEntryStandardValueRule(44059, rulestring, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.Save, "L40 SEC. PLATE")
        End If

        ' Rule Number: 44060
        rule.SetMainProperties(44060, 0, 430, 0, 0, 0)
        ' Rule 44060 needs both the Level 40 answer and a French client; the French test is only
        ' reached when the first part holds, and it reads the value already cached above.
        res = CSRuleVariableValue(rule, New RuleVariable("QV2_Hardware_Level40SecurityPackageAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_Level40SecurityPackageAnswer, RuleSections.Main, "Hardware", "Level 40 Security Package")) = "Level 40 Security Package"
        If res Then
            If winProps.CFNotSet_IsClientFrench Then
                winProps.CF_IsClientFrench = CustomCondition("IsClientFrench", New CustomBOMValueConditionParam(generatedRoutine))
                winProps.CFNotSet_IsClientFrench = False
            End If
            res = winProps.CF_IsClientFrench
        End If

        ' Walk-through: a French client with the Level 40 package passes 24883, 28320, 44059 and
        ' 44060 in turn, so the text ends as "L40 PLAQUE SEC" before rule 44790 extends it.
        If res Then
            value = "L40 PLAQUE SEC"
            rulestring = value
            AddHistoryLogEntryStandardValueRule(44060, rulestring, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.Save, "L40 PLAQUE SEC")
        End If

        ' Rule Number: 44790
        rule.SetMainProperties(44790, 0, 430, 0, 0, 0)
        ' The same Level 40 test again; when it holds, "-" and then a hinge colour code are
        ' appended, for example "L40 SEC. PLATE-" followed by the lookup result. Without the
        ' package no suffix is added.
        res = CSRuleVariableValue(rule, New RuleVariable("QV2_Hardware_Level40SecurityPackageAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_Level40SecurityPackageAnswer, RuleSections.Main, "Hardware", "Level 40 Security Package")) = "Level 40 Security Package"
        If res Then
            value = "-"
            rulestring &= value
            AddHistoryLogEntryStandardValueRule(44790, rulestring, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Appended, BomHistoryTargets.Save, "-")
            ' Rule Number: 44792
            rule.SetMainProperties(44792, 0, 430, 0, 0, 0)
            ' SetLookupProperties is called before the variable is evaluated, so the rule carries
            ' its lookup identifiers at that time. The hinge type answer then becomes the key
            ' passed to DataAccess.LookupAttribute with "392".
            rule.SetLookupProperties(345, 392, "Hardware Hinge Color Code")
            variable = CSRuleVariableValue(rule, New RuleVariable("QV3_Hardware_HingeTypeAnswer", RuleVariableTypes.Answer, winProps.QV3_Hardware_HingeTypeAnswer, RuleSections.Lookup, "Hardware", "Hinge Type"))
            value = DataAccess.LookupAttribute(variable, String.Empty, String.Empty, "392")
            rulestring &= value
            AddHistoryLogEntryLookupTableRule(44792, rulestring, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Appended, BomHistoryTargets.Save, "Hardware Hinge Color Code")
        End If

        ' The result is whichever text the last replacing rule set, plus any suffix from rules
        ' 44790 and 44792.
        Return rulestring
    End Function

    'Attribute lookup on case array for virtual functions
    Private Function GetWindowInstructionValue_Case545(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'NOTE: rulestring is equivalent to value
        Dim wrapping As MIREVELWrapping = Nothing
        Dim window As AWindow = SourceWindow
        Dim grilleapp As AGrilleApp = Nothing
        Dim rule As BOMRule
        Dim rulestring As String = String.Empty
        wrapping = window.ParentWrapping
        grilleapp = window.Grilleapp
        ' set up the VBA variables
        rule = New BOMRule
        ' initialize the rule
        rule.Window = window
        rule.Wrapping = wrapping
        rule.GrilleApp = grilleapp

        Dim value As String = String.Empty
        Dim value1 As String = String.Empty
        Dim value2 As String = String.Empty
        Dim sglValue1 As Single = 0
        Dim sglValue2 As Single = 0
        Dim variable As String = String.Empty

        Dim res As Boolean
        Dim winProps As WindowInfo_WNAIV545 = New WindowInfo_WNAIV545(window)

        Dim generatedRoutine As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' In this method value, not rulestring, carries the result. Rule 56347 seeds it with the
        ' Bore Height instruction value of the current assembly.
        res = True
        If res Then
            value1 = GetOtherAssemblyInstructionValue(generatedRoutine, "Current Assembly", "Bore Height")
            value = value1
            AddHistoryLogEntryVirtualFunctionRule(56347, value, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.Save, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Bore Height"})

            ' Rule Number: 44718
            rule.SetMainProperties(44718, 0, 545, 0, 0, 0)
            rule.SetLookupProperties(57, 77, "Hardware Bore Dead Bolt Offset")
            ' The bore requirements answer is the key for the dead bolt offset lookup with "77";
            ' the looked-up text lands in value2.
            variable = CSRuleVariableValue(rule, New RuleVariable("QV2_Hardware_BoreRequirementsAnswer", RuleVariableTypes.Answer, winProps.QV2_Hardware_BoreRequirementsAnswer, RuleSections.Lookup, "Hardware", "Bore Requirements"))
            value2 = DataAccess.LookupAttribute(variable, String.Empty, String.Empty, "77")
            ' Subtraction only happens when both texts parse as Single. For example, a bore height
            ' of "40.5" minus an offset of "2.25" gives 38.25, which SingleToString turns back
            ' into text. If only the offset fails to parse, the offset text itself becomes the
            ' result. If the height fails, a non-empty height is left as it is and an empty one
            ' becomes the m_sError message for rule 44718.
            If FormatAsSingle(value, sglValue1) Then
                If FormatAsSingle(value2, sglValue2) Then
                    sglValue1 = sglValue1 - sglValue2
                    value = SingleToString(sglValue1)
                Else
                    value = value2
                End If
            ElseIf value.Length = 0 Then
                value = String.Format(m_sError, "44718", "subtract from")
            End If
            ' The entry is logged as Subtracted whichever branch was taken, including when value
            ' holds the error message or the raw offset.
            AddHistoryLogEntryLookupTableRule(44718, value, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Subtracted, BomHistoryTargets.Save, "Hardware Bore Dead Bolt Offset")
        End If

        ' Rule Number: 85281
        rule.SetMainProperties(85281, 0, 545, 0, 0, 0)
        ' Pull Bar hardware overrides everything above with the fixed "38.625", so the bore
        ' calculation is discarded in that case.
        res = CSRuleVariableValue(rule, New RuleVariable("QV3_Hardware_HardwareTypeAnswer", RuleVariableTypes.Answer, winProps.QV3_Hardware_HardwareTypeAnswer, RuleSections.Main, "Hardware", "Hardware Type")) = "Pull Bar"
        If res Then
            value2 = "38.625"
            value = value2
            AddHistoryLogEntryStandardValueRule(85281, value, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.Save, "38.625")
        End If

        ' Returns value; rulestring is never assigned in this method.
        Return value
    End Function

    'Attribute lookup on case array for virtual functions
    Private Function GetWindowInstructionValue_Case230(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'NOTE: rulestring is equivalent to value
        Dim wrapping As MIREVELWrapping = Nothing
        Dim window As AWindow = SourceWindow
        Dim grilleapp As AGrilleApp = Nothing
        Dim rule As BOMRule
        Dim rulestring As String = String.Empty
        wrapping = window.ParentWrapping
        grilleapp = window.Grilleapp
        ' set up the VBA variables
        rule = New BOMRule
        ' initialize the rule
        rule.Window = window
        rule.Wrapping = wrapping
        rule.GrilleApp = grilleapp

        Dim value As String = String.Empty

        Dim res As Boolean
        Dim generatedRoutine As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        res = True
        ' This branch is always taken: the result is just the window series from GetWindowSeries,
        ' logged under rule 7370 with an empty argument list.
        If res Then
            value = GetWindowSeries(generatedRoutine)
            rulestring = value
            AddHistoryLogEntryVirtualFunctionRule(7370, rulestring, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.Save, "Get Window Series", New String() {})
        End If

        Return rulestring
    End Function

    'Attribute lookup on case array for virtual functions
    Private Function GetWindowInstructionValue_Case620(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'NOTE: rulestring is equivalent to value
        Dim wrapping As MIREVELWrapping = Nothing
        Dim window As AWindow = SourceWindow
        Dim grilleapp As AGrilleApp = Nothing
        Dim rule As BOMRule
        Dim rulestring As String = String.Empty
        wrapping = window.ParentWrapping
        grilleapp = window.Grilleapp
        ' set up the VBA variables
        rule = New BOMRule
        ' initialize the rule
        rule.Window = window
        rule.Wrapping = wrapping
        rule.GrilleApp = grilleapp

        Dim value As String = String.Empty

        Dim res As Boolean
        Dim winProps As WindowInfo_WNAIV620 = New WindowInfo_WNAIV620(window)

        Dim generatedRoutine As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' Every result starts with "N-"; products other than Alum_SL_Stack return only that.
        res = True
        If res Then
            value = "N-"
            rulestring = value
            AddHistoryLogEntryStandardValueRule(49710, rulestring, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.Save, "N-")
        End If

        res = winProps.iPType = ProductTypes.Alum_SL_Stack
        If res Then
            ' For a stack the pieces accumulate as "N-" + sidelite panel width + "X" + Panel
            ' Height + "-SFRAME". Each log call receives the string built so far, so the logged
            ' rule numbers follow the appending order 49711, 49713, 49712, 49714.
            value = CustomBOMValue("GetSidelitePanelWidth", New CustomBOMValueParam(generatedRoutine))
            rulestring &= value
            AddHistoryLogEntryCustomFunctionRule(49711, rulestring, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Appended, BomHistoryTargets.Save, "GetSidelitePanelWidth")
            value = "X"
            rulestring &= value
            AddHistoryLogEntryStandardValueRule(49713, rulestring, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Appended, BomHistoryTargets.Save, "X")
            ' Reads the Panel Height instruction of the current assembly; whatever text it
            ' returns, empty included, is appended as is between "X" and "-SFRAME".
            value = GetOtherAssemblyInstructionValue(generatedRoutine, "Current Assembly", "Panel Height")
            rulestring &= value
            AddHistoryLogEntryVirtualFunctionRule(49712, rulestring, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Appended, BomHistoryTargets.Save, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Panel Height"})
            value = "-SFRAME"
            rulestring &= value
            AddHistoryLogEntryStandardValueRule(49714, rulestring, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Appended, BomHistoryTargets.Save, "-SFRAME")
        End If

        Return rulestring
    End Function

    'Attribute lookup on case array for virtual functions
    Private Function GetWindowInstructionValue_Case660(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'NOTE: rulestring is equivalent to value
        Dim wrapping As MIREVELWrapping = Nothing
        Dim window As AWindow = SourceWindow
        Dim grilleapp As AGrilleApp = Nothing
        Dim rule As BOMRule
        Dim rulestring As String = String.Empty
        wrapping = window.ParentWrapping
        grilleapp = window.Grilleapp
        ' set up the VBA variables
        rule = New BOMRule
        ' initialize the rule
        rule.Window = window
        rule.Wrapping = wrapping
        rule.GrilleApp = grilleapp

        Dim value As String = String.Empty

        Dim res As Boolean
        Dim winProps As WindowInfo_WNAIV660 = New WindowInfo_WNAIV660(window)

        Dim generatedRoutine As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' The two conditions are complements on iPType, so exactly one branch runs. The result is
        ' the door panel coefficient for non-stack products and the sidelite coefficient for
        ' stacks.
        res = winProps.iPType <> ProductTypes.Alum_SL_Stack
        If res Then
            ' The float question value comes back as text and is returned without conversion.
            value = GetWindowQuestionCurrentFloatValue(generatedRoutine, "Door Panel", "Solar Heat Gain Coefficient")
            rulestring = value
            AddHistoryLogEntryVirtualFunctionRule(55847, rulestring, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.Save, "Get Question Float Value (Window)", New String() {"Door Panel", "Solar Heat Gain Coefficient"})
        End If

        res = winProps.iPType = ProductTypes.Alum_SL_Stack
        If res Then
            value = GetWindowQuestionCurrentFloatValue(generatedRoutine, "Sidelite Panel", "Sidelite Solar Heat Gain Coefficient")
            rulestring = value
            AddHistoryLogEntryVirtualFunctionRule(55849, rulestring, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.Save, "Get Question Float Value (Window)", New String() {"Sidelite Panel", "Sidelite Solar Heat Gain Coefficient"})
        End If

        Return rulestring
    End Function

    'Attribute lookup on case array for virtual functions
    Private Function GetWindowInstructionValue_Case1122(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'NOTE: rulestring is equivalent to value
        Dim wrapping As MIREVELWrapping = Nothing
        Dim window As AWindow = SourceWindow
        Dim grilleapp As AGrilleApp = Nothing
        Dim rule As BOMRule
        Dim rulestring As String = String.Empty
        wrapping = window.ParentWrapping
        grilleapp = window.Grilleapp
        ' set up the VBA variables
        rule = New BOMRule
        ' initialize the rule
        rule.Window = window
        rule.Wrapping = wrapping
        rule.GrilleApp = grilleapp

        Dim value As String = String.Empty

        Dim res As Boolean
        Dim winProps As WindowInfo_WNAIV1122 = New WindowInfo_WNAIV1122(window)

        ' The default answer is "Yes"; only rule 88066 can change it.
        res = True
        If res Then
            value = "Yes"
            rulestring = value
            AddHistoryLogEntryStandardValueRule(88065, rulestring, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.Save, "Yes")
        End If

        ' Rule Number: 88066
        rule.SetMainProperties(88066, 0, 1122, 0, 0, 0)
        ' A "NoShipEarly" answer replaces the default with "No"; any other answer, including
        ' unanswered, leaves "Yes".
        res = CSRuleVariableValue(rule, New RuleVariable("QV2_UnitType_ShipEarlyAnswer", RuleVariableTypes.Answer, winProps.QV2_UnitType_ShipEarlyAnswer, RuleSections.Main, "Unit Type", "Ship Early")) = "NoShipEarly"
        If res Then
            value = "No"
            rulestring = value
            AddHistoryLogEntryStandardValueRule(88066, rulestring, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.Save, "No")
        End If

        Return rulestring
    End Function

    'Attribute lookup on case array for virtual functions
    Private Function GetWindowInstructionValue_Case1040(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'NOTE: rulestring is equivalent to value
        Dim wrapping As MIREVELWrapping = Nothing
        Dim window As AWindow = SourceWindow
        Dim grilleapp As AGrilleApp = Nothing
        Dim rule As BOMRule
        Dim rulestring As String = String.Empty
        wrapping = window.ParentWrapping
        grilleapp = window.Grilleapp
        ' set up the VBA variables
        rule = New BOMRule
        ' initialize the rule
        rule.Window = window
        rule.Wrapping = wrapping
        rule.GrilleApp = grilleapp

        Dim value As String = String.Empty

        Dim res As Boolean
        Dim winProps As WindowInfo_WNAIV1040 = New WindowInfo_WNAIV1040(window)

        ' Sliding products are recognised by "Sliding" anywhere in sPType, ignoring case. Null or
        ' empty is checked first, so IndexOf is never called on Nothing.
        res = (Not String.IsNullOrEmpty(winProps.sPType) AndAlso winProps.sPType.IndexOf("Sliding", StringComparison.InvariantCultureIgnoreCase) >= 0)
        If res Then
            ' The helper receives the running string by value and returns the extended one, so the
            ' result must be assigned back here. Its tags come before those of rules 79615 and
            ' 79618.
            rulestring = GetWindowInstructionValue_Case1040_R79616(AssemblyID, InstructionID, rulestring, rule, winProps)
        End If

        ' Rule Number: 79615
        rule.SetMainProperties(79615, 0, 1040, 0, 0, 0)
        ' These two rules apply to every product type and append after any sliding tags; with no
        ' match at all the method returns an empty string. Example: a sliding unit with a loose
        ' screen and a knocked-down toplite gives "[SCREENLOOSE][TOPLITELOOSE]".
        res = CSRuleVariableValue(rule, New RuleVariable("QV11_UnitType_TopliteInstallationAnswer", RuleVariableTypes.Answer, winProps.QV11_UnitType_TopliteInstallationAnswer, RuleSections.Main, "Unit Type", "Toplite Installation")) = "Knocked Down"
        If res Then
            value = "[TOPLITELOOSE]"
            rulestring &= value
            AddHistoryLogEntryStandardValueRule(79615, rulestring, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Appended, BomHistoryTargets.Save, "[TOPLITELOOSE]")
        End If

        ' Rule Number: 79618
        rule.SetMainProperties(79618, 0, 1040, 0, 0, 0)
        ' Only the exact "Multipoint Lock Installed" answer adds the tag, so it is always the last
        ' tag in the string.
        res = CSRuleVariableValue(rule, New RuleVariable("QV13_Hardware_HardwareTypeAnswer", RuleVariableTypes.Answer, winProps.QV13_Hardware_HardwareTypeAnswer, RuleSections.Main, "Hardware", "Hardware Type")) = "Multipoint Lock Installed"
        If res Then
            value = "[MULTIPOINT]"
            rulestring &= value
            AddHistoryLogEntryStandardValueRule(79618, rulestring, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Appended, BomHistoryTargets.Save, "[MULTIPOINT]")
        End If

        Return rulestring
    End Function

    ''' <summary>
    ''' Appends one bracketed tag for each matching frame, screen or assembly rule, in the fixed
    ''' order 79613, 79614, 79617, 79619, 79620, and returns the extended string. The rule argument
    ''' is the caller's BOMRule and is re-stamped for each rule here, so the caller must re-stamp it
    ''' again before its own next rule.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case1040_R79616(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rulestring As String _
        , ByVal rule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As GeneratedScript_BillOfMaterials.WindowInfo_WNAIV1040) As String

        Dim value As String = String.Empty
        Dim res As Boolean

        ' Rule Number: 79613
        rule.SetMainProperties(79613, 0, 1040, 0, 0, 0)
        ' The doubled quote inside the literal is one quote character, so the answer must match
        ' the inch mark exactly for the sill extension tag to be added.
        res = CSRuleVariableValue(rule, New RuleVariable("QV2_Frame_AnodizedSillExtensionAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_AnodizedSillExtensionAnswer, RuleSections.Main, "Frame", "Anodized Sill Extension")) = "1 1/4"" Anodized Sill Extension - Loose"
        If res Then
            value = "[SILLEXTLOOSE]"
            rulestring &= value
            AddHistoryLogEntryStandardValueRule(79613, rulestring, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Appended, BomHistoryTargets.Save, "[SILLEXTLOOSE]")
        End If

        ' Rule Number: 79614
        rule.SetMainProperties(79614, 0, 1040, 0, 0, 0)
        ' AndAlso stops at the first failing test. The installation answer is only evaluated when
        ' a brickmould or nail fin answer other than "None" or "Unanswered" is present, and it
        ' must be "Loose Brickmould".
        res = CSRuleVariableValue(rule, New RuleVariable("QV3_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Answer, winProps.QV3_Frame_BrickmouldorNailFinAnswer, RuleSections.Main, "Frame", "Brickmould or Nail Fin")) <> "None" AndAlso
            CSRuleVariableValue(rule, New RuleVariable("QV3_Frame_BrickmouldorNailFinAnswer", RuleVariableTypes.Answer, winProps.QV3_Frame_BrickmouldorNailFinAnswer, RuleSections.Main, "Frame", "Brickmould or Nail Fin")) <> "Unanswered" AndAlso
                CSRuleVariableValue(rule, New RuleVariable("QV4_Frame_BrickmouldInstallationAnswer", RuleVariableTypes.Answer, winProps.QV4_Frame_BrickmouldInstallationAnswer, RuleSections.Main, "Frame", "Brickmould Installation")) = "Loose Brickmould"
        If res Then
            value = "[BMLOOSE]"
            rulestring &= value
            AddHistoryLogEntryStandardValueRule(79614, rulestring, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Appended, BomHistoryTargets.Save, "[BMLOOSE]")
        End If

        ' Rule Number: 79617
        rule.SetMainProperties(79617, 0, 1040, 0, 0, 0)
        ' The screen option must be something other than "Unanswered", "No Screen" or "None", and
        ' the installation must be "Loose Screen". Once any test fails, the remaining
        ' CSRuleVariableValue calls are skipped.
        res = CSRuleVariableValue(rule, New RuleVariable("QV6_Screen_ScreenOptionAnswer", RuleVariableTypes.Answer, winProps.QV6_Screen_ScreenOptionAnswer, RuleSections.Main, "Screen", "Screen Option")) <> "Unanswered" AndAlso
            CSRuleVariableValue(rule, New RuleVariable("QV6_Screen_ScreenOptionAnswer", RuleVariableTypes.Answer, winProps.QV6_Screen_ScreenOptionAnswer, RuleSections.Main, "Screen", "Screen Option")) <> "No Screen" AndAlso
                CSRuleVariableValue(rule, New RuleVariable("QV6_Screen_ScreenOptionAnswer", RuleVariableTypes.Answer, winProps.QV6_Screen_ScreenOptionAnswer, RuleSections.Main, "Screen", "Screen Option")) <> "None" AndAlso
                    CSRuleVariableValue(rule, New RuleVariable("QV7_Screen_ScreenInstallationAnswer", RuleVariableTypes.Answer, winProps.QV7_Screen_ScreenInstallationAnswer, RuleSections.Main, "Screen", "Screen Installation")) = "Loose Screen"
        If res Then
            value = "[SCREENLOOSE]"
            rulestring &= value
            AddHistoryLogEntryStandardValueRule(79617, rulestring, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Appended, BomHistoryTargets.Save, "[SCREENLOOSE]")
        End If

        ' Rule Number: 79619
        rule.SetMainProperties(79619, 0, 1040, 0, 0, 0)
        ' Only the exact "Knocked Down (Frame Assembled)" assembly answer adds the handle kit tag;
        ' other knocked-down variants do not.
        res = CSRuleVariableValue(rule, New RuleVariable("QV9_UnitType_AssemblyAnswer", RuleVariableTypes.Answer, winProps.QV9_UnitType_AssemblyAnswer, RuleSections.Main, "Unit Type", "Assembly")) = "Knocked Down (Frame Assembled)"
        If res Then
            value = "[HANDLEKIT]"
            rulestring &= value
            AddHistoryLogEntryStandardValueRule(79619, rulestring, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Appended, BomHistoryTargets.Save, "[HANDLEKIT]")
        End If

        ' Rule Number: 79620
        rule.SetMainProperties(79620, 0, 1040, 0, 0, 0)
        ' OrElse lets either loose option add the tag, and the second comparison is only made when
        ' the first one fails.
        res = CSRuleVariableValue(rule, New RuleVariable("QV10_Frame_InteriorJambExtensionApplicationMethodAnswer", RuleVariableTypes.Answer, winProps.QV10_Frame_InteriorJambExtensionApplicationMethodAnswer, RuleSections.Main, "Frame", "Interior Jamb Extension Application Method")) = "Loose 3 Sides" OrElse
            CSRuleVariableValue(rule, New RuleVariable("QV10_Frame_InteriorJambExtensionApplicationMethodAnswer", RuleVariableTypes.Answer, winProps.QV10_Frame_InteriorJambExtensionApplicationMethodAnswer, RuleSections.Main, "Frame", "Interior Jamb Extension Application Method")) = "Loose 4 Sides"
        If res Then
            value = "[INTEXTLOOSE]"
            rulestring &= value
            AddHistoryLogEntryStandardValueRule(79620, rulestring, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Appended, BomHistoryTargets.Save, "[INTEXTLOOSE]")
        End If

        ' Returns the input string with zero to five tags appended; with no matches it comes back
        ' unchanged.
        Return rulestring
    End Function

    'Attribute lookup on case array for virtual functions
    Private Function GetWindowInstructionValue_Case664(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String
        'NOTE: rulestring is equivalent to value
        Dim wrapping As MIREVELWrapping = Nothing
        Dim window As AWindow = SourceWindow
        Dim grilleapp As AGrilleApp = Nothing
        Dim rule As BOMRule
        Dim rulestring As String = String.Empty
        wrapping = window.ParentWrapping
        grilleapp = window.Grilleapp
        ' set up the VBA variables
        rule = New BOMRule
        ' initialize the rule
        rule.Window = window
        rule.Wrapping = wrapping
        rule.GrilleApp = grilleapp

        Dim value As String = String.Empty

        Dim res As Boolean
        Dim generatedRoutine As BOMLookupRoutineAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)

        ' This branch is always taken: the result is the display name of the current Shipping
        ' Method answer, logged under rule 56323.
        res = True
        If res Then
            value = GetWindowQuestionCurrentAnswerDisplayName(generatedRoutine, "Unit Type", "Shipping Method")
            rulestring = value
            AddHistoryLogEntryVirtualFunctionRule(56323, rulestring, AssemblyID, InstructionID, -1, -1, BomHistoryActions.Added, BomHistoryTargets.Save, "Get Question Current Answer Display Name (Window)", New String() {"Unit Type", "Shipping Method"})
        End If

        Return rulestring
    End Function

#End Region

End Class
