' Builds a bill-of-materials part description for rule case 417 by running a fixed sequence of
' rules over a window's question answers, product type, assembly number and part number, appending
' to or replacing text in one running string. Each rule first reconfigures the shared BOMRule
' through SetMainProperties, then evaluates its conditions through CSRuleVariableValue. After
' every change it writes a history entry carrying the rule number and the string as it now stands.
' For the hardware rule, control passes once to a companion case-417 method, whose return value
' becomes the running string. Two custom conditions are computed lazily and cached on the window
' info object, so their results are shared across rules and across calls that reuse that object.
Imports WeltaRia.DataAccess


Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "    Functions"

#Region "    Window Category Functions"

    ''' <summary>
    ''' Returns the description for one part instruction, starting from rc as passed in. Because rc
    ''' is ByVal, the caller's variable is untouched and only the return value carries the result.
    ''' Steps run strictly top to bottom: manufacturer prefix, then slab code and size, then style
    ''' and texture, hardware, reinforcement, prep suffixes and fire rating, and finally a rule that
    ''' can discard everything built so far. gaProps and wsProps are used only by being forwarded to
    ''' the hardware helper.
    ''' </summary>
    Private Function GetWindowPartInstructionValue_Case417_R60497(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal InstructionID As Integer, ByVal rc As String, _
                                                                  ByVal oRule As BOMRule, _
                                                                  ByVal gaProps As GrilleAppInfo_WNPIV417, _
                                                                  ByVal winProps As WindowInfo_WNPIV417, _
                                                                  ByVal wsProps As WindowSetInfo_WNPIV417, _
                                                                  ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Holds the text produced by the current rule before it is stored into or appended to rc.
        ' Every rule that fires reassigns it, so its value never carries over from one rule to the
        ' next.
        Dim rule_value As String = String.Empty
        ' Reused by every rule to accumulate its condition, and each conditional rule begins by
        ' assigning it outright, so a leftover value from the previous rule cannot leak in.
        ' Alternatives are joined with If Not (OR) and required terms with If (AND). A later term
        ' is evaluated, and a custom condition computed, only when it can still change the
        ' outcome.
        Dim group_result As Boolean

        '   RULE 60499
        oRule.SetMainProperties(60499, Nothing, Nothing, Nothing, 417, Nothing)

        ' Each of the five manufacturer rules tests the door panel answer and, failing that, the
        ' sidelite answer against one fixed value. A match assigns rc outright rather than
        ' appending, so any incoming rc text is replaced. When none match, rc keeps the value
        ' passed in, and the later segments append to it.
        group_result = (CSRuleVariableValue(oRule, New RuleVariable("QV42_DoorPanel_FiberglassSlabManufacturerAnswer", RuleVariableTypes.Question, _
                      winProps.QV42_DoorPanel_FiberglassSlabManufacturerAnswer, RuleSections.Window, "Door Panel", "Fiberglass Slab Manufacturer")) = "Novatech")

        ' The sidelite answer is consulted only when the door answer did not match, so a door
        ' match alone is enough to fire the rule.
        If Not group_result Then group_result = (CSRuleVariableValue(oRule, New RuleVariable("QV43_SidelitePanel_FiberglassSideliteManufacturerAnswer", RuleVariableTypes.Question, _
                      winProps.QV43_SidelitePanel_FiberglassSideliteManufacturerAnswer, RuleSections.Window, "Sidelite Panel", "Fiberglass Sidelite Manufacturer")) = "Novatech")

        If group_result Then

            rule_value = "NOVATECH"
            rc = rule_value
            '   ADD THE LOG ENTRY
            AddHistoryLogEntryStandardValueRule(60499, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Description, "NOVATECH")

        End If

        '   RULE 86230
        oRule.SetMainProperties(86230, Nothing, Nothing, Nothing, 417, Nothing)

        ' All five manufacturer rules run and each one assigns rather than appends, so the last
        ' matching rule wins. For example, if the door answer matches rule 60499's value and the
        ' sidelite answer matches rule 60570's, both rules fire and both are logged, but rc ends
        ' as rule 60570's text.
        group_result = (CSRuleVariableValue(oRule, New RuleVariable("QV42_DoorPanel_FiberglassSlabManufacturerAnswer", RuleVariableTypes.Question, _
                      winProps.QV42_DoorPanel_FiberglassSlabManufacturerAnswer, RuleSections.Window, "Door Panel", "Fiberglass Slab Manufacturer")) = "Dusco")

        If Not group_result Then group_result = (CSRuleVariableValue(oRule, New RuleVariable("QV43_SidelitePanel_FiberglassSideliteManufacturerAnswer", RuleVariableTypes.Question, _
                      winProps.QV43_SidelitePanel_FiberglassSideliteManufacturerAnswer, RuleSections.Window, "Sidelite Panel", "Fiberglass Sidelite Manufacturer")) = "Dusco")

        If group_result Then

            rule_value = "DUSCO"
            rc = rule_value
            '   ADD THE LOG ENTRY
            AddHistoryLogEntryStandardValueRule(86230, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Description, "DUSCO")

        End If

        '   RULE 86231
        oRule.SetMainProperties(86231, Nothing, Nothing, Nothing, 417, Nothing)

        group_result = (CSRuleVariableValue(oRule, New RuleVariable("QV42_DoorPanel_FiberglassSlabManufacturerAnswer", RuleVariableTypes.Question, _
                      winProps.QV42_DoorPanel_FiberglassSlabManufacturerAnswer, RuleSections.Window, "Door Panel", "Fiberglass Slab Manufacturer")) = "Trimlite")

        If Not group_result Then group_result = (CSRuleVariableValue(oRule, New RuleVariable("QV43_SidelitePanel_FiberglassSideliteManufacturerAnswer", RuleVariableTypes.Question, _
                      winProps.QV43_SidelitePanel_FiberglassSideliteManufacturerAnswer, RuleSections.Window, "Sidelite Panel", "Fiberglass Sidelite Manufacturer")) = "Trimlite")

        If group_result Then

            rule_value = "TRIMLITE"
            rc = rule_value
            '   ADD THE LOG ENTRY
            AddHistoryLogEntryStandardValueRule(86231, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Description, "TRIMLITE")

        End If

        '   RULE 60498
        oRule.SetMainProperties(60498, Nothing, Nothing, Nothing, 417, Nothing)

        group_result = (CSRuleVariableValue(oRule, New RuleVariable("QV42_DoorPanel_FiberglassSlabManufacturerAnswer", RuleVariableTypes.Question, _
                      winProps.QV42_DoorPanel_FiberglassSlabManufacturerAnswer, RuleSections.Window, "Door Panel", "Fiberglass Slab Manufacturer")) = "Masonite")

        If Not group_result Then group_result = (CSRuleVariableValue(oRule, New RuleVariable("QV43_SidelitePanel_FiberglassSideliteManufacturerAnswer", RuleVariableTypes.Question, _
                      winProps.QV43_SidelitePanel_FiberglassSideliteManufacturerAnswer, RuleSections.Window, "Sidelite Panel", "Fiberglass Sidelite Manufacturer")) = "Masonite")

        If group_result Then

            rule_value = "MASONITE BELLEVILLE"
            rc = rule_value
            '   ADD THE LOG ENTRY
            AddHistoryLogEntryStandardValueRule(60498, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Description, "MASONITE BELLEVILLE")

        End If

        '   RULE 60570
        oRule.SetMainProperties(60570, Nothing, Nothing, Nothing, 417, Nothing)

        group_result = (CSRuleVariableValue(oRule, New RuleVariable("QV42_DoorPanel_FiberglassSlabManufacturerAnswer", RuleVariableTypes.Question, _
                      winProps.QV42_DoorPanel_FiberglassSlabManufacturerAnswer, RuleSections.Window, "Door Panel", "Fiberglass Slab Manufacturer")) = "Verre-Select")

        If Not group_result Then group_result = (CSRuleVariableValue(oRule, New RuleVariable("QV43_SidelitePanel_FiberglassSideliteManufacturerAnswer", RuleVariableTypes.Question, _
                      winProps.QV43_SidelitePanel_FiberglassSideliteManufacturerAnswer, RuleSections.Window, "Sidelite Panel", "Fiberglass Sidelite Manufacturer")) = "Verre-Select")

        If group_result Then

            rule_value = "VERRE SELECT CLIMATEC"
            rc = rule_value
            '   ADD THE LOG ENTRY
            AddHistoryLogEntryStandardValueRule(60570, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Description, "VERRE SELECT CLIMATEC")

        End If

        '    SEGMENT INSTRUCTION 60500 - CONCATENATE PART DESCRIPTION 23
        If True Then

            ' This block always runs, whatever the product or answers. It appends a space, the
            ' slab code from the custom function, a space, the width, " X ", the height and a
            ' trailing space. For instance, with a prefix P, slab code C, width 36 and height 80,
            ' rc becomes "P C 36 X 80 ". With an empty incoming rc and no manufacturer match, the
            ' description starts with a space.
            rule_value = " "
            rc = rc & rule_value
            '   ADD THE LOG ENTRY
            AddHistoryLogEntryStandardValueRule(60500, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Concatenated, NonCS_BillOfMaterials.BomHistoryTargets.Description, " ")

            '    SEGMENT INSTRUCTION 60496 - CONCATENATE PART DESCRIPTION 23
            rule_value = CustomBOMValue("GetFiberglassSlabCode", New CustomBOMValueParam(oAttributes))
            ' The custom function's result is appended as returned. If it is Nothing, VB's &
            ' operator treats it as an empty string, so no text is added, but the log entry is
            ' still written.
            rc = rc & rule_value
            '   ADD THE LOG ENTRY
            AddHistoryLogEntryCustomFunctionRule(60496, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Concatenated, NonCS_BillOfMaterials.BomHistoryTargets.Description, "GetFiberglassSlabCode")

            '    SEGMENT INSTRUCTION 60507 - CONCATENATE PART DESCRIPTION 24
            rule_value = " "
            rc = rc & rule_value
            '   ADD THE LOG ENTRY
            AddHistoryLogEntryStandardValueRule(60507, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Concatenated, NonCS_BillOfMaterials.BomHistoryTargets.Description, " ")

            '    SEGMENT INSTRUCTION 60505 - CONCATENATE PART DESCRIPTION 25
            rule_value = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slab Width")
            ' The width comes from another instruction on the current assembly and is inserted as
            ' returned, with no number formatting, so that value's text form decides how the size
            ' reads in the description.
            rc = rc & rule_value
            '   ADD THE LOG ENTRY
            AddHistoryLogEntryVirtualFunctionRule(60505, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Concatenated, NonCS_BillOfMaterials.BomHistoryTargets.Description, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Slab Width"})

            '    SEGMENT INSTRUCTION 60506 - CONCATENATE PART DESCRIPTION 26
            rule_value = " X "
            ' The literal has a space on each side, so the size reads like "36 X 80" rather than
            ' "36X80".
            rc = rc & rule_value
            '   ADD THE LOG ENTRY
            AddHistoryLogEntryStandardValueRule(60506, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Concatenated, NonCS_BillOfMaterials.BomHistoryTargets.Description, " X ")

            '    SEGMENT INSTRUCTION 60508 - CONCATENATE PART DESCRIPTION 27
            rule_value = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Slab Height")
            ' Height follows " X ", so the size always reads width first. Swapping this step with
            ' the width step would reverse the dimension order in every description.
            rc = rc & rule_value
            '   ADD THE LOG ENTRY
            AddHistoryLogEntryVirtualFunctionRule(60508, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Concatenated, NonCS_BillOfMaterials.BomHistoryTargets.Description, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Slab Height"})

            '    SEGMENT INSTRUCTION 60514 - CONCATENATE PART DESCRIPTION 28
            rule_value = " "
            ' The trailing space separates the size from the style text. For product types matched
            ' by neither style rule, it is followed directly by the separator from segment 60511,
            ' leaving two spaces in a row.
            rc = rc & rule_value
            '   ADD THE LOG ENTRY
            AddHistoryLogEntryStandardValueRule(60514, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Concatenated, NonCS_BillOfMaterials.BomHistoryTargets.Description, " ")

        End If

        '    SEGMENT INSTRUCTION 60509 - CONCATENATE PART DESCRIPTION 29
        group_result = (winProps.iPType = ProductTypes.EntryDoor)

        If Not group_result Then group_result = (winProps.iPType = ProductTypes.ExitDoor)

        If Not group_result Then group_result = (winProps.iPType = ProductTypes.Patio)

        If Not group_result Then group_result = (winProps.iPType = ProductTypes.ExitPatio)

        ' Door-type products (entry, exit, patio, exit patio) take their style from the door panel
        ' question. Transom is tested separately below. A product type in neither group gets no
        ' style text, and nothing is logged for that segment.
        If group_result Then

            rule_value = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Door Panel", "Fiberglass Slab Style")
            rc = rc & rule_value
            '   ADD THE LOG ENTRY
            AddHistoryLogEntryVirtualFunctionRule(60509, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Concatenated, NonCS_BillOfMaterials.BomHistoryTargets.Description, "Get Question Current Answer Display Name (Window)", New String() {"Door Panel", "Fiberglass Slab Style"})

        End If

        '    SEGMENT INSTRUCTION 60510 - CONCATENATE PART DESCRIPTION 30
        group_result = (winProps.iPType = ProductTypes.Transom)

        ' Only Transom reads the sidelite style. A product type equals at most one enum value, so
        ' at most one of the two style segments fires.
        If group_result Then

            rule_value = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Sidelite Panel", "Fiberglass Sidelite Style")
            rc = rc & rule_value
            '   ADD THE LOG ENTRY
            AddHistoryLogEntryVirtualFunctionRule(60510, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Concatenated, NonCS_BillOfMaterials.BomHistoryTargets.Description, "Get Question Current Answer Display Name (Window)", New String() {"Sidelite Panel", "Fiberglass Sidelite Style"})

        End If

        '    SEGMENT INSTRUCTION 60511 - CONCATENATE PART DESCRIPTION 31
        If True Then

            ' Unconditional separator between style and texture. It is added even when no style
            ' text was appended.
            rule_value = " "
            rc = rc & rule_value
            '   ADD THE LOG ENTRY
            AddHistoryLogEntryStandardValueRule(60511, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Concatenated, NonCS_BillOfMaterials.BomHistoryTargets.Description, " ")

        End If

        '    SEGMENT INSTRUCTION 60512 - CONCATENATE PART DESCRIPTION 32
        group_result = (winProps.iPType = ProductTypes.EntryDoor)

        If Not group_result Then group_result = (winProps.iPType = ProductTypes.ExitDoor)

        If Not group_result Then group_result = (winProps.iPType = ProductTypes.Patio)

        If Not group_result Then group_result = (winProps.iPType = ProductTypes.ExitPatio)

        ' Uses the same door-type grouping as the style segment. A door product gets door style
        ' plus door texture, and a Transom gets sidelite style plus sidelite texture; the two
        ' pairs never mix.
        If group_result Then

            rule_value = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Door Panel", "Fiberglass Slab Texture")
            rc = rc & rule_value
            '   ADD THE LOG ENTRY
            AddHistoryLogEntryVirtualFunctionRule(60512, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Concatenated, NonCS_BillOfMaterials.BomHistoryTargets.Description, "Get Question Current Answer Display Name (Window)", New String() {"Door Panel", "Fiberglass Slab Texture"})

        End If

        '    SEGMENT INSTRUCTION 60513 - CONCATENATE PART DESCRIPTION 33
        group_result = (winProps.iPType = ProductTypes.Transom)

        If group_result Then

            rule_value = GetWindowQuestionCurrentAnswerDisplayName(oAttributes, "Sidelite Panel", "Fiberglass Sidelite Texture")
            rc = rc & rule_value
            '   ADD THE LOG ENTRY
            AddHistoryLogEntryVirtualFunctionRule(60513, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Concatenated, NonCS_BillOfMaterials.BomHistoryTargets.Description, "Get Question Current Answer Display Name (Window)", New String() {"Sidelite Panel", "Fiberglass Sidelite Texture"})

        End If

        '   RULE 66268
        oRule.SetMainProperties(66268, Nothing, Nothing, Nothing, Nothing, Nothing)

        ' Unlike the other rules here, this one passes Nothing rather than 417 as the fifth
        ' SetMainProperties argument. The three hardware-type answers are alternatives, so any one
        ' of them sends the work to the companion method.
        group_result = (CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_HardwareTypeAnswer", RuleVariableTypes.Question, _
                      winProps.QV7_Hardware_HardwareTypeAnswer, RuleSections.Window, "Hardware", "Hardware Type")) = "Multipoint Lock Installed")

        If Not group_result Then group_result = (CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_HardwareTypeAnswer", RuleVariableTypes.Question, _
                      winProps.QV7_Hardware_HardwareTypeAnswer, RuleSections.Window, "Hardware", "Hardware Type")) = "Multipoint Lock Installed (Active Only)")

        If Not group_result Then group_result = (CSRuleVariableValue(oRule, New RuleVariable("QV7_Hardware_HardwareTypeAnswer", RuleVariableTypes.Question, _
                      winProps.QV7_Hardware_HardwareTypeAnswer, RuleSections.Window, "Hardware", "Hardware Type")) = "MP Active / Dummy Handleset Semi-Active")

        If group_result Then

            ' The helper receives the same oRule, still set up for rule 66268, together with every
            ' property object. Nothing in this method appends or logs for this rule; rc simply
            ' becomes whatever the helper returns, and all later suffixes build on that.
            rc = GetWindowPartInstructionValue_Case417_R66268(AssemblyID, PartID, InstructionID, rc, oRule, gaProps, winProps, wsProps, oAttributes)

        End If

        '   RULE 60569
        oRule.SetMainProperties(60569, Nothing, Nothing, Nothing, 417, Nothing)

        ' Part 341 is checked first, so the reinforcement answer is consulted only for that part.
        ' Every other part skips this rule.
        group_result = (PartID = 341)

        If group_result Then group_result = (CSRuleVariableValue(oRule, New RuleVariable("QV45_DoorPanel_ReinforcementBarAnswer", RuleVariableTypes.Question, _
                      winProps.QV45_DoorPanel_ReinforcementBarAnswer, RuleSections.Window, "Door Panel", "ReinforcementBar")) = "Yes")

        If group_result Then

            ' The suffix starts with two spaces and is appended directly after whatever texture or
            ' hardware text rc already ends with.
            rule_value = "  WITH REINFORCEMENT"
            rc = rc & rule_value
            '   ADD THE LOG ENTRY
            AddHistoryLogEntryStandardValueRule(60569, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Concatenated, NonCS_BillOfMaterials.BomHistoryTargets.Description, "  WITH REINFORCEMENT")

        End If

        '   RULE 60571
        oRule.SetMainProperties(60571, Nothing, Nothing, Nothing, 417, Nothing)

        ' Rules 60571, 60572 and 60573 share one shape: four alternatives for assemblies 17, 30,
        ' 31 and 32, each requiring part 341, a given slab-prep answer and both custom conditions
        ' false. The alternatives differ only in the assembly number, so in effect each rule means
        ' "assembly in that set and the other terms true". The three rules compare the same answer
        ' with different texts, so at most one of their suffixes is appended.
        group_result = (AssemblyID = 17)

        If group_result Then group_result = (PartID = 341)

        If group_result Then group_result = (CSRuleVariableValue(oRule, New RuleVariable("QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer", RuleVariableTypes.Question, _
                      winProps.QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer, RuleSections.Window, "Hardware", "Slab Prep for Door Closer/Panic Bar")) = "Prep to Recieve Door Closer")

        If group_result Then

            ' Lazy cache on winProps. The first time any rule reaches this point, the custom
            ' condition is evaluated, its result is stored and the not-set flag is cleared. Every
            ' later check in this call, and in other calls given the same winProps, then reuses
            ' the stored value instead of calling CustomCondition again. Without the flag reset it
            ' would be recomputed at every check.
            If winProps.CFNotSet_AcI621Cf Then
                winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI621Cf = False
            End If

            ' The condition has to be false for the alternative to go on; a true result ends it.
            group_result = Not winProps.CF_AcI621Cf

        End If

        If group_result Then

            ' The second cached condition is reached only after the first one came out false, so
            ' on calls where earlier terms fail it may never be computed at all.
            If winProps.CFNotSet_AcI621Csa Then
                winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI621Csa = False
            End If

            group_result = Not winProps.CF_AcI621Csa

        End If

        ' Reached only when the assembly 17 alternative failed at any of its terms. For example,
        ' with assembly 30, part 341 and the door-closer answer, the first group fails at
        ' AssemblyID = 17, this group passes its three terms, and the two custom conditions are
        ' computed here if not already cached.
        If Not group_result Then

            group_result = (AssemblyID = 30)

            If group_result Then group_result = (PartID = 341)

            If group_result Then group_result = (CSRuleVariableValue(oRule, New RuleVariable("QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer", RuleVariableTypes.Question, _
                          winProps.QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer, RuleSections.Window, "Hardware", "Slab Prep for Door Closer/Panic Bar")) = "Prep to Recieve Door Closer")

            If group_result Then

                If winProps.CFNotSet_AcI621Cf Then
                    winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Cf = False
                End If

                group_result = Not winProps.CF_AcI621Cf

            End If

            If group_result Then

                If winProps.CFNotSet_AcI621Csa Then
                    winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Csa = False
                End If

                group_result = Not winProps.CF_AcI621Csa

            End If

        End If

        ' Third alternative, for assembly 31. It runs only when both earlier alternatives failed;
        ' otherwise group_result keeps their True outcome.
        If Not group_result Then

            group_result = (AssemblyID = 31)

            If group_result Then group_result = (PartID = 341)

            If group_result Then group_result = (CSRuleVariableValue(oRule, New RuleVariable("QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer", RuleVariableTypes.Question, _
                          winProps.QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer, RuleSections.Window, "Hardware", "Slab Prep for Door Closer/Panic Bar")) = "Prep to Recieve Door Closer")

            If group_result Then

                If winProps.CFNotSet_AcI621Cf Then
                    winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Cf = False
                End If

                group_result = Not winProps.CF_AcI621Cf

            End If

            If group_result Then

                If winProps.CFNotSet_AcI621Csa Then
                    winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Csa = False
                End If

                group_result = Not winProps.CF_AcI621Csa

            End If

        End If

        ' Last alternative, for assembly 32. If it also fails, group_result stays False and no
        ' suffix is added.
        If Not group_result Then

            group_result = (AssemblyID = 32)

            If group_result Then group_result = (PartID = 341)

            If group_result Then group_result = (CSRuleVariableValue(oRule, New RuleVariable("QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer", RuleVariableTypes.Question, _
                          winProps.QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer, RuleSections.Window, "Hardware", "Slab Prep for Door Closer/Panic Bar")) = "Prep to Recieve Door Closer")

            If group_result Then

                If winProps.CFNotSet_AcI621Cf Then
                    winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Cf = False
                End If

                group_result = Not winProps.CF_AcI621Cf

            End If

            If group_result Then

                If winProps.CFNotSet_AcI621Csa Then
                    winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Csa = False
                End If

                group_result = Not winProps.CF_AcI621Csa

            End If

        End If

        ' The door-closer suffix begins with a dash and no leading space, so it attaches directly
        ' to whatever rc currently ends with.
        If group_result Then

            rule_value = "- DOOR CLOSER"
            rc = rc & rule_value
            '   ADD THE LOG ENTRY
            AddHistoryLogEntryStandardValueRule(60571, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Concatenated, NonCS_BillOfMaterials.BomHistoryTargets.Description, "- DOOR CLOSER")

        End If

        '   RULE 60572
        oRule.SetMainProperties(60572, Nothing, Nothing, Nothing, 417, Nothing)

        ' Panic-bar rule. It has the same structure as rule 60571 with a different slab-prep
        ' answer and uses the same cached conditions, so when rule 60571 already computed them on
        ' this call, no custom condition is called again here.
        group_result = (AssemblyID = 17)

        If group_result Then group_result = (PartID = 341)

        If group_result Then group_result = (CSRuleVariableValue(oRule, New RuleVariable("QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer", RuleVariableTypes.Question, _
                      winProps.QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer, RuleSections.Window, "Hardware", "Slab Prep for Door Closer/Panic Bar")) = "Prep to Recieve Panic Bar")

        If group_result Then

            If winProps.CFNotSet_AcI621Cf Then
                winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI621Cf = False
            End If

            group_result = Not winProps.CF_AcI621Cf

        End If

        If group_result Then

            If winProps.CFNotSet_AcI621Csa Then
                winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI621Csa = False
            End If

            group_result = Not winProps.CF_AcI621Csa

        End If

        If Not group_result Then

            group_result = (AssemblyID = 30)

            If group_result Then group_result = (PartID = 341)

            If group_result Then group_result = (CSRuleVariableValue(oRule, New RuleVariable("QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer", RuleVariableTypes.Question, _
                          winProps.QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer, RuleSections.Window, "Hardware", "Slab Prep for Door Closer/Panic Bar")) = "Prep to Recieve Panic Bar")

            If group_result Then

                If winProps.CFNotSet_AcI621Cf Then
                    winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Cf = False
                End If

                group_result = Not winProps.CF_AcI621Cf

            End If

            If group_result Then

                If winProps.CFNotSet_AcI621Csa Then
                    winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Csa = False
                End If

                group_result = Not winProps.CF_AcI621Csa

            End If

        End If

        If Not group_result Then

            group_result = (AssemblyID = 31)

            If group_result Then group_result = (PartID = 341)

            If group_result Then group_result = (CSRuleVariableValue(oRule, New RuleVariable("QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer", RuleVariableTypes.Question, _
                          winProps.QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer, RuleSections.Window, "Hardware", "Slab Prep for Door Closer/Panic Bar")) = "Prep to Recieve Panic Bar")

            If group_result Then

                If winProps.CFNotSet_AcI621Cf Then
                    winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Cf = False
                End If

                group_result = Not winProps.CF_AcI621Cf

            End If

            If group_result Then

                If winProps.CFNotSet_AcI621Csa Then
                    winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Csa = False
                End If

                group_result = Not winProps.CF_AcI621Csa

            End If

        End If

        If Not group_result Then

            group_result = (AssemblyID = 32)

            If group_result Then group_result = (PartID = 341)

            If group_result Then group_result = (CSRuleVariableValue(oRule, New RuleVariable("QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer", RuleVariableTypes.Question, _
                          winProps.QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer, RuleSections.Window, "Hardware", "Slab Prep for Door Closer/Panic Bar")) = "Prep to Recieve Panic Bar")

            If group_result Then

                If winProps.CFNotSet_AcI621Cf Then
                    winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Cf = False
                End If

                group_result = Not winProps.CF_AcI621Cf

            End If

            If group_result Then

                If winProps.CFNotSet_AcI621Csa Then
                    winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Csa = False
                End If

                group_result = Not winProps.CF_AcI621Csa

            End If

        End If

        ' Appended only when one of the four panic-bar alternatives passed all of its terms.
        If group_result Then

            rule_value = "- PANIC BAR PREP"
            rc = rc & rule_value
            '   ADD THE LOG ENTRY
            AddHistoryLogEntryStandardValueRule(60572, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Concatenated, NonCS_BillOfMaterials.BomHistoryTargets.Description, "- PANIC BAR PREP")

        End If

        '   RULE 60573
        oRule.SetMainProperties(60573, Nothing, Nothing, Nothing, 417, Nothing)

        ' Combined door-closer and panic-bar rule with the same four assembly alternatives. Its
        ' answer text differs from both previous rules, so it can never fire together with either
        ' of them.
        group_result = (AssemblyID = 17)

        If group_result Then group_result = (PartID = 341)

        If group_result Then group_result = (CSRuleVariableValue(oRule, New RuleVariable("QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer", RuleVariableTypes.Question, _
                      winProps.QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer, RuleSections.Window, "Hardware", "Slab Prep for Door Closer/Panic Bar")) = "Prep to Recieve Door Closer and Panic Bar")

        If group_result Then

            If winProps.CFNotSet_AcI621Cf Then
                winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI621Cf = False
            End If

            group_result = Not winProps.CF_AcI621Cf

        End If

        If group_result Then

            If winProps.CFNotSet_AcI621Csa Then
                winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_AcI621Csa = False
            End If

            group_result = Not winProps.CF_AcI621Csa

        End If

        If Not group_result Then

            group_result = (AssemblyID = 30)

            If group_result Then group_result = (PartID = 341)

            If group_result Then group_result = (CSRuleVariableValue(oRule, New RuleVariable("QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer", RuleVariableTypes.Question, _
                          winProps.QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer, RuleSections.Window, "Hardware", "Slab Prep for Door Closer/Panic Bar")) = "Prep to Recieve Door Closer and Panic Bar")

            If group_result Then

                If winProps.CFNotSet_AcI621Cf Then
                    winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Cf = False
                End If

                group_result = Not winProps.CF_AcI621Cf

            End If

            If group_result Then

                If winProps.CFNotSet_AcI621Csa Then
                    winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Csa = False
                End If

                group_result = Not winProps.CF_AcI621Csa

            End If

        End If

        If Not group_result Then

            group_result = (AssemblyID = 31)

            If group_result Then group_result = (PartID = 341)

            If group_result Then group_result = (CSRuleVariableValue(oRule, New RuleVariable("QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer", RuleVariableTypes.Question, _
                          winProps.QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer, RuleSections.Window, "Hardware", "Slab Prep for Door Closer/Panic Bar")) = "Prep to Recieve Door Closer and Panic Bar")

            If group_result Then

                If winProps.CFNotSet_AcI621Cf Then
                    winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Cf = False
                End If

                group_result = Not winProps.CF_AcI621Cf

            End If

            If group_result Then

                If winProps.CFNotSet_AcI621Csa Then
                    winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Csa = False
                End If

                group_result = Not winProps.CF_AcI621Csa

            End If

        End If

        If Not group_result Then

            group_result = (AssemblyID = 32)

            If group_result Then group_result = (PartID = 341)

            If group_result Then group_result = (CSRuleVariableValue(oRule, New RuleVariable("QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer", RuleVariableTypes.Question, _
                          winProps.QV8_Hardware_SlabPrepforDoorCloserPanicBarAnswer, RuleSections.Window, "Hardware", "Slab Prep for Door Closer/Panic Bar")) = "Prep to Recieve Door Closer and Panic Bar")

            If group_result Then

                If winProps.CFNotSet_AcI621Cf Then
                    winProps.CF_AcI621Cf = CustomCondition("AcI621Cf", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Cf = False
                End If

                group_result = Not winProps.CF_AcI621Cf

            End If

            If group_result Then

                If winProps.CFNotSet_AcI621Csa Then
                    winProps.CF_AcI621Csa = CustomCondition("AcI621Csa", New CustomBOMValueConditionParam(oAttributes))
                    winProps.CFNotSet_AcI621Csa = False
                End If

                group_result = Not winProps.CF_AcI621Csa

            End If

        End If

        If group_result Then

            rule_value = "- PANIC BAR PREP & DOOR CLOSER"
            rc = rc & rule_value
            '   ADD THE LOG ENTRY
            AddHistoryLogEntryStandardValueRule(60573, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Concatenated, NonCS_BillOfMaterials.BomHistoryTargets.Description, "- PANIC BAR PREP & DOOR CLOSER")

        End If

        '   RULE 46252
        oRule.SetMainProperties(46252, Nothing, Nothing, Nothing, 417, Nothing)

        ' The fire-rating suffix applies to every product type, assembly and part, and is appended
        ' after any prep suffix. For example, when both fire, the string ends "- DOOR CLOSER- FIRE
        ' RATED".
        group_result = (CSRuleVariableValue(oRule, New RuleVariable("QV2_UnitType_FireRatedDoorAnswer", RuleVariableTypes.Question, _
                      winProps.QV2_UnitType_FireRatedDoorAnswer, RuleSections.Window, "Unit Type", "Fire Rated Door")) = "Yes")

        If group_result Then

            rule_value = "- FIRE RATED"
            rc = rc & rule_value
            '   ADD THE LOG ENTRY
            AddHistoryLogEntryStandardValueRule(46252, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Concatenated, NonCS_BillOfMaterials.BomHistoryTargets.Description, "- FIRE RATED")

        End If

        '   RULE 76073
        oRule.SetMainProperties(76073, Nothing, Nothing, Nothing, 417, Nothing)

        ' Final rule, and the only one after the manufacturer rules that assigns rather than
        ' appends. When the slab material is fiberglass and the fiberglass door manufacturer
        ' answer matches, the custom function's text replaces the whole description built above
        ' and is logged as Added. History entries written by earlier rules remain, even though
        ' their text is discarded. Moving this rule earlier would let later segments append to its
        ' output.
        group_result = (CSRuleVariableValue(oRule, New RuleVariable("QV31_UnitType_SlabMaterialAnswer", RuleVariableTypes.Question, _
                      winProps.QV31_UnitType_SlabMaterialAnswer, RuleSections.Window, "Unit Type", "Slab Material")) = "Fiberglass")

        If group_result Then group_result = (CSRuleVariableValue(oRule, New RuleVariable("QV46_UnitType_FiberglassDoorManufacturerAnswer", RuleVariableTypes.Question, _
                      winProps.QV46_UnitType_FiberglassDoorManufacturerAnswer, RuleSections.Window, "Unit Type", "Fiberglass Door Manufacturer")) = "MasterGrain")

        If group_result Then

            rule_value = CustomBOMValue("GetMasterGrainSlabDescription", New CustomBOMValueParam(oAttributes))
            rc = rule_value
            '   ADD THE LOG ENTRY
            AddHistoryLogEntryCustomFunctionRule(76073, rc, AssemblyID, InstructionID, PartID, -1, NonCS_BillOfMaterials.BomHistoryActions.Added, NonCS_BillOfMaterials.BomHistoryTargets.Description, "GetMasterGrainSlabDescription")

        End If

        ' Returns the running string. When no rule replaced it, this is the incoming rc or
        ' manufacturer prefix, followed by the separators, slab code and size, which are always
        ' appended, and then whichever optional segments fired.
        Return rc
    End Function

#End Region

#End Region

End Class
