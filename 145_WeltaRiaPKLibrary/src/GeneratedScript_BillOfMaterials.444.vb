' Builds part-number strings for windows in a bill of materials, with one private function per
' window script type, by running an ordered list of rules against a window's answers and
' properties. Each function binds a BOMRule to the window, its parent wrapping and grille app, and
' builds a typed WindowInfo wrapper (oProps) that supplies question answers and the series ID.
' Before a rule reads a question through CSRuleVariableValue, SetMainProperties usually tags
' CurRule with that rule's script numbers and type. A matching rule either replaces the running
' result or appends to it, and each change is written to the BOM history together with the full
' value so far. The case 283 function hands its rules to helper functions that take the running
' string and return the new one.
Imports ZALDETIA.Interface

Partial Public Class GeneratedScript_BillOfMaterials
    Inherits PKLibrary.NonCS_BillOfMaterials

#Region " Auto-Generated Methods "

    ''' <summary>
    ''' Rules run in order and each match replaces retVal, so the last matching rule wins. A
    ''' fiberglass slab gives SLAB_PTO, a slab in the track point gives the custom slab code
    ''' instead, and a MasterGrain fiberglass door ends as MASTERGRAIN_PTO. When nothing matches,
    ''' the result is an empty string.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case341(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim _CurWin As AWindow = SourceWindow
        Dim CurWrapping As MIREVELWrapping = Nothing
        Dim CurGrilleApp As AGrilleApp = Nothing
        CurWrapping = _CurWin.ParentWrapping
        CurGrilleApp = _CurWin.Grilleapp : Dim CurRule As BOMRule = New BOMRule() : Dim MatDataAttributes As BOMLookupRoutineAttributes : Dim MatDataRuleResults As Boolean : Dim MatDataAttributesName As String
        ' The rule is bound to the window's context so that answers read through
        ' CSRuleVariableValue come from this window.
        CurRule.Window = _CurWin
        CurRule.Wrapping = CurWrapping
        CurRule.GrilleApp = CurGrilleApp
        Dim retVal As String = String.Empty
        Dim currentValue As String = String.Empty
        ' oProps wraps the window and exposes its question answers and the cached custom-condition
        ' state used by the rules below.
        Dim oProps As New WindowInfo_WNPC341(_CurWin)
        ' MatDataAttributes carries the window and the assembly into the CustomCondition and
        ' CustomBOMValue calls below.
        MatDataAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        CurRule.SetMainProperties(PartNumberScript:=60494, EstimatorScriptID:=0, WindowScriptId:=0, WindowScriptTypeId:=341, AssemblyScriptId:=0, AssemblyScriptTypeId:=0)
        ' The answer comes from oProps, wrapped in a RuleVariable together with its question type,
        ' section and labels, and is then compared as a string to Fiberglass.
        MatDataRuleResults = CSRuleVariableValue(CurRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.Question, oProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.None, "Unit Type", "Slab Material")) = "Fiberglass"
        If MatDataRuleResults Then
            currentValue = "SLAB_PTO"
            retVal = currentValue
            AddHistoryLogEntryStandardValueRule(60494, retVal, AssemblyID, -1, PartID, -1, BomHistoryActions.added, BomHistoryTargets.partnumber, "SLAB_PTO")
        End If
        ' The custom condition result is cached on oProps. It is evaluated only while the not-set
        ' flag is true, and clearing the flag lets later reads of CF_IsSlabInTrackPoint on this
        ' oProps reuse the stored value instead of calling CustomCondition again.
        If oProps.CFNotSet_IsSlabInTrackPoint Then
            oProps.CF_IsSlabInTrackPoint = CustomCondition("IsSlabInTrackPoint", New NonCS_BillOfMaterials.CustomBOMValueConditionParam(MatDataAttributes))
            oProps.CFNotSet_IsSlabInTrackPoint = False
        End If
        MatDataRuleResults = oProps.CF_IsSlabInTrackPoint
        If MatDataRuleResults Then
            ' The GetSlabCode result replaces any SLAB_PTO set above. Its history entry uses the
            ' custom-function logger rather than the standard-value logger.
            currentValue = CustomBOMValue("GetSlabCode", New NonCS_BillOfMaterials.CustomBOMValueParam(MatDataAttributes))
            retVal = currentValue
            AddHistoryLogEntryCustomFunctionRule(73368, retVal, AssemblyID, -1, PartID, -1, BomHistoryActions.added, BomHistoryTargets.partnumber, "GetSlabCode")
        End If
        CurRule.SetMainProperties(PartNumberScript:=76074, EstimatorScriptID:=0, WindowScriptId:=0, WindowScriptTypeId:=341, AssemblyScriptId:=0, AssemblyScriptTypeId:=0)
        ' Both answers must match. AndAlso skips reading the slab material when the manufacturer
        ' answer is not MasterGrain.
        MatDataRuleResults = CSRuleVariableValue(CurRule, New RuleVariable("QV3_UnitType_FiberglassDoorManufacturerAnswer", RuleVariableTypes.Question, oProps.QV3_UnitType_FiberglassDoorManufacturerAnswer, RuleSections.None, "Unit Type", "Fiberglass Door Manufacturer")) = "MasterGrain" _
        AndAlso CSRuleVariableValue(CurRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.Question, oProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.None, "Unit Type", "Slab Material")) = "Fiberglass"
        If MatDataRuleResults Then
            currentValue = "MASTERGRAIN_PTO"
            retVal = currentValue
            AddHistoryLogEntryStandardValueRule(76074, retVal, AssemblyID, -1, PartID, -1, BomHistoryActions.added, BomHistoryTargets.partnumber, "MASTERGRAIN_PTO")
        End If
        Return retVal

    End Function

    ''' <summary>
    ''' Starts from the fixed base H-DRH and appends a finish suffix chosen by the mailbox answer.
    ''' For example, the answer White yields H-DRHWHITE and Satin Chrome 26D yields H-DRHSILVER. An
    ''' answer outside the six listed values leaves just H-DRH.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case342(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim _CurWin As AWindow = SourceWindow
        Dim CurWrapping As MIREVELWrapping = Nothing
        Dim CurGrilleApp As AGrilleApp = Nothing
        CurWrapping = _CurWin.ParentWrapping
        CurGrilleApp = _CurWin.Grilleapp : Dim CurRule As BOMRule = New BOMRule() : Dim MatDataRuleResults As Boolean : Dim MatDataAttributesName As String
        CurRule.Window = _CurWin
        CurRule.Wrapping = CurWrapping
        CurRule.GrilleApp = CurGrilleApp
        Dim retVal As String = String.Empty
        Dim currentValue As String = String.Empty
        Dim oProps As New WindowInfo_WNPC342(_CurWin)
        ' The base rule has no condition, so every call begins with H-DRH, logged as added.
        MatDataRuleResults = True
        If MatDataRuleResults Then
            currentValue = "H-DRH"
            retVal = currentValue
            AddHistoryLogEntryStandardValueRule(60527, retVal, AssemblyID, -1, PartID, -1, BomHistoryActions.added, BomHistoryTargets.partnumber, "H-DRH")
        End If
        ' The finish rules append with &= instead of replacing. Each is logged as modified, with
        ' both the full string so far (for example H-DRHBRIGHTBRASS3) and the suffix on its own.
        CurRule.SetMainProperties(PartNumberScript:=88214, EstimatorScriptID:=0, WindowScriptId:=0, WindowScriptTypeId:=342, AssemblyScriptId:=0, AssemblyScriptTypeId:=0)
        MatDataRuleResults = CSRuleVariableValue(CurRule, New RuleVariable("QV2_Hardware_DrHahnMailboxAnswer", RuleVariableTypes.Question, oProps.QV2_Hardware_DrHahnMailboxAnswer, RuleSections.None, "Hardware", "Dr. Hahn Mailbox")) = "Bright Brass 3"
        If MatDataRuleResults Then
            currentValue = "BRIGHTBRASS3"
            retVal &= currentValue
            AddHistoryLogEntryStandardValueRule(88214, retVal, AssemblyID, -1, PartID, -1, BomHistoryActions.modified, BomHistoryTargets.partnumber, "BRIGHTBRASS3")
        End If
        CurRule.SetMainProperties(PartNumberScript:=60529, EstimatorScriptID:=0, WindowScriptId:=0, WindowScriptTypeId:=342, AssemblyScriptId:=0, AssemblyScriptTypeId:=0)
        MatDataRuleResults = CSRuleVariableValue(CurRule, New RuleVariable("QV2_Hardware_DrHahnMailboxAnswer", RuleVariableTypes.Question, oProps.QV2_Hardware_DrHahnMailboxAnswer, RuleSections.None, "Hardware", "Dr. Hahn Mailbox")) = "White"
        If MatDataRuleResults Then
            currentValue = "WHITE"
            retVal &= currentValue
            AddHistoryLogEntryStandardValueRule(60529, retVal, AssemblyID, -1, PartID, -1, BomHistoryActions.modified, BomHistoryTargets.partnumber, "WHITE")
        End If
        CurRule.SetMainProperties(PartNumberScript:=88213, EstimatorScriptID:=0, WindowScriptId:=0, WindowScriptTypeId:=342, AssemblyScriptId:=0, AssemblyScriptTypeId:=0)
        MatDataRuleResults = CSRuleVariableValue(CurRule, New RuleVariable("QV2_Hardware_DrHahnMailboxAnswer", RuleVariableTypes.Question, oProps.QV2_Hardware_DrHahnMailboxAnswer, RuleSections.None, "Hardware", "Dr. Hahn Mailbox")) = "Antique"
        If MatDataRuleResults Then
            currentValue = "ANTIQUE"
            retVal &= currentValue
            AddHistoryLogEntryStandardValueRule(88213, retVal, AssemblyID, -1, PartID, -1, BomHistoryActions.modified, BomHistoryTargets.partnumber, "ANTIQUE")
        End If
        CurRule.SetMainProperties(PartNumberScript:=88215, EstimatorScriptID:=0, WindowScriptId:=0, WindowScriptTypeId:=342, AssemblyScriptId:=0, AssemblyScriptTypeId:=0)
        MatDataRuleResults = CSRuleVariableValue(CurRule, New RuleVariable("QV2_Hardware_DrHahnMailboxAnswer", RuleVariableTypes.Question, oProps.QV2_Hardware_DrHahnMailboxAnswer, RuleSections.None, "Hardware", "Dr. Hahn Mailbox")) = "Black"
        If MatDataRuleResults Then
            currentValue = "BLACK"
            retVal &= currentValue
            AddHistoryLogEntryStandardValueRule(88215, retVal, AssemblyID, -1, PartID, -1, BomHistoryActions.modified, BomHistoryTargets.partnumber, "BLACK")
        End If
        CurRule.SetMainProperties(PartNumberScript:=88216, EstimatorScriptID:=0, WindowScriptId:=0, WindowScriptTypeId:=342, AssemblyScriptId:=0, AssemblyScriptTypeId:=0)
        ' Antique Nickel 15A is compared as a whole string, so it is a separate case from the
        ' plain Antique rule above.
        MatDataRuleResults = CSRuleVariableValue(CurRule, New RuleVariable("QV2_Hardware_DrHahnMailboxAnswer", RuleVariableTypes.Question, oProps.QV2_Hardware_DrHahnMailboxAnswer, RuleSections.None, "Hardware", "Dr. Hahn Mailbox")) = "Antique Nickel 15A"
        If MatDataRuleResults Then
            currentValue = "ANTIQUENICKEL"
            retVal &= currentValue
            AddHistoryLogEntryStandardValueRule(88216, retVal, AssemblyID, -1, PartID, -1, BomHistoryActions.modified, BomHistoryTargets.partnumber, "ANTIQUENICKEL")
        End If
        CurRule.SetMainProperties(PartNumberScript:=88212, EstimatorScriptID:=0, WindowScriptId:=0, WindowScriptTypeId:=342, AssemblyScriptId:=0, AssemblyScriptTypeId:=0)
        ' Here the answer text and the appended suffix differ: Satin Chrome 26D appends SILVER.
        MatDataRuleResults = CSRuleVariableValue(CurRule, New RuleVariable("QV2_Hardware_DrHahnMailboxAnswer", RuleVariableTypes.Question, oProps.QV2_Hardware_DrHahnMailboxAnswer, RuleSections.None, "Hardware", "Dr. Hahn Mailbox")) = "Satin Chrome 26D"
        If MatDataRuleResults Then
            currentValue = "SILVER"
            retVal &= currentValue
            AddHistoryLogEntryStandardValueRule(88212, retVal, AssemblyID, -1, PartID, -1, BomHistoryActions.modified, BomHistoryTargets.partnumber, "SILVER")
        End If
        ' Because the base is set unconditionally, the returned value always starts with H-DRH.
        Return retVal

    End Function

    ''' <summary>
    ''' A single rule returns PTO_STAININGKIT when the staining mode is Staining Kit and the slab
    ''' material is Fiberglass; otherwise it returns an empty string.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case343(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim _CurWin As AWindow = SourceWindow
        Dim CurWrapping As MIREVELWrapping = Nothing
        Dim CurGrilleApp As AGrilleApp = Nothing
        CurWrapping = _CurWin.ParentWrapping
        CurGrilleApp = _CurWin.Grilleapp : Dim CurRule As BOMRule = New BOMRule() : Dim MatDataRuleResults As Boolean : Dim MatDataAttributesName As String
        CurRule.Window = _CurWin
        CurRule.Wrapping = CurWrapping
        CurRule.GrilleApp = CurGrilleApp
        Dim retVal As String = String.Empty
        Dim currentValue As String = String.Empty
        ' Each case uses its own WindowInfo type, so the same question can sit under a different
        ' property name. Here the slab material is read from QV4_UnitType_SlabMaterialAnswer.
        Dim oProps As New WindowInfo_WNPC343(_CurWin)
        CurRule.SetMainProperties(PartNumberScript:=60632, EstimatorScriptID:=0, WindowScriptId:=0, WindowScriptTypeId:=343, AssemblyScriptId:=0, AssemblyScriptTypeId:=0)
        MatDataRuleResults = CSRuleVariableValue(CurRule, New RuleVariable("QV2_ColorFinish_StainingmodeAnswer", RuleVariableTypes.Question, oProps.QV2_ColorFinish_StainingmodeAnswer, RuleSections.None, "Color / Finish", "Staining mode")) = "Staining Kit" _
        AndAlso CSRuleVariableValue(CurRule, New RuleVariable("QV4_UnitType_SlabMaterialAnswer", RuleVariableTypes.Question, oProps.QV4_UnitType_SlabMaterialAnswer, RuleSections.None, "Unit Type", "Slab Material")) = "Fiberglass"
        If MatDataRuleResults Then
            currentValue = "PTO_STAININGKIT"
            retVal = currentValue
            AddHistoryLogEntryStandardValueRule(60632, retVal, AssemblyID, -1, PartID, -1, BomHistoryActions.added, BomHistoryTargets.partnumber, "PTO_STAININGKIT")
        End If
        Return retVal

    End Function

    ''' <summary>
    ''' The unconditional first rule builds a header code from lookup table 385 and appends LOGO.
    ''' Each later rule replaces the whole value when it matches, so the last match wins. As a
    ''' result, series 1 always returns TGOLDLABEL, and series 5 with Classic branding returns
    ''' CLOGO.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case344(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim _CurWin As AWindow = SourceWindow
        Dim CurWrapping As MIREVELWrapping = Nothing
        Dim CurGrilleApp As AGrilleApp = Nothing
        CurWrapping = _CurWin.ParentWrapping
        CurGrilleApp = _CurWin.Grilleapp : Dim CurRule As BOMRule = New BOMRule() : Dim rDataLookupKey As String : Dim rDataLookupKey1 As String : Dim MatDataRuleResults As Boolean : Dim MatDataAttributesName As String
        CurRule.Window = _CurWin
        CurRule.Wrapping = CurWrapping
        CurRule.GrilleApp = CurGrilleApp
        Dim retVal As String = String.Empty
        Dim currentValue As String = String.Empty
        rDataLookupKey = ""
        rDataLookupKey1 = ""
        Dim oProps As New WindowInfo_WNPC344(_CurWin)
        CurRule.SetMainProperties(PartNumberScript:=60686, EstimatorScriptID:=0, WindowScriptId:=0, WindowScriptTypeId:=344, AssemblyScriptId:=0, AssemblyScriptTypeId:=0)
        MatDataRuleResults = True
        If MatDataRuleResults Then
            ' SetLookupProperties records the table and field for this rule; the same field number
            ' 449 is passed again as text to LookupAttribute.
            CurRule.SetLookupProperties(LookupTableID:=385, LookupFieldID:=449, Description:="Slider Series Header")
            rDataLookupKey = oProps.iSeriesID
            ' This read uses RuleSections.TableData because the answer becomes a lookup key,
            ' unlike the condition reads below, which use RuleSections.None.
            rDataLookupKey1 = CSRuleVariableValue(CurRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Question, oProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.TableData, "Unit Type", "Product Branding"))
            ' The lookup is keyed on the series ID and the branding answer, with the third key
            ' passed as String.Empty.
            currentValue = DataAccess.LookupAttribute(rDataLookupKey, rDataLookupKey1, String.Empty, "449")
            retVal = currentValue
            AddHistoryLogEntryLookupTableRule(60686, retVal, AssemblyID, -1, PartID, -1, BomHistoryActions.added, BomHistoryTargets.partnumber, "Slider Series Header")
            ' LOGO is appended to the looked-up header code and logged as modified under 60684,
            ' with the combined string.
            currentValue = "LOGO"
            retVal &= currentValue
            AddHistoryLogEntryStandardValueRule(60684, retVal, AssemblyID, -1, PartID, -1, BomHistoryActions.modified, BomHistoryTargets.partnumber, "LOGO")
        End If
        CurRule.SetMainProperties(PartNumberScript:=72392, EstimatorScriptID:=0, WindowScriptId:=0, WindowScriptTypeId:=344, AssemblyScriptId:=0, AssemblyScriptTypeId:=0)
        ' VB gives AndAlso higher precedence than OrElse, so this reads (series 5 and Oreana) or
        ' (series 21 and Oreana). The branding answer is read only after the series test passes.
        MatDataRuleResults = oProps.iSeriesID = 5 _
        AndAlso CSRuleVariableValue(CurRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Question, oProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.None, "Unit Type", "Product Branding")) = "Oreana" _
        OrElse oProps.iSeriesID = 21 _
        AndAlso CSRuleVariableValue(CurRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Question, oProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.None, "Unit Type", "Product Branding")) = "Oreana"
        If MatDataRuleResults Then
            currentValue = "ORLOGO"
            retVal = currentValue
            AddHistoryLogEntryStandardValueRule(72392, retVal, AssemblyID, -1, PartID, -1, BomHistoryActions.added, BomHistoryTargets.partnumber, "ORLOGO")
        End If
        CurRule.SetMainProperties(PartNumberScript:=73295, EstimatorScriptID:=0, WindowScriptId:=0, WindowScriptTypeId:=344, AssemblyScriptId:=0, AssemblyScriptTypeId:=0)
        ' Same shape as the Oreana rule, for Classic branding on series 5 or 6. Because this rule
        ' runs later, it would replace an earlier Oreana match.
        MatDataRuleResults = oProps.iSeriesID = 5 _
        AndAlso CSRuleVariableValue(CurRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Question, oProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.None, "Unit Type", "Product Branding")) = "Classic" _
        OrElse oProps.iSeriesID = 6 _
        AndAlso CSRuleVariableValue(CurRule, New RuleVariable("QV2_UnitType_ProductBrandingAnswer", RuleVariableTypes.Question, oProps.QV2_UnitType_ProductBrandingAnswer, RuleSections.None, "Unit Type", "Product Branding")) = "Classic"
        If MatDataRuleResults Then
            currentValue = "CLOGO"
            retVal = currentValue
            AddHistoryLogEntryStandardValueRule(73295, retVal, AssemblyID, -1, PartID, -1, BomHistoryActions.added, BomHistoryTargets.partnumber, "CLOGO")
        End If
        ' This rule is checked last, so for series 1 any header or logo value set above is
        ' replaced by TGOLDLABEL.
        MatDataRuleResults = oProps.iSeriesID = 1
        If MatDataRuleResults Then
            currentValue = "TGOLDLABEL"
            retVal = currentValue
            AddHistoryLogEntryStandardValueRule(60912, retVal, AssemblyID, -1, PartID, -1, BomHistoryActions.added, BomHistoryTargets.partnumber, "TGOLDLABEL")
        End If
        ' For a series other than 1, 5, 6 and 21, and a branding that does not trigger a later
        ' rule, the result is the header lookup plus LOGO.
        Return retVal

    End Function

    ''' <summary>
    ''' No condition and no window properties are used: every call returns Dynastie_PTO and logs it
    ''' as added.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case335(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim _CurWin As AWindow = SourceWindow
        Dim CurWrapping As MIREVELWrapping = Nothing
        Dim CurGrilleApp As AGrilleApp = Nothing
        CurWrapping = _CurWin.ParentWrapping
        CurGrilleApp = _CurWin.Grilleapp : Dim CurRule As BOMRule = New BOMRule() : Dim MatDataRuleResults As Boolean : Dim MatDataAttributesName As String
        CurRule.Window = _CurWin
        CurRule.Wrapping = CurWrapping
        CurRule.GrilleApp = CurGrilleApp
        Dim retVal As String = String.Empty
        Dim currentValue As String = String.Empty
        MatDataRuleResults = True
        If MatDataRuleResults Then
            currentValue = "Dynastie_PTO"
            retVal = currentValue
            AddHistoryLogEntryStandardValueRule(57290, retVal, AssemblyID, -1, PartID, -1, BomHistoryActions.added, BomHistoryTargets.partnumber, "Dynastie_PTO")
        End If
        Return retVal

    End Function

    ''' <summary>
    ''' Chooses a decorative shelf code from the slab material and the door texture; each match
    ''' replaces retVal and the last one wins. A steel slab, or a fiberglass slab with a smooth
    ''' texture, gives DECSHELF_STEEL, while the oak, fir and mahogany textures on fiberglass give
    ''' their own codes. Any other combination returns an empty string.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case337(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim _CurWin As AWindow = SourceWindow
        Dim CurWrapping As MIREVELWrapping = Nothing
        Dim CurGrilleApp As AGrilleApp = Nothing
        CurWrapping = _CurWin.ParentWrapping
        CurGrilleApp = _CurWin.Grilleapp : Dim CurRule As BOMRule = New BOMRule() : Dim MatDataRuleResults As Boolean : Dim MatDataAttributesName As String
        CurRule.Window = _CurWin
        CurRule.Wrapping = CurWrapping
        CurRule.GrilleApp = CurGrilleApp
        Dim retVal As String = String.Empty
        Dim currentValue As String = String.Empty
        Dim oProps As New WindowInfo_WNPC337(_CurWin)
        CurRule.SetMainProperties(PartNumberScript:=57665, EstimatorScriptID:=0, WindowScriptId:=0, WindowScriptTypeId:=337, AssemblyScriptId:=0, AssemblyScriptTypeId:=0)
        ' Because AndAlso binds tighter than OrElse, this reads Steel or (Fiberglass and Smooth).
        ' For Steel, the texture answer is never read.
        MatDataRuleResults = CSRuleVariableValue(CurRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.Question, oProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.None, "Unit Type", "Slab Material")) = "Steel" _
        OrElse CSRuleVariableValue(CurRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.Question, oProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.None, "Unit Type", "Slab Material")) = "Fiberglass" _
        AndAlso CSRuleVariableValue(CurRule, New RuleVariable("QV3_UnitType_FiberglassDoorTextureAnswer", RuleVariableTypes.Question, oProps.QV3_UnitType_FiberglassDoorTextureAnswer, RuleSections.None, "Unit Type", "Fiberglass Door Texture")) = "Smooth"
        If MatDataRuleResults Then
            currentValue = "DECSHELF_STEEL"
            retVal = currentValue
            AddHistoryLogEntryStandardValueRule(57665, retVal, AssemblyID, -1, PartID, -1, BomHistoryActions.added, BomHistoryTargets.partnumber, "DECSHELF_STEEL")
        End If
        CurRule.SetMainProperties(PartNumberScript:=66650, EstimatorScriptID:=0, WindowScriptId:=0, WindowScriptTypeId:=337, AssemblyScriptId:=0, AssemblyScriptTypeId:=0)
        ' The three wood-texture rules test different texture values, so for one texture answer at
        ' most one of them matches.
        MatDataRuleResults = CSRuleVariableValue(CurRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.Question, oProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.None, "Unit Type", "Slab Material")) = "Fiberglass" _
        AndAlso CSRuleVariableValue(CurRule, New RuleVariable("QV3_UnitType_FiberglassDoorTextureAnswer", RuleVariableTypes.Question, oProps.QV3_UnitType_FiberglassDoorTextureAnswer, RuleSections.None, "Unit Type", "Fiberglass Door Texture")) = "Woodgrain Oak"
        If MatDataRuleResults Then
            currentValue = "DECSHELF_OAK"
            retVal = currentValue
            AddHistoryLogEntryStandardValueRule(66650, retVal, AssemblyID, -1, PartID, -1, BomHistoryActions.added, BomHistoryTargets.partnumber, "DECSHELF_OAK")
        End If
        CurRule.SetMainProperties(PartNumberScript:=66651, EstimatorScriptID:=0, WindowScriptId:=0, WindowScriptTypeId:=337, AssemblyScriptId:=0, AssemblyScriptTypeId:=0)
        MatDataRuleResults = CSRuleVariableValue(CurRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.Question, oProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.None, "Unit Type", "Slab Material")) = "Fiberglass" _
        AndAlso CSRuleVariableValue(CurRule, New RuleVariable("QV3_UnitType_FiberglassDoorTextureAnswer", RuleVariableTypes.Question, oProps.QV3_UnitType_FiberglassDoorTextureAnswer, RuleSections.None, "Unit Type", "Fiberglass Door Texture")) = "Woodgrain Fir"
        If MatDataRuleResults Then
            currentValue = "DECSHELF_FIR"
            retVal = currentValue
            AddHistoryLogEntryStandardValueRule(66651, retVal, AssemblyID, -1, PartID, -1, BomHistoryActions.added, BomHistoryTargets.partnumber, "DECSHELF_FIR")
        End If
        CurRule.SetMainProperties(PartNumberScript:=66652, EstimatorScriptID:=0, WindowScriptId:=0, WindowScriptTypeId:=337, AssemblyScriptId:=0, AssemblyScriptTypeId:=0)
        MatDataRuleResults = CSRuleVariableValue(CurRule, New RuleVariable("QV2_UnitType_SlabMaterialAnswer", RuleVariableTypes.Question, oProps.QV2_UnitType_SlabMaterialAnswer, RuleSections.None, "Unit Type", "Slab Material")) = "Fiberglass" _
        AndAlso CSRuleVariableValue(CurRule, New RuleVariable("QV3_UnitType_FiberglassDoorTextureAnswer", RuleVariableTypes.Question, oProps.QV3_UnitType_FiberglassDoorTextureAnswer, RuleSections.None, "Unit Type", "Fiberglass Door Texture")) = "Woodgrain Mahogany"
        If MatDataRuleResults Then
            currentValue = "DECSHELF_MAHOGANY"
            retVal = currentValue
            AddHistoryLogEntryStandardValueRule(66652, retVal, AssemblyID, -1, PartID, -1, BomHistoryActions.added, BomHistoryTargets.partnumber, "DECSHELF_MAHOGANY")
        End If
        Return retVal

    End Function

    ''' <summary>
    ''' Splits on series: series 21 to 24 go to GetWindowPartIDValue_Case283_R88448, and every other
    ''' series goes to GetWindowPartIDValue_Case283_R88438. The two conditions are exact
    ''' complements, so for a series ID that stays the same between reads, exactly one helper runs.
    ''' Each helper starts from the empty retVal, and its return value becomes the result.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case283(ByVal SourceWindow As AWindow, ByVal AssemblyID As Integer, ByVal PartID As Integer) As String
        Dim _CurWin As AWindow = SourceWindow
        Dim CurWrapping As MIREVELWrapping = Nothing
        Dim CurGrilleApp As AGrilleApp = Nothing
        CurWrapping = _CurWin.ParentWrapping
        CurGrilleApp = _CurWin.Grilleapp : Dim CurRule As BOMRule = New BOMRule() : Dim MatDataAttributes As BOMLookupRoutineAttributes : Dim MatDataRuleResults As Boolean : Dim MatDataAttributesName As String
        CurRule.Window = _CurWin
        CurRule.Wrapping = CurWrapping
        CurRule.GrilleApp = CurGrilleApp
        Dim retVal As String = String.Empty
        Dim oProps As New WindowInfo_WNPC283(_CurWin)
        ' The attributes object is built once here and passed through to the helpers.
        MatDataAttributes = New BOMLookupRoutineAttributes(SourceWindow, AssemblyID)
        MatDataRuleResults = Not (oProps.iSeriesID = 21 OrElse oProps.iSeriesID = 22 OrElse oProps.iSeriesID = 23 OrElse oProps.iSeriesID = 24)
        If MatDataRuleResults Then
            ' The helper receives retVal by value and returns the new string, so the result has to
            ' be assigned back.
            retVal = GetWindowPartIDValue_Case283_R88438(AssemblyID, PartID, retVal, CurRule, oProps, MatDataAttributes)
        End If
        MatDataRuleResults = oProps.iSeriesID = 21 OrElse oProps.iSeriesID = 22 OrElse oProps.iSeriesID = 23 OrElse oProps.iSeriesID = 24
        If MatDataRuleResults Then
            retVal = GetWindowPartIDValue_Case283_R88448(AssemblyID, PartID, retVal, CurRule, oProps, MatDataAttributes)
        End If
        Return retVal

    End Function

    ''' <summary>
    ''' Builds the part number for series outside 21 to 24 in steps that replace or extend rc: a
    ''' base prefix, a side letter taken from the assembly, a jamb-depth segment for windows not in
    ''' series 1, and a sill suffix. For example, with series 3, assembly 128, an All PVC Sill and a
    ''' lookup result of 4, rc goes RV__PRWR, RV__PRWRR, RV__PRWRR14, RV__PRWRR14-U.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case283_R88438(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC283, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim currentValue As String = String.Empty
        Dim MatDataRuleResults As Boolean = True
        If MatDataRuleResults Then
            currentValue = "RV__PRWR"
            rc = currentValue
            AddHistoryLogEntryStandardValueRule(88439, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.added, BomHistoryTargets.partnumber, "RV__PRWR")
        End If
        ' For series 1, the default prefix is replaced rather than extended.
        MatDataRuleResults = winProps.iSeriesID = 1
        If MatDataRuleResults Then
            currentValue = "TV__PRWD"
            rc = currentValue
            AddHistoryLogEntryStandardValueRule(88440, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.added, BomHistoryTargets.partnumber, "TV__PRWD")
        End If
        ' Assembly 127 appends L and assembly 128 appends R; any other assembly gets no side
        ' letter.
        MatDataRuleResults = AssemblyID = 127
        If MatDataRuleResults Then
            currentValue = "L"
            rc &= currentValue
            AddHistoryLogEntryStandardValueRule(88441, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.modified, BomHistoryTargets.partnumber, "L")
        End If
        MatDataRuleResults = AssemblyID = 128
        If MatDataRuleResults Then
            currentValue = "R"
            rc &= currentValue
            AddHistoryLogEntryStandardValueRule(88442, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.modified, BomHistoryTargets.partnumber, "R")
        End If
        ' Series 1 windows skip the jamb-depth segment, so series 1 on assembly 127 without a PVC
        ' sill returns TV__PRWDL.
        MatDataRuleResults = Not (winProps.iSeriesID = 1)
        If MatDataRuleResults Then
            rc = GetWindowPartIDValue_Case283_R88443(AssemblyID, PartID, rc, oRule, winProps, oAttributes)
        End If
        ' The helper above sets its own script numbers on oRule, so this rule's numbers are set
        ' again before the sill answer is read.
        oRule.SetMainProperties(PartNumberScript:=88446, EstimatorScriptID:=0, WindowScriptId:=0, WindowScriptTypeId:=283, AssemblyScriptId:=0, AssemblyScriptTypeId:=0)
        ' Only the exact answer All PVC Sill adds the -U suffix.
        MatDataRuleResults = CSRuleVariableValue(oRule, New RuleVariable("QV3_Frame_SillTypeAnswer", RuleVariableTypes.Question, winProps.QV3_Frame_SillTypeAnswer, RuleSections.None, "Frame", "Sill Type")) = "All PVC Sill"
        If MatDataRuleResults Then
            currentValue = "-U"
            rc &= currentValue
            AddHistoryLogEntryStandardValueRule(88446, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.modified, BomHistoryTargets.partnumber, "-U")
        End If
        Return rc

    End Function

    ''' <summary>
    ''' Appends a fixed 1, followed by the jamb-depth code looked up in table 390 using the base
    ''' jamb depth answer. Both appends are logged as modified, with the full string so far.
    ''' </summary>
    Private Function GetWindowPartIDValue_Case283_R88443(ByVal AssemblyID As Integer, ByVal PartID As Integer, ByVal rc As String, ByVal oRule As BOMRule, ByVal winProps As WindowInfo_WNPC283, ByVal oAttributes As BOMLookupRoutineAttributes) As String
        Dim rDataLookupKey As String
        Dim currentValue As String = String.Empty
        rDataLookupKey = ""
        Dim MatDataRuleResults As Boolean = True
        If MatDataRuleResults Then
            currentValue = "1"
            rc &= currentValue
            AddHistoryLogEntryStandardValueRule(88444, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.modified, BomHistoryTargets.partnumber, "1")
            ' The script numbers and lookup table are set on oRule before the answer is read; they
            ' match the number and description logged below.
            oRule.SetMainProperties(PartNumberScript:=88445, EstimatorScriptID:=0, WindowScriptId:=0, WindowScriptTypeId:=283, AssemblyScriptId:=0, AssemblyScriptTypeId:=0)
            oRule.SetLookupProperties(LookupTableID:=390, LookupFieldID:=454, Description:="Frame Jamb Depth Code (Slider)")
            rDataLookupKey = CSRuleVariableValue(oRule, New RuleVariable("QV2_Frame_BaseJambDepthAnswer", RuleVariableTypes.Question, winProps.QV2_Frame_BaseJambDepthAnswer, RuleSections.TableData, "Frame", "Base Jamb Depth"))
            ' Only the first lookup key is used, and the field number is passed as text, matching
            ' LookupFieldID 454 above.
            currentValue = DataAccess.LookupAttribute(rDataLookupKey, String.Empty, String.Empty, "454")
            rc &= currentValue
            AddHistoryLogEntryLookupTableRule(88445, rc, AssemblyID, -1, PartID, -1, BomHistoryActions.modified, BomHistoryTargets.partnumber, "Frame Jamb Depth Code (Slider)")
        End If
        ' The returned string is the caller's rc with 1 and the looked-up code appended; the
        ' caller must assign it back to keep the change.
        Return rc

    End Function

#End Region

End Class
