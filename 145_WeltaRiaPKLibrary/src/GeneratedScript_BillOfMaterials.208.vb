' Computes bill-of-materials instruction values for windows by running rule lists in which each
' matching rule overwrites the result, so the last rule whose condition holds decides the returned
' string. Each rule stamps its identifiers on a shared BOMRule through SetMainProperties and reads
' configurator answers through CSRuleVariableValue. It then assigns a fixed code, a lookup-table
' attribute from DataAccess, or another assembly's instruction value. Every assignment is written
' to the BOM history with its rule identifier, so the log shows each overwrite in order. Custom
' conditions are computed lazily and stored on the window-info object through paired CF and
' CFNotSet fields.
Partial Public Class GeneratedScript_BillOfMaterials
    Inherits NonCS_BillOfMaterials

#Region "Rules"

#Region "Case232"
    ''' <summary>
    ''' Runs the case 232 rules against a rule, window info and lookup attributes built by the
    ''' caller. rc arrives ByVal as the fallback: it is returned unchanged when no rule matches, and
    ''' otherwise the last matching rule's value wins. The first two rules test the same answer with
    ''' &lt;&gt; and =, so one of them normally assigns, and the later assembly-specific rules can
    ''' only move the result to PVC.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case232_R66005(ByVal AssemblyID As Integer, ByVal InstructionID As Integer, ByVal rc As String, ByVal oRule As NonCS_BillOfMaterials.BOMRule, ByVal winProps As WindowInfo_WNAIV232, ByVal oAttributes As BOMLookupRoutineAttributes) As String

        ' Buffer only carries each rule's value into rc and never feeds a condition.
        Dim Buffer As String = String.Empty


        '----List Rule # R66005----Identifier Rule # 72676----
        oRule.SetMainProperties(72676, 49, 232, 0, 0, 0)

        ' Any answer other than 'PVC Capped Inside' yields WD, including an empty one.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_InteriorFrameMaterialAnswer, RuleSections.Condition, "Frame", "Interior Frame Material")) <> "PVC Capped Inside" Then
            Buffer = "WD"
            rc = Buffer

            ' Logged after rc is set, so the entry records the value this rule just assigned.
            Call AddHistoryLogEntryStandardValueRule(72676, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assigned, NonCS_BillOfMaterials.BomHistoryTargets.Value, "WD")
        End If

        '----List Rule # R66006----Identifier Rule # 72677----
        oRule.SetMainProperties(72677, 49, 232, 0, 0, 0)

        ' Complement of the rule above, comparing the same answer with = instead of <>, so for a
        ' given answer only one of WD or PVC is assigned here.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_InteriorFrameMaterialAnswer", RuleVariableTypes.Answer, winProps.QV2_Frame_InteriorFrameMaterialAnswer, RuleSections.Condition, "Frame", "Interior Frame Material")) = "PVC Capped Inside" Then
            Buffer = "PVC"
            rc = Buffer

            Call AddHistoryLogEntryStandardValueRule(72677, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assigned, NonCS_BillOfMaterials.BomHistoryTargets.Value, "PVC")
        End If

        '----List Rule # R66009----Identifier Rule # 69456----
        If AssemblyID = 29 Then
            ' The custom condition is evaluated only for this assembly and only while its NotSet
            ' flag is still True. The result is stored on winProps and the flag cleared, so later
            ' checks read the stored value instead of calling CustomCondition again.
            If winProps.CFNotSet_A11I481Cas Then
                winProps.CF_A11I481Cas = CustomCondition("A11I481Cas", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I481Cas = False
            End If
        End If
        ' AndAlso reads the stored flag only for assembly 29, which is the case in which the block
        ' above made sure it was computed. Example: AssemblyID 29 with the condition true turns an
        ' earlier WD into PVC.
        If AssemblyID = 29 AndAlso winProps.CF_A11I481Cas Then
            Buffer = "PVC"
            rc = Buffer

            Call AddHistoryLogEntryStandardValueRule(69456, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assigned, NonCS_BillOfMaterials.BomHistoryTargets.Value, "PVC")
        End If


        '----List Rule # R66012----Identifier Rule # 69457----
        If AssemblyID = 48 Then
            ' Same lazy evaluation as for assembly 29, here keyed to assembly 48 and condition
            ' A11I482Cas.
            If winProps.CFNotSet_A11I482Cas Then
                winProps.CF_A11I482Cas = CustomCondition("A11I482Cas", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I482Cas = False
            End If
        End If
        If AssemblyID = 48 AndAlso winProps.CF_A11I482Cas Then
            Buffer = "PVC"
            rc = Buffer

            Call AddHistoryLogEntryStandardValueRule(69457, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assigned, NonCS_BillOfMaterials.BomHistoryTargets.Value, "PVC")
        End If


        '----List Rule # R66013----Identifier Rule # 69458----
        If AssemblyID = 49 Then
            ' Same lazy evaluation again, for assembly 49 and condition A11I483Cas.
            If winProps.CFNotSet_A11I483Cas Then
                winProps.CF_A11I483Cas = CustomCondition("A11I483Cas", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winProps.CFNotSet_A11I483Cas = False
            End If
        End If
        If AssemblyID = 49 AndAlso winProps.CF_A11I483Cas Then
            Buffer = "PVC"
            rc = Buffer

            Call AddHistoryLogEntryStandardValueRule(69458, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assigned, NonCS_BillOfMaterials.BomHistoryTargets.Value, "PVC")
        End If

        ' Returns the last value assigned, or the caller's rc if nothing matched.
        Return rc
    End Function

#End Region

#Region "Case264"
    ''' <summary>
    ''' Builds its own rule context, window info and lookup attributes from SourceWindow, then runs
    ''' the case 264 rules in order. rc starts empty, so an empty string comes back when no rule
    ''' matches. Each matching rule overwrites the previous result, so later, narrower rules act as
    ''' overrides of earlier general ones.
    ''' </summary>
    Private Function GetWindowInstructionValue_Case264(ByVal SourceWindow As WeltaRia.AWindow, ByVal AssemblyID As Integer, ByVal InstructionID As Integer) As String

        Dim ParentWrapping As MIREVELWrapping = Nothing
        Dim GrilleApp As AGrilleApp = Nothing

        Dim CurrentWindow As AWindow = SourceWindow
        ParentWrapping = CurrentWindow.ParentWrapping
        GrilleApp = CurrentWindow.Grilleapp

        ' The single oRule carries the window, wrapping and grille app into every
        ' CSRuleVariableValue call; each rule only changes its identifiers through
        ' SetMainProperties.
        Dim oRule As New NonCS_BillOfMaterials.BOMRule
        oRule.Window = CurrentWindow
        oRule.Wrapping = ParentWrapping
        oRule.GrilleApp = GrilleApp

        Dim rc As String = String.Empty
        '     Local Variables
        Dim Buffer As String = String.Empty
        ' Holds the answer read for a lookup rule and is passed as the lookup key; it starts as an
        ' empty string.
        Dim NullString As String = ""

        '     Window Properties From Window Info
        Dim winprops As New WindowInfo_WNAIV264(CurrentWindow)

        '     LUT Attributes
        Dim oAttributes As New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)


        '     Get The Window Instruction Value
        '----List Rule # R68982----Identifier Rule # 10994----
        oRule.SetMainProperties(10994, 0, 264, 0, 0, 0)

        ' A Paint answer of 'No' or 'Exterior' gives the default code W141; the answer is read
        ' once per comparison.
        If CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winprops.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "No" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winprops.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Exterior" Then
            Buffer = "W141"
            rc = Buffer

            Call AddHistoryLogEntryStandardValueRule(10994, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assigned, NonCS_BillOfMaterials.BomHistoryTargets.Value, "W141")
        End If

        '----List Rule # R68983----Identifier Rule # 43355----

        oRule.SetMainProperties(43355, 0, 264, 0, 0, 0)

        ' AndAlso binds tighter than OrElse, so this reads as (Cream White and No) or (Cream White
        ' and Exterior). Example: Paint 'Exterior' with frame options color 'Cream White (#137)'
        ' first gets W141 from the rule above, then this rule replaces it with W137.
        If CSRuleVariableValue(oRule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Answer, winprops.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.Condition, "Color / Finish", "Frame Options Color")) = "Cream White (#137)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winprops.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "No" OrElse CSRuleVariableValue(oRule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Answer, winprops.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.Condition, "Color / Finish", "Frame Options Color")) = "Cream White (#137)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winprops.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Exterior" Then
            Buffer = "W137"
            rc = Buffer

            Call AddHistoryLogEntryStandardValueRule(43355, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assigned, NonCS_BillOfMaterials.BomHistoryTargets.Value, "W137")
        End If


        '----List Rule # R68984----Identifier Rule # 10995----
        oRule.SetMainProperties(10995, 0, 264, 0, 0, 0)

        If CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winprops.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Same)" Then

            ' Set before the answer is read in the Value section; its second argument, 88, is the
            ' same key passed to LookupAttribute below.
            oRule.SetLookupProperties(68, 88, "Paint Color")

            'Identify Value
            NullString = CSRuleVariableValue(oRule, New RuleVariable("QV4_ColorFinish_PaintColorAnswer", RuleVariableTypes.Answer, winprops.QV4_ColorFinish_PaintColorAnswer, RuleSections.Value, "Color / Finish", "Paint Color"))

            'Lookup Attribute with the identified value
            Buffer = DataAccess.LookupAttribute(NullString, String.Empty, String.Empty, "88")
            ' rc takes the lookup result as is, with no check for an empty value.
            rc = Buffer

            Call AddHistoryLogEntryLookupTableRule(10995, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assigned, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Paint Color")
        End If

        '----List Rule # R68986----Identifier Rule # 10999----
        oRule.SetMainProperties(10999, 0, 264, 0, 0, 0)

        If CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Answer, winprops.QV5_ColorFinish_InteriorPaintColorAnswer, RuleSections.Condition, "Color / Finish", "Interior Paint Color")) = "Interior painted all same color" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winprops.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then

            ' Applies only to the different-colors paint option with one interior color; the
            ' Interior Color answer is looked up under key 89.
            oRule.SetLookupProperties(69, 89, "Paint Interior Color")

            'Identify Value
            NullString = CSRuleVariableValue(oRule, New RuleVariable("QV6_ColorFinish_InteriorColorAnswer", RuleVariableTypes.Answer, winprops.QV6_ColorFinish_InteriorColorAnswer, RuleSections.Value, "Color / Finish", "Interior Color"))

            'Lookup Attribute with the identified value
            Buffer = DataAccess.LookupAttribute(NullString, String.Empty, String.Empty, "89")
            rc = Buffer

            Call AddHistoryLogEntryLookupTableRule(10999, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assigned, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Paint Interior Color")
        End If

        '----List Rule # R68987----Identifier Rule # 11001----
        oRule.SetMainProperties(11001, 0, 264, 0, 0, 0)

        If CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Answer, winprops.QV5_ColorFinish_InteriorPaintColorAnswer, RuleSections.Condition, "Color / Finish", "Interior Paint Color")) = "Interior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV2_ColorFinish_PaintAnswer", RuleVariableTypes.Answer, winprops.QV2_ColorFinish_PaintAnswer, RuleSections.Condition, "Color / Finish", "Paint")) = "Yes (Exterior and Interior Different)" Then

            ' When the interior is painted in different colors, the interior frame paint colors
            ' answer is looked up under key 85 instead.
            oRule.SetLookupProperties(65, 85, "Paint Interior Frame Color Code")

            'Identify Value
            NullString = CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_InteriorFramePaintColorsAnswer", RuleVariableTypes.Answer, winprops.QV7_ColorFinish_InteriorFramePaintColorsAnswer, RuleSections.Value, "Color / Finish", "Interior Frame Paint Colors"))

            'Lookup Attribute with the identified value
            Buffer = DataAccess.LookupAttribute(NullString, String.Empty, String.Empty, "85")
            rc = Buffer

            Call AddHistoryLogEntryLookupTableRule(11001, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assigned, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Paint Interior Frame Color Code")
        End If


        '----List Rule # R69023----Identifier Rule # 62026----
        oRule.SetMainProperties(62026, 0, 264, 0, 0, 0)

        ' Overrides the interior-frame lookup when that answer is 'No Paint', letting the frame
        ' options color decide the code: W141 for 'White (#141)'. Unlike rule 11001, this rule
        ' does not check the Paint answer.
        If CSRuleVariableValue(oRule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Answer, winprops.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.Condition, "Color / Finish", "Frame Options Color")) = "White (#141)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Answer, winprops.QV5_ColorFinish_InteriorPaintColorAnswer, RuleSections.Condition, "Color / Finish", "Interior Paint Color")) = "Interior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_InteriorFramePaintColorsAnswer", RuleVariableTypes.Answer, winprops.QV7_ColorFinish_InteriorFramePaintColorsAnswer, RuleSections.Condition, "Color / Finish", "Interior Frame Paint Colors")) = "No Paint" Then
            Buffer = "W141"
            rc = Buffer

            Call AddHistoryLogEntryStandardValueRule(62026, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assigned, NonCS_BillOfMaterials.BomHistoryTargets.Value, "W141")
        End If


        '----List Rule # R68989----Identifier Rule # 62027----
        oRule.SetMainProperties(62027, 0, 264, 0, 0, 0)

        ' Cream White counterpart of the rule above, giving W137. With any other frame options
        ' color, rc keeps whatever rule 11001 looked up for 'No Paint'.
        If CSRuleVariableValue(oRule, New RuleVariable("QV3_ColorFinish_FrameOptionsColorAnswer", RuleVariableTypes.Answer, winprops.QV3_ColorFinish_FrameOptionsColorAnswer, RuleSections.Condition, "Color / Finish", "Frame Options Color")) = "Cream White (#137)" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV5_ColorFinish_InteriorPaintColorAnswer", RuleVariableTypes.Answer, winprops.QV5_ColorFinish_InteriorPaintColorAnswer, RuleSections.Condition, "Color / Finish", "Interior Paint Color")) = "Interior painted different colors" AndAlso CSRuleVariableValue(oRule, New RuleVariable("QV7_ColorFinish_InteriorFramePaintColorsAnswer", RuleVariableTypes.Answer, winprops.QV7_ColorFinish_InteriorFramePaintColorsAnswer, RuleSections.Condition, "Color / Finish", "Interior Frame Paint Colors")) = "No Paint" Then
            Buffer = "W137"
            rc = Buffer

            Call AddHistoryLogEntryStandardValueRule(62027, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assigned, NonCS_BillOfMaterials.BomHistoryTargets.Value, "W137")

        End If

        '----List Rule # R107932----Identifier Rule # 79842----
        If winprops.iPType = ProductTypes.Inswing_EntryDoors Then
            ' Same lazy custom-condition evaluation as in case 232, limited here to inswing entry
            ' doors.
            If winprops.CFNotSet_HasOutswingMainWindow Then
                winprops.CF_HasOutswingMainWindow = CustomCondition("HasOutswingMainWindow", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(oAttributes))
                winprops.CFNotSet_HasOutswingMainWindow = False
            End If
        End If
        ' As the last rule, this takes precedence over every rule above. An inswing entry door
        ' with an outswing main window copies the current assembly's Interior Frame Color
        ' instruction value through GetOtherAssemblyInstructionValue.
        If winprops.iPType = ProductTypes.Inswing_EntryDoors AndAlso winprops.CF_HasOutswingMainWindow Then
            Buffer = GetOtherAssemblyInstructionValue(oAttributes, "Current Assembly", "Interior Frame Color")
            rc = Buffer

            ' Logged as a virtual-function rule, recording the function name and its two arguments
            ' instead of a literal value.
            Call AddHistoryLogEntryVirtualFunctionRule(79842, rc, AssemblyID, InstructionID, -1, -1, NonCS_BillOfMaterials.BomHistoryActions.Assigned, NonCS_BillOfMaterials.BomHistoryTargets.Value, "Get Other Assembly Instruction Value", New String() {"Current Assembly", "Interior Frame Color"})
        End If


        ' Empty unless at least one rule matched.
        Return rc
    End Function

#End Region
#End Region
End Class
